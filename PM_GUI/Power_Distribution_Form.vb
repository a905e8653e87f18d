''' <summary>
''' The device's input power histogram. Start and Stop set the requests that the worker's
''' UpdatePowerDistribution serves; HistUpdate plots what it read, against the bin number.
''' </summary>
Public Class Power_Distribution_Form

    Public Sub HistUpdate()
        Chart1.Series(0).Points.Clear()
        For i As Integer = 0 To Form1.WP.PowHistDataArray.Length - 1
            Chart1.Series(0).Points.AddXY(i, Form1.WP.PowHistDataArray(i))
        Next
    End Sub

    Private Sub ButtonStart_Click(sender As Object, e As EventArgs) Handles ButtonStart.Click
        Form1.WP.PowHistTau = NumBoxHistTau.Value
        Form1.WP.PowHistClkDiv = NumBoxHistClkexp.Value
        Form1.WP.PowHistSr = NumBoxHistSr.Value
        Form1.WP.PowHistSel = NumBoxHistSel.Value
        Form1.WP.PowerDistributionStop = True
        Form1.WP.PowerDistributionStart = True
        Form1.WP.PowerDistributionEnUpdate = True
    End Sub

    Private Sub ButtonStop_Click(sender As Object, e As EventArgs) Handles ButtonStop.Click
        Form1.WP.PowerDistributionEnUpdate = False
        Form1.WP.PowerDistributionStop = True
    End Sub

    Private Sub Power_Distribution_Form_FormClosing(sender As Object, e As FormClosingEventArgs) Handles MyBase.FormClosing
        Form1.WP.PowerDistributionIsShown = False
    End Sub

End Class
