' Shared groundwork for data-access classes that build SQL text. Enums describe value types,
' condition bracketing, AND/OR joining and comparison operators, and GetOperation turns an
' operator into its SQL token. Each instance keeps the connection string and database name passed
' to its constructor, for derived classes to use. RangeInfo carries a from/to pair with an on/off
' flag, SaveResult reports how a save ended, GetSerialsStrFromList renders integer lists as SQL
' list text, and LogError passes exceptions to the shared library logger.
Imports System.Data.SqlClient
Imports System.Text

Public Class ZallevexDAO_Base

    'User Function Arguments , Depends on DDL and Supported Functions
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
    Public Enum EnumConditionPosition
        NoBrackets
        OpenBracket
        CloseBracket
    End Enum
    Public Enum EnumCondition_And_Or
        And_
        OR_
        Empty_
    End Enum

    Public Enum EnumOperation
        Equal
        LessThan '< used for less than comparison or Operation
        LessThanAndEqual
        GreaterThan
        GreaterThanAndEqual
        NotEqual
        Like_
        EqualList
        NotEqualList
        Between
        Contains
        NO_Operation
    End Enum
    ''' <summary>
    ''' Word operators are padded with spaces so they can be concatenated directly between a column
    ''' name and a value; NO_Operation and any unlisted value give an empty string.
    ''' </summary>
    Protected Function GetOperation(ByVal Operation As EnumOperation) As String
        Select Case Operation
            Case EnumOperation.Equal
                Return "="
            Case EnumOperation.LessThan
                Return "<"
            Case EnumOperation.LessThanAndEqual
                Return "<="
            Case EnumOperation.GreaterThan
                Return ">"
            Case EnumOperation.GreaterThanAndEqual
                Return ">="
            Case EnumOperation.NotEqual
                Return "<>"
            Case EnumOperation.Like_
                Return " like "
            Case EnumOperation.EqualList
                Return " in "
            Case EnumOperation.NotEqualList
                Return " not in "
            Case EnumOperation.Between
                Return " between "
            Case EnumOperation.Contains
                Return " contains "
            Case EnumOperation.NO_Operation
                Return ""
            Case Else
                Return ""
        End Select
    End Function

    Public Class RangeInfo
        Public Enable As Boolean = False
        Public FromValue As Object = Nothing
        Public ToValue As Object = Nothing

        Public Sub New()
        End Sub
        Public Sub New(ByVal Enable_ As Boolean, ByVal FromValue_ As Object, ByVal ToValue_ As Object)
            Enable = Enable_
            FromValue = FromValue_
            ToValue = ToValue_
        End Sub
    End Class

    Public Enum Result
        Error_
        Success
        SavedBefore
    End Enum


    Public Class SaveResult

        Public NewCode As Integer = 0
        Public Result_ As Result = Result.Success
        Public ErrTxt As String = ""

        ''' <summary>
        ''' Sets all three fields in one call; until it is called, the object reports Success with
        ''' code 0 and no error text.
        ''' </summary>
        Public Sub Finish(ByVal NewCode_ As Integer, ByVal Result_ As Result, ByVal ErrorTxt As String)
            NewCode = NewCode_
            Me.Result_ = Result_
            ErrTxt = ErrorTxt
        End Sub
    End Class


    Protected ConStr As String = ""
    Protected DBName As String = ""

    Public Sub New(ByVal ConStr_ As String, ByVal DBName_ As String)
        ConStr = ConStr_
        DBName = DBName_
    End Sub

    ''' <summary>
    ''' The list starts with -1 so that an empty input still yields "(-1)" rather than "()"; for
    ''' example {3, 7} becomes "(-1, 3, 7)", ready to follow an in or not in token.
    ''' </summary>
    Protected Function GetSerialsStrFromList(ByVal Serials As List(Of Integer)) As String
        Dim SerialsStr As New StringBuilder("(-1")
        For Each Serial As Integer In Serials
            SerialsStr.Append(", ").Append(Serial)
        Next
        SerialsStr.Append(")")

        Return SerialsStr.ToString
    End Function

    ''' <summary>
    ''' Joins the full exception text, including its stack trace, with the location after " :: @"
    ''' and hands the result to the library logger.
    ''' </summary>
    Public Shared Sub LogError(ByVal ExceptionStr As Exception, ByVal LocationStr As String)
        Zallevex_Library_Variables_and_Routines.LogError(ExceptionStr.ToString & " :: @" & LocationStr)
    End Sub


End Class
