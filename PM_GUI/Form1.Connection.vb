' Holds the device connection state and register-level setup for a measurement instrument that is
' reached through the single PM_COM object Comm. PM_INIT reads identity, options and settings from
' numbered registers into a WorkParameters object, and gates several blocks on firmware version.
' It mostly copies each value into matching PM_ and GUI_ fields so both start equal, and writes
' back a few defaults plus a fixed-point copy of Gmat. SetUserCalMatrix loads a 4x4 matrix and
' shift into registers from 560 upward, then switches external calibration on. CheckRefresh,
' CheckDisconnect and CheckConnect each clear a request flag in DeviceParams before acting, so
' repeated calls handle one request only once.
Imports System.Threading.Monitor
Imports System.ComponentModel
Imports System.Windows.Forms.DataVisualization.Charting
Imports FTD2XX_NET
Imports MathNet.Numerics.LinearAlgebra

Partial Public Class Form1
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Every register read and write in this file goes through this one Comm object.
    ''' </summary>
    Private Comm As New PM_COM

    '----- measurement variables --------
    Private PDLCalCounter As Integer = 0

    Private SwitchState As UShort = 0
    Private TableState As UShort = 0


    Private SoftwareVersion As String = "2.0.5.1"
    ''' <summary>
    ''' Built once when the form is created, so it holds the SoftwareVersion value at that moment.
    ''' Chr(13) puts each part on its own line.
    ''' </summary>
    Private AboutString As String = "Privaren PM_GUI" & Chr(13) &
        "Software Version " & SoftwareVersion & "." & Chr(13)

    '----- global variables --------

    Private WithEvents BGW As BackgroundWorker = New BackgroundWorker() With {.WorkerReportsProgress = True, .WorkerSupportsCancellation = True}

    Private DUS_ME As Integer = 25
    Private DUS_ME_Fixed As Boolean = True
    Private USER_ME As Integer = 10

    Private RecordingIsCancelled As Boolean = False 'was recording canceled from outside?

    Public GUI_Initialize_Active As Boolean = True

    Private SupportsPowerEvents As Boolean = False
    Private SupportsPowerTransients As Boolean = False
    Public SupportsTimestampCorrection As Boolean = False

    Private NumericFanHysteresis_BlockEvents As Boolean = False

    Public FileIO As PM_FileIO = New PM_FileIO()

    Private NextAutoTransferBlock As Integer = 0
    Private NextAutoTransferAddr As Integer = 0

    Private Data_AutoSave As Boolean = False

    Private RegTransferActive As Boolean = False

    Private MeasMuellerActive As Boolean = False

    Private UpdateActive As Boolean = False
    Private FlexibleBNCDelay As Boolean = False

    Private ComboBoxNormalization_Protect As Boolean = False

    Public System_Filename As String = ""
    Private System_Filename_Subpath_Counter As Integer = 0
    Private FileOverwrite As Boolean = False

    ''' <summary>
    ''' VB upper bounds are inclusive, so this is 4096 x 1024 Int16 values, about 8 MB allocated
    ''' with the form.
    ''' </summary>
    Private PersistenceMemory(4095, 1023) As Int16

    Private RT_Rate As Integer = 50000
    Private RT_Rate_soll As Single = 50000

    Private LOGFILE_NAME_BODY As String = "pm_gui_log"
    Private LOGFILE_NAME_EXT As String = "txt"

    Public LOGFILE_FULLPATHNAME As String = "pm_gui_log.txt"

    '----- status.PoincObjectSize --------


    Private PoincObjectSize As Integer = 0

    ''' <summary>
    ''' Upper bound 2 gives three elements, indices 0 to 2.
    ''' </summary>
    Private StartStokes(2) As Single
    Private StopStokes(2) As Single
    Private PoincObjectSizeRad As Single = 0.0

    Private TimeLastAutoClear As DateTime = Now

    '----- QuickTest -------
    Public SphereLoadFile As Boolean = False
    Private SphereFilledByMemory As Boolean = False
    Private SphereFilledByMemoryFullDepth As Boolean = False
    Private SphereFilledByMemoryFullDepthCounter As Double = 0
    Private SphereFillCounter As Integer = 0


    ''' <summary>
    ''' 1000 rows of 4 values each, since both upper bounds are inclusive.
    ''' </summary>
    Private StokesMemory(999, 3) As Single
    Private StokesMemoryCounter As Integer = 0
    Private StokesMemoryFull As Boolean = False

    Private StokesVect As New MathNet.Numerics.LinearAlgebra.Single.DenseVector(3)

    ''' <summary>
    ''' The default of 10 equals the lower bound that PM_INIT clamps the device memory exponent to.
    ''' </summary>
    Private FileMemoryExponent As Integer = 10

    Private HDDSpaceLeft As Integer = 1

    Private Measurement_saved As Boolean = False

    Private DUS_Active_SaveLast As Boolean = False
    Private DUS_LastNow As DateTime = Now

    Private Transfer_NextAddr As ULong = 0

    Public OscilloscopeIsShown As Boolean = False

    Public StatusString As String = "Idle."
    Public DebugString As String = ""

    Public LU_Refresh_int As Boolean = False

    Private GUI_MeasActivate As Boolean = False

    Public GUI_DispTimeAsUTC As Boolean = True

    Public WP As New WorkParameters

    Public Sub New()
        InitializeComponent()
    End Sub

    Private Sub AddToDebugFile(ByVal LogString As String)
    End Sub

    ''' <summary>
    ''' Layout is column-major: register = 560 + Col*4 + Row. Element (Row 2, Col 1) goes to 566,
    ''' and the 16 cells fill 560 to 575. The external-calibration enable is written only after all
    ''' 17 registers are set.
    ''' </summary>
    Public Sub SetUserCalMatrix(ByRef param As WorkParameters, ByRef MMinv_user As MathNet.Numerics.LinearAlgebra.Double.DenseMatrix, ByVal MMinv_shift As UShort)
        Dim BaseAddr As Integer = 560
        For Col As Integer = 0 To 3
            For Row As Integer = 0 To 3
                ' Adds 32768 so a signed value fits a UShort, e.g. -100 becomes 32668. CUShort
                ' rounds to nearest and throws OverflowException outside 0 to 65535.
                Dim RegValue As UShort = CUShort(MMinv_user(Row, Col) + 32768.0)
                Dim RegAddr As UShort = CUShort(BaseAddr + Col * 4 + Row)
                Comm.WriteRegister(param.DevPM, RegAddr, RegValue)
            Next
        Next
        ' The shift goes to 576, directly after the last matrix cell.
        Comm.WriteRegister(param.DevPM, CUShort(BaseAddr + 16), MMinv_shift)
        Comm.WriteRegister(param.DevPM, RegUseExtCal, 1)
    End Sub

    ''' <summary>
    ''' Fields are read or written in sequence on param.DevPM. Several blocks run only above a
    ''' firmware threshold, and fields in a skipped block keep their earlier values.
    ''' </summary>
    Private Sub PM_INIT(ByRef param As WorkParameters)
        Comm.WriteRegister(param.DevPM, 512, 0)
        Comm.WriteRegister(param.DevPM, 719, 1)
        Dim ModuleName As String = ""
        Dim RegValue As UShort, Value As UShort
        Dim CalMatrix As MathNet.Numerics.LinearAlgebra.Single.DenseMatrix
        Dim GmatInt() As Integer
        Dim FrBuffer() As Byte
        ' Walks registers 671 down to 656, each holding two characters. Inserting low then high
        ' byte at the front yields the text in ascending register order with the high byte first,
        ' at most 32 characters.
        For CharIdx As UShort = 0 To 15
            Comm.ReadRegister(param.DevPM, CUShort(671 - CharIdx), RegValue)
            ModuleName = ModuleName.Insert(0, Chr(RegValue And 255))
            ModuleName = ModuleName.Insert(0, Chr((RegValue >> 8) And 255))
        Next
        ' The one-element Char array trims only trailing spaces; other padding characters stay in
        ' the name.
        ModuleName = ModuleName.TrimEnd(CType(" ", Char()))
        param.ModuleType = ModuleName
        Comm.ReadRegister(param.DevPM, RegModuleSerial, param.SerialNumber)
        Comm.ReadRegister(param.DevPM, 557, DummyUShort)
        ' Only bit 0 of register 557 is kept.
        param.S3Inv = CUShort(DummyUShort Mod 2)
        Comm.ReadRegister(param.DevPM, RegFirmWare, param.FirmwareVersion)
        Comm.ReadRegister(param.DevPM, 614, Value)
        ' Only the low nibble is compared, so upper bits of register 614 are ignored.
        If (Value And 15) = 1 Then
            param.ModDemodOption = True
        Else
            param.ModDemodOption = False
        End If
        param.DualRangeOption = False
        If param.FirmwareVersion >= 4163.0 Then
            Comm.ReadRegister(param.DevPM, 709, Value)
            ' Dual range is reported only for a value of 1 to 511; 0 and 512 or more leave it
            ' False.
            If Value > 0 And Value < 512 Then
                param.DualRangeOption = True
            End If
        End If
        If param.FirmwareVersion >= 4161.0 Then
            param.PowerExtraATE = True
            Comm.ReadRegister(param.DevPM, 704, Value)
            ' Clamped to at most 31 before being copied into both the device and GUI fields.
            Value = CUShort(Math.Min(31, CInt(Value)))
            param.PM_PowerExtraATE = Value
            param.GUI_PowerExtraATE = Value
        Else
            param.PowerExtraATE = False
        End If
        Dim HistReg As UShort
        If param.FirmwareVersion >= 4114.0 Then
            Comm.ReadRegister(param.DevPM, 748, HistReg)
            ' Bits 0 to 5 hold tau minus 1 and the bits above hold the clock divider. For example,
            ' 325 gives tau 325 mod 64 + 1 = 6 and divider 325 >> 6 = 5.
            param.HistTau = CInt(HistReg Mod 64.0 + 1.0)
            param.HistClkDiv = HistReg >> 6
            param.HistVexp = 3
            Comm.WriteRegister(param.DevPM, 746, param.HistVexp)
        End If
        Dim PowHistReg As UShort
        If param.FirmwareVersion >= 4117.0 Then
            Comm.ReadRegister(param.DevPM, 750, PowHistReg)
            param.PowHistTau = CInt(PowHistReg Mod 64.0 + 1.0)
            param.PowHistClkDiv = PowHistReg >> 6
            param.PowHistSr = 0
            param.PowHistSel = 0
            ' Sel occupies the low three bits and Sr sits above them; with both reset to 0 the
            ' register is written as 0.
            Comm.WriteRegister(param.DevPM, 749, CUShort(param.PowHistSr * 8.0 + param.PowHistSel))
        End If
        Comm.GetNonNormPowerRef(param.DevPM, param.PowerReference)
        Comm.GetMemoryPowerLeftShift(param.DevPM, param.RecPar.MemoryPowerLeftShift)
        Comm.WriteRegister(param.DevPM, 713, param.PM_PreTriggerRatio)
        If param.FirmwareVersion >= 4177.0 Then
            Comm.ReadRegister(param.DevPM, RegPowTransFact, Value)
            ' Bit 15 is the enable and bits 0 to 14 are the factor. For example, 32784 gives
            ' enable 1 and factor 16.
            If (Value And 32768) > 0 Then
                param.PM_PowTransEn = 1
            Else
                param.PM_PowTransEn = 0
            End If
            param.PM_PowTransFact = CUShort(Value And 32767)
        End If
        ' These flags are only ever set True here. A connection that is not USB3 keeps whatever
        ' value the flag already had.
        If param.FirmwareVersion >= 4224.0 And param.DevPM.IsConnectedByUSB3 Then
            param.DevPM.SupportsStream = True
        End If
        If param.FirmwareVersion >= 4352.0 And param.DevPM.IsConnectedByUSB3 Then
            param.DevPM.SupportsFrStream = True
        End If
        If param.FirmwareVersion >= 4352.0 Then
            Comm.ReadRegister(param.DevPM, 725, Value)
            ' Read-modify-write sets bit 0 of register 725 and keeps its other bits.
            Comm.WriteRegister(param.DevPM, 725, CUShort(Value Or 1))
        End If
        Comm.ReadRegister(param.DevPM, RegMaxPower, param.DevMaxPower)
        Comm.ReadRegister(param.DevPM, 709, Value)
        ' If all nine low bits of 709 are set, mode 0 is chosen. Otherwise register 712 decides: 2
        ' gives mode 2, and 201 to 299 gives mode 1. Any other value leaves SensitiveModeNum
        ' unchanged.
        If (Value And 511) = 511 Then
            param.SensitiveModeNum = 0
        Else
            Comm.ReadRegister(param.DevPM, 712, Value)
            If Value = 2 Then
                param.SensitiveModeNum = 2
            ElseIf Value > 200 And Value < 300 Then
                param.SensitiveModeNum = 1
            End If
        End If
        param.SensitiveModeEn = Comm.getsensmode(param.DevPM)
        Comm.ReadRegister(param.DevPM, RegMemoryExponent, Value)
        ' The low byte is clamped to 10..27 and the high byte to 26..27. For example, 6684 (high
        ' 26, low 28) gives a GUI exponent of 27 and a maximum of 26.
        param.GUI_Memory_Exponent = CUShort(Math.Max(10, Math.Min(27, Value And 255)))
        param.PM_Memory_Exponent = param.GUI_Memory_Exponent
        param.PM_Max_Memory_Exponent = CUShort(Math.Max(26, Math.Min(27, CInt(Value >> 8))))
        Comm.GetNormalization(param.DevPM, Value)
        Value = CUShort(Value Mod 4)
        ' Mod 4 then Min 2 maps the raw values 0, 1, 2, 3 to 0, 1, 2, 2.
        param.PM_Normierung = CUShort(Math.Min(2, CInt(Value)))
        param.GUI_Normierung = param.PM_Normierung
        Comm.ReadRegister(param.DevPM, RegSdramPowerDop, Value)
        ' Takes bit 1 of the register.
        param.LastMeasStokesDOP = CUShort(Math.Floor(Value / 2.0) Mod 2.0)
        param.MeasStokesDOP = param.LastMeasStokesDOP
        Comm.ReadRegister(param.DevPM, RegGateTrigIntExt, param.TrigStatus)
        Comm.ReadRegister(param.DevPM, 739, Value)
        ' The value 65535 leaves both BNC delay fields untouched. Otherwise bits 0 to 8 give tau,
        ' and bits 9 to 12 give the clock exponent (Mod 8192 keeps bits 0 to 12, then >> 9).
        If Value < 65535 Then
            param.RecPar.BNCDelayTau = CUShort(Value Mod 512.0)
            param.RecPar.BNCDelayClkExp = CUShort(CInt(Value Mod 8192.0) >> 9)
        End If
        Comm.ReadRegister(param.DevPM, RegTriggerThreshold, param.PM_SOPTrigger_Threshold)
        Comm.ReadRegister(param.DevPM, RegTriggerRefSopDelayed, Value)
        ' Bit 0 is the internal-reference flag, bits 1 to 6 are tau minus 1, and bits 7 to 10 are
        ' the clock exponent.
        param.GUI_Reference_Use_Intern = CUShort(Value Mod 2)
        param.GUI_Reference_Intern_Tau = CUShort((Value >> 1) Mod 64.0 + 1.0)
        param.GUI_Reference_Intern_ClkExp = CUShort((Value >> 7) Mod 16.0)
        Comm.ReadRegister(param.DevPM, RegTriggerRefSOP_S1, param.GUI_ReferenceSOP(0))
        Comm.ReadRegister(param.DevPM, 600, param.GUI_ReferenceSOP(1))
        Comm.ReadRegister(param.DevPM, 601, param.GUI_ReferenceSOP(2))
        Comm.ReadRegister(param.DevPM, RegPowTriggerRef, param.PowerRef)
        Comm.ReadRegister(param.DevPM, RegPowTriggerThres, param.PowerThresh)
        Comm.ReadRegister(param.DevPM, 578, DummyUShort)
        ' Two bands are reported only when bits 8 and 9 equal 1; the band selection then comes
        ' from bits 0 and 1.
        If ((DummyUShort >> 8) And 3) = 1 Then
            param.BandsAvailable = 2
            param.GUI_BandSel = CUShort(DummyUShort And 3)
        Else
            param.BandsAvailable = 1
            param.GUI_BandSel = 0
        End If
        param.PM_BandSel = param.GUI_BandSel
        Comm.GetFrequency(param.DevPM, DummyUShort)
        param.GUI_FreqSel = DummyUShort
        param.PM_FreqSel = DummyUShort
        Comm.ReadRegister(param.DevPM, RegFanSetpoint, param.PM_FanSetpoint)
        param.GUI_FanSetpoint = param.PM_FanSetpoint
        Comm.ReadRegister(param.DevPM, RegHeatSetpoint, param.PM_HeatSetpoint)
        param.GUI_HeatSetpoint = param.PM_HeatSetpoint
        Comm.ReadRegister(param.DevPM, RegHeatEnable, param.PM_HeatEnable)
        param.GUI_HeatEnable = param.PM_HeatEnable
        Comm.ReadRegister(param.DevPM, RegATE, param.GUI_ATE)
        param.PM_ATE = param.GUI_ATE
        Comm.ReadRegister(param.DevPM, RegUseExtCal, param.PM_ExtCalibration)
        param.GUI_ExtCalibration = param.PM_ExtCalibration
        Comm.ReadRegister(param.DevPM, RegCurBlock, param.PM_CurBlock)
        Comm.ReadRegister(param.DevPM, RegSDRAMCurrAddr, DummyUShort)
        param.PM_CurAddr = DummyUShort
        Comm.ReadRegister(param.DevPM, 589, DummyUShort)
        ' Builds a 32-bit address from two 16-bit registers. A low word of 16 and a high word
        ' (589) of 2 give 2*65536 + 16 = 131088.
        param.PM_CurAddr += CUInt(DummyUShort) << 16
        Comm.WriteRegister(param.DevPM, 732, param.PM_AutoAverage)
        Comm.ReadRegister(param.DevPM, 611, DummyUShort)
        ' Bit 15 is the enable, bits 10 to 12 the strength and bits 0 to 9 the frequency.
        param.DeMod.ModulationEnable = DummyUShort >> 15
        param.DeMod.ModulationStrength = CUShort((DummyUShort >> 10) Mod 8)
        param.DeMod.ModulationFrequency = CUShort(DummyUShort Mod 1024)
        Comm.ReadRegister(param.DevPM, 610, param.DeMod.ModulationDelay)
        param.DeMod.UpdatValues_Finish = True
        CalMatrix = New MathNet.Numerics.LinearAlgebra.Single.DenseMatrix(3, 3)
        CalMatrix = param.Gmat
        GmatInt = New Integer(8) {}
        ' Gmat is converted to fixed point with 16384 per unit, and only the first row is negated.
        ' For example, a first-row 0.5 becomes -8192.
        GmatInt(0) = CInt(-Math.Round(CalMatrix(0, 0) * 16384.0))
        GmatInt(1) = CInt(-Math.Round(CalMatrix(0, 1) * 16384.0))
        GmatInt(2) = CInt(-Math.Round(CalMatrix(0, 2) * 16384.0))
        GmatInt(3) = CInt(CalMatrix(1, 0) * 16384.0)
        GmatInt(4) = CInt(CalMatrix(1, 1) * 16384.0)
        GmatInt(5) = CInt(CalMatrix(1, 2) * 16384.0)
        GmatInt(6) = CInt(CalMatrix(2, 0) * 16384.0)
        GmatInt(7) = CInt(CalMatrix(2, 1) * 16384.0)
        GmatInt(8) = CInt(CalMatrix(2, 2) * 16384.0)
        For Idx As Integer = 0 To 8
            ' Turns negatives into 16-bit two's complement so CUShort accepts them, e.g. -8192
            ' becomes 57344.
            If GmatInt(Idx) < 0 Then
                GmatInt(Idx) = 65536 + GmatInt(Idx)
            End If
        Next
        ' Registers take row 1 first (688 to 690), then the negated row 0 (691 to 693), then row 2
        ' (694 to 696).
        Comm.WriteRegister(param.DevPM, 688, CUShort(GmatInt(3)))
        Comm.WriteRegister(param.DevPM, 689, CUShort(GmatInt(4)))
        Comm.WriteRegister(param.DevPM, 690, CUShort(GmatInt(5)))
        Comm.WriteRegister(param.DevPM, 691, CUShort(GmatInt(0)))
        Comm.WriteRegister(param.DevPM, 692, CUShort(GmatInt(1)))
        Comm.WriteRegister(param.DevPM, 693, CUShort(GmatInt(2)))
        Comm.WriteRegister(param.DevPM, 694, CUShort(GmatInt(6)))
        Comm.WriteRegister(param.DevPM, 695, CUShort(GmatInt(7)))
        Comm.WriteRegister(param.DevPM, 696, CUShort(GmatInt(8)))
        Comm.WriteRegister(param.DevPM, 697, 768)
        Comm.ReadRegister(param.DevPM, RegSDRAMTrigger, param.SDRAMActive)
        ' Bit 2 marks cyclic recording and bit 8 marks DUS mode.
        If (param.SDRAMActive And 4) > 0 Then
            param.SDRAM_IsCyclic = True
        Else
            param.SDRAM_IsCyclic = False
        End If
        If (param.SDRAMActive And 256) > 0 Then
            param.SDRAM_IsDUS = True
        Else
            param.SDRAM_IsDUS = False
        End If
        Comm.ReadRegister(param.DevPM, 714, param.RecPar.DUS_threshold)
        Comm.ReadRegister(param.DevPM, 716, param.RecPar.DUS_MinATE)
        Comm.ReadRegister(param.DevPM, RegTriggerRefSOP_S1, Value)
        ' Maps the raw register value to about -1..1 through (v - 32768) / 32768, e.g. 49152 gives
        ' 0.5. These are the same three registers already read raw into GUI_ReferenceSOP.
        param.PM_SOPTrigger_SOPReference(0) = CSng((Value - 32768.0) / 32768.0)
        Comm.ReadRegister(param.DevPM, 600, Value)
        param.PM_SOPTrigger_SOPReference(1) = CSng((Value - 32768.0) / 32768.0)
        Comm.ReadRegister(param.DevPM, 601, Value)
        param.PM_SOPTrigger_SOPReference(2) = CSng((Value - 32768.0) / 32768.0)
        FrBuffer = New Byte(4095) {}
        ' The 4096-byte buffer is read from address 0, and only the call's return value is kept,
        ' as SpeedTestStatus.
        param.SpeedTestStatus = Comm.ReadRegisterFr(param.DevPM, 0, FrBuffer)
    End Sub

    Private Function CallbackReturningValueWithParam(ByVal val As Integer) As Boolean
        ' Ignores val and always returns True.
        Return True
    End Function

    ''' <summary>
    ''' BGW was created with WorkerReportsProgress True; without it ReportProgress throws
    ''' InvalidOperationException. DoEvents lets queued window messages run during the callback.
    ''' </summary>
    Private Function CallbackProgress(ByVal val As Integer) As Boolean
        BGW.ReportProgress(val, "0")
        Application.DoEvents()
        Return True
    End Function

    Private Sub CheckRefresh(ByRef LocalDev As DeviceParams, ByRef DevList As List(Of String))
        ' The flag is cleared before the list is rebuilt, and Refresh_Finished is set only after
        ' USB_CreateList returns.
        If LocalDev.Refresh Then
            LocalDev.Refresh = False
            Comm.USB_CreateList(DevList)
            LocalDev.Refresh_Finished = True
        End If
    End Sub

    Private Sub CheckDisconnect(ByRef LocalDev As DeviceParams)
        If LocalDev.Disconnect Then
            LocalDev.Disconnect = False
            ' If both USB and LAN flags are set, both disconnect routines run. Disconnect_Finished
            ' is set even when no transport was connected.
            If LocalDev.IsConnectedByUSB2 Or LocalDev.IsConnectedByUSB3 Then
                Comm.USB_Disconnect(LocalDev)
            End If
            If LocalDev.IsConnectedByTCP Or LocalDev.IsConnectedByUDP Then
                Comm.LAN_Disconnect(LocalDev)
            End If
            LocalDev.Disconnect_Finished = True
        End If
    End Sub

    Private Sub CheckConnect(ByRef LocalDev As DeviceParams)
        If LocalDev.Connect Then
            LocalDev.Connect = False
            ' USB success is a return of 0, while LAN success below is a positive return. Init is
            ' set only on success, and a USB and a LAN request can both be handled in one call,
            ' USB first.
            If Comm.USB_Connect(LocalDev, LocalDev.LastDeviceDescr) = 0 Then
                LocalDev.Init = True
            End If
        End If
        If LocalDev.ConnectLAN Then
            LocalDev.ConnectLAN = False
            If Comm.LAN_Connect(LocalDev) > 0 Then
                LocalDev.Init = True
            End If
        End If
    End Sub

End Class
