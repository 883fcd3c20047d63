''' <summary>
''' Event data carrying a cell's row index, column index and a Boolean value. The constructor takes
''' the row before the column. All three values stay writable through their properties after the
''' object is built.
''' </summary>
Public Class BoolValueChangedEventArgs
    Inherits EventArgs
    Private _column, _row As Integer
    Private _value As System.Boolean
    Sub New(row As Integer, col As Integer, val As System.Boolean)
        _row = row
        _column = col
        _value = val
    End Sub
    Property Column As Integer
        Get
            Return _column
        End Get
        Set(ByVal value As Integer)
            _column = value
        End Set
    End Property
    Property Row As Integer
        Get
            Return _row
        End Get
        Set(ByVal value As Integer)
            _row = value
        End Set
    End Property
    Property BoolValue As Boolean
        Get
            Return _value
        End Get
        Set(ByVal value As Boolean)
            _value = value
        End Set
    End Property
End Class
