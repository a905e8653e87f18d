Imports System.IO

''' <summary>A polarimeter stand-in on 127.0.0.21 that the main form is connected to.</summary>
Public Class ConnectedPm
    Implements IDisposable

    Public Shared ReadOnly Seed As String = "text 656 PM1000 test unit" & vbLf &
        "reg 645 42" & vbLf & "reg 640 0x1080" & vbLf & "reg 585 0x1A10" & vbLf & "reg 558 1" & vbLf &
        "reg 581 19341" & vbLf & "reg 579 18500" & vbLf & "reg 580 20000" & vbLf & "reg 513 8" & vbLf &
        "reg 709 511" & vbLf & "reg 598 18" & vbLf & "reg 748 9" & vbLf & "reg 750 9" & vbLf & "reg 697 768" & vbLf &
        "reg 522 12" & vbLf & "reg 523 32768" & vbLf & "reg 705 12" & vbLf & "reg 706 32768" & vbLf & "reg 536 32768" & vbLf &
        "reg 540 49152" & vbLf & "reg 541 32768" & vbLf & "reg 542 16384" & vbLf & "frame 0 12 01" & vbLf & "frame 1 16384 " & New String("0"c, 20) & "0001" & vbLf & "frame 1 0 " & New String("0"c, 20) & "0002" & vbLf & "frame 2 0 " & New String("0"c, 28) & "0007" & vbLf & "reg 537 52429" & vbLf & "reg 538 58982" & vbLf & "reg 539 32768" & vbLf &
        "reg 614 1" & vbLf & "reg 612 22282" & vbLf & "reg 933 432" & vbLf & "reg 672 101" & vbLf & "reg 673 102" & vbLf & "reg 674 103" & vbLf & "reg 675 104" & vbLf &
        String.Join(vbLf, Enumerable.Range(560, 16).Select(Function(a) "reg " & a & " " & If((a - 560) Mod 5 = 0, 32868 + 100 * ((a - 560) \ 5), 32768))) & vbLf & "reg 576 14"

    Public ReadOnly Dev As New DeviceRunner("127.0.0.21", Seed)
    Public ReadOnly Form As PM_GUI.Form1

    Public Sub New()
        ' The connection runs on the UI thread. xUnit makes this fixture once per test class and
        ' shares it among that class's tests.
        Ui.Run(Sub() ConnectTests.Connect(Ui.MainForm(), "127.0.0.21"))
        Form = Ui.MainForm()
    End Sub

    ''' <summary>Waits until the worker wrote Value to register Addr.</summary>
    Public Sub WaitForWrite(addr As Integer, value As Integer)
        ' The message is built once, when the wait starts, so "it holds" shows the value at that
        ' moment, not at the timeout. The wait lasts up to 10 seconds.
        Ui.WaitFor(Function() Dev.Device.Registers(addr) = value, "register " & addr & " = " & value & " (it holds " & Dev.Device.Registers(addr) & ")", 10)
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        Ui.Run(Sub() ConnectTests.Disconnect(Form))
        Dev.Dispose()
    End Sub

End Class

''' <summary>The worker (SYNC) against the device stand-in: settings, live data and requests.</summary>
Public Class SyncDeviceTests
    Implements IClassFixture(Of ConnectedPm)

    Private ReadOnly Pm As ConnectedPm

    Public Sub New(pm As ConnectedPm)
        Me.Pm = pm
    End Sub

    <Fact>
    Public Sub SettingsOnTheScreensAreWrittenToTheDevice()
        Ui.Run(Sub()
                   Dim form = Pm.Form
                   ' 8 is the seed's register 513, shown on the form after connecting.
                   Assert.Equal(8D, form.NumBox_ATE.Value)
                   form.NumBox_ATE.Value = 10
                   Pm.WaitForWrite(513, 10)
                   Assert.Contains("97.7", form.LabelSamplingRate.Text)
                   form.Numbox_Memory_Exponent.Value = 12
                   Pm.WaitForWrite(585, 12)
                   form.ComboBoxNormalization.SelectedIndex = 2
                   Pm.WaitForWrite(558, 2)
                   form.NumBox_Frequency.Value = 195.5D
                   ' The frequency goes to the device in units of 0.01 THz: 195.5 gives 19550,
                   ' just as the seed's 19341 stands for 193.41.
                   Pm.WaitForWrite(581, 19550)
                   form.RadioButtonExtGateTrig1.Checked = True
                   ' Selecting gate/trigger 1 writes 8 to register 604.
                   Pm.WaitForWrite(604, 8)
                   ' A change made on the device is taken into the screen.
                   Pm.Dev.Device.Registers(513) = 6
                   ' The other direction: a value set on the device shows up on the form.
                   Ui.WaitFor(Function() form.NumBox_ATE.Value = 6, "ATE read back")
               End Sub)
    End Sub

    <Fact>
    Public Sub CurrentSopAndPowerBecomeTheTriggerReferences()
        Ui.Run(Sub()
                   Dim form = Pm.Form
                   Ui.Click(form.Button_Set_Current_SOP)
                   Ui.WaitFor(Function() form.Label_ReferenceSOP.Text = "[0.60; 0.80; 0.00]", "the reference SOP label")
                   ' Setting the reference also writes 58982 to register 600.
                   Pm.WaitForWrite(600, 58982)
                   Ui.Click(form.Button_Set_Opposite_SOP)
                   ' The opposite SOP negates each component of the reference.
                   Ui.WaitFor(Function() form.Label_ReferenceSOP.Text = "[-0.60; -0.80; 0.00]", "the opposite SOP label")
                   ' A typed reference with a part that is not a number is refused whole.
                   Ui.MessageBoxes.Clear()
                   form.ComboBox_Reference_SOP.Text = "1; x; 0"
                   Ui.Click(form.Button_Set_Reference_SOP)
                   Assert.Equal(1, Ui.MessageBoxes.Count)
                   ' The reference still holds -0.6 from the opposite SOP set above, checked to 2
                   ' decimals, so no part of the typed value was taken.
                   Assert.Equal(-0.6F, form.WP.PM_SOPTrigger_SOPReference(0), 2)
                   Ui.Click(form.Button_Set_Current_Pow)
                   ' The power target takes the current power, 12 here, and register 597 receives
                   ' it.
                   Ui.WaitFor(Function() form.NumBox_PowTarget.Value = 12, "the power target")
                   Pm.WaitForWrite(597, 12)
               End Sub)
    End Sub

    <Fact>
    Public Sub RecordingStartsAndStopsAndFollowsTheDeviceStatus()
        Ui.Run(Sub()
                   Dim form = Pm.Form
                   form.RadioButtonNormal.Checked = True
                   Ui.Click(form.Button_Activate_Int_Trigger)
                   ' The worker writes 1 to 584 to start recording, and the status is then set to
                   ' match, as a device would report it.
                   Pm.WaitForWrite(584, 1)
                   Pm.Dev.Device.Status(584) = 1
                   Pm.Dev.Device.Status(588) = 300
                   ' The address label shows status 588, and the button caption follows status
                   ' 584.
                   Ui.WaitFor(Function() form.Label_CurAddress.Text = "300" And form.Button_Activate_Int_Trigger.Text = "Stop Recording", "the recording status")
                   Ui.Click(form.Button_Activate_Int_Trigger)
                   Pm.WaitForWrite(584, 0)
                   Pm.Dev.Device.Status(584) = 0
                   Ui.WaitFor(Function() form.Button_Activate_Int_Trigger.Text = "Start Recording", "the end of the recording")
                   Pm.Dev.Device.Status.Clear()
               End Sub)
    End Sub

    <Fact>
    Public Sub DarkCurrentIsResetAndAsksToTurnOffPowerFirst()
        Ui.Run(Sub()
                   Dim form = Pm.Form
                   Ui.MessageBoxes.Clear()
                   Ui.Click(form.ButtonResetDarkCurrent)
                   ' Two message boxes are expected: the request to turn off the light, then the
                   ' confirmation.
                   Ui.WaitFor(Function() form.TabControl.Enabled And Ui.MessageBoxes.Count = 2, "the dark current reset")
                   Assert.StartsWith("Please turn off optical power", Ui.MessageBoxes(0))
                   Assert.StartsWith("New dark current values stored", Ui.MessageBoxes(1))
                   ' Registers 676..679 must end up holding 101..104, the values the seed puts in
                   ' 672..675.
                   Assert.Equal({101US, 102US, 103US, 104US}, Pm.Dev.Device.Registers.Skip(676).Take(4).ToArray())
               End Sub)
    End Sub

    <Fact>
    Public Sub CalibrationIsSavedToAFileAndLoadedBack()
        Dim file As String = Path.Combine(Path.GetTempPath(), "pmgui-cal-" & Guid.NewGuid().ToString("N") & ".txt")
        Ui.Run(Sub()
                   Dim form = Pm.Form
                   ' Setting the file name and the flag asks the worker to save. The worker clears
                   ' the flag when it is done.
                   form.WP.Cal.CalFileName = file
                   form.WP.Cal.SaveCalToFile = True
                   Ui.WaitFor(Function() Not form.WP.Cal.SaveCalToFile And form.TabControl.Enabled And IO.File.Exists(file), "the saved calibration")
                   Dim text As String = IO.File.ReadAllText(file)
                   ' The 100 is 32868 - 32768, the seed's first diagonal word taken relative to
                   ' 32768. The shift line carries the 14 from register 576.
                   Assert.Contains("MMinv = [100     0     0     0;", text)
                   Assert.Contains("MMinv_shift = 14;", text)
                   ' Zeroing 560..576 means the load must bring back every value checked below.
                   For addr As Integer = 560 To 576
                       Pm.Dev.Device.Registers(addr) = 0
                   Next
                   form.WP.Cal.LoadCalFromFile = True
                   ' Register 577 becoming 1 marks the matrix as written.
                   Pm.WaitForWrite(577, 1)
                   Assert.Equal(32868, Pm.Dev.Device.Registers(560))
                   ' Register 575 holds the last diagonal word, 33168.
                   Assert.Equal(33168, Pm.Dev.Device.Registers(575))
                   Assert.Equal(14, Pm.Dev.Device.Registers(576))
                   ' The shift line may be left out: the matrix is loaded and the shift is 0.
                   IO.File.WriteAllText(file, text.Substring(0, text.IndexOf("MMinv_shift")))
                   Pm.Dev.Device.Registers(560) = 0
                   ' 577 is reset so the wait sees the new write.
                   Pm.Dev.Device.Registers(577) = 0
                   form.WP.Cal.LoadCalFromFile = True
                   Pm.WaitForWrite(577, 1)
                   Assert.Equal(32868, Pm.Dev.Device.Registers(560))
                   Assert.Equal(0, Pm.Dev.Device.Registers(576))
                   ' A file that holds no matrix is refused and writes nothing.
                   IO.File.WriteAllText(file, "no calibration here")
                   ' 560 is zeroed so that any write by the refused load would show.
                   Pm.Dev.Device.Registers(560) = 0
                   Ui.MessageBoxes.Clear()
                   form.WP.Cal.LoadCalFromFile = True
                   Ui.WaitFor(Function() Ui.MessageBoxes.Count = 1, "the parse error")
                   Assert.Equal("Error while parsing file.", Ui.MessageBoxes(0))
                   ' It is still 0, so nothing was written.
                   Assert.Equal(0, Pm.Dev.Device.Registers(560))
               End Sub)
        IO.File.Delete(file)
    End Sub

    <Fact>
    Public Sub SwitchesAndModulationAreWritten()
        Ui.Run(Sub()
                   Dim form = Pm.Form
                   form.CheckBoxSwitch1.Checked = Not form.CheckBoxSwitch1.Checked
                   ' The expected value adds 1, 2 and 4 for switches 1, 2 and 3. It therefore
                   ' holds whatever state the other two switches already had.
                   Pm.WaitForWrite(942, If(form.CheckBoxSwitch1.Checked, 1, 0) + If(form.CheckBoxSwitch2.Checked, 2, 0) + If(form.CheckBoxSwitch3.Checked, 4, 0))
                   form.NumericUpDownMeasDelay.Value = 7
                   Pm.WaitForWrite(610, 7)
                   form.CheckBoxDifferentialMeas.Checked = True
                   ' Only bit 15 (&H8000) of register 611 is checked.
                   Ui.WaitFor(Function() (Pm.Dev.Device.Registers(611) And &H8000) <> 0, "modulation on")
               End Sub)
    End Sub

    <Fact>
    Public Sub FlashRewriteReachesTheDevice()
        Ui.Run(Sub()
                   Ui.Click(Pm.Form.ButtonWriteCalToFlash)
                   ' The flash rewrite shows up as 1 in register 680.
                   Pm.WaitForWrite(680, 1)
               End Sub)
    End Sub

    <Fact>
    Public Sub ModulationTabShowsTheDevicesModulationDepth()
        Ui.Run(Sub()
                   Dim form = Pm.Form
                   form.TabControl.SelectedIndex = 5
                   Ui.WaitFor(Function() form.LabelCurrentModulationDepth.Text = "34.0 %", "the modulation depth (22282 / 2^16)")
                   ' The progress bar takes the rounded 34.
                   Assert.Equal(34, form.ProgressBarModulationDepth.Value)
                   ' Back to the first tab, so later tests start from there.
                   form.TabControl.SelectedIndex = 0
               End Sub)
    End Sub

    ''' <summary>Puts on the live registers a Stokes vector of 100 µW with DOP 0.8 along unit vector s.</summary>
    Private Sub SetDepolarizedSop(s As Double())
        ' The power of 100 goes in 522, with 523 set to 0.
        Pm.Dev.Device.Registers(522) = 100
        Pm.Dev.Device.Registers(523) = 0
        For i As Integer = 0 To 2
            ' 80 is the DOP of 0.8 times the power of 100.
            Dim value As Double = 80 * s(i)
            ' The integer part goes in 530, 532 and 534, offset by 32768.
            Pm.Dev.Device.Registers(530 + 2 * i) = CUShort(32768 + Math.Floor(value))
            ' The fraction is scaled by 65535 with bit 15 flipped. For a value of 0.25 the first
            ' word is 32768, and the second is CInt(16383.75) = 16384 Xor 32768 = 49152.
            Pm.Dev.Device.Registers(531 + 2 * i) = CUShort(CInt((value - Math.Floor(value)) * 65535) Xor 32768)
        Next
    End Sub

    <Fact>
    Public Sub InputCalibrationRestoresTheDopOfScrambledStates()
        Ui.Run(Sub()
                   Dim form = Pm.Form
                   Dim dialog = PM_GUI.My.MyProject.Forms.RandomizationForm
                   Dim shown As String = Nothing
                   ' The dialog is modal on this thread: it is read and answered from another.
                   Call New Threading.Thread(Sub()
                                                 ' The thread polls until the dialog shows, then
                                                 ' hands the reading and the click to the UI thread
                                                 ' with BeginInvoke, since the dialog's controls
                                                 ' belong to that thread.
                                                 Do Until dialog.Visible
                                                     Threading.Thread.Sleep(20)
                                                 Loop
                                                 dialog.BeginInvoke(Sub()
                                                                        shown = dialog.LabelRandomization.Text & " | " & dialog.LabelMatrices.Text
                                                                        Ui.Click(dialog.ButtonAccept)
                                                                    End Sub)
                                             End Sub) With {.IsBackground = True}.Start()
                   form.CheckBoxCalPDL.Checked = True
                   form.CheckBoxCalDOP.Checked = True
                   ' The 14 live registers from 522 on are saved and copied back at the end.
                   Dim live As UShort() = Pm.Dev.Device.Registers.Skip(522).Take(14).ToArray()
                   ' The calibration starts from state 0.
                   SetDepolarizedSop(MeasurementTests.SpreadSop(0))
                   Ui.Click(form.ButtonCalInputPDL)
                   ' The fiber "moves": each vector the worker reports taken is followed by the next state.
                   Dim seen As String = "", k As Integer = 0
                   Ui.WaitFor(Function()
                                  ' Each new progress text counts as one vector taken; k then
                                  ' moves the device to the next state, wrapping after 13.
                                  If form.LabelProgressString.Text <> seen Then
                                      seen = form.LabelProgressString.Text
                                      k += 1
                                      SetDepolarizedSop(MeasurementTests.SpreadSop(k Mod 14))
                                  End If
                                  ' The wait ends once the dialog has been read and answered and
                                  ' the tabs are enabled again.
                                  Return shown IsNot Nothing And form.TabControl.Enabled
                              End Function, "the calibration", 60)
                   ' The randomization must be below 1 with two decimals, and at least 10 matrices
                   ' must have been measured.
                   Assert.Matches("^Achieved Randomization : 0\.\d\d \| Measured Matrices : \d\d+$", shown)
                   Dim s As Double() = MeasurementTests.SpreadSop(3)
                   ' State 3 with a DOP of 0.8 is passed through both correction matrices.
                   Dim corrected = form.WP.DevTest.CalPDL_PDLDkopp * form.WP.DevTest.CalPDL_DEPkopp * New MathNet.Numerics.LinearAlgebra.Double.DenseVector({100, 80 * s(0), 80 * s(1), 80 * s(2)})
                   ' The corrected DOP must come out at 1 within ±0.02.
                   Assert.InRange(Math.Sqrt(corrected(1) ^ 2 + corrected(2) ^ 2 + corrected(3) ^ 2) / corrected(0), 0.98, 1.02)
                   ' The correction is cleared and the live registers restored for the class's
                   ' later tests.
                   form.ClearDUTPDLCal()
                   Array.Copy(live, 0, Pm.Dev.Device.Registers, 522, live.Length)
               End Sub)
    End Sub

    <Fact>
    Public Sub CancelledCalibrationKeepsTheCorrectionAndGivesTheScreensBack()
        Ui.Run(Sub()
                   Dim form = Pm.Form
                   ' Saved to check that the cancel does not replace the correction object.
                   Dim before = form.WP.DevTest.CalPDL_DEPkopp
                   Ui.Click(form.ButtonCalInputPDL)
                   Ui.WaitFor(Function() form.WP.DevTest.CalPDL_active, "the calibration start")
                   ' The tabs stay disabled while the calibration runs.
                   Assert.False(form.TabControl.Enabled)
                   Ui.Click(form.ButtonCancelProcess)
                   Ui.WaitFor(Function() form.TabControl.Enabled, "the cancel")
                   Assert.False(form.WP.DevTest.CalPDL_active)
                   Assert.Same(before, form.WP.DevTest.CalPDL_DEPkopp)
               End Sub)
    End Sub

End Class
