''' <summary>
''' Check box column style of ZallevexGrid. AddNewColumnStyle maps it to 1/0 values with no null
''' state.
''' </summary>
Public Class ZallevexBoolColumn
    Inherits DataGridBoolColumn
End Class
