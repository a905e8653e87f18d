Imports System.IO

''' <summary>The PMD sweeps of the sweep window, with the EPS and LU stand-ins.</summary>
Public Class SweepTests
    Implements IClassFixture(Of ConnectedPm)

    Private ReadOnly Pm As ConnectedPm
    ''' <summary>The program's own windows, on the UI thread.</summary>
    Private ReadOnly Property Sweep As PM_GUI.SweepLU1000
        Get
            ' The form is fetched again on each use, so after Close the next access gets a new
            ' default instance.
            Return PM_GUI.My.MyProject.Forms.SweepLU1000
        End Get
    End Property

    Private ReadOnly Property Result As PM_GUI.ResultForm
        Get
            Return PM_GUI.My.MyProject.Forms.ResultForm
        End Get
    End Property

    Public Sub New(pm As ConnectedPm)
        Me.Pm = pm
    End Sub

    ''' <summary>
    ''' Runs body with the EPS connected, the 14-state table generated and the sweep window open;
    ''' then closes the sweep and result windows, so that the next test opens them anew.
    ''' </summary>
    Private Sub WithSweepWindow(body As Action(Of PM_GUI.Form1, DeviceRunner))
        ' The samples are rewritten here because an earlier WithExtSweep test of this class may
        ' have replaced them with a seed's recording on the shared device.
        MeasurementTests.WithEps(Pm, Sub(form, eps)
                                         For k As Integer = 0 To 13
                                             Pm.Dev.Device.Samples(CUInt(k)) = MeasurementTests.Sample(30000, k)
                                         Next
                                         ' Status 584 is cleared so the table measurement ends at
                                         ' once, as in MeasurementTests.
                                         Pm.Dev.Device.Status(584) = 0
                                         Ui.Click(form.Button_Mueller_GEN)
                                         ' The table gets up to 120 seconds, and the sweep button
                                         ' is enabled along with it.
                                         Ui.WaitFor(Function() form.Button_Sweep_LU1000.Enabled And form.TabControl.Enabled, "the table", 120)
                                         Ui.Click(form.Button_Sweep_LU1000)
                                         body(form, eps)
                                         ' Closing both windows makes the next Sweep and Result
                                         ' lookups build new ones.
                                         Result.Close()
                                         Sweep.Close()
                                         ' The overrides are removed so the next test sets them
                                         ' afresh; 588 may have come from a seed.
                                         Pm.Dev.Device.Status.Remove(584)
                                         Pm.Dev.Device.Status.Remove(588)
                                     End Sub)
    End Sub

    ''' <summary>
    ''' Runs body with the sweep window on "Other laser", 3 channels, and the polarimeter holding the
    ''' recording of 3 channels of a seed in stubs/Device.
    ''' </summary>
    Private Sub WithExtSweep(seedName As String, body As Action(Of PM_GUI.Form1, DeviceRunner))
        WithSweepWindow(Sub(form, eps)
                            ' The seed is read with its log discarded. Only its samples and its
                            ' status 588 are used.
                            Dim seed As New DeviceStandIn.Device(File.ReadAllLines("../../../../stubs/Device/" & seedName), TextWriter.Null)
                            ' The seed's samples overwrite those of the shared device under the
                            ' same addresses.
                            For Each sample In seed.Samples
                                Pm.Dev.Device.Samples(sample.Key) = sample.Value
                            Next
                            ' The seed's fill level makes the polarimeter report exactly that
                            ' recording.
                            Pm.Dev.Device.Status(588) = seed.Status(588)
                            Sweep.RadioButtonExt.Checked = True
                            Sweep.NumericExtChannels.Value = 3
                            body(form, eps)
                        End Sub)
    End Sub

    Private Sub ConnectLu()
        ' The list must be filled before the LU's address can be entered.
        Ui.WaitFor(Function() Sweep.ComboBox_LU_List.Items.Count >= 2, "the LU list")
        Sweep.ComboBox_LU_List.Text = "127.0.0.28"
        Ui.Click(Sweep.Button_LU_Connect)
        ' The settings group is enabled only once the LU has answered.
        Ui.WaitFor(Function() Sweep.GroupBoxSweepSettings.Enabled, "the LU's settings")
    End Sub

    Private Sub DisconnectLu()
        ' The connect button toggles, and its caption coming back marks the LU as released.
        Ui.Click(Sweep.Button_LU_Connect)
        Ui.WaitFor(Function() Sweep.Button_LU_Connect.Text = "USB/LAN Connect", "the LU disconnection")
    End Sub

    ''' <summary>Runs body with the sweep window open and the LU stand-in (lu.seed) connected.</summary>
    Private Sub WithLu(body As Action(Of PM_GUI.Form1, DeviceRunner))
        Using lu As New DeviceRunner("127.0.0.28", File.ReadAllLines("../../../../stubs/Device/lu.seed"))
            WithSweepWindow(Sub(form, eps)
                                ConnectLu()
                                body(form, lu)
                                DisconnectLu()
                            End Sub)
        End Using
    End Sub

    <Fact>
    Public Sub LuConnectShowsItsLasersAndEnablesTheSettings()
        WithLu(Sub(form, lu)
                       Dim text As String = Sweep.RichTextBox1.Text
                       ' These lines are read from lu.seed and reported by the window on
                       ' connecting. The last-channel box takes the maximum of 96.
                       Assert.Contains("Device Firmware Version: 1.0.2.0", text)
                       Assert.Contains("2 Laser(s) installed.", text)
                       Assert.Contains("Start Frequency: 191.35 THz", text)
                       Assert.Contains("Grid Spacing: 050.00 GHz", text)
                       Assert.Contains("Max. Channel Nr.: 96", text)
                       Assert.Equal(96D, Sweep.NumericUpDownLastChannel.Value)
                       ' With switch 1 on the DUT path, the high-sensitivity box turns the polarimeter's mode on (708 = 0) and off (708 = 1).
                       Dim switch1 As Boolean = form.CheckBoxSwitch1.Checked
                       form.CheckBoxSwitch1.Checked = True
                       ' A value other than 0 and 1, so both expected writes are real changes.
                       Pm.Dev.Device.Registers(708) = 5
                       Sweep.CheckBoxHighSensMode.Checked = True
                       Pm.WaitForWrite(708, 0)
                       Sweep.CheckBoxHighSensMode.Checked = False
                       Pm.WaitForWrite(708, 1)
                       form.CheckBoxSwitch1.Checked = switch1
                   End Sub)
    End Sub

    <Fact>
    Public Sub LuReferenceThenDutSweepShowsTheDgd()
        WithLu(Sub(form, lu)
                       ' Three channels keep the sweep short, and the minimum pause speeds it up.
                       Sweep.NumericUpDownLastChannel.Value = 3
                       Sweep.NumericUpDownPauseTime.Value = Sweep.NumericUpDownPauseTime.Minimum
                       Ui.Click(Sweep.ButtonSweepREF)
                       Ui.WaitFor(Function() Sweep.ButtonSweepDUT.Enabled And Sweep.Enabled, "the reference sweep", 60)
                       ' One reference entry is kept per channel.
                       Assert.Equal(3, form.WP.DevTest.mRefArr.Count)
                       Ui.Click(Sweep.ButtonSweepDUT)
                       Ui.WaitFor(Function() Result.Visible, "the result", 60)
                       Assert.Contains("DGD [s]:", Result.RichTextBox1.Text)
                       ' With a start of 191.35 THz and a 50 GHz grid, the channels sit 0.05 THz
                       ' apart. Rounding to 4 places removes floating-point residue.
                       Assert.Equal({191.35, 191.4, 191.45}, form.WP.DevTest.mFreqList.Select(Function(f) Math.Round(f, 4)))
                       ' The LU was stepped through its channels and put back on its own.
                       Assert.Contains("W 176 = 3", lu.Log.ToString())
                       Assert.Equal(1, lu.Device.Registers(176))
                   End Sub)
    End Sub

    <Fact>
    Public Sub ExternalSweepWithBlankingFindsTheChannelsAndShowsTheDgd()
        WithExtSweep("sweep.seed", Sub(form, eps)
                       Sweep.RadioButtonLaserWithBlanking.Checked = True
                       ' The current log length marks where this sweep starts, so only the writes
                       ' it makes are searched.
                       Dim before As Integer = eps.Log.ToString().Length
                       Ui.Click(Sweep.ButtonExtSweepREF)
                       Ui.WaitFor(Function() Sweep.ButtonExtSweepDUT.Enabled And Sweep.Enabled, "the reference sweep", 60)
                       Assert.Equal(3, form.WP.DevTest.mRefArr.Count)
                       ' The EPS's pulse started the table with the recording; the EPS is left in its default.
                       Assert.Contains("W 226 = 3", eps.Log.ToString().Substring(before))
                       ' Register 226 was set to 3 during the sweep and is back at 2.
                       Assert.Equal(2, eps.Device.Registers(226))
                       Ui.Click(Sweep.ButtonExtSweepDUT)
                       Ui.WaitFor(Function() Result.Visible, "the result", 60)
                       Assert.Contains("DGD [s]:", Result.RichTextBox1.Text)
                       ' One Mueller matrix is kept per channel.
                       Assert.Equal(3, form.WP.DevTest.mMuellerList.Count)
                   End Sub)
    End Sub

    <Fact>
    Public Sub ExternalSweepWithStepTriggerTakesOneTableRunAChannel()
        WithExtSweep("steptrigger.seed", Sub(form, eps)
                       Sweep.RadioButtonLaserWithStepTrigger.Checked = True
                       Dim before As Integer = eps.Log.ToString().Length
                       Ui.Click(Sweep.ButtonExtSweepREF)
                       Ui.WaitFor(Function() Sweep.ButtonExtSweepDUT.Enabled And Sweep.Enabled, "the reference sweep", 60)
                       ' No pulse of the EPS's own: the laser's step triggers start the table.
                       Assert.DoesNotContain("W 226 = 3", eps.Log.ToString().Substring(before))
                       ' 3 channels × (trigger record + 14 states) are asked of the polarimeter.
                       Assert.Equal(45, Pm.Dev.Device.Registers(608))
                       ' Channel c's matrix holds its states in order, from the record after its trigger record.
                       For c As Integer = 0 To 2
                           ' Row 0 of channel c runs over 14 consecutive values starting at 30000
                           ' + 100c. For channel 1 that is 30100..30113, the values the test
                           ' expects from steptrigger.seed.
                           Assert.Equal(Enumerable.Range(30000 + 100 * c, 14).Select(Function(word) CDbl(word)), form.WP.DevTest.mRefArr(c).Row(0))
                       Next
                       Ui.Click(Sweep.ButtonExtSweepDUT)
                       Ui.WaitFor(Function() Result.Visible, "the result", 60)
                       Assert.Equal(3, form.WP.DevTest.mMuellerList.Count)
                   End Sub)
    End Sub

    <Fact>
    Public Sub SweepCalibrationIsSavedAndLoadsBack()
        ' A unique temporary file, so test runs do not collide.
        Dim file As String = Path.Combine(Path.GetTempPath(), "pmgui-sweepcal-" & Guid.NewGuid().ToString("N") & ".m")
        WithExtSweep("sweep.seed", Sub(form, eps)
                       Ui.FileDialogAnswers.Enqueue(file)
                       Ui.Click(Sweep.ButtonRunSweepCalibration)
                       ' The end is marked by the file existing and the window being enabled
                       ' again.
                       Ui.WaitFor(Function() IO.File.Exists(file) And Sweep.Enabled, "the saved calibration", 60)
                       ' 27.0 is formatted with the current culture's decimal separator, which the
                       ' saved line must match.
                       Assert.Contains("%Board temperature: " & 27.0.ToString("0.00") & " °C", IO.File.ReadAllText(file))
                       Ui.MessageBoxes.Clear()
                       Ui.FileDialogAnswers.Enqueue(file)
                       Ui.Click(Sweep.ButtonLoadSweepCalibration)
                       ' Single also checks that exactly one message box appeared. The counts are
                       ' 3 frequencies and 3 matrices of each kind, one per channel.
                       Assert.Equal("Result of calibration file parsing: " & vbCr & "Number of Frequencies: 3" & vbCr & "Number of PDLDkorr Matrices: 3" & vbCr & "Number of DEPkorr Matrices: 3", Ui.MessageBoxes.Single())
                   End Sub)
        ' Runs after the sweep window has closed.
        IO.File.Delete(file)
    End Sub

End Class
