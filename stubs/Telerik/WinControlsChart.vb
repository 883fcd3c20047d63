' Stand-in for Telerik UI for WinForms (not served here): only what this project's files call.
Imports System.ComponentModel

Namespace Telerik.WinControls.UI

    Public Enum ChartAreaType
        Cartesian
        Pie
    End Enum

    Public Enum ChartSelectionMode
        None
        SingleDataPoint
        MultipleDataPoints
    End Enum

    ''' <summary>A series: which table of the chart's DataSource (DataMember) and which fields give
    ''' its values and categories.</summary>
    Public MustInherit Class ChartSeries
        Public Property Name As String = ""
        Public Property LegendTitle As String = ""
        Public Property ValueMember As String = ""
        Public Property CategoryMember As String = ""
        Public Property DataMember As String = ""
        Public Property DisplayMember As String = ""

        ''' <summary>The series' points as (category, value), read from the chart's source.</summary>
        Friend Function Points(ByVal source As Object) As List(Of KeyValuePair(Of String, Double))
            Dim tbl As DataTable = Nothing
            If TypeOf source Is DataSet Then
                Dim ds As DataSet = DirectCast(source, DataSet)
                If ds.Tables.Contains(DataMember) Then tbl = ds.Tables(DataMember) Else If ds.Tables.Count > 0 Then tbl = ds.Tables(0)
            ElseIf TypeOf source Is DataTable Then
                tbl = DirectCast(source, DataTable)
            ElseIf TypeOf source Is DataView Then
                tbl = DirectCast(source, DataView).ToTable()
            End If
            Dim l As New List(Of KeyValuePair(Of String, Double))
            If tbl Is Nothing OrElse Not tbl.Columns.Contains(ValueMember) Then Return l
            Dim catCol As String = If(CategoryMember.Length > 0, CategoryMember, DisplayMember)
            For Each r As DataRow In tbl.Rows
                If r.RowState = DataRowState.Deleted Then Continue For
                Dim cat As String = If(catCol.Length > 0 AndAlso tbl.Columns.Contains(catCol), Convert.ToString(r(catCol)), CStr(l.Count + 1))
                Dim v As Double = If(IsDBNull(r(ValueMember)), 0, Convert.ToDouble(r(ValueMember)))
                l.Add(New KeyValuePair(Of String, Double)(cat, v))
            Next
            Return l
        End Function

        Friend ReadOnly Property Title As String
            Get
                If LegendTitle.Length > 0 Then Return LegendTitle
                If Name.Length > 0 Then Return Name
                Return ValueMember
            End Get
        End Property
    End Class

    Public Class BarSeries : Inherits ChartSeries
        Public Sub New()
        End Sub
        Public Sub New(ByVal valueMember As String, ByVal categoryMember As String)
            Me.ValueMember = valueMember : Me.CategoryMember = categoryMember
        End Sub
    End Class

    Public Class LineSeries : Inherits ChartSeries
        Public Sub New()
        End Sub
        Public Sub New(ByVal valueMember As String)
            Me.ValueMember = valueMember
        End Sub
        Public Sub New(ByVal valueMember As String, ByVal categoryMember As String)
            Me.ValueMember = valueMember : Me.CategoryMember = categoryMember
        End Sub
    End Class

    Public Class PieSeries : Inherits ChartSeries
        Public Sub New()
        End Sub
        Public Sub New(ByVal valueMember As String)
            Me.ValueMember = valueMember
        End Sub
    End Class

    Public Class ChartSeriesCollection : Inherits System.Collections.ObjectModel.Collection(Of ChartSeries)
    End Class

    ''' <summary>Draws its series from DataSource with plain GDI+: grouped bars and lines over
    ''' categories on a Cartesian area, or the first series as a pie.</summary>
    Public Class RadChartView : Inherits Control : Implements ISupportInitialize
        Private Shared ReadOnly Palette As Color() = {Color.SteelBlue, Color.OrangeRed, Color.SeaGreen, Color.Goldenrod, Color.MediumPurple, Color.Teal, Color.IndianRed, Color.SlateGray}
        Private _DataSource As Object

        Public ReadOnly Property Series As New ChartSeriesCollection
        Public Property AreaType As ChartAreaType = ChartAreaType.Cartesian
        ''' <summary>
        ''' SelectionMode is stored but nothing in this stub reads it, so clicks never select
        ''' points, unlike Telerik, where SingleDataPoint or MultipleDataPoints lets the user select
        ''' data points.
        ''' </summary>
        Public Property SelectionMode As ChartSelectionMode
        ''' <summary>
        ''' ShowTrackBall is stored but never read when painting, so no trackball appears, unlike
        ''' Telerik, where turning it on shows the values of the points under the mouse.
        ''' </summary>
        Public Property ShowTrackBall As Boolean
        Public Property ShowLegend As Boolean = True
        ''' <summary>
        ''' ThemeName is kept and ignored here, while Telerik restyles the control with the named
        ''' theme.
        ''' </summary>
        Public Property ThemeName As String = ""

        Public Sub New()
            DoubleBuffered = True
            BackColor = Color.White
            ResizeRedraw = True
        End Sub

        Public Property DataSource As Object
            Get
                Return _DataSource
            End Get
            Set(ByVal value As Object)
                _DataSource = value
                Invalidate()
            End Set
        End Property

        Public Sub SuspendUpdate()
        End Sub

        Public Sub ResumeUpdate()
            Invalidate()
        End Sub

        Protected Overrides Sub OnPaint(ByVal e As PaintEventArgs)
            MyBase.OnPaint(e)
            If Series.Count = 0 OrElse _DataSource Is Nothing Then Return
            Dim g As Graphics = e.Graphics
            g.SmoothingMode = Drawing2D.SmoothingMode.AntiAlias
            Dim area As New Rectangle(50, 20, Math.Max(10, Width - 70 - If(ShowLegend, 120, 0)), Math.Max(10, Height - 70))
            If ShowLegend Then
                For i As Integer = 0 To Series.Count - 1
                    Using b As New SolidBrush(Palette(i Mod Palette.Length))
                        g.FillRectangle(b, area.Right + 20, 20 + i * 20, 12, 12)
                    End Using
                    g.DrawString(Series(i).Title, Font, Brushes.Black, area.Right + 36, 18 + i * 20)
                Next
            End If
            If AreaType = ChartAreaType.Pie Then DrawPie(g, area) Else DrawCartesian(g, area)
        End Sub

        Private Sub DrawPie(ByVal g As Graphics, ByVal area As Rectangle)
            Dim pts As List(Of KeyValuePair(Of String, Double)) = Series(0).Points(_DataSource)
            Dim total As Double = pts.Sum(Function(p) Math.Abs(p.Value))
            If total = 0 Then Return
            Dim d As Integer = Math.Min(area.Width, area.Height)
            Dim r As New Rectangle(area.X + (area.Width - d) \ 2, area.Y + (area.Height - d) \ 2, d, d)
            Dim start As Single = -90
            For i As Integer = 0 To pts.Count - 1
                Dim sweep As Single = CSng(360 * Math.Abs(pts(i).Value) / total)
                Using b As New SolidBrush(Palette(i Mod Palette.Length))
                    g.FillPie(b, r, start, sweep)
                End Using
                Dim mid As Double = (start + sweep / 2) * Math.PI / 180
                Dim lx As Single = CSng(r.X + d / 2 + Math.Cos(mid) * d / 3)
                Dim ly As Single = CSng(r.Y + d / 2 + Math.Sin(mid) * d / 3)
                g.DrawString(pts(i).Key, Font, Brushes.Black, lx, ly)
                start += sweep
            Next
        End Sub

        Private Sub DrawCartesian(ByVal g As Graphics, ByVal area As Rectangle)
            Dim data As New List(Of List(Of KeyValuePair(Of String, Double)))
            Dim cats As New List(Of String)
            For Each s As ChartSeries In Series
                Dim pts As List(Of KeyValuePair(Of String, Double)) = s.Points(_DataSource)
                data.Add(pts)
                For Each p As KeyValuePair(Of String, Double) In pts
                    If Not cats.Contains(p.Key) Then cats.Add(p.Key)
                Next
            Next
            If cats.Count = 0 Then Return
            Dim maxV As Double = 0, minV As Double = 0
            For Each pts As List(Of KeyValuePair(Of String, Double)) In data
                For Each p As KeyValuePair(Of String, Double) In pts
                    maxV = Math.Max(maxV, p.Value) : minV = Math.Min(minV, p.Value)
                Next
            Next
            If maxV = minV Then maxV = minV + 1
            Dim yOf As Func(Of Double, Single) = Function(v) CSng(area.Bottom - (v - minV) / (maxV - minV) * area.Height)
            g.DrawLine(Pens.Black, area.Left, area.Top, area.Left, area.Bottom)
            g.DrawLine(Pens.Black, area.Left, yOf(0), area.Right, yOf(0))
            g.DrawString(maxV.ToString("#,0.##"), Font, Brushes.Black, 2, area.Top - 6)
            g.DrawString(minV.ToString("#,0.##"), Font, Brushes.Black, 2, area.Bottom - 6)

            Dim slot As Single = CSng(area.Width / cats.Count)
            Dim barSeries As List(Of Integer) = Enumerable.Range(0, Series.Count).Where(Function(i) TypeOf Series(i) Is BarSeries).ToList()
            Dim barW As Single = slot * 0.8F / Math.Max(1, barSeries.Count)
            For c As Integer = 0 To cats.Count - 1
                g.DrawString(cats(c), Font, Brushes.Black, New RectangleF(area.Left + c * slot, area.Bottom + 4, slot, 30))
            Next
            For si As Integer = 0 To Series.Count - 1
                Dim col As Color = Palette(si Mod Palette.Length)
                Dim pts As List(Of KeyValuePair(Of String, Double)) = data(si)
                If TypeOf Series(si) Is BarSeries Then
                    Dim k As Integer = barSeries.IndexOf(si)
                    Using b As New SolidBrush(col)
                        For Each p As KeyValuePair(Of String, Double) In pts
                            Dim x As Single = area.Left + cats.IndexOf(p.Key) * slot + slot * 0.1F + k * barW
                            Dim y1 As Single = yOf(Math.Max(0, p.Value)), y0 As Single = yOf(Math.Min(0, p.Value))
                            g.FillRectangle(b, x, y1, barW, Math.Max(1, y0 - y1))
                        Next
                    End Using
                Else
                    Dim line As New List(Of PointF)
                    For Each p As KeyValuePair(Of String, Double) In pts
                        line.Add(New PointF(area.Left + cats.IndexOf(p.Key) * slot + slot / 2, yOf(p.Value)))
                    Next
                    Using pen As New Pen(col, 2)
                        If line.Count > 1 Then g.DrawLines(pen, line.ToArray())
                        For Each pt As PointF In line
                            g.DrawEllipse(pen, pt.X - 3, pt.Y - 3, 6, 6)
                        Next
                    End Using
                End If
            Next
        End Sub

        Public Sub BeginInit() Implements ISupportInitialize.BeginInit
        End Sub
        Public Sub EndInit() Implements ISupportInitialize.EndInit
        End Sub
    End Class

End Namespace
