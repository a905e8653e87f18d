Imports System.Threading
Imports MathNet.Numerics.LinearAlgebra.Double

Partial Public Class Form1
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' The worker: serves on the worker thread the requests that the screens set in
    ''' WorkParameters, through the helpers of Form1. Each request flag is cleared before its action
    ''' and its Finished flag set after; BGW_RunWorkerCompleted reads them and starts the next pass.
    ''' </summary>
    Private Sub SYNC(ByRef param As WorkParameters)
        Dim t_start As DateTime = Now
        param.BGW_Status = 0

        ' Devices
        CheckRefresh(param.DevPM, param.DevList)
        CheckRefresh(param.DevEPS, param.DevList)
        CheckRefresh(param.DevLU, param.DevList)
        CheckDisconnect(param.DevPM)
        CheckDisconnect(param.DevEPS)
        CheckDisconnect(param.DevLU)
        CheckConnect(param.DevPM)
        CheckConnect(param.DevEPS)
        CheckConnect(param.DevLU)
        ' The settings are synchronized from the pass after PM_INIT, once the screens hold the
        ' values read from the device.
        If param.DevPM.Init Then
            param.DevPM.Init = False
            PM_INIT(param)
            param.DevPM.Init_Finished = True
        ElseIf IsConnected(param.DevPM) Then
            SyncSettings(param)
        End If
        If param.DevEPS.Init Then
            param.DevEPS.Init = False
            param.DevEPS.Init_Finished = True
        End If
        If param.DevLU.Init Then
            param.DevLU.Init = False
            LU_INIT(param)
            param.DevLU.Init_Finished = True
        End If

        If IsConnected(param.DevPM) Then
            SyncLiveData(param)
            SyncRequests(param)
            SyncRecording(param)
            SyncCalPDL(param)
            If IsConnected(param.DevEPS) Then
                SyncMeasurements(param)
                SyncSweeps(param)
            End If
        End If

        param.BGW_RunTime = TimeSpan.FromTicks(Now.Ticks - t_start.Ticks)
        ' An idle pass waits a little, so that the worker does not spin.
        If param.BGW_RunTime.TotalMilliseconds < 20 Then Thread.Sleep(20)
        param.BGW_Status = 1
    End Sub

    Private Function IsConnected(ByRef LocalDev As DeviceParams) As Boolean
        Return LocalDev.IsConnectedByTCP Or LocalDev.IsConnectedByUDP Or LocalDev.IsConnectedByUSB2 Or LocalDev.IsConnectedByUSB3
    End Function

    ''' <summary>
    ''' A screen marks a value to send by adding Flag (2^15, or a low bit for small values). Returns
    ''' True, and takes the mark off, when the value is marked.
    ''' </summary>
    Private Function TakeMarked(ByRef Value As UShort, ByVal Flag As UShort) As Boolean
        If Value < Flag Then Return False
        Value = CUShort(Value - Flag)
        Return True
    End Function

    ''' <summary>The settings that the screens change, each GUI_/PM_ pair or marked value.</summary>
    Private Sub SyncSettings(ByRef param As WorkParameters)
        SyncReg(param, param.GUI_ATE, param.PM_ATE, RegATE, &HFFFFUS)
        SyncReg(param, param.GUI_Memory_Exponent, param.PM_Memory_Exponent, RegMemoryExponent, &HFFUS)
        SyncReg(param, param.GUI_Normierung, param.PM_Normierung, PM_COM.RegNormierung, 3)
        SyncReg(param, param.GUI_FreqSel, param.PM_FreqSel, RegOptFrequency, &HFFFFUS)
        If param.BandsAvailable > 1 Then SyncReg(param, param.GUI_BandSel, param.PM_BandSel, 578, 3)
        SyncReg(param, param.GUI_ExtCalibration, param.PM_ExtCalibration, RegUseExtCal, 1)
        SyncReg(param, param.GUI_FanSetpoint, param.PM_FanSetpoint, RegFanSetpoint, &HFFFFUS)
        SyncReg(param, param.GUI_HeatSetpoint, param.PM_HeatSetpoint, RegHeatSetpoint, &HFFFFUS)
        SyncReg(param, param.GUI_HeatEnable, param.PM_HeatEnable, RegHeatEnable, &HFFFFUS)
        If param.PowerExtraATE Then SyncReg(param, param.GUI_PowerExtraATE, param.PM_PowerExtraATE, 704, 31)

        ' Trigger / gating (604), bits as PM_INIT() takes them apart.
        Dim GUI_Gating As Integer = param.GUI_IntGateTrigEnable + 4 * param.GUI_IntGateTrigActiveLow + 8 * param.GUI_ExtGateTrigEnable + 32 * param.GUI_ExtGateTrigActiveLow + 64 * param.GUI_PowGateTrigEnable + 256 * param.GUI_PowGateTrigActiveLow + 32768 * param.GUI_InclDispToGating
        Dim PM_Gating As Integer = param.PM_IntGateTrigEnable + 4 * param.PM_IntGateTrigActiveLow + 8 * param.PM_ExtGateTrigEnable + 32 * param.PM_ExtGateTrigActiveLow + 64 * param.PM_PowGateTrigEnable + 256 * param.PM_PowGateTrigActiveLow + 32768 * param.PM_InclDispToGating
        If GUI_Gating <> PM_Gating Then
            Comm.WriteRegister(param.DevPM, RegGateTrigIntExt, CUShort(GUI_Gating))
            param.TrigStatus = CUShort(GUI_Gating)
            param.PM_IntGateTrigEnable = param.GUI_IntGateTrigEnable
            param.PM_IntGateTrigActiveLow = param.GUI_IntGateTrigActiveLow
            param.PM_ExtGateTrigEnable = param.GUI_ExtGateTrigEnable
            param.PM_ExtGateTrigActiveLow = param.GUI_ExtGateTrigActiveLow
            param.PM_PowGateTrigEnable = param.GUI_PowGateTrigEnable
            param.PM_PowGateTrigActiveLow = param.GUI_PowGateTrigActiveLow
            param.PM_InclDispToGating = param.GUI_InclDispToGating
        End If

        ' SOP trigger threshold (603) and delayed reference (598), as PM_INIT(param) reads them.
        If param.PM_SOPTrigger_Threshold_Set Then
            param.PM_SOPTrigger_Threshold_Set = False
            Comm.WriteRegister(param.DevPM, RegTriggerThreshold, param.PM_SOPTrigger_Threshold)
            Comm.WriteRegister(param.DevPM, RegTriggerRefSopDelayed, CUShort(param.GUI_Reference_Use_Intern + 2 * (param.GUI_Reference_Intern_Tau - 1) + 128 * param.GUI_Reference_Intern_ClkExp))
        End If

        If TakeMarked(param.PowerRef, &H8000US) Then Comm.WriteRegister(param.DevPM, RegPowTriggerRef, param.PowerRef)
        If TakeMarked(param.PowerThresh, &H8000US) Then Comm.WriteRegister(param.DevPM, RegPowTriggerThres, param.PowerThresh)
        If TakeMarked(param.PowerReference, &H8000US) Then Comm.SetNonNormPowerRef(param.DevPM, param.PowerReference)
        Dim TauMarked As Boolean = TakeMarked(param.RecPar.BNCDelayTau, &H8000US)
        If TakeMarked(param.RecPar.BNCDelayClkExp, &H8000US) Or TauMarked Then
            Comm.WriteRegister(param.DevPM, 739, CUShort(param.RecPar.BNCDelayClkExp * 512 + param.RecPar.BNCDelayTau))
        End If
        If TakeMarked(param.PM_AutoAverage, 4) Then Comm.WriteRegister(param.DevPM, 732, param.PM_AutoAverage)
        If TakeMarked(param.PM_PreTriggerRatio, 4) Then Comm.WriteRegister(param.DevPM, 713, param.PM_PreTriggerRatio)
        If TakeMarked(param.S3Inv, 2) Then
            Comm.ReadRegister(param.DevPM, 557, DummyUShort)
            Comm.WriteRegister(param.DevPM, 557, CUShort((DummyUShort And &HFFFEUS) Or param.S3Inv))
        End If
        If TakeMarked(param.MeasStokesDOP, 2) Then
            Comm.ReadRegister(param.DevPM, RegSdramPowerDop, DummyUShort)
            Comm.WriteRegister(param.DevPM, RegSdramPowerDop, CUShort((DummyUShort And &HFFFDUS) Or 2 * param.MeasStokesDOP))
        End If
        If param.PM_PowTrigger_TransFact_Enable Then
            param.PM_PowTrigger_TransFact_Enable = False
            Comm.WriteRegister(param.DevPM, RegPowTransFact, param.PM_PowTrigger_TransFact)
        End If
        If param.SensitiveModeSet Then
            param.SensitiveModeSet = False
            Comm.setsensmode(param.DevPM, param.SensitiveModeEn)
        End If
        param.SensivityModeEnabled = param.SensitiveModeEn <> SensModeEN.OFF
        If param.PM_SetSwitches > 0 Then
            Dim Switches As UShort = CUShort(param.PM_SetSwitches And 7)
            param.PM_SetSwitches = 0
            SetSwitchStatus(param, Switches)
        End If
        If param.DeMod.UpdateValues Then
            param.DeMod.UpdateValues = False
            Comm.WriteRegister(param.DevPM, 611, CUShort(param.DeMod.ModulationEnable * 32768 + param.DeMod.ModulationStrength * 1024 + param.DeMod.ModulationFrequency))
            Comm.WriteRegister(param.DevPM, 610, param.DeMod.ModulationDelay)
            param.DeMod.UpdatValues_Finish = True
        End If
        If param.DeMod.ModDepth_Update Then
            Comm.ReadRegister(param.DevPM, RegModulationDepth, DummyUShort)
            param.DeMod.ModDepth = DummyUShort / 65536.0F
        End If
    End Sub

    ''' <summary>Live values, sphere blocks and the state of the device.</summary>
    Private Sub SyncLiveData(ByRef param As WorkParameters)
        If (param.SDRAMActive Mod 2) = 1 Then
            SyncBarsFrMemory(param)
        Else
            SyncBarsFr(param)
        End If
        If param.ShowSphereFr Then
            For Block As Integer = 0 To 24
                If (param.UpdatedBlocks And (1UI << Block)) > 0 Then Comm.ReadRegisterFr(param.DevPM, CUShort(Block), param.SphereData(Block))
            Next
        End If
        If param.NewG Then
            param.NewG = False
            SetNewG(param)
            param.NewG_Finished = True
        End If
        CheckRecal(param)

        Comm.ReadRegister(param.DevPM, RegBoardTemperature, DummyUShort)
        ' Degrees in steps of 1/16, as the heater setpoint (943) is written.
        param.PM_CurrentTemperature = DummyUShort / 16.0
        Comm.ReadRegister(param.DevPM, RegTriggerSignal, param.PM_CurrentTriggerSignal)
        Comm.ReadRegister(param.DevPM, RegMinExtrFreq, param.PM_MinFreq)
        Comm.ReadRegister(param.DevPM, RegMinExtrFreq + 1US, param.PM_MaxFreq)

        UpdateSpeedDistribution(param)
        UpdatePowerDistribution(param)
    End Sub

    ''' <summary>Modulation depth, a fraction of 2^16 (named nowhere else; beside 610/611/614).</summary>
    Private Const RegModulationDepth As UShort = 612
    ''' <summary>A write of 1 stores the user configuration in the flash memory (beside the dark current, 672-679).</summary>
    Private Const RegStoreToFlash As UShort = 680

    ''' <summary>Set SOP references, power target, calibration.</summary>
    Private Sub SyncRequests(ByRef param As WorkParameters)
        If param.PM_SOPTrigger_SetCurrSOP Or param.PM_SOPTrigger_SetOppoSOP Then
            Dim Sign As Single = If(param.PM_SOPTrigger_SetOppoSOP, -1.0F, 1.0F)
            param.PM_SOPTrigger_SetCurrSOP = False
            param.PM_SOPTrigger_SetOppoSOP = False
            Dim Norm As Single = 0
            For i As Integer = 0 To 2
                Comm.ReadRegister(param.DevPM, CUShort(RegCurrentSOP_S1 + i), DummyUShort)
                param.PM_SOPTrigger_SOPReference(i) = Sign * CSng((DummyUShort - 32768.0) / 32768.0)
                Norm += param.PM_SOPTrigger_SOPReference(i) ^ 2
            Next
            For i As Integer = 0 To 2
                If Norm > 0 Then param.PM_SOPTrigger_SOPReference(i) /= CSng(Math.Sqrt(Norm))
            Next
            param.PM_SOPTrigger_SetReference = True
        End If
        If param.PM_SOPTrigger_SetReference Then
            param.PM_SOPTrigger_SetReference = False
            For i As Integer = 0 To 2
                param.GUI_ReferenceSOP(i) = CUShort(Math.Max(0, Math.Min(65535, Math.Round(param.PM_SOPTrigger_SOPReference(i) * 32768.0 + 32768.0))))
                Comm.WriteRegister(param.DevPM, CUShort(RegTriggerRefSOP_S1 + i), param.GUI_ReferenceSOP(i))
            Next
            param.PM_SOPTrigger_SetCurrSOP_Finish = True
        End If
        If param.PM_PowTrigger_Set_Current_Pow Then
            param.PM_PowTrigger_Set_Current_Pow = False
            Comm.ReadRegister(param.DevPM, RegCurrentPowerInuW, param.PM_PowTrigger_Power)
            param.PM_PowTrigger_Set_Current_Pow_Finish = True
        End If

        If param.Cal.ResetDarkCurrent Then
            param.Cal.ResetDarkCurrent = False
            ResetDarkCurrent(param)
            param.DevTest.EnableUI = True
        End If
        If param.Cal.SaveCalToFile Then
            param.Cal.SaveCalToFile = False
            SaveCalToFile(param)
            param.DevTest.EnableUI = True
        End If
        If param.Cal.LoadCalFromFile Then
            param.Cal.LoadCalFromFile = False
            LoadCalFromFile(param)
            param.DevTest.EnableUI = True
        End If
        If param.Cal.CopyCalFromFactory Then
            param.Cal.CopyCalFromFactory = False
            ' The factory matrix of the selected frequency as its registers hold it, scaled by 2^16.
            Dim Factory As New DenseMatrix(4, 4)
            Comm.ReadMatrix(param.DevPM, Factory, &H6E)
            SetUserCalMatrix(param, Factory, 16)
        End If
        If param.WriteCalToFlash Then
            param.WriteCalToFlash = False
            Comm.WriteRegister(param.DevPM, RegStoreToFlash, 1)
        End If
        If param.DevTest.ConfDUTDelay Then
            ' No BNC delay, as for a reference measurement; the EPS switches its table states with
            ' its trigger pulse, which starts the triggered recording.
            param.DevTest.ConfDUTDelay = False
            Comm.WriteRegister(param.DevPM, 739, 0)
            If IsConnected(param.DevEPS) Then Comm.WriteRegister(param.DevEPS, 226, 3)
        End If
    End Sub

    ''' <summary>Recording into the device memory, its status, and the memory transfers.</summary>
    Private Sub SyncRecording(ByRef param As WorkParameters)
        If param.RecPar.MeasActivate > 0 Then
            Dim Trigger As UShort = param.RecPar.MeasActivate
            param.RecPar.MeasActivate = 0
            Comm.WriteRegister(param.DevPM, 714, param.RecPar.DUS_threshold)
            Comm.WriteRegister(param.DevPM, 716, param.RecPar.DUS_MinATE)
            Comm.SetMemoryPowerLeftShift(param.DevPM, param.RecPar.MemoryPowerLeftShift)
            Comm.WriteRegister(param.DevPM, RegSetBlock, param.RecPar.MaxRearmBlocks)
            Comm.WriteRegister(param.DevPM, RegSDRAMTrigger, Trigger)
        End If
        If param.RecPar.MeasCancel Then
            param.RecPar.MeasCancel = False
            Comm.WriteRegister(param.DevPM, RegSDRAMTrigger, 0)
        End If

        Comm.ReadRegister(param.DevPM, RegSDRAMTrigger, param.SDRAMActive)
        Comm.ReadRegister(param.DevPM, RegCurBlock, param.CurBlock_New)
        ReadCurAddr(param)

        If param.OscLoadData Then
            param.OscLoadData = False
            Daten_laden_ts(param)
            param.OscLoadDataFinished = True
        End If
        If param.CancelTransfer Then
            ' "Stop Saving" drops the save still pending, also one whose transfer ran meanwhile.
            param.CancelTransfer = False
            param.OscLoadData = False
            param.CurrentMemoryParameters.OscSaveData = False
            param.CurrentMemoryParameters.OscSaveDataIndexFile = False
        End If
        If param.CurrentMemoryParameters.OscSaveData Then
            param.CurrentMemoryParameters.OscSaveData = False
            SaveData_BGW(param.CurrentMemoryParameters)
            param.CurrentMemoryParameters.LastSavedIndex = param.CurrentMemoryParameters.DataMaxIndex
            param.FilesSaved += 1
        End If
        If param.CurrentMemoryParameters.OscSaveDataIndexFile Then
            ' One line a saved block: its number, its recording time (UTC) and its data file.
            Dim fp As FileParams = param.CurrentMemoryParameters
            fp.OscSaveDataIndexFile = False
            IO.File.AppendAllText(fp.OscSaveDataIndexFileFilename, param.FilesSaved & vbTab & New DateTime(CLng(fp.TimeStampRef_10ns \ 10UL), DateTimeKind.Utc).ToString("yyyy-MM-dd HH:mm:ss.fff") & vbTab & fp.OscSaveFilename & vbCrLf)
        End If
        If param.OscLoadSweepData Then
            param.OscLoadSweepData = False
            Daten_laden_ts(param)
            param.OscLoadSweepDataFinished = True
        End If
        If param.OscLoadSweepDataTriggered Then
            Daten_laden_ts(param)
            param.OscLoadSweepDataTriggered = False
            param.OscLoadSweepDataTriggeredFinished = True
        End If
    End Sub

    Private Sub ReadCurAddr(ByRef param As WorkParameters)
        Comm.ReadRegister(param.DevPM, RegSDRAMCurrAddr, DummyUShort)
        param.PM_CurAddr = DummyUShort
        Comm.ReadRegister(param.DevPM, RegSDRAMCurrAddr + 1, DummyUShort)
        param.PM_CurAddr += CUInt(DummyUShort) << 16
    End Sub

    ''' <summary>
    ''' The measurement sequences with the EPS: each ends with its Finished flag when it
    ''' succeeded and was not cancelled, and gives the screens back (EnableUI) either way.
    ''' </summary>
    Private Sub SyncMeasurements(ByRef param As WorkParameters)
        If param.DevTest.GenerateTable Then
            param.DevTest.GenerateTable = False
            If MeasMuellerBGW(True, False, 1, True, param, False, 0, 0, False) >= 0 And Not BGW.CancellationPending Then param.DevTest.GenerateTableFinished = True
            param.DevTest.EnableUI = True
        End If
        If param.DevTest.MeasREF Then
            param.DevTest.MeasREF = False
            If MeasMuellerBGW(False, False, 1, True, param, True, 0, 0, False) >= 0 And Not BGW.CancellationPending Then param.DevTest.MeasREFFinished = True
            param.DevTest.EnableUI = True
        End If
        If param.DevTest.MeasDUT Then
            param.DevTest.MeasDUT = False
            If MeasMuellerBGW(False, True, 1, True, param, True, 0, 0, False) >= 0 And Not BGW.CancellationPending Then param.DevTest.MeasDUTFinished = True
            param.DevTest.EnableUI = True
        End If
        If param.DevTest.StopTable Then
            param.DevTest.StopTable = False
            ' Back to the EPS's own fixed voltages, as the optimization does before it (Form1.EpsTable.vb).
            Comm.WriteRegister(param.DevEPS, 229, 0)
        End If
        If param.DevTest.MeasExtinction Then
            param.DevTest.MeasExtinction = False
            If PDL_Extinction_messen(param) > 0 Then param.DevTest.MeasExtinctionFinished = True
            param.DevTest.EnableUI = True
        End If
    End Sub

    ''' <summary>
    ''' The PMD sweeps (SweepLU1000 window): with the LU, or with a laser that the user steps, with
    ''' blanking between its channels or with a step trigger. Each ends with its Finished flag when
    ''' it was not cancelled, and gives the screens back.
    ''' </summary>
    Private Sub SyncSweeps(ByRef param As WorkParameters)
        If param.DevTest.SweepLU1000Start Then
            param.DevTest.SweepLU1000Start = False
            If IsConnected(param.DevLU) Then
                SweepLU1000Func(param)
                If Not BGW.CancellationPending Then param.DevTest.SweepLU1000Finished = True
            End If
            param.DevTest.EnableUI = True
        End If
        If param.DevTest.SweepExtLaserStartTriggered Then
            param.DevTest.SweepExtLaserStartTriggered = False
            If RecordExtSweep(param, CUInt((param.DevTest.NumStatesInTable + 1) * param.DevTest.mFreqList.Count), False) Then param.DevTest.SweepExtLaserTriggeredFinished = True
            param.DevTest.EnableUI = True
        End If
        If param.DevTest.SweepExtLaserStart Then
            param.DevTest.SweepExtLaserStart = False
            If RecordExtSweep(param, CUInt(2 ^ param.GUI_Memory_Exponent), True) Then param.DevTest.SweepExtLaserFinished = True
            param.DevTest.EnableUI = True
        End If
        If param.DevTest.SweepExtLaserStartCalibration Then
            param.DevTest.SweepExtLaserStartCalibration = False
            If RecordExtSweep(param, CUInt(2 ^ param.GUI_Memory_Exponent), True) AndAlso CalibrateExtSweep(param) Then param.DevTest.SweepExtLaserCalibrationFinished = True
            param.DevTest.EnableUI = True
        End If
    End Sub

    ''' <summary>
    ''' Records Samples samples from memory address 0 while the EPS runs its table, started as
    ''' EPS_MeasTable starts a table measurement (608/593, 584 with the trigger input). Pulse: the
    ''' EPS's own pulse (226 = 3) starts the table, which then runs on ("continuous waiting", 218),
    ''' together with the recording; else each step trigger of the user's laser starts one run.
    ''' Ends when 584 bit 0 clears, or on Cancel, and leaves the EPS in its default (226 = 2).
    ''' </summary>
    Private Function RecordExtSweep(ByRef param As WorkParameters, ByVal Samples As UInteger, ByVal Pulse As Boolean) As Boolean
        BGW.ReportProgress(0, "Recording sweep...")
        Comm.WriteRegister(param.DevEPS, 226, 2)
        Comm.WriteRegister(param.DevPM, 608, CUShort(Samples And &HFFFFUI))
        Comm.WriteRegister(param.DevPM, 593, CUShort(Samples >> 16))
        Comm.WriteRegister(param.DevPM, 615, 0)
        Comm.WriteRegister(param.DevPM, RegSDRAMTrigger, 33)
        If Pulse Then Comm.WriteRegister(param.DevEPS, 226, 3)
        Do
            Thread.Sleep(10)
            Comm.ReadRegister(param.DevPM, RegSDRAMTrigger, DummyUShort)
        Loop While (DummyUShort And 1US) = 1 And Not BGW.CancellationPending
        If BGW.CancellationPending Then Comm.WriteRegister(param.DevPM, RegSDRAMTrigger, 0)
        Comm.WriteRegister(param.DevEPS, 226, 2)
        ReadCurAddr(param)
        Return Not BGW.CancellationPending
    End Function

    ''' <summary>
    ''' Sweep calibration: the recording, loaded as Daten_laden_ts loads it; for each channel the
    ''' Stokes vectors recorded between its edges give its PDL and DOP correction.
    ''' </summary>
    Private Function CalibrateExtSweep(ByRef param As WorkParameters) As Boolean
        param.OscLoadStartAddr = 0
        param.OscLoadStopAddr = param.PM_CurAddr - 1
        param.OscLoadDataAppend = False
        Daten_laden_ts(param)
        Dim rising_edge As New List(Of Integer)
        Dim falling_edge As New List(Of Integer)
        If Not FindSweepChannels(rising_edge, falling_edge) Then Return False
        Dim fp As FileParams = param.CurrentMemoryParameters
        param.DevTest.CalPDL_PDLDkoppList.Clear()
        param.DevTest.CalPDL_DEPkoppList.Clear()
        For Channel As Integer = 0 To falling_edge.Count - 1
            ' Power, and the Stokes parameters normalized to it (offset binary, 32768 = 0).
            Dim Sout0 As New List(Of DenseVector)
            For i As Integer = falling_edge(Channel) To rising_edge(Channel) - 1
                Dim P As Double = fp.Data1(i)
                Sout0.Add(New DenseVector({P, P * (fp.Data2(i) / 32768.0 - 1), P * (fp.Data3(i) / 32768.0 - 1), P * (fp.Data4(i) / 32768.0 - 1)}))
            Next
            Dim PDLDkopp As DenseMatrix = Nothing
            Dim DEPkopp As DenseMatrix = Nothing
            If MatrixAlgorithms.PDL0korr_measure_eval_n72_vect(Sout0, PDLDkopp, DEPkopp) <> 1 Then Return False
            param.DevTest.CalPDL_PDLDkoppList.Add(PDLDkopp)
            param.DevTest.CalPDL_DEPkoppList.Add(DEPkopp)
        Next
        param.DevTest.CalTempDegrees = param.PM_CurrentTemperature
        param.DevTest.CalFreqTHz = param.GUI_FreqSel / 100.0
        Return True
    End Function

    ''' <summary>
    ''' The LU's registers that the code names nowhere else, chosen beside those it names: its
    ''' identity text (0x44-0x53) and each laser's channel register (laser n × 128 + 48).
    ''' </summary>
    Private Const RegLuFirmware As UShort = &H34        ' BCD; 16 below the identity text, as on the polarimeter (640, 656)
    Private Const RegLuNoOfLasers As UShort = &H35
    Private Const LuLaserBlock As UShort = 128
    Private Const LuMinFrequency As UShort = 49         ' THz × 100, as the polarimeter's 581
    Private Const LuMaxFrequency As UShort = 50
    Private Const LuStartFrequency As UShort = 51
    Private Const LuGridSpacing As UShort = 52          ' 0.1 GHz units

    ''' <summary>The LU's firmware, its lasers and each laser's frequency range and grid.</summary>
    Private Sub LU_INIT(ByRef param As WorkParameters)
        Comm.ReadRegister(param.DevLU, RegLuFirmware, param.LU_FirmwareBCD)
        Comm.ReadRegister(param.DevLU, RegLuNoOfLasers, param.LU_NoOfLasers)
        For i As Integer = 0 To param.LU_NoOfLasers - 1
            Dim Block As UShort = CUShort((i + 1) * LuLaserBlock)
            Comm.ReadRegister(param.DevLU, Block + LuMinFrequency, DummyUShort)
            param.LU_MinFrequency(i) = DummyUShort / 100.0F
            Comm.ReadRegister(param.DevLU, Block + LuMaxFrequency, DummyUShort)
            param.LU_MaxFrequency(i) = DummyUShort / 100.0F
            Comm.ReadRegister(param.DevLU, Block + LuStartFrequency, DummyUShort)
            param.LU_StartFrequency(i) = DummyUShort / 100.0F
            Comm.ReadRegister(param.DevLU, Block + LuGridSpacing, param.LU_CurrentGridSpacing(i))
        Next
    End Sub

    ''' <summary>
    ''' DOP/PDL recalibration ("Cal. INPUT" / "Cal. DUT"): one Stokes vector in µW is taken each pass
    ''' while the fiber is moved, for 15 s from PDLCalStartDate. RandomizationForm then shows the
    ''' coverage: Continue (Yes) takes 15 s more, Restart (No) starts again, Accept (OK) evaluates the
    ''' vectors into the PDL and/or DOP correction that the check boxes chose, Cancel keeps the old one.
    ''' </summary>
    Private Sub SyncCalPDL(ByRef param As WorkParameters)
        If param.DevTest.CalPDL Or param.DevTest.CalPDL_isDUT Then
            param.DevTest.CalPDL = False
            param.DevTest.CalPDL_isDUT = False
            param.DevTest.CalPDL_cancel = False
            param.DevTest.CalPDL_Sout0 = New List(Of DenseVector)
            PDLCalStartDate = Now
            param.DevTest.CalPDL_active = True
        End If
        If Not param.DevTest.CalPDL_active Then Return

        param.DevTest.CalPDL_Sout0.Add(DirectCast(getStokes_uW(param.DevPM), DenseVector))
        Dim Seconds As Double = (Now - PDLCalStartDate).TotalSeconds
        BGW.ReportProgress(CInt(Seconds / 15 * 100), "Calibrating: " & param.DevTest.CalPDL_Sout0.Count & " SOPs measured...")
        Dim Choice As DialogResult = DialogResult.Cancel
        If Seconds < 15 And Not param.DevTest.CalPDL_cancel Then Return
        If Not param.DevTest.CalPDL_cancel Then Choice = CType(Invoke(New Func(Of List(Of DenseVector), DialogResult)(AddressOf AskRandomization), param.DevTest.CalPDL_Sout0), DialogResult)

        If Choice = DialogResult.No Then param.DevTest.CalPDL_Sout0.Clear()
        If Choice = DialogResult.No Or Choice = DialogResult.Yes Then
            PDLCalStartDate = Now
            Return
        End If
        param.DevTest.CalPDL_active = False
        Dim PDLDkopp As DenseMatrix = Nothing
        Dim DEPkopp As DenseMatrix = Nothing
        If Choice = DialogResult.OK AndAlso MatrixAlgorithms.PDL0korr_measure_eval_n72_vect(param.DevTest.CalPDL_Sout0, PDLDkopp, DEPkopp) = 1 Then
            If param.DevTest.CalPDL_PDL Then param.DevTest.CalPDL_PDLDkopp = PDLDkopp
            If param.DevTest.CalPDL_DOP Then param.DevTest.CalPDL_DEPkopp = DEPkopp
            param.DevTest.CalTempDegrees = param.PM_CurrentTemperature
            param.DevTest.CalFreqTHz = param.GUI_FreqSel / 100.0
        End If
        param.DevTest.EnableUI = True
    End Sub

    Private Function AskRandomization(Sout0 As List(Of DenseVector)) As DialogResult
        RandomizationForm.LabelRandomization.Text = "Achieved Randomization : " & MatrixAlgorithms.getRandomization(Sout0).ToString("0.00")
        RandomizationForm.LabelMatrices.Text = "Measured Matrices : " & Sout0.Count
        Return RandomizationForm.ShowDialog(Me)
    End Function

End Class
