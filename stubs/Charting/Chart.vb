' Stand-in for the Chart control of System.Windows.Forms.DataVisualization.Charting. Mono ships
' that assembly as an empty shell (ChartAreas.Add throws NotImplementedException), so the
' program references this library instead. It holds only the types and members the program uses
' and draws line series against their axes, with a grid and a legend.
Imports System.Collections.ObjectModel
Imports System.ComponentModel
Imports System.Drawing
Imports System.Drawing.Drawing2D
Imports System.Windows.Forms

Namespace System.Windows.Forms.DataVisualization.Charting

    Public Enum AxisEnabled
        Auto
        [True]
        [False]
    End Enum

    Public Enum AxisType
        Primary
        Secondary
    End Enum

    Public Enum ChartDashStyle
        NotSet
        Dash
        DashDot
        DashDotDot
        Dot
        Solid
    End Enum

    Public Enum GradientStyle
        None
        LeftRight
        TopBottom
        Center
        DiagonalLeft
        DiagonalRight
        HorizontalCenter
        VerticalCenter
    End Enum

    Public Enum MarkerStyle
        None
        Square
        Circle
        Diamond
        Triangle
        Cross
        Star4
        Star5
        Star6
        Star10
    End Enum

    ''' <summary>
    ''' Only four of the library's chart types exist here, so their numeric values differ from those
    ''' of the library's SeriesChartType, which has Bubble between FastPoint and Line and FastLine
    ''' further down.
    ''' </summary>
    Public Enum SeriesChartType
        Point
        FastPoint
        Line
        FastLine
    End Enum

    Public Class Grid
        Public Property LineColor As Color = Color.Black
        Public Property Enabled As Boolean = True
    End Class

    ''' <summary>An axis range; NaN Minimum, Maximum or Interval mean "from the data".</summary>
    Public Class Axis
        Public Property Minimum As Double = Double.NaN
        Public Property Maximum As Double = Double.NaN
        Public Property Interval As Double = Double.NaN
        Public Property IntervalOffset As Double = 0
        Public Property Enabled As AxisEnabled = AxisEnabled.Auto
        Public ReadOnly Property MajorGrid As New Grid
    End Class

    ''' <summary>Position and size in percent of the chart.</summary>
    Public Class ElementPosition
        Public Property X As Single
        Public Property Y As Single
        Public Property Width As Single = 100
        Public Property Height As Single = 100

        Public Sub New()
        End Sub

        Public Sub New(x As Single, y As Single, width As Single, height As Single)
            Me.X = x
            Me.Y = y
            Me.Width = width
            Me.Height = height
        End Sub
    End Class

    Public Class ChartArea
        Public Property Name As String = ""
        Public Property Position As New ElementPosition
        Public ReadOnly Property AxisX As New Axis
        Public ReadOnly Property AxisY As New Axis
        ''' <summary>
        ''' The secondary Y axis starts disabled here, unlike the library, where it starts at Auto.
        ''' OnPaint's labels for it therefore appear only when Enabled is set to True, even if
        ''' series are bound to it.
        ''' </summary>
        Public ReadOnly Property AxisY2 As New Axis With {.Enabled = AxisEnabled.False}
        Public Property BackColor As Color = Color.White
        Public Property BackSecondaryColor As Color = Color.White
        Public Property BackGradientStyle As GradientStyle
        Public Property BorderColor As Color = Color.Black
        Public Property BorderDashStyle As ChartDashStyle
        Public Property BorderWidth As Integer = 1
        Public Property ShadowOffset As Integer
    End Class

    Public Class Legend
        Public Property Name As String = ""
    End Class

    Public Class DataPointCollection
        Friend ReadOnly X As New List(Of Double)
        Friend ReadOnly Y As New List(Of Double)
        Friend Owner As Chart

        Public Function AddXY(xValue As Double, yValue As Double) As Integer
            X.Add(xValue)
            Y.Add(yValue)
            If Owner IsNot Nothing Then Owner.Invalidate()
            Return X.Count - 1
        End Function

        Public Sub Clear()
            X.Clear()
            Y.Clear()
            If Owner IsNot Nothing Then Owner.Invalidate()
        End Sub

        Public ReadOnly Property Count As Integer
            Get
                Return X.Count
            End Get
        End Property
    End Class

    Public Class Series
        Public Property Name As String = ""
        Public Property ChartArea As String = ""
        Public Property Legend As String = ""
        Public Property IsVisibleInLegend As Boolean = True
        Public Property YAxisType As AxisType
        ''' <summary>
        ''' A new series defaults to Point in this stub, whereas in the library it defaults to
        ''' Column.
        ''' </summary>
        Public Property ChartType As SeriesChartType = SeriesChartType.Point
        Public Property BorderWidth As Integer = 1
        Public Property Color As Color = Color.Empty
        Public Property BorderDashStyle As ChartDashStyle
        Public Property MarkerStyle As MarkerStyle
        Public Property MarkerSize As Integer = 5
        Public ReadOnly Property Points As New DataPointCollection

        Public Sub New()
        End Sub

        Public Sub New(name As String)
            Me.Name = name
        End Sub
    End Class

    Public Class SeriesCollection
        Inherits Collection(Of Series)
        Private ReadOnly Owner As Chart

        Friend Sub New(owner As Chart)
            Me.Owner = owner
        End Sub

        Public Overloads Function Add(name As String) As Series
            Dim s As New Series(name)
            Add(s)
            Return s
        End Function

        Default Public Overloads ReadOnly Property Item(name As String) As Series
            Get
                For Each s As Series In Me
                    If s.Name = name Then Return s
                Next
                Throw New ArgumentException("No series named " & name)
            End Get
        End Property

        Protected Overrides Sub InsertItem(index As Integer, item As Series)
            item.Points.Owner = Owner
            MyBase.InsertItem(index, item)
            Owner.Invalidate()
        End Sub

        Protected Overrides Sub ClearItems()
            MyBase.ClearItems()
            Owner.Invalidate()
        End Sub
    End Class

    Public Class Chart
        Inherits Control
        Implements ISupportInitialize

        Private Shared ReadOnly Palette As Color() = {Color.SteelBlue, Color.OrangeRed, Color.SeaGreen, Color.Goldenrod, Color.Purple}

        Public ReadOnly Property ChartAreas As New Collection(Of ChartArea)
        Public ReadOnly Property Legends As New Collection(Of Legend)
        Public ReadOnly Property Series As SeriesCollection
        Public Property BackImageTransparentColor As Color
        Public Property BackSecondaryColor As Color

        Public Sub New()
            Series = New SeriesCollection(Me)
            SetStyle(ControlStyles.SupportsTransparentBackColor Or ControlStyles.OptimizedDoubleBuffer Or ControlStyles.AllPaintingInWmPaint Or ControlStyles.ResizeRedraw, True)
        End Sub

        Public Sub BeginInit() Implements ISupportInitialize.BeginInit
        End Sub

        Public Sub EndInit() Implements ISupportInitialize.EndInit
        End Sub

        ''' <summary>The color set on series i, or one of the palette.</summary>
        Private Function SeriesColor(i As Integer) As Color
            Return If(Series(i).Color.IsEmpty, Palette(i Mod Palette.Length), Series(i).Color)
        End Function

        ''' <summary>The axis range: the set limits, or the extent of the data drawn against it.</summary>
        Private Shared Function Range(axis As Axis, values As IEnumerable(Of Double)) As Double()
            Dim lo As Double = axis.Minimum
            Dim hi As Double = axis.Maximum
            Dim finite = values.Where(Function(v) Not Double.IsNaN(v) AndAlso Not Double.IsInfinity(v)).ToList()
            If Double.IsNaN(lo) Then lo = If(finite.Count > 0, finite.Min(), 0)
            If Double.IsNaN(hi) Then hi = If(finite.Count > 0, finite.Max(), 1)
            If hi <= lo Then hi = lo + 1
            Return {lo, hi}
        End Function

        ''' <summary>Grid positions: every Interval from Minimum shifted by IntervalOffset, or 10 steps.</summary>
        Private Shared Function GridLines(axis As Axis, lo As Double, hi As Double) As List(Of Double)
            Dim stepSize As Double = If(Double.IsNaN(axis.Interval) OrElse axis.Interval <= 0, (hi - lo) / 10, axis.Interval)
            Dim first As Double = lo + (((axis.IntervalOffset Mod stepSize) + stepSize) Mod stepSize)
            Dim lines As New List(Of Double)
            Dim v As Double = first
            Do While v <= hi + stepSize * 0.000001 AndAlso lines.Count < 200
                lines.Add(v)
                v += stepSize
            Loop
            Return lines
        End Function

        Protected Overrides Sub OnPaint(e As PaintEventArgs)
            MyBase.OnPaint(e)
            If ChartAreas.Count = 0 Then Return
            Dim g As Graphics = e.Graphics
            ' Only the first chart area is drawn, and every series is plotted in it.
            ' Series.ChartArea and Series.Legend are never read, unlike in the library, which
            ' draws each area with the series assigned to it.
            Dim area As ChartArea = ChartAreas(0)
            Dim outer As New RectangleF(area.Position.X * Width / 100.0F, area.Position.Y * Height / 100.0F, area.Position.Width * Width / 100.0F, area.Position.Height * Height / 100.0F)
            Dim plot As New RectangleF(outer.X + 50, outer.Y + 10, Math.Max(1, outer.Width - 100), Math.Max(1, outer.Height - 35))
            ' BackSecondaryColor, BackGradientStyle, BorderDashStyle and ShadowOffset of the area
            ' are never used when painting, so gradients, dashed borders and shadows that the
            ' library would render do not appear.
            Using back As New SolidBrush(area.BackColor)
                g.FillRectangle(back, plot)
            End Using

            Dim primary = Series.Where(Function(s) s.YAxisType = AxisType.Primary)
            Dim secondary = Series.Where(Function(s) s.YAxisType = AxisType.Secondary)
            Dim xr As Double() = Range(area.AxisX, Series.SelectMany(Function(s) s.Points.X))
            Dim yr As Double() = Range(area.AxisY, primary.SelectMany(Function(s) s.Points.Y))
            Dim y2r As Double() = Range(area.AxisY2, secondary.SelectMany(Function(s) s.Points.Y))
            Dim px = Function(x As Double) CSng(plot.Left + (x - xr(0)) / (xr(1) - xr(0)) * plot.Width)
            Dim py = Function(y As Double, r As Double()) CSng(plot.Bottom - (y - r(0)) / (r(1) - r(0)) * plot.Height)

            ' Grid and axis labels
            Using gridPen As New Pen(area.AxisX.MajorGrid.LineColor)
                For Each x As Double In GridLines(area.AxisX, xr(0), xr(1))
                    If area.AxisX.MajorGrid.Enabled Then g.DrawLine(gridPen, px(x), plot.Top, px(x), plot.Bottom)
                    g.DrawString(x.ToString("G4"), Font, Brushes.Black, px(x) - 12, plot.Bottom + 3)
                Next
            End Using
            Using gridPen As New Pen(area.AxisY.MajorGrid.LineColor)
                For Each y As Double In GridLines(area.AxisY, yr(0), yr(1))
                    If area.AxisY.MajorGrid.Enabled Then g.DrawLine(gridPen, plot.Left, py(y, yr), plot.Right, py(y, yr))
                    g.DrawString(y.ToString("G4"), Font, Brushes.Black, outer.X + 2, py(y, yr) - 6)
                Next
            End Using
            If area.AxisY2.Enabled = AxisEnabled.True OrElse (area.AxisY2.Enabled = AxisEnabled.Auto AndAlso secondary.Any()) Then
                For Each y As Double In GridLines(area.AxisY2, y2r(0), y2r(1))
                    g.DrawString(y.ToString("G4"), Font, Brushes.Black, plot.Right + 3, py(y, y2r) - 6)
                Next
            End If
            Using border As New Pen(area.BorderColor, area.BorderWidth)
                g.DrawRectangle(border, plot.X, plot.Y, plot.Width, plot.Height)
            End Using

            ' Series, clipped to the plot
            g.SetClip(plot)
            For i As Integer = 0 To Series.Count - 1
                Dim s As Series = Series(i)
                Dim r As Double() = If(s.YAxisType = AxisType.Secondary, y2r, yr)
                Dim color As Color = SeriesColor(i)
                Dim pts(s.Points.Count - 1) As PointF
                For k As Integer = 0 To pts.Length - 1
                    pts(k) = New PointF(px(s.Points.X(k)), py(s.Points.Y(k), r))
                Next
                Using pen As New Pen(color, Math.Max(1, s.BorderWidth))
                    ' Only Dash is turned into a dashed pen. Dot, DashDot and DashDotDot draw as
                    ' solid lines, whereas the library draws each of these styles.
                    If s.BorderDashStyle = ChartDashStyle.Dash Then pen.DashStyle = DashStyle.Dash
                    If s.ChartType = SeriesChartType.Line Or s.ChartType = SeriesChartType.FastLine Then
                        If pts.Length > 1 Then g.DrawLines(pen, pts)
                    End If
                End Using
                If s.MarkerStyle <> MarkerStyle.None Or s.ChartType = SeriesChartType.Point Then
                    Using brush As New SolidBrush(color)
                        Dim m As Single = Math.Max(1, s.MarkerSize) / 2.0F
                        For Each p As PointF In pts
                            ' Every marker style is drawn as a filled square of MarkerSize pixels,
                            ' unlike the library, which draws circles, diamonds, triangles,
                            ' crosses and stars.
                            g.FillRectangle(brush, p.X - m, p.Y - m, 2 * m, 2 * m)
                        Next
                    End Using
                End If
            Next
            g.ResetClip()

            ' Legend
            Dim ly As Single = plot.Top + 4
            For i As Integer = 0 To Series.Count - 1
                If Not Series(i).IsVisibleInLegend Or Legends.Count = 0 Then Continue For
                Using brush As New SolidBrush(SeriesColor(i))
                    g.FillRectangle(brush, plot.Right - 90, ly + 4, 10, 4)
                End Using
                g.DrawString(Series(i).Name, Font, Brushes.Black, plot.Right - 76, ly)
                ly += 14
            Next
        End Sub

    End Class

End Namespace
