' Declares the fields of the main window class: numeric constants named as registers, WinForms
' controls declared WithEvents, and mutable state for timestamps, filename pieces, log text,
' run-time totals, block and address counters and a pair of limits. It declares no methods, so
' none of these values does anything until other code of the class reads or writes them. The
' constants are fixed at compile time, and every other field starts at its type's default.
Imports System.IO
Imports MathNet.Numerics

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public Class Form1
    Inherits System.Windows.Forms.Form

#Region " Windows Form Designer generated code "

    ''' <summary>
    ''' Dim at class level makes these Private. A Date field holds Date.MinValue until assigned, so
    ''' an interval taken from Now before assignment spans roughly two thousand years.
    ''' </summary>
    Dim LU_LastSwitch As Date
    Dim PDLCalStartDate As Date

    ''' <summary>
    ''' Typed UShort, so each value must lie in 0 to 65535. The largest value here, 945, fits.
    ''' </summary>
    Private Const RegModuleType As UShort = 656
    Private Const RegModuleSerial As UShort = 645
    Private Const RegFirmWare As UShort = 640
    ''' <summary>
    ''' Typed Integer rather than UShort, like the power, trigger and address constants below. Under
    ''' Option Strict, passing one of these where a UShort is expected needs an explicit CUShort.
    ''' </summary>
    Private Const RegPowTransFact As Integer = 595
    Private Const RegMaxPower As UShort = 646

    Private Const RegMemoryExponent As UShort = 585

    Private Const RegATE As UShort = 513

    Private Const RegCurrentPowerInuW As Integer = 522
    Private Const RegPowTriggerRef As Integer = 597
    Private Const RegPowTriggerThres As Integer = 596
    Private Const RegCurrentSOP_S1 As UShort = 537

    ''' <summary>
    ''' Public, unlike most of these constants. A Const member is implicitly Shared, so other
    ''' classes can read Form1.RegOptFrequency without an instance.
    ''' </summary>
    Public Const RegOptFrequency As UShort = 581

    Public Const RegSDRAMTrigger As UShort = 584

    Private Const RegSdramPowerDop As UShort = 587

    Public Const RegGateTrigIntExt As UShort = 604

    Private Const RegSDRAMCurrAddr As Integer = 588
    Private Const RegTriggerRefSopDelayed As UShort = 598
    Private Const RegTriggerRefSOP_S1 As UShort = 599
    Private Const RegTriggerSignal As UShort = 602
    Private Const RegTriggerThreshold As UShort = 603
    Private Const RegBoardTemperature As UShort = 933
    Private Const RegHeatSetpoint As UShort = 943
    Private Const RegHeatEnable As UShort = 944
    Private Const RegFanSetpoint As UShort = 945

    Private Const RegSetBlock As UShort = 591

    Private Const RegCurBlock As UShort = 590
    Private Const RegAddrInBlock As UShort = 592

    Private Const RegMinExtrFreq As UShort = 579

    Private Const RegUseExtCal As UShort = 577
    Private Const RegUserCalM As UShort = 560
    Private Const RegUserCalFP As UShort = 576

    Private Const RegSDRAMUnderSample As UShort = 607

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    ''' <summary>
    ''' WithEvents lets methods bind to these controls with Handles clauses. Assigning a new control
    ''' to the field moves those bindings to the new control.
    ''' </summary>
    Friend WithEvents ComboBoxDwellTime As System.Windows.Forms.ComboBox
    Friend WithEvents Label28 As System.Windows.Forms.Label
    Friend WithEvents GroupBoxPDLCalibration As System.Windows.Forms.GroupBox
    Friend WithEvents ButtonClearDUTPDL As System.Windows.Forms.Button
    Friend WithEvents ButtonLoadFromFile As System.Windows.Forms.Button
    Friend WithEvents ButtonSaveToFile As System.Windows.Forms.Button
    Friend WithEvents ButtonCalInputPDL As System.Windows.Forms.Button
    Friend WithEvents GroupBox6 As System.Windows.Forms.GroupBox
    Friend WithEvents CheckBoxHeatEnable As System.Windows.Forms.CheckBox
    Friend WithEvents NumericFanHysteresis As System.Windows.Forms.NumericUpDown
    Friend WithEvents Label43 As System.Windows.Forms.Label
    Friend WithEvents NumericFanSetpoint As System.Windows.Forms.NumericUpDown
    Friend WithEvents NumericHeatSetpoint As System.Windows.Forms.NumericUpDown
    Friend WithEvents LabelCurrTemp As System.Windows.Forms.Label
    Friend WithEvents Label40 As System.Windows.Forms.Label
    Friend WithEvents Label39 As System.Windows.Forms.Label
    Friend WithEvents CheckBoxSetNormAfterRefMeas As System.Windows.Forms.CheckBox
    Friend WithEvents ToolStripPowerReference As System.Windows.Forms.ToolStripComboBox
    Friend WithEvents NumericUpDown_DUS_MinATE As System.Windows.Forms.NumericUpDown
    Friend WithEvents Label44 As System.Windows.Forms.Label
    Friend WithEvents ButtonCalDUTPDL As System.Windows.Forms.Button
    Friend WithEvents Button_Set_Opposite_SOP As System.Windows.Forms.Button
    Friend WithEvents ButtonCopyCalFromFactory As System.Windows.Forms.Button
    Friend WithEvents CheckBoxCalPDL As System.Windows.Forms.CheckBox
    Friend WithEvents CheckBoxCalDOP As System.Windows.Forms.CheckBox
    Friend WithEvents Button_Table_Stop As System.Windows.Forms.Button
    Friend WithEvents CheckBoxSwitch3 As System.Windows.Forms.CheckBox
    Friend WithEvents Panel1 As System.Windows.Forms.Panel
#End Region

    ''' <summary>
    ''' Being Const, this switch is fixed when the code is built and cannot be toggled while the
    ''' program runs.
    ''' </summary>
    Public Const DebugMode As Boolean = False

    ''' <summary>
    ''' These are fields rather than locals, so they keep their last value between calls and are
    ''' shared by every method of the form.
    ''' </summary>
    Private DummyInt As Integer
    Private DummyInt2 As Integer
    Private DummyUInt16 As UShort
    Private DummyUShort As UShort
    Private DummyUShort2 As UShort

    Public USBLogString As String

    ''' <summary>
    ''' The filename is kept as separate parts. These String fields are Nothing until assigned.
    ''' </summary>
    Private System_Filename_Headerlength As Integer
    Private System_Filename_Rumpf As String
    Private System_Filename_Path As String
    Private System_Filename_File As String
    Private System_Filename_Ext As String
    Private System_Filename_Subpath As String

    ''' <summary>
    ''' Typed Byte, so any offset stored this way is limited to 0 to 255.
    ''' </summary>
    Public Const BNCDelayOffset As Byte = 13

    Private Const PersistenceMode As Boolean = False

    Private LOGFILE_NAME As String 'Name + Type

    Private PoincObjectStart As Point
    Private PoincObjectEnd As Point

    Private FileData1PowerDOP As Byte

    Public LogString As String

    Private InfoString As String
    Private FreqString As String
    ''' <summary>
    ''' RunTime starts as a zero TimeSpan. The two Integer counters throw OverflowException past
    ''' 2,147,483,647, because Visual Basic checks integer overflow by default.
    ''' </summary>
    Public RunTime As TimeSpan
    Public RunTimeSum As Integer
    Public RunTimeCount As Integer

    ''' <summary>
    ''' These fields are unsigned, so subtracting below zero raises OverflowException instead of
    ''' producing a negative value.
    ''' </summary>
    Private PM_CurAddr_True As ULong
    Private PM_CurBlock_True As UInteger
    Private PM_CurBlock_Rounds As UInteger

    ''' <summary>
    ''' Both Doubles start at 0.0, so the minimum equals the maximum until one of them is assigned.
    ''' </summary>
    Private MinIntDacRef As Double
    Private MaxIntDacRef As Double


End Class
