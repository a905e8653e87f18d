Imports System.IO

''' <summary>Recorded samples: the memory scope, its FFT, and the data files.</summary>
Public Class RecordingTests
    Implements IClassFixture(Of ConnectedPm)

    Private ReadOnly Pm As ConnectedPm
    ''' <summary>
    ''' Each test instance gets a new directory. The "N" format writes the GUID as 32 hex digits
    ''' without hyphens.
    ''' </summary>
    Private ReadOnly Dir As String = Path.Combine(Path.GetTempPath(), "pmgui-rec-" & Guid.NewGuid().ToString("N"))

    ''' <summary>
    ''' Runs before each test, so every test starts from the same 64 samples and a reported fill
    ''' level of 64.
    ''' </summary>
    Public Sub New(pm As ConnectedPm)
        Me.Pm = pm
        Directory.CreateDirectory(Dir)
        ' 64 samples: power rising, S1 a sine of 8 periods, S2 0, S3 -0.5.
        For i As Integer = 0 To 63
            ' Sample i has power 100 + i, so sample 50 holds 150. S1 runs through 8 periods over
            ' the 64 samples; for example, i = 2 gives sin(π/2) = 1 and the word 49152.
            pm.Dev.Device.Samples(CUInt(i)) = {CUShort(100 + i), CUShort(32768 + 16384 * Math.Sin(2 * Math.PI * 8 * i / 64)), 32768US, 16384US}
        Next
        ' With 64 samples reported, the loaded record ends at index 63.
        pm.Dev.Device.Status(588) = 64
    End Sub

    Private Function LoadScope() As PM_GUI.Oscilloscope
        Dim form = Pm.Form
        Dim scope = PM_GUI.My.MyProject.Forms.Oscilloscope
        ' Zeroed first so the wait below can tell a fresh load (index 63) from a record already in
        ' place.
        form.WP.CurrentMemoryParameters.DataMaxIndex = 0
        form.Button_ShowOscilloscope.PerformClick()
        ' The scope is ready when the record reaches index 63 and the chart holds four series.
        Ui.WaitFor(Function() form.WP.CurrentMemoryParameters.DataMaxIndex = 63 And scope.Chart1.Series.Count = 4, "the scope")
        Return scope
    End Function

    <Fact>
    Public Sub ScopeShowsTheRecordedSamples()
        Ui.Run(Sub()
                   Dim scope = LoadScope()
                   Dim data = Pm.Form.WP.CurrentMemoryParameters
                   ' Sample 50 holds the power 100 + 50 and the constant fourth word set in the
                   ' constructor.
                   Assert.Equal(150US, data.Data1(50))
                   Assert.Equal(16384US, data.Data4(50))
                   Assert.True(scope.Chart1.Series(1).Points.Count > 0)
                   ' The spectrum of S1 peaks at its 8 periods in the record.
                   Dim fft = PM_GUI.My.MyProject.Forms.OscFFT
                   fft.CheckBoxFFTStokes1.Checked = True
                   scope.ButtonFFT.PerformClick()
                   fft.FFT_Replot()
                   Dim spectrum As Object = fft.Chart1.Series("Stokes1").Points
                   ' The Y values sit in a non-public instance field named Y of the points object,
                   ' which is read by reflection.
                   Dim y As List(Of Double) = CType(spectrum.GetType().GetField("Y", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).GetValue(spectrum), List(Of Double))
                   ' Eight periods over 64 samples put the peak in bin 8, counting the first bin
                   ' as 0.
                   Assert.Equal(8, y.IndexOf(y.Max()))
                   fft.Hide()
                   scope.Close()
               End Sub)
    End Sub

    <Fact>
    Public Sub DataSavedToBinAndTextFilesLoadBackTheSame()
        Ui.Run(Sub()
                   Dim scope = LoadScope()
                   Dim recorded = Pm.Form.WP.CurrentMemoryParameters
                   ' The same save-and-load round trip runs once in binary form and once in text
                   ' form.
                   For Each name As String In {"rec.bin", "rec.txt"}
                       Dim file As String = Path.Combine(Dir, name)
                       ' This queued answer takes the place of the save dialog; the second one
                       ' below answers the load dialog.
                       Ui.FileDialogAnswers.Enqueue(file)
                       scope.Button_Save_Data_Grid.PerformClick()
                       Assert.True(IO.File.Exists(file))
                       Ui.FileDialogAnswers.Enqueue(file)
                       Ui.Click(scope.Button_Load_Data)
                       ' Loading replaces the parameter object, so a new reference shows that the
                       ' file's data has been taken in.
                       Ui.WaitFor(Function() Pm.Form.WP.CurrentMemoryParameters IsNot recorded, "the file's data")
                       Dim loaded = Pm.Form.WP.CurrentMemoryParameters
                       Assert.Equal(recorded.DataMaxIndex, loaded.DataMaxIndex)
                       ' Only the first 64 entries are compared, the part the record filled.
                       Assert.Equal(recorded.Data2.Take(64), loaded.Data2.Take(64))
                       Assert.Equal(recorded.TimeStamps_ns.Take(64), loaded.TimeStamps_ns.Take(64))
                       Assert.Equal(recorded.MemoryExponent, loaded.MemoryExponent)
                       Assert.Equal(recorded.ATE, loaded.ATE)
                       Assert.Equal(recorded.TimeStampRef_10ns, loaded.TimeStampRef_10ns)
                       ' The recorded object is put back and memory mode selected again, so the
                       ' next pass saves the record and not the data just loaded.
                       Pm.Form.WP.CurrentMemoryParameters = recorded
                       scope.RadioButtonMemory.Checked = True
                   Next
                   scope.Close()
               End Sub)
    End Sub

    <Fact>
    Public Sub AutoSaveWritesTheRecordingToTheChosenFile()
        Ui.Run(Sub()
                   Dim form = Pm.Form
                   Dim file As String = Path.Combine(Dir, "auto.bin")
                   ' No data is reported yet, so nothing is saved before the recording runs.
                   Pm.Dev.Device.Status(588) = 0
                   form.RadioButtonNormal.Checked = True
                   Ui.Click(form.Button_Activate_Int_Trigger)
                   ' The worker writes 1 to 584 to start; mirroring that into the status makes the
                   ' device seem to follow.
                   Pm.WaitForWrite(584, 1)
                   Pm.Dev.Device.Status(584) = 1
                   Ui.FileDialogAnswers.Enqueue(file)
                   Ui.Click(form.ButtonStartSaving)
                   ' The caption changes at once on the click.
                   Assert.Equal("Stop Saving", form.ButtonStartSaving.Text)
                   ' Now 64 samples are reported, enough for the first part to be saved.
                   Pm.Dev.Device.Status(588) = 64
                   Ui.WaitFor(Function() form.WP.FilesSaved = 1, "the first saved part")
                   Ui.Click(form.Button_Activate_Int_Trigger)
                   Pm.WaitForWrite(584, 0)
                   Pm.Dev.Device.Status(584) = 0
                   Ui.WaitFor(Function() form.ButtonStartSaving.Text = "Start Saving", "the end of saving")
                   ' The expected size is a header followed by 16 bytes for each of the 64
                   ' samples.
                   Assert.Equal(PM_GUI.PM_FileIO.HeaderLength + 64 * 16, New FileInfo(file).Length)
               End Sub)
    End Sub

    <Fact>
    Public Sub TriggeredAutoSaveWritesTheBlockAndItsIndexAndTheScopeReloadsIt()
        Ui.Run(Sub()
                   Dim form = Pm.Form
                   form.RadioButtonExtGateTrig1.Checked = True
                   form.Numbox_Memory_Exponent.Value = 10
                   form.RadioButtonTriggeredGated.Checked = True
                   ' Index 1 asks for an index file beside the saved blocks.
                   form.ComboBoxSaveIndexFile.SelectedIndex = 1
                   Ui.Click(form.Button_Activate_Int_Trigger)
                   ' 2^(26 - 10) - 1 blocks may be re-armed.
                   Pm.WaitForWrite(591, 65535)
                   ' 29 is bits 0, 2, 3 and 4 together. The mask waits until all four are set in
                   ' register 584, whatever the other bits hold.
                   Ui.WaitFor(Function() (Pm.Dev.Device.Registers(584) And 29) = 29, "the triggered recording start")
                   ' The status mirrors what the worker wrote, the way a device would report it.
                   Pm.Dev.Device.Status(584) = Pm.Dev.Device.Registers(584)
                   Ui.FileDialogAnswers.Enqueue(Path.Combine(Dir, "event.bin"))
                   Ui.Click(form.ButtonStartSaving)
                   ' Status 590 set to 1 is what this test gives the worker before the first block
                   ' is saved.
                   Pm.Dev.Device.Status(590) = 1
                   Ui.WaitFor(Function() form.WP.FilesSaved = 1, "the first block saved")
                   ' Saving stops before the recording does, so no second block follows.
                   Ui.Click(form.ButtonStartSaving)
                   Ui.Click(form.Button_Activate_Int_Trigger)
                   Pm.WaitForWrite(584, 0)
                   Pm.Dev.Device.Status(584) = 0
                   Pm.Dev.Device.Status.Remove(590)
                   ' The index file is named after the chosen file with "_index.txt". Its single
                   ' line holds the block number, a timestamp to the millisecond and the path of
                   ' event_001.bin.
                   Dim index As String() = IO.File.ReadAllLines(Path.Combine(Dir, "event_index.txt"))
                   Assert.Single(index)
                   Assert.Matches("^1\t\d{4}-\d\d-\d\d \d\d:\d\d:\d\d\.\d{3}\t.*event_001\.bin$", index(0))
                   ' The scope's file mode opens the block just saved.
                   Dim scope = PM_GUI.My.MyProject.Forms.Oscilloscope
                   scope.Show()
                   scope.RadioButtonFile.Checked = True
                   ' With exponent 10 the block holds 2^10 = 1024 samples, so the last index is
                   ' 1023. Sample 50 keeps the constructor's power of 150.
                   Assert.Equal(1023, form.WP.CurrentMemoryParameters.DataMaxIndex)
                   Assert.Equal(CUShort(100 + 50), form.WP.CurrentMemoryParameters.Data1(50))
                   scope.RadioButtonMemory.Checked = True
                   scope.Close()
                   ' The index, trigger and cyclic settings go back to their defaults for the
                   ' class's later tests.
                   form.ComboBoxSaveIndexFile.SelectedIndex = 0
                   form.RadioButtonNormal.Checked = True
                   form.RadioButtonExtGateTrig0.Checked = True
                   form.WP.SDRAM_IsCyclic = False
               End Sub)
    End Sub

    <Fact>
    Public Sub StopSavingDropsTheSaveStillPending()
        Ui.Run(Sub()
                   Dim form = Pm.Form
                   Dim file As String = Path.Combine(Dir, "pending.bin")
                   Ui.FileDialogAnswers.Enqueue(Path.Combine(Dir, "stopped.bin"))
                   Ui.Click(form.ButtonStartSaving)
                   ' The worker ends its pass; the next starts only when this thread pumps again.
                   Do Until form.WP.BGW_Status = 1
                       Threading.Thread.Sleep(5)
                   Loop
                   ' A block's save that the screens requested, then "Stop Saving".
                   form.WP.CurrentMemoryParameters.OscSaveFilename = file
                   ' The request is set while the worker is between passes, so the stop click
                   ' lands before any pass can act on it.
                   form.WP.CurrentMemoryParameters.OscSaveData = True
                   Ui.Click(form.ButtonStartSaving)
                   Assert.Equal("Start Saving", form.ButtonStartSaving.Text)
                   ' The next pass clears the flag. The file must still be missing afterwards,
                   ' which means the request was dropped and not carried out.
                   Ui.WaitFor(Function() Not form.WP.CurrentMemoryParameters.OscSaveData, "the worker's next pass")
                   Assert.False(IO.File.Exists(file))
               End Sub)
    End Sub

    <Fact>
    Public Sub HeaderOfAFileWithAnotherExtensionIsRefused()
        Ui.Run(Sub()
                   Dim form = Pm.Form
                   ' Only the extension differs from the files saved above, and read_header must
                   ' return Nothing for it.
                   form.System_Filename = Path.Combine(Dir, "rec.dat")
                   Assert.Null(form.read_header(New BinaryReader(New MemoryStream(New Byte(1023) {}))))
               End Sub)
    End Sub

End Class
