''' <summary>The measurement sequences with the polarization synthesizer (EPS) stand-in.</summary>
Public Class MeasurementTests
    Implements IClassFixture(Of ConnectedPm)

    Private ReadOnly Pm As ConnectedPm

    ''' <summary>
    ''' xUnit builds a new instance before each test, so the 14 table samples are written again
    ''' every time. This undoes any test that replaced them on the shared device.
    ''' </summary>
    Public Sub New(pm As ConnectedPm)
        Me.Pm = pm
        ' The 14 output states of a table: power 30000, Stokes vectors spread over the sphere.
        For k As Integer = 0 To 13
            pm.Dev.Device.Samples(CUInt(k)) = Sample(30000, k)
        Next
    End Sub

    ''' <summary>A memory sample: the given power and table state k mod 14, offset binary.</summary>
    Public Shared Function Sample(power As UShort, k As Integer) As UShort()
        ' k Mod 14 wraps the index, so k = 15 reads state 1.
        Dim s As Double() = SpreadSop(k Mod 14)
        ' Each Stokes component in [-1, 1] maps onto 16384..49152 around 32768. For example, s = 0
        ' gives 32768, s = 1 gives 49152 and s = -0.5 gives 24576. The power goes in unchanged as
        ' the first word.
        Return {power, CUShort(32768 + 16384 * s(0)), CUShort(32768 + 16384 * s(1)), CUShort(32768 + 16384 * s(2))}
    End Function

    ''' <summary>The k-th of 14 unit Stokes vectors spread evenly over the sphere.</summary>
    Public Shared Function SpreadSop(k As Integer) As Double()
        ' cos(theta) = 1 - (2k + 1)/14 steps evenly from 13/14 at k = 0 down to -13/14 at k = 13,
        ' so each state sits in its own band of equal area.
        Dim theta As Double = Math.Acos(1 - 2 * (k + 0.5) / 14)
        ' π(3 - √5) is the golden angle, about 2.400 rad, so each state turns that far from the
        ' previous one around the axis and no two states line up.
        Dim phi As Double = k * Math.PI * (3 - Math.Sqrt(5))
        ' Since sin² + cos² = 1, every vector has unit length.
        Return {Math.Sin(theta) * Math.Cos(phi), Math.Sin(theta) * Math.Sin(phi), Math.Cos(theta)}
    End Function

    ''' <summary>Runs body on the UI thread with the EPS stand-in (127.0.0.26) connected on the screen.</summary>
    Public Shared Sub WithEps(pm As ConnectedPm, body As Action(Of PM_GUI.Form1, DeviceRunner))
        Using eps As New DeviceRunner("127.0.0.26", "text 0x60 EPS test")
            Ui.Run(Sub()
                       Dim form = pm.Form
                       form.ComboBox_EPS_List.Text = "127.0.0.26"
                       Ui.Click(form.Button_EPS_Connect)
                       ' The button caption is the sign of the connection, and body starts only
                       ' once it reads "Disconnect".
                       Ui.WaitFor(Function() form.Button_EPS_Connect.Text = "Disconnect", "the EPS connection")
                       body(form, eps)
                       ' The same button disconnects. Waiting for its caption to come back leaves
                       ' the form ready for the next WithEps call.
                       Ui.Click(form.Button_EPS_Connect)
                       Ui.WaitFor(Function() form.Button_EPS_Connect.Text = "USB/LAN Connect", "the EPS disconnection")
                   End Sub)
        End Using
    End Sub

    <Fact>
    Public Sub InternalScramblerIsDetachedWithoutClosingThePmLink()
        Ui.Run(Sub()
                   Dim form = Pm.Form
                   ' Two rounds show that after a detach the card can be attached again.
                   For i As Integer = 1 To 2
                       form.ComboBox_EPS_List.Text = "Internal scrambler card"
                       Ui.Click(form.Button_EPS_Connect)
                       Ui.WaitFor(Function() form.Button_EPS_Connect.Text = "Disconnect", "the internal scrambler")
                       Ui.Click(form.Button_EPS_Connect)
                       Ui.WaitFor(Function() form.Button_EPS_Connect.Text = "USB/LAN Connect", "the detach")
                   Next
               End Sub)
        ' A scrambler on the network then gets a link of its own, and the PM's link goes on.
        WithEps(Pm, Sub(form, eps)
                       ' 9 is written first so that the write of 8 is a visible change. 8 is also
                       ' the value the seed puts in register 513, so the form ends where it
                       ' started.
                       form.NumBox_ATE.Value = 9
                       Pm.WaitForWrite(513, 9)
                       form.NumBox_ATE.Value = 8
                       Pm.WaitForWrite(513, 8)
                   End Sub)
    End Sub

    <Fact>
    Public Sub MuellerMatrixOfAnIdenticalDutIsTheIdentity()
        WithEps(Pm, Sub(form, eps)
                       ' The device ends each table measurement at once (584 bit 0 clear).
                       Pm.Dev.Device.Status(584) = 0
                       Ui.Click(form.Button_Mueller_GEN)
                       ' Table generation may take long, hence the 120-second limit. It is done
                       ' when the reference button and the tabs are enabled again.
                       Ui.WaitFor(Function() form.Button_Mueller_REF.Enabled And form.TabControl.Enabled, "the table", 120)
                       Ui.Click(form.Button_Mueller_REF)
                       Ui.WaitFor(Function() form.Button_Mueller_DUT.Enabled And form.TabControl.Enabled, "the reference")
                       Ui.Click(form.Button_Mueller_DUT)
                       Dim result = PM_GUI.My.MyProject.Forms.ResultForm
                       Ui.WaitFor(Function() result.Visible, "the result")
                       ' Reference and DUT read the same samples, so the matrix is the identity
                       ' and loss and PDL round to zero. The Replace lets a rounded negative zero
                       ' pass.
                       Assert.Contains("Mean Loss: 0.0000 dB", result.RichTextBox1.Text.Replace("-0.0000", "0.0000"))
                       Assert.Contains("PDL:       0.0000 dB", result.RichTextBox1.Text.Replace("-0.0000", "0.0000"))
                       result.Hide()
                       Ui.Click(form.Button_Table_Stop)
                       ' EPS register 229 returning to 0 is taken as the table stopped. After that
                       ' the reference button must be disabled.
                       Ui.WaitFor(Function() eps.Device.Registers(229) = 0, "the table stop")
                       Assert.False(form.Button_Mueller_REF.Enabled)
                       Pm.Dev.Device.Status.Remove(584)
                   End Sub)
    End Sub

    <Fact>
    Public Sub CancelledReferenceDoesNotOfferTheDutMeasurement()
        WithEps(Pm, Sub(form, eps)
                       ' Without BNC sync the reference takes a second a state.
                       form.CheckBoxSyncBNC1.Checked = False
                       ' The selection and the sync box are saved and restored at the end, since
                       ' the form is shared with the class's other tests.
                       Dim states As Integer = form.ComboBoxIStates.SelectedIndex
                       form.ComboBoxIStates.SelectedIndex = 7
                       Ui.Click(form.Button_Mueller_GEN)
                       Ui.WaitFor(Function() form.Button_Mueller_REF.Enabled And form.TabControl.Enabled, "the table", 120)
                       Ui.Click(form.Button_Mueller_REF)
                       ' Waiting for the second state makes the cancel land while the reference is
                       ' under way, not before it starts.
                       Ui.WaitFor(Function() form.LabelProgressString.Text.StartsWith("Measuring SOP 2"), "the reference under way")
                       Ui.Click(form.ButtonCancelProcess)
                       Ui.WaitFor(Function() form.TabControl.Enabled, "the cancel")
                       Assert.False(form.Button_Mueller_DUT.Enabled)
                       form.CheckBoxSyncBNC1.Checked = True
                       form.ComboBoxIStates.SelectedIndex = states
                   End Sub)
    End Sub

    <Fact>
    Public Sub DelayMeasurementSetupZeroesTheBncDelayAndLetsTheEpsTrigger()
        WithEps(Pm, Sub(form, eps)
                       ' A nonzero value lets the assertion below see that the setup cleared it.
                       Pm.Dev.Device.Registers(739) = 77
                       Ui.Click(form.ButtonDUTDelayMeas)
                       ' EPS register 226 reaching 3 marks the setup as done.
                       Ui.WaitFor(Function() eps.Device.Registers(226) = 3, "the EPS trigger mode")
                       Assert.Equal(0, Pm.Dev.Device.Registers(739))
                       ' The trigger radio buttons go back to normal mode and gate 0 for the later
                       ' tests.
                       form.RadioButtonNormal.Checked = True
                       form.RadioButtonExtGateTrig0.Checked = True
                   End Sub)
    End Sub

    <Fact>
    Public Sub ReferenceMeasurementWithoutTheTriggerTimesOut()
        WithEps(Pm, Sub(form, eps)
                       ' 584 bit 0 stays set: the device never sees the EPS trigger.
                       Ui.MessageBoxes.Clear()
                       Ui.Click(form.Button_Mueller_REF)
                       ' The test waits both for the tabs to return and for a message box.
                       Ui.WaitFor(Function() form.TabControl.Enabled And Ui.MessageBoxes.Count > 0, "the timeout")
                       Assert.Equal("Timeout reached. Check BNC cable.", Ui.MessageBoxes(0))
                   End Sub)
    End Sub

    <Fact>
    Public Sub ExtinctionMethodFindsMaximumAndMinimumPower()
        WithEps(Pm, Sub(form, eps)
                       ' Cleared so that index 0 holds the message of this measurement.
                       Ui.MessageBoxes.Clear()
                       Ui.Click(form.Button_Extinction_PDL_Measurement)
                       Ui.WaitFor(Function() Ui.MessageBoxes.Count > 0, "the PDL evaluation", 60)
                       ' All 14 samples carry the same power, so maximum and minimum agree and the
                       ' PDL comes out as 0 dB.
                       Assert.Contains("Max. Power: 012.50 µW", Ui.MessageBoxes(0))
                       Assert.Contains("Min. Power: 012.50 µW", Ui.MessageBoxes(0))
                       Assert.Contains("PDL = 0 dB", Ui.MessageBoxes(0))
                   End Sub)
    End Sub

End Class
