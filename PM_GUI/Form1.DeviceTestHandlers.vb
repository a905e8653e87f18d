' These Form1 event handlers turn control changes into requests and register values on the shared
' WP object. Polarisation test runs, switches, triggers, demodulation, sensitivity and saving are
' passed on as flags or numbers; the handlers do not talk to the device. Many register values are
' sent as 32768 plus the setting, which sets bit 15 above the 15-bit value. Changing the state
' count, dwell time or BNC sync disables the REF, DUT, sweep and PDL calibration buttons.
' PDL_Evaluate computes PDL and losses from stored maximum and minimum powers, and PM_Connect
' decides between USB, LAN and disconnect from the text typed in the device box.
Imports System.IO.Ports
Imports System.Math
Imports System.Array
Imports FTD2XX_NET
Imports FTD3XXWU_NET
Imports System.Runtime.InteropServices
Imports System.ComponentModel
Imports System.Text.RegularExpressions
Imports System.Numerics
Imports MathNet.Numerics.IntegralTransforms
Imports System.Windows.Forms.DataVisualization.Charting

Partial Public Class Form1
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Locks the controls, then runs ComboBoxIStatesChange so NumStatesInTable matches the current
    ''' selection before GenerateTable is raised. The table request is the last step, after the
    ''' averaging and sensitivity overrides below.
    ''' </summary>
    Private Sub Button_Mueller_GEN_Click(sender As Object, e As EventArgs) Handles Button_Mueller_GEN.Click
        PanelControls.Enabled = False
        ComboBoxIStatesChange()
        ToolStripMenuItem1.Enabled = False
        TabControl.Enabled = False
        If ComboBoxAutoAveraging.SelectedIndex = 1 Then
            ComboBoxAutoAveraging.SelectedIndex() = 0
            MsgBox("Auto-Averaging at low input power is disabled now.")
        End If

        ' Index 0 is replaced by index 2 when SensitiveModeNum is 1 and by index 3 otherwise.
        ' Changing the index raises ToolStripComboBoxHighSensitivityModeSelectedIndexChanged,
        ' which maps the item text to SensitiveModeEn and sets SensitiveModeSet.
        If ToolStripComboBoxHighSensitivityMode.SelectedIndex() = 0 Then
            If WP.SensitiveModeNum = 1 Then
                ToolStripComboBoxHighSensitivityMode.SelectedIndex() = 2
            Else
                ToolStripComboBoxHighSensitivityMode.SelectedIndex() = 3
            End If
            MsgBox("High-Sensitivity mode is set from 'Auto' to 'disabled' now.")
        End If

        '    Measure Mueller Gen (Source)
        WP.DevTest.GenerateTable = True

    End Sub

    ''' <summary>
    ''' Only locks the controls and raises MeasREF. Unlike the generation button, it does not touch
    ''' the state table or the sensitivity settings, and nothing here turns the controls back on.
    ''' </summary>
    Private Sub Button_Mueller_REF_Click(sender As Object, e As EventArgs) Handles Button_Mueller_REF.Click
        PanelControls.Enabled = False
        ToolStripMenuItem1.Enabled = False
        TabControl.Enabled = False
        '    Measure Mueller Det (Reference)
        WP.DevTest.MeasREF = True

    End Sub

    Private Sub Button_Mueller_DUT_Click(sender As Object, e As EventArgs) Handles Button_Mueller_DUT.Click
        PanelControls.Enabled = False
        ToolStripMenuItem1.Enabled = False
        TabControl.Enabled = False
        '   Measure Mueller DUT
        WP.DevTest.MeasDUT = True

    End Sub

    ''' <summary>
    ''' ExtR_T ends as (PMax/PMin)·(PMinRef/PMaxRef). For example, PMax 100 and PMin 50 give 2, so
    ''' PDL = 3.0103 dB. Adding reference values 90 and 100 gives 1.8, so PDL = 2.5527 dB, mean loss
    ''' = 10·log10(190/150) = 1.0266 dB and min loss = 0 dB.
    ''' </summary>
    Sub PDL_Evaluate()

        ' A zero maximum counts as "nothing measured". A zero minimum is not checked: the Double
        ' division then gives Infinity.
        If WP.DevTest.MaxIntDac = 0 Then
            MsgBox("Error: No PDL Measurement stored yet.")
            Exit Sub
        End If

        Dim PMax As Double = WP.DevTest.MaxIntDac
        Dim PMin As Double = WP.DevTest.MinIntDac

        Dim ExtR_T As Double = PMax / PMin
        Dim PDLString As String = "Extinction Method:" & vbCr & vbCr
        PDLString = PDLString & "Max. Power: " & Format(WP.DevTest.MaxIntDac, "000.00 µW") & vbCr
        PDLString = PDLString & "Min. Power: " & Format(WP.DevTest.MinIntDac, "000.00 µW") & vbCr & vbCr

        ' Reference correction and the loss lines are added only when a positive reference minimum
        ' exists. Without it, PDL is just the raw extinction ratio in dB.
        If MinIntDacRef > 0 Then
            Dim PMinRef As Double = Max(0, MinIntDacRef)
            ' The reference maximum is floored at 1 before it is used as a divisor.
            Dim PMaxRef As Double = Max(1, MaxIntDacRef)
            Dim ExtR_Ref As Double = PMinRef / PMaxRef
            ExtR_T *= ExtR_Ref
            Dim MeanLoss As Double = (PMinRef + PMaxRef) / (PMin + PMax)
            Dim MeanLossdB As Double = 10 * Log10(MeanLoss)
            Dim MinLoss As Double = PMaxRef / PMax
            Dim MinLossdB As Double = 10 * Log10(MinLoss)
            PDLString &= "Mean Loss = " & Round(MeanLossdB, 4) & " dB" & vbCr & "Min. Loss = " & Round(MinLossdB, 4) & " dB" & vbCr
        End If

        Dim PDL_dB As Double = 10 * Log10(ExtR_T)
        PDLString &= "PDL = " & Round(PDL_dB, 4) & " dB"

        MsgBox(PDLString, MsgBoxStyle.DefaultButton1, "PDL Evaluation")

    End Sub

    ''' <summary>
    ''' Zero and positive numbers both get "+".
    ''' </summary>
    Function PlusSign(Number As Double) As String
        If Number < 0 Then
            PlusSign = "-"
        Else
            PlusSign = "+"
        End If
    End Function

    ''' <summary>
    ''' Same as PlusSign, but non-negative numbers get a space, so signed values line up in text
    ''' columns.
    ''' </summary>
    Function SpaceSign(Number As Double) As String
        If Number < 0 Then
            SpaceSign = "-"
        Else
            SpaceSign = " "
        End If
    End Function

    Private Sub Button_SOP_Speed_Click(sender As Object, e As EventArgs) Handles Button_SOP_Speed.Click
        Speed_Distribution_Form.Show()
        WP.SpeedDistributionIsShown = True
    End Sub

    Private Sub Button_Power_Distribution_Click(sender As Object, e As EventArgs) Handles Button_Power_Distribution.Click
        Power_Distribution_Form.Show()
        WP.PowerDistributionIsShown = True
    End Sub

    Private Sub Button_Set_Current_Pow_Click(sender As Object, e As EventArgs) Handles Button_Set_Current_Pow.Click
        WP.PM_PowTrigger_Set_Current_Pow = True
    End Sub

    Private Sub NumBox_PowTarget_ValueChanged(sender As Object, e As EventArgs) Handles NumBox_PowTarget.ValueChanged
        ' The offset puts the target into the upper half of the 16-bit range, for example 100
        ' becomes 32868. A sum outside 0..65535 makes CUShort throw OverflowException.
        WP.PowerRef = CUShort(Pow(2, 15) + CDbl(NumBox_PowTarget.Value))
    End Sub

    Private Sub NumBox_PowThreshold_ValueChanged(sender As Object, e As EventArgs) Handles NumBox_PowThreshold.ValueChanged
        WP.PowerThresh = CUShort(Pow(2, 15) + CDbl(NumBox_PowThreshold.Value))
    End Sub

    ''' <summary>
    ''' Each checkbox sets one of bits 0 to 2, and bit 8 is always added. For example, switches 1
    ''' and 3 checked give 8+4+1 = 13.
    ''' </summary>
    Sub UpdateSwitches()
        Dim SW1 As UShort = 0
        Dim SW2 As UShort = 0
        Dim SW3 As UShort = 0
        If CheckBoxSwitch1.Checked Then SW1 = 1
        If CheckBoxSwitch2.Checked Then SW2 = 2
        If CheckBoxSwitch3.Checked Then SW3 = 4
        WP.PM_SetSwitches = 8 + SW3 + SW2 + SW1
    End Sub

    Private Sub CheckBoxSwitch1_CheckedChanged(sender As Object, e As EventArgs) Handles CheckBoxSwitch1.CheckedChanged
        UpdateSwitches()
    End Sub

    Private Sub CheckBoxSwitch2_CheckedChanged(sender As Object, e As EventArgs) Handles CheckBoxSwitch2.CheckedChanged
        UpdateSwitches()
    End Sub

    Private Sub CheckBoxSwitch3_CheckedChanged(sender As Object, e As EventArgs) Handles CheckBoxSwitch3.CheckedChanged
        UpdateSwitches()
    End Sub

    ''' <summary>
    ''' The dependent measurement buttons are disabled on every toggle. Only the delay measurement
    ''' button and the dwell time box follow the checkbox state.
    ''' </summary>
    Private Sub CheckBoxSyncBNC1_CheckedChanged(sender As Object, e As EventArgs) Handles CheckBoxSyncBNC1.CheckedChanged
        Button_Mueller_DUT.Enabled = False
        Button_Mueller_REF.Enabled = False
        Button_Sweep_LU1000.Enabled = False
        ButtonCalDUTPDL.Enabled = False
        If CheckBoxSyncBNC1.Checked Then
            ButtonDUTDelayMeas.Enabled = True
            WP.DevTest.SyncBNC = True
            ComboBoxDwellTime.Enabled = True
        Else
            ButtonDUTDelayMeas.Enabled = False
            WP.DevTest.SyncBNC = False
            ComboBoxDwellTime.Enabled = False
        End If
    End Sub

    Private Sub ToolStripComboBoxS3Orientation_Changed(sender As Object, e As EventArgs) Handles ToolStripComboBoxS3Orientation.SelectedIndexChanged
        ' The selected index is offset by 2, so index 0 sends 2 and index 1 sends 3.
        WP.S3Inv = 2 + ToolStripComboBoxS3Orientation.SelectedIndex
    End Sub

    ''' <summary>
    ''' Delay in ns = 10·Tau·2^exponent, shown with the largest unit it strictly exceeds. For
    ''' example, Tau 50 and exponent 3 give 4000 ns, shown as "4.00 µs", while exactly 1000 stays
    ''' "1000 ns". A product beyond the Integer range throws OverflowException on assignment.
    ''' </summary>
    Private Sub UpdateBNCDelayLabel()
        Dim DelayVal As Integer = 0
        DelayVal = 10 * NumBoxBNCDelayTau.Value * 2 ^ NumBoxBNCDelayClkExp.Value
        Dim LabelTextString As String
        If DelayVal > 1000000 Then
            LabelTextString = Format(DelayVal / 1000000, "0.00") & " ms"
        ElseIf DelayVal > 1000 Then
            LabelTextString = Format(DelayVal / 1000, "0.00") & " µs"
        Else
            LabelTextString = Format(DelayVal, "0") & " ns"
        End If
        LabelBNCDelay.Text = LabelTextString
    End Sub

    Private Sub NumBoxBNCDelayTau_ValueChanged(sender As Object, e As EventArgs) Handles NumBoxBNCDelayTau.ValueChanged
        ' The register gets Tau minus 13, floored at 0, plus the 32768 offset, while the label
        ' uses the raw Tau. For example, Tau 20 sends 32775, and any Tau up to 13 sends 32768.
        WP.RecPar.BNCDelayTau = CUShort(Pow(2, 15) + CInt(Max(0, NumBoxBNCDelayTau.Value - 13)))
        UpdateBNCDelayLabel()
    End Sub

    Private Sub NumBoxBNCDelayClkExp_ValueChanged(sender As Object, e As EventArgs) Handles NumBoxBNCDelayClkExp.ValueChanged
        WP.RecPar.BNCDelayClkExp = CUShort(Pow(2, 15) + CDbl(NumBoxBNCDelayClkExp.Value))
        UpdateBNCDelayLabel()
    End Sub

    ''' <summary>
    ''' Sets gating, trigger, averaging, memory and normalization controls to fixed values before
    ''' raising ConfDUTDelay. Each assignment that changes a value runs that control's own handler
    ''' first, so the flag comes after those settings are stored.
    ''' </summary>
    Private Sub ButtonDUTDelayMeas_Click(sender As Object, e As EventArgs) Handles ButtonDUTDelayMeas.Click
        RadioButtonIntGateTrig0.Checked = True
        RadioButtonPowGateTrig0.Checked = True
        RadioButtonExtGateTrig1.Checked = True
        NumBox_ATE.Value = 12
        Numbox_Memory_Exponent.Value = 10
        ComboBoxNormalization.SelectedIndex = 1
        RadioButtonTriggeredGated.Checked = True
        WP.DevTest.ConfDUTDelay = True
    End Sub

    Private Sub CheckBoxExclDispFromGating_CheckedChanged(sender As Object, e As EventArgs) Handles CheckBoxDispSubjToGating.CheckedChanged
        If CheckBoxDispSubjToGating.Checked = True Then
            WP.GUI_InclDispToGating = 1
        Else
            WP.GUI_InclDispToGating = 0
        End If
    End Sub

    ''' <summary>
    ''' Every demodulation handler stores its value and then raises UpdateValues, so each single
    ''' change is passed on as a new set.
    ''' </summary>
    Private Sub NumericUpDownModulationDepth_ValueChanged(sender As Object, e As EventArgs) Handles NumericUpDownModulationDepth.ValueChanged
        WP.DeMod.ModulationStrength = NumericUpDownModulationDepth.Value
        WP.DeMod.UpdateValues = True
    End Sub

    Private Sub CheckBoxDifferentialMeas_CheckedChanged(sender As Object, e As EventArgs) Handles CheckBoxDifferentialMeas.CheckedChanged
        If CheckBoxDifferentialMeas.Checked Then
            WP.DeMod.ModulationEnable = 1
        Else
            WP.DeMod.ModulationEnable = 0
        End If
        WP.DeMod.UpdateValues = True
    End Sub

    Private Sub NumericUpDownModulationPeriod_ValueChanged(sender As Object, e As EventArgs) Handles NumericUpDownModulationPeriod.ValueChanged
        WP.DeMod.ModulationFrequency = NumericUpDownModulationPeriod.Value
        WP.DeMod.UpdateValues = True
    End Sub

    Private Sub NumericUpDownMeasDelay_ValueChanged(sender As Object, e As EventArgs) Handles NumericUpDownMeasDelay.ValueChanged
        WP.DeMod.ModulationDelay = NumericUpDownMeasDelay.Value
        WP.DeMod.UpdateValues = True
    End Sub


    Private Sub ToolStripComboBoxHighSensitivityModeSelectedIndexChanged(sender As Object, e As EventArgs) Handles ToolStripComboBoxHighSensitivityMode.SelectedIndexChanged
        ' The match is on the item text, not its index. "ON" and "ON (1)" both select mode 1, and
        ' any text not listed, including an empty one, selects AUTO.
        If ToolStripComboBoxHighSensitivityMode.Text = "ON" Or ToolStripComboBoxHighSensitivityMode.Text = "ON (1)" Then
            WP.SensitiveModeEn = SensModeEN.ON_mode1
        ElseIf ToolStripComboBoxHighSensitivityMode.Text = "ON (2)" Then
            WP.SensitiveModeEn = SensModeEN.ON_mode2
        ElseIf ToolStripComboBoxHighSensitivityMode.Text = "OFF" Then
            WP.SensitiveModeEn = SensModeEN.OFF
        Else
            WP.SensitiveModeEn = SensModeEN.AUTO
        End If
        WP.SensitiveModeSet = True
        ' Closes the menu drop-down once the choice has been stored.
        ToolStripMenuItem1.HideDropDown()
    End Sub

    Private Sub Button_Sweep_LU1000_Click(sender As Object, e As EventArgs) Handles Button_Sweep_LU1000.Click
        SweepLU1000.Show()
    End Sub

    Function OnlyHexInString(ByVal teststring As String) As Boolean
        ' \A and \Z anchor the pattern, so the whole string must be hex digits. "1aF" passes,
        ' while "", "0x1F" and "12 34" fail. A single trailing line feed is accepted because \Z
        ' matches before it.
        Return Regex.IsMatch(teststring, "\A\b[0-9a-fA-F]+\b\Z")
    End Function

    ''' <summary>
    ''' One button both starts and stops saving, switching on WP.GUI_AutoSave.
    ''' </summary>
    Private Sub ButtonStartSaving_Click(sender As Object, e As EventArgs) Handles ButtonStartSaving.Click
        If WP.GUI_AutoSave = False Then
            Label_CurFile.Text = Format(0, "000")
            WP.FilesSaved = 0
            '
            ' Windows Selection Dialog:
            '
            Dim FID As New SaveFileDialog
            FileOverwrite = False
            ' The first filter entry is the preselected file type, so the order follows the
            ' binary/text choice.
            If ComboBoxBinary.SelectedIndex = 0 Then
                FID.Filter = "Binary Files (*.bin)|*.bin|Text Files (*.txt)|*.txt"
            Else
                FID.Filter = "Text Files (*.txt)|*.txt|Binary Files (*.bin)|*.bin"
            End If
            FID.Title = "Save Data As"
            '
            ' Show the SaveFileDialog and get its result. If the user clicks
            ' the cancel button in a file dialog box, ShowDialog returns
            ' DialogResult.Cancel.
            '
            If FID.ShowDialog() = System.Windows.Forms.DialogResult.OK And FID.FileName.Length > 0 Then
                System_Filename_Path = IO.Path.GetDirectoryName(FID.FileName)
                System_Filename_File = IO.Path.GetFileNameWithoutExtension(FID.FileName)
                System_Filename_Ext = IO.Path.GetExtension(FID.FileName)
                System_Filename = FID.FileName
                ' With index 1, files go into a folder named after the file plus "000". For
                ' example, C:\data\run.bin gives the folder C:\data\run000 and the base name
                ' C:\data\run000\run. Otherwise the base name is C:\data\run.
                If ToolStripComboBoxSubDirs.SelectedIndex = 1 Then
                    If System.IO.Directory.Exists(System_Filename_Path & "\" & System_Filename_File & "000") = False Then
                        Try
                            IO.Directory.CreateDirectory(System_Filename_Path & "\" & System_Filename_File & "000")
                        Catch ex As Exception
                            ' A failed folder creation shows the exception text and saving is
                            ' not started.
                            MsgBox(ex.ToString)
                            Exit Sub
                        End Try
                    End If
                    System_Filename_Rumpf = System_Filename_Path & "\" & System_Filename_File & "000\" & System_Filename_File
                Else
                    System_Filename_Rumpf = System_Filename_Path & "\" & System_Filename_File
                End If

                ' Transfer counters and addresses are reset so a new save run starts at block and
                ' address 0. LastSavedIndex -1 marks that nothing has been saved yet.
                PM_CurBlock_Rounds = 0
                NextAutoTransferBlock = 0
                NextAutoTransferAddr = 0
                Transfer_NextAddr = 0
                WP.OscLoadStartAddr = 0
                WP.CurrentMemoryParameters.LastSavedIndex = -1
                WP.GUI_AutoSave = True
                ButtonStartSaving.Text = ("Stop Saving")
                ButtonStartSaving.BackColor = Color.LightGreen
            End If
        Else
            ' Stopping also raises CancelTransfer, so any transfer in progress is asked to end as
            ' well as further saving.
            WP.CancelTransfer = True
            WP.GUI_AutoSave = False
            ButtonStartSaving.Text = ("Start Saving")
            ButtonStartSaving.BackColor = Color.Transparent
        End If
    End Sub

    Private Sub ButtonShowDeviceInfo_Click(sender As Object, e As EventArgs) Handles ButtonShowDeviceInfo.Click
        InfoBox.LabelInfo.Text = InfoString & Chr(13) & FreqString
        InfoBox.Show()
    End Sub

    Private Sub ComPortBox1_KeyPress(sender As Object, e As KeyPressEventArgs) Handles ComPortBox1.KeyPress
        ' InStr returns 0 when the typed character is not a digit, a dot or backspace (Chr 8), and
        ' such keys are dropped. Text set by choosing a list item does not pass through this
        ' filter.
        If InStr("0123456789." & Chr(8), e.KeyChar) = 0 Then
            e.Handled = True
        End If
    End Sub

    ''' <summary>
    ''' Any active USB2, USB3, TCP or UDP link makes this a disconnect request. Otherwise the box
    ''' text chooses the connection type.
    ''' </summary>
    Private Sub PM_Connect()
        If WP.DevPM.IsConnectedByUSB2 Or WP.DevPM.IsConnectedByUSB3 Or WP.DevPM.IsConnectedByTCP Or WP.DevPM.IsConnectedByUDP Then
            WP.DevPM.Disconnect = True
        Else
            ' Names starting with these device prefixes are treated as USB device descriptions.
            If ComPortBox1.Text.StartsWith(("PM1000")) Or ComPortBox1.Text.StartsWith(("PMS1000")) Then
                WP.DevPM.LastDeviceDescr = ComPortBox1.Text
                WP.DevPM.Connect = True
            Else
                Dim ValidIP = False
                Dim segments = ComPortBox1.Text.Split(".")
                If segments.Count = 4 Then
                    ValidIP = True
                    For i = 0 To 3
                        If IsNumeric(segments(i)) Then
                            Dim testi = CInt(segments(i))
                            If testi < 0 Or testi > 255 Then
                                ValidIP = False
                            End If
                        Else
                            ValidIP = False
                        End If
                    Next
                End If
                If ValidIP Then
                    WP.DevPM.LastDeviceIP = ComPortBox1.Text
                    ' A LAN connection stores the fixed description "PM" instead of the typed
                    ' text.
                    WP.DevPM.LastDeviceDescr = "PM"
                    WP.DevPM.ConnectLAN = True
                Else
                    MsgBox("Invalid device name:" & vbCr & ComPortBox1.Text)
                End If
            End If
        End If
    End Sub

    Private Sub ButtonLanConnect_Click(sender As Object, e As EventArgs) Handles ButtonLanConnect.Click
        PM_Connect()
    End Sub

    Private Sub ComboBoxIStates_SelectedIndexChanged(sender As Object, e As EventArgs) Handles ComboBoxIStates.SelectedIndexChanged
        ComboBoxIStatesChange()
    End Sub

    ''' <summary>
    ''' Indexes 0 to 8 map to 92, 60, 32, 20, 14, 8, 6, 4 and 3 states. Any other index, including
    ''' -1 when nothing is selected, gives 1.
    ''' </summary>
    Private Sub ComboBoxIStatesChange()
        Button_Mueller_DUT.Enabled = False
        Button_Mueller_REF.Enabled = False
        Button_Sweep_LU1000.Enabled = False
        ButtonCalDUTPDL.Enabled = False
        If ComboBoxIStates.SelectedIndex = 0 Then
            WP.DevTest.NumStatesInTable = 92
        ElseIf ComboBoxIStates.SelectedIndex = 1 Then
            WP.DevTest.NumStatesInTable = 60
        ElseIf ComboBoxIStates.SelectedIndex = 2 Then
            WP.DevTest.NumStatesInTable = 32
        ElseIf ComboBoxIStates.SelectedIndex = 3 Then
            WP.DevTest.NumStatesInTable = 20
        ElseIf ComboBoxIStates.SelectedIndex = 4 Then
            WP.DevTest.NumStatesInTable = 14
        ElseIf ComboBoxIStates.SelectedIndex = 5 Then
            WP.DevTest.NumStatesInTable = 8
        ElseIf ComboBoxIStates.SelectedIndex = 6 Then
            WP.DevTest.NumStatesInTable = 6
        ElseIf ComboBoxIStates.SelectedIndex = 7 Then
            WP.DevTest.NumStatesInTable = 4
        ElseIf ComboBoxIStates.SelectedIndex = 8 Then
            WP.DevTest.NumStatesInTable = 3
        Else
            WP.DevTest.NumStatesInTable = 1
        End If
    End Sub

    Private Sub ComboBoxDwellTime_SelectedIndexChanged(sender As Object, e As EventArgs) Handles ComboBoxDwellTime.SelectedIndexChanged
        Button_Mueller_DUT.Enabled = False
        Button_Mueller_REF.Enabled = False
        Button_Sweep_LU1000.Enabled = False
        ButtonCalDUTPDL.Enabled = False
        WP.DevTest.DwellTimeIndex = ComboBoxDwellTime.SelectedIndex
    End Sub

    ''' <summary>
    ''' The register is rebuilt on both checking and unchecking, so its bit 15 follows this button.
    ''' The two radio buttons then clear each other by hand.
    ''' </summary>
    Private Sub RadioButtonPowTrans_CheckedChanged(sender As Object, e As EventArgs) Handles RadioButtonPowTrans.CheckedChanged
        UpdatePowTransRegister()
        If RadioButtonPowTrans.Checked = True Then
            RadioButtonPowThresh.Checked = False
        End If
    End Sub

    Private Sub ToolStripComboBoxHighSensitivityMode_Click(sender As Object, e As EventArgs) Handles ToolStripComboBoxHighSensitivityMode.Click

    End Sub

    Private Sub ComboBoxAutoAveraging_Click(sender As Object, e As EventArgs) Handles ComboBoxAutoAveraging.Click

    End Sub

    Private Sub ComboBoxRecordStokesDOP_SelectedIndexChanged(sender As Object, e As EventArgs) Handles ComboBoxRecordStokesDOP.SelectedIndexChanged
        WP.MeasStokesDOP = 2 + ComboBoxRecordStokesDOP.SelectedIndex
    End Sub

    Private Sub ComboBox_EPS_List_SelectedIndexChanged(sender As Object, e As EventArgs) Handles ComboBox_EPS_List.SelectedIndexChanged

    End Sub

    Private Sub CheckBoxDispTable_CheckedChanged(sender As Object, e As EventArgs) Handles CheckBoxDispTable.CheckedChanged

    End Sub

    Private Sub NumericUpDown_PowTransFact_ValueChanged(sender As Object, e As EventArgs) Handles NumericUpDown_PowTransFact.ValueChanged
        UpdatePowTransRegister()
    End Sub

    ''' <summary>
    ''' Nothing is sent while GUI_Initialize_Active is set. The dB factor becomes a linear value
    ''' scaled by 1024: 0 dB gives 1024 and 3 dB gives 2043.
    ''' </summary>
    Private Sub UpdatePowTransRegister()
        If GUI_Initialize_Active = False Then
            ' READ TRANS.FACT
            Dim PowTransFact_dB As Single = CSng(NumericUpDown_PowTransFact.Value)
            Dim PowTransFact_Reg As Int32 = CInt(1024 * 10 ^ (PowTransFact_dB / 10))
            ' The cap at 32767 keeps bit 15 free, and it applies above about 15.05 dB. Before the
            ' cap, CInt throws OverflowException once the scaled value passes the Int32 range, at
            ' about 63.2 dB.
            WP.PM_PowTrigger_TransFact = CUShort(Min(32767, PowTransFact_Reg))
            ' Bit 15 marks the transmission mode, so 0 dB with PowTrans checked gives 33792.
            If RadioButtonPowTrans.Checked = True Then WP.PM_PowTrigger_TransFact += 32768
            WP.PM_PowTrigger_TransFact_Enable = True
            If WP.DevPM.IsConnectedByTCP Or WP.DevPM.IsConnectedByUDP _
               Or WP.DevPM.IsConnectedByUSB2 _
               Or WP.DevPM.IsConnectedByUSB3 Then
            End If
        End If
    End Sub

    Private Sub RadioButtonFactoryCalibration_CheckedChanged(sender As Object, e As EventArgs) Handles RadioButtonFactoryCalibration.CheckedChanged

    End Sub

    ''' <summary>
    ''' In DUS mode with a fixed exponent, the user's exponent is kept in USER_ME and replaced by
    ''' the locked DUS_ME. In DUS mode without a fixed exponent, the exponent is capped at 25 and
    ''' stored as DUS_ME. Leaving DUS restores the device maximum and, when the exponent was fixed,
    ''' the user's value.
    ''' </summary>
    Private Sub RadioButtonDUS_CheckedChanged(sender As Object, e As EventArgs) Handles RadioButtonDUS.CheckedChanged
        If RadioButtonDUS.Checked Then
            PanelDUSThreshold.Enabled = True
            If DUS_ME_Fixed Then
                Numbox_Memory_Exponent.Enabled = False
                USER_ME = Convert.ToInt32(Numbox_Memory_Exponent.Value)
                Numbox_Memory_Exponent.Value = DUS_ME
            Else
                If Numbox_Memory_Exponent.Value > 25 Then Numbox_Memory_Exponent.Value = 25
                Numbox_Memory_Exponent.Maximum = 25
                DUS_ME = Convert.ToInt32(Numbox_Memory_Exponent.Value)
            End If
        Else
            Numbox_Memory_Exponent.Maximum = WP.PM_Max_Memory_Exponent
            PanelDUSThreshold.Enabled = False
            If DUS_ME_Fixed Then
                Numbox_Memory_Exponent.Value = USER_ME
            End If
            Numbox_Memory_Exponent.Enabled = True
        End If
        ' Runs after every branch so the memory time text matches the exponent just set.
        UpdateMemoryTimeText()
    End Sub

    Private Sub RadioButtonPowThresh_CheckedChanged(sender As Object, e As EventArgs) Handles RadioButtonPowThresh.CheckedChanged
        If RadioButtonPowThresh.Checked = True Then
            RadioButtonPowTrans.Checked = False
        End If
    End Sub

    ''' <summary>
    ''' CancelAsync only requests the stop; the worker has to check CancellationPending itself. The
    ''' PDL calibration gets its own cancel flag, set only while it is active.
    ''' </summary>
    Private Sub ButtonCancelProcess_Click(sender As Object, e As EventArgs) Handles ButtonCancelProcess.Click
        If BGW.IsBusy = True Then
            BGW.CancelAsync()
        End If
        If WP.DevTest.CalPDL_active Then WP.DevTest.CalPDL_cancel = True
    End Sub

    Private Sub ExportConfigurationFileToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles ExportConfigurationFileToolStripMenuItem.Click
        SaveConfToFile()
    End Sub

    Private Sub ImportConfigurationFileToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles ImportConfigurationFileToolStripMenuItem.Click
        LoadConfFromFile()
    End Sub
End Class
