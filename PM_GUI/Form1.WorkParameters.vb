' Declares the plain data holders that Form1 and its background worker pass between them.
' WorkParameters gathers device, calibration, demodulation, recording, sweep, trigger and display
' settings together with status flags, and it owns RecordingParameters, DeviceTest, Calibration
' and ModulationDemodulation objects as fields created with New. None of these types has methods:
' each field is a public variable with an initializer or its type's default, so all behavior comes
' from the code that reads and writes them through a WorkParameters reference. Many requests are
' modelled as a trigger Boolean plus a matching Finished Boolean, both starting False. Option
' Strict Off permits implicit narrowing conversions and late binding in this file.
Option Strict Off
Option Explicit On
Imports FTD3XXWU_NET.FTD3XXNET
Imports FTD2XX_NET
Imports System.Windows.Forms.VisualStyles.VisualStyleElement
Imports System.Drawing.Imaging
Imports MathNet.Numerics
Imports MathNet.Numerics.LinearAlgebra
Imports MathNet.Numerics.LinearAlgebra.Double
Imports MathNet.Numerics.Statistics

Partial Public Class Form1
    Inherits System.Windows.Forms.Form

    Partial Public Class RecordingParameters
        ''' <summary>
        ''' Every counter, shift and threshold here starts at 0 and every flag at False, so a fresh
        ''' RecordingParameters carries no pending request until code sets a field.
        ''' </summary>
        Public BNCDelayTau As UShort = 0
        Public BNCDelayClkExp As UShort = 0
        Public MeasActivate As UShort = 0 '0 = disabled, else: outputs synchronization signal (until end of measurement, resolution 1µs)
        Public MeasCancel As Boolean = False
        Public NumberOfSamples As UShort = 0
        Public PowerThreshForSOPTRig As UShort = 0
        ''' <summary>
        ''' The shift exists once plain and once with a _DUT suffix, and each has its own Auto flag;
        ''' MemoryPowerLeftShift_changed is a separate Boolean, and because these are bare fields
        ''' without setters, writing a shift value does not set it.
        ''' </summary>
        Public MemoryPowerLeftShift As UShort = 0
        Public MemoryPowerLeftShift_DUT As UShort = 0
        Public MemoryPowerLeftShift_DUT_SensMode As Boolean = False
        Public MemoryPowerLeftShift_changed As Boolean = False
        Public MemoryPowerLeftShiftAuto As Boolean = False
        Public MemoryPowerLeftShiftAutoDUT As Boolean = False
        Public MaxRearmBlocks As UShort = 0
        Public GUI_SDRAM_IsActive As Boolean = False
        Public DUS_threshold As UShort = 0
        Public DUS_MinATE As UShort = 0
    End Class

    ''' <summary>
    ''' Start = 1 and Channels = 2 are the only nonzero defaults; Values starts at 0 and LimitRange
    ''' at False.
    ''' </summary>
    Public Class DeviceTestEvaluationParameters
        Public LimitRange As Boolean = False
        Public Start As Integer = 1
        Public Channels As Integer = 2
        Public Values As Integer = 0
    End Class

    Public Class DeviceTest
        Public ConfDUTDelay As Boolean = False
        Public StopTable As Boolean = False
        Public GenerateTable As Boolean = False
        Public GenerateTableFinished As Boolean = False
        Public MeasREF As Boolean = False
        Public MeasREFFinished As Boolean = False
        Public MeasDUT As Boolean = False
        Public MeasDUTFinished As Boolean = False
        Public CalPDL As Boolean = False
        Public CalPDL_isDUT As Boolean = False
        ''' <summary>
        ''' All five 4x4 matrix defaults in this class (CalPDL_PDLDkopp, CalPDL_DEPkopp, CalMMinv,
        ''' CalMMrot, CalDUTDUT1) are the identity, so a vector such as (1, 0.5, 0, 0) multiplied by
        ''' any of them comes back unchanged. Each field builds its own matrix through a separate
        ''' OfArray call, so changing one in place leaves the others as they are.
        ''' </summary>
        Public CalPDL_PDLDkopp As DenseMatrix = DenseMatrix.OfArray(New Double(,) {{1, 0, 0, 0}, {0, 1, 0, 0}, {0, 0, 1, 0}, {0, 0, 0, 1}})
        Public CalPDL_DEPkopp As DenseMatrix = DenseMatrix.OfArray(New Double(,) {{1, 0, 0, 0}, {0, 1, 0, 0}, {0, 0, 1, 0}, {0, 0, 0, 1}})
        ''' <summary>
        ''' These lists are created empty rather than left as Nothing, so Count is 0 and Add works
        ''' before any data arrives.
        ''' </summary>
        Public CalPDL_PDLDkoppList As New List(Of DenseMatrix)
        Public CalPDL_DEPkoppList As New List(Of DenseMatrix)
        Public CalPDL_PDL As Boolean = False
        Public CalPDL_DOP As Boolean = False
        Public CalPDL_active As Boolean = False
        Public CalPDL_cancel As Boolean = False
        ''' <summary>
        ''' Unlike the lists above, CalPDL_Sout0 has no New and is Nothing until a list is assigned,
        ''' so calling Add on it before then throws a NullReferenceException.
        ''' </summary>
        Public CalPDL_Sout0 As List(Of DenseVector)
        Public CalMMinv As DenseMatrix = DenseMatrix.OfArray(New Double(,) {{1, 0, 0, 0}, {0, 1, 0, 0}, {0, 0, 1, 0}, {0, 0, 0, 1}})
        Public CalMMinv_shift As UShort = 0
        Public CalMMrot As DenseMatrix = DenseMatrix.OfArray(New Double(,) {{1, 0, 0, 0}, {0, 1, 0, 0}, {0, 0, 1, 0}, {0, 0, 0, 1}})
        Public CalTempDegrees As Double = 0.0
        Public CalFreqTHz As Double = 0.0
        Public CalDUTDUT1 As DenseMatrix = DenseMatrix.OfArray(New Double(,) {{1, 0, 0, 0}, {0, 1, 0, 0}, {0, 0, 1, 0}, {0, 0, 0, 1}})
        Public PDL0korr2Usercal As Boolean = False
        ''' <summary>
        ''' The sweep flags come in three variants (plain, Triggered, Calibration), and each variant
        ''' has its own Activate, Start and Finished Boolean, giving nine independent flags that all
        ''' start False.
        ''' </summary>
        Public SweepLU1000SActivate As Boolean = False
        Public SweepExtLaserActivate As Boolean = False
        Public SweepExtLaserActivateTriggered As Boolean = False
        Public SweepExtLaserActivateCalibration As Boolean = False
        Public SweepExtLaserStart As Boolean = False
        Public SweepExtLaserStartTriggered As Boolean = False
        Public SweepExtLaserStartCalibration As Boolean = False
        Public SweepExtLaserFinished As Boolean = False
        Public SweepExtLaserTriggeredFinished As Boolean = False
        Public SweepExtLaserCalibrationFinished As Boolean = False
        ''' <summary>
        ''' SweepExtMMinv is Nothing until assigned, while SweepExtMMinvList below starts as an
        ''' empty list.
        ''' </summary>
        Public SweepExtMMinv As DenseMatrix
        Public SweepExtMMinvList As New List(Of DenseMatrix)
        Public SweepLU1000Start As Boolean = False
        Public SweepLU1000Finished As Boolean = False
        Public SweepIsDUT As Boolean = False
        Public SweepAutoSwitch As Boolean = False
        Public SweepLaserNr As UShort = 0
        ''' <summary>
        ''' FirstChannel, LastChannel and ChannelStep all start at 0 because the first two have no
        ''' initializer.
        ''' </summary>
        Public FirstChannel As Integer
        Public LastChannel As Integer
        Public ChannelStep As Integer = 0
        Public PauseTime_ms As Integer = 0
        Public MeasExtinction As Boolean = False
        Public MeasExtinctionFinished As Boolean = False
        Public ExtinctionStep1 As Integer = 200
        Public ExtinctionStep2 As Integer = 50
        Public ExtinctionATE1 As Integer = 17
        Public ExtinctionATE2 As Integer = 19
        Public MinIntDac As Double
        Public MaxIntDac As Double
        Public CurIntDac As Double
        ''' <summary>
        ''' The default of 14 equals the cubediamond constant at the end of this file.
        ''' </summary>
        Public NumStatesInTable As Integer = 14
        ''' <summary>
        ''' The _40ns suffix matches the units of the DWELLTIME_ constants below, where 256 units
        ''' make 10,240 ns. DwellTimeIndex is a separate field, and nothing here keeps the two in
        ''' step.
        ''' </summary>
        Public DwellTime_40ns As Integer = 0
        Public DwellTimeIndex As Integer = 0
        Public SyncBNC As Boolean = True
        Public SetNormAfterRefMeas As Boolean = True
        ''' <summary>
        ''' These matrices, pRef, DoutNull and the DenseVector _total fields have no initializer and
        ''' are Nothing until assigned; the Double _total fields start at 0.
        ''' </summary>
        Public mSin_soll As DenseMatrix
        Public mVolt As DenseMatrix
        Public mVolt_sync As DenseMatrix
        Public pRef As Double()   'initial reference data
        Public mSoutRef As DenseMatrix  'Stoke array of all channels
        Public mSoutDUT As DenseMatrix  'Stoke array of all channels
        Public mMueller As DenseMatrix
        ''' <summary>
        ''' The result lists start empty, and each DeviceTest instance gets its own set.
        ''' </summary>
        Public mRefArr As New List(Of DenseMatrix)
        Public mDutArr As New List(Of DenseMatrix)
        Public mMuellerList As New List(Of DenseMatrix)
        Public mMuellerJonesRefList As New List(Of DenseMatrix)
        Public mFreqList As New List(Of Double)
        Public mDGD As New List(Of Double)
        Public mDGD_total As Double
        Public mPSP As New List(Of DenseVector)
        Public mPSP_total As DenseVector
        Public mPMDvec As New List(Of DenseVector)
        Public mPMDvec_total As DenseVector
        Public mhigher_order_PMD As New List(Of Double)
        Public mhigher_order_PMD_total As Double
        ''' <summary>
        ''' Each DeviceTest creates its own evaluation-parameter object, so changes to Eval apply
        ''' only to that test.
        ''' </summary>
        Public Eval As New DeviceTestEvaluationParameters
        Public DoutNull As DenseMatrix
        Public EPSSpeedTable As Boolean = False
        Public EnableUI As Boolean = False
    End Class

    Public Class Calibration
        ''' <summary>
        ''' Each request is a separate Boolean starting False, so several can be set at once;
        ''' nothing in this class orders or excludes them.
        ''' </summary>
        Public ResetDarkCurrent As Boolean = False
        Public CopyCalFromFactory As Boolean = False
        Public SaveCalToFile As Boolean = False
        Public LoadCalFromFile As Boolean = False
        Public CalFileName As String = ""
    End Class

    ''' <summary>
    ''' Stored as a Byte, so a value outside the four named members still fits the field;
    ''' WorkParameters.SensitiveModeEn starts at OFF.
    ''' </summary>
    Public Enum SensModeEN As Byte
        OFF = 0
        ON_mode1 = 1
        ON_mode2 = 2
        AUTO = 3
    End Enum

    Public Class ModulationDemodulation
        ''' <summary>
        ''' UpdateValues and UpdatValues_Finish form a request/finished pair, while ModDepth_Update
        ''' is a separate flag for ModDepth. The four UShort settings have no initializer and start
        ''' at 0.
        ''' </summary>
        Public UpdateValues As Boolean = False
        Public UpdatValues_Finish As Boolean = False
        Public ModulationStrength As UShort
        Public ModulationFrequency As UShort
        Public ModulationEnable As UShort
        Public ModulationDelay As UShort
        Public ModDepth As Single
        Public ModDepth_Update As Boolean = False
    End Class

    Public Class WorkParameters

        '**************************
        ' Background Worker Properties
        '**************************

        Public BGW_Status As Integer = 0
        ''' <summary>
        ''' BGW_RunTimeSum and BGW_RunTimeCount start at 0 and BGW_RunTime at TimeSpan.Zero, as none
        ''' of them has an initializer.
        ''' </summary>
        Public BGW_Crashed As Boolean = False
        Public BGW_RunTime As TimeSpan
        Public BGW_RunTimeSum As Integer
        Public BGW_RunTimeCount As Integer
        Public BGW_ProgPerc As Integer = 0
        Public BGW_ProgString As String = "init"
        Public BGW_IsCancelled As Boolean = False
        Public BGW_DebugValue1 As UShort = 0
        Public BGW_DebugValue2 As UShort = 0

        '**************************
        ' Device related parameters
        '**************************
        Public DevPM As New DeviceParams
        ''' <summary>
        ''' DevPM, DevEPS and DevLU each get their own DeviceParams instance, so settings written
        ''' for one device never appear in another.
        ''' </summary>
        Public DevEPS As New DeviceParams
        Public DevLU As New DeviceParams
        Public DevList As New List(Of String)
        Public EPS_FirmwareBCD As UShort
        Public LU_FirmwareBCD As UShort
        Public LU_NoOfLasers As UShort
        ''' <summary>
        ''' A VB array declared with (3) has upper bound 3 and thus four elements, indices 0 to 3;
        ''' LU_NoOfLasers is a separate UShort, so indexing these arrays with a value above 3 throws
        ''' IndexOutOfRangeException.
        ''' </summary>
        Public LU_MinFrequency(3) As Single
        Public LU_StartFrequency(3) As Single
        Public LU_MaxFrequency(3) As Single
        Public LU_CurrentGridSpacing(3) As UShort
        Public EPS_TransferTest As Boolean = False
        Public EPS_TransferTest2 As Boolean = False
        Public PM_TransferTest As Boolean = False

        '**************************
        ' Calibration Kopieren/Speichern
        '**************************
        Public Cal As New Calibration

        '**************************
        ' Demodulation
        '**************************
        Public DeMod As New ModulationDemodulation

        '**************************
        ' Arbeitsparameter zwischen BGW und Form1
        '**************************

        Public CancelTransfer As Boolean = False
        ''' <summary>
        ''' A FileParams object exists from construction onward, so its members can be read without
        ''' a Nothing check.
        ''' </summary>
        Public CurrentMemoryParameters As New FileParams
        Public LastMeasMemoryExponent As Integer = 10
        Public LastMeasATE As Integer = 0
        Public LastMeasNormalization As UShort = 0
        Public PM_SetSwitches As UShort = 0
        Public ModuleType As String
        Public SerialNumber As UShort
        Public S3Inv As UShort
        Public FirmwareVersion As UShort
        Public ModDemodOption As Boolean
        Public DualRangeOption As Boolean
        Public PowerExtraATE As Boolean = False
        ''' <summary>
        ''' The histogram timing fields from HistTau through PowHistSel have no initializer and
        ''' start at 0.
        ''' </summary>
        Public HistTau As Integer
        Public HistClkDiv As Integer
        Public PowHistTau As Integer
        Public PowHistClkDiv As Integer
        Public PowHistSr As Integer
        Public PowHistSel As Integer
        Public PowerReference As UShort
        Public PowerReference_DUT As UShort
        Public PM_PowTransEn As UShort = 0
        Public PM_PowTransFact As UShort = 0
        Public DevMaxPower As UShort = 100
        Public SensitiveModeNum As UShort = 0
        Public SensitiveModeEn As SensModeEN = SensModeEN.OFF
        Public SensitiveModeSet As Boolean = False
        Public GUI_Memory_Exponent As UShort = 0
        Public PM_Memory_Exponent As UShort = 0
        Public PM_Max_Memory_Exponent As UShort = 26
        Public PM_Normierung As UShort = 0
        Public GUI_Normierung As UShort = 0
        Public LastMeasStokesDOP As UShort = 0
        Public MeasStokesDOP As UShort = 0
        Public SensivityModeEnabled As Boolean = False
        Public TrigStatus As UShort = 0
        Public RecPar As New RecordingParameters
        Public DevTest As New DeviceTest
        Public PM_SOPTrigger_Threshold As UShort
        Public PM_SOPTrigger_Threshold_Set As Boolean = False
        Public PM_SOPTrigger_SetCurrSOP As Boolean = False
        Public PM_SOPTrigger_SetCurrSOP_Finish As Boolean = False
        Public PM_SOPTrigger_SetOppoSOP As Boolean = False
        Public PM_SOPTrigger_SetReference As Boolean = False
        ''' <summary>
        ''' Declared with upper bound 2, this array holds three Single elements, indices 0 to 2,
        ''' like GUI_ReferenceSOP and Stokes below.
        ''' </summary>
        Public PM_SOPTrigger_SOPReference(2) As Single
        Public PM_PowTrigger_Set_Current_Pow As Boolean = False
        Public PM_PowTrigger_Set_Current_Pow_Finish As Boolean = False
        Public PM_PowTrigger_Power As UShort
        Public PM_PowTrigger_TransFact As UShort
        Public PM_PowTrigger_TransFact_Enable As Boolean = False
        Public GUI_Reference_Use_Intern As UShort = 0
        Public GUI_Reference_Intern_Tau As UShort = 0
        Public GUI_Reference_Intern_ClkExp As UShort = 0
        Public GUI_ReferenceSOP(2) As UShort
        Public PowerRef As UShort
        Public PowerThresh As UShort
        Public BandsAvailable As UShort = 0
        Public GUI_ATE As UShort = 0
        Public PM_ATE As UShort = 0
        Public GUI_ExtCalibration As UShort = 0
        Public PM_ExtCalibration As UShort = 0
        Public PM_CurBlock As UShort = 0
        Public PM_CurAddr As UInteger = 0
        Public PM_AutoAverage As UShort = 0
        Public SpeedTestStatus As Integer = 0
        Public HistVexp As UShort
        ''' <summary>
        ''' Both timestamps take the local time at which the WorkParameters instance is constructed,
        ''' not the time the first data arrives.
        ''' </summary>
        Public SpeedLastUpdate As DateTime = Now
        Public PowHistLastUpdate As DateTime = Now
        Public SpeedDistributionIsShown As Boolean = False
        Public SpeedDistributionNewData As Boolean = False
        Public SpeedDistributionEnUpdate As Boolean = False
        Public SpeedDistributionStart As Boolean = False
        Public SpeedDistributionStop As Boolean = False
        Public PowerDistributionIsShown As Boolean = False
        Public PowerDistributionNewData As Boolean = False
        Public PowerDistributionEnUpdate As Boolean = False
        Public PowerDistributionStart As Boolean = False
        Public PowerDistributionStop As Boolean = False
        Public PM_PreTriggerRatio As UShort = 0
        Public PM_BNCDelay As UShort = 0
        Public WriteCalToFlash As Boolean = False
        Public ShowSphereFr As Boolean = False
        Public SphereLive As Boolean = False
        Public SphereFile As Boolean = False
        Public SphereSetMode As Boolean = False
        Public OscLoadData As Boolean = False
        Public OscLoadDataFinished As Boolean = False
        Public OscLoadStartAddr As Integer = 0
        Public OscLoadStopAddr As Integer = 0
        Public OscLoadDataAppend As Boolean = False
        Public GUI_AutoSave As Boolean = False
        Public FilesSaved As Integer = 0
        Public OscMemStartAddr As Integer = 0
        Public OscLoadSweepData As Boolean = False
        Public OscLoadSweepDataFinished As Boolean = False
        Public OscLoadSweepDataTriggered As Boolean = False
        Public OscLoadSweepDataTriggeredFinished As Boolean = False
        ''' <summary>
        ''' Settings here are often declared twice, as a GUI_ field and a PM_ field of the same type
        ''' and suffix, both starting at 0.
        ''' </summary>
        Public GUI_IntGateTrigEnable As Integer = 0
        Public PM_IntGateTrigEnable As Integer = 0
        Public GUI_IntGateTrigActiveLow As Integer = 0
        Public PM_IntGateTrigActiveLow As Integer = 0
        Public GUI_PowGateTrigEnable As Integer = 0
        Public PM_PowGateTrigEnable As Integer = 0
        Public GUI_PowGateTrigActiveLow As Integer = 0
        Public PM_PowGateTrigActiveLow As Integer = 0
        Public GUI_ExtGateTrigEnable As Integer = 0
        Public PM_ExtGateTrigEnable As Integer = 0
        Public GUI_ExtGateTrigActiveLow As Integer = 0
        Public PM_ExtGateTrigActiveLow As Integer = 0
        Public GUI_InclDispToGating As Byte = 0
        Public PM_InclDispToGating As Byte = 0
        ''' <summary>
        ''' Each histogram buffer has 1024 Double elements, indices 0 to 1023, all initialized to 0.
        ''' </summary>
        Public HistDataArray(1023) As Double
        Public PowHistDataArray(1023) As Double
        Public GUI_FreqSel As UShort
        Public PM_FreqSel As UShort
        Public GUI_BandSel As UShort
        Public PM_BandSel As UShort
        Public GUI_MinFreq As UShort
        Public PM_MinFreq As UShort
        Public GUI_MaxFreq As UShort
        Public PM_MaxFreq As UShort
        Public GUI_MinCalFreq As UShort
        Public PM_MinCalFreq As UShort
        Public GUI_MaxCalFreq As UShort
        Public PM_MaxCalFreq As UShort
        Public PM_MinInterpFreq As UShort
        Public PM_MaxInterpFreq As UShort
        Public GUI_CurrentTriggerSignal As UShort
        Public PM_CurrentTriggerSignal As UShort
        Public PM_CurrentTemperature As Double
        Public GUI_HeatEnable As UShort = 0
        Public PM_HeatEnable As UShort = 0
        Public GUI_HeatSetpoint As UShort
        Public PM_HeatSetpoint As UShort
        Public GUI_FanSetpoint As UShort
        Public PM_FanSetpoint As UShort

        '*************** SDRAM *********************
        Public SDRAMActive As UShort
        Public SDRAM_IsCyclic As Boolean = False
        Public SDRAM_IsDUS As Boolean = False
        ''' <summary>
        ''' The range 0 to 24 in the comment matches the 25 rows of SphereData declared below.
        ''' </summary>
        Public CurBlock_New As UShort    ' 0 .. 24
        '*******************************************

        Public Gmat As New MathNet.Numerics.LinearAlgebra.Single.DenseMatrix(3, 3)
        Public NewG As Boolean = False
        Public NewG_Finished As Boolean = False
        Public SphereRadius As UShort = 250
        Public UpdateAllBloks As Boolean = False
        Public UpdatedBlocks As UInteger  'Liste mit upgedateten Sphärenblöcken Bit-kodiert (bit3 <-> Block 0, bit2 <->Block 1 etc.).
        ''' <summary>
        ''' A jagged array with 25 rows, indices 0 to 24; every row is Nothing until a Byte array is
        ''' assigned to it, so reading SphereData(i)(j) before that throws a NullReferenceException.
        ''' </summary>
        Public SphereData(24)() As Byte
        Public Interrupt As UShort
        Public PowerSin_uW As Single
        Public DOP As UShort
        Public Stokes(2) As UShort
        Public GUI_PowerExtraATE As UShort = 0
        Public PM_PowerExtraATE As UShort = 0
        Public Recal_Rotation As Byte = 0

    End Class

    ''' <summary>Frame mode of a histogram transfer (PM_COM.ReadHistogram): 1 speed, 2 power.</summary>
    Public Enum HistType As UShort
        FREQ_DISTR = 1
        POT_DISTR = 2
    End Enum

    ' Number of SOPs in an EPS table (the items of ComboBoxIStates).
    Public Const ball92 As Integer = 92
    ''' <summary>
    ''' The sizes run from 92 states down to 3, and the DeviceTest default of 14 states corresponds
    ''' to cubediamond.
    ''' </summary>
    Public Const ball60 As Integer = 60
    Public Const ball32 As Integer = 32
    Public Const dodecahedron As Integer = 20
    Public Const cubediamond As Integer = 14
    Public Const cube As Integer = 8
    Public Const diamond As Integer = 6
    Public Const tetrahedron As Integer = 4
    Public Const threestate As Integer = 3

    ' EPS dwell times in 40 ns steps (the items of ComboBoxDwellTime, the pulse lengths of Form1.MuellerMeasurement.vb).
    Public Const DWELLTIME_983us As Integer = 24576
    ''' <summary>
    ''' Each value is multiplied by 40 ns, for example 24576 × 40 ns = 983,040 ns ≈ 983 µs, 2560 ×
    ''' 40 ns = 102,400 ns ≈ 102 µs, and 32 × 40 ns = 1,280 ns, which the name rounds to 1 µs.
    ''' </summary>
    Public Const DWELLTIME_102us As Integer = 2560
    Public Const DWELLTIME_10us As Integer = 256
    Public Const DWELLTIME_1us As Integer = 32

End Class
