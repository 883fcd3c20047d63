' Fixed code/name lists shown in the current UI language, plus small helpers for error messages
' and column counting. FixedLists creates its item list and then calls the overridable BuildList,
' so a subclass such as Monthes fills the list through AddItem during construction; lookups and
' ExposeData then read that list. LogicalException shows localized message boxes for common delete
' and uniqueness errors, ZallevexException carries a user-facing message in its own field, and
' GridStyleCounter hands out consecutive indexes.
Imports DalmeRix.ZallevexCTLS2


'/////////////////////////////////////
Public Class FixedLists
    ''' <summary>
    ''' Items are held in insertion order, and each item's value is its code stored as a string.
    ''' </summary>
    Private Values As List(Of ListItem)

    Public Sub New()
        Values = New List(Of ListItem)
        BuildList()
    End Sub

    ''' <summary>
    ''' Called from the base constructor after Values exists; the base version adds nothing and
    ''' leaves the list empty.
    ''' </summary>
    Protected Overridable Sub BuildList()

    End Sub

    ''' <summary>
    ''' Picks the name for the current language and stores the code as text; under any language
    ''' other than Arabic or English, the item is not added.
    ''' </summary>
    Protected Sub AddItem(ByVal EngName As String, ByVal ArabName As String, ByVal Codex As Integer)
        Select Case Lang
            Case Languages.Arabic
                Values.Add(New ListItem(ArabName, CStr(Codex)))

            Case Languages.English
                Values.Add(New ListItem(EngName, CStr(Codex)))
        End Select


    End Sub

    ''' <summary>
    ''' Compares against the display text of the current language exactly and returns the first
    ''' matching code, or 0 when no item matches.
    ''' </summary>
    Public Function GetCodex(ByVal Str As String) As Integer
        For Each item As ListItem In Values
            If item.MyText = Str Then
                Return CInt(item.MyValue)
            End If
        Next
        Return 0
    End Function
    ''' <summary>
    ''' Returns the text of the first item whose code equals Codex, or an empty string when none
    ''' does.
    ''' </summary>
    Public Overridable Function GetName(ByVal Codex As Integer) As String
        For Each item As ListItem In Values
            If CInt(item.MyValue) = Codex Then
                Return item.MyText
            End If
        Next
        Return ""
    End Function
    ''' <summary>
    ''' Builds a new table on each call, with one row per item in list order; for Monthes under
    ''' English, the first row is ("January", 1).
    ''' </summary>
    Public Function ExposeData() As DataTable
        Dim Data As DataTable = New DataTable
        With Data.Columns
            .Add("name", GetType(String))
            .Add("serial", GetType(Integer))
        End With

        For Each item As ListItem In Values
            Dim row As DataRow = Data.NewRow
            With row
                .Item("name") = item.MyText
                .Item("serial") = CInt(item.MyValue)
            End With
            Data.Rows.Add(row)
        Next


        Return Data
    End Function

End Class

Public Class Monthes : Inherits FixedLists
    Public Sub New()
    End Sub
    Protected Overrides Sub BuildList()

        AddItem("January", "يناير", 1)
        AddItem("February", "فبراير", 2)
        AddItem("March", "مارس", 3)
        AddItem("April", "أبريل", 4)
        AddItem("May", "مايو", 5)
        AddItem("June", "يونيو", 6)
        AddItem("July", "يوليو", 7)
        AddItem("August", "أغسطس", 8)
        AddItem("September", "سبتمبر", 9)
        AddItem("October", "أكتوبر", 10)
        AddItem("November", "نوفمبر", 11)
        AddItem("December", "ديسمبر", 12)

    End Sub

End Class

'/////////////////////////////////////

Public Class LogicalException : Inherits Exception

    ''' <summary>
    ''' Right alignment and right-to-left reading flags, added only to the Arabic message boxes.
    ''' </summary>
    Dim MsgRTL As MsgBoxStyle = MsgBoxStyle.MsgBoxRight Or MsgBoxStyle.MsgBoxRtlReading

    Public Sub New()

    End Sub

    Public Sub ShowUnableToDeleteErr()
        Select Case Lang
            Case Languages.English
                MsgBox("Unable to delete Account with Transactions saved on it . . . ", MsgBoxStyle.Critical, "Error")

            Case Languages.Arabic
                MsgBox("لا يمكن حذف بند تمت عليه حركه . . . ", MsgBoxStyle.Critical + MsgRTL, "تنبيه")
        End Select
    End Sub

    Public Sub ShowUniqueNameErr()
        Select Case Lang
            Case Languages.English
                MsgBox("Please select a Unique name . . .", MsgBoxStyle.Critical, "Error")

            Case Languages.Arabic
                MsgBox("رجاء إختيار إسم مميز . . . ", MsgBoxStyle.Critical + MsgRTL, "تنبيه")
        End Select

    End Sub
    Public Sub ShowUniqueCodeErr()
        Select Case Lang
            Case Languages.English
                MsgBox("Please select a Unique Code . . .", MsgBoxStyle.Critical, "Error")

            Case Languages.Arabic
                MsgBox("رجاء إختيار كود / رقم مميز منعا للتكرار . . . ", MsgBoxStyle.Critical + MsgRTL, "تنبيه")
        End Select
    End Sub


End Class
'/////////////////////////////////////
Public Class ZallevexException : Inherits Exception
    Dim UserMessage As String = "Error"
    ''' <summary>
    ''' The base is built without a message, so the text is reachable only through ErrorMessage and
    ''' not through the Message property.
    ''' </summary>
    Public Sub New(ByVal EXMessage As String)
        MyBase.New()
        UserMessage = EXMessage
    End Sub

    Public Function ErrorMessage() As String
        Return UserMessage
    End Function
End Class
'/////////////////////////////////////
Public Class GridStyleCounter
    Dim Coli As Integer = 0

    ''' <summary>
    ''' Returns the current count and then advances it, so successive calls give 0, 1, 2, after
    ''' which Count reports 3.
    ''' </summary>
    Public Function index() As Integer
        Coli += 1
        Return Coli - 1
    End Function

    Public Function Count() As Integer
        Return Coli
    End Function
End Class
