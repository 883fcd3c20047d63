' Stand-in for Telerik Reporting (not served here): only what this project's files call. Units, sizes, margins, styles and formatting rules.
Namespace Telerik.Reporting.Drawing

    Public Enum UnitType
        Pixel
        Point
        Pica
        Inch
        Mm
        Cm
    End Enum

    Public Enum ImageSizeMode
        AutoSize
        Center
        Normal
        ScaleProportional
        Stretch
    End Enum

    Public Enum HorizontalAlign
        Left
        Center
        Right
        Justify
    End Enum

    ''' <summary>A length with its unit. Pixels are taken at 96 per inch.</summary>
    Public Structure Unit
        Private _value As Double
        Private _type As UnitType

        Public Sub New(ByVal value As Double)
            Me.New(value, UnitType.Pixel)
        End Sub

        Public Sub New(ByVal value As Double, ByVal type As UnitType)
            _value = value
            _type = type
        End Sub

        Public ReadOnly Property Value() As Double
            Get
                Return _value
            End Get
        End Property

        Public ReadOnly Property Type() As UnitType
            Get
                Return _type
            End Get
        End Property

        Private Shared Function PointsPer(ByVal t As UnitType) As Double
            Select Case t
                Case UnitType.Point : Return 1.0
                Case UnitType.Pica : Return 12.0
                Case UnitType.Inch : Return 72.0
                Case UnitType.Mm : Return 72.0 / 25.4
                Case UnitType.Cm : Return 72.0 / 2.54
                Case Else : Return 72.0 / 96.0
            End Select
        End Function

        ''' <summary>The same length in another unit.</summary>
        Public Function [To](ByVal type As UnitType) As Unit
            If type = _type Then Return Me
            Return New Unit(_value * PointsPer(_type) / PointsPer(type), type)
        End Function

        Friend ReadOnly Property Points() As Double
            Get
                Return _value * PointsPer(_type)
            End Get
        End Property

        ''' <summary>The sum in this unit's type (a zero left side takes the right side's type).</summary>
        Public Function Add(ByVal u As Unit) As Unit
            Dim t As UnitType = If(_value = 0, u.Type, _type)
            Return New Unit(Me.To(t).Value + u.To(t).Value, t)
        End Function

        Public Function Subtract(ByVal u As Unit) As Unit
            Dim t As UnitType = If(_value = 0, u.Type, _type)
            Return New Unit(Me.To(t).Value - u.To(t).Value, t)
        End Function

        Public Shared Operator +(ByVal a As Unit, ByVal b As Unit) As Unit
            Return a.Add(b)
        End Operator

        Public Shared Operator -(ByVal a As Unit, ByVal b As Unit) As Unit
            Return a.Subtract(b)
        End Operator

        Public Shared Operator =(ByVal a As Unit, ByVal b As Unit) As Boolean
            Return Math.Abs(a.Points - b.Points) < 0.000001
        End Operator

        Public Shared Operator <>(ByVal a As Unit, ByVal b As Unit) As Boolean
            Return Not a = b
        End Operator

        Public Overrides Function Equals(ByVal obj As Object) As Boolean
            Return TypeOf obj Is Unit AndAlso CType(obj, Unit) = Me
        End Function

        Public Overrides Function GetHashCode() As Integer
            Return Points.GetHashCode()
        End Function

        Public Overrides Function ToString() As String
            Dim suffix As String
            Select Case _type
                Case UnitType.Point : suffix = "pt"
                Case UnitType.Pica : suffix = "pc"
                Case UnitType.Inch : suffix = "in"
                Case UnitType.Mm : suffix = "mm"
                Case UnitType.Cm : suffix = "cm"
                Case Else : suffix = "px"
            End Select
            Return _value.ToString(Globalization.CultureInfo.InvariantCulture) & suffix
        End Function
    End Structure

    Public Structure SizeU
        Private _width As Unit
        Private _height As Unit

        Public Sub New(ByVal width As Unit, ByVal height As Unit)
            _width = width
            _height = height
        End Sub

        Public Property Width() As Unit
            Get
                Return _width
            End Get
            Set(ByVal value As Unit)
                _width = value
            End Set
        End Property

        Public Property Height() As Unit
            Get
                Return _height
            End Get
            Set(ByVal value As Unit)
                _height = value
            End Set
        End Property
    End Structure

    Public Class MarginsU
        Public Property Left As Unit
        Public Property Right As Unit
        Public Property Top As Unit
        Public Property Bottom As Unit

        Public Sub New()
        End Sub

        Public Sub New(ByVal left As Unit, ByVal right As Unit, ByVal top As Unit, ByVal bottom As Unit)
            Me.Left = left
            Me.Right = right
            Me.Top = top
            Me.Bottom = bottom
        End Sub
    End Class

    ''' <summary>Style of a report item or of a formatting rule.</summary>
    Public Class Style
        ''' <summary>
        ''' The plain renderers of this stub read only Font.Bold and Font.Size from a style. Color
        ''' and TextAlign never reach the output, and Visible here hides nothing, because only the
        ''' item's own Visible is checked. Telerik applies all of them.
        ''' </summary>
        Public Property Font As New FontInfo
        Public Property Color As System.Drawing.Color = System.Drawing.Color.Black
        Public Property TextAlign As HorizontalAlign = HorizontalAlign.Left
        Public Property Visible As Boolean = True

        Public Class FontInfo
            Public Property Size As New Unit(10, UnitType.Point)
            Public Property Bold As Boolean
        End Class
    End Class

    Public Class FormattingRule
        Public Property Filters As New Telerik.Reporting.Data.FilterCollection
        Public Property Style As New Global.Telerik.Reporting.Drawing.Style
    End Class

End Namespace
