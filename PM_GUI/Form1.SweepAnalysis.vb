' Runs the window's side of a polling loop with the background worker BGW. Each time a worker pass
' completes, the handler reads the one-shot flags that pass left in the shared WP object and
' clears each one it acts on. It then updates controls, hands new requests back through WP and
' starts the next pass with WP as its argument. Requests travel in two steps: a sweep's Activate
' flag becomes its Start flag here, and a finished sweep becomes an OscLoad request whose Finished
' reply is later handed to AnalyzeSweepData. AnalyzeSweepData uses FindSweepChannels to split the
' loaded memory into laser channels, builds a 4-row Stokes matrix per channel and forms a Mueller
' matrix per channel from the reference and DUT sweeps.
Imports System.Threading
Imports System.IO.Ports
Imports System.Net.Sockets
Imports FTD3XXWU_NET
Imports System.ComponentModel
Imports System.Windows.Interop
Imports System.Windows.Forms.VisualStyles.VisualStyleElement
Imports System.Math
Imports System.Numerics
Imports MathNet.Numerics
Imports MathNet.Numerics.LinearAlgebra
Imports MathNet.Numerics.LinearAlgebra.Double
Imports System.Diagnostics.Eventing
Imports PM_GUI.FTD2XX_NET.FTDI

Partial Public Class Form1
    Inherits System.Windows.Forms.Form

    Private Sub BGW_RunWorkerCompleted(ByVal sender As Object, ByVal e As System.ComponentModel.RunWorkerCompletedEventArgs) Handles BGW.RunWorkerCompleted
        ' The worker's loop ends with the main window: a pass that ends after it closed would update
        ' disposed controls, and the error shown then would take the program's quit message.
        If IsDisposed Then Exit Sub
        ' Start of the debug timer for this handler's own run time; it is read again near the end
        ' of the handler.
        Dim t_start As DateTime = Now
        ' A zero BGW_Status at completion is recorded in BGW_Crashed.
        If WP.BGW_Status = 0 Then
            Dim ErrorString As String = WP.OscLoadStartAddr.ToString & vbCr & WP.OscLoadStopAddr.ToString & vbCr & WP.OscLoadDataAppend.ToString
            WP.BGW_Crashed = True
        End If

        ' After a disconnect only the refresh button stays usable; the control panel, menu item
        ' and tabs stay disabled until EnableUI turns them back on.
        If WP.DevPM.Disconnect_Finished Then
            WP.DevPM.Disconnect_Finished = False
            Button_PM_Refresh.Enabled = True
            PanelControls.Enabled = False
            ToolStripMenuItem1.Enabled = False
            TabControl.Enabled = False
        End If
        ' A refresh of the LU list asked for on the UI side is passed to the worker here, between
        ' passes, so the next pass sees it.
        If LU_Refresh_int Then
            LU_Refresh_int = False
            WP.DevLU.Refresh = True
        End If
        ' Any one of the four transports counts as connected.
        If WP.DevPM.IsConnectedByUSB2 Or WP.DevPM.IsConnectedByUSB3 Or WP.DevPM.IsConnectedByTCP Or WP.DevPM.IsConnectedByUDP Then
            Label_Connected.Text = "Connected"
            ButtonLanConnect.Text = "Disconnect"
            ButtonShowDeviceInfo.Enabled = True
        Else
            Label_Connected.Text = "Disconnected"
            ButtonLanConnect.Text = "USB/LAN Connect"
            ButtonShowDeviceInfo.Enabled = False
        End If
        ' Setting TopMost and clearing it at once brings the window to the front without leaving
        ' it pinned above others; the same pair follows each finished task below.
        If WP.DevTest.EnableUI Then
            Enabled = True 'all buttons of form were disabled, MainForm is re-enabled now by BGW after change of main task 
            PanelControls.Enabled = True
            ToolStripMenuItem1.Enabled = True
            TabControl.Enabled = True
            WP.DevTest.EnableUI = False
            TopMost = True
            TopMost = False
            ' The sweep window is touched here only if it is already open.
            If Application.OpenForms.OfType(Of SweepLU1000)().Any Then
                SweepLU1000.Enabled = True
                SweepLU1000.TopMost = True
                SweepLU1000.TopMost = False
            End If
        End If
        UpdateLU() 'check live data
        ' Activate flags become Start flags at the pass boundary, so the pass started at the end
        ' of this handler is the first one to see the start request.
        If WP.DevTest.SweepLU1000SActivate Then
            WP.DevTest.SweepLU1000SActivate = False
            WP.DevTest.SweepLU1000Start = True
        End If
        If WP.DevTest.SweepExtLaserActivate Then
            WP.DevTest.SweepExtLaserActivate = False
            WP.DevTest.SweepExtLaserStart = True
        End If
        If WP.DevTest.SweepExtLaserActivateTriggered Then
            WP.DevTest.SweepExtLaserActivateTriggered = False
            WP.DevTest.SweepExtLaserStartTriggered = True
        End If
        If WP.DevTest.SweepExtLaserActivateCalibration Then
            WP.DevTest.SweepExtLaserActivateCalibration = False
            WP.DevTest.SweepExtLaserStartCalibration = True
        End If

        ' A finished DUT or auto-switch sweep is evaluated at once and can be saved; a finished
        ' reference sweep instead unlocks the DUT sweep and keeps saving and re-evaluation off.
        If WP.DevTest.SweepLU1000Finished Then
            WP.DevTest.SweepLU1000Finished = False
            TopMost = True
            TopMost = False
            If WP.DevTest.SweepIsDUT Or WP.DevTest.SweepAutoSwitch Then
                DGD_Evaluate_Wrapper()
                SweepLU1000.ButtonSaveFile.Enabled = True
                SweepLU1000.Button_PMD_ReEvaluate.Enabled = True
            Else
                SweepLU1000.ButtonSweepDUT.Enabled = True
                SweepLU1000.ButtonSaveFile.Enabled = False
                SweepLU1000.Button_PMD_ReEvaluate.Enabled = False
            End If
            SweepLU1000.TopMost = True
            SweepLU1000.TopMost = False
        End If

        ' Requests the recorded sweep from device memory, from address 0 up to PM_CurAddr - 1,
        ' replacing any earlier load; the reply is OscLoadSweepDataFinished, checked below, which
        ' runs AnalyzeSweepData.
        If WP.DevTest.SweepExtLaserFinished Then
            WP.DevTest.SweepExtLaserFinished = False
            WP.OscLoadStartAddr = 0
            WP.OscLoadStopAddr = WP.PM_CurAddr - 1
            WP.OscLoadDataAppend = False
            WP.OscLoadSweepData = True
        End If

        ' A finished calibration sweep is stored through the PDL calibration form.
        If WP.DevTest.SweepExtLaserCalibrationFinished Then
            WP.DevTest.SweepExtLaserCalibrationFinished = False
            PDL_Calibration_Form.Save_PDLDkorr_DEPkorr_Sweep()
        End If

        ' Same load request for a triggered sweep; its reply, OscLoadSweepDataTriggeredFinished,
        ' leads to AnalyzeSweepDataTriggered.
        If WP.DevTest.SweepExtLaserTriggeredFinished Then
            WP.DevTest.SweepExtLaserTriggeredFinished = False
            WP.OscLoadStartAddr = 0
            WP.OscLoadStopAddr = WP.PM_CurAddr - 1
            WP.OscLoadDataAppend = False
            WP.OscLoadSweepDataTriggered = True
        End If
        UpdateEPS()

        If WP.DevPM.Refresh_Finished Then
            WP.DevPM.Refresh_Finished = False
            UpdatePMList()
        End If


        ' After a device init the transport is stored in the settings; the IP address is written
        ' only for a LAN connection, so a USB init keeps the last stored address.
        If WP.DevPM.Init_Finished Then
            WP.DevPM.Init_Finished = False
            If WP.DevPM.IsConnectedByTCP Or WP.DevPM.IsConnectedByUDP Then
                My.Settings.PmLastConnectedByLan = True
                My.Settings.PmLastIpAddress = WP.DevPM.LastDeviceIP
            Else
                My.Settings.PmLastConnectedByLan = False
            End If
            My.Settings.Save()
            Button_PM_Refresh.Enabled = False
            PM_INIT()
        End If
        If WP.DevTest.GenerateTableFinished Then
            WP.DevTest.GenerateTableFinished = False
            ' The two value lists follow the item order of ComboBoxIStates and ComboBoxDwellTime:
            ' a value's position is used as the combo index, e.g. a table of cube states selects
            ' index 5.
            Dim compatibleNumStates As New List(Of Integer) From {ball92, ball60, ball32, dodecahedron, cubediamond, cube, diamond, tetrahedron, 3, 1}
            Dim StatesNameList As New List(Of String) From {"ball92", "ball60", "ball32", "dodecahedron", "cube + diamond", "cube", "diamond", "tetrahedron", "Stokes axes", "Trig. reference"}
            Dim compatibleDT40ns As New List(Of Integer) From {DWELLTIME_983us, DWELLTIME_102us, DWELLTIME_10us, DWELLTIME_1us}
            Dim DT40ns_List As New List(Of String) From {"983 µs", "102,4 µs", "10.24 µs", "1.28 µs"}
            ' Only a state count above threestate that appears in the list selects a combo entry
            ' and unlocks the measurement buttons; a dwell time missing from its list leaves the
            ' dwell-time box unchanged.
            If (WP.DevTest.NumStatesInTable > threestate) And (compatibleNumStates.Contains(WP.DevTest.NumStatesInTable)) Then
                ComboBoxIStates.SelectedIndex = compatibleNumStates.IndexOf(WP.DevTest.NumStatesInTable) 'checks mTable and activates buttons
                If compatibleDT40ns.Contains(WP.DevTest.DwellTime_40ns) Then
                    ComboBoxDwellTime.SelectedIndex = compatibleDT40ns.IndexOf(WP.DevTest.DwellTime_40ns)
                End If
                Button_Mueller_REF.Enabled = True
                ButtonCalDUTPDL.Enabled = True
                Button_Sweep_LU1000.Enabled = True
            End If
            If CheckBoxDispTable.Checked Then
                ' In the two-output sync mode the table consists of mVolt_sync and DoutNull,
                ' otherwise of mVolt alone.
                If WP.DevTest.SyncBNC Then '2 Dout mode
                    MsgBox("mVolt_Sync:" & vbCr & WP.DevTest.mVolt_sync.ToMatrixString() & vbCr & vbCr & "DoutNull:" & vbCr & WP.DevTest.DoutNull.ToMatrixString() & vbCr & vbCr)
                Else
                    MsgBox("mVolt:" & vbCr & WP.DevTest.mVolt.ToMatrixString())
                End If
            End If
            TopMost = True
            TopMost = False
        End If

        If WP.DevTest.MeasREFFinished Then
            WP.DevTest.MeasREFFinished = False
            ' A reference measurement unlocks the DUT measurement and the sweep only for tables
            ' with more than threestate states.
            If WP.DevTest.NumStatesInTable > threestate Then Button_Mueller_DUT.Enabled = True 'enable second button
            If WP.DevTest.NumStatesInTable > threestate Then Button_Sweep_LU1000.Enabled = True
            If CheckBoxDispTable.Checked Then MsgBox("mSoutRef:" & vbCr & WP.DevTest.mSoutRef.ToMatrixString() & vbCr & vbCr)
            TopMost = True
            TopMost = False
        End If
        If WP.DevTest.MeasDUTFinished Then
            WP.DevTest.MeasDUTFinished = False
            If CheckBoxDispTable.Checked Then MsgBox("mSoutDUT:" & vbCr & WP.DevTest.mSoutDUT.ToMatrixString() & vbCr & vbCr)
            TopMost = True
            TopMost = False
            ' The measured matrix is first reduced by NichtDepolarisierend; the Jones matrix, PDL
            ' and mean loss all come from that reduced matrix, while the raw mMueller is only
            ' printed.
            Dim MuellerMatrix_First As DenseMatrix = DenseMatrix.OfMatrix(NichtDepolarisierend(WP.DevTest.mMueller))
            Dim Jonesmatrix As Complex(,) = New Complex(1, 1) {}
            Jonesmatrix = mueller2jones(MuellerMatrix_First)
            Dim PDL As Double = MuellerJones2PDL(MuellerMatrix_First)
            Dim tmpString As String = ""
            ' Each Jones entry is printed as a sign from SpaceSign, the real magnitude to four
            ' decimals, a sign from PlusSign and the imaginary magnitude, so the columns line up
            ' whatever the signs.
            tmpString = SpaceSign(Jonesmatrix(0, 0).Real) & Format(System.Math.Abs(Jonesmatrix(0, 0).Real), "0.0000") & " " & PlusSign(Jonesmatrix(0, 0).Imaginary) & " " & Format(System.Math.Abs(Jonesmatrix(0, 0).Imaginary), "0.0000i")
            tmpString &= "     " & SpaceSign(Jonesmatrix(0, 1).Real) & Format(System.Math.Abs(Jonesmatrix(0, 1).Real), "0.0000") & " " & PlusSign(Jonesmatrix(0, 1).Imaginary) & " " & Format(System.Math.Abs(Jonesmatrix(0, 1).Imaginary), "0.0000i")
            tmpString &= vbCr & SpaceSign(Jonesmatrix(1, 0).Real) & Format(System.Math.Abs(Jonesmatrix(1, 0).Real), "0.0000") & " " & PlusSign(Jonesmatrix(1, 0).Imaginary) & " " & Format(System.Math.Abs(Jonesmatrix(1, 0).Imaginary), "0.0000i")
            tmpString &= "     " & SpaceSign(Jonesmatrix(1, 1).Real) & Format(System.Math.Abs(Jonesmatrix(1, 1).Real), "0.0000") & " " & PlusSign(Jonesmatrix(1, 1).Imaginary) & " " & Format(System.Math.Abs(Jonesmatrix(1, 1).Imaginary), "0.0000i")

            ' Mean loss is -10·log10 of element (0,0); for example, 0.5 gives 3.0103 dB.
            ResultForm.RichTextBox1.Text = "Mueller Matrix:" & vbCr & WP.DevTest.mMueller.ToMatrixString() & vbCr & "Mueller-Jones Matrix:" & vbCr & MuellerMatrix_First.ToMatrixString() & vbCr & "Jones Matrix:" & vbCr & tmpString & vbCr & vbCr & "Mean Loss: " & Format(-10 * Log10(MuellerMatrix_First.Item(0, 0)), "0.0000 dB") & vbCr & "PDL:       " & Format(PDL, "0.0000 dB")
            ResultForm.Show()
            TopMost = True
            TopMost = False
            ResultForm.TopMost = True
            ResultForm.TopMost = False
        End If
        ' New memory settings after a connect override the manual power shift: the auto option is
        ' unchecked and the box takes the memory value.
        If WP.RecPar.MemoryPowerLeftShift_changed Then
            WP.RecPar.MemoryPowerLeftShift_changed = False
            ToolStripPowerReference.Text = WP.PowerReference 'update Power Reference if changed by new memory settings after a connect
            CheckBoxAutoPowerLeftShift.Checked = False
            NumBox_PowerLeftShift.Value = WP.RecPar.MemoryPowerLeftShift
            SweepLU1000.ComboBoxPowerReference.Text = WP.PowerReference_DUT
        End If

        If WP.DevTest.MeasExtinctionFinished Then
            WP.DevTest.MeasExtinctionFinished = False
            PDL_Evaluate()
        End If
        If WP.PM_SOPTrigger_SetCurrSOP_Finish Then
            WP.PM_SOPTrigger_SetCurrSOP_Finish = False
            ' Shows the three reference SOP components as [a; b; c] with two decimals.
            Label_ReferenceSOP.Text = "[" & Format(WP.PM_SOPTrigger_SOPReference(0), "0.00") & "; " & Format(WP.PM_SOPTrigger_SOPReference(1), "0.00") & "; " & Format(WP.PM_SOPTrigger_SOPReference(2), "0.00") & "]"
        End If
        If WP.PM_PowTrigger_Set_Current_Pow_Finish Then
            WP.PM_PowTrigger_Set_Current_Pow_Finish = False
            NumBox_PowTarget.Value = WP.PM_PowTrigger_Power
        End If
        If WP.DeMod.UpdatValues_Finish Then
            WP.DeMod.UpdatValues_Finish = False
            ' Each step of ModulationFrequency halves the shown modulation value; the delay is
            ' shown at 10 ns per step, e.g. 5 gives 50 ns.
            LabelModulationPeriod.Text = Format(1 / (2 ^ (WP.DeMod.ModulationFrequency + 2)) * 100000, "00 kHz")
            LabelMeasuermentDelay.Text = Format(10 * WP.DeMod.ModulationDelay, "0 ns")
        End If

        ' From here on the controls mirror worker values on every pass; the normalization box is
        ' skipped while ComboBoxNormalization_Protect is set, so the worker's value does not
        ' overwrite it then.
        LabelSensitiveModeEn.Visible = WP.SensivityModeEnabled

        Numbox_Memory_Exponent.Value = CInt(WP.GUI_Memory_Exponent)
        NumBox_ATE.Value = CInt(WP.GUI_ATE)
        If ComboBoxNormalization_Protect = False Then ComboBoxNormalization.SelectedIndex = CInt(WP.GUI_Normierung)
        ' With auto power shift the box is read-only and follows the memory value on every pass.
        If CheckBoxAutoPowerLeftShift.Checked Then
            NumBox_PowerLeftShift.Enabled = False
            NumBox_PowerLeftShift.Value = WP.RecPar.MemoryPowerLeftShift
        Else
            NumBox_PowerLeftShift.Enabled = True
        End If
        UpdateFreq() 'update frequency during live data
        ' A histogram is redrawn only when its window is shown and new data is flagged; the flag
        ' is cleared before the redraw.
        If WP.SpeedDistributionIsShown And WP.SpeedDistributionNewData Then
            WP.SpeedDistributionNewData = False
            Speed_Distribution_Form.HistUpdate()
        End If
        If WP.PowerDistributionIsShown And WP.PowerDistributionNewData Then
            WP.PowerDistributionNewData = False
            Power_Distribution_Form.HistUpdate()
        End If
        If WP.OscLoadSweepDataFinished Then
            WP.OscLoadSweepDataFinished = False
            AnalyzeSweepData()
        End If
        If WP.OscLoadSweepDataTriggeredFinished Then
            WP.OscLoadSweepDataTriggeredFinished = False
            AnalyzeSweepDataTriggered()
        End If


        UpdateTabSpecificData()
        UpdateRecordingStatus()

        If GUI_MeasActivate = True Then
            GUI_MeasActivate = False
            MeasureActivate() 'we cannot call a shared sub from a different thread through a dll System.Reflection, therefore this boolean is necessary
        End If

        ' The saved-file counter is shown with three digits, e.g. 7 as 007.
        Label_CurFile.Text = Format(WP.FilesSaved, "000")

        If WP.ShowSphereFr Then UpdateSphere()

        '<DEBUG TIMER>
        Dim t_end As DateTime = Now
        Dim t_delta As TimeSpan = TimeSpan.FromTicks(t_end.Ticks - t_start.Ticks)
        ' Both run times are summed over 20 passes and shown as averages, e.g. a sum of 400 ms
        ' shows 20 ms; all sums restart after each display.
        RunTimeSum += t_delta.Milliseconds
        WP.BGW_RunTimeSum += WP.BGW_RunTime.Milliseconds
        RunTimeCount += 1
        If RunTimeCount >= 20 Then
            DebugForm.Label3.Text = "Form1: " & RunTimeSum / 20 & " ms"
            DebugForm.Label4.Text = "BGW: " & WP.BGW_RunTimeSum / 20 & " ms"
            RunTimeCount = 0
            RunTimeSum = 0
            WP.BGW_RunTimeSum = 0
        End If

        DebugForm.DebugLabel1.Text = WP.BGW_DebugValue1.ToString
#Region "FanSetpoint"
        ' The fan word holds the hysteresis in the bits from 13 up and the setpoint in bits 4 to
        ' 9; for example, 17184 (0x4320) gives hysteresis 2 and setpoint 50. The hysteresis is
        ' capped at the control's Maximum, and NumericFanHysteresis_BlockEvents is set only while
        ' these two values are written.
        NumericFanHysteresis_BlockEvents = True
        NumericFanHysteresis.Value = Math.Min(NumericFanHysteresis.Maximum, CInt(WP.GUI_FanSetpoint >> 13))
        NumericFanSetpoint.Value = CInt((WP.GUI_FanSetpoint And 1023) >> 4)
        NumericFanHysteresis_BlockEvents = False

#End Region
        ' The heat setpoint is in the bits from 4 up, capped at the control's Maximum; only the
        ' exact GUI_HeatEnable value 59362 checks the enable box, and any other value clears it.
        NumericHeatSetpoint.Value = Math.Min(NumericHeatSetpoint.Maximum, CInt(WP.GUI_HeatSetpoint >> 4))
        If WP.GUI_HeatEnable = 59362 Then
            CheckBoxHeatEnable.Checked = True
        Else
            CheckBoxHeatEnable.Checked = False
        End If

        '</DEBUG TIMER>
        BGW.RunWorkerAsync(WP) 'call BGW again after update


    End Sub

    ''' <summary>
    ''' A positive value first pushes the bar to 101 of 101, so the real value is then reached by
    ''' stepping down, which is drawn without the fill animation. A value above 100 is not written;
    ''' lowering Maximum back to 100 then clamps the bar from 101 to 100, so it shows full.
    ''' </summary>
    Private Sub SetProgressbar(ByRef ThisProgressbar As System.Windows.Forms.ProgressBar, Value As UShort)
        If Value > 0 Then
            ThisProgressbar.Maximum = 101
            ThisProgressbar.Value = 101
        End If
        If Value <= 100 Then
            ThisProgressbar.Value = Value
        End If
        ThisProgressbar.Maximum = 100
    End Sub
    ''' <summary>
    ''' Refreshes only the readouts of the selected tab, picked by index, so the tab order of
    ''' TabControl must match these indexes.
    ''' </summary>
    Private Sub UpdateTabSpecificData()
        If TabControl.SelectedIndex = 2 Then
            ' Trigger strength is the square root of the signal as a fraction of 2^16; for
            ' example, 16384 gives 0.5, shown as 50.0 % (the % format multiplies by 100) and a bar
            ' of 50.
            Dim tmpTriggerStrength As Single = CSng(Math.Sqrt(WP.PM_CurrentTriggerSignal / (2 ^ 16))) 'because of unipolar notation of trigger signal we are measuring in Volts	
            SetProgressbar(ProgressBarTrigger, CUShort(tmpTriggerStrength * 100))
            Label_Current_Trigger_Signal.Text = Format(tmpTriggerStrength, "00.0 %")
        End If
        If TabControl.SelectedIndex = 3 Then
            ' Bit 0 of GUI_ExtCalibration selects external over factory calibration.
            If WP.GUI_ExtCalibration And &H1 Then
                RadioButtonExtCalibration.Checked = True
                RadioButtonFactoryCalibration.Checked = False
            Else
                RadioButtonFactoryCalibration.Checked = True
                RadioButtonExtCalibration.Checked = False
            End If
            LabelCurrTemp.Text = Format(WP.PM_CurrentTemperature, "00.0 °C")
        End If
        ' The worker is asked for the modulation depth only while the demodulation tab is selected
        ' and enabled; any other tab clears the request.
        If TabControl.SelectedIndex = 5 And TabControl.TabPages(5).Enabled = True Then 'demodulation - moved to BGW
            WP.DeMod.ModDepth_Update = True 'read out GetModulationDepth (every time the timer clicks) - moved to BGW
            LabelCurrentModulationDepth.Text = Format(WP.DeMod.ModDepth, "00.0 %")
            SetProgressbar(ProgressBarModulationDepth, CUShort(WP.DeMod.ModDepth * 100))
        Else
            WP.DeMod.ModDepth_Update = False
        End If
    End Sub

    ''' <summary>
    ''' The channels of a sweep recorded with blanking (AnalyzeSweepData, and the worker's sweep
    ''' calibration): channel i is lit from falling_edge(i) to rising_edge(i) - 1. False, after the
    ''' warning, when the edges do not fit mFreqList.
    ''' </summary>
    Private Function FindSweepChannels(ByRef rising_edge As List(Of Integer), ByRef falling_edge As List(Of Integer)) As Boolean
        Dim wrap_edge As New List(Of UShort)

        ' Edges are found against 20% of the largest Data1 sample, e.g. a maximum of 50000 gives
        ' 10000. rising_edge collects indexes where Data1 drops from above the threshold to at or
        ' below it, and falling_edge collects those where it climbs from below to at or above it.
        Dim threshold As UShort = 0.2 * WP.CurrentMemoryParameters.Data1.Max()
        For i As Integer = 1 To WP.CurrentMemoryParameters.DataMaxIndex
            If WP.CurrentMemoryParameters.Data1(i - 1) > threshold And WP.CurrentMemoryParameters.Data1(i) <= threshold Then
                rising_edge.Add(i)
                wrap_edge.Add(WP.CurrentMemoryParameters.Data1(i - 1))
                wrap_edge.Add(WP.CurrentMemoryParameters.Data1(i))
                If i < WP.CurrentMemoryParameters.DataMaxIndex Then wrap_edge.Add(WP.CurrentMemoryParameters.Data1(i + 1))
            End If
            If WP.CurrentMemoryParameters.Data1(i - 1) < threshold And WP.CurrentMemoryParameters.Data1(i) >= threshold Then
                falling_edge.Add(i)
            End If
        Next

        ' Both lists must hold exactly one edge per entry of mFreqList; otherwise the user is
        ' warned and the caller gets False with partly filled lists.
        If falling_edge.Count <> WP.DevTest.mFreqList.Count Or rising_edge.Count <> WP.DevTest.mFreqList.Count Then
            MsgBox("Warning: Unexpected number of Channels detected." & vbCr & _
                   "rising_edges: " & falling_edge.Count & vbCr & _
                   "falling_edges: " & rising_edge.Count)
            Return False
        End If
        'we need to shift the falling edge reference
        rising_edge.RemoveAt(0)
        ' After the removal above, entry i is the end of the channel that starts at
        ' falling_edge(i), and the last end is extrapolated from the last spacing. For example,
        ' drops at 50, 250, 450 become 250, 450, 650. Reading the last two entries needs at least
        ' three channels.
        rising_edge.Add(2 * rising_edge(rising_edge.Count - 1) - rising_edge(rising_edge.Count - 2))
        Return True
    End Function

    Private Sub AnalyzeSweepData()

        '<find indexes of first borader positions after trigger which are lower than 20%>'
        Dim rising_edge As New List(Of Integer)
        Dim falling_edge As New List(Of Integer)

        ' On a count mismatch nothing is analysed and the stored matrices stay as they were.
        If Not FindSweepChannels(rising_edge, falling_edge) Then Exit Sub
        Dim Meas_ID As New List(Of Integer)
        For i As Integer = 0 To falling_edge.Count - 1
            ' Each channel's measuring point is the middle of its lit span; for example, start 150
            ' and end 250 give 200.
            Meas_ID.Add(Math.Floor((falling_edge(i) + rising_edge(i)) / 2))
        Next


        Dim SweepStepsPerStoke As Integer = WP.DevTest.NumStatesInTable

        ' Only the array for the current sweep kind is emptied, so a DUT sweep is compared with
        ' the matrices kept from the last reference sweep.
        If Not WP.DevTest.SweepIsDUT Then 'REF-Mode -> Lock CurrentMemory
            WP.DevTest.mRefArr.Clear() ' delete all former REF-Matrixes, to avoid wrong evaluation of sweep
        Else
            WP.DevTest.mDutArr.Clear()
        End If

        For Each ThisID In Meas_ID
            ' Takes NumStatesInTable samples (N) centred on the measuring point, one full cycle of
            ' states. fullstokestartindex is the last multiple of N at or below stopID. Copying
            ' from there to stopID first and then from startID puts the sample whose index mod N
            ' is k into column k. For example, with N = 4 and point 200 the window is 198 to 201
            ' and the columns take 200, 201, 198, 199.
            Dim startID As Integer = ThisID - Math.Floor(SweepStepsPerStoke / 2)
            Dim stopID As Integer = startID + SweepStepsPerStoke - 1
            Dim fullstokestartindex As Integer = stopID - stopID Mod SweepStepsPerStoke
            Dim Matrix As New DenseMatrix(4, SweepStepsPerStoke)
            Dim MatrixIndex As Integer = 0

            For i As Integer = fullstokestartindex To stopID
                Matrix(0, MatrixIndex) = WP.CurrentMemoryParameters.Data1(i)
                Matrix(1, MatrixIndex) = 2 * WP.CurrentMemoryParameters.Data2(i) - 2 ^ 16 'convert fixedpoint 16rot from 0 to 1 to 1bit signed vector
                Matrix(2, MatrixIndex) = 2 * WP.CurrentMemoryParameters.Data3(i) - 2 ^ 16
                Matrix(3, MatrixIndex) = 2 * WP.CurrentMemoryParameters.Data4(i) - 2 ^ 16
                MatrixIndex += 1
            Next
            ' When the window starts exactly on a multiple of N, the first loop has already filled
            ' every column.
            If fullstokestartindex > startID Then
                For i As Integer = startID To fullstokestartindex - 1
                    Matrix(0, MatrixIndex) = WP.CurrentMemoryParameters.Data1(i)
                    Matrix(1, MatrixIndex) = 2 * WP.CurrentMemoryParameters.Data2(i) - 2 ^ 16 'convert fixedpoint 16rot from 0 to 1 to 1bit signed vector
                    Matrix(2, MatrixIndex) = 2 * WP.CurrentMemoryParameters.Data3(i) - 2 ^ 16
                    Matrix(3, MatrixIndex) = 2 * WP.CurrentMemoryParameters.Data4(i) - 2 ^ 16
                    MatrixIndex += 1
                Next
            End If

            ' In reference mode the DUT sweep button is enabled as soon as a channel matrix has
            ' been stored.
            If Not WP.DevTest.SweepIsDUT Then 'REF-Mode -> Lock CurrentMemory
                WP.DevTest.mRefArr.Add(Matrix) 'save REF matrix
                SweepLU1000.ButtonExtSweepDUT.Enabled = True 'enable DUT sweep button
            Else
                WP.DevTest.mDutArr.Add(Matrix) 'save DUT matrix

            End If
        Next

        Dim ApplyLU1000ExtMatrix As Boolean = False
        ' The external correction is applied only when SweepExtMMinvList holds one matrix per
        ' reference channel.
        If WP.DevTest.SweepExtMMinvList.Count = WP.DevTest.mRefArr.Count Then ApplyLU1000ExtMatrix = True

        '<calculate Mueller Matrix>'
        If WP.DevTest.SweepIsDUT Then
            ' The DUT sweep must have as many channels as the stored reference; otherwise no
            ' Mueller matrices are formed and the list keeps its previous content.
            If WP.DevTest.mRefArr.Count <> WP.DevTest.mDutArr.Count Then
                MsgBox("Steps in REF and DUT Sweep are not equal!")
                Exit Sub
            End If
            WP.DevTest.mMuellerList.Clear()
            For i = 0 To WP.DevTest.mRefArr.Count - 1
                Dim mRef As DenseMatrix = WP.DevTest.mRefArr(i)
                Dim mDUT As DenseMatrix = WP.DevTest.mDutArr(i)
                If ApplyLU1000ExtMatrix Then
                    Dim sTmp As DenseMatrix = WP.DevTest.SweepExtMMinv.Inverse.Multiply(mRef) 'PM-Matrix undone (only invers acts on progation direction)
                    mRef = WP.DevTest.SweepExtMMinvList(i).Multiply(sTmp) 'PM and LU-matrix undone
                    sTmp = WP.DevTest.SweepExtMMinv.Inverse.Multiply(mDUT) 'PM-Matrix undone (only invers acts on progation direction)
                    mDUT = WP.DevTest.SweepExtMMinvList(i).Multiply(sTmp) 'PM and LU-matrix undone
                End If
                ' Least-squares fit of M·mRef ≈ mDUT over all states: M =
                ' mDUT·mRefᵀ·(mRef·mRefᵀ)⁻¹. This needs the reference states to span all four
                ' Stokes rows so that the 4×4 product can be inverted. After the loop, mMueller
                ' holds the last channel's matrix and mMuellerList holds one matrix per channel,
                ' in channel order.
                WP.DevTest.mMueller = mDUT.Multiply(mRef.Transpose).Multiply(mRef.Multiply(mRef.Transpose).Inverse)
                WP.DevTest.mMuellerList.Add(WP.DevTest.mMueller) 'save current mueller matrix in list
            Next
            DGD_Evaluate_Wrapper()
            SweepLU1000.ButtonSaveFile.Enabled = True
            SweepLU1000.Button_PMD_ReEvaluate.Enabled = True
        Else
            SweepLU1000.ButtonSaveFile.Enabled = False
            SweepLU1000.Button_PMD_ReEvaluate.Enabled = False
        End If
    End Sub

    ''' <summary>
    ''' After a triggered sweep, a DUT sweep goes to DGD_Evaluate_Wrapper_DLL and unlocks saving,
    ''' while a reference sweep only unlocks the DUT sweep.
    ''' </summary>
    Private Sub AnalyzeSweepDataTriggered_DLL()
        If WP.DevTest.SweepIsDUT Then
            DGD_Evaluate_Wrapper_DLL()
            SweepLU1000.ButtonSaveFile.Enabled = True
            SweepLU1000.Button_PMD_ReEvaluate.Enabled = True
        Else
            SweepLU1000.ButtonSaveFile.Enabled = False
            SweepLU1000.Button_PMD_ReEvaluate.Enabled = False
            SweepLU1000.ButtonExtSweepDUT.Enabled = True
        End If
    End Sub

End Class
