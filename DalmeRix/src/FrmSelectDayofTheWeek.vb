''' <summary>
''' Weekday list shown by SelectDayFromTheWeek, opening on today. Save leaves the chosen day in
''' Startx as a DayOfWeek number (Sunday 0 to Saturday 6), its name in UserStr, and clears
''' IfCancel.
''' </summary>
Public Class FrmSelectDayofTheWeek
    Inherits DalmeRix_AddBase

    Friend WithEvents List1 As DalmeRix.ZallevexCTLS2.ListX2

    Public Sub New()
        MyBase.New()
        Me.List1 = New DalmeRix.ZallevexCTLS2.ListX2
        Me.SuspendLayout()
        Me.lbltitle.Text = "رجاء إختيار اليوم"
        Me.List1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.List1.Font = New System.Drawing.Font("Tahoma", 11.25!)
        Me.List1.IntegralHeight = False
        Me.List1.Name = "List1"
        Me.List1.TabIndex = 0
        Me.ClientSize = New System.Drawing.Size(260, 300)
        Me.Controls.Add(Me.List1)
        Me.Controls.SetChildIndex(Me.List1, 0)
        Me.Name = "FrmSelectDayofTheWeek"
        Me.ResumeLayout(False)
    End Sub

    Private Sub FrmSelectDayofTheWeek_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        If Lang = Languages.English Then
            lbltitle.Text = "Please select the day"
        Else
            List1.RightToLeft = Windows.Forms.RightToLeft.Yes
        End If
        ' Seven days from today give each weekday once; they are listed from Sunday.
        List1.BeginUpdate()
        List1.Items.Clear()
        Dim FirstSunday As Date = Today.AddDays(-CInt(Today.DayOfWeek))
        For i As Integer = 0 To 6
            List1.AddItem(GetWeekDayName(FirstSunday.AddDays(i)), i)
        Next
        List1.EndUpdate()
        List1.LockOnKey(CInt(Today.DayOfWeek))
    End Sub

    Public Overrides Sub SaveData()
        If List1.SelectedIndex = -1 Then Return
        Startx = List1.GetCodex
        UserStr = List1.Text
        IfCancel = False
        Me.Close()
    End Sub
End Class
