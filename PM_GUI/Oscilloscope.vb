' Shows the current recording held in Form1.WP.CurrentMemoryParameters as a chart with one black
' curve (power, DOP or speed) and three Stokes curves, and lets the user zoom, pan, reload and
' save it. The visible window is kept in FigParam as a center and a span in nanoseconds. The zoom
' and shift handlers change FigParam and then call Data_Replot_zoom, which fits the window inside
' the record, finds the sample range, picks a time unit and rebuilds every chart series.
' Data_Reload either reads a file and shows the whole record, or sets address flags on Form1.WP to
' ask for a load from device memory. Closing the form by the user only hides it, so its state is
' kept between showings.
Imports System.Windows.Forms.DataVisualization.Charting
Imports System.Windows
Imports System.Math
Imports System.IO

Public Class Oscilloscope
    ''' <summary>
    ''' Set while ComboBoxBlackCurve's handler changes the averaging selection, so
    ''' ComboBoxSpeedAveraging's handler skips its own replot and only one redraw happens.
    ''' </summary>
    Private ControlBypass As Boolean = False
    ''' <summary>
    ''' FirstIndex and LastIndex are set by Data_Replot_zoom to the first and last sample indexes of
    ''' the shown window.
    ''' </summary>
    Public FirstIndex As Integer = 0
    Public LastIndex As Integer = 0

    ''' <summary>
    ''' View state shared by every zoom, shift and replot method; Data_Replot_zoom rewrites it to
    ''' the window that was actually drawn.
    ''' </summary>
    Public FigParam As FigParamClass = New FigParamClass
    Public FFT_IsShown As Boolean = False

    ''' <summary>
    ''' Center and span of the visible time window, in the same nanosecond units as TimeStamps_ns.
    ''' </summary>
    Public Class FigParamClass
        Public MemoryDataCenter_ns As ULong
        Public TimeSpan_ns As ULong
    End Class

    ''' <summary>
    ''' Setting the index raises SelectedIndexChanged, which disables the speed-averaging controls
    ''' and may trigger a replot.
    ''' </summary>
    Private Sub Oscilloscope_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        ComboBoxBlackCurve.SelectedIndex = 0
    End Sub

    ''' <summary>
    ''' Only a user close is cancelled and turned into a hide; other close reasons, such as
    ''' application exit, let the form close normally.
    ''' </summary>
    Private Sub Oscilloscope_FormClosing(sender As Object, e As FormClosingEventArgs) Handles MyBase.FormClosing
        If e.CloseReason = CloseReason.UserClosing Then
            e.Cancel = True
            Form1.OscilloscopeIsShown = False
            Me.Hide()
            Form1.Activate()
        End If
    End Sub

    ''' <summary>
    ''' Keeps the chart and lower panel matched to the form size; at the 766 x 577 design size the
    ''' chart is 754 x 446 and the panel sits at y = 475. Max(…, 0) stops negative sizes when the
    ''' form is made very small.
    ''' </summary>
    Private Sub Form1_ResizeEnd(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Resize
        Dim currentform As Control = CType(sender, Control)
        If Me.WindowState <> FormWindowState.Minimized Then
            Chart1.Width = max(currentform.Size.Width - 766 + 754, 0)
            Chart1.Height = max(currentform.Size.Height - 577 + 446, 0)
            PanelScopeControls2.Location = New Point(PanelScopeControls2.Location.X, max(currentform.Size.Height - 577 + 475, 0))

        End If

    End Sub

    ''' <summary>
    ''' Resets the view to the whole record: span = last minus first timestamp, center = their
    ''' midpoint. For example, timestamps 1000 to 5000 give span 4000 and center 3000.
    ''' </summary>
    Public Sub Data_Replot_zoomtotal()
        Dim tmin As ULong = Form1.WP.CurrentMemoryParameters.TimeStamps_ns(0)
        Dim tmax As ULong = Form1.WP.CurrentMemoryParameters.TimeStamps_ns(Form1.WP.CurrentMemoryParameters.DataMaxIndex)
        FigParam.TimeSpan_ns = tmax - tmin
        FigParam.MemoryDataCenter_ns = Floor(((Form1.WP.CurrentMemoryParameters.TimeStamps_ns(0) + Form1.WP.CurrentMemoryParameters.TimeStamps_ns(Form1.WP.CurrentMemoryParameters.DataMaxIndex)) / 2))

        Data_Replot_zoom()
    End Sub

    ''' <summary>
    ''' Redraws the chart for the window in FigParam. The form is disabled and DoEvents is called
    ''' first so the "Generating Plot..." text is painted before the long work starts.
    ''' </summary>
    Private Sub Data_Replot_zoom()
        Cursor = Cursors.WaitCursor
        Enabled = False
        LabelSpan.Text = "Generating Plot..."
        Application.DoEvents()


        ' The window is [center - span/2, center + span/2], computed in floating point and then
        ' converted to Long so it may go below zero before being shifted.
        Dim tmin As Long = CLng(FigParam.MemoryDataCenter_ns - FigParam.TimeSpan_ns / 2)
        Dim tmax As Long = CLng(FigParam.MemoryDataCenter_ns + FigParam.TimeSpan_ns / 2)
        Dim yPowerStokes() As Single
        Dim i As Integer

        'If outside the time record, the time appliying window is shifted
        If tmin < Form1.WP.CurrentMemoryParameters.TimeStamps_ns(0) Then
            Dim tdelta As Long
            tdelta = Form1.WP.CurrentMemoryParameters.TimeStamps_ns(0) - tmin
            tmin = tmin + tdelta
            tmax = tmax + tdelta
        End If
        ' A window that runs past either end is slid back without changing its width. For example,
        ' with a record from 1000 to 2000, center 1100 and span 600, the window 800–1400 becomes
        ' 1000–1600. Only a span wider than the whole record needs the clamp that follows.
        If tmax > Form1.WP.CurrentMemoryParameters.TimeStamps_ns(Form1.WP.CurrentMemoryParameters.DataMaxIndex) Then
            Dim tdelta As Long
            tdelta = tmax - Form1.WP.CurrentMemoryParameters.TimeStamps_ns(Form1.WP.CurrentMemoryParameters.DataMaxIndex)
            tmin = tmin - tdelta
            tmax = tmax - tdelta
        End If
        'If still outside of defined time frame: limit
        tmin = CLng(max(tmin, Form1.WP.CurrentMemoryParameters.TimeStamps_ns(0)))
        tmax = CLng(min(tmax, Form1.WP.CurrentMemoryParameters.TimeStamps_ns(Form1.WP.CurrentMemoryParameters.DataMaxIndex)))
        ' The span and center are stored back so later zoom and shift steps start from the window
        ' that was really drawn.
        FigParam.TimeSpan_ns = CULng(tmax - tmin)
        FigParam.MemoryDataCenter_ns = CULng((tmax + tmin) / 2)  'Re-calculating the center to show, may be different from the input as 2 last args especially if the extend was modified.

        Dim k As Integer

        ' Sized to the whole record so samples keep their absolute indexes, but only FirstIndex to
        ' LastIndex are filled.
        ReDim yPowerStokes(0 To Form1.WP.CurrentMemoryParameters.DataMaxIndex)
        FirstIndex = 0
        LastIndex = 0
        ' Assumes timestamps rise with the index. FirstIndex becomes the last sample at or before
        ' tmin, and LastIndex the last sample at or before tmax; both stay 0 if no sample
        ' qualifies.
        For k = 0 To Form1.WP.CurrentMemoryParameters.DataMaxIndex
            If Form1.WP.CurrentMemoryParameters.TimeStamps_ns(k) <= tmin Then
                FirstIndex = k
            End If
            If Form1.WP.CurrentMemoryParameters.TimeStamps_ns(k) <= tmax Then
                LastIndex = k
            End If
        Next

        Dim Scaling As Double = 1

        Dim Unit As String = " ns"
        ' Picks the largest unit for which the span is above the threshold. For example, a span of
        ' 10 s (1e10 ns) is above 5e9, so the axis is shown in seconds with Scaling = 1e9. Spans
        ' of 5 µs or less stay in ns with Scaling 1.
        If FigParam.TimeSpan_ns > (5 * 24 * 60 * 60 * 1000000000UL) Then
            Scaling = 24 * 60 * 60 * 1000000000UL
            Unit = " d"
        ElseIf FigParam.TimeSpan_ns > (30 * 60 * 60 * 1000000000UL) Then
            Scaling = 60 * 60 * 1000000000UL
            Unit = " h"
        ElseIf FigParam.TimeSpan_ns > (200 * 60 * 1000000000UL) Then
            Scaling = 60 * 1000000000UL
            Unit = " min"
        ElseIf FigParam.TimeSpan_ns > (5 * 1000000000UL) Then
            Scaling = 1000000000UL
            Unit = " s"
        ElseIf FigParam.TimeSpan_ns > (5UL * 1000000UL) Then
            Scaling = 1000000.0
            Unit = " ms"
        ElseIf FigParam.TimeSpan_ns > (5UL * 1000UL) Then
            Scaling = 1000.0
            Unit = " us"
        End If

        ' Selection index 0 draws power or DOP from Data1; any other index computes a speed from
        ' Data2 to Data4.
        If ComboBoxBlackCurve.SelectedIndex = 0 Then


            ' When Data1PowerDOP is zero, Data1 is treated as power and normalized to the largest
            ' value in the window, so the curve peaks at 1.
            If Form1.WP.CurrentMemoryParameters.Data1PowerDOP = 0 Then


                'Power. In this case, the data1 corresponds to the power.
                Dim tdelta As Double
                ' Starting at 1 rather than 0 avoids a division by zero when every sample in the
                ' window is 0.
                Dim Data1Max As UInt16 = 1
                For k = FirstIndex To LastIndex
                    If Form1.WP.CurrentMemoryParameters.Data1(k) > Data1Max Then Data1Max = Form1.WP.CurrentMemoryParameters.Data1(k)
                Next
                For k = FirstIndex To LastIndex
                    yPowerStokes(k) = CSng(Form1.WP.CurrentMemoryParameters.Data1(k) / Data1Max)
                Next
                ' The window maximum converted to the label scale. For example, Data1Max 40000
                ' with PowerLeftShift 10 gives 39.06, which is 10 or more, so it is shown as
                ' "0.039 mW". Values from 0.01 up to 10 are printed directly, and smaller ones are
                ' multiplied by 1000.
                tdelta = Data1Max / 2 ^ Form1.WP.CurrentMemoryParameters.PowerLeftShift
                If tdelta >= 10 Then
                    LabelPower.Text = "Power / " + Format((tdelta / 1000), " 0.000") + " mW"
                ElseIf tdelta >= 0.01 Then
                    LabelPower.Text = "Power / " + Format((tdelta), " 0.000") + " uW"
                Else
                    LabelPower.Text = "Power / " + Format((tdelta * 1000), " 0.0") + " nW"
                End If


            Else
                ' DOP mode plots Data1 as a fraction of 65536, which gives values from 0 up to
                ' just below 1.
                For k = FirstIndex To LastIndex
                    yPowerStokes(k) = CSng(Form1.WP.CurrentMemoryParameters.Data1(k) / 65536)
                Next
                LabelPower.Text = "DOP / 2"

            End If
        Else
            Dim VelocitySpeedAveraging As Integer = 1
            ' Averaging length is 8 to the power of the selected index: index 0 gives 1, index 1
            ' gives 8, index 2 gives 64. The Max with 1 turns an empty selection (index -1, giving
            ' 0.125) into 1.
            VelocitySpeedAveraging = CInt(max(1, 2 ^ (Me.ComboBoxSpeedAveraging.SelectedIndex * 3)))

            'Speed. Both Data1 and Data2 are used to calculate the speed. The average of Data2 and Data3 is taken 
            ' in order to get the reference phase position.
            Dim tempData1(0 To LastIndex) As Single 'will contain the reference position in rad
            Dim tempData2(0 To LastIndex) As Single 'will contain the current phase position in rad
            Dim tempData3(0 To LastIndex) As Single 'will contain the current phase position in rad

            ' Maps each 16-bit value around its midpoint into the range -1 to just below 1. For
            ' example, 49152 becomes 0.5 and 32768 becomes 0.
            For i = FirstIndex To LastIndex
                tempData1(i) = CSng((Form1.WP.CurrentMemoryParameters.Data2(i) - 32768) / 32768)
                tempData2(i) = CSng((Form1.WP.CurrentMemoryParameters.Data3(i) - 32768) / 32768)
                tempData3(i) = CSng((Form1.WP.CurrentMemoryParameters.Data4(i) - 32768) / 32768)
            Next i
            Dim tempVelocity(0 To LastIndex) As Single
            Dim V0 As Single

            ' GetVelocity fills tempVelocity over the same absolute index range and returns V0. V0
            ' is used both to normalize the curve and in the label, so the plotted speed is
            ' relative to V0.
            V0 = MatrixAlgorithms.GetVelocity(tempVelocity, FirstIndex, tempData1, tempData2, tempData3, LastIndex, VelocitySpeedAveraging, Form1.WP.CurrentMemoryParameters.ATE)

            For i = FirstIndex To LastIndex
                'This avoids the lag at the end: repeats the last 1 values over the last 1.
                yPowerStokes(i) = (tempVelocity(min(LastIndex - 1, i)) / V0)
            Next i

            ' Speeds above 10000 rad/s are shown in krad/s; for example, V0 = 25000 prints as
            ' "25.00 krad/s".
            If V0 > 10000UI Then
                LabelPower.Text = "Speed /" + Format(V0 / 1000, " 0.00") + " krad/s"
            Else
                LabelPower.Text = "Speed /" + Format(V0, " 0.00") + " rad/s"
            End If
        End If
        ' Right-aligns the label at x = 726, because its width changes with the text.
        LabelPower.Location = New Point(726 - LabelPower.Size.Width, LabelPower.Location.Y)

        ' TimeStampRef_10ns is in 10 ns steps, and dividing by 10 gives DateTime ticks of 100 ns.
        ' The value is built as UTC and converted to local time unless UTC display is selected.
        Dim TimeRef As DateTime = CType(New DateTime(Form1.WP.CurrentMemoryParameters.TimeStampRef_10ns \ 10, DateTimeKind.Utc), DateTime)
        If Not Form1.GUI_DispTimeAsUTC Then TimeRef = TimeRef.ToLocalTime()
        Dim DisplayMs As ULong = (Form1.WP.CurrentMemoryParameters.TimeStampRef_10ns Mod 100000000) \ 100
        Dim DisplayFs As ULong = (Form1.WP.CurrentMemoryParameters.TimeStampRef_10ns Mod 100000000) * 10
        Dim TString As String = "TimeRef: " + TimeRef.ToString("yyyy/MM/dd" + " " + "HH:mm:ss.ffffff")
        If (Form1.GUI_DispTimeAsUTC) Then TString = TString + " UTC "
        LabelTimeRefUTC.Text = TString


        ' The chart is rebuilt only when the record has at least two samples and the window has a
        ' nonzero span; otherwise the previous plot stays on screen.
        If Form1.WP.CurrentMemoryParameters.DataMaxIndex > 0 And FigParam.TimeSpan_ns > 0 Then

            Application.DoEvents()

            'Legends, settings of the lines are all lost every time the chart is cleared.

            With Chart1.ChartAreas(0)

                'The plotting area will take the entire space.
                .Position = New ElementPosition(0, 0, 100, 100)

                'The X axis: timelapse
                .AxisX.MajorGrid.LineColor = Color.LightGray

                'The axis is shifted to be set between the first used data and the last one
                .AxisX.Minimum = Form1.WP.CurrentMemoryParameters.TimeStamps_ns(FirstIndex) / Scaling  'the axis' start values 
                .AxisX.IntervalOffset = CDbl(-Form1.WP.CurrentMemoryParameters.TimeStamps_ns(FirstIndex)) / Scaling - 1000 'shift slightly below for signal visibility

                'The Y1 axis: Black dotted line: Power or DOP
                .AxisY.MajorGrid.LineColor = Color.LightGray

                ' The primary Y axis, used by the three Stokes curves, covers -1.05 to 1.05 to
                ' match their -1 to 1 range.
                .AxisY.IntervalOffset = 0.05
                .AxisY.Maximum = 1.05
                .AxisY.Minimum = -1.05
                .AxisY.Interval = 0.25

                'The x2 axis the 3 stokes 
                .AxisY2.MajorGrid.LineColor = Color.LightGray

                ' The secondary axis covers -0.025 to 1.025 for the normalized black curve. Its
                ' grid is turned off so only the primary grid is drawn.
                .AxisY2.Enabled = DataVisualization.Charting.AxisEnabled.True
                .AxisY2.Interval = 0.25
                .AxisY2.IntervalOffset = 0.025
                .AxisY2.Maximum = 1.025
                .AxisY2.Minimum = -0.025
                .AxisY2.MajorGrid.Enabled = False

                'The background color
                .BackColor = Color.White
                .BackSecondaryColor = Color.White
                .BackGradientStyle = DataVisualization.Charting.GradientStyle.HorizontalCenter
                .BorderColor = Color.Black
                .BorderDashStyle = DataVisualization.Charting.ChartDashStyle.Solid
                .BorderWidth = 1
                .ShadowOffset = 2

            End With

            'The series = the lines seen on the charts

            Chart1.Series.Clear()

            'The power
            Dim LabelString As String
            LabelString = LabelPower.Text
            ' Series are always re-added in the order black curve, Stokes1, Stokes2, Stokes3; the
            ' point loops below address them by these indexes 0 to 3.
            Chart1.Series.Add(LabelString)
            With Chart1.Series(0)
                .IsVisibleInLegend = False ' We don't want to show this in the legend: too much data to display, wouldn't be legible
                .YAxisType = DataVisualization.Charting.AxisType.Secondary 'Power data is displayed along the first axis.
                .ChartType = DataVisualization.Charting.SeriesChartType.Line
                .BorderWidth = 1
                .Color = System.Drawing.Color.Black
                .BorderDashStyle = DataVisualization.Charting.ChartDashStyle.Dash
                .MarkerStyle = DataVisualization.Charting.MarkerStyle.Square
                .MarkerSize = 4
            End With

            'The Stokes 1 curve
            Chart1.Series.Add("Stokes1")
            With Chart1.Series(1)
                .IsVisibleInLegend = False
                .ChartType = DataVisualization.Charting.SeriesChartType.Line
                .BorderWidth = 1
                .Color = System.Drawing.Color.Red
                .BorderDashStyle = DataVisualization.Charting.ChartDashStyle.Dash
                .MarkerStyle = DataVisualization.Charting.MarkerStyle.Square
                .MarkerSize = 4
            End With
            'The Stokes 2 curve
            Chart1.Series.Add("Stokes2")
            With Chart1.Series(2)
                .IsVisibleInLegend = False
                .ChartType = DataVisualization.Charting.SeriesChartType.Line
                .BorderWidth = 1
                .Color = System.Drawing.Color.Blue
                .BorderDashStyle = DataVisualization.Charting.ChartDashStyle.Dash
                .MarkerStyle = DataVisualization.Charting.MarkerStyle.Square
                .MarkerSize = 4
            End With

            'The Stokes 3 curve
            Chart1.Series.Add("Stokes3")
            With Chart1.Series(3)
                .IsVisibleInLegend = False
                .ChartType = DataVisualization.Charting.SeriesChartType.Line
                .BorderWidth = 1
                .Color = System.Drawing.Color.Green
                .BorderDashStyle = DataVisualization.Charting.ChartDashStyle.Dash
                .MarkerStyle = DataVisualization.Charting.MarkerStyle.Square
                .MarkerSize = 4
            End With

            Dim StartTime As DateTime
            StartTime = Now

            'Now populating the data
            If LastIndex - FirstIndex < 4096 Then

                ' With fewer than 4096 samples in the window, every sample is plotted as is.
                Dim ShiftedXPoint As Double = 0
                ' If we have lass data points (grid) than pixels,  just display the raw points
                For i = FirstIndex To LastIndex
                    ShiftedXPoint = Form1.WP.CurrentMemoryParameters.TimeStamps_ns(i) / Scaling

                    Chart1.Series(0).Points.AddXY(ShiftedXPoint, yPowerStokes(i))
                    Chart1.Series(1).Points.AddXY(ShiftedXPoint, (Form1.WP.CurrentMemoryParameters.Data2(i) - 32768) / 32768)
                    Chart1.Series(2).Points.AddXY(ShiftedXPoint, (Form1.WP.CurrentMemoryParameters.Data3(i) - 32768) / 32768)
                    Chart1.Series(3).Points.AddXY(ShiftedXPoint, (Form1.WP.CurrentMemoryParameters.Data4(i) - 32768) / 32768)
                Next

            Else
                ' Larger windows are cut into about 4096 time buckets of width TR, and each bucket
                ' is drawn as its minimum and maximum. For example, a 1 s span gives TR of about
                ' 244 µs and about 8192 points per series, no matter how many samples there are.
                Dim TR As Double = CDbl(FigParam.TimeSpan_ns / 4096)

                ' Starting one bucket width before the first sample makes that sample open the
                ' first bucket at once.
                Dim Curtime As Double = Form1.WP.CurrentMemoryParameters.TimeStamps_ns(FirstIndex) - TR
                Dim yPower0, yPower1 As Single

                ' Each pair holds the running minimum and maximum of one curve for the open
                ' bucket, starting from the first sample.
                yPower0 = yPowerStokes(FirstIndex)
                yPower1 = yPowerStokes(FirstIndex)
                Dim yStokes11 As Double = (Form1.WP.CurrentMemoryParameters.Data2(FirstIndex) - 32768) / 32768
                Dim yStokes12 As Double = (Form1.WP.CurrentMemoryParameters.Data2(FirstIndex) - 32768) / 32768
                Dim yStokes21 As Double = (Form1.WP.CurrentMemoryParameters.Data3(FirstIndex) - 32768) / 32768
                Dim yStokes22 As Double = (Form1.WP.CurrentMemoryParameters.Data3(FirstIndex) - 32768) / 32768
                Dim yStokes31 As Double = (Form1.WP.CurrentMemoryParameters.Data4(FirstIndex) - 32768) / 32768
                Dim yStokes32 As Double = (Form1.WP.CurrentMemoryParameters.Data4(FirstIndex) - 32768) / 32768

                Dim ShiftedXPoint As Double = 0

                For i = FirstIndex To LastIndex

                    ' When a sample is more than TR after the bucket start, the finished bucket's
                    ' minimum and maximum are drawn as two points at this sample's x, making a
                    ' vertical stroke. This sample then starts the next bucket.
                    If Form1.WP.CurrentMemoryParameters.TimeStamps_ns(i) - Curtime > TR Then
                        Curtime = Form1.WP.CurrentMemoryParameters.TimeStamps_ns(i)
                        ShiftedXPoint = Form1.WP.CurrentMemoryParameters.TimeStamps_ns(i) / Scaling

                        Chart1.Series(0).Points.AddXY(ShiftedXPoint, yPower0)
                        Chart1.Series(0).Points.AddXY(ShiftedXPoint, yPower1)
                        Chart1.Series(1).Points.AddXY(ShiftedXPoint, yStokes11)
                        Chart1.Series(1).Points.AddXY(ShiftedXPoint, yStokes12)
                        Chart1.Series(2).Points.AddXY(ShiftedXPoint, yStokes21)
                        Chart1.Series(2).Points.AddXY(ShiftedXPoint, yStokes22)
                        Chart1.Series(3).Points.AddXY(ShiftedXPoint, yStokes31)
                        Chart1.Series(3).Points.AddXY(ShiftedXPoint, yStokes32)

                        yPower0 = yPowerStokes(i)
                        yPower1 = yPowerStokes(i)
                        yStokes11 = (Form1.WP.CurrentMemoryParameters.Data2(i) - 32768) / 32768
                        yStokes12 = (Form1.WP.CurrentMemoryParameters.Data2(i) - 32768) / 32768
                        yStokes21 = (Form1.WP.CurrentMemoryParameters.Data3(i) - 32768) / 32768
                        yStokes22 = (Form1.WP.CurrentMemoryParameters.Data3(i) - 32768) / 32768
                        yStokes31 = (Form1.WP.CurrentMemoryParameters.Data4(i) - 32768) / 32768
                        yStokes32 = (Form1.WP.CurrentMemoryParameters.Data4(i) - 32768) / 32768

                    Else
                        ' Inside a bucket, only the minimum and maximum of each curve are kept.
                        If yPowerStokes(i) < yPower0 Then yPower0 = yPowerStokes(i)
                        If yPowerStokes(i) > yPower1 Then yPower1 = yPowerStokes(i)
                        If (Form1.WP.CurrentMemoryParameters.Data2(i) - 32768) / 32768 < yStokes11 Then yStokes11 = (Form1.WP.CurrentMemoryParameters.Data2(i) - 32768) / 32768
                        If (Form1.WP.CurrentMemoryParameters.Data2(i) - 32768) / 32768 > yStokes12 Then yStokes12 = (Form1.WP.CurrentMemoryParameters.Data2(i) - 32768) / 32768
                        If (Form1.WP.CurrentMemoryParameters.Data3(i) - 32768) / 32768 < yStokes21 Then yStokes21 = (Form1.WP.CurrentMemoryParameters.Data3(i) - 32768) / 32768
                        If (Form1.WP.CurrentMemoryParameters.Data3(i) - 32768) / 32768 > yStokes22 Then yStokes22 = (Form1.WP.CurrentMemoryParameters.Data3(i) - 32768) / 32768
                        If (Form1.WP.CurrentMemoryParameters.Data4(i) - 32768) / 32768 < yStokes31 Then yStokes31 = (Form1.WP.CurrentMemoryParameters.Data4(i) - 32768) / 32768
                        If (Form1.WP.CurrentMemoryParameters.Data4(i) - 32768) / 32768 > yStokes32 Then yStokes32 = (Form1.WP.CurrentMemoryParameters.Data4(i) - 32768) / 32768
                    End If

                Next

                ' The last open bucket is never closed inside the loop, so it is drawn here at the
                ' last sample's time.
                ShiftedXPoint = Form1.WP.CurrentMemoryParameters.TimeStamps_ns(LastIndex) / Scaling
                Chart1.Series(0).Points.AddXY(ShiftedXPoint, yPower0)
                Chart1.Series(0).Points.AddXY(ShiftedXPoint, yPower1)
                Chart1.Series(1).Points.AddXY(ShiftedXPoint, yStokes11)
                Chart1.Series(1).Points.AddXY(ShiftedXPoint, yStokes12)
                Chart1.Series(2).Points.AddXY(ShiftedXPoint, yStokes21)
                Chart1.Series(2).Points.AddXY(ShiftedXPoint, yStokes22)
                Chart1.Series(3).Points.AddXY(ShiftedXPoint, yStokes31)
                Chart1.Series(3).Points.AddXY(ShiftedXPoint, yStokes32)

            End If

            Application.DoEvents()
            Dim PowerPopulationTime = Now
            Dim ts As TimeSpan = TimeSpan.FromTicks(PowerPopulationTime.Ticks - StartTime.Ticks)
        End If

        ' FFT is shut off and its window hidden for a DUS recording with a positive threshold.
        ' Otherwise the FFT window, if it is open, is recalculated to follow the new view.
        If My.Settings.LastRecWasDUS And Form1.WP.CurrentMemoryParameters.DUS_threshold > 0 Then
            FFT_IsShown = False
            ButtonFFT.Enabled = False
            OscFFT.Hide()
        Else
            ButtonFFT.Enabled = True
            If FFT_IsShown = True Then OscFFT.FFT_Replot()
        End If


        ' Shows the final span in the chosen unit; for example, 1.5e10 ns with Scaling 1e9 prints
        ' "Span: 15.000 s".
        LabelSpan.Text = Format(FigParam.TimeSpan_ns / CLng(Scaling), "Span: 0.000") + Unit

        Enabled = True
        Cursor = Cursors.Default

    End Sub
    ''' <summary>
    ''' Saves the whole current recording (not just the visible window) through Form1.FileIO to a
    ''' chosen file, and updates the main form's file counter.
    ''' </summary>
    Private Sub Button_Save_Data_Grid_Click(sender As Object, e As EventArgs) Handles Button_Save_Data_Grid.Click
        'Reset the exporting label
        Form1.Label_CurFile.Text = Format(0, "000") + " Files saved."

        Dim saveFileDialog1 As New SaveFileDialog()

        ' The format chosen on the main form is listed first, so FilterIndex 1 preselects it.
        If Form1.ComboBoxBinary.SelectedIndex = 0 Then
            saveFileDialog1.Filter = "Binary Files (*.bin)|*.bin|Text Files (*.txt)|*.txt"
        Else
            saveFileDialog1.Filter = "Text Files (*.txt)|*.txt|Binary Files (*.bin)|*.bin"
        End If
        saveFileDialog1.FilterIndex = 1
        saveFileDialog1.RestoreDirectory = True

        Try
            If (saveFileDialog1.ShowDialog() = System.Windows.Forms.DialogResult.OK) Then
                If saveFileDialog1.FileName.Length > 0 Then
                    Form1.System_Filename = saveFileDialog1.FileName
                    Form1.WP.CurrentMemoryParameters.LastSavedIndex = -1

                    'Do the exporting
                    If (Form1.WP.CurrentMemoryParameters.DataMaxIndex > 0) Then

                        Form1.FileIO.SaveData(Form1.WP.CurrentMemoryParameters)

                        Form1.Label_CurFile.Text = Format(1, "000") + " Files saved."
                    End If
                End If
            End If

        Catch ex As Exception
            MessageBox.Show("Exception: " + ex.StackTrace)
        End Try
    End Sub

    ''' <summary>
    ''' Enables the averaging controls only for the speed curve (index 1), giving them a default
    ''' selection if they have none. It then replots unless a device memory read or auto-save is in
    ''' progress.
    ''' </summary>
    Private Sub ComboBoxBlackCurve_SelectedIndexChanged(sender As Object, e As EventArgs) Handles ComboBoxBlackCurve.SelectedIndexChanged
        If ComboBoxBlackCurve.SelectedIndex = 1 Then
            If ComboBoxSpeedAveraging.SelectedIndex < 0 Then
                ' Setting SelectedIndex here fires the averaging handler; the bypass flag stops it
                ' from replotting, because this handler replots at its end.
                ControlBypass = True
                ComboBoxSpeedAveraging.SelectedIndex = 0
                ControlBypass = False
            End If
            ComboBoxSpeedAveraging.Enabled = True
            LabelSpeedAveraging.Enabled = True
        Else
            ComboBoxSpeedAveraging.Enabled = False
            LabelSpeedAveraging.Enabled = False
        End If
        If Form1.WP.RecPar.GUI_SDRAM_IsActive = False And Form1.WP.GUI_AutoSave = False Then Data_Replot_zoom()

    End Sub
    ''' <summary>
    ''' Replots after an averaging change only when the oscilloscope is open, no device memory read
    ''' or auto-save is in progress, and the change does not come from the black-curve handler.
    ''' </summary>
    Private Sub ComboBoxSpeedAveraging_SelectedIndexChanged(sender As Object, e As EventArgs) Handles ComboBoxSpeedAveraging.SelectedIndexChanged
        If Form1.WP.RecPar.GUI_SDRAM_IsActive = False And Form1.WP.GUI_AutoSave = False _
            And Form1.OscilloscopeIsShown = True And ControlBypass = False Then Data_Replot_zoom()
    End Sub

    ''' <summary>
    ''' For a file source, it loads the file and shows the whole record immediately. For a memory
    ''' source, it only sets the address range and load flags on Form1.WP, and this method draws
    ''' nothing.
    ''' </summary>
    Public Sub Data_Reload()
        If RadioButtonFile.Checked Then
            Form1.Daten_laden_FromFile()
            Data_Replot_zoomtotal()
        Else
            If Form1.WP.RecPar.GUI_SDRAM_IsActive = False Then
                If Form1.WP.SDRAM_IsCyclic = True Or Form1.WP.SDRAM_IsDUS = True Then
                    ' Blocks are 2^GUI_Memory_Exponent addresses long and numbered from 1. For
                    ' example, with exponent 20, block 3 gives start 2097152 and stop 3145727. If
                    ' the current write address falls inside the block, the stop is cut to just
                    ' before it.
                    Form1.WP.OscLoadStartAddr = CInt((CInt(NumericUpDown_MemoryBlock.Value) - 1) * 2 ^ Form1.WP.GUI_Memory_Exponent)
                    Form1.WP.OscLoadStopAddr = Form1.WP.OscLoadStartAddr + CInt(2 ^ Form1.WP.GUI_Memory_Exponent - 1)
                    'Checking that the last address is not beyond the saving time range
                    If Form1.WP.OscLoadStartAddr < Form1.WP.PM_CurAddr And Form1.WP.OscLoadStopAddr > Form1.WP.PM_CurAddr Then Form1.WP.OscLoadStopAddr = CInt(Form1.WP.PM_CurAddr - 1)
                Else
                    'All the memory is being loaded, no choice...
                    Form1.WP.OscLoadStartAddr = CInt(0)
                    ' Outside cyclic or DUS mode, the range is every address from 0 up to just
                    ' before PM_CurAddr.
                    Form1.WP.OscLoadStopAddr = CInt(Form1.WP.PM_CurAddr - 1)
                End If


                'Now loading and displating 
                Form1.WP.OscLoadDataAppend = False
                ' Append is cleared first so the request is for a fresh load rather than an
                ' addition to the present data.
                Form1.WP.OscLoadData = True
            End If
        End If
    End Sub

    Private Sub ButtonZoomOut_Click(sender As Object, e As EventArgs) Handles ButtonZoomOut.Click
        Dim tmin As ULong = Form1.WP.CurrentMemoryParameters.TimeStamps_ns(0)
        Dim tmax As ULong = Form1.WP.CurrentMemoryParameters.TimeStamps_ns(Form1.WP.CurrentMemoryParameters.DataMaxIndex)
        ' Doubles the span, but never past the whole record; a zero span opens to the whole
        ' record. The center stays, and Data_Replot_zoom moves the window back inside the record.
        FigParam.TimeSpan_ns = If(FigParam.TimeSpan_ns = 0UL, tmax - tmin, min(tmax - tmin, CULng(FigParam.TimeSpan_ns * 2)))
        Data_Replot_zoom()
    End Sub

    Private Sub ButtonZoomIn_Click(sender As Object, e As EventArgs) Handles ButtonZoomIn.Click
        ' Halves the span and rounds it to a multiple of 20 ns; for example, 1030 becomes 515,
        ' then 520. Math.Round rounds halves to even, so 1000 becomes 500 and then 480. Spans of
        ' 10 ns or less reach 0, which leaves the chart unchanged until Zoom Out opens the whole
        ' record.
        FigParam.TimeSpan_ns = CULng(Int(FigParam.TimeSpan_ns / 2))
        FigParam.TimeSpan_ns = CULng(Round(20 * Round(FigParam.TimeSpan_ns / 20)))
        Data_Replot_zoom()
    End Sub

    Private Sub ButtonZoomFit_Click(sender As Object, e As EventArgs) Handles ButtonZoomFit.Click
        Data_Reload()
    End Sub
    Private Sub ButtonShiftLeft_Click(sender As Object, e As EventArgs) Handles ButtonShiftLeft.Click
        ' Moves the center by a quarter of the span, for example 100 ns for a 400 ns span;
        ' Data_Replot_zoom slides the window back if this passes the record start.
        FigParam.MemoryDataCenter_ns = FigParam.MemoryDataCenter_ns - CULng(FigParam.TimeSpan_ns / 4)
        Data_Replot_zoom()
    End Sub

    Private Sub ButtonShiftRight_Click(sender As Object, e As EventArgs) Handles ButtonShiftRight.Click
        FigParam.MemoryDataCenter_ns = FigParam.MemoryDataCenter_ns + CULng(FigParam.TimeSpan_ns / 4)
        Data_Replot_zoom()
    End Sub

    ''' <summary>
    ''' Requests a memory load of the newly chosen block, using the same address rule as
    ''' Data_Reload, but without the cyclic or DUS check and without clearing the append flag. It
    ''' only does this while the selector is enabled, no device memory read is active and auto-save
    ''' is off.
    ''' </summary>
    Private Sub NumericUpDown_MemoryBlock_ValueChanged(sender As Object, e As EventArgs) Handles NumericUpDown_MemoryBlock.ValueChanged
        If NumericUpDown_MemoryBlock.Enabled = True And Form1.WP.RecPar.GUI_SDRAM_IsActive = False And Form1.WP.GUI_AutoSave = False Then
            Form1.WP.OscLoadStartAddr = CInt((CInt(NumericUpDown_MemoryBlock.Value) - 1) * 2 ^ Form1.WP.GUI_Memory_Exponent)
            Form1.WP.OscLoadStopAddr = Form1.WP.OscLoadStartAddr + CInt(2 ^ Form1.WP.GUI_Memory_Exponent - 1)
            'Checking that the last address is not beyond the saving time range
            If Form1.WP.PM_CurAddr > Form1.WP.OscLoadStartAddr And Form1.WP.PM_CurAddr < Form1.WP.OscLoadStopAddr Then Form1.WP.OscLoadStopAddr = CInt(Form1.WP.PM_CurAddr - 1)

            'Now loading and displating 
            Form1.WP.OscLoadData = True

        End If

    End Sub

    ''' <summary>
    ''' Asks for a data file and stores it as Form1.System_Filename. File existence is not checked,
    ''' and the filter order follows the main form's format choice.
    ''' </summary>
    Private Sub SelectFile()
        Dim FileDialog As OpenFileDialog = New OpenFileDialog
        FileDialog.CheckFileExists = False
        FileDialog.CheckPathExists = True
        FileDialog.AddExtension = True
        FileDialog.FilterIndex = 1
        If Form1.ComboBoxBinary.SelectedIndex = 0 Then
            FileDialog.Filter = "Binary Files (*.bin)|*.bin|Text Files (*.txt)|*.txt"
        Else
            FileDialog.Filter = "Text Files (*.txt)|*.txt|Binary Files (*.bin)|*.bin"
        End If

        If FileDialog.ShowDialog() = System.Windows.Forms.DialogResult.OK And FileDialog.FileName.Length > 0 Then
            Button_Load_Data.Enabled = True
            Form1.System_Filename = FileDialog.FileName
            ' If the file radio button was not already checked, checking it raises
            ' RadioButtonFile_CheckedChanged, which reloads on its own.
            RadioButtonFile.Checked = True
        End If
    End Sub

    ''' <summary>
    ''' Data_Reload runs even if the dialog is cancelled, using whichever source radio button is
    ''' checked at that moment.
    ''' </summary>
    Private Sub Button_Load_Data_Click(sender As Object, e As EventArgs) Handles Button_Load_Data.Click
        SelectFile()
        Data_Reload()
    End Sub

    Private Sub RadioButtonMemory_CheckedChanged(sender As Object, e As EventArgs) Handles RadioButtonMemory.CheckedChanged
        If Not Me.IsHandleCreated Then Exit Sub 'To avoid the selection of file name at load. Nested windows mode might cause the sender control to be triggered from the InitializeComponent.
        If RadioButtonMemory.Checked = True Then
            Data_Reload()
            Button_Save_Data_Grid.Enabled = True
            NumericUpDown_MemoryBlock.Enabled = True
        End If

    End Sub

    ''' <summary>
    ''' Switching to the file source turns off block selection, because a file has no memory blocks.
    ''' It asks for a file only if no name has been stored yet, then reloads.
    ''' </summary>
    Private Sub RadioButtonFile_CheckedChanged(sender As Object, e As EventArgs) Handles RadioButtonFile.CheckedChanged
        If Not Me.IsHandleCreated Then 'To avoid the selection of file name at load. Nested windows mode might cause the sender control to be triggered from the InitializeComponent.
            NumericUpDown_MemoryBlock.Enabled = True
            Exit Sub
        End If
        If RadioButtonFile.Checked = True Then
            NumericUpDown_MemoryBlock.Enabled = False

            If Form1.System_Filename.Length = 0 Then
                SelectFile()
            End If
            Data_Reload()
            NumericUpDown_MemoryBlock.Enabled = False
        End If

    End Sub

    ''' <summary>
    ''' Opens the FFT window and records that it is open, so later replots in Data_Replot_zoom also
    ''' refresh it.
    ''' </summary>
    Private Sub ButtonFFT_Click(sender As Object, e As EventArgs) Handles ButtonFFT.Click
        OscFFT.Show()
        FFT_IsShown = True
    End Sub
End Class
