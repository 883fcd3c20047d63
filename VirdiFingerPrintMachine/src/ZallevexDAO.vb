Imports System.Text

Public Class ZallevexDAO

    Protected ConStr As String = ""
    Protected DBName As String = ""

    Public Enum Result
        Error_ = 0
        Success = 1
        SavedBefore = 2
    End Enum

    ''' <summary>
    ''' Subclasses read these through the protected ConStr and DBName fields.
    ''' </summary>
    Public Sub New(_ConStr As String, _DBName As String)

        ConStr = _ConStr
        DBName = _DBName
    End Sub

    Public Enum EnumDataType
        Int = 0
        Dec = 1
        Txt = 2
        Date_ = 3
        Boolean_ = 4
        ListOfInteger = 5
        RangeValues = 6
        No_DATA = 7

    End Enum

    ''' <summary>
    ''' A new result defaults to Success with NewCode 0 and no error text. A save reports
    ''' another outcome only by calling Finish.
    ''' </summary>
    Public Class SaveResult

        Public NewCode As Integer = 0
        Public Result_ As Result = Result.Success
        Public ErrTxt As String = ""
        Public Sub New()
            NewCode = 0
            Result_ = Result.Success
            ErrTxt = ""
        End Sub

        ''' <summary>
        ''' Finish overwrites all three fields at once, so nothing from an earlier outcome
        ''' remains.
        ''' </summary>
        Friend Sub Finish(_NewCode As Integer, _Result As Result, ErrorTxt As String)
            NewCode = _NewCode
            Result_ = _Result
            ErrTxt = ErrorTxt
        End Sub

    End Class

    Public Enum EnumConditionPosition
        NoBrackets = 0
        OpenBracket = 1
        CloseBracket = 2

    End Enum

    Public Enum EnumCondition_And_Or
        And_ = 0
        OR_ = 1
        Empty_ = 2

    End Enum

    Public Enum EnumOperation
        Equal = 0 '=
        LessThan = 1 '<
        LessThanAndEqual = 2 '<=
        GreaterThan = 3 '>
        GreaterThanAndEqual = 4 '>=
        NotEqual = 5 '<>
        Like_ = 6
        EqualList = 7
        NotEqualList = 8
        Between = 9 '[a,b]
        Contains = 10
        NO_Operation = 11
    End Enum

    Public Class RangeInfo

        Public Enable As Boolean = False
        Public FromValue As Object = Nothing
        Public ToValue As Object = Nothing

        ''' <summary>
        ''' This gives a disabled range with no bounds.
        ''' </summary>
        Public Sub New()
            Enable = False
            FromValue = Nothing
            ToValue = Nothing
        End Sub

        Public Sub New(Enable_ As Boolean,
                       FromValue_ As Object,
                       ToValue_ As Object)

            Enable = Enable_
            FromValue = FromValue_
            ToValue = ToValue_
        End Sub

    End Class

#Region "Functions for Internal Use"

    ''' <summary>
    ''' Word operators are padded with spaces so they can sit directly between a column and a
    ''' value. Symbol operators are not padded. NO_Operation and any undefined value return an
    ''' empty string.
    ''' </summary>
    Protected Function GetOperation(Operation As EnumOperation) As String
        Select Case Operation
            Case EnumOperation.Equal : Return "="
            Case EnumOperation.LessThan : Return "<"
            Case EnumOperation.LessThanAndEqual : Return "<="
            Case EnumOperation.GreaterThan : Return ">"
            Case EnumOperation.GreaterThanAndEqual : Return ">="
            Case EnumOperation.NotEqual : Return "<>"
            Case EnumOperation.Like_ : Return " like "
            Case EnumOperation.EqualList : Return " in "
            Case EnumOperation.NotEqualList : Return " not in "
            Case EnumOperation.Between : Return " between "
            Case EnumOperation.Contains : Return " contains "
            Case EnumOperation.NO_Operation : Return ""
            Case Else : Return ""
        End Select
    End Function

    Protected Function GetSerialsStrFromList(Serials As List(Of Integer)) As String

        ' Starting with -1 keeps the list non-empty, so an empty input still gives the valid
        ' list "(-1)". For example, {3, 7} gives "(-1, 3, 7)".
        Dim ValuesStr As New StringBuilder("(-1")
        For Each _Serial As Integer In Serials
            ValuesStr.Append(", ").Append(_Serial)
        Next
        ValuesStr.Append(")")

        Return ValuesStr.ToString

    End Function
#End Region

#Region "Log Error"
    Public Shared Sub LogError(ExceptionStr As Exception, LocationStr As String)
    End Sub

#End Region
End Class
