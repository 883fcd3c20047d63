Option Strict On

Namespace ZallevexCTLS2

''' <summary>
''' Text box for a whole number. On Leave the text is rewritten as a Long, then clamped to
''' MinValue/MaxValue.
''' </summary>
Public Class LongX
    Inherits TextBox

    Private MaxVal As Long = 0
    Private MinVal As Long = 0
    Public Property MinValue() As Long
        Get
            Return MinVal
        End Get
        Set(ByVal Value As Long)
            Me.MinVal = Value
        End Set
    End Property
    Public Property MaxValue() As Long
        Get
            Return MaxVal
        End Get
        Set(ByVal Value As Long)
            MaxVal = Value
        End Set
    End Property
    Sub New()
        Me.MaxLength = 10
        Font = New Font("tahoma", 8, FontStyle.Bold)
        Me.Text = "0"
        If Lang = Languages.Arabic Then
            RightToLeft = System.Windows.Forms.RightToLeft.Yes
        Else
            RightToLeft = System.Windows.Forms.RightToLeft.No
        End If
    End Sub
    Public Shadows Sub Validate()
        ValidateMe(Me, New System.EventArgs)
    End Sub
    ''' <summary>
    ''' Runs on Leave, from Validate and Value, and when the text is cleared. Text that is not
    ''' numeric, or beyond the range of a Long, becomes "0". CLng rounds to the nearest even whole
    ''' number, so "2.5" gives "2" and "3.5" gives "4".
    ''' </summary>
    Private Sub ValidateMe(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Leave
        If IsNumeric(Text) AndAlso Math.Abs(CDbl(Text)) < Long.MaxValue Then
            Me.Text = CStr(CLng(Me.Text))
        Else
            Me.Text = CStr(0)
        End If
        ' When both limits are 0, clamping is off, and a MaxValue of 0 sets no maximum. The
        ' maximum is checked before the minimum, so if MinValue exceeds MaxValue the text ends at
        ' MinValue.
        If MaxVal <> 0 Or MinVal <> 0 Then
            If MaxVal <> 0 AndAlso Val(Me.Text) > MaxVal Then Me.Text = CStr(MaxVal)
            If Val(Me.Text) < MinVal Then Me.Text = CStr(MinVal)
        End If
    End Sub

    Private Sub PointCheck(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles Me.KeyPress
        If e.KeyChar = "." AndAlso (InStr(Text, ".") > 0) Then
            e.Handled = True
        End If
    End Sub
    Protected Overrides Sub OnCreateControl()
        If Lang = Languages.Arabic Then
            RightToLeft = System.Windows.Forms.RightToLeft.Yes
        Else
            RightToLeft = System.Windows.Forms.RightToLeft.No
        End If
    End Sub
    ''' <summary>
    ''' Clearing the box refills it and selects everything, so the next keystroke replaces the
    ''' refill. The refill is never empty, so this handler does not run again.
    ''' </summary>
    Private Sub LongX_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.TextChanged
        If Len(Text) = 0 Then
            ValidateMe(Me, New EventArgs)
            SelectAll()
        End If
    End Sub
    ''' <summary>
    ''' Validates first, so the Long returned matches the clamped text.
    ''' </summary>
    Function Value() As Long
        ValidateMe(Me, New System.EventArgs)
        Return CLng(Me.Text)
    End Function
End Class
Public Class DecimalX
    Inherits TextBox

    Private MaxVal As Decimal = 0
    Private MinVal As Decimal = 0
    Private RealValue As Decimal = 0
    Private FormatedValue As String = CStr(0)
    Private CustomFormString_Holder As String = "0.00"

    Public Property FormatString() As String
        Get
            Return CustomFormString_Holder
        End Get
        Set(ByVal Value As String)
            CustomFormString_Holder = Value
            Validate()
        End Set
    End Property
    ''' <summary>
    ''' Builds the format from a digit count: 0 gives "0" and 3 gives "0.000". The current text is
    ''' then reformatted.
    ''' </summary>
    Public WriteOnly Property Precesion() As Byte
        Set(ByVal value As Byte)
            If value = 0 Then
                CustomFormString_Holder = "0"
            Else
                Dim tempx As New System.Text.StringBuilder("0.")

                For i As Integer = 1 To value
                    tempx.Append("0")
                Next
                CustomFormString_Holder = tempx.ToString

            End If
            Validate()
        End Set
    End Property
    Public Property MinValue() As Decimal
        Get
            Return MinVal
        End Get
        Set(ByVal Value As Decimal)
            MinVal = Value
        End Set
    End Property
    Public Property MaxValue() As Decimal
        Get
            Return MaxVal
        End Get
        Set(ByVal Value As Decimal)
            MaxVal = Value
        End Set
    End Property
    Sub New()
        Me.MaxLength = 18
        Font = New Font("tahoma", 8, FontStyle.Bold)
        Me.Text = "0.00"
        If Lang = Languages.Arabic Then
            RightToLeft = System.Windows.Forms.RightToLeft.Yes
        Else
            RightToLeft = System.Windows.Forms.RightToLeft.No
        End If
    End Sub
    Private Sub PointCheck(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles Me.KeyPress
        If e.KeyChar = "." AndAlso (InStr(Text, ".") > 0) Then
            e.Handled = True
        End If
    End Sub
    Public Shadows Sub Validate()
        ValidateMe(Me, New System.EventArgs)
    End Sub
    ''' <summary>
    ''' The text shows the formatted number, but RealValue keeps the number as typed. With "0.00",
    ''' typing 1.239 shows "1.24" and keeps 1.239. RealValue changes only when the text differs
    ''' from the one formatted last, so validating "1.24" again does not replace 1.239 with 1.24,
    ''' while typing 1.241 does. Text beyond the range of a Decimal counts as not numeric.
    ''' </summary>
    Private Sub ValidateMe(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Leave
        Dim DecVal As Decimal = 0
        If IsNumeric(Text) AndAlso Math.Abs(CDbl(Text)) < Decimal.MaxValue Then
            DecVal = CDec(Text)
            If FormatedValue <> Text Then RealValue = DecVal
            Me.Text = Format(CDec(Me.Text), CustomFormString_Holder)
            FormatedValue = Text
        Else
            Me.Text = Format(0, FormatString)
        End If
        ' A clamped value replaces both the text and RealValue with the bound. A MaxValue of 0
        ' sets no maximum.
        If MaxVal <> 0 Or MinVal <> 0 Then
            If MaxVal <> 0 AndAlso Val(Me.Text) > MaxVal Then
                Me.Text = MaxVal.ToString(FormatString)
                FormatedValue = Text
                RealValue = MaxVal
            End If

            If Val(Me.Text) < MinVal Then
                Me.Text = MinVal.ToString(FormatString)
                FormatedValue = Text
                RealValue = MinVal

            End If
        End If
    End Sub
    Private Sub DecimalX_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.TextChanged
        If Len(Text) = 0 Then
            ValidateMe(Me, New EventArgs)
            SelectAll()
        End If
    End Sub
    Protected Overrides Sub OnCreateControl()
        If Lang = Languages.Arabic Then
            RightToLeft = System.Windows.Forms.RightToLeft.Yes
        Else
            RightToLeft = System.Windows.Forms.RightToLeft.No
        End If
    End Sub
    ''' <summary>
    ''' Returns the number as typed, not the rounded display text.
    ''' </summary>
    Function Value() As Decimal
        ValidateMe(Me, New System.EventArgs)
        Return RealValue
    End Function
End Class
End Namespace
