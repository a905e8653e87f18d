' Shows the magnitude spectrum of the four data channels between Oscilloscope.FirstIndex and
' Oscilloscope.LastIndex, read from Form1.WP.CurrentMemoryParameters. FFT_Replot converts the raw
' samples to signed values and subtracts each channel's mean. It can apply a Hann window,
' transforms the channels with MathNet, and fills one chart series per ticked checkbox. Every
' option control calls FFT_Replot again. Closing the window only hides it and clears
' Oscilloscope.FFT_IsShown, so the same instance and its settings are reused.
Imports System.Windows.Forms.DataVisualization.Charting
Imports System.Numerics
Imports MathNet.Numerics

Public Class OscFFT
    Private Sub OscFFT_Load(sender As Object, e As EventArgs) Handles Me.Load


        ' Index 8 gives a relative span of 0.5 in FFT_Replot. Changing SelectedIndex from its
        ' unset value raises SelectedIndexChanged, so loading the form already draws a spectrum.
        ComboBoxFreqCover.SelectedIndex = 8


    End Sub

    Private Sub OscFFT_FormClosing(sender As Object, e As FormClosingEventArgs) Handles Me.FormClosing
        ' Only a user close is turned into a hide. Other close reasons, such as application
        ' shutdown, let the form close normally.
        If e.CloseReason = CloseReason.UserClosing Then
            e.Cancel = True
            Oscilloscope.FFT_IsShown = False
            Me.Hide()
            Oscilloscope.Activate()
        End If
    End Sub

    ''' <summary>
    ''' This handler is bound to Resize, not ResizeEnd, so it runs on every size change while the
    ''' user drags.
    ''' </summary>
    Private Sub Form1_ResizeEnd(sender As Object, e As EventArgs) Handles MyBase.Resize
        Dim senderComponent As System.Windows.Forms.Control = sender 'the sender object here will contain your form

        ' The minimized size is skipped because it is too small to lay out. Math.Max keeps sizes
        ' from going negative on very small windows.
        If Me.WindowState <> FormWindowState.Minimized Then


            ' The offsets keep fixed margins around the chart. For example, a 766×577 form gives a
            ' 724×478 chart, and the control panel's Y position becomes 501.
            Me.Chart1.Width = Math.Max(senderComponent.Size.Width - 766 + 724, 0)
            Me.Chart1.Height = Math.Max(senderComponent.Size.Height - 577 + 478, 0)
            Me.PanelScopeControls2.Location = New Point(Me.PanelScopeControls2.Location.X, Math.Max(senderComponent.Size.Height - 577 + 501, 0))
        End If
    End Sub

    Public Sub FFT_Replot()
        Dim plot_pwr_FFT As Boolean = CheckBoxFFTPower.Checked
        Dim plot_S1_FFT As Boolean = CheckBoxFFTStokes1.Checked
        Dim plot_S2_FFT As Boolean = CheckBoxFFTStokes2.Checked
        Dim plot_S3_FFT As Boolean = CheckBoxFFTStokes3.Checked

        ' Both indices are inclusive, so FirstIndex 100 and LastIndex 199 give 100 points.
        Dim Pts As Integer = Oscilloscope.LastIndex - Oscilloscope.FirstIndex + 1


        Dim S0(Pts - 1) As Complex
        Dim S1(Pts - 1) As Complex
        Dim S2(Pts - 1) As Complex
        Dim S3(Pts - 1) As Complex

        Dim S0M As Complex = 0
        Dim S1M As Complex = 0
        Dim S2M As Complex = 0
        Dim S3M As Complex = 0
        Dim HamWin(Pts - 1) As Double


        For n = 0 To Pts - 1
            ' Raw samples are centred at 32768 and scaled to roughly ±1. A raw value of 32768 maps
            ' to 0, 0 maps to -1, and 65535 maps to just under 1.
            S0(n) = (Form1.WP.CurrentMemoryParameters.Data1(Oscilloscope.FirstIndex + n) - 32768.0) / 32768.0
            S1(n) = (Form1.WP.CurrentMemoryParameters.Data2(Oscilloscope.FirstIndex + n) - 32768.0) / 32768.0
            S2(n) = (Form1.WP.CurrentMemoryParameters.Data3(Oscilloscope.FirstIndex + n) - 32768.0) / 32768.0
            S3(n) = (Form1.WP.CurrentMemoryParameters.Data4(Oscilloscope.FirstIndex + n) - 32768.0) / 32768.0

            S0M = S0M + S0(n)
            S1M = S1M + S1(n)
            S2M = S2M + S2(n)
            S3M = S3M + S3(n)


            'Hann Windowing
            HamWin(n) = 0.5 - 0.5 * Math.Cos(2 * Math.PI * n / (Pts - 1))

        Next

        ' Each channel's mean is removed before the FFT so the zero-frequency bin does not dwarf
        ' the rest of the plot.
        S0M = S0M / Pts
        S1M = S1M / Pts
        S2M = S2M / Pts
        S3M = S3M / Pts

        For n = 0 To Pts - 1
            S0(n) -= S0M
            S1(n) -= S1M
            S2(n) -= S2M
            S3(n) -= S3M

            ' Windowing comes after mean removal, so the taper acts on the centred signal. The
            ' window is computed every time, but it is applied only when the box is ticked.
            If CheckBoxWindowed.Checked Then
                S0(n) *= HamWin(n)
                S1(n) *= HamWin(n)
                S2(n) *= HamWin(n)
                S3(n) *= HamWin(n)
            End If
        Next

        ' MathNet overwrites each array in place with its spectrum, so S0 to S3 hold frequency
        ' bins from here on.
        MathNet.Numerics.IntegralTransforms.Fourier.Forward(S0)
        MathNet.Numerics.IntegralTransforms.Fourier.Forward(S1)
        MathNet.Numerics.IntegralTransforms.Fourier.Forward(S2)
        MathNet.Numerics.IntegralTransforms.Fourier.Forward(S3)

        ' Tune plot region
        With Chart1.ChartAreas(0)
            .Position = New ElementPosition(0.0F, 0.0F, 100.0F, 100.0F) : .AxisX.MajorGrid.LineColor = Color.LightGray ' major grid lines
            .AxisX.Minimum = 0.0F
            .AxisX.IntervalOffset = 0.0F : .AxisY.MajorGrid.LineColor = Color.LightGray ' major grid lines
            .BackColor = Color.White : .BackSecondaryColor = Color.White : .BackGradientStyle = DataVisualization.Charting.GradientStyle.HorizontalCenter
            .BorderColor = Color.Black : .BorderDashStyle = ChartDashStyle.Solid : .BorderWidth = 1 : .ShadowOffset = 2
        End With


        ' Series are rebuilt on every replot. The names added here must match the names used when
        ' points are added below, and each series is added under the same flag that later guards
        ' its points.
        Chart1.Series.Clear()

        If plot_pwr_FFT Then
            Chart1.Series.Add("Stokes0")
            With Chart1.Series("Stokes0")
                .IsVisibleInLegend = False
                .ChartType = DataVisualization.Charting.SeriesChartType.Line
                .BorderWidth = 1 : .Color = Color.Black : .BorderDashStyle = ChartDashStyle.Dash
                .MarkerStyle = DataVisualization.Charting.MarkerStyle.Square : .MarkerSize = 4
            End With
        End If

        If plot_S1_FFT Then
            Chart1.Series.Add("Stokes1")
            With Chart1.Series("Stokes1")
                .IsVisibleInLegend = False
                .ChartType = DataVisualization.Charting.SeriesChartType.Line
                .BorderWidth = 1 : .Color = Color.Red : .BorderDashStyle = ChartDashStyle.Dash
                .MarkerStyle = DataVisualization.Charting.MarkerStyle.Square : .MarkerSize = 4
            End With
        End If

        If plot_S2_FFT Then
            Chart1.Series.Add("Stokes2")
            With Chart1.Series("Stokes2")
                .IsVisibleInLegend = False
                .ChartType = DataVisualization.Charting.SeriesChartType.Line
                .BorderWidth = 1 : .Color = Color.Blue : .BorderDashStyle = ChartDashStyle.Dash
                .MarkerStyle = DataVisualization.Charting.MarkerStyle.Square : .MarkerSize = 4
            End With
        End If

        If plot_S3_FFT Then
            Chart1.Series.Add("Stokes3")
            With Chart1.Series("Stokes3")
                .IsVisibleInLegend = False
                .ChartType = DataVisualization.Charting.SeriesChartType.Line
                .BorderWidth = 1 : .Color = Color.Green : .BorderDashStyle = ChartDashStyle.Dash
                .MarkerStyle = DataVisualization.Charting.MarkerStyle.Square : .MarkerSize = 4
            End With
        End If

        ' Maps the combo index to the fraction of the sample count that is plotted. Any index from
        ' 9 upwards, or -1, plots the widest span.
        Dim span As Integer = ComboBoxFreqCover.SelectedIndex
        Dim RelSpan As Single
        Select Case span
            Case 0
                RelSpan = 0.001
            Case 1
                RelSpan = 0.002
            Case 2
                RelSpan = 0.005
            Case 3
                RelSpan = 0.01
            Case 4
                RelSpan = 0.02
            Case 5
                RelSpan = 0.05
            Case 6
                RelSpan = 0.1
            Case 7
                RelSpan = 0.2
            Case 8
                RelSpan = 0.5
            Case Else
                RelSpan = 1
        End Select

        ' Half of RelSpan times Pts bins are kept, capped at Pts-1 so bin NPtsLim stays inside the
        ' arrays. For example, Pts 10000 with RelSpan 0.5 gives NPtsLim 2500.
        Dim NPtsLim As Integer = Math.Min(Pts - 1, Math.Ceiling(0.5 * RelSpan * Pts))

        Dim unit As Integer = 1
        Dim unitname As String = " "
        ' Bin n sits at n / (Pts × 10 ns × 2^ATE). In the example above with ATE 0, fmax = 2500 /
        ' 1e-4 = 25,000,000 Hz. That exceeds 2000, so the label reads "Span: 25000.000 kHz".
        Dim fmax As Double = NPtsLim / (Pts * 10 * (10 ^ -9) * (2 ^ Form1.WP.CurrentMemoryParameters.ATE))
        If fmax > 2000 Then
            unit = 1000
            unitname = " kHz"
        Else
            unit = 1
            unitname = " Hz"

        End If

        LabelSpan.Text = Format(fmax / unit, "Span: 0.000") + unitname

        Dim freq As Double = 0

        ' Up to 4096 bins, every bin from 0 to NPtsLim inclusive is plotted directly, giving
        ' NPtsLim+1 points per series.
        If NPtsLim <= 4096 Then
            For n = 0 To NPtsLim
                freq = n / (Pts * 10 * (10 ^ -9) * (2 ^ Form1.WP.CurrentMemoryParameters.ATE)) / unit
                If plot_pwr_FFT Then
                    Chart1.Series("Stokes0").Points.AddXY(freq, Complex.Abs(S0(n)))
                End If

                If plot_S1_FFT Then
                    Chart1.Series("Stokes1").Points.AddXY(freq, Complex.Abs(S1(n)))
                End If

                If plot_S2_FFT Then
                    Chart1.Series("Stokes2").Points.AddXY(freq, Complex.Abs(S2(n)))
                End If

                If plot_S3_FFT Then
                    Chart1.Series("Stokes3").Points.AddXY(freq, Complex.Abs(S3(n)))
                End If
            Next

        Else
            ' Above 4096 bins, the bins are grouped `count` at a time so each series stays near
            ' 4096 groups. For example, NPtsLim 5000 gives count 2 and groups {0,1}, {2,3} and so
            ' on up to {5000}.
            Dim count As Integer = Math.Ceiling(NPtsLim / 4096)
            ' Seeded with bin 0, the first bin of the first group.
            Dim S0min As Single = Complex.Abs(S0(0))
            Dim S0max As Single = Complex.Abs(S0(0))
            Dim S1min As Single = Complex.Abs(S1(0))
            Dim S1max As Single = Complex.Abs(S1(0))
            Dim S2min As Single = Complex.Abs(S2(0))
            Dim S2max As Single = Complex.Abs(S2(0))
            Dim S3min As Single = Complex.Abs(S3(0))
            Dim S3max As Single = Complex.Abs(S3(0))

            ' Each group is drawn as a min point and a max point at the same frequency. This gives
            ' a vertical stroke, so narrow peaks survive the thinning.
            For n = 0 To NPtsLim
                If n Mod count = 0 Then
                    ' Starts the group's min/max from bin n.
                    S0min = Complex.Abs(S0(n))
                    S0max = Complex.Abs(S0(n))
                    S1min = Complex.Abs(S1(n))
                    S1max = Complex.Abs(S1(n))
                    S2min = Complex.Abs(S2(n))
                    S2max = Complex.Abs(S2(n))
                    S3min = Complex.Abs(S3(n))
                    S3max = Complex.Abs(S3(n))
                Else
                    If Complex.Abs(S0(n)) < S0min Then S0min = Complex.Abs(S0(n))
                    If Complex.Abs(S0(n)) > S0max Then S0max = Complex.Abs(S0(n))
                    If Complex.Abs(S1(n)) < S1min Then S1min = Complex.Abs(S1(n))
                    If Complex.Abs(S1(n)) > S1max Then S1max = Complex.Abs(S1(n))
                    If Complex.Abs(S2(n)) < S2min Then S2min = Complex.Abs(S2(n))
                    If Complex.Abs(S2(n)) > S2max Then S2max = Complex.Abs(S2(n))
                    If Complex.Abs(S3(n)) < S3min Then S3min = Complex.Abs(S3(n))
                    If Complex.Abs(S3(n)) > S3max Then S3max = Complex.Abs(S3(n))
                End If
                ' Emits the group at its start frequency once its last bin is taken in.
                If n Mod count = count - 1 OrElse n = NPtsLim Then
                    ' The group's start bin sets its frequency. The last group may be short, and
                    ' `n = NPtsLim` still emits it; in the example, bin 5000 alone forms the final
                    ' pair.
                    freq = (n - n Mod count) / (Pts * 10 * (10 ^ -9) * (2 ^ Form1.WP.CurrentMemoryParameters.ATE)) / unit
                    If plot_pwr_FFT Then
                        Chart1.Series("Stokes0").Points.AddXY(freq, S0min)
                        Chart1.Series("Stokes0").Points.AddXY(freq, S0max)
                    End If
                    If plot_S1_FFT Then
                        Chart1.Series("Stokes1").Points.AddXY(freq, S1min)
                        Chart1.Series("Stokes1").Points.AddXY(freq, S1max)
                    End If
                    If plot_S2_FFT Then
                        Chart1.Series("Stokes2").Points.AddXY(freq, S2min)
                        Chart1.Series("Stokes2").Points.AddXY(freq, S2max)
                    End If
                    If plot_S3_FFT Then
                        Chart1.Series("Stokes3").Points.AddXY(freq, S3min)
                        Chart1.Series("Stokes3").Points.AddXY(freq, S3max)
                    End If
                End If
            Next

        End If

    End Sub

    ''' <summary>
    ''' Each option control below simply redraws from the current data with the new setting.
    ''' </summary>
    Private Sub ComboBoxFreqCover_SelectedIndexChanged(sender As Object, e As EventArgs) Handles ComboBoxFreqCover.SelectedIndexChanged
        FFT_Replot()
    End Sub

    Private Sub CheckBoxWindowed_CheckedChanged(sender As Object, e As EventArgs) Handles CheckBoxWindowed.CheckedChanged
        FFT_Replot()
    End Sub

    Private Sub CheckBoxFFTStokes1_CheckedChanged(sender As Object, e As EventArgs) Handles CheckBoxFFTStokes1.CheckedChanged
        FFT_Replot()
    End Sub

    Private Sub CheckBoxFFTStokes2_CheckedChanged(sender As Object, e As EventArgs) Handles CheckBoxFFTStokes2.CheckedChanged
        FFT_Replot()
    End Sub

    Private Sub CheckBoxFFTStokes3_CheckedChanged(sender As Object, e As EventArgs) Handles CheckBoxFFTStokes3.CheckedChanged
        FFT_Replot()
    End Sub

    Private Sub CheckBoxFFTPower_CheckedChanged(sender As Object, e As EventArgs) Handles CheckBoxFFTPower.CheckedChanged
        FFT_Replot()
    End Sub
End Class
