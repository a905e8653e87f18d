' Button1 raises PM_TransferTest on Form1.WP, shows two version strings from PmLib in message
' boxes, fills dacvalues with 1 through k, then lowers the flag again.
Imports MathNet.Numerics.Interpolation
Imports MathNet.Numerics.Integration
Imports MathNet.Numerics.LinearAlgebra

Public Class DebugForm
    Private Sub Button1_Click_1(sender As Object, e As EventArgs) Handles Button1.Click
        Form1.WP.PM_TransferTest = True
        MsgBox(PmLib.pm_getVersion())
        MsgBox(PmLib.pm_getVersionMatrixWrapper())
        Dim k As Integer = 5  'number DAC values
        Dim dacvalues(k - 1) As Double
        Dim pmtvalues(k - 1) As Double

        For i As Integer = 0 To k - 1
            ' With k = 5, dacvalues ends as 1, 2, 3, 4, 5.
            dacvalues(i) = i + 1
        Next

        Form1.WP.PM_TransferTest = False
    End Sub

    Private Sub DebugForm_Load(sender As Object, e As EventArgs) Handles MyBase.Load

    End Sub
End Class
