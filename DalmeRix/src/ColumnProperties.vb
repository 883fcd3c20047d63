' Defines a Tag property that Telerik grid data columns can hold, defaulting to DBNull.Value.
Imports Telerik.WinControls.UI
Imports Telerik.WinControls
Public Class ColumnProperties
    Public Shared ReadOnly TagProperty As RadProperty = RadProperty.Register("Tag", GetType(Object), GetType(GridViewDataColumn), New RadPropertyMetadata(DBNull.Value))

End Class
