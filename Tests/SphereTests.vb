''' <summary>The Poincaré sphere window's live view of the polarimeter stand-in.</summary>
Public Class SphereTests
    Implements IClassFixture(Of ConnectedPm)

    Private ReadOnly Pm As ConnectedPm

    Public Sub New(pm As ConnectedPm)
        Me.Pm = pm
    End Sub

    <Fact>
    Public Sub LiveViewShowsTheDeviceState()
        Ui.Run(Sub()
                   Dim form = Pm.Form
                   Dim sphere = PM_GUI.My.MyProject.Forms.SphereFR
                   form.ComboBoxNormalization.SelectedIndex = 1
                   Ui.Click(form.Button_Show_Sphere_Live)
                   Ui.WaitFor(Function() sphere.Visible And sphere.LabelPower_mW.Text = "12.500 uW", "the live power")
                   Assert.Equal("-19.03 dBm", sphere.LabelPower_dB.Text)
                   Assert.Equal("1.000", sphere.LabelDOPValue.Text)
                   Assert.Equal(" 0.500", sphere.LabelStokes1Value.Text)
                   Assert.Equal("-0.500", sphere.LabelStokes3Value.Text)
                   Assert.Equal("Standard", sphere.LabelNormalizationMode.Text)
                   ' A sphere block flagged in the update registers is drawn: block 12 starts left
                   ' of and above the centre.
                   Pm.Dev.Device.Status(874) = 1 << 12
                   Ui.WaitFor(Function() CType(sphere.PictureBoxSphere.Image, Bitmap).GetPixel(sphere.osx - 64, sphere.osy - 63).ToArgb() = Color.Red.ToArgb(), "the sphere block on the screen")
                   Pm.Dev.Device.Status.Remove(874)
                   ' Reset recalibration writes the identity rotation.
                   Ui.Click(sphere.Button_Recal_Reset)
                   Pm.WaitForWrite(790, 49152)
                   Pm.WaitForWrite(791, 32768)
                   ' Power ranges: mW (the power with extra averaging, 705/706), then the device's flags.
                   Pm.Dev.Device.Registers(705) = 500
                   Ui.WaitFor(Function() sphere.LabelPower_mW.Text = "0.501 mW", "the power in mW")
                   Pm.Dev.Device.Status(512) = 2
                   Ui.WaitFor(Function() sphere.LabelPower_mW.Text = "Overrange", "the overrange")
                   Pm.Dev.Device.Status(512) = 4
                   Ui.WaitFor(Function() sphere.LabelPower_mW.Text = "Underrange", "the underrange")
                   Pm.Dev.Device.Status.Remove(512)
                   sphere.Close()
                   Assert.False(form.WP.ShowSphereFr)
               End Sub)
    End Sub

End Class
