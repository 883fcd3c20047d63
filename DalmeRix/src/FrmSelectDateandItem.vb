''' <summary>
''' Date range plus one item, shown by GetDatesAndItemfromUser. Save leaves the range in Startx,
''' Endx, Sdate, Edate and DateStr (as FrmGetDate does), the chosen item's code in
''' LastSelectedItem and its text in UserStr, and clears IfCancel.
''' </summary>
Public Class FrmSelectDateandItem
    Inherits DalmeRix_AddBase

    Friend WithEvents LblFromDate As System.Windows.Forms.Label
    Friend WithEvents LblToDate As System.Windows.Forms.Label
    Friend WithEvents LblItem As System.Windows.Forms.Label
    Friend WithEvents txtfrom As System.Windows.Forms.DateTimePicker
    Friend WithEvents txtto As System.Windows.Forms.DateTimePicker
    Friend WithEvents txtitem As DalmeRix.ZallevexCTLS2.ComboX2

    Public Sub New()
        ' The base constructor builds lbltitle, the panels and the buttons, so they exist before
        ' this constructor sets the title.
        MyBase.New()
        Me.LblFromDate = New System.Windows.Forms.Label
        Me.LblToDate = New System.Windows.Forms.Label
        Me.LblItem = New System.Windows.Forms.Label
        Me.txtfrom = New System.Windows.Forms.DateTimePicker
        Me.txtto = New System.Windows.Forms.DateTimePicker
        Me.txtitem = New DalmeRix.ZallevexCTLS2.ComboX2
        Me.SuspendLayout()
        Me.lbltitle.Text = "رجاء إختيار الفترة والبيان"
        ' Labels start at x 250, to the right of the pickers, for the Arabic layout; the English
        ' branch of the Load handler moves them to the left.
        SetupLabel(LblFromDate, "من", 70)
        SetupLabel(LblToDate, "إلى", 102)
        SetupLabel(LblItem, "البيان", 134)
        Me.txtfrom.Format = System.Windows.Forms.DateTimePickerFormat.Short
        Me.txtfrom.Location = New System.Drawing.Point(20, 68)
        Me.txtfrom.Name = "txtfrom"
        Me.txtfrom.Size = New System.Drawing.Size(220, 22)
        Me.txtfrom.TabIndex = 0
        Me.txtto.Format = System.Windows.Forms.DateTimePickerFormat.Short
        Me.txtto.Location = New System.Drawing.Point(20, 100)
        Me.txtto.Name = "txtto"
        Me.txtto.Size = New System.Drawing.Size(220, 22)
        Me.txtto.TabIndex = 1
        ' DropDownList restricts the choice to the listed items, so txtitem.Text is always an
        ' item's text or empty.
        Me.txtitem.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.txtitem.Location = New System.Drawing.Point(20, 132)
        Me.txtitem.Name = "txtitem"
        Me.txtitem.Size = New System.Drawing.Size(220, 22)
        Me.txtitem.TabIndex = 2
        ' At 340 pixels wide, the base Shown handler lays the buttons out as W = Min(100, (340 -
        ' 30) \ 2) = 100 and x = (340 - 220) \ 2 = 60, placing them at 60 and 180.
        Me.ClientSize = New System.Drawing.Size(340, 220)
        Me.Controls.Add(Me.txtfrom)
        Me.Controls.Add(Me.txtto)
        Me.Controls.Add(Me.txtitem)
        Me.Controls.Add(Me.LblFromDate)
        Me.Controls.Add(Me.LblToDate)
        Me.Controls.Add(Me.LblItem)
        Me.Name = "FrmSelectDateandItem"
        Me.ResumeLayout(False)
    End Sub

    Private Sub SetupLabel(ByVal L As Label, ByVal Txt As String, ByVal Y As Integer)
        L.BackColor = System.Drawing.Color.Transparent
        L.ForeColor = System.Drawing.Color.White
        L.Location = New System.Drawing.Point(250, Y)
        L.Size = New System.Drawing.Size(80, 20)
        L.Text = Txt
    End Sub

    Private Sub FrmSelectDateandItem_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        If Lang = Languages.English Then
            ' The title is replaced only while it is still the default, so a title the caller set
            ' before showing the form is kept.
            If lbltitle.Text = "رجاء إختيار الفترة والبيان" Then lbltitle.Text = "Please select the period and the item"
            LblFromDate.Text = "From" : LblToDate.Text = "To" : LblItem.Text = "Item"
            LblFromDate.Left = 10 : LblToDate.Left = 10 : LblItem.Left = 10
            txtfrom.Left = 100 : txtto.Left = 100 : txtitem.Left = 100
        Else
            ' Only the text direction is mirrored; the positions keep the Arabic layout built in
            ' the constructor, with the labels on the right.
            Me.RightToLeft = Windows.Forms.RightToLeft.Yes
        End If
        ' Opens on the last confirmed range, or on the last 30 days ending today (as FrmGetDate).
        If LastStartx + LastEndx <> -199998 Then
            txtfrom.Value = getdate(LastStartx)
            txtto.Value = getdate(LastEndx)
        Else
            txtto.Value = Today
            txtfrom.Value = Today.AddDays(-30)
        End If
    End Sub

    Public Overrides Sub SaveData()
        Startx = getdatex(txtfrom.Value)
        Endx = getdatex(txtto.Value)
        ' DateTimePicker values carry a time of day, and .Date drops it.
        Sdate = txtfrom.Value.Date
        Edate = txtto.Value.Date
        ' The Load handler reads these back, so the next showing opens on this range.
        LastStartx = Startx : LastEndx = Endx
        If Lang = Languages.English Then
            ' Format "d" uses the current culture's short date pattern.
            DateStr = " from " & Format(Sdate, "d") & " - " & Format(Edate, "d")
        Else
            DateStr = " من  " & Format(Sdate, "d") & " - " & Format(Edate, "d")
        End If
        LastSelectedItem = txtitem.GetCodex
        UserStr = txtitem.Text
        IfCancel = False
        ' SaveData is overridden without calling MyBase, so IfCancel is cleared and the form is
        ' closed here.
        Me.Close()
    End Sub
End Class
