' Sets up the main window for a newly connected device and runs the background worker that talks
' to it. PM_INIT reads values already held in WP and decodes the firmware version and the trigger
' status bit fields. It enables or limits controls by firmware level, and copies each stored value
' into its control after clamping it to that control's range. BGW_DoWork runs SYNC on a worker
' thread with a WorkParameters argument. Progress reports return on the UI thread through
' bgw_ProgressChanged to ShowProgress, which guards against nested message pumping.
' SaveSweepMeasdata writes a timestamped header to a .m file the user picks.
Imports System.ComponentModel
Imports System.IO
Imports System.IO.Ports
Imports System.Math
Imports System.Threading
Imports FTD2XX_NET
Imports System.Windows.Forms.DataVisualization.Charting

Partial Public Class Form1
    Inherits System.Windows.Forms.Form


    ''' <summary>
    ''' Fills every main-window control from WP and decides which features this device offers. Each
    ''' stored value that goes into a NumericUpDown is first clamped or range-checked against that
    ''' box, because assigning a Value outside Minimum..Maximum throws.
    ''' </summary>
    Private Sub PM_INIT()

        TabControl.Enabled = True

        TabControl.TabPages(0).Enabled = True
        TabControl.TabPages(1).Enabled = True
        TabControl.TabPages(2).Enabled = True
        TabControl.TabPages(3).Enabled = True
        TabControl.TabPages(4).Enabled = True
        ' The sixth tab page may not exist; indexing a missing page throws, so the error is
        ' swallowed.
        Try
            TabControl.TabPages(5).Enabled = True 'this is for mod-demod option
        Catch ex As Exception
        End Try

        PanelControls.Enabled = True
        ToolStripMenuItem1.Enabled = True 'enable data analysis menu

        InfoString = "Connected to" & vbCr
        InfoString = InfoString & WP.DevPM.LastDeviceDescr & vbCr & vbCr

        ' Stays True from here to the end of the method, so it covers every control assignment
        ' below.
        GUI_Initialize_Active = True

        InfoString = InfoString & WP.ModuleType & vbCr
        InfoString = InfoString & "S/N " & Format(WP.SerialNumber, "00000") & vbCr
        ' Builds the log file name from the module type and a five-digit serial, e.g. a PM1000
        ' with serial 42 gives "pm_gui_log_PM1000_00042." plus LOGFILE_NAME_EXT.
        If WP.ModuleType.StartsWith("PM500") Then
            LOGFILE_NAME = "pm_gui_log_PM500_" & Format(WP.SerialNumber, "00000") & "." & LOGFILE_NAME_EXT
        ElseIf WP.ModuleType.StartsWith("PM1000") Then
            LOGFILE_NAME = "pm_gui_log_PM1000_" & Format(WP.SerialNumber, "00000") & "." & LOGFILE_NAME_EXT
        Else
            LOGFILE_NAME = "pm_gui_log_" & Format(WP.SerialNumber, "00000") & "." & LOGFILE_NAME_EXT
        End If

        If My.Settings.LogFilePathIsApp Then 'we need absolute path/filename otherwise windows draws the log-file in c:\windows\system32.....
            ' Index 1 of the directory combo stands for the application folder and index 0 for the
            ' desktop, matching the setting read above.
            ToolStripLogFileDirectory.SelectedIndex = 1
            LOGFILE_FULLPATHNAME = Application.StartupPath & "\" & LOGFILE_NAME
        Else
            ToolStripLogFileDirectory.SelectedIndex = 0
            LOGFILE_FULLPATHNAME = Environment.GetFolderPath(Environment.SpecialFolder.Desktop) & "\" & LOGFILE_NAME
        End If

        If My.Settings.SubDirs = False Then
            ToolStripComboBoxSubDirs.SelectedIndex = 0
        Else
            ToolStripComboBoxSubDirs.SelectedIndex = 1
        End If

        ' S3Inv equal to 1 selects the second orientation entry; any other value selects the
        ' first.
        If WP.S3Inv = 1 Then
            ToolStripComboBoxS3Orientation.SelectedIndex = 1
        Else
            ToolStripComboBoxS3Orientation.SelectedIndex = 0
        End If


        Dim FWVer As String
        FWVer = String.Format("{00}", (WP.FirmwareVersion Mod 16)) 'patch
        FWVer = FWVer.Insert(0, ".")

        FWVer = FWVer.Insert(0, String.Format("{00}", ((WP.FirmwareVersion >> 4) Mod 16)))
        FWVer = FWVer.Insert(0, ".")
        FWVer = FWVer.Insert(0, String.Format("{00}", ((WP.FirmwareVersion >> 8) Mod 16)))
        FWVer = FWVer.Insert(0, ".")
        FWVer = FWVer.Insert(0, String.Format("{00}", ((WP.FirmwareVersion >> 12) Mod 16)))
        FWVer = FWVer.Insert(0, "Firmware ")

        InfoString = InfoString & FWVer & vbCr
        ' 4608 is hex 1200, i.e. 1.2.0.0. This and the check for 4208 below only show a warning,
        ' and initialization continues.
        If WP.FirmwareVersion >= 4608 Then
            MsgBox("Found " & FWVer & "." & vbCr & "This GUI version is optimized for PM1000 with firmware < 1.2.0.0. " & vbCr & "It is recommended to use a later GUI version.")
        End If
        If WP.FirmwareVersion >= 4208 Then
            SupportsTimestampCorrection = True
        End If

        If WP.FirmwareVersion < 4208 Then
            MsgBox("Found " & FWVer & "." & vbCr & "This GUI version is optimized for PM1000 with firmware >= 1.0.7.0. " & vbCr & "It is recommended to use an earlier GUI version.")
        End If
        If (WP.ModDemodOption = True) Then
            InfoString = InfoString & "Modulation/Demodulation option detected" & vbCr
        Else
            ' Guarded by the page count because the sixth tab may be absent.
            If TabControl.TabPages.Count > 5 Then TabControl.TabPages(5).Enabled = False
            ProgressBarModulationDepth.Maximum = 100
            ProgressBarModulationDepth.Value = 1
        End If
        If (WP.DualRangeOption = True) Then
            InfoString = InfoString & "Dual range option detected" & vbCr
        End If

        If WP.PowerExtraATE Then
            SphereFR.NumericUpDownPowerAveraging.Value = WP.GUI_PowerExtraATE
        Else
            SphereFR.LabelPowerAveraging.Visible = False
            SphereFR.NumericUpDownPowerAveraging.Enabled = False
        End If

        If WP.FirmwareVersion < 4160 Then
            SphereFR.Button_Recal_Horizontal.Enabled = False
            SphereFR.Button_Recal_Linear.Enabled = False
            SphereFR.Button_Recal_Reset.Enabled = False
        End If

        If WP.FirmwareVersion >= 4145 Then
            NumBoxBNCDelayTau.Maximum = 524 '524=491+33
            NumBoxBNCDelayTau.Minimum = 13
            FlexibleBNCDelay = True
        Else
            FlexibleBNCDelay = False
            NumBoxBNCDelayTau.Maximum = 140
            NumBoxBNCDelayTau.Minimum = 13
            NumBoxBNCDelayClkExp.Value = 0
            NumBoxBNCDelayClkExp.Enabled = False
        End If


        If WP.FirmwareVersion >= 4114 Then
            ' Before firmware 4224 the speed and power distribution buttons are enabled only on a
            ' USB2 or USB3 connection; from 4224 they are enabled on any connection.
            If WP.DevPM.IsConnectedByUSB2 Or WP.DevPM.IsConnectedByUSB3 Then Button_SOP_Speed.Enabled = True
            If WP.FirmwareVersion >= 4224 Then Button_SOP_Speed.Enabled = True 'since this firmware we can read the processor load over the USB, so no need to restrict to USB2.
            ' Clamps the histogram settings into the Speed_Distribution_Form boxes' ranges so they
            ' can later be assigned to those boxes without throwing.
            WP.HistTau = Min(WP.HistTau, Speed_Distribution_Form.NumBoxHistTau.Maximum)
            WP.HistTau = Max(WP.HistTau, Speed_Distribution_Form.NumBoxHistTau.Minimum)
            WP.HistClkDiv = Min(WP.HistClkDiv, Speed_Distribution_Form.NumBoxHistClkexp.Maximum)
            WP.HistClkDiv = Max(WP.HistClkDiv, Speed_Distribution_Form.NumBoxHistClkexp.Minimum)
            WP.HistVexp = 3
            Speed_Distribution_Form.NumBoxShiftBits.Value = WP.HistVexp
        End If

        If WP.FirmwareVersion >= 4117 Then
            If WP.DevPM.IsConnectedByUSB2 Or WP.DevPM.IsConnectedByUSB3 Then Button_Power_Distribution.Enabled = True
            If WP.FirmwareVersion >= 4224 Then Button_Power_Distribution.Enabled = True 'since this firmware we can read the processor load over the USB, so no need to restrict to USB2.
            WP.PowHistTau = Min(WP.PowHistTau, Power_Distribution_Form.NumBoxHistTau.Maximum)
            WP.PowHistTau = Max(WP.PowHistTau, Power_Distribution_Form.NumBoxHistTau.Minimum)
            WP.PowHistClkDiv = Min(WP.PowHistClkDiv, Power_Distribution_Form.NumBoxHistClkexp.Maximum)
            WP.PowHistClkDiv = Max(WP.PowHistClkDiv, Power_Distribution_Form.NumBoxHistClkexp.Minimum)
        End If


        If Not (WP.FirmwareVersion < 4112) Then
            SupportsPowerEvents = True
        Else
            SupportsPowerEvents = False
        End If
        If Not (WP.FirmwareVersion < 4177) Then
            SupportsPowerTransients = True
            If WP.PM_PowTransEn > 0 Then RadioButtonPowTrans.Checked = True Else RadioButtonPowTrans.Checked = False
            ' PM_PowTransFact is a linear factor scaled by 1024, converted here to dB and forced
            ' into 0..32 whole dB. For example, 2048 gives 3.0103, then 3.01 after Round, and CInt
            ' makes it 3.
            Dim GUI_PowTransFact_in_dB As Single = 10 * Log10(WP.PM_PowTransFact / 1024)
            NumericUpDown_PowTransFact.Value = CInt(Max(0, Min(32, Round(GUI_PowTransFact_in_dB, 2))))
        Else
            SupportsPowerTransients = False
        End If

        If WP.FirmwareVersion >= 4194 Then
            CheckBoxRetrigger.Enabled = True
            CheckBoxRetrigger.Checked = True
            LabelRetrigger.Enabled = True
        Else
            CheckBoxRetrigger.Enabled = False
            CheckBoxRetrigger.Checked = False
            LabelRetrigger.Enabled = False
        End If

        If WP.FirmwareVersion >= 4195 Then '4195; ME=20
            DUS_ME_Fixed = False
            DUS_ME = 20
        Else
            DUS_ME_Fixed = True
            DUS_ME = 25
        End If

        ' The box maximum is set here, before NumBox_ATE.Value is assigned further down, so a
        ' stored ATE up to 26 fits on newer firmware.
        If WP.FirmwareVersion >= 4208 Then
            NumBox_ATE.Maximum = 26
        Else
            NumBox_ATE.Maximum = 20
        End If

        WP.DevMaxPower = 2000

        ' The item list depends on how many sensitive modes the device has. With one mode, "OFF"
        ' is the third item (index 2); with two modes it is the fourth (index 3). The Case Else
        ' below follows the same layout.
        If WP.SensitiveModeNum > 0 Then
            HighSensitivityModeToolStripMenuItem.Enabled = True
            If WP.SensitiveModeNum = 1 Then
                ToolStripComboBoxHighSensitivityMode.ComboBox.Items.Clear()
                ToolStripComboBoxHighSensitivityMode.ComboBox.Items.Add("Auto")
                ToolStripComboBoxHighSensitivityMode.ComboBox.Items.Add("ON")
                ToolStripComboBoxHighSensitivityMode.ComboBox.Items.Add("OFF")
            End If
            If WP.SensitiveModeNum = 2 Then
                ToolStripComboBoxHighSensitivityMode.ComboBox.Items.Clear()
                ToolStripComboBoxHighSensitivityMode.ComboBox.Items.Add("Auto")
                ToolStripComboBoxHighSensitivityMode.ComboBox.Items.Add("ON (1)")
                ToolStripComboBoxHighSensitivityMode.ComboBox.Items.Add("ON (2)")
                ToolStripComboBoxHighSensitivityMode.ComboBox.Items.Add("OFF")
            End If

        Else
            HighSensitivityModeToolStripMenuItem.Enabled = False
        End If

        Select Case WP.SensitiveModeEn

            Case SensModeEN.AUTO
                ToolStripComboBoxHighSensitivityMode.SelectedIndex = 0

            Case SensModeEN.ON_mode1
                ToolStripComboBoxHighSensitivityMode.SelectedIndex = 1

            Case SensModeEN.ON_mode2
                ToolStripComboBoxHighSensitivityMode.SelectedIndex = 2

            Case Else
                If WP.SensitiveModeNum = 2 Then
                    ToolStripComboBoxHighSensitivityMode.SelectedIndex = 3
                Else
                    ToolStripComboBoxHighSensitivityMode.SelectedIndex = 2
                End If
        End Select

        ' Maximum is set before Value so that a memory exponent up to the device maximum is
        ' accepted.
        Numbox_Memory_Exponent.Maximum = WP.PM_Max_Memory_Exponent
        Numbox_Memory_Exponent.Value = WP.GUI_Memory_Exponent
        WP.LastMeasMemoryExponent = WP.GUI_Memory_Exponent

        WP.LastMeasNormalization = WP.PM_Normierung
        ComboBoxNormalization.SelectedIndex = WP.PM_Normierung
        UpdateNormalizationLabel()

        ComboBoxRecordStokesDOP.SelectedIndex = WP.LastMeasStokesDOP

        NumBox_PowerLeftShift.Value = WP.RecPar.MemoryPowerLeftShift

        ToolStripPowerReference.Text = WP.PowerReference.ToString

        ' TrigStatus is a bit field. Bits 0-1 hold the internal gate enable, bit 2 its active-low
        ' flag, bits 3-4 the external enable, bit 5 its active-low flag, bits 6-7 the power gate
        ' enable and bit 8 its flag. Bits 15 and up hold display gating. For example, 37 (binary
        ' 100101) gives internal enable 1, internal active low 1, external enable 0 and external
        ' active low 1.
        WP.PM_IntGateTrigEnable = WP.TrigStatus Mod 4
        WP.GUI_IntGateTrigEnable = WP.PM_IntGateTrigEnable
        WP.PM_IntGateTrigActiveLow = Floor(WP.TrigStatus / 4) Mod 2
        WP.GUI_IntGateTrigActiveLow = WP.PM_IntGateTrigActiveLow

        WP.PM_ExtGateTrigEnable = Floor(WP.TrigStatus / 8) Mod 4
        WP.GUI_ExtGateTrigEnable = WP.PM_ExtGateTrigEnable
        WP.PM_ExtGateTrigActiveLow = Floor(WP.TrigStatus / 32) Mod 2
        WP.GUI_ExtGateTrigActiveLow = WP.PM_ExtGateTrigActiveLow

        WP.PM_PowGateTrigEnable = Floor(WP.TrigStatus / 64) Mod 4
        WP.GUI_PowGateTrigEnable = WP.PM_PowGateTrigEnable
        WP.PM_PowGateTrigActiveLow = Floor(WP.TrigStatus / 256) Mod 2
        WP.GUI_PowGateTrigActiveLow = WP.PM_PowGateTrigActiveLow

        ' No Mod here, so any bit from 15 up makes the value nonzero and ticks the checkbox.
        WP.PM_InclDispToGating = Floor(WP.TrigStatus / 32768)
        WP.GUI_InclDispToGating = WP.PM_InclDispToGating

        ' Enable values come from Mod 4, so a value of 3 matches no branch and leaves all three
        ' radio buttons as they were; the same holds for the power and external groups.
        If WP.PM_IntGateTrigEnable = 0 Then
            RadioButtonIntGateTrig0.Checked = True
        ElseIf WP.PM_IntGateTrigEnable = 1 Then
            RadioButtonIntGateTrig1.Checked = True
        ElseIf WP.PM_IntGateTrigEnable = 2 Then
            RadioButtonIntGateTrig2.Checked = True
        End If

        If WP.PM_IntGateTrigActiveLow = 0 Then
            RadioButtonIntGateTrigActLow0.Checked = True
        Else
            RadioButtonIntGateTrigActLow1.Checked = True
        End If

        If WP.PM_PowGateTrigEnable = 0 Then
            RadioButtonPowGateTrig0.Checked = True
        ElseIf WP.PM_PowGateTrigEnable = 1 Then
            RadioButtonPowGateTrig1.Checked = True
        ElseIf WP.PM_PowGateTrigEnable = 2 Then
            RadioButtonPowGateTrig2.Checked = True
        End If

        If WP.PM_PowGateTrigActiveLow = 0 Then
            RadioButtonPowGateTrigActLow0.Checked = True
        Else
            RadioButtonPowGateTrigActLow1.Checked = True
        End If

        If WP.PM_ExtGateTrigEnable = 0 Then
            RadioButtonExtGateTrig0.Checked = True
        ElseIf WP.PM_ExtGateTrigEnable = 1 Then
            RadioButtonExtGateTrig1.Checked = True
        ElseIf WP.PM_ExtGateTrigEnable = 2 Then
            RadioButtonExtGateTrig2.Checked = True
        End If

        If WP.PM_ExtGateTrigActiveLow = 0 Then
            RadioButtonExtGateTrigActLow0.Checked = True
        Else
            RadioButtonExtGateTrigActLow1.Checked = True
        End If

        If WP.PM_InclDispToGating = 0 Then
            CheckBoxDispSubjToGating.Checked = False
        Else
            CheckBoxDispSubjToGating.Checked = True
        End If


        ' The device value is the box value minus 13. It is clamped to the box range shifted by
        ' 13, then shown with 13 added back. For example, with the box at 13..140, a stored 200
        ' becomes 127 and displays as 140.
        WP.RecPar.BNCDelayTau = Min(WP.RecPar.BNCDelayTau, NumBoxBNCDelayTau.Maximum - 13)
        WP.RecPar.BNCDelayTau = Max(WP.RecPar.BNCDelayTau, NumBoxBNCDelayTau.Minimum - 13)
        NumBoxBNCDelayTau.Value = WP.RecPar.BNCDelayTau + 13

        If FlexibleBNCDelay Then
            ' Only the upper bound is applied; with the fixed delay the exponent is forced to 0 as
            ' above.
            WP.RecPar.BNCDelayClkExp = Min(WP.RecPar.BNCDelayClkExp, NumBoxBNCDelayClkExp.Maximum)
            NumBoxBNCDelayClkExp.Value = WP.RecPar.BNCDelayClkExp
        Else
            WP.RecPar.BNCDelayClkExp = 0
        End If

        ' For example, a stored 16384 gives sqrt(0.25) = 0.5 in the box, and 2*Asin(0.5) is about
        ' 1.05 rad for the label.
        Numbox_SOPTrigger_Threshold.Value = Round(Sqrt(WP.PM_SOPTrigger_Threshold / 65536), 2) 'unsigned short   max(65535)->1.00
        WP.RecPar.GUI_TriggerInRads = 2 * Asin(Numbox_SOPTrigger_Threshold.Value)
        Label_Threshold_In_Radians.Text = "(" & Format(WP.RecPar.GUI_TriggerInRads, "0.00") & " rad)"

        If WP.GUI_Reference_Use_Intern = 1 Then RadioButton_Delayed_Reference.Checked = True Else RadioButton_Delayed_Reference.Checked = False
        NumBox_Reference_Tau.Value = WP.GUI_Reference_Intern_Tau
        NumBox_Reference_ClkExp.Value = WP.GUI_Reference_Intern_ClkExp
        ' The delay is 10 ns times Tau times 2 to the power ClkExp; for example Tau 5 and ClkExp 3
        ' show "= 400 ns".
        Label_Reference_Delay.Text = "= " & (10 * WP.GUI_Reference_Intern_Tau) * (2 ^ WP.GUI_Reference_Intern_ClkExp) & " ns"


        UpdateLabelThresKrads()

        Dim R(2) As Single
        ' Each reference Stokes component is stored offset by 32768 and is mapped to about -1..1:
        ' 0 gives -1, 32768 gives 0, and 65535 rounds to 1.00.
        R(0) = Round((WP.GUI_ReferenceSOP(0) - 32768) / 32768, 2)
        R(1) = Round((WP.GUI_ReferenceSOP(1) - 32768) / 32768, 2)
        R(2) = Round((WP.GUI_ReferenceSOP(2) - 32768) / 32768, 2)
        Label_ReferenceSOP.Text = "[" & Format(R(0), "0.00") & "; " & Format(R(1), "0.00") & "; " & Format(R(2), "0.00") & "]"


        If SupportsPowerEvents Then
            GroupBoxPowerEvenctTrigGat.Enabled = True
            GroupBoxPowerEvenctEdge.Enabled = True
            NumBox_PowTarget.Value = WP.PowerRef
            NumBox_PowThreshold.Value = WP.PowerThresh
            If SupportsPowerTransients Then
                GroupBoxPowerTransients.Enabled = True
            Else
                GroupBoxPowerTransients.Enabled = False
            End If
        Else
            Try
                ' The third page of TabControl2 may be missing; the exception from indexing it is
                ' ignored.
                TabControl2.TabPages(2).Enabled = False
            Catch ex As Exception

            End Try
        End If

        UpdateFreq()

        ComboBoxOptBand.SelectedIndex = WP.PM_BandSel
        If WP.BandsAvailable > 1 Then
            ComboBoxOptBand.Enabled = True
        Else
            ComboBoxOptBand.Enabled = False
            ' With a single band, the first entry is relabelled "O-Band" when PM_MinFreq exceeds
            ' 20000.
            If WP.PM_MinFreq > 20000 Then ComboBoxOptBand.Items(0) = "O-Band"
        End If


        NumBox_ATE.Value = WP.GUI_ATE
        Call UpdateSamplingRateText()
        Call UpdateMemoryTimeText()

        WP.LastMeasATE = WP.GUI_ATE

        If WP.PM_ExtCalibration = 1 Then
            RadioButtonExtCalibration.Checked = True
        End If


        PM_CurBlock_True = WP.PM_CurBlock 'PM_CurBlock_True should not be modified by the GUI
        PM_CurBlock_Rounds = 0
        Label_CurBlock.Text = Format(PM_CurBlock_True, "000")

        ' The block selector is enabled only when at least one block exists. Value 1 is set first
        ' and then Maximum is set to a count of 1 or more, so the value stays in range.
        If PM_CurBlock_True > 0 Then
            Oscilloscope.NumericUpDown_MemoryBlock.Value = 1
            Oscilloscope.NumericUpDown_MemoryBlock.Maximum = PM_CurBlock_True
            Oscilloscope.NumericUpDown_MemoryBlock.Enabled = True
        Else
            Oscilloscope.NumericUpDown_MemoryBlock.Enabled = False
        End If



        UpdateSwitches()


        Dim K As UInt16 = WP.DeMod.ModulationFrequency

        ' A modulation value outside the box range is not assigned; the box keeps its earlier
        ' value rather than throwing.
        If K <= NumericUpDownModulationPeriod.Maximum And K >= NumericUpDownModulationPeriod.Minimum Then
            NumericUpDownModulationPeriod.Value = K
        End If

        Dim L As UInt16 = WP.DeMod.ModulationStrength

        If L <= NumericUpDownModulationDepth.Maximum And L >= NumericUpDownModulationDepth.Minimum Then
            NumericUpDownModulationDepth.Value = L
        End If

        If WP.DeMod.ModulationEnable = 1 Then
            CheckBoxDifferentialMeas.Checked = True
        Else
            CheckBoxDifferentialMeas.Checked = False
        End If


        ' Only the upper limit is checked for the measurement delay.
        If WP.DeMod.ModulationDelay <= NumericUpDownMeasDelay.Maximum Then
            NumericUpDownMeasDelay.Value = WP.DeMod.ModulationDelay
        End If

        If WP.SDRAM_IsCyclic = True Then
            RadioButtonTriggeredGated.Checked = True
        End If

        If WP.SDRAM_IsDUS = True Then
            RadioButtonDUS.Checked = True
        End If

        ' DUS_threshold is scaled by 32768 and rounded to three decimals, e.g. 16384 shows 0.5,
        ' then capped at the box maximum.
        NumericUpDown_DUS_threshold.Value = Min(NumericUpDown_DUS_threshold.Maximum, Round(WP.RecPar.DUS_threshold / 32768, 3))
        NumericUpDown_DUS_MinATE.Value = Min(NumericUpDown_DUS_MinATE.Maximum, WP.RecPar.DUS_MinATE)

        ' A negative speed test result only brings up a message; initialization still finishes.
        If WP.SpeedTestStatus < 0 Then MsgBox("Transmission test failed. Please connect the PM1000 to a fast USB port without any HUB in between.")

        GUI_Initialize_Active = False
    End Sub
    ' This event handler is where the actual,
    ' potentially time-consuming work is done.
    Private Sub BGW_DoWork(ByVal sender As Object,
      ByVal e As DoWorkEventArgs) Handles BGW.DoWork
        'it is illegal to update the GUI from within the thread, SYNC uses Invoke 
        Dim WP As WorkParameters = CType(e.Argument, WorkParameters)
        ' SYNC runs here on the worker thread with the WorkParameters passed to RunWorkerAsync.
        Call SYNC(WP)

        ' The "Idle" report at 0 % is skipped while CalPDL_active is set.
        If WP.DevTest.CalPDL_active = False Then
            BGW.ReportProgress(0, "Idle")
        End If

    End Sub

    ''' <summary>
    ''' Set only for the length of the DoEvents call in bgw_ProgressChanged. Nested reports still
    ''' reach ShowProgress before they check it.
    ''' </summary>
    Private ProgressChangedPumping As Boolean

    ' This event handler updates the progress bar.
    Private Sub bgw_ProgressChanged(sender As Object,
      e As ProgressChangedEventArgs) Handles BGW.ProgressChanged
        ' A report that comes after the main window closed is dropped: its DoEvents would take
        ' the quit message that ends the program (under Mono).
        If IsDisposed Then Exit Sub
        ' Runs before the reentrancy check, so every report updates the bar and label, even one
        ' delivered inside DoEvents.
        Call ShowProgress(e.ProgressPercentage, e.UserState)
        ' ProgressChanged is raised on the UI thread. DoEvents processes pending messages, so
        ' other handlers can run before this returns. A report that DoEvents itself delivers does
        ' not pump again: reports that come faster than they are shown (a long memory transfer)
        ' would otherwise nest until the stack overflows.
        If ProgressChangedPumping Then Exit Sub
        ProgressChangedPumping = True
        Application.DoEvents()
        ProgressChangedPumping = False
        ' The main window closed within that DoEvents, which then also took the quit message that
        ' the closing posted (under Mono). It is posted again, no longer to the main window, whose
        ' handle is gone, so that it reaches the message loop and the program ends.
        If IsDisposed Then
            My.Application.ApplicationContext.MainForm = Nothing
            Application.ExitThread()
        End If

    End Sub

    Public Sub ShowProgress(ProgressPercentage As Integer, ProgressString As String)
        ' The percentage is clamped to 0..100 before it reaches the bar, e.g. 150 shows as 100 and
        ' -5 as 0.
        SetProgressbar(ProgressBar, Max(0, Min(100, ProgressPercentage)))
        ' Is compares object references, not contents, so the label is left unchanged only when
        ' the very same "0" string object is passed in.
        If ProgressString Is "0" Then
        Else
            LabelProgressString.Text = ProgressString
        End If
    End Sub

    ''' <summary>
    ''' Asks for a .m file name and writes a one-line header that starts with a "%" comment mark.
    ''' </summary>
    Public Sub SaveSweepMeasdata()

        Dim saveFileDialog1 As New SaveFileDialog()
        saveFileDialog1.Filter = "Text Files (*.m)|*.m"
        saveFileDialog1.Title = "Save Data As"

        ' And evaluates both sides, so FileName.Length is read even when the dialog was cancelled;
        ' it is then an empty string.
        If saveFileDialog1.ShowDialog() = DialogResult.OK And saveFileDialog1.FileName.Length > 0 Then
            Dim meas_fs As New FileStream(saveFileDialog1.FileName, FileMode.Create)
            Dim meas_file As New BinaryWriter(meas_fs)

            ' The timestamp uses UTC and a fixed pattern, so the header does not depend on the
            ' local time zone.
            Dim meas_Header As String = "%Data saved " & System.DateTime.UtcNow.ToString("yyyy/MM/dd HH:mm:ss") & " UTC" & vbCr
            ' Writing Char by Char uses the writer's UTF-8 encoding with no length prefix, so the
            ' ASCII header lands as plain text. BinaryWriter.Write(String) would add a length
            ' prefix in front.
            For i = 0 To meas_Header.Length - 1
                meas_file.Write(meas_Header(i))
            Next
            ' Only the header is written before the stream and writer are closed.
            meas_fs.Close()
            meas_file.Close()
        End If
    End Sub

End Class
