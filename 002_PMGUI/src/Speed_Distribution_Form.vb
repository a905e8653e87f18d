''' <summary>
''' The device's SOP speed histogram. Start and Stop set the requests that the worker's
''' UpdateSpeedDistribution serves; HistUpdate plots what it read.
''' </summary>
Public Class Speed_Distribution_Form

    ''' <summary>
    ''' SOP speed of histogram bin i in rad/s: the angle of the bin (the 1024 bins span 0..pi)
    ''' over the delay 10 ns * Tau * 2^ClkExp, as Form1 converts an angle into rad/s.
    ''' </summary>
    Public Shared Function BinSpeed(ByVal i As Integer, ByVal Tau As Integer, ByVal ClkExp As Integer) As Double
        Return (i * Math.PI / 1024) / (10 * Tau * 2 ^ ClkExp / 1000 / 1000 / 1000)
    End Function

    ''' <summary>Draws the histogram Data against the x values X (unit Unit) into Box.</summary>
    Public Shared Sub PlotHistogram(ByVal Box As PictureBox, ByVal Data As Double(), ByVal X As Double(), ByVal Unit As String)
        Dim bmp As New Bitmap(Math.Max(1, Box.Width), Math.Max(1, Box.Height))
        Dim MaxCount As Double = Math.Max(1, Data.Max)
        Dim Bottom As Integer = bmp.Height - 20
        Using g As Graphics = Graphics.FromImage(bmp)
            g.Clear(Color.White)
            g.DrawLine(Pens.Black, 0, Bottom, bmp.Width, Bottom)
            For i As Integer = 0 To Data.Length - 1
                Dim px As Integer = CInt(i * (bmp.Width - 1) / (Data.Length - 1))
                g.DrawLine(Pens.Blue, px, Bottom, px, CInt(Bottom - Data(i) / MaxCount * (Bottom - 15)))
            Next
            g.DrawString("max " & Format(MaxCount, "0"), Box.Font, Brushes.Black, 2, 0)
            g.DrawString(Format(X(0), "0.###E+0") & " " & Unit, Box.Font, Brushes.Black, 2, Bottom + 3)
            Dim Last As String = Format(X(X.Length - 1), "0.###E+0") & " " & Unit
            g.DrawString(Last, Box.Font, Brushes.Black, bmp.Width - g.MeasureString(Last, Box.Font).Width - 2, Bottom + 3)
        End Using
        Dim old As Image = Box.Image
        Box.Image = bmp
        If old IsNot Nothing Then old.Dispose()
    End Sub

    Public Sub HistUpdate()
        Dim X(Form1.WP.HistDataArray.Length - 1) As Double
        For i As Integer = 0 To X.Length - 1
            X(i) = BinSpeed(i, Form1.WP.HistTau, Form1.WP.HistClkDiv)
        Next
        PlotHistogram(PictureBoxHist, Form1.WP.HistDataArray, X, "rad/s")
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
