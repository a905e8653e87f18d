''' <summary>
''' The device's SOP speed histogram. Start and Stop set the requests that the worker's
''' UpdateSpeedDistribution serves; HistUpdate plots what it read against the speed in rad/s.
''' </summary>
Public Class Speed_Distribution_Form

    ''' <summary>
    ''' SOP speed of histogram bin i in rad/s: the angle of the bin (the 1024 bins span 0..pi)
    ''' over the delay 10 ns * Tau * 2^ClkExp, as Form1 converts an angle into rad/s.
    ''' </summary>
    Public Shared Function BinSpeed(ByVal i As Integer, ByVal Tau As Integer, ByVal ClkExp As Integer) As Double
        Return (i * Math.PI / 1024) / (10 * Tau * 2 ^ ClkExp / 1000 / 1000 / 1000)
    End Function

    Public Sub HistUpdate()
        Chart1.Series(0).Points.Clear()
        For i As Integer = 0 To Form1.WP.HistDataArray.Length - 1
            Chart1.Series(0).Points.AddXY(BinSpeed(i, Form1.WP.HistTau, Form1.WP.HistClkDiv), Form1.WP.HistDataArray(i))
        Next
    End Sub

    Private Sub ButtonStart_Click(sender As Object, e As EventArgs) Handles ButtonStart.Click
        Form1.WP.HistTau = NumBoxHistTau.Value
        Form1.WP.HistClkDiv = NumBoxHistClkexp.Value
        Form1.WP.HistVexp = NumBoxShiftBits.Value
        Form1.WP.SpeedDistributionStop = True
        Form1.WP.SpeedDistributionStart = True
        Form1.WP.SpeedDistributionEnUpdate = True
    End Sub

    Private Sub ButtonStop_Click(sender As Object, e As EventArgs) Handles ButtonStop.Click
        Form1.WP.SpeedDistributionEnUpdate = False
        Form1.WP.SpeedDistributionStop = True
    End Sub

    Private Sub Speed_Distribution_Form_FormClosing(sender As Object, e As FormClosingEventArgs) Handles MyBase.FormClosing
        Form1.WP.SpeedDistributionIsShown = False
    End Sub

End Class
