' Drives laser sweeps from an LU1000 laser unit or an external laser: it connects to the unit by
' USB description or IP address, shows the unit's lasers and channel limits, and hands sweep,
' calibration and evaluation settings to the shared Form1.WP objects. No hardware is touched here
' directly; each action fills fields on Form1.WP.DevLU, DevTest or RecPar and then raises a
' boolean request flag, so every parameter is written before its flag is set. UpdateList and
' UpdateLUSettings are public and fill the device list and the info box when called, while refresh
' and connect here only raise flags. Starting a sweep or calibration disables this form and
' Form1's main controls, and they stay disabled after the starting method returns.
Imports PM_GUI.Form1
Public Class SweepLU1000

    ''' <summary>
    ''' One channel count per laser, indices 0 to 3 (laser number minus one), filled by
    ''' UpdateLUSettings and used to cap the first and last channel controls.
    ''' </summary>
    Private MaxChannels(3) As UShort

    ''' <summary>
    ''' Only entries starting with "LU1000" reach the combo box; other entries are ignored by
    ''' UpdateList.
    ''' </summary>
    Public LuDevList As New List(Of String)
    Public LuDescription As String
    Private Dummy1 As UShort
    Private Dummy2 As UShort


    Private Sub SweepLU1000_Load(sender As Object, e As System.EventArgs) Handles Me.Load
        ' Sweep settings stay locked until UpdateLUSettings has shown the connected unit's limits.
        GroupBoxSweepSettings.Enabled = False
        RichTextBox1.Text = ""
        LU_Refresh()
    End Sub

    Private Sub SweepLU1000_FormClosing(sender As Object, e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        ' USB, TCP and UDP links are dropped here, as ButtonClose does before closing.
        If (Form1.WP.DevLU.IsConnectedByTCP = True) Or (Form1.WP.DevLU.IsConnectedByUDP = True) Or (Form1.WP.DevLU.IsConnectedByUSB2 = True) Or (Form1.WP.DevLU.IsConnectedByUSB3 = True) Then
            Form1.WP.DevLU.Disconnect = True
        End If
    End Sub
    Private Sub LU_Refresh()
        ' Only a request flag on Form1 is set; the device list arrives later through UpdateList.
        Form1.LU_Refresh_int = True
    End Sub

    ''' <summary>
    ''' Rebuilds the combo as: a prompt at index 0, then any LU1000 devices, then the last used IP
    ''' address as the final item.
    ''' </summary>
    Public Sub UpdateList()
        ComboBox_LU_List.Items.Clear()
        If LuDevList.Count = 0 Then
            ComboBox_LU_List.Items.Add("Type IP address...")
        Else
            ComboBox_LU_List.Items.Add("Sel. USB dev. / Type IP address...")
            For Each dev In LuDevList
                If dev.StartsWith("LU1000") Then
                    ComboBox_LU_List.Items.Add(dev)
                End If
            Next
        End If
        ComboBox_LU_List.Items.Add(My.Settings.LuLastIpAddress)

        ' If the last link was LAN the IP entry (always last) is preselected; otherwise a single
        ' USB device is preselected, e.g. list {"LU1000 A"} gives prompt, device and IP, Count 3,
        ' index 1, while zero or several devices leave the prompt selected.
        If My.Settings.LuLastConnectedByLan = True Then
            ComboBox_LU_List.SelectedIndex = ComboBox_LU_List.Items.Count - 1
        Else
            If ComboBox_LU_List.Items.Count() = 3 Then
                ComboBox_LU_List.SelectedIndex = 1
            Else
                ComboBox_LU_List.SelectedIndex = 0
            End If
        End If
    End Sub

    ''' <summary>
    ''' Acts as a toggle: any open TCP, UDP or USB link only gets a disconnect request; otherwise
    ''' the combo text picks USB (starts with "LU1000") or LAN (a dotted IPv4 address).
    ''' </summary>
    Private Sub LU_Connect()

        If Form1.WP.DevLU.IsConnectedByTCP = True Or Form1.WP.DevLU.IsConnectedByUDP = True Or Form1.WP.DevLU.IsConnectedByUSB2 = True Or Form1.WP.DevLU.IsConnectedByUSB3 = True Then
            Form1.WP.DevLU.Disconnect = True
        Else
            LuDescription = ComboBox_LU_List.Text
            If LuDescription.StartsWith("LU1000") Then
                Form1.LogString += vbCr
                Form1.LogString += "USB_Connect called at " + DateTime.Now.ToString("yyyy/MM/dd HH:mm:ss") + vbCr
                Form1.LogString += "LU_Description = " + LuDescription + vbCr
                ' The description is stored before Connect is raised, so it is already in place
                ' when the request is seen.
                Form1.WP.DevLU.LastDeviceDescr = LuDescription
                Form1.WP.DevLU.Connect = True

            Else
                Dim isIP As Boolean = False
                Dim IPstr As String() = ComboBox_LU_List.Text.Split(".")
                If IPstr.Length = 4 Then
                    isIP = True
                    For i As Integer = 0 To 3
                        If IsNumeric(IPstr(i)) = True Then
                            Dim number1 As Integer = CInt(IPstr(i))
                            If (number1 < 0) Or (number1 > 255) Then
                                isIP = False
                            End If
                        Else
                            isIP = False
                        End If
                    Next
                End If
                If isIP = True Then
                    Form1.WP.DevLU.LastDeviceIP = ComboBox_LU_List.Text
                    Form1.WP.DevLU.LastDeviceDescr = "LU"
                    Form1.WP.DevLU.ConnectLAN = True
                Else
                    MsgBox("Invalid device name:" + vbCr + ComboBox_LU_List.Text)
                End If
            End If
        End If

    End Sub

    Private Sub Button_LU_Connect_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button_LU_Connect.Click
        LU_Connect()
    End Sub

    Public Sub UpdateLUSettings()
        RichTextBox1.Text = ComboBox_LU_List.Text
        RichTextBox1.AppendText(vbCr + "Device Firmware Version: ")
        ' The firmware version is packed as four 4-bit digits, highest first, e.g. 0x1203 is shown
        ' as 1.2.0.3.
        RichTextBox1.AppendText(CType((Form1.WP.LU_FirmwareBCD >> 12) And 15, UInteger).ToString + ".")
        RichTextBox1.AppendText(((Form1.WP.LU_FirmwareBCD >> 8) And 15).ToString + ".")
        RichTextBox1.AppendText(((Form1.WP.LU_FirmwareBCD >> 4) And 15).ToString + ".")
        RichTextBox1.AppendText((Form1.WP.LU_FirmwareBCD And 15).ToString)

        RichTextBox1.AppendText(vbCr + CType(Form1.WP.LU_NoOfLasers, UInteger).ToString + " Laser(s) installed.")
        For i As Integer = 0 To (Form1.WP.LU_NoOfLasers - 1)
            RichTextBox1.AppendText(vbCr + "Laser " + (i + 1).ToString + ":")
            RichTextBox1.AppendText(vbCr + "Min. Frequency: " + Format(Form1.WP.LU_MinFrequency(i), "000.00 THz"))
            RichTextBox1.AppendText(vbCr + "Max. Frequency: " + Format(Form1.WP.LU_MaxFrequency(i), "000.00 THz"))
            RichTextBox1.AppendText(vbCr + "Start Frequency: " + Format(Form1.WP.LU_StartFrequency(i), "000.00 THz"))
            ' Grid spacing is held in 0.1 GHz units, hence the division by 10 for display.
            RichTextBox1.AppendText(vbCr + "Grid Spacing: " + Format(Form1.WP.LU_CurrentGridSpacing(i) / 10.0, "000.00 GHz"))
            ' Channel count is floor((max − start) in THz × 10000 / spacing in 0.1 GHz) + 1, since
            ' 1 THz is 10000 such units; e.g. start 191.25, max 196.25, spacing 500 gives 5 ×
            ' 10000 / 500 = 100, so 101 channels.
            MaxChannels(i) = (Math.Floor((Form1.WP.LU_MaxFrequency(i) - Form1.WP.LU_StartFrequency(i)) * 10000.0F / Form1.WP.LU_CurrentGridSpacing(i))) + 1
            RichTextBox1.AppendText(vbCr + "Max. Channel Nr.: " + CType(MaxChannels(i), UInteger).ToString)
        Next


        ' Laser numbers are 1-based and default to the first laser, whose limits are then applied
        ' by UpdateMinMaxChannel.
        NumericLaserNr.Value = 1
        NumericLaserNr.Maximum = Form1.WP.LU_NoOfLasers

        UpdateMinMaxChannel()

        NumericUpDownFirstChannel.Value = 1
        NumericUpDownFirstChannel.Maximum = MaxChannels(0)
        ' Value is reset before Maximum changes, and the final Value is written only after Maximum
        ' is raised, since a NumericUpDown throws when Value is set outside its range.
        NumericUpDownLastChannel.Value = 1
        NumericUpDownLastChannel.Maximum = MaxChannels(0)
        NumericUpDownLastChannel.Value = MaxChannels(0)
        NumericUpDownChannelStep.Value = 1

        GroupBoxSweepSettings.Enabled = True


        ' While connected, refresh and device choice are locked and the connect button becomes the
        ' disconnect toggle handled by LU_Connect.
        Button_LU_Refresh.Enabled = False
        ComboBox_LU_List.Enabled = False
        Button_LU_Connect.Text = "Disconnect"

    End Sub

    ''' <summary>
    ''' Applies the selected laser's channel limit, e.g. laser 2 uses MaxChannels(1); last channel
    ''' is clamped explicitly and lowering Maximum clamps the first channel too.
    ''' </summary>
    Private Sub UpdateMinMaxChannel()
        Dim i As Integer = NumericLaserNr.Value - 1
        NumericUpDownLastChannel.Value = Math.Min(MaxChannels(i), NumericUpDownLastChannel.Value)

        NumericUpDownFirstChannel.Maximum = MaxChannels(i)
        NumericUpDownLastChannel.Maximum = MaxChannels(i)

    End Sub

    Private Sub SelectFile()


    End Sub


    ''' <summary>
    ''' Copies the channel range, step and pause into DevTest, then locks the UI and raises
    ''' SweepLU1000SActivate last so the request sees complete settings.
    ''' </summary>
    Private Sub StartSweep()


        Form1.WP.DevTest.SweepLaserNr = CType(NumericLaserNr.Value, UShort)

        If CheckBoxAutoSwitch.Checked Then
            Form1.WP.DevTest.SweepAutoSwitch = True
        Else
            Form1.WP.DevTest.SweepAutoSwitch = False
        End If

        Form1.WP.DevTest.FirstChannel = NumericUpDownFirstChannel.Value
        Form1.WP.DevTest.LastChannel = NumericUpDownLastChannel.Value
        Form1.WP.DevTest.ChannelStep = NumericUpDownChannelStep.Value
        ' The pause control is in seconds and DevTest takes milliseconds, e.g. 0.5 becomes 500.
        Form1.WP.DevTest.PauseTime_ms = NumericUpDownPauseTime.Value * 1000
        Me.Enabled = False
        Form1.PanelControls.Enabled = False
        Form1.ToolStripMenuItem1.Enabled = False
        Form1.TabControl.Enabled = False
        Form1.WP.DevTest.SweepLU1000SActivate = True

    End Sub

    ''' <summary>
    ''' Uses the frequency list already in DevTest.mFreqList; the radio choice picks a
    ''' blanking-driven or step-triggered external sweep request.
    ''' </summary>
    Private Sub StartExtSweep()

        Me.Enabled = False
        Form1.PanelControls.Enabled = False
        Form1.ToolStripMenuItem1.Enabled = False
        Form1.TabControl.Enabled = False

        If RadioButtonLaserWithBlanking.Checked Then
            Form1.WP.DevTest.SweepExtLaserActivate = True
        End If

        If RadioButtonLaserWithStepTrigger.Checked Then
            Form1.WP.DevTest.SweepExtLaserActivateTriggered = True
        End If

    End Sub

    Private Sub ButtonSweepDUT_Click(sender As System.Object, e As System.EventArgs) Handles ButtonSweepDUT.Click
        ' DUT or reference is recorded before StartSweep raises the request flag.
        Form1.WP.DevTest.SweepIsDUT = True
        StartSweep()
    End Sub

    Private Sub ButtonSweepREF_Click(sender As System.Object, e As System.EventArgs) Handles ButtonSweepREF.Click
        Form1.WP.DevTest.SweepIsDUT = False
        StartSweep()
    End Sub

    Private Sub Button_LU_Refresh_Click(sender As System.Object, e As System.EventArgs) Handles Button_LU_Refresh.Click
        GroupBoxSweepSettings.Enabled = False
        RichTextBox1.Text = ""
        LU_Refresh()
    End Sub


    Private Sub NumericLaserNr_ValueChanged(sender As System.Object, e As System.EventArgs) Handles NumericLaserNr.ValueChanged
        UpdateMinMaxChannel()
    End Sub

    Private Sub CheckBoxAutoSwitch_CheckedChanged(sender As System.Object, e As System.EventArgs) Handles CheckBoxAutoSwitch.CheckedChanged
        ' With auto switch only the DUT sweep is offered, without it only the reference sweep.
        If CheckBoxAutoSwitch.Checked Then
            ButtonSweepDUT.Enabled = True
            ButtonSweepREF.Enabled = False
        Else
            ButtonSweepDUT.Enabled = False
            ButtonSweepREF.Enabled = True

        End If

    End Sub

    Private Sub ButtonSaveFile_Click(sender As System.Object, e As System.EventArgs) Handles ButtonSaveFile.Click
        Form1.SaveSweepResult()
    End Sub

    Private Sub ButtonRunSweepCalibration_Click(sender As Object, e As EventArgs) Handles ButtonRunSweepCalibration.Click

        ' Builds the external-laser frequency list in THz. Frequency grid is in GHz, e.g. start
        ' 191.0 with 50 GHz gives 191.0, 191.05, 191.1; wavelength mode converts nm using 299792 /
        ' nm, e.g. 1550 nm gives about 193.41 THz.
        Form1.WP.DevTest.mFreqList.Clear()
        Dim a As Double
        For i As Integer = 1 To NumericExtChannels.Value
            If RadioButtonFrequencyGrid.Checked Then
                a = NumericExtStartFreq.Value + ((i - 1) * NumericExtFrequencyGrid.Value / 1000)
            Else
                a = 299792 / (NumericExtStartWlen.Value + (i - 1) * NumericExtWavelengthGrid.Value)
            End If
            Form1.WP.DevTest.mFreqList.Add(a)
        Next
        Me.Enabled = False
        Form1.PanelControls.Enabled = False
        Form1.ToolStripMenuItem1.Enabled = False
        Form1.TabControl.Enabled = False

        Form1.WP.DevTest.SweepExtLaserActivateCalibration = True

    End Sub


    Private Sub ButtonLoadSweepCalibration_Click(sender As Object, e As EventArgs) Handles ButtonLoadSweepCalibration.Click
        PDL_Calibration_Form.Load_PDLDkorr_DEPkorr_Sweep()
    End Sub

    Private Sub ButtonExtSweepREF_Click(sender As System.Object, e As System.EventArgs) Handles ButtonExtSweepREF.Click

        ' The reference sweep rebuilds the frequency list; the DUT sweep below reuses whatever
        ' list the last reference or calibration run left.
        Form1.WP.DevTest.mFreqList.Clear()
        Dim a As Double
        For i As Integer = 1 To NumericExtChannels.Value
            If RadioButtonFrequencyGrid.Checked Then
                a = NumericExtStartFreq.Value + ((i - 1) * NumericExtFrequencyGrid.Value / 1000)
            Else
                a = 299792 / (NumericExtStartWlen.Value + (i - 1) * NumericExtWavelengthGrid.Value)
            End If
            Form1.WP.DevTest.mFreqList.Add(a)
        Next
        Form1.WP.DevTest.SweepIsDUT = False
        StartExtSweep()
    End Sub

    Private Sub ButtonExtSweepDUT_Click(sender As System.Object, e As System.EventArgs) Handles ButtonExtSweepDUT.Click
        Form1.WP.DevTest.SweepIsDUT = True
        StartExtSweep()
    End Sub


    ''' <summary>
    ''' Loads a reference matrix file into mMuellerJonesRefList via Form1.Text2Matrix. On cancel or
    ''' parse error the box is unchecked, which re-enters this handler with Checked false and clears
    ''' the list.
    ''' </summary>
    Private Sub CheckBoxRefCalFile_CheckedChanged(sender As System.Object, e As System.EventArgs) Handles CheckBoxRefCalFile.CheckedChanged
        If CheckBoxRefCalFile.Checked Then

            Dim OpenFileDialog1 = New OpenFileDialog
            OpenFileDialog1.CheckFileExists = False
            OpenFileDialog1.CheckPathExists = True
            OpenFileDialog1.AddExtension = True
            OpenFileDialog1.Filter = "Text File (*.m)|*.m|All Files (*.*)|*.*"
            OpenFileDialog1.FilterIndex = 1
            If OpenFileDialog1.ShowDialog() = Windows.Forms.DialogResult.OK Then
                Form1.WP.DevTest.mMuellerJonesRefList.Clear()
                Try
                    Dim lines() As String = IO.File.ReadAllLines(OpenFileDialog1.FileName)
                    Form1.Text2Matrix(lines, Form1.WP.DevTest.mMuellerJonesRefList)
                Catch ex As Exception
                    MsgBox("Error while parsing data from file:" + vbCr + ex.Message)
                    CheckBoxRefCalFile.Checked = False
                End Try
            Else
                CheckBoxRefCalFile.Checked = False
                Exit Sub
            End If
        Else
            Form1.WP.DevTest.mMuellerJonesRefList.Clear()
        End If
    End Sub

    ''' <summary>
    ''' Only one source group (LU unit or external laser) is editable at a time.
    ''' </summary>
    Private Sub RadioButtonLU_CheckedChanged(sender As System.Object, e As System.EventArgs) Handles RadioButtonLU.CheckedChanged
        If RadioButtonLU.Checked Then
            GroupBoxLU.Enabled = True
            GroupBoxExt.Enabled = False
        Else
            GroupBoxLU.Enabled = False
            GroupBoxExt.Enabled = True
        End If
    End Sub

    Private Sub RadioButtonFrequencyGrid_CheckedChanged(sender As System.Object, e As System.EventArgs) Handles RadioButtonFrequencyGrid.CheckedChanged
        ' Only the active grid kind's start and step controls are editable; the stop label is
        ' recomputed for the new mode.
        If RadioButtonFrequencyGrid.Checked Then
            NumericExtFrequencyGrid.Enabled = True
            NumericExtStartFreq.Enabled = True
            NumericExtWavelengthGrid.Enabled = False
            NumericExtStartWlen.Enabled = False
        Else
            NumericExtFrequencyGrid.Enabled = False
            NumericExtStartFreq.Enabled = False
            NumericExtWavelengthGrid.Enabled = True
            NumericExtStartWlen.Enabled = True
        End If
        UpdateLabelStopFreq()
    End Sub

    Private Sub NumericExtStartFreq_ValueChanged(sender As System.Object, e As System.EventArgs) Handles NumericExtStartFreq.ValueChanged
        UpdateLabelStopFreq()
    End Sub

    Private Sub NumericExtFrequencyGrid_ValueChanged(sender As System.Object, e As System.EventArgs) Handles NumericExtFrequencyGrid.ValueChanged
        UpdateLabelStopFreq()
    End Sub

    Private Sub NumericExtStartWlen_ValueChanged(sender As System.Object, e As System.EventArgs) Handles NumericExtStartWlen.ValueChanged
        UpdateLabelStopFreq()
    End Sub

    Private Sub NumericExtWavelengthGrid_ValueChanged(sender As System.Object, e As System.EventArgs) Handles NumericExtWavelengthGrid.ValueChanged
        UpdateLabelStopFreq()
    End Sub

    Private Sub NumericExtChannels_ValueChanged(sender As System.Object, e As System.EventArgs) Handles NumericExtChannels.ValueChanged
        UpdateLabelStopFreq()
    End Sub

    ''' <summary>
    ''' Shows the last channel's frequency or wavelength plus its converted counterpart, e.g. start
    ''' 1530 nm, grid 0.8 nm, 41 channels gives 1562 nm and about 191.93 THz. A non-positive result
    ''' leaves the label unchanged, which also avoids dividing by zero.
    ''' </summary>
    Private Sub UpdateLabelStopFreq()
        Dim F As Decimal

        If RadioButtonFrequencyGrid.Checked Then
            F = NumericExtStartFreq.Value + ((NumericExtChannels.Value - 1) * NumericExtFrequencyGrid.Value / 1000)
            If F > 0 Then
                LabelStopFreq.Text = String.Format("Stop Freqency: {0:0.00} THz ({1:0.000} nm)", F, 299792 / F)
            End If
        Else
            F = NumericExtStartWlen.Value + ((NumericExtChannels.Value - 1) * NumericExtWavelengthGrid.Value)
            If F > 0 Then
                LabelStopFreq.Text = String.Format("Stop Wavelength: {0:0.000} nm ({1:0.00} THz)", F, 299792 / F)
            End If
        End If
    End Sub

    Private Sub CheckBoxLimitPMDEvaluation_CheckedChanged(sender As Object, e As EventArgs) Handles CheckBoxLimitPMDEvaluation.CheckedChanged

        ' Settings are pushed before the panel state changes, so LimitRange matches the checkbox
        ' even if no number is edited afterwards.
        UpdatePMDEval()
        If CheckBoxLimitPMDEvaluation.Checked Then
            PanelPMDEvaluation.Enabled = True
        Else
            PanelPMDEvaluation.Enabled = False
        End If

    End Sub

    Private Sub CheckBoxAutoSelPowerSettings_CheckedChanged(sender As Object, e As EventArgs) Handles CheckBoxAutoSelPowerSettings.CheckedChanged
        If CheckBoxAutoSelPowerSettings.Checked Then
            PanelAutoPowerRef.Enabled = True
            ' Stored straight into RecPar; nothing is sent to the device here.
            Form1.WP.RecPar.MemoryPowerLeftShiftAutoDUT = True
        Else
            PanelAutoPowerRef.Enabled = False
            Form1.WP.RecPar.MemoryPowerLeftShiftAutoDUT = False
        End If
    End Sub

    Private Sub NumericPMDEvalStart_ValueChanged(sender As Object, e As EventArgs) Handles NumericPMDEvalStart.ValueChanged

        UpdatePMDEval()

    End Sub

    Private Sub NumericPMDEvalNumChan_ValueChanged(sender As Object, e As EventArgs) Handles NumericPMDEvalNumChan.ValueChanged

        UpdatePMDEval()

    End Sub

    Private Sub NumericPMDEvalNumVal_ValueChanged(sender As Object, e As EventArgs) Handles NumericPMDEvalNumVal.ValueChanged

        UpdatePMDEval()

    End Sub

    ''' <summary>
    ''' Writes all evaluation fields together on every change, so Eval always mirrors the four
    ''' controls.
    ''' </summary>
    Private Sub UpdatePMDEval()
        If CheckBoxLimitPMDEvaluation.Checked Then
            Form1.WP.DevTest.Eval.LimitRange = True
        Else
            Form1.WP.DevTest.Eval.LimitRange = False
        End If

        Form1.WP.DevTest.Eval.Start = NumericPMDEvalStart.Value
        Form1.WP.DevTest.Eval.Channels = NumericPMDEvalNumChan.Value
        Form1.WP.DevTest.Eval.Values = NumericPMDEvalNumVal.Value
    End Sub

    Private Sub ComboBoxPowerReference_SelectedIndexChanged(sender As Object, e As EventArgs) Handles ComboBoxPowerReference.SelectedIndexChanged
        ' The shift is 3 plus the list position, e.g. the third entry (index 2) gives 5.
        Form1.WP.RecPar.MemoryPowerLeftShift_DUT = 3 + ComboBoxPowerReference.SelectedIndex
        ' The list text is taken as the numeric reference and capped at 32767, leaving bit 15
        ' free.
        Form1.WP.PowerReference_DUT = Math.Min(32767.0, CInt(ComboBoxPowerReference.Text))
        If Form1.CheckBoxSwitch1.Checked Then
            ' With Switch1 checked the Or sets bit 15; the constant evaluates to 32768.5, which
            ' the Or rounds to 32768, so e.g. 1000 becomes 33768.
            Form1.WP.PowerReference_DUT = Form1.WP.PowerReference_DUT Or (UShort.MaxValue / 2.0 + 1.0)
        End If
    End Sub

    Private Sub CheckBoxHighSensMode_CheckedChanged(sender As Object, e As EventArgs) Handles CheckBoxHighSensMode.CheckedChanged
        ' The mode is always recorded in RecPar, but sent to the device as a request only while
        ' Switch1 is checked.
        If CheckBoxHighSensMode.Checked Then
            Form1.WP.RecPar.MemoryPowerLeftShift_DUT_SensMode = True
        Else
            Form1.WP.RecPar.MemoryPowerLeftShift_DUT_SensMode = False
        End If
        If Form1.CheckBoxSwitch1.Checked Then
            If CheckBoxHighSensMode.Checked Then
                Form1.WP.SensitiveModeEn = SensModeEN.ON_mode1
            Else
                Form1.WP.SensitiveModeEn = SensModeEN.OFF
            End If
            Form1.WP.SensitiveModeSet = True
        End If

    End Sub


    Private Sub Button_PMD_ReEvaluate_Click(sender As System.Object, e As System.EventArgs) Handles Button_PMD_ReEvaluate.Click
        Form1.DGD_Evaluate_Wrapper()
    End Sub
    Private Sub ButtonClose_Click(sender As System.Object, e As System.EventArgs) Handles ButtonClose.Click
        ' Same disconnect check as FormClosing, which runs again when Close is called.
        If (Form1.WP.DevLU.IsConnectedByTCP = True) Or (Form1.WP.DevLU.IsConnectedByUDP = True) Or (Form1.WP.DevLU.IsConnectedByUSB2 = True) Or (Form1.WP.DevLU.IsConnectedByUSB3 = True) Then
            Form1.WP.DevLU.Disconnect = True
        End If
        Me.Close()
    End Sub

End Class
