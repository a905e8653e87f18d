''' <summary>The SOP speed and input power histograms of the polarimeter stand-in.</summary>
Public Class DistributionTests
    Implements IClassFixture(Of ConnectedPm)

    ''' <summary>
    ''' A class fixture, shared by the tests of this class, that holds the connected form (Form) and
    ''' its device (Dev).
    ''' </summary>
    Private ReadOnly Pm As ConnectedPm

    Public Sub New(pm As ConnectedPm)
        Me.Pm = pm
    End Sub

    <Fact>
    Public Sub HistogramsAreStartedReadAndStopped()
        Ui.Run(Sub()
                   Dim form = Pm.Form
                   Dim speed = PM_GUI.My.MyProject.Forms.Speed_Distribution_Form
                   Ui.Click(form.Button_SOP_Speed)
                   speed.NumBoxHistTau.Value = 20
                   speed.ButtonStart.PerformClick()
                   ' Start has to reach the device as a write of 1 to register 744. Stop then
                   ' writes 2, power start writes 4 and power stop writes 8.
                   Pm.WaitForWrite(744, 1)
                   ' Register 748 is given Tau less one, so a Tau of 20 shows as 19.
                   Assert.Equal(19, Pm.Dev.Device.Registers(748))
                   ' Bin 5: high word 0, middle word 1, low word 2.
                   Ui.WaitFor(Function() form.WP.HistDataArray(5) = 65538 And speed.Chart1.Series(0).Points.Count = 1024, "the speed histogram", 10)
                   ' The point count of 1024 shows that HistUpdate drew one point per bin.
                   speed.ButtonStop.PerformClick()
                   Pm.WaitForWrite(744, 2)
                   speed.Close()

                   Dim power = PM_GUI.My.MyProject.Forms.Power_Distribution_Form
                   Ui.Click(form.Button_Power_Distribution)
                   power.NumBoxHistSr.Value = 3
                   power.NumBoxHistSel.Value = 2
                   power.ButtonStart.PerformClick()
                   Pm.WaitForWrite(744, 4)
                   ' A value of 26 equals Sr 3 shifted left three bits (24) plus Sel 2.
                   Assert.Equal(26, Pm.Dev.Device.Registers(749))
                   ' The power chart plots bin numbers, so a full chart also has 1024 points.
                   Ui.WaitFor(Function() form.WP.PowHistDataArray(7) = 7 And power.Chart1.Series(0).Points.Count = 1024, "the power histogram", 10)
                   power.ButtonStop.PerformClick()
                   Pm.WaitForWrite(744, 8)
                   power.Close()
               End Sub)
    End Sub

    <Fact>
    Public Sub SpeedBinsScaleWithTheDelay()
        ' Bin 512 is pi/2; over 10 ns * 10 * 2^1 = 200 ns that is 7.854 Mrad/s.
        Assert.Equal(Math.PI / 2 / 0.0000002, PM_GUI.Speed_Distribution_Form.BinSpeed(512, 10, 1), 3)
        ' Going from Tau 10, ClkExp 1 to Tau 20, ClkExp 2 stretches the delay from 200 ns to 800
        ' ns. That quarters the speed of the same bin; the 3 is the number of decimal places
        ' compared.
        Assert.Equal(PM_GUI.Speed_Distribution_Form.BinSpeed(512, 10, 1) / 4, PM_GUI.Speed_Distribution_Form.BinSpeed(512, 20, 2), 3)
    End Sub

End Class
