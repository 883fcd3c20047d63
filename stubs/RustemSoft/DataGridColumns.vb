' Stand-in for RustemSoft DataGridColumns (not served here): only what this project's files call.
Namespace RustemSoft.DataGridColumns

    Public Class DataGridDateTimePicker
        Inherits DataGridTextBoxColumn
    End Class

    Public Class DataGridMemoColumn
        Inherits DataGridTextBoxColumn
    End Class

    Public Class DataGridXPButtonColumn
        Inherits DataGridTextBoxColumn
    End Class

End Namespace
