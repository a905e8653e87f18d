Partial Class Form1
    Inherits System.Windows.Forms.Form

    'Hinweis: Die folgende Prozedur ist für den Windows Form-Designer erforderlich.
    'Das Bearbeiten ist mit dem Windows Form-Designer möglich.  
    'Das Bearbeiten mit dem Code-Editor ist nicht möglich.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(Form1))
        Me.Label6 = New System.Windows.Forms.Label()
        Me.Label9 = New System.Windows.Forms.Label()
        Me.Label10 = New System.Windows.Forms.Label()
        Me.Label11 = New System.Windows.Forms.Label()
        Me.Label_Current_Trigger_Signal = New System.Windows.Forms.Label()
        Me.Numbox_Memory_Exponent = New System.Windows.Forms.NumericUpDown()
        Me.RadioButton_Delayed_Reference = New System.Windows.Forms.RadioButton()
        Me.RadioButton_External_Reference = New System.Windows.Forms.RadioButton()
        Me.NumBox_Reference_Tau = New System.Windows.Forms.NumericUpDown()
        Me.NumBox_Reference_ClkExp = New System.Windows.Forms.NumericUpDown()
        Me.Numbox_SOPTrigger_Threshold = New System.Windows.Forms.NumericUpDown()
        Me.Button_Activate_Int_Trigger = New System.Windows.Forms.Button()
        Me.Label_Reference_Delay = New System.Windows.Forms.Label()
        Me.ComboBox_Reference_SOP = New System.Windows.Forms.ComboBox()
        Me.Button_Set_Current_SOP = New System.Windows.Forms.Button()
        Me.Button_Set_Reference_SOP = New System.Windows.Forms.Button()
        Me.Label_Samples_Per_Block = New System.Windows.Forms.Label()
        Me.Label_ReferenceSOP = New System.Windows.Forms.Label()
        Me.Label_Threshold_In_Radians = New System.Windows.Forms.Label()
        Me.NumBox_Frequency = New System.Windows.Forms.NumericUpDown()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.Label_Connected = New System.Windows.Forms.Label()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.NumBox_ATE = New System.Windows.Forms.NumericUpDown()
        Me.CLoseButton = New System.Windows.Forms.Button()
        Me.Button_Show_Sphere_Live = New System.Windows.Forms.Button()
        Me.LabelSamplingRate = New System.Windows.Forms.Label()
        Me.Label15 = New System.Windows.Forms.Label()
        Me.Label_RecordingTime = New System.Windows.Forms.Label()
        Me.ComboBoxNormalization = New System.Windows.Forms.ComboBox()
        Me.Label22 = New System.Windows.Forms.Label()
        Me.TabControl = New System.Windows.Forms.TabControl()
        Me.TabPage1 = New System.Windows.Forms.TabPage()
        Me.GroupBox5 = New System.Windows.Forms.GroupBox()
        Me.Label42 = New System.Windows.Forms.Label()
        Me.Label41 = New System.Windows.Forms.Label()
        Me.Label_CurBlockText = New System.Windows.Forms.Label()
        Me.Label_CurBlock = New System.Windows.Forms.Label()
        Me.Label_CurFile = New System.Windows.Forms.Label()
        Me.Label_CurAddress = New System.Windows.Forms.Label()
        Me.RadioButtonTriggeredGated = New System.Windows.Forms.RadioButton()
        Me.RadioButtonDUS = New System.Windows.Forms.RadioButton()
        Me.RadioButtonNormal = New System.Windows.Forms.RadioButton()
        Me.PanelDUSThreshold = New System.Windows.Forms.Panel()
        Me.NumericUpDown_DUS_MinATE = New System.Windows.Forms.NumericUpDown()
        Me.Label44 = New System.Windows.Forms.Label()
        Me.Label34 = New System.Windows.Forms.Label()
        Me.NumericUpDown_DUS_threshold = New System.Windows.Forms.NumericUpDown()
        Me.Label12 = New System.Windows.Forms.Label()
        Me.ButtonStartSaving = New System.Windows.Forms.Button()
        Me.ComboBoxRecordStokesDOP = New System.Windows.Forms.ComboBox()
        Me.NumBox_PowerLeftShift = New System.Windows.Forms.NumericUpDown()
        Me.Label7 = New System.Windows.Forms.Label()
        Me.CheckBoxAutoPowerLeftShift = New System.Windows.Forms.CheckBox()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.TabPage2 = New System.Windows.Forms.TabPage()
        Me.LabelRetrigger = New System.Windows.Forms.Label()
        Me.CheckBoxRetrigger = New System.Windows.Forms.CheckBox()
        Me.Label27 = New System.Windows.Forms.Label()
        Me.GroupBoxGateTrigRisFal = New System.Windows.Forms.GroupBox()
        Me.RadioButtonIntGateTrigActLow1 = New System.Windows.Forms.RadioButton()
        Me.RadioButtonIntGateTrigActLow0 = New System.Windows.Forms.RadioButton()
        Me.CheckBoxDispSubjToGating = New System.Windows.Forms.CheckBox()
        Me.GroupBoxPowerEvenctEdge = New System.Windows.Forms.GroupBox()
        Me.RadioButtonPowGateTrigActLow1 = New System.Windows.Forms.RadioButton()
        Me.RadioButtonPowGateTrigActLow0 = New System.Windows.Forms.RadioButton()
        Me.GroupBoxPowerEvenctTrigGat = New System.Windows.Forms.GroupBox()
        Me.RadioButtonPowGateTrig0 = New System.Windows.Forms.RadioButton()
        Me.RadioButtonPowGateTrig1 = New System.Windows.Forms.RadioButton()
        Me.RadioButtonPowGateTrig2 = New System.Windows.Forms.RadioButton()
        Me.GroupBox3 = New System.Windows.Forms.GroupBox()
        Me.LabelBNCDelay = New System.Windows.Forms.Label()
        Me.Label30 = New System.Windows.Forms.Label()
        Me.Label29 = New System.Windows.Forms.Label()
        Me.NumBoxBNCDelayClkExp = New System.Windows.Forms.NumericUpDown()
        Me.Label26 = New System.Windows.Forms.Label()
        Me.NumBoxBNCDelayTau = New System.Windows.Forms.NumericUpDown()
        Me.RadioButtonExtGateTrigActLow1 = New System.Windows.Forms.RadioButton()
        Me.RadioButtonExtGateTrigActLow0 = New System.Windows.Forms.RadioButton()
        Me.GroupBox2 = New System.Windows.Forms.GroupBox()
        Me.RadioButtonExtGateTrig0 = New System.Windows.Forms.RadioButton()
        Me.RadioButtonExtGateTrig1 = New System.Windows.Forms.RadioButton()
        Me.RadioButtonExtGateTrig2 = New System.Windows.Forms.RadioButton()
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.RadioButtonIntGateTrig0 = New System.Windows.Forms.RadioButton()
        Me.RadioButtonIntGateTrig1 = New System.Windows.Forms.RadioButton()
        Me.RadioButtonIntGateTrig2 = New System.Windows.Forms.RadioButton()
        Me.TabPage3 = New System.Windows.Forms.TabPage()
        Me.LabelWarningDelay = New System.Windows.Forms.Label()
        Me.Label19 = New System.Windows.Forms.Label()
        Me.TabControl2 = New System.Windows.Forms.TabControl()
        Me.TabPage8 = New System.Windows.Forms.TabPage()
        Me.GroupBoxPowerTransients = New System.Windows.Forms.GroupBox()
        Me.RadioButtonPowTrans = New System.Windows.Forms.RadioButton()
        Me.NumericUpDown_PowTransFact = New System.Windows.Forms.NumericUpDown()
        Me.Label20 = New System.Windows.Forms.Label()
        Me.NumBox_PowThreshold = New System.Windows.Forms.NumericUpDown()
        Me.Label25 = New System.Windows.Forms.Label()
        Me.Label24 = New System.Windows.Forms.Label()
        Me.Label23 = New System.Windows.Forms.Label()
        Me.Label21 = New System.Windows.Forms.Label()
        Me.RadioButtonPowThresh = New System.Windows.Forms.RadioButton()
        Me.Button_Set_Current_Pow = New System.Windows.Forms.Button()
        Me.NumBox_PowTarget = New System.Windows.Forms.NumericUpDown()
        Me.TabPage7 = New System.Windows.Forms.TabPage()
        Me.Button_Set_Opposite_SOP = New System.Windows.Forms.Button()
        Me.ProgressBarTrigger = New System.Windows.Forms.ProgressBar()
        Me.Label32 = New System.Windows.Forms.Label()
        Me.PowerThreshForSOPTRig = New System.Windows.Forms.NumericUpDown()
        Me.Label8 = New System.Windows.Forms.Label()
        Me.Label16 = New System.Windows.Forms.Label()
        Me.LabelThresKrads = New System.Windows.Forms.Label()
        Me.TabPage4 = New System.Windows.Forms.TabPage()
        Me.GroupBoxPDLCalibration = New System.Windows.Forms.GroupBox()
        Me.CheckBoxCalPDL = New System.Windows.Forms.CheckBox()
        Me.CheckBoxCalDOP = New System.Windows.Forms.CheckBox()
        Me.ButtonCalDUTPDL = New System.Windows.Forms.Button()
        Me.ButtonClearDUTPDL = New System.Windows.Forms.Button()
        Me.ButtonLoadFromFile = New System.Windows.Forms.Button()
        Me.ButtonSaveToFile = New System.Windows.Forms.Button()
        Me.ButtonCalInputPDL = New System.Windows.Forms.Button()
        Me.GroupBox6 = New System.Windows.Forms.GroupBox()
        Me.CheckBoxHeatEnable = New System.Windows.Forms.CheckBox()
        Me.NumericFanHysteresis = New System.Windows.Forms.NumericUpDown()
        Me.Label43 = New System.Windows.Forms.Label()
        Me.NumericFanSetpoint = New System.Windows.Forms.NumericUpDown()
        Me.NumericHeatSetpoint = New System.Windows.Forms.NumericUpDown()
        Me.LabelCurrTemp = New System.Windows.Forms.Label()
        Me.Label40 = New System.Windows.Forms.Label()
        Me.Label39 = New System.Windows.Forms.Label()
        Me.ButtonResetDarkCurrent = New System.Windows.Forms.Button()
        Me.ButtonWriteCalToFlash = New System.Windows.Forms.Button()
        Me.GroupBoxUserCalibration = New System.Windows.Forms.GroupBox()
        Me.ButtonCopyCalFromFactory = New System.Windows.Forms.Button()
        Me.ButtonSaveCalToFile = New System.Windows.Forms.Button()
        Me.ButtonLoadCalFromFile = New System.Windows.Forms.Button()
        Me.RadioButtonExtCalibration = New System.Windows.Forms.RadioButton()
        Me.RadioButtonFactoryCalibration = New System.Windows.Forms.RadioButton()
        Me.TabPage5 = New System.Windows.Forms.TabPage()
        Me.GroupBox4 = New System.Windows.Forms.GroupBox()
        Me.CheckBoxSwitch3 = New System.Windows.Forms.CheckBox()
        Me.CheckBoxSwitch2 = New System.Windows.Forms.CheckBox()
        Me.CheckBoxSwitch1 = New System.Windows.Forms.CheckBox()
        Me.GroupBox_Mueller = New System.Windows.Forms.GroupBox()
        Me.Button_Table_Stop = New System.Windows.Forms.Button()
        Me.CheckBoxSetNormAfterRefMeas = New System.Windows.Forms.CheckBox()
        Me.ComboBoxDwellTime = New System.Windows.Forms.ComboBox()
        Me.Label28 = New System.Windows.Forms.Label()
        Me.ComboBoxIStates = New System.Windows.Forms.ComboBox()
        Me.Button_Sweep_LU1000 = New System.Windows.Forms.Button()
        Me.Button_Mueller_REF = New System.Windows.Forms.Button()
        Me.ButtonDUTDelayMeas = New System.Windows.Forms.Button()
        Me.CheckBoxDispTable = New System.Windows.Forms.CheckBox()
        Me.CheckBoxSyncBNC1 = New System.Windows.Forms.CheckBox()
        Me.Label17 = New System.Windows.Forms.Label()
        Me.Button_Mueller_DUT = New System.Windows.Forms.Button()
        Me.Button_Mueller_GEN = New System.Windows.Forms.Button()
        Me.Label14 = New System.Windows.Forms.Label()
        Me.GroupBox_PDL = New System.Windows.Forms.GroupBox()
        Me.Button_Extinction_PDL_Measurement = New System.Windows.Forms.Button()
        Me.Button_EPS_Connect = New System.Windows.Forms.Button()
        Me.Button_EPS_Refresh = New System.Windows.Forms.Button()
        Me.ComboBox_EPS_List = New System.Windows.Forms.ComboBox()
        Me.TabPage6 = New System.Windows.Forms.TabPage()
        Me.ProgressBarModulationDepth = New System.Windows.Forms.ProgressBar()
        Me.LabelCurrentModulationDepth = New System.Windows.Forms.Label()
        Me.Label37 = New System.Windows.Forms.Label()
        Me.GroupBoxDemodulation = New System.Windows.Forms.GroupBox()
        Me.LabelMeasuermentDelay = New System.Windows.Forms.Label()
        Me.NumericUpDownMeasDelay = New System.Windows.Forms.NumericUpDown()
        Me.Label36 = New System.Windows.Forms.Label()
        Me.CheckBoxDifferentialMeas = New System.Windows.Forms.CheckBox()
        Me.Label35 = New System.Windows.Forms.Label()
        Me.GroupBoxModulation = New System.Windows.Forms.GroupBox()
        Me.LabelModulationPeriod = New System.Windows.Forms.Label()
        Me.NumericUpDownModulationPeriod = New System.Windows.Forms.NumericUpDown()
        Me.Label33 = New System.Windows.Forms.Label()
        Me.Label31 = New System.Windows.Forms.Label()
        Me.NumericUpDownModulationDepth = New System.Windows.Forms.NumericUpDown()
        Me.GroupBoxProcessStatus = New System.Windows.Forms.GroupBox()
        Me.ButtonCancelProcess = New System.Windows.Forms.Button()
        Me.LabelProgressString = New System.Windows.Forms.Label()
        Me.ProgressBar = New System.Windows.Forms.ProgressBar()
        Me.Button_ShowOscilloscope = New System.Windows.Forms.Button()
        Me.Button_SOP_Speed = New System.Windows.Forms.Button()
        Me.MenuStrip1 = New System.Windows.Forms.MenuStrip()
        Me.ToolStripMenuItem1 = New System.Windows.Forms.ToolStripMenuItem()
        Me.ImportConfigurationFileToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ExportConfigurationFileToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.HighSensitivityModeToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripComboBoxHighSensitivityMode = New System.Windows.Forms.ToolStripComboBox()
        Me.OrientationOfS3ToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripComboBoxS3Orientation = New System.Windows.Forms.ToolStripComboBox()
        Me.AutoAveragingAtLowInputPowerToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ComboBoxAutoAveraging = New System.Windows.Forms.ToolStripComboBox()
        Me.NonnormalizedSOPSetupToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripPowerReference = New System.Windows.Forms.ToolStripComboBox()
        Me.ToolStripMenuItem6 = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripLogFileDirectory = New System.Windows.Forms.ToolStripComboBox()
        Me.ToolStripMenuItem4 = New System.Windows.Forms.ToolStripMenuItem()
        Me.ComboBoxBinary = New System.Windows.Forms.ToolStripComboBox()
        Me.ToolStripTimestamp8 = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripTimestamp = New System.Windows.Forms.ToolStripComboBox()
        Me.AutoSaveFilesToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ComboBoxSaveIndexFile = New System.Windows.Forms.ToolStripComboBox()
        Me.AutSaveFilesSubdirectoriesToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripComboBoxSubDirs = New System.Windows.Forms.ToolStripComboBox()
        Me.PreTriggerDataRatio = New System.Windows.Forms.ToolStripMenuItem()
        Me.ComboBoxPreTriggerDataRatio = New System.Windows.Forms.ToolStripComboBox()
        Me.HelpToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.AboutToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.LogFileToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ClearLogFileToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.TooltipsToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ComboBoxToolTips = New System.Windows.Forms.ToolStripComboBox()
        Me.ComboBoxOptBand = New System.Windows.Forms.ComboBox()
        Me.Label18 = New System.Windows.Forms.Label()
        Me.LabelSensitiveModeEn = New System.Windows.Forms.Label()
        Me.LabelFreqWarning = New System.Windows.Forms.Label()
        Me.Button_Power_Distribution = New System.Windows.Forms.Button()
        Me.ButtonShowDeviceInfo = New System.Windows.Forms.Button()
        Me.ButtonLanConnect = New System.Windows.Forms.Button()
        Me.ComPortBox1 = New System.Windows.Forms.ComboBox()
        Me.Label38 = New System.Windows.Forms.Label()
        Me.Button_PM_Refresh = New System.Windows.Forms.Button()
        Me.PanelControls = New System.Windows.Forms.Panel()
        Me.Label13 = New System.Windows.Forms.Label()
        Me.PictureBox1 = New System.Windows.Forms.PictureBox()
        Me.PictureBox5 = New System.Windows.Forms.PictureBox()
        Me.PictureBox4 = New System.Windows.Forms.PictureBox()
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.PictureBox3 = New System.Windows.Forms.PictureBox()
        Me.Panel1 = New System.Windows.Forms.Panel()
        CType(Me.Numbox_Memory_Exponent, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.NumBox_Reference_Tau, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.NumBox_Reference_ClkExp, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.Numbox_SOPTrigger_Threshold, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.NumBox_Frequency, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.NumBox_ATE, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.TabControl.SuspendLayout()
        Me.TabPage1.SuspendLayout()
        Me.GroupBox5.SuspendLayout()
        Me.PanelDUSThreshold.SuspendLayout()
        CType(Me.NumericUpDown_DUS_MinATE, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.NumericUpDown_DUS_threshold, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.NumBox_PowerLeftShift, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.TabPage2.SuspendLayout()
        Me.GroupBoxGateTrigRisFal.SuspendLayout()
        Me.GroupBoxPowerEvenctEdge.SuspendLayout()
        Me.GroupBoxPowerEvenctTrigGat.SuspendLayout()
        Me.GroupBox3.SuspendLayout()
        CType(Me.NumBoxBNCDelayClkExp, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.NumBoxBNCDelayTau, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.GroupBox2.SuspendLayout()
        Me.GroupBox1.SuspendLayout()
        Me.TabPage3.SuspendLayout()
        Me.TabControl2.SuspendLayout()
        Me.TabPage8.SuspendLayout()
        Me.GroupBoxPowerTransients.SuspendLayout()
        CType(Me.NumericUpDown_PowTransFact, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.NumBox_PowThreshold, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.NumBox_PowTarget, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.TabPage7.SuspendLayout()
        CType(Me.PowerThreshForSOPTRig, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.TabPage4.SuspendLayout()
        Me.GroupBoxPDLCalibration.SuspendLayout()
        Me.GroupBox6.SuspendLayout()
        CType(Me.NumericFanHysteresis, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.NumericFanSetpoint, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.NumericHeatSetpoint, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.GroupBoxUserCalibration.SuspendLayout()
        Me.TabPage5.SuspendLayout()
        Me.GroupBox4.SuspendLayout()
        Me.GroupBox_Mueller.SuspendLayout()
        Me.GroupBox_PDL.SuspendLayout()
        Me.TabPage6.SuspendLayout()
        Me.GroupBoxDemodulation.SuspendLayout()
        CType(Me.NumericUpDownMeasDelay, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.GroupBoxModulation.SuspendLayout()
        CType(Me.NumericUpDownModulationPeriod, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.NumericUpDownModulationDepth, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.GroupBoxProcessStatus.SuspendLayout()
        Me.MenuStrip1.SuspendLayout()
        Me.PanelControls.SuspendLayout()
        CType(Me.PictureBox1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.PictureBox5, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.PictureBox4, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.PictureBox3, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.Panel1.SuspendLayout()
        Me.SuspendLayout()
        '
        'Label6
        '
        Me.Label6.AutoSize = True
        Me.Label6.Location = New System.Drawing.Point(208, 34)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(93, 13)
        Me.Label6.TabIndex = 8
        Me.Label6.Text = "Trigger Threshold:"
        '
        'Label9
        '
        Me.Label9.AutoSize = True
        Me.Label9.Location = New System.Drawing.Point(190, 9)
        Me.Label9.Name = "Label9"
        Me.Label9.Size = New System.Drawing.Size(25, 13)
        Me.Label9.TabIndex = 11
        Me.Label9.Text = "tau:"
        '
        'Label10
        '
        Me.Label10.AutoSize = True
        Me.Label10.Location = New System.Drawing.Point(257, 9)
        Me.Label10.Name = "Label10"
        Me.Label10.Size = New System.Drawing.Size(41, 13)
        Me.Label10.TabIndex = 12
        Me.Label10.Text = "clkexp:"
        '
        'Label11
        '
        Me.Label11.AutoSize = True
        Me.Label11.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Underline, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label11.Location = New System.Drawing.Point(6, 38)
        Me.Label11.Name = "Label11"
        Me.Label11.Size = New System.Drawing.Size(137, 13)
        Me.Label11.TabIndex = 13
        Me.Label11.Text = "Current SOP Trigger Signal:"
        '
        'Label_Current_Trigger_Signal
        '
        Me.Label_Current_Trigger_Signal.AutoSize = True
        Me.Label_Current_Trigger_Signal.Location = New System.Drawing.Point(142, 38)
        Me.Label_Current_Trigger_Signal.Name = "Label_Current_Trigger_Signal"
        Me.Label_Current_Trigger_Signal.Size = New System.Drawing.Size(39, 13)
        Me.Label_Current_Trigger_Signal.TabIndex = 14
        Me.Label_Current_Trigger_Signal.Text = "00.0 %"
        '
        'Numbox_Memory_Exponent
        '
        Me.Numbox_Memory_Exponent.Location = New System.Drawing.Point(40, 45)
        Me.Numbox_Memory_Exponent.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.Numbox_Memory_Exponent.Maximum = New Decimal(New Integer() {26, 0, 0, 0})
        Me.Numbox_Memory_Exponent.Minimum = New Decimal(New Integer() {10, 0, 0, 0})
        Me.Numbox_Memory_Exponent.Name = "Numbox_Memory_Exponent"
        Me.Numbox_Memory_Exponent.Size = New System.Drawing.Size(33, 20)
        Me.Numbox_Memory_Exponent.TabIndex = 18
        Me.Numbox_Memory_Exponent.Value = New Decimal(New Integer() {16, 0, 0, 0})
        '
        'RadioButton_Delayed_Reference
        '
        Me.RadioButton_Delayed_Reference.AutoSize = True
        Me.RadioButton_Delayed_Reference.Location = New System.Drawing.Point(20, 100)
        Me.RadioButton_Delayed_Reference.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.RadioButton_Delayed_Reference.Name = "RadioButton_Delayed_Reference"
        Me.RadioButton_Delayed_Reference.Size = New System.Drawing.Size(139, 17)
        Me.RadioButton_Delayed_Reference.TabIndex = 19
        Me.RadioButton_Delayed_Reference.Text = "Delayed Measured SOP"
        Me.RadioButton_Delayed_Reference.UseVisualStyleBackColor = True
        '
        'RadioButton_External_Reference
        '
        Me.RadioButton_External_Reference.AutoSize = True
        Me.RadioButton_External_Reference.Checked = True
        Me.RadioButton_External_Reference.Location = New System.Drawing.Point(20, 123)
        Me.RadioButton_External_Reference.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.RadioButton_External_Reference.Name = "RadioButton_External_Reference"
        Me.RadioButton_External_Reference.Size = New System.Drawing.Size(144, 17)
        Me.RadioButton_External_Reference.TabIndex = 20
        Me.RadioButton_External_Reference.TabStop = True
        Me.RadioButton_External_Reference.Text = "External SOP Reference:"
        Me.RadioButton_External_Reference.UseVisualStyleBackColor = True
        '
        'NumBox_Reference_Tau
        '
        Me.NumBox_Reference_Tau.Location = New System.Drawing.Point(217, 7)
        Me.NumBox_Reference_Tau.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.NumBox_Reference_Tau.Maximum = New Decimal(New Integer() {60, 0, 0, 0})
        Me.NumBox_Reference_Tau.Minimum = New Decimal(New Integer() {2, 0, 0, 0})
        Me.NumBox_Reference_Tau.Name = "NumBox_Reference_Tau"
        Me.NumBox_Reference_Tau.Size = New System.Drawing.Size(37, 20)
        Me.NumBox_Reference_Tau.TabIndex = 21
        Me.NumBox_Reference_Tau.Value = New Decimal(New Integer() {3, 0, 0, 0})
        '
        'NumBox_Reference_ClkExp
        '
        Me.NumBox_Reference_ClkExp.Location = New System.Drawing.Point(299, 7)
        Me.NumBox_Reference_ClkExp.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.NumBox_Reference_ClkExp.Maximum = New Decimal(New Integer() {15, 0, 0, 0})
        Me.NumBox_Reference_ClkExp.Name = "NumBox_Reference_ClkExp"
        Me.NumBox_Reference_ClkExp.Size = New System.Drawing.Size(37, 20)
        Me.NumBox_Reference_ClkExp.TabIndex = 22
        '
        'Numbox_SOPTrigger_Threshold
        '
        Me.Numbox_SOPTrigger_Threshold.DecimalPlaces = 2
        Me.Numbox_SOPTrigger_Threshold.Increment = New Decimal(New Integer() {1, 0, 0, 131072})
        Me.Numbox_SOPTrigger_Threshold.Location = New System.Drawing.Point(305, 31)
        Me.Numbox_SOPTrigger_Threshold.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.Numbox_SOPTrigger_Threshold.Maximum = New Decimal(New Integer() {1, 0, 0, 0})
        Me.Numbox_SOPTrigger_Threshold.Name = "Numbox_SOPTrigger_Threshold"
        Me.Numbox_SOPTrigger_Threshold.Size = New System.Drawing.Size(46, 20)
        Me.Numbox_SOPTrigger_Threshold.TabIndex = 23
        Me.Numbox_SOPTrigger_Threshold.Tag = ""
        Me.Numbox_SOPTrigger_Threshold.Value = New Decimal(New Integer() {10, 0, 0, 131072})
        '
        'Button_Activate_Int_Trigger
        '
        Me.Button_Activate_Int_Trigger.Location = New System.Drawing.Point(10, 90)
        Me.Button_Activate_Int_Trigger.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.Button_Activate_Int_Trigger.Name = "Button_Activate_Int_Trigger"
        Me.Button_Activate_Int_Trigger.Size = New System.Drawing.Size(67, 38)
        Me.Button_Activate_Int_Trigger.TabIndex = 26
        Me.Button_Activate_Int_Trigger.Text = "Start Recording"
        Me.Button_Activate_Int_Trigger.UseVisualStyleBackColor = True
        '
        'Label_Reference_Delay
        '
        Me.Label_Reference_Delay.AutoSize = True
        Me.Label_Reference_Delay.Location = New System.Drawing.Point(340, 9)
        Me.Label_Reference_Delay.Name = "Label_Reference_Delay"
        Me.Label_Reference_Delay.Size = New System.Drawing.Size(42, 13)
        Me.Label_Reference_Delay.TabIndex = 27
        Me.Label_Reference_Delay.Text = "= 10 ns"
        '
        'ComboBox_Reference_SOP
        '
        Me.ComboBox_Reference_SOP.FormattingEnabled = True
        Me.ComboBox_Reference_SOP.Items.AddRange(New Object() {"1; 0; 0", "-1; 0; 0", "0; 1; 0", "0; -1; 0", "0; 0; 1", "0; 0; -1"})
        Me.ComboBox_Reference_SOP.Location = New System.Drawing.Point(186, 144)
        Me.ComboBox_Reference_SOP.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.ComboBox_Reference_SOP.Name = "ComboBox_Reference_SOP"
        Me.ComboBox_Reference_SOP.Size = New System.Drawing.Size(80, 21)
        Me.ComboBox_Reference_SOP.TabIndex = 28
        '
        'Button_Set_Current_SOP
        '
        Me.Button_Set_Current_SOP.Location = New System.Drawing.Point(318, 118)
        Me.Button_Set_Current_SOP.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.Button_Set_Current_SOP.Name = "Button_Set_Current_SOP"
        Me.Button_Set_Current_SOP.Size = New System.Drawing.Size(84, 22)
        Me.Button_Set_Current_SOP.TabIndex = 29
        Me.Button_Set_Current_SOP.Text = "Set Cur. SOP"
        Me.Button_Set_Current_SOP.UseVisualStyleBackColor = True
        '
        'Button_Set_Reference_SOP
        '
        Me.Button_Set_Reference_SOP.Location = New System.Drawing.Point(275, 143)
        Me.Button_Set_Reference_SOP.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.Button_Set_Reference_SOP.Name = "Button_Set_Reference_SOP"
        Me.Button_Set_Reference_SOP.Size = New System.Drawing.Size(37, 22)
        Me.Button_Set_Reference_SOP.TabIndex = 30
        Me.Button_Set_Reference_SOP.Text = "Set"
        Me.Button_Set_Reference_SOP.UseVisualStyleBackColor = True
        '
        'Label_Samples_Per_Block
        '
        Me.Label_Samples_Per_Block.AutoSize = True
        Me.Label_Samples_Per_Block.Location = New System.Drawing.Point(77, 48)
        Me.Label_Samples_Per_Block.Name = "Label_Samples_Per_Block"
        Me.Label_Samples_Per_Block.Size = New System.Drawing.Size(76, 13)
        Me.Label_Samples_Per_Block.TabIndex = 31
        Me.Label_Samples_Per_Block.Text = "(64 KiS/Block)"
        '
        'Label_ReferenceSOP
        '
        Me.Label_ReferenceSOP.AutoSize = True
        Me.Label_ReferenceSOP.Location = New System.Drawing.Point(183, 125)
        Me.Label_ReferenceSOP.Name = "Label_ReferenceSOP"
        Me.Label_ReferenceSOP.Size = New System.Drawing.Size(43, 13)
        Me.Label_ReferenceSOP.TabIndex = 32
        Me.Label_ReferenceSOP.Text = "[1; 0; 0]"
        '
        'Label_Threshold_In_Radians
        '
        Me.Label_Threshold_In_Radians.AutoSize = True
        Me.Label_Threshold_In_Radians.Location = New System.Drawing.Point(355, 34)
        Me.Label_Threshold_In_Radians.Name = "Label_Threshold_In_Radians"
        Me.Label_Threshold_In_Radians.Size = New System.Drawing.Size(46, 13)
        Me.Label_Threshold_In_Radians.TabIndex = 33
        Me.Label_Threshold_In_Radians.Text = "(0,1 rad)"
        '
        'NumBox_Frequency
        '
        Me.NumBox_Frequency.DecimalPlaces = 2
        Me.NumBox_Frequency.Increment = New Decimal(New Integer() {10, 0, 0, 131072})
        Me.NumBox_Frequency.Location = New System.Drawing.Point(110, 28)
        Me.NumBox_Frequency.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.NumBox_Frequency.Maximum = New Decimal(New Integer() {198, 0, 0, 0})
        Me.NumBox_Frequency.Minimum = New Decimal(New Integer() {191, 0, 0, 0})
        Me.NumBox_Frequency.Name = "NumBox_Frequency"
        Me.NumBox_Frequency.Size = New System.Drawing.Size(55, 20)
        Me.NumBox_Frequency.TabIndex = 34
        Me.NumBox_Frequency.Value = New Decimal(New Integer() {191, 0, 0, 0})
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Location = New System.Drawing.Point(7, 30)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(89, 13)
        Me.Label4.TabIndex = 35
        Me.Label4.Text = "Frequency (THz):"
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Underline, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label5.Location = New System.Drawing.Point(3, 80)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(94, 13)
        Me.Label5.TabIndex = 35
        Me.Label5.Text = "Reference Vector:"
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(517, 4)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(43, 13)
        Me.Label1.TabIndex = 39
        Me.Label1.Text = "Status: "
        '
        'Label_Connected
        '
        Me.Label_Connected.AutoSize = True
        Me.Label_Connected.Location = New System.Drawing.Point(563, 4)
        Me.Label_Connected.Name = "Label_Connected"
        Me.Label_Connected.Size = New System.Drawing.Size(73, 13)
        Me.Label_Connected.TabIndex = 40
        Me.Label_Connected.Text = "Disconnected"
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(7, 98)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(31, 13)
        Me.Label3.TabIndex = 41
        Me.Label3.Text = "ATE:"
        Me.ToolTip1.SetToolTip(Me.Label3, "Averaging Time Exponent." & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "Averaging time is 2^ATE * 10ns" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "Sampling frequency is 100 MHz / 2^" & _
                "ATE")
        '
        'NumBox_ATE
        '
        Me.NumBox_ATE.Location = New System.Drawing.Point(41, 96)
        Me.NumBox_ATE.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.NumBox_ATE.Maximum = New Decimal(New Integer() {20, 0, 0, 0})
        Me.NumBox_ATE.Name = "NumBox_ATE"
        Me.NumBox_ATE.Size = New System.Drawing.Size(35, 20)
        Me.NumBox_ATE.TabIndex = 42
        Me.NumBox_ATE.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'CLoseButton
        '
        Me.CLoseButton.Location = New System.Drawing.Point(588, 402)
        Me.CLoseButton.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.CLoseButton.Name = "CLoseButton"
        Me.CLoseButton.Size = New System.Drawing.Size(79, 22)
        Me.CLoseButton.TabIndex = 44
        Me.CLoseButton.Text = "Close"
        Me.CLoseButton.UseVisualStyleBackColor = True
        '
        'Button_Show_Sphere_Live
        '
        Me.Button_Show_Sphere_Live.Location = New System.Drawing.Point(41, 199)
        Me.Button_Show_Sphere_Live.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.Button_Show_Sphere_Live.Name = "Button_Show_Sphere_Live"
        Me.Button_Show_Sphere_Live.Size = New System.Drawing.Size(134, 22)
        Me.Button_Show_Sphere_Live.TabIndex = 45
        Me.Button_Show_Sphere_Live.Text = "Poincare Sphere"
        Me.Button_Show_Sphere_Live.UseVisualStyleBackColor = True
        '
        'LabelSamplingRate
        '
        Me.LabelSamplingRate.AutoSize = True
        Me.LabelSamplingRate.Location = New System.Drawing.Point(80, 98)
        Me.LabelSamplingRate.Name = "LabelSamplingRate"
        Me.LabelSamplingRate.Size = New System.Drawing.Size(60, 13)
        Me.LabelSamplingRate.TabIndex = 76
        Me.LabelSamplingRate.Text = "(100 MS/s)"
        '
        'Label15
        '
        Me.Label15.AutoSize = True
        Me.Label15.Location = New System.Drawing.Point(178, 48)
        Me.Label15.Name = "Label15"
        Me.Label15.Size = New System.Drawing.Size(115, 13)
        Me.Label15.TabIndex = 77
        Me.Label15.Text = "Block Recording Time:"
        Me.ToolTip1.SetToolTip(Me.Label15, "Block Recording Time is" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "(Block size) / (Sampling Frequency)")
        '
        'Label_RecordingTime
        '
        Me.Label_RecordingTime.AutoSize = True
        Me.Label_RecordingTime.Location = New System.Drawing.Point(291, 48)
        Me.Label_RecordingTime.Name = "Label_RecordingTime"
        Me.Label_RecordingTime.Size = New System.Drawing.Size(42, 13)
        Me.Label_RecordingTime.TabIndex = 78
        Me.Label_RecordingTime.Text = "10.2 µs"
        '
        'ComboBoxNormalization
        '
        Me.ComboBoxNormalization.FormattingEnabled = True
        Me.ComboBoxNormalization.Items.AddRange(New Object() {"Non-normalized", "Standard norm.", "Exact norm"})
        Me.ComboBoxNormalization.Location = New System.Drawing.Point(6, 162)
        Me.ComboBoxNormalization.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.ComboBoxNormalization.Name = "ComboBoxNormalization"
        Me.ComboBoxNormalization.Size = New System.Drawing.Size(166, 21)
        Me.ComboBoxNormalization.TabIndex = 36
        '
        'Label22
        '
        Me.Label22.AutoSize = True
        Me.Label22.Location = New System.Drawing.Point(7, 145)
        Me.Label22.Name = "Label22"
        Me.Label22.Size = New System.Drawing.Size(143, 13)
        Me.Label22.TabIndex = 83
        Me.Label22.Text = "Stokes Vector Normalization:"
        Me.ToolTip1.SetToolTip(Me.Label22, "SOP appears on surface of Poincaré sphere:" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "- always (Standard norm.)" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "- if DOP=1 (Ex" & _
                "act norm.)" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "- if DOP=1 and Power equals power reference (Non-normalize" & _
                "d)" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10))
        '
        'TabControl
        '
        Me.TabControl.Controls.Add(Me.TabPage1)
        Me.TabControl.Controls.Add(Me.TabPage2)
        Me.TabControl.Controls.Add(Me.TabPage3)
        Me.TabControl.Controls.Add(Me.TabPage4)
        Me.TabControl.Controls.Add(Me.TabPage5)
        Me.TabControl.Controls.Add(Me.TabPage6)
        Me.TabControl.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.TabControl.Location = New System.Drawing.Point(193, 62)
        Me.TabControl.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.TabControl.Name = "TabControl"
        Me.TabControl.SelectedIndex = 0
        Me.TabControl.Size = New System.Drawing.Size(474, 268)
        Me.TabControl.TabIndex = 88
        '
        'TabPage1
        '
        Me.TabPage1.Controls.Add(Me.GroupBox5)
        Me.TabPage1.Controls.Add(Me.RadioButtonTriggeredGated)
        Me.TabPage1.Controls.Add(Me.RadioButtonDUS)
        Me.TabPage1.Controls.Add(Me.RadioButtonNormal)
        Me.TabPage1.Controls.Add(Me.PanelDUSThreshold)
        Me.TabPage1.Controls.Add(Me.ButtonStartSaving)
        Me.TabPage1.Controls.Add(Me.ComboBoxRecordStokesDOP)
        Me.TabPage1.Controls.Add(Me.NumBox_PowerLeftShift)
        Me.TabPage1.Controls.Add(Me.Numbox_Memory_Exponent)
        Me.TabPage1.Controls.Add(Me.Label7)
        Me.TabPage1.Controls.Add(Me.Button_Activate_Int_Trigger)
        Me.TabPage1.Controls.Add(Me.Label_Samples_Per_Block)
        Me.TabPage1.Controls.Add(Me.CheckBoxAutoPowerLeftShift)
        Me.TabPage1.Controls.Add(Me.Label15)
        Me.TabPage1.Controls.Add(Me.Label2)
        Me.TabPage1.Controls.Add(Me.Label_RecordingTime)
        Me.TabPage1.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.TabPage1.Location = New System.Drawing.Point(4, 22)
        Me.TabPage1.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.TabPage1.Name = "TabPage1"
        Me.TabPage1.Padding = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.TabPage1.Size = New System.Drawing.Size(466, 242)
        Me.TabPage1.TabIndex = 0
        Me.TabPage1.Text = "Memory"
        Me.TabPage1.UseVisualStyleBackColor = True
        '
        'GroupBox5
        '
        Me.GroupBox5.Controls.Add(Me.Label42)
        Me.GroupBox5.Controls.Add(Me.Label41)
        Me.GroupBox5.Controls.Add(Me.Label_CurBlockText)
        Me.GroupBox5.Controls.Add(Me.Label_CurBlock)
        Me.GroupBox5.Controls.Add(Me.Label_CurFile)
        Me.GroupBox5.Controls.Add(Me.Label_CurAddress)
        Me.GroupBox5.Location = New System.Drawing.Point(221, 145)
        Me.GroupBox5.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.GroupBox5.Name = "GroupBox5"
        Me.GroupBox5.Padding = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.GroupBox5.Size = New System.Drawing.Size(225, 87)
        Me.GroupBox5.TabIndex = 116
        Me.GroupBox5.TabStop = False
        Me.GroupBox5.Text = "Recording/Saving Status:"
        '
        'Label42
        '
        Me.Label42.AutoSize = True
        Me.Label42.Location = New System.Drawing.Point(3, 60)
        Me.Label42.Name = "Label42"
        Me.Label42.Size = New System.Drawing.Size(101, 13)
        Me.Label42.TabIndex = 116
        Me.Label42.Text = "Files Saved to Disk:"
        '
        'Label41
        '
        Me.Label41.AutoSize = True
        Me.Label41.Location = New System.Drawing.Point(3, 38)
        Me.Label41.Name = "Label41"
        Me.Label41.Size = New System.Drawing.Size(111, 13)
        Me.Label41.TabIndex = 115
        Me.Label41.Text = "Current Rec. Address:"
        '
        'Label_CurBlockText
        '
        Me.Label_CurBlockText.AutoSize = True
        Me.Label_CurBlockText.Location = New System.Drawing.Point(3, 22)
        Me.Label_CurBlockText.Name = "Label_CurBlockText"
        Me.Label_CurBlockText.Size = New System.Drawing.Size(111, 13)
        Me.Label_CurBlockText.TabIndex = 114
        Me.Label_CurBlockText.Text = "Full Blocks Recorded:"
        '
        'Label_CurBlock
        '
        Me.Label_CurBlock.AutoSize = True
        Me.Label_CurBlock.Location = New System.Drawing.Point(133, 22)
        Me.Label_CurBlock.Name = "Label_CurBlock"
        Me.Label_CurBlock.Size = New System.Drawing.Size(25, 13)
        Me.Label_CurBlock.TabIndex = 104
        Me.Label_CurBlock.Text = "000"
        '
        'Label_CurFile
        '
        Me.Label_CurFile.AutoSize = True
        Me.Label_CurFile.Location = New System.Drawing.Point(133, 60)
        Me.Label_CurFile.Name = "Label_CurFile"
        Me.Label_CurFile.Size = New System.Drawing.Size(25, 13)
        Me.Label_CurFile.TabIndex = 109
        Me.Label_CurFile.Text = "000"
        '
        'Label_CurAddress
        '
        Me.Label_CurAddress.AutoSize = True
        Me.Label_CurAddress.Location = New System.Drawing.Point(133, 38)
        Me.Label_CurAddress.Name = "Label_CurAddress"
        Me.Label_CurAddress.Size = New System.Drawing.Size(25, 13)
        Me.Label_CurAddress.TabIndex = 113
        Me.Label_CurAddress.Text = "000"
        '
        'RadioButtonTriggeredGated
        '
        Me.RadioButtonTriggeredGated.AutoSize = True
        Me.RadioButtonTriggeredGated.Location = New System.Drawing.Point(87, 117)
        Me.RadioButtonTriggeredGated.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.RadioButtonTriggeredGated.Name = "RadioButtonTriggeredGated"
        Me.RadioButtonTriggeredGated.Size = New System.Drawing.Size(122, 17)
        Me.RadioButtonTriggeredGated.TabIndex = 115
        Me.RadioButtonTriggeredGated.Text = "Triggered Recording"
        Me.ToolTip1.SetToolTip(Me.RadioButtonTriggeredGated, resources.GetString("RadioButtonTriggeredGated.ToolTip"))
        Me.RadioButtonTriggeredGated.UseVisualStyleBackColor = True
        '
        'RadioButtonDUS
        '
        Me.RadioButtonDUS.AutoSize = True
        Me.RadioButtonDUS.Location = New System.Drawing.Point(107, 99)
        Me.RadioButtonDUS.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.RadioButtonDUS.Name = "RadioButtonDUS"
        Me.RadioButtonDUS.Size = New System.Drawing.Size(173, 17)
        Me.RadioButtonDUS.TabIndex = 114
        Me.RadioButtonDUS.Text = "... with Dynamic Undersampling"
        Me.ToolTip1.SetToolTip(Me.RadioButtonDUS, resources.GetString("RadioButtonDUS.ToolTip"))
        Me.RadioButtonDUS.UseVisualStyleBackColor = True
        '
        'RadioButtonNormal
        '
        Me.RadioButtonNormal.AutoSize = True
        Me.RadioButtonNormal.Checked = True
        Me.RadioButtonNormal.Location = New System.Drawing.Point(87, 82)
        Me.RadioButtonNormal.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.RadioButtonNormal.Name = "RadioButtonNormal"
        Me.RadioButtonNormal.Size = New System.Drawing.Size(112, 17)
        Me.RadioButtonNormal.TabIndex = 112
        Me.RadioButtonNormal.TabStop = True
        Me.RadioButtonNormal.Text = "Manual Recording"
        Me.ToolTip1.SetToolTip(Me.RadioButtonNormal, resources.GetString("RadioButtonNormal.ToolTip"))
        Me.RadioButtonNormal.UseVisualStyleBackColor = True
        '
        'PanelDUSThreshold
        '
        Me.PanelDUSThreshold.Controls.Add(Me.NumericUpDown_DUS_MinATE)
        Me.PanelDUSThreshold.Controls.Add(Me.Label44)
        Me.PanelDUSThreshold.Controls.Add(Me.Label34)
        Me.PanelDUSThreshold.Controls.Add(Me.NumericUpDown_DUS_threshold)
        Me.PanelDUSThreshold.Controls.Add(Me.Label12)
        Me.PanelDUSThreshold.Enabled = False
        Me.PanelDUSThreshold.Location = New System.Drawing.Point(282, 99)
        Me.PanelDUSThreshold.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.PanelDUSThreshold.Name = "PanelDUSThreshold"
        Me.PanelDUSThreshold.Size = New System.Drawing.Size(155, 40)
        Me.PanelDUSThreshold.TabIndex = 110
        '
        'NumericUpDown_DUS_MinATE
        '
        Me.NumericUpDown_DUS_MinATE.Location = New System.Drawing.Point(103, 20)
        Me.NumericUpDown_DUS_MinATE.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.NumericUpDown_DUS_MinATE.Maximum = New Decimal(New Integer() {31, 0, 0, 0})
        Me.NumericUpDown_DUS_MinATE.Name = "NumericUpDown_DUS_MinATE"
        Me.NumericUpDown_DUS_MinATE.Size = New System.Drawing.Size(32, 20)
        Me.NumericUpDown_DUS_MinATE.TabIndex = 111
        '
        'Label44
        '
        Me.Label44.AutoSize = True
        Me.Label44.Location = New System.Drawing.Point(1, 22)
        Me.Label44.Name = "Label44"
        Me.Label44.Size = New System.Drawing.Size(100, 13)
        Me.Label44.TabIndex = 110
        Me.Label44.Text = "Min. Sampling Exp.:"
        '
        'Label34
        '
        Me.Label34.AutoSize = True
        Me.Label34.Location = New System.Drawing.Point(1, 4)
        Me.Label34.Name = "Label34"
        Me.Label34.Size = New System.Drawing.Size(57, 13)
        Me.Label34.TabIndex = 109
        Me.Label34.Text = "Threshold:"
        '
        'NumericUpDown_DUS_threshold
        '
        Me.NumericUpDown_DUS_threshold.DecimalPlaces = 3
        Me.NumericUpDown_DUS_threshold.Increment = New Decimal(New Integer() {1, 0, 0, 196608})
        Me.NumericUpDown_DUS_threshold.Location = New System.Drawing.Point(69, 1)
        Me.NumericUpDown_DUS_threshold.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.NumericUpDown_DUS_threshold.Maximum = New Decimal(New Integer() {1, 0, 0, 0})
        Me.NumericUpDown_DUS_threshold.Name = "NumericUpDown_DUS_threshold"
        Me.NumericUpDown_DUS_threshold.Size = New System.Drawing.Size(52, 20)
        Me.NumericUpDown_DUS_threshold.TabIndex = 107
        Me.NumericUpDown_DUS_threshold.Value = New Decimal(New Integer() {5, 0, 0, 196608})
        '
        'Label12
        '
        Me.Label12.AutoSize = True
        Me.Label12.Location = New System.Drawing.Point(125, 4)
        Me.Label12.Name = "Label12"
        Me.Label12.Size = New System.Drawing.Size(22, 13)
        Me.Label12.TabIndex = 108
        Me.Label12.Text = "rad"
        '
        'ButtonStartSaving
        '
        Me.ButtonStartSaving.Location = New System.Drawing.Point(10, 165)
        Me.ButtonStartSaving.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.ButtonStartSaving.Name = "ButtonStartSaving"
        Me.ButtonStartSaving.Size = New System.Drawing.Size(67, 38)
        Me.ButtonStartSaving.TabIndex = 110
        Me.ButtonStartSaving.Text = "Start Saving"
        Me.ButtonStartSaving.UseVisualStyleBackColor = True
        '
        'ComboBoxRecordStokesDOP
        '
        Me.ComboBoxRecordStokesDOP.FormattingEnabled = True
        Me.ComboBoxRecordStokesDOP.Items.AddRange(New Object() {"Stokes + Power", "Stokes + DOP"})
        Me.ComboBoxRecordStokesDOP.Location = New System.Drawing.Point(9, 17)
        Me.ComboBoxRecordStokesDOP.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.ComboBoxRecordStokesDOP.Name = "ComboBoxRecordStokesDOP"
        Me.ComboBoxRecordStokesDOP.Size = New System.Drawing.Size(112, 21)
        Me.ComboBoxRecordStokesDOP.TabIndex = 91
        Me.ToolTip1.SetToolTip(Me.ComboBoxRecordStokesDOP, "Either Power or DOP can be recorded")
        '
        'NumBox_PowerLeftShift
        '
        Me.NumBox_PowerLeftShift.Location = New System.Drawing.Point(271, 17)
        Me.NumBox_PowerLeftShift.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.NumBox_PowerLeftShift.Maximum = New Decimal(New Integer() {15, 0, 0, 0})
        Me.NumBox_PowerLeftShift.Name = "NumBox_PowerLeftShift"
        Me.NumBox_PowerLeftShift.Size = New System.Drawing.Size(33, 20)
        Me.NumBox_PowerLeftShift.TabIndex = 92
        '
        'Label7
        '
        Me.Label7.AutoSize = True
        Me.Label7.Location = New System.Drawing.Point(127, 20)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(142, 13)
        Me.Label7.TabIndex = 93
        Me.Label7.Text = "Power (in µW) fractional bits:"
        Me.ToolTip1.SetToolTip(Me.Label7, resources.GetString("Label7.ToolTip"))
        '
        'CheckBoxAutoPowerLeftShift
        '
        Me.CheckBoxAutoPowerLeftShift.AutoSize = True
        Me.CheckBoxAutoPowerLeftShift.Checked = True
        Me.CheckBoxAutoPowerLeftShift.CheckState = System.Windows.Forms.CheckState.Checked
        Me.CheckBoxAutoPowerLeftShift.Location = New System.Drawing.Point(308, 18)
        Me.CheckBoxAutoPowerLeftShift.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.CheckBoxAutoPowerLeftShift.Name = "CheckBoxAutoPowerLeftShift"
        Me.CheckBoxAutoPowerLeftShift.Size = New System.Drawing.Size(47, 17)
        Me.CheckBoxAutoPowerLeftShift.TabIndex = 94
        Me.CheckBoxAutoPowerLeftShift.Text = "auto"
        Me.CheckBoxAutoPowerLeftShift.UseVisualStyleBackColor = True
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(12, 48)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(26, 13)
        Me.Label2.TabIndex = 90
        Me.Label2.Text = "ME:"
        Me.ToolTip1.SetToolTip(Me.Label2, "Memory Exponent: " & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "Block size of memory is 2^ME.")
        '
        'TabPage2
        '
        Me.TabPage2.Controls.Add(Me.LabelRetrigger)
        Me.TabPage2.Controls.Add(Me.CheckBoxRetrigger)
        Me.TabPage2.Controls.Add(Me.Label27)
        Me.TabPage2.Controls.Add(Me.GroupBoxGateTrigRisFal)
        Me.TabPage2.Controls.Add(Me.CheckBoxDispSubjToGating)
        Me.TabPage2.Controls.Add(Me.GroupBoxPowerEvenctEdge)
        Me.TabPage2.Controls.Add(Me.GroupBoxPowerEvenctTrigGat)
        Me.TabPage2.Controls.Add(Me.GroupBox3)
        Me.TabPage2.Controls.Add(Me.GroupBox2)
        Me.TabPage2.Controls.Add(Me.GroupBox1)
        Me.TabPage2.Location = New System.Drawing.Point(4, 22)
        Me.TabPage2.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.TabPage2.Name = "TabPage2"
        Me.TabPage2.Padding = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.TabPage2.Size = New System.Drawing.Size(466, 242)
        Me.TabPage2.TabIndex = 1
        Me.TabPage2.Text = "Triggering / Gating"
        Me.TabPage2.UseVisualStyleBackColor = True
        '
        'LabelRetrigger
        '
        Me.LabelRetrigger.AutoSize = True
        Me.LabelRetrigger.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LabelRetrigger.Location = New System.Drawing.Point(334, 61)
        Me.LabelRetrigger.Name = "LabelRetrigger"
        Me.LabelRetrigger.Size = New System.Drawing.Size(87, 13)
        Me.LabelRetrigger.TabIndex = 91
        Me.LabelRetrigger.Text = "long SOP events"
        '
        'CheckBoxRetrigger
        '
        Me.CheckBoxRetrigger.AutoSize = True
        Me.CheckBoxRetrigger.Checked = True
        Me.CheckBoxRetrigger.CheckState = System.Windows.Forms.CheckState.Checked
        Me.CheckBoxRetrigger.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.CheckBoxRetrigger.Location = New System.Drawing.Point(314, 45)
        Me.CheckBoxRetrigger.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.CheckBoxRetrigger.Name = "CheckBoxRetrigger"
        Me.CheckBoxRetrigger.Size = New System.Drawing.Size(101, 17)
        Me.CheckBoxRetrigger.TabIndex = 90
        Me.CheckBoxRetrigger.Text = "Retrigger during"
        Me.CheckBoxRetrigger.UseVisualStyleBackColor = True
        '
        'Label27
        '
        Me.Label27.AutoSize = True
        Me.Label27.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label27.Location = New System.Drawing.Point(331, 108)
        Me.Label27.Name = "Label27"
        Me.Label27.Size = New System.Drawing.Size(89, 13)
        Me.Label27.TabIndex = 1
        Me.Label27.Text = "Subject to Gating"
        '
        'GroupBoxGateTrigRisFal
        '
        Me.GroupBoxGateTrigRisFal.Controls.Add(Me.RadioButtonIntGateTrigActLow1)
        Me.GroupBoxGateTrigRisFal.Controls.Add(Me.RadioButtonIntGateTrigActLow0)
        Me.GroupBoxGateTrigRisFal.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Underline, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.GroupBoxGateTrigRisFal.Location = New System.Drawing.Point(137, 22)
        Me.GroupBoxGateTrigRisFal.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.GroupBoxGateTrigRisFal.Name = "GroupBoxGateTrigRisFal"
        Me.GroupBoxGateTrigRisFal.Padding = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.GroupBoxGateTrigRisFal.Size = New System.Drawing.Size(149, 53)
        Me.GroupBoxGateTrigRisFal.TabIndex = 87
        Me.GroupBoxGateTrigRisFal.TabStop = False
        '
        'RadioButtonIntGateTrigActLow1
        '
        Me.RadioButtonIntGateTrigActLow1.AutoSize = True
        Me.RadioButtonIntGateTrigActLow1.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.RadioButtonIntGateTrigActLow1.Location = New System.Drawing.Point(5, 27)
        Me.RadioButtonIntGateTrigActLow1.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.RadioButtonIntGateTrigActLow1.Name = "RadioButtonIntGateTrigActLow1"
        Me.RadioButtonIntGateTrigActLow1.Size = New System.Drawing.Size(141, 17)
        Me.RadioButtonIntGateTrigActLow1.TabIndex = 1
        Me.RadioButtonIntGateTrigActLow1.Text = "Falling edge / active low"
        Me.RadioButtonIntGateTrigActLow1.UseVisualStyleBackColor = True
        '
        'RadioButtonIntGateTrigActLow0
        '
        Me.RadioButtonIntGateTrigActLow0.AutoSize = True
        Me.RadioButtonIntGateTrigActLow0.Checked = True
        Me.RadioButtonIntGateTrigActLow0.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.RadioButtonIntGateTrigActLow0.Location = New System.Drawing.Point(5, 9)
        Me.RadioButtonIntGateTrigActLow0.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.RadioButtonIntGateTrigActLow0.Name = "RadioButtonIntGateTrigActLow0"
        Me.RadioButtonIntGateTrigActLow0.Size = New System.Drawing.Size(144, 17)
        Me.RadioButtonIntGateTrigActLow0.TabIndex = 0
        Me.RadioButtonIntGateTrigActLow0.TabStop = True
        Me.RadioButtonIntGateTrigActLow0.Text = "Rising edge / active high"
        Me.RadioButtonIntGateTrigActLow0.UseVisualStyleBackColor = True
        '
        'CheckBoxDispSubjToGating
        '
        Me.CheckBoxDispSubjToGating.AutoSize = True
        Me.CheckBoxDispSubjToGating.Checked = True
        Me.CheckBoxDispSubjToGating.CheckState = System.Windows.Forms.CheckState.Checked
        Me.CheckBoxDispSubjToGating.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.CheckBoxDispSubjToGating.Location = New System.Drawing.Point(314, 92)
        Me.CheckBoxDispSubjToGating.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.CheckBoxDispSubjToGating.Name = "CheckBoxDispSubjToGating"
        Me.CheckBoxDispSubjToGating.Size = New System.Drawing.Size(97, 17)
        Me.CheckBoxDispSubjToGating.TabIndex = 0
        Me.CheckBoxDispSubjToGating.Text = "Sphere Display"
        Me.CheckBoxDispSubjToGating.UseVisualStyleBackColor = True
        '
        'GroupBoxPowerEvenctEdge
        '
        Me.GroupBoxPowerEvenctEdge.Controls.Add(Me.RadioButtonPowGateTrigActLow1)
        Me.GroupBoxPowerEvenctEdge.Controls.Add(Me.RadioButtonPowGateTrigActLow0)
        Me.GroupBoxPowerEvenctEdge.Enabled = False
        Me.GroupBoxPowerEvenctEdge.Location = New System.Drawing.Point(137, 97)
        Me.GroupBoxPowerEvenctEdge.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.GroupBoxPowerEvenctEdge.Name = "GroupBoxPowerEvenctEdge"
        Me.GroupBoxPowerEvenctEdge.Padding = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.GroupBoxPowerEvenctEdge.Size = New System.Drawing.Size(149, 48)
        Me.GroupBoxPowerEvenctEdge.TabIndex = 89
        Me.GroupBoxPowerEvenctEdge.TabStop = False
        '
        'RadioButtonPowGateTrigActLow1
        '
        Me.RadioButtonPowGateTrigActLow1.AutoSize = True
        Me.RadioButtonPowGateTrigActLow1.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.RadioButtonPowGateTrigActLow1.Location = New System.Drawing.Point(5, 27)
        Me.RadioButtonPowGateTrigActLow1.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.RadioButtonPowGateTrigActLow1.Name = "RadioButtonPowGateTrigActLow1"
        Me.RadioButtonPowGateTrigActLow1.Size = New System.Drawing.Size(141, 17)
        Me.RadioButtonPowGateTrigActLow1.TabIndex = 1
        Me.RadioButtonPowGateTrigActLow1.Text = "Falling edge / active low"
        Me.RadioButtonPowGateTrigActLow1.UseVisualStyleBackColor = True
        '
        'RadioButtonPowGateTrigActLow0
        '
        Me.RadioButtonPowGateTrigActLow0.AutoSize = True
        Me.RadioButtonPowGateTrigActLow0.Checked = True
        Me.RadioButtonPowGateTrigActLow0.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.RadioButtonPowGateTrigActLow0.Location = New System.Drawing.Point(5, 9)
        Me.RadioButtonPowGateTrigActLow0.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.RadioButtonPowGateTrigActLow0.Name = "RadioButtonPowGateTrigActLow0"
        Me.RadioButtonPowGateTrigActLow0.Size = New System.Drawing.Size(144, 17)
        Me.RadioButtonPowGateTrigActLow0.TabIndex = 0
        Me.RadioButtonPowGateTrigActLow0.TabStop = True
        Me.RadioButtonPowGateTrigActLow0.Text = "Rising edge / active high"
        Me.RadioButtonPowGateTrigActLow0.UseVisualStyleBackColor = True
        '
        'GroupBoxPowerEvenctTrigGat
        '
        Me.GroupBoxPowerEvenctTrigGat.Controls.Add(Me.RadioButtonPowGateTrig0)
        Me.GroupBoxPowerEvenctTrigGat.Controls.Add(Me.RadioButtonPowGateTrig1)
        Me.GroupBoxPowerEvenctTrigGat.Controls.Add(Me.RadioButtonPowGateTrig2)
        Me.GroupBoxPowerEvenctTrigGat.Enabled = False
        Me.GroupBoxPowerEvenctTrigGat.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Underline, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.GroupBoxPowerEvenctTrigGat.Location = New System.Drawing.Point(16, 83)
        Me.GroupBoxPowerEvenctTrigGat.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.GroupBoxPowerEvenctTrigGat.Name = "GroupBoxPowerEvenctTrigGat"
        Me.GroupBoxPowerEvenctTrigGat.Padding = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.GroupBoxPowerEvenctTrigGat.Size = New System.Drawing.Size(127, 71)
        Me.GroupBoxPowerEvenctTrigGat.TabIndex = 89
        Me.GroupBoxPowerEvenctTrigGat.TabStop = False
        Me.GroupBoxPowerEvenctTrigGat.Text = "Internal: Power event"
        '
        'RadioButtonPowGateTrig0
        '
        Me.RadioButtonPowGateTrig0.AutoSize = True
        Me.RadioButtonPowGateTrig0.Checked = True
        Me.RadioButtonPowGateTrig0.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.RadioButtonPowGateTrig0.Location = New System.Drawing.Point(7, 17)
        Me.RadioButtonPowGateTrig0.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.RadioButtonPowGateTrig0.Name = "RadioButtonPowGateTrig0"
        Me.RadioButtonPowGateTrig0.Size = New System.Drawing.Size(66, 17)
        Me.RadioButtonPowGateTrig0.TabIndex = 87
        Me.RadioButtonPowGateTrig0.TabStop = True
        Me.RadioButtonPowGateTrig0.Text = "Disabled"
        Me.RadioButtonPowGateTrig0.UseVisualStyleBackColor = True
        '
        'RadioButtonPowGateTrig1
        '
        Me.RadioButtonPowGateTrig1.AutoSize = True
        Me.RadioButtonPowGateTrig1.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.RadioButtonPowGateTrig1.Location = New System.Drawing.Point(7, 34)
        Me.RadioButtonPowGateTrig1.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.RadioButtonPowGateTrig1.Name = "RadioButtonPowGateTrig1"
        Me.RadioButtonPowGateTrig1.Size = New System.Drawing.Size(72, 17)
        Me.RadioButtonPowGateTrig1.TabIndex = 84
        Me.RadioButtonPowGateTrig1.Text = "Triggering"
        Me.RadioButtonPowGateTrig1.UseVisualStyleBackColor = True
        '
        'RadioButtonPowGateTrig2
        '
        Me.RadioButtonPowGateTrig2.AutoSize = True
        Me.RadioButtonPowGateTrig2.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.RadioButtonPowGateTrig2.Location = New System.Drawing.Point(7, 52)
        Me.RadioButtonPowGateTrig2.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.RadioButtonPowGateTrig2.Name = "RadioButtonPowGateTrig2"
        Me.RadioButtonPowGateTrig2.Size = New System.Drawing.Size(56, 17)
        Me.RadioButtonPowGateTrig2.TabIndex = 85
        Me.RadioButtonPowGateTrig2.Text = "Gating"
        Me.RadioButtonPowGateTrig2.UseVisualStyleBackColor = True
        '
        'GroupBox3
        '
        Me.GroupBox3.Controls.Add(Me.LabelBNCDelay)
        Me.GroupBox3.Controls.Add(Me.Label30)
        Me.GroupBox3.Controls.Add(Me.Label29)
        Me.GroupBox3.Controls.Add(Me.NumBoxBNCDelayClkExp)
        Me.GroupBox3.Controls.Add(Me.Label26)
        Me.GroupBox3.Controls.Add(Me.NumBoxBNCDelayTau)
        Me.GroupBox3.Controls.Add(Me.RadioButtonExtGateTrigActLow1)
        Me.GroupBox3.Controls.Add(Me.RadioButtonExtGateTrigActLow0)
        Me.GroupBox3.Location = New System.Drawing.Point(137, 158)
        Me.GroupBox3.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.GroupBox3.Name = "GroupBox3"
        Me.GroupBox3.Padding = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.GroupBox3.Size = New System.Drawing.Size(323, 77)
        Me.GroupBox3.TabIndex = 88
        Me.GroupBox3.TabStop = False
        '
        'LabelBNCDelay
        '
        Me.LabelBNCDelay.AutoSize = True
        Me.LabelBNCDelay.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LabelBNCDelay.Location = New System.Drawing.Point(217, 50)
        Me.LabelBNCDelay.Name = "LabelBNCDelay"
        Me.LabelBNCDelay.Size = New System.Drawing.Size(27, 13)
        Me.LabelBNCDelay.TabIndex = 9
        Me.LabelBNCDelay.Text = "0 ns"
        '
        'Label30
        '
        Me.Label30.AutoSize = True
        Me.Label30.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label30.Location = New System.Drawing.Point(156, 50)
        Me.Label30.Name = "Label30"
        Me.Label30.Size = New System.Drawing.Size(50, 13)
        Me.Label30.TabIndex = 6
        Me.Label30.Text = "x 10 ns ="
        '
        'Label29
        '
        Me.Label29.AutoSize = True
        Me.Label29.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label29.Location = New System.Drawing.Point(87, 50)
        Me.Label29.Name = "Label29"
        Me.Label29.Size = New System.Drawing.Size(27, 13)
        Me.Label29.TabIndex = 5
        Me.Label29.Text = "x 2^"
        '
        'NumBoxBNCDelayClkExp
        '
        Me.NumBoxBNCDelayClkExp.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.NumBoxBNCDelayClkExp.Location = New System.Drawing.Point(116, 47)
        Me.NumBoxBNCDelayClkExp.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.NumBoxBNCDelayClkExp.Maximum = New Decimal(New Integer() {15, 0, 0, 0})
        Me.NumBoxBNCDelayClkExp.Name = "NumBoxBNCDelayClkExp"
        Me.NumBoxBNCDelayClkExp.Size = New System.Drawing.Size(36, 20)
        Me.NumBoxBNCDelayClkExp.TabIndex = 4
        '
        'Label26
        '
        Me.Label26.AutoSize = True
        Me.Label26.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label26.Location = New System.Drawing.Point(6, 50)
        Me.Label26.Name = "Label26"
        Me.Label26.Size = New System.Drawing.Size(37, 13)
        Me.Label26.TabIndex = 3
        Me.Label26.Text = "Delay:"
        '
        'NumBoxBNCDelayTau
        '
        Me.NumBoxBNCDelayTau.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.NumBoxBNCDelayTau.Location = New System.Drawing.Point(48, 47)
        Me.NumBoxBNCDelayTau.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.NumBoxBNCDelayTau.Maximum = New Decimal(New Integer() {140, 0, 0, 0})
        Me.NumBoxBNCDelayTau.Minimum = New Decimal(New Integer() {13, 0, 0, 0})
        Me.NumBoxBNCDelayTau.Name = "NumBoxBNCDelayTau"
        Me.NumBoxBNCDelayTau.Size = New System.Drawing.Size(38, 20)
        Me.NumBoxBNCDelayTau.TabIndex = 2
        Me.NumBoxBNCDelayTau.Value = New Decimal(New Integer() {13, 0, 0, 0})
        '
        'RadioButtonExtGateTrigActLow1
        '
        Me.RadioButtonExtGateTrigActLow1.AutoSize = True
        Me.RadioButtonExtGateTrigActLow1.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.RadioButtonExtGateTrigActLow1.Location = New System.Drawing.Point(5, 27)
        Me.RadioButtonExtGateTrigActLow1.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.RadioButtonExtGateTrigActLow1.Name = "RadioButtonExtGateTrigActLow1"
        Me.RadioButtonExtGateTrigActLow1.Size = New System.Drawing.Size(141, 17)
        Me.RadioButtonExtGateTrigActLow1.TabIndex = 1
        Me.RadioButtonExtGateTrigActLow1.Text = "Falling edge / active low"
        Me.RadioButtonExtGateTrigActLow1.UseVisualStyleBackColor = True
        '
        'RadioButtonExtGateTrigActLow0
        '
        Me.RadioButtonExtGateTrigActLow0.AutoSize = True
        Me.RadioButtonExtGateTrigActLow0.Checked = True
        Me.RadioButtonExtGateTrigActLow0.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.RadioButtonExtGateTrigActLow0.Location = New System.Drawing.Point(5, 9)
        Me.RadioButtonExtGateTrigActLow0.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.RadioButtonExtGateTrigActLow0.Name = "RadioButtonExtGateTrigActLow0"
        Me.RadioButtonExtGateTrigActLow0.Size = New System.Drawing.Size(144, 17)
        Me.RadioButtonExtGateTrigActLow0.TabIndex = 0
        Me.RadioButtonExtGateTrigActLow0.TabStop = True
        Me.RadioButtonExtGateTrigActLow0.Text = "Rising edge / active high"
        Me.RadioButtonExtGateTrigActLow0.UseVisualStyleBackColor = True
        '
        'GroupBox2
        '
        Me.GroupBox2.Controls.Add(Me.RadioButtonExtGateTrig0)
        Me.GroupBox2.Controls.Add(Me.RadioButtonExtGateTrig1)
        Me.GroupBox2.Controls.Add(Me.RadioButtonExtGateTrig2)
        Me.GroupBox2.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Underline, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.GroupBox2.Location = New System.Drawing.Point(16, 161)
        Me.GroupBox2.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.GroupBox2.Name = "GroupBox2"
        Me.GroupBox2.Padding = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.GroupBox2.Size = New System.Drawing.Size(127, 71)
        Me.GroupBox2.TabIndex = 88
        Me.GroupBox2.TabStop = False
        Me.GroupBox2.Text = "External signal (BNC)"
        '
        'RadioButtonExtGateTrig0
        '
        Me.RadioButtonExtGateTrig0.AutoSize = True
        Me.RadioButtonExtGateTrig0.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.RadioButtonExtGateTrig0.Location = New System.Drawing.Point(7, 17)
        Me.RadioButtonExtGateTrig0.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.RadioButtonExtGateTrig0.Name = "RadioButtonExtGateTrig0"
        Me.RadioButtonExtGateTrig0.Size = New System.Drawing.Size(66, 17)
        Me.RadioButtonExtGateTrig0.TabIndex = 87
        Me.RadioButtonExtGateTrig0.Text = "Disabled"
        Me.RadioButtonExtGateTrig0.UseVisualStyleBackColor = True
        '
        'RadioButtonExtGateTrig1
        '
        Me.RadioButtonExtGateTrig1.AutoSize = True
        Me.RadioButtonExtGateTrig1.Checked = True
        Me.RadioButtonExtGateTrig1.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.RadioButtonExtGateTrig1.Location = New System.Drawing.Point(7, 34)
        Me.RadioButtonExtGateTrig1.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.RadioButtonExtGateTrig1.Name = "RadioButtonExtGateTrig1"
        Me.RadioButtonExtGateTrig1.Size = New System.Drawing.Size(72, 17)
        Me.RadioButtonExtGateTrig1.TabIndex = 84
        Me.RadioButtonExtGateTrig1.TabStop = True
        Me.RadioButtonExtGateTrig1.Text = "Triggering"
        Me.RadioButtonExtGateTrig1.UseVisualStyleBackColor = True
        '
        'RadioButtonExtGateTrig2
        '
        Me.RadioButtonExtGateTrig2.AutoSize = True
        Me.RadioButtonExtGateTrig2.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.RadioButtonExtGateTrig2.Location = New System.Drawing.Point(7, 52)
        Me.RadioButtonExtGateTrig2.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.RadioButtonExtGateTrig2.Name = "RadioButtonExtGateTrig2"
        Me.RadioButtonExtGateTrig2.Size = New System.Drawing.Size(56, 17)
        Me.RadioButtonExtGateTrig2.TabIndex = 85
        Me.RadioButtonExtGateTrig2.Text = "Gating"
        Me.RadioButtonExtGateTrig2.UseVisualStyleBackColor = True
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.RadioButtonIntGateTrig0)
        Me.GroupBox1.Controls.Add(Me.RadioButtonIntGateTrig1)
        Me.GroupBox1.Controls.Add(Me.RadioButtonIntGateTrig2)
        Me.GroupBox1.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Underline, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.GroupBox1.Location = New System.Drawing.Point(16, 11)
        Me.GroupBox1.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Padding = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.GroupBox1.Size = New System.Drawing.Size(127, 71)
        Me.GroupBox1.TabIndex = 87
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "Internal: SOP event"
        '
        'RadioButtonIntGateTrig0
        '
        Me.RadioButtonIntGateTrig0.AutoSize = True
        Me.RadioButtonIntGateTrig0.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.RadioButtonIntGateTrig0.Location = New System.Drawing.Point(7, 17)
        Me.RadioButtonIntGateTrig0.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.RadioButtonIntGateTrig0.Name = "RadioButtonIntGateTrig0"
        Me.RadioButtonIntGateTrig0.Size = New System.Drawing.Size(66, 17)
        Me.RadioButtonIntGateTrig0.TabIndex = 87
        Me.RadioButtonIntGateTrig0.Text = "Disabled"
        Me.RadioButtonIntGateTrig0.UseVisualStyleBackColor = True
        '
        'RadioButtonIntGateTrig1
        '
        Me.RadioButtonIntGateTrig1.AutoSize = True
        Me.RadioButtonIntGateTrig1.Checked = True
        Me.RadioButtonIntGateTrig1.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.RadioButtonIntGateTrig1.Location = New System.Drawing.Point(7, 34)
        Me.RadioButtonIntGateTrig1.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.RadioButtonIntGateTrig1.Name = "RadioButtonIntGateTrig1"
        Me.RadioButtonIntGateTrig1.Size = New System.Drawing.Size(72, 17)
        Me.RadioButtonIntGateTrig1.TabIndex = 84
        Me.RadioButtonIntGateTrig1.TabStop = True
        Me.RadioButtonIntGateTrig1.Text = "Triggering"
        Me.RadioButtonIntGateTrig1.UseVisualStyleBackColor = True
        '
        'RadioButtonIntGateTrig2
        '
        Me.RadioButtonIntGateTrig2.AutoSize = True
        Me.RadioButtonIntGateTrig2.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.RadioButtonIntGateTrig2.Location = New System.Drawing.Point(7, 52)
        Me.RadioButtonIntGateTrig2.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.RadioButtonIntGateTrig2.Name = "RadioButtonIntGateTrig2"
        Me.RadioButtonIntGateTrig2.Size = New System.Drawing.Size(56, 17)
        Me.RadioButtonIntGateTrig2.TabIndex = 85
        Me.RadioButtonIntGateTrig2.Text = "Gating"
        Me.RadioButtonIntGateTrig2.UseVisualStyleBackColor = True
        '
        'TabPage3
        '
        Me.TabPage3.Controls.Add(Me.LabelWarningDelay)
        Me.TabPage3.Controls.Add(Me.Label19)
        Me.TabPage3.Controls.Add(Me.NumBox_Reference_Tau)
        Me.TabPage3.Controls.Add(Me.NumBox_Reference_ClkExp)
        Me.TabPage3.Controls.Add(Me.Label10)
        Me.TabPage3.Controls.Add(Me.Label_Reference_Delay)
        Me.TabPage3.Controls.Add(Me.Label9)
        Me.TabPage3.Controls.Add(Me.TabControl2)
        Me.TabPage3.Location = New System.Drawing.Point(4, 22)
        Me.TabPage3.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.TabPage3.Name = "TabPage3"
        Me.TabPage3.Padding = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.TabPage3.Size = New System.Drawing.Size(466, 242)
        Me.TabPage3.TabIndex = 2
        Me.TabPage3.Text = "Internal Trigger"
        Me.TabPage3.UseVisualStyleBackColor = True
        '
        'LabelWarningDelay
        '
        Me.LabelWarningDelay.AutoSize = True
        Me.LabelWarningDelay.ForeColor = System.Drawing.Color.Red
        Me.LabelWarningDelay.Location = New System.Drawing.Point(179, 30)
        Me.LabelWarningDelay.Name = "LabelWarningDelay"
        Me.LabelWarningDelay.Size = New System.Drawing.Size(196, 13)
        Me.LabelWarningDelay.TabIndex = 40
        Me.LabelWarningDelay.Text = ">>Warning: ClkExp smaller than ATE!<<"
        '
        'Label19
        '
        Me.Label19.AutoSize = True
        Me.Label19.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Underline, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label19.Location = New System.Drawing.Point(151, 9)
        Me.Label19.Name = "Label19"
        Me.Label19.Size = New System.Drawing.Size(37, 13)
        Me.Label19.TabIndex = 52
        Me.Label19.Text = "Delay:"
        '
        'TabControl2
        '
        Me.TabControl2.Controls.Add(Me.TabPage8)
        Me.TabControl2.Controls.Add(Me.TabPage7)
        Me.TabControl2.Location = New System.Drawing.Point(6, 38)
        Me.TabControl2.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.TabControl2.Name = "TabControl2"
        Me.TabControl2.SelectedIndex = 0
        Me.TabControl2.Size = New System.Drawing.Size(424, 201)
        Me.TabControl2.TabIndex = 51
        '
        'TabPage8
        '
        Me.TabPage8.Controls.Add(Me.GroupBoxPowerTransients)
        Me.TabPage8.Controls.Add(Me.NumBox_PowThreshold)
        Me.TabPage8.Controls.Add(Me.Label25)
        Me.TabPage8.Controls.Add(Me.Label24)
        Me.TabPage8.Controls.Add(Me.Label23)
        Me.TabPage8.Controls.Add(Me.Label21)
        Me.TabPage8.Controls.Add(Me.RadioButtonPowThresh)
        Me.TabPage8.Controls.Add(Me.Button_Set_Current_Pow)
        Me.TabPage8.Controls.Add(Me.NumBox_PowTarget)
        Me.TabPage8.Location = New System.Drawing.Point(4, 22)
        Me.TabPage8.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.TabPage8.Name = "TabPage8"
        Me.TabPage8.Padding = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.TabPage8.Size = New System.Drawing.Size(416, 175)
        Me.TabPage8.TabIndex = 1
        Me.TabPage8.Text = "Power Event"
        Me.TabPage8.UseVisualStyleBackColor = True
        '
        'GroupBoxPowerTransients
        '
        Me.GroupBoxPowerTransients.Controls.Add(Me.RadioButtonPowTrans)
        Me.GroupBoxPowerTransients.Controls.Add(Me.NumericUpDown_PowTransFact)
        Me.GroupBoxPowerTransients.Controls.Add(Me.Label20)
        Me.GroupBoxPowerTransients.Location = New System.Drawing.Point(6, 19)
        Me.GroupBoxPowerTransients.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.GroupBoxPowerTransients.Name = "GroupBoxPowerTransients"
        Me.GroupBoxPowerTransients.Padding = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.GroupBoxPowerTransients.Size = New System.Drawing.Size(404, 44)
        Me.GroupBoxPowerTransients.TabIndex = 52
        Me.GroupBoxPowerTransients.TabStop = False
        '
        'RadioButtonPowTrans
        '
        Me.RadioButtonPowTrans.AutoSize = True
        Me.RadioButtonPowTrans.Location = New System.Drawing.Point(13, 13)
        Me.RadioButtonPowTrans.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.RadioButtonPowTrans.Name = "RadioButtonPowTrans"
        Me.RadioButtonPowTrans.Size = New System.Drawing.Size(126, 17)
        Me.RadioButtonPowTrans.TabIndex = 48
        Me.RadioButtonPowTrans.Text = "Gradient Detection: ±"
        Me.RadioButtonPowTrans.UseVisualStyleBackColor = True
        '
        'NumericUpDown_PowTransFact
        '
        Me.NumericUpDown_PowTransFact.DecimalPlaces = 2
        Me.NumericUpDown_PowTransFact.Increment = New Decimal(New Integer() {1, 0, 0, 131072})
        Me.NumericUpDown_PowTransFact.Location = New System.Drawing.Point(140, 13)
        Me.NumericUpDown_PowTransFact.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.NumericUpDown_PowTransFact.Maximum = New Decimal(New Integer() {15, 0, 0, 0})
        Me.NumericUpDown_PowTransFact.Name = "NumericUpDown_PowTransFact"
        Me.NumericUpDown_PowTransFact.Size = New System.Drawing.Size(52, 20)
        Me.NumericUpDown_PowTransFact.TabIndex = 50
        Me.NumericUpDown_PowTransFact.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        Me.NumericUpDown_PowTransFact.Value = New Decimal(New Integer() {1, 0, 0, 65536})
        '
        'Label20
        '
        Me.Label20.AutoSize = True
        Me.Label20.Location = New System.Drawing.Point(198, 15)
        Me.Label20.Name = "Label20"
        Me.Label20.Size = New System.Drawing.Size(151, 13)
        Me.Label20.TabIndex = 51
        Me.Label20.Text = "dB within Delay Time Constant"
        '
        'NumBox_PowThreshold
        '
        Me.NumBox_PowThreshold.Increment = New Decimal(New Integer() {100, 0, 0, 0})
        Me.NumBox_PowThreshold.Location = New System.Drawing.Point(172, 91)
        Me.NumBox_PowThreshold.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.NumBox_PowThreshold.Maximum = New Decimal(New Integer() {100000, 0, 0, 0})
        Me.NumBox_PowThreshold.Name = "NumBox_PowThreshold"
        Me.NumBox_PowThreshold.Size = New System.Drawing.Size(59, 20)
        Me.NumBox_PowThreshold.TabIndex = 0
        Me.NumBox_PowThreshold.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        Me.NumBox_PowThreshold.Value = New Decimal(New Integer() {100, 0, 0, 0})
        '
        'Label25
        '
        Me.Label25.AutoSize = True
        Me.Label25.Location = New System.Drawing.Point(55, 95)
        Me.Label25.Name = "Label25"
        Me.Label25.Size = New System.Drawing.Size(115, 13)
        Me.Label25.TabIndex = 43
        Me.Label25.Text = "Deviation Tolerance: ±"
        '
        'Label24
        '
        Me.Label24.AutoSize = True
        Me.Label24.Location = New System.Drawing.Point(126, 119)
        Me.Label24.Name = "Label24"
        Me.Label24.Size = New System.Drawing.Size(41, 13)
        Me.Label24.TabIndex = 42
        Me.Label24.Text = "Target:"
        '
        'Label23
        '
        Me.Label23.AutoSize = True
        Me.Label23.Location = New System.Drawing.Point(236, 119)
        Me.Label23.Name = "Label23"
        Me.Label23.Size = New System.Drawing.Size(24, 13)
        Me.Label23.TabIndex = 41
        Me.Label23.Text = "µW"
        '
        'Label21
        '
        Me.Label21.AutoSize = True
        Me.Label21.Location = New System.Drawing.Point(236, 95)
        Me.Label21.Name = "Label21"
        Me.Label21.Size = New System.Drawing.Size(24, 13)
        Me.Label21.TabIndex = 40
        Me.Label21.Text = "µW"
        '
        'RadioButtonPowThresh
        '
        Me.RadioButtonPowThresh.AutoSize = True
        Me.RadioButtonPowThresh.Checked = True
        Me.RadioButtonPowThresh.Location = New System.Drawing.Point(19, 69)
        Me.RadioButtonPowThresh.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.RadioButtonPowThresh.Name = "RadioButtonPowThresh"
        Me.RadioButtonPowThresh.Size = New System.Drawing.Size(122, 17)
        Me.RadioButtonPowThresh.TabIndex = 49
        Me.RadioButtonPowThresh.TabStop = True
        Me.RadioButtonPowThresh.Text = "Deviation Detection:"
        Me.RadioButtonPowThresh.UseVisualStyleBackColor = True
        '
        'Button_Set_Current_Pow
        '
        Me.Button_Set_Current_Pow.Location = New System.Drawing.Point(262, 113)
        Me.Button_Set_Current_Pow.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.Button_Set_Current_Pow.Name = "Button_Set_Current_Pow"
        Me.Button_Set_Current_Pow.Size = New System.Drawing.Size(84, 22)
        Me.Button_Set_Current_Pow.TabIndex = 31
        Me.Button_Set_Current_Pow.Text = "Set Curr. Pow."
        Me.Button_Set_Current_Pow.UseVisualStyleBackColor = True
        '
        'NumBox_PowTarget
        '
        Me.NumBox_PowTarget.Increment = New Decimal(New Integer() {100, 0, 0, 0})
        Me.NumBox_PowTarget.Location = New System.Drawing.Point(171, 116)
        Me.NumBox_PowTarget.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.NumBox_PowTarget.Maximum = New Decimal(New Integer() {100000, 0, 0, 0})
        Me.NumBox_PowTarget.Name = "NumBox_PowTarget"
        Me.NumBox_PowTarget.Size = New System.Drawing.Size(60, 20)
        Me.NumBox_PowTarget.TabIndex = 1
        Me.NumBox_PowTarget.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        Me.NumBox_PowTarget.Value = New Decimal(New Integer() {1000, 0, 0, 0})
        '
        'TabPage7
        '
        Me.TabPage7.Controls.Add(Me.Button_Set_Opposite_SOP)
        Me.TabPage7.Controls.Add(Me.ProgressBarTrigger)
        Me.TabPage7.Controls.Add(Me.Label11)
        Me.TabPage7.Controls.Add(Me.Label_Current_Trigger_Signal)
        Me.TabPage7.Controls.Add(Me.RadioButton_Delayed_Reference)
        Me.TabPage7.Controls.Add(Me.Label32)
        Me.TabPage7.Controls.Add(Me.ComboBox_Reference_SOP)
        Me.TabPage7.Controls.Add(Me.PowerThreshForSOPTRig)
        Me.TabPage7.Controls.Add(Me.Label5)
        Me.TabPage7.Controls.Add(Me.Label8)
        Me.TabPage7.Controls.Add(Me.Button_Set_Current_SOP)
        Me.TabPage7.Controls.Add(Me.Label6)
        Me.TabPage7.Controls.Add(Me.Numbox_SOPTrigger_Threshold)
        Me.TabPage7.Controls.Add(Me.Label16)
        Me.TabPage7.Controls.Add(Me.Label_Threshold_In_Radians)
        Me.TabPage7.Controls.Add(Me.RadioButton_External_Reference)
        Me.TabPage7.Controls.Add(Me.LabelThresKrads)
        Me.TabPage7.Controls.Add(Me.Label_ReferenceSOP)
        Me.TabPage7.Controls.Add(Me.Button_Set_Reference_SOP)
        Me.TabPage7.Location = New System.Drawing.Point(4, 22)
        Me.TabPage7.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.TabPage7.Name = "TabPage7"
        Me.TabPage7.Padding = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.TabPage7.Size = New System.Drawing.Size(416, 175)
        Me.TabPage7.TabIndex = 0
        Me.TabPage7.Text = "SOP Event"
        Me.TabPage7.UseVisualStyleBackColor = True
        '
        'Button_Set_Opposite_SOP
        '
        Me.Button_Set_Opposite_SOP.Location = New System.Drawing.Point(318, 143)
        Me.Button_Set_Opposite_SOP.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.Button_Set_Opposite_SOP.Name = "Button_Set_Opposite_SOP"
        Me.Button_Set_Opposite_SOP.Size = New System.Drawing.Size(84, 22)
        Me.Button_Set_Opposite_SOP.TabIndex = 107
        Me.Button_Set_Opposite_SOP.Text = "Set Opp. SOP"
        Me.Button_Set_Opposite_SOP.UseVisualStyleBackColor = True
        '
        'ProgressBarTrigger
        '
        Me.ProgressBarTrigger.Location = New System.Drawing.Point(42, 57)
        Me.ProgressBarTrigger.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.ProgressBarTrigger.Name = "ProgressBarTrigger"
        Me.ProgressBarTrigger.Size = New System.Drawing.Size(330, 12)
        Me.ProgressBarTrigger.TabIndex = 106
        '
        'Label32
        '
        Me.Label32.AutoSize = True
        Me.Label32.Location = New System.Drawing.Point(369, 9)
        Me.Label32.Name = "Label32"
        Me.Label32.Size = New System.Drawing.Size(24, 13)
        Me.Label32.TabIndex = 50
        Me.Label32.Text = "µW"
        '
        'PowerThreshForSOPTRig
        '
        Me.PowerThreshForSOPTRig.Increment = New Decimal(New Integer() {100, 0, 0, 0})
        Me.PowerThreshForSOPTRig.Location = New System.Drawing.Point(305, 6)
        Me.PowerThreshForSOPTRig.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.PowerThreshForSOPTRig.Maximum = New Decimal(New Integer() {65000, 0, 0, 0})
        Me.PowerThreshForSOPTRig.Name = "PowerThreshForSOPTRig"
        Me.PowerThreshForSOPTRig.Size = New System.Drawing.Size(60, 20)
        Me.PowerThreshForSOPTRig.TabIndex = 48
        Me.PowerThreshForSOPTRig.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        Me.PowerThreshForSOPTRig.Value = New Decimal(New Integer() {1, 0, 0, 0})
        '
        'Label8
        '
        Me.Label8.AutoSize = True
        Me.Label8.Location = New System.Drawing.Point(154, 9)
        Me.Label8.Name = "Label8"
        Me.Label8.Size = New System.Drawing.Size(147, 13)
        Me.Label8.TabIndex = 49
        Me.Label8.Text = "Trigger Signal Power Thresh.:"
        '
        'Label16
        '
        Me.Label16.AutoSize = True
        Me.Label16.Location = New System.Drawing.Point(166, 102)
        Me.Label16.Name = "Label16"
        Me.Label16.Size = New System.Drawing.Size(117, 13)
        Me.Label16.TabIndex = 39
        Me.Label16.Text = "Corresp. SOP variation:"
        '
        'LabelThresKrads
        '
        Me.LabelThresKrads.AutoSize = True
        Me.LabelThresKrads.Location = New System.Drawing.Point(286, 102)
        Me.LabelThresKrads.Name = "LabelThresKrads"
        Me.LabelThresKrads.Size = New System.Drawing.Size(65, 13)
        Me.LabelThresKrads.TabIndex = 38
        Me.LabelThresKrads.Text = "1000 krad/s"
        '
        'TabPage4
        '
        Me.TabPage4.Controls.Add(Me.GroupBoxPDLCalibration)
        Me.TabPage4.Controls.Add(Me.GroupBox6)
        Me.TabPage4.Controls.Add(Me.ButtonResetDarkCurrent)
        Me.TabPage4.Controls.Add(Me.ButtonWriteCalToFlash)
        Me.TabPage4.Controls.Add(Me.GroupBoxUserCalibration)
        Me.TabPage4.Controls.Add(Me.RadioButtonExtCalibration)
        Me.TabPage4.Controls.Add(Me.RadioButtonFactoryCalibration)
        Me.TabPage4.Location = New System.Drawing.Point(4, 22)
        Me.TabPage4.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.TabPage4.Name = "TabPage4"
        Me.TabPage4.Padding = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.TabPage4.Size = New System.Drawing.Size(466, 242)
        Me.TabPage4.TabIndex = 3
        Me.TabPage4.Text = "Calibration"
        Me.TabPage4.UseVisualStyleBackColor = True
        '
        'GroupBoxPDLCalibration
        '
        Me.GroupBoxPDLCalibration.Controls.Add(Me.CheckBoxCalPDL)
        Me.GroupBoxPDLCalibration.Controls.Add(Me.CheckBoxCalDOP)
        Me.GroupBoxPDLCalibration.Controls.Add(Me.ButtonCalDUTPDL)
        Me.GroupBoxPDLCalibration.Controls.Add(Me.ButtonClearDUTPDL)
        Me.GroupBoxPDLCalibration.Controls.Add(Me.ButtonLoadFromFile)
        Me.GroupBoxPDLCalibration.Controls.Add(Me.ButtonSaveToFile)
        Me.GroupBoxPDLCalibration.Controls.Add(Me.ButtonCalInputPDL)
        Me.GroupBoxPDLCalibration.Location = New System.Drawing.Point(249, 90)
        Me.GroupBoxPDLCalibration.Name = "GroupBoxPDLCalibration"
        Me.GroupBoxPDLCalibration.Size = New System.Drawing.Size(201, 142)
        Me.GroupBoxPDLCalibration.TabIndex = 94
        Me.GroupBoxPDLCalibration.TabStop = False
        Me.GroupBoxPDLCalibration.Text = "DOP/PDL Recalibration"
        '
        'CheckBoxCalPDL
        '
        Me.CheckBoxCalPDL.AutoSize = True
        Me.CheckBoxCalPDL.Checked = True
        Me.CheckBoxCalPDL.CheckState = System.Windows.Forms.CheckState.Checked
        Me.CheckBoxCalPDL.Location = New System.Drawing.Point(142, 24)
        Me.CheckBoxCalPDL.Name = "CheckBoxCalPDL"
        Me.CheckBoxCalPDL.Size = New System.Drawing.Size(47, 17)
        Me.CheckBoxCalPDL.TabIndex = 41
        Me.CheckBoxCalPDL.Text = "PDL"
        Me.CheckBoxCalPDL.UseVisualStyleBackColor = True
        '
        'CheckBoxCalDOP
        '
        Me.CheckBoxCalDOP.AutoSize = True
        Me.CheckBoxCalDOP.Checked = True
        Me.CheckBoxCalDOP.CheckState = System.Windows.Forms.CheckState.Checked
        Me.CheckBoxCalDOP.Location = New System.Drawing.Point(97, 24)
        Me.CheckBoxCalDOP.Name = "CheckBoxCalDOP"
        Me.CheckBoxCalDOP.Size = New System.Drawing.Size(49, 17)
        Me.CheckBoxCalDOP.TabIndex = 40
        Me.CheckBoxCalDOP.Text = "DOP"
        Me.CheckBoxCalDOP.UseVisualStyleBackColor = True
        '
        'ButtonCalDUTPDL
        '
        Me.ButtonCalDUTPDL.Enabled = False
        Me.ButtonCalDUTPDL.Location = New System.Drawing.Point(14, 51)
        Me.ButtonCalDUTPDL.Name = "ButtonCalDUTPDL"
        Me.ButtonCalDUTPDL.Size = New System.Drawing.Size(77, 23)
        Me.ButtonCalDUTPDL.TabIndex = 14
        Me.ButtonCalDUTPDL.Text = "Cal. DUT"
        Me.ButtonCalDUTPDL.UseVisualStyleBackColor = True
        '
        'ButtonClearDUTPDL
        '
        Me.ButtonClearDUTPDL.Location = New System.Drawing.Point(97, 51)
        Me.ButtonClearDUTPDL.Name = "ButtonClearDUTPDL"
        Me.ButtonClearDUTPDL.Size = New System.Drawing.Size(72, 23)
        Me.ButtonClearDUTPDL.TabIndex = 13
        Me.ButtonClearDUTPDL.Text = "Clear Cal."
        Me.ButtonClearDUTPDL.UseVisualStyleBackColor = True
        '
        'ButtonLoadFromFile
        '
        Me.ButtonLoadFromFile.Location = New System.Drawing.Point(14, 110)
        Me.ButtonLoadFromFile.Name = "ButtonLoadFromFile"
        Me.ButtonLoadFromFile.Size = New System.Drawing.Size(155, 23)
        Me.ButtonLoadFromFile.TabIndex = 11
        Me.ButtonLoadFromFile.Text = "Load from PC file to PM1000"
        Me.ButtonLoadFromFile.UseVisualStyleBackColor = True
        '
        'ButtonSaveToFile
        '
        Me.ButtonSaveToFile.Location = New System.Drawing.Point(14, 80)
        Me.ButtonSaveToFile.Name = "ButtonSaveToFile"
        Me.ButtonSaveToFile.Size = New System.Drawing.Size(155, 23)
        Me.ButtonSaveToFile.TabIndex = 10
        Me.ButtonSaveToFile.Text = "Save from PM1000 to PC file"
        Me.ButtonSaveToFile.UseVisualStyleBackColor = True
        '
        'ButtonCalInputPDL
        '
        Me.ButtonCalInputPDL.Location = New System.Drawing.Point(14, 23)
        Me.ButtonCalInputPDL.Name = "ButtonCalInputPDL"
        Me.ButtonCalInputPDL.Size = New System.Drawing.Size(77, 23)
        Me.ButtonCalInputPDL.TabIndex = 9
        Me.ButtonCalInputPDL.Text = "Cal. INPUT "
        Me.ButtonCalInputPDL.UseVisualStyleBackColor = True
        '
        'GroupBox6
        '
        Me.GroupBox6.Controls.Add(Me.CheckBoxHeatEnable)
        Me.GroupBox6.Controls.Add(Me.NumericFanHysteresis)
        Me.GroupBox6.Controls.Add(Me.Label43)
        Me.GroupBox6.Controls.Add(Me.NumericFanSetpoint)
        Me.GroupBox6.Controls.Add(Me.NumericHeatSetpoint)
        Me.GroupBox6.Controls.Add(Me.LabelCurrTemp)
        Me.GroupBox6.Controls.Add(Me.Label40)
        Me.GroupBox6.Controls.Add(Me.Label39)
        Me.GroupBox6.Location = New System.Drawing.Point(217, 9)
        Me.GroupBox6.Name = "GroupBox6"
        Me.GroupBox6.Size = New System.Drawing.Size(234, 72)
        Me.GroupBox6.TabIndex = 95
        Me.GroupBox6.TabStop = False
        Me.GroupBox6.Text = "Temperature Control"
        '
        'CheckBoxHeatEnable
        '
        Me.CheckBoxHeatEnable.AutoSize = True
        Me.CheckBoxHeatEnable.Location = New System.Drawing.Point(140, 29)
        Me.CheckBoxHeatEnable.Name = "CheckBoxHeatEnable"
        Me.CheckBoxHeatEnable.Size = New System.Drawing.Size(59, 17)
        Me.CheckBoxHeatEnable.TabIndex = 39
        Me.CheckBoxHeatEnable.Text = "Enable"
        Me.CheckBoxHeatEnable.UseVisualStyleBackColor = True
        '
        'NumericFanHysteresis
        '
        Me.NumericFanHysteresis.Location = New System.Drawing.Point(185, 46)
        Me.NumericFanHysteresis.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.NumericFanHysteresis.Maximum = New Decimal(New Integer() {4, 0, 0, 0})
        Me.NumericFanHysteresis.Name = "NumericFanHysteresis"
        Me.NumericFanHysteresis.Size = New System.Drawing.Size(37, 20)
        Me.NumericFanHysteresis.TabIndex = 38
        Me.NumericFanHysteresis.Value = New Decimal(New Integer() {4, 0, 0, 0})
        '
        'Label43
        '
        Me.Label43.AutoSize = True
        Me.Label43.Location = New System.Drawing.Point(137, 48)
        Me.Label43.Name = "Label43"
        Me.Label43.Size = New System.Drawing.Size(48, 13)
        Me.Label43.TabIndex = 37
        Me.Label43.Text = "Hyst. °C:"
        '
        'NumericFanSetpoint
        '
        Me.NumericFanSetpoint.Location = New System.Drawing.Point(94, 46)
        Me.NumericFanSetpoint.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.NumericFanSetpoint.Maximum = New Decimal(New Integer() {63, 0, 0, 0})
        Me.NumericFanSetpoint.Name = "NumericFanSetpoint"
        Me.NumericFanSetpoint.Size = New System.Drawing.Size(37, 20)
        Me.NumericFanSetpoint.TabIndex = 36
        Me.NumericFanSetpoint.Value = New Decimal(New Integer() {45, 0, 0, 0})
        '
        'NumericHeatSetpoint
        '
        Me.NumericHeatSetpoint.Location = New System.Drawing.Point(94, 26)
        Me.NumericHeatSetpoint.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.NumericHeatSetpoint.Maximum = New Decimal(New Integer() {63, 0, 0, 0})
        Me.NumericHeatSetpoint.Name = "NumericHeatSetpoint"
        Me.NumericHeatSetpoint.Size = New System.Drawing.Size(37, 20)
        Me.NumericHeatSetpoint.TabIndex = 35
        Me.NumericHeatSetpoint.Value = New Decimal(New Integer() {40, 0, 0, 0})
        '
        'LabelCurrTemp
        '
        Me.LabelCurrTemp.AutoSize = True
        Me.LabelCurrTemp.Location = New System.Drawing.Point(186, 9)
        Me.LabelCurrTemp.Name = "LabelCurrTemp"
        Me.LabelCurrTemp.Size = New System.Drawing.Size(42, 13)
        Me.LabelCurrTemp.TabIndex = 2
        Me.LabelCurrTemp.Text = "32.1 °C"
        '
        'Label40
        '
        Me.Label40.AutoSize = True
        Me.Label40.Location = New System.Drawing.Point(12, 48)
        Me.Label40.Name = "Label40"
        Me.Label40.Size = New System.Drawing.Size(84, 13)
        Me.Label40.TabIndex = 1
        Me.Label40.Text = "Fan Setpoint °C:"
        '
        'Label39
        '
        Me.Label39.AutoSize = True
        Me.Label39.Location = New System.Drawing.Point(7, 29)
        Me.Label39.Name = "Label39"
        Me.Label39.Size = New System.Drawing.Size(89, 13)
        Me.Label39.TabIndex = 0
        Me.Label39.Text = "Heat Setpoint °C:"
        '
        'ButtonResetDarkCurrent
        '
        Me.ButtonResetDarkCurrent.Location = New System.Drawing.Point(22, 180)
        Me.ButtonResetDarkCurrent.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.ButtonResetDarkCurrent.Name = "ButtonResetDarkCurrent"
        Me.ButtonResetDarkCurrent.Size = New System.Drawing.Size(176, 22)
        Me.ButtonResetDarkCurrent.TabIndex = 93
        Me.ButtonResetDarkCurrent.Text = "Reset Dark Current"
        Me.ButtonResetDarkCurrent.UseVisualStyleBackColor = True
        '
        'ButtonWriteCalToFlash
        '
        Me.ButtonWriteCalToFlash.Location = New System.Drawing.Point(22, 210)
        Me.ButtonWriteCalToFlash.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.ButtonWriteCalToFlash.Name = "ButtonWriteCalToFlash"
        Me.ButtonWriteCalToFlash.Size = New System.Drawing.Size(176, 22)
        Me.ButtonWriteCalToFlash.TabIndex = 92
        Me.ButtonWriteCalToFlash.Text = "Rewrite PM1000 Flash Memory"
        Me.ButtonWriteCalToFlash.UseVisualStyleBackColor = True
        '
        'GroupBoxUserCalibration
        '
        Me.GroupBoxUserCalibration.Controls.Add(Me.ButtonCopyCalFromFactory)
        Me.GroupBoxUserCalibration.Controls.Add(Me.ButtonSaveCalToFile)
        Me.GroupBoxUserCalibration.Controls.Add(Me.ButtonLoadCalFromFile)
        Me.GroupBoxUserCalibration.Enabled = False
        Me.GroupBoxUserCalibration.Location = New System.Drawing.Point(29, 58)
        Me.GroupBoxUserCalibration.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.GroupBoxUserCalibration.Name = "GroupBoxUserCalibration"
        Me.GroupBoxUserCalibration.Padding = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.GroupBoxUserCalibration.Size = New System.Drawing.Size(169, 114)
        Me.GroupBoxUserCalibration.TabIndex = 2
        Me.GroupBoxUserCalibration.TabStop = False
        Me.GroupBoxUserCalibration.Text = "User Calibration Options:"
        '
        'ButtonCopyCalFromFactory
        '
        Me.ButtonCopyCalFromFactory.Location = New System.Drawing.Point(8, 21)
        Me.ButtonCopyCalFromFactory.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.ButtonCopyCalFromFactory.Name = "ButtonCopyCalFromFactory"
        Me.ButtonCopyCalFromFactory.Size = New System.Drawing.Size(155, 23)
        Me.ButtonCopyCalFromFactory.TabIndex = 92
        Me.ButtonCopyCalFromFactory.Text = "Copy from Factory Calibration"
        Me.ButtonCopyCalFromFactory.UseVisualStyleBackColor = True
        '
        'ButtonSaveCalToFile
        '
        Me.ButtonSaveCalToFile.Location = New System.Drawing.Point(8, 50)
        Me.ButtonSaveCalToFile.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.ButtonSaveCalToFile.Name = "ButtonSaveCalToFile"
        Me.ButtonSaveCalToFile.Size = New System.Drawing.Size(155, 23)
        Me.ButtonSaveCalToFile.TabIndex = 91
        Me.ButtonSaveCalToFile.Text = "Save from PM1000 to PC File"
        Me.ButtonSaveCalToFile.UseVisualStyleBackColor = True
        '
        'ButtonLoadCalFromFile
        '
        Me.ButtonLoadCalFromFile.Location = New System.Drawing.Point(8, 80)
        Me.ButtonLoadCalFromFile.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.ButtonLoadCalFromFile.Name = "ButtonLoadCalFromFile"
        Me.ButtonLoadCalFromFile.Size = New System.Drawing.Size(155, 23)
        Me.ButtonLoadCalFromFile.TabIndex = 90
        Me.ButtonLoadCalFromFile.Text = "Load from PC File to PM1000"
        Me.ButtonLoadCalFromFile.UseVisualStyleBackColor = True
        '
        'RadioButtonExtCalibration
        '
        Me.RadioButtonExtCalibration.AutoSize = True
        Me.RadioButtonExtCalibration.Location = New System.Drawing.Point(14, 33)
        Me.RadioButtonExtCalibration.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.RadioButtonExtCalibration.Name = "RadioButtonExtCalibration"
        Me.RadioButtonExtCalibration.Size = New System.Drawing.Size(99, 17)
        Me.RadioButtonExtCalibration.TabIndex = 1
        Me.RadioButtonExtCalibration.Text = "User Calibration"
        Me.RadioButtonExtCalibration.UseVisualStyleBackColor = True
        '
        'RadioButtonFactoryCalibration
        '
        Me.RadioButtonFactoryCalibration.AutoSize = True
        Me.RadioButtonFactoryCalibration.Checked = True
        Me.RadioButtonFactoryCalibration.Location = New System.Drawing.Point(14, 7)
        Me.RadioButtonFactoryCalibration.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.RadioButtonFactoryCalibration.Name = "RadioButtonFactoryCalibration"
        Me.RadioButtonFactoryCalibration.Size = New System.Drawing.Size(112, 17)
        Me.RadioButtonFactoryCalibration.TabIndex = 0
        Me.RadioButtonFactoryCalibration.TabStop = True
        Me.RadioButtonFactoryCalibration.Text = "Factory Calibration"
        Me.RadioButtonFactoryCalibration.UseVisualStyleBackColor = True
        '
        'TabPage5
        '
        Me.TabPage5.Controls.Add(Me.GroupBox4)
        Me.TabPage5.Controls.Add(Me.GroupBox_Mueller)
        Me.TabPage5.Controls.Add(Me.Label14)
        Me.TabPage5.Controls.Add(Me.GroupBox_PDL)
        Me.TabPage5.Controls.Add(Me.Button_EPS_Connect)
        Me.TabPage5.Controls.Add(Me.Button_EPS_Refresh)
        Me.TabPage5.Controls.Add(Me.ComboBox_EPS_List)
        Me.TabPage5.Location = New System.Drawing.Point(4, 22)
        Me.TabPage5.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.TabPage5.Name = "TabPage5"
        Me.TabPage5.Padding = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.TabPage5.Size = New System.Drawing.Size(466, 242)
        Me.TabPage5.TabIndex = 4
        Me.TabPage5.Text = "Device Test"
        Me.TabPage5.UseVisualStyleBackColor = True
        '
        'GroupBox4
        '
        Me.GroupBox4.Controls.Add(Me.CheckBoxSwitch3)
        Me.GroupBox4.Controls.Add(Me.CheckBoxSwitch2)
        Me.GroupBox4.Controls.Add(Me.CheckBoxSwitch1)
        Me.GroupBox4.Location = New System.Drawing.Point(199, 59)
        Me.GroupBox4.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.GroupBox4.Name = "GroupBox4"
        Me.GroupBox4.Padding = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.GroupBox4.Size = New System.Drawing.Size(168, 77)
        Me.GroupBox4.TabIndex = 96
        Me.GroupBox4.TabStop = False
        Me.GroupBox4.Text = "Optional Optical Switches"
        '
        'CheckBoxSwitch3
        '
        Me.CheckBoxSwitch3.AutoSize = True
        Me.CheckBoxSwitch3.Location = New System.Drawing.Point(12, 57)
        Me.CheckBoxSwitch3.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.CheckBoxSwitch3.Name = "CheckBoxSwitch3"
        Me.CheckBoxSwitch3.Size = New System.Drawing.Size(148, 17)
        Me.CheckBoxSwitch3.TabIndex = 2
        Me.CheckBoxSwitch3.Text = "Switch3 (custom function)"
        Me.CheckBoxSwitch3.UseVisualStyleBackColor = True
        '
        'CheckBoxSwitch2
        '
        Me.CheckBoxSwitch2.AutoSize = True
        Me.CheckBoxSwitch2.Location = New System.Drawing.Point(12, 37)
        Me.CheckBoxSwitch2.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.CheckBoxSwitch2.Name = "CheckBoxSwitch2"
        Me.CheckBoxSwitch2.Size = New System.Drawing.Size(134, 17)
        Me.CheckBoxSwitch2.TabIndex = 1
        Me.CheckBoxSwitch2.Text = "Switch2 (Forw/Backw)"
        Me.CheckBoxSwitch2.UseVisualStyleBackColor = True
        '
        'CheckBoxSwitch1
        '
        Me.CheckBoxSwitch1.AutoSize = True
        Me.CheckBoxSwitch1.Location = New System.Drawing.Point(12, 17)
        Me.CheckBoxSwitch1.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.CheckBoxSwitch1.Name = "CheckBoxSwitch1"
        Me.CheckBoxSwitch1.Size = New System.Drawing.Size(118, 17)
        Me.CheckBoxSwitch1.TabIndex = 0
        Me.CheckBoxSwitch1.Text = "Switch1 (Ref/DUT)"
        Me.CheckBoxSwitch1.UseVisualStyleBackColor = True
        '
        'GroupBox_Mueller
        '
        Me.GroupBox_Mueller.Controls.Add(Me.Button_Table_Stop)
        Me.GroupBox_Mueller.Controls.Add(Me.CheckBoxSetNormAfterRefMeas)
        Me.GroupBox_Mueller.Controls.Add(Me.ComboBoxDwellTime)
        Me.GroupBox_Mueller.Controls.Add(Me.Label28)
        Me.GroupBox_Mueller.Controls.Add(Me.ComboBoxIStates)
        Me.GroupBox_Mueller.Controls.Add(Me.Button_Sweep_LU1000)
        Me.GroupBox_Mueller.Controls.Add(Me.Button_Mueller_REF)
        Me.GroupBox_Mueller.Controls.Add(Me.ButtonDUTDelayMeas)
        Me.GroupBox_Mueller.Controls.Add(Me.CheckBoxDispTable)
        Me.GroupBox_Mueller.Controls.Add(Me.CheckBoxSyncBNC1)
        Me.GroupBox_Mueller.Controls.Add(Me.Label17)
        Me.GroupBox_Mueller.Controls.Add(Me.Button_Mueller_DUT)
        Me.GroupBox_Mueller.Controls.Add(Me.Button_Mueller_GEN)
        Me.GroupBox_Mueller.Enabled = False
        Me.GroupBox_Mueller.Location = New System.Drawing.Point(16, 132)
        Me.GroupBox_Mueller.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.GroupBox_Mueller.Name = "GroupBox_Mueller"
        Me.GroupBox_Mueller.Padding = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.GroupBox_Mueller.Size = New System.Drawing.Size(444, 108)
        Me.GroupBox_Mueller.TabIndex = 95
        Me.GroupBox_Mueller.TabStop = False
        Me.GroupBox_Mueller.Text = "Mueller Matrix Measurement"
        '
        'Button_Table_Stop
        '
        Me.Button_Table_Stop.Location = New System.Drawing.Point(114, 65)
        Me.Button_Table_Stop.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.Button_Table_Stop.Name = "Button_Table_Stop"
        Me.Button_Table_Stop.Size = New System.Drawing.Size(62, 35)
        Me.Button_Table_Stop.TabIndex = 112
        Me.Button_Table_Stop.Text = "Stop Table"
        Me.Button_Table_Stop.UseVisualStyleBackColor = True
        '
        'CheckBoxSetNormAfterRefMeas
        '
        Me.CheckBoxSetNormAfterRefMeas.AutoSize = True
        Me.CheckBoxSetNormAfterRefMeas.Checked = True
        Me.CheckBoxSetNormAfterRefMeas.CheckState = System.Windows.Forms.CheckState.Checked
        Me.CheckBoxSetNormAfterRefMeas.Location = New System.Drawing.Point(217, 45)
        Me.CheckBoxSetNormAfterRefMeas.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.CheckBoxSetNormAfterRefMeas.Name = "CheckBoxSetNormAfterRefMeas"
        Me.CheckBoxSetNormAfterRefMeas.Size = New System.Drawing.Size(217, 17)
        Me.CheckBoxSetNormAfterRefMeas.TabIndex = 111
        Me.CheckBoxSetNormAfterRefMeas.Text = "Set Normalization Level after Table Gen."
        Me.CheckBoxSetNormAfterRefMeas.UseVisualStyleBackColor = True
        '
        'ComboBoxDwellTime
        '
        Me.ComboBoxDwellTime.FormattingEnabled = True
        Me.ComboBoxDwellTime.Items.AddRange(New Object() {"983 µs", "102,4 µs", "10.24 µs", "1.28 µs"})
        Me.ComboBoxDwellTime.Location = New System.Drawing.Point(124, 35)
        Me.ComboBoxDwellTime.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.ComboBoxDwellTime.Name = "ComboBoxDwellTime"
        Me.ComboBoxDwellTime.Size = New System.Drawing.Size(72, 21)
        Me.ComboBoxDwellTime.TabIndex = 110
        '
        'Label28
        '
        Me.Label28.AutoSize = True
        Me.Label28.Location = New System.Drawing.Point(119, 19)
        Me.Label28.Name = "Label28"
        Me.Label28.Size = New System.Drawing.Size(86, 13)
        Me.Label28.TabIndex = 109
        Me.Label28.Text = "EPS Dwell Time:"
        '
        'ComboBoxIStates
        '
        Me.ComboBoxIStates.FormattingEnabled = True
        Me.ComboBoxIStates.Items.AddRange(New Object() {"92 (ball92)", "60 (ball60)", "32 (ball32)", "20 (dodecahedron)", "14 (cube+diamond)", "8 (cube)", "6 (diamond)", "4 (tetrahedron)", "3 (Stokes axes)", "1 (Trig. reference)"})
        Me.ComboBoxIStates.Location = New System.Drawing.Point(4, 35)
        Me.ComboBoxIStates.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.ComboBoxIStates.Name = "ComboBoxIStates"
        Me.ComboBoxIStates.Size = New System.Drawing.Size(115, 21)
        Me.ComboBoxIStates.TabIndex = 108
        '
        'Button_Sweep_LU1000
        '
        Me.Button_Sweep_LU1000.Location = New System.Drawing.Point(379, 64)
        Me.Button_Sweep_LU1000.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.Button_Sweep_LU1000.Name = "Button_Sweep_LU1000"
        Me.Button_Sweep_LU1000.Size = New System.Drawing.Size(62, 35)
        Me.Button_Sweep_LU1000.TabIndex = 107
        Me.Button_Sweep_LU1000.Text = "PMD Sweep"
        Me.Button_Sweep_LU1000.UseVisualStyleBackColor = True
        '
        'Button_Mueller_REF
        '
        Me.Button_Mueller_REF.Location = New System.Drawing.Point(246, 65)
        Me.Button_Mueller_REF.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.Button_Mueller_REF.Name = "Button_Mueller_REF"
        Me.Button_Mueller_REF.Size = New System.Drawing.Size(62, 35)
        Me.Button_Mueller_REF.TabIndex = 106
        Me.Button_Mueller_REF.Text = "Run Ref. Meas."
        Me.Button_Mueller_REF.UseVisualStyleBackColor = True
        '
        'ButtonDUTDelayMeas
        '
        Me.ButtonDUTDelayMeas.Enabled = False
        Me.ButtonDUTDelayMeas.Location = New System.Drawing.Point(4, 65)
        Me.ButtonDUTDelayMeas.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.ButtonDUTDelayMeas.Name = "ButtonDUTDelayMeas"
        Me.ButtonDUTDelayMeas.Size = New System.Drawing.Size(83, 35)
        Me.ButtonDUTDelayMeas.TabIndex = 105
        Me.ButtonDUTDelayMeas.Text = "Configure for Delay Meas."
        Me.ButtonDUTDelayMeas.UseVisualStyleBackColor = True
        '
        'CheckBoxDispTable
        '
        Me.CheckBoxDispTable.AutoSize = True
        Me.CheckBoxDispTable.Location = New System.Drawing.Point(217, 28)
        Me.CheckBoxDispTable.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.CheckBoxDispTable.Name = "CheckBoxDispTable"
        Me.CheckBoxDispTable.Size = New System.Drawing.Size(215, 17)
        Me.CheckBoxDispTable.TabIndex = 104
        Me.CheckBoxDispTable.Text = "Display voltage table / measured values"
        Me.CheckBoxDispTable.UseVisualStyleBackColor = True
        '
        'CheckBoxSyncBNC1
        '
        Me.CheckBoxSyncBNC1.AutoSize = True
        Me.CheckBoxSyncBNC1.Checked = True
        Me.CheckBoxSyncBNC1.CheckState = System.Windows.Forms.CheckState.Checked
        Me.CheckBoxSyncBNC1.Location = New System.Drawing.Point(217, 12)
        Me.CheckBoxSyncBNC1.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.CheckBoxSyncBNC1.Name = "CheckBoxSyncBNC1"
        Me.CheckBoxSyncBNC1.Size = New System.Drawing.Size(227, 17)
        Me.CheckBoxSyncBNC1.TabIndex = 103
        Me.CheckBoxSyncBNC1.Text = "PM and EPS are connected by BNC cable"
        Me.CheckBoxSyncBNC1.UseVisualStyleBackColor = True
        '
        'Label17
        '
        Me.Label17.AutoSize = True
        Me.Label17.Location = New System.Drawing.Point(6, 19)
        Me.Label17.Name = "Label17"
        Me.Label17.Size = New System.Drawing.Size(66, 13)
        Me.Label17.TabIndex = 96
        Me.Label17.Text = "Nr. of SOPs:"
        '
        'Button_Mueller_DUT
        '
        Me.Button_Mueller_DUT.Enabled = False
        Me.Button_Mueller_DUT.Location = New System.Drawing.Point(312, 65)
        Me.Button_Mueller_DUT.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.Button_Mueller_DUT.Name = "Button_Mueller_DUT"
        Me.Button_Mueller_DUT.Size = New System.Drawing.Size(62, 35)
        Me.Button_Mueller_DUT.TabIndex = 43
        Me.Button_Mueller_DUT.Text = "Run DUT Meas."
        Me.Button_Mueller_DUT.UseVisualStyleBackColor = True
        '
        'Button_Mueller_GEN
        '
        Me.Button_Mueller_GEN.Location = New System.Drawing.Point(180, 65)
        Me.Button_Mueller_GEN.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.Button_Mueller_GEN.Name = "Button_Mueller_GEN"
        Me.Button_Mueller_GEN.Size = New System.Drawing.Size(62, 35)
        Me.Button_Mueller_GEN.TabIndex = 42
        Me.Button_Mueller_GEN.Text = "Generate Table"
        Me.Button_Mueller_GEN.UseVisualStyleBackColor = True
        '
        'Label14
        '
        Me.Label14.AutoSize = True
        Me.Label14.Location = New System.Drawing.Point(17, 9)
        Me.Label14.Name = "Label14"
        Me.Label14.Size = New System.Drawing.Size(264, 13)
        Me.Label14.TabIndex = 95
        Me.Label14.Text = "Connect Privaren Polarization Scrambler/Transformer:"
        '
        'GroupBox_PDL
        '
        Me.GroupBox_PDL.Controls.Add(Me.Button_Extinction_PDL_Measurement)
        Me.GroupBox_PDL.Enabled = False
        Me.GroupBox_PDL.Location = New System.Drawing.Point(16, 65)
        Me.GroupBox_PDL.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.GroupBox_PDL.Name = "GroupBox_PDL"
        Me.GroupBox_PDL.Padding = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.GroupBox_PDL.Size = New System.Drawing.Size(155, 57)
        Me.GroupBox_PDL.TabIndex = 94
        Me.GroupBox_PDL.TabStop = False
        Me.GroupBox_PDL.Text = "PDL by ""Extinction Method"""
        '
        'Button_Extinction_PDL_Measurement
        '
        Me.Button_Extinction_PDL_Measurement.Location = New System.Drawing.Point(7, 26)
        Me.Button_Extinction_PDL_Measurement.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.Button_Extinction_PDL_Measurement.Name = "Button_Extinction_PDL_Measurement"
        Me.Button_Extinction_PDL_Measurement.Size = New System.Drawing.Size(139, 22)
        Me.Button_Extinction_PDL_Measurement.TabIndex = 42
        Me.Button_Extinction_PDL_Measurement.Text = "Run PDL Measurement"
        Me.Button_Extinction_PDL_Measurement.UseVisualStyleBackColor = True
        '
        'Button_EPS_Connect
        '
        Me.Button_EPS_Connect.Location = New System.Drawing.Point(211, 29)
        Me.Button_EPS_Connect.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.Button_EPS_Connect.Name = "Button_EPS_Connect"
        Me.Button_EPS_Connect.Size = New System.Drawing.Size(110, 22)
        Me.Button_EPS_Connect.TabIndex = 93
        Me.Button_EPS_Connect.Text = "USB/LAN Connect"
        Me.Button_EPS_Connect.UseVisualStyleBackColor = True
        '
        'Button_EPS_Refresh
        '
        Me.Button_EPS_Refresh.Location = New System.Drawing.Point(326, 29)
        Me.Button_EPS_Refresh.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.Button_EPS_Refresh.Name = "Button_EPS_Refresh"
        Me.Button_EPS_Refresh.Size = New System.Drawing.Size(86, 22)
        Me.Button_EPS_Refresh.TabIndex = 92
        Me.Button_EPS_Refresh.Text = "USB Refresh..."
        Me.Button_EPS_Refresh.UseVisualStyleBackColor = True
        '
        'ComboBox_EPS_List
        '
        Me.ComboBox_EPS_List.FormattingEnabled = True
        Me.ComboBox_EPS_List.Items.AddRange(New Object() {"Please select device"})
        Me.ComboBox_EPS_List.Location = New System.Drawing.Point(16, 30)
        Me.ComboBox_EPS_List.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.ComboBox_EPS_List.Name = "ComboBox_EPS_List"
        Me.ComboBox_EPS_List.Size = New System.Drawing.Size(189, 21)
        Me.ComboBox_EPS_List.TabIndex = 37
        '
        'TabPage6
        '
        Me.TabPage6.Controls.Add(Me.ProgressBarModulationDepth)
        Me.TabPage6.Controls.Add(Me.LabelCurrentModulationDepth)
        Me.TabPage6.Controls.Add(Me.Label37)
        Me.TabPage6.Controls.Add(Me.GroupBoxDemodulation)
        Me.TabPage6.Controls.Add(Me.GroupBoxModulation)
        Me.TabPage6.Location = New System.Drawing.Point(4, 22)
        Me.TabPage6.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.TabPage6.Name = "TabPage6"
        Me.TabPage6.Padding = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.TabPage6.Size = New System.Drawing.Size(466, 242)
        Me.TabPage6.TabIndex = 5
        Me.TabPage6.Text = "Mod/Demod"
        Me.TabPage6.UseVisualStyleBackColor = True
        '
        'ProgressBarModulationDepth
        '
        Me.ProgressBarModulationDepth.Location = New System.Drawing.Point(23, 44)
        Me.ProgressBarModulationDepth.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.ProgressBarModulationDepth.Name = "ProgressBarModulationDepth"
        Me.ProgressBarModulationDepth.Size = New System.Drawing.Size(330, 12)
        Me.ProgressBarModulationDepth.TabIndex = 106
        '
        'LabelCurrentModulationDepth
        '
        Me.LabelCurrentModulationDepth.AutoSize = True
        Me.LabelCurrentModulationDepth.Location = New System.Drawing.Point(166, 11)
        Me.LabelCurrentModulationDepth.Name = "LabelCurrentModulationDepth"
        Me.LabelCurrentModulationDepth.Size = New System.Drawing.Size(39, 13)
        Me.LabelCurrentModulationDepth.TabIndex = 16
        Me.LabelCurrentModulationDepth.Text = "00.0 %"
        '
        'Label37
        '
        Me.Label37.AutoSize = True
        Me.Label37.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Underline, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label37.Location = New System.Drawing.Point(26, 11)
        Me.Label37.Name = "Label37"
        Me.Label37.Size = New System.Drawing.Size(131, 13)
        Me.Label37.TabIndex = 15
        Me.Label37.Text = "Current Modulation Depth:"
        '
        'GroupBoxDemodulation
        '
        Me.GroupBoxDemodulation.Controls.Add(Me.LabelMeasuermentDelay)
        Me.GroupBoxDemodulation.Controls.Add(Me.NumericUpDownMeasDelay)
        Me.GroupBoxDemodulation.Controls.Add(Me.Label36)
        Me.GroupBoxDemodulation.Controls.Add(Me.CheckBoxDifferentialMeas)
        Me.GroupBoxDemodulation.Controls.Add(Me.Label35)
        Me.GroupBoxDemodulation.Location = New System.Drawing.Point(23, 148)
        Me.GroupBoxDemodulation.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.GroupBoxDemodulation.Name = "GroupBoxDemodulation"
        Me.GroupBoxDemodulation.Padding = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.GroupBoxDemodulation.Size = New System.Drawing.Size(352, 87)
        Me.GroupBoxDemodulation.TabIndex = 1
        Me.GroupBoxDemodulation.TabStop = False
        Me.GroupBoxDemodulation.Text = "Demodulation"
        '
        'LabelMeasuermentDelay
        '
        Me.LabelMeasuermentDelay.AutoSize = True
        Me.LabelMeasuermentDelay.Location = New System.Drawing.Point(211, 52)
        Me.LabelMeasuermentDelay.Name = "LabelMeasuermentDelay"
        Me.LabelMeasuermentDelay.Size = New System.Drawing.Size(27, 13)
        Me.LabelMeasuermentDelay.TabIndex = 7
        Me.LabelMeasuermentDelay.Text = "0 ns"
        '
        'NumericUpDownMeasDelay
        '
        Me.NumericUpDownMeasDelay.Location = New System.Drawing.Point(159, 48)
        Me.NumericUpDownMeasDelay.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.NumericUpDownMeasDelay.Maximum = New Decimal(New Integer() {1000, 0, 0, 0})
        Me.NumericUpDownMeasDelay.Name = "NumericUpDownMeasDelay"
        Me.NumericUpDownMeasDelay.Size = New System.Drawing.Size(47, 20)
        Me.NumericUpDownMeasDelay.TabIndex = 6
        '
        'Label36
        '
        Me.Label36.AutoSize = True
        Me.Label36.Location = New System.Drawing.Point(52, 52)
        Me.Label36.Name = "Label36"
        Me.Label36.Size = New System.Drawing.Size(104, 13)
        Me.Label36.TabIndex = 4
        Me.Label36.Text = "Measurement Delay:"
        '
        'CheckBoxDifferentialMeas
        '
        Me.CheckBoxDifferentialMeas.AutoSize = True
        Me.CheckBoxDifferentialMeas.Location = New System.Drawing.Point(159, 22)
        Me.CheckBoxDifferentialMeas.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.CheckBoxDifferentialMeas.Name = "CheckBoxDifferentialMeas"
        Me.CheckBoxDifferentialMeas.Size = New System.Drawing.Size(15, 14)
        Me.CheckBoxDifferentialMeas.TabIndex = 3
        Me.CheckBoxDifferentialMeas.UseVisualStyleBackColor = True
        '
        'Label35
        '
        Me.Label35.AutoSize = True
        Me.Label35.Location = New System.Drawing.Point(29, 22)
        Me.Label35.Name = "Label35"
        Me.Label35.Size = New System.Drawing.Size(127, 13)
        Me.Label35.TabIndex = 2
        Me.Label35.Text = "Differential Measurement:"
        '
        'GroupBoxModulation
        '
        Me.GroupBoxModulation.Controls.Add(Me.LabelModulationPeriod)
        Me.GroupBoxModulation.Controls.Add(Me.NumericUpDownModulationPeriod)
        Me.GroupBoxModulation.Controls.Add(Me.Label33)
        Me.GroupBoxModulation.Controls.Add(Me.Label31)
        Me.GroupBoxModulation.Controls.Add(Me.NumericUpDownModulationDepth)
        Me.GroupBoxModulation.Location = New System.Drawing.Point(23, 61)
        Me.GroupBoxModulation.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.GroupBoxModulation.Name = "GroupBoxModulation"
        Me.GroupBoxModulation.Padding = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.GroupBoxModulation.Size = New System.Drawing.Size(353, 83)
        Me.GroupBoxModulation.TabIndex = 0
        Me.GroupBoxModulation.TabStop = False
        Me.GroupBoxModulation.Text = "Modulation"
        '
        'LabelModulationPeriod
        '
        Me.LabelModulationPeriod.AutoSize = True
        Me.LabelModulationPeriod.Location = New System.Drawing.Point(189, 52)
        Me.LabelModulationPeriod.Name = "LabelModulationPeriod"
        Me.LabelModulationPeriod.Size = New System.Drawing.Size(53, 13)
        Me.LabelModulationPeriod.TabIndex = 5
        Me.LabelModulationPeriod.Text = "1563 kHz"
        '
        'NumericUpDownModulationPeriod
        '
        Me.NumericUpDownModulationPeriod.Location = New System.Drawing.Point(159, 48)
        Me.NumericUpDownModulationPeriod.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.NumericUpDownModulationPeriod.Maximum = New Decimal(New Integer() {8, 0, 0, 0})
        Me.NumericUpDownModulationPeriod.Minimum = New Decimal(New Integer() {2, 0, 0, 0})
        Me.NumericUpDownModulationPeriod.Name = "NumericUpDownModulationPeriod"
        Me.NumericUpDownModulationPeriod.Size = New System.Drawing.Size(27, 20)
        Me.NumericUpDownModulationPeriod.TabIndex = 4
        Me.NumericUpDownModulationPeriod.Value = New Decimal(New Integer() {8, 0, 0, 0})
        '
        'Label33
        '
        Me.Label33.AutoSize = True
        Me.Label33.Location = New System.Drawing.Point(39, 51)
        Me.Label33.Name = "Label33"
        Me.Label33.Size = New System.Drawing.Size(115, 13)
        Me.Label33.TabIndex = 3
        Me.Label33.Text = "Modulation Frequency:"
        '
        'Label31
        '
        Me.Label31.AutoSize = True
        Me.Label31.Location = New System.Drawing.Point(48, 22)
        Me.Label31.Name = "Label31"
        Me.Label31.Size = New System.Drawing.Size(105, 13)
        Me.Label31.TabIndex = 1
        Me.Label31.Text = "Modulation Strength:"
        '
        'NumericUpDownModulationDepth
        '
        Me.NumericUpDownModulationDepth.Location = New System.Drawing.Point(159, 19)
        Me.NumericUpDownModulationDepth.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.NumericUpDownModulationDepth.Maximum = New Decimal(New Integer() {4, 0, 0, 0})
        Me.NumericUpDownModulationDepth.Name = "NumericUpDownModulationDepth"
        Me.NumericUpDownModulationDepth.Size = New System.Drawing.Size(27, 20)
        Me.NumericUpDownModulationDepth.TabIndex = 0
        '
        'GroupBoxProcessStatus
        '
        Me.GroupBoxProcessStatus.BackColor = System.Drawing.SystemColors.Control
        Me.GroupBoxProcessStatus.Controls.Add(Me.ButtonCancelProcess)
        Me.GroupBoxProcessStatus.Controls.Add(Me.LabelProgressString)
        Me.GroupBoxProcessStatus.Controls.Add(Me.ProgressBar)
        Me.GroupBoxProcessStatus.Location = New System.Drawing.Point(197, 337)
        Me.GroupBoxProcessStatus.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.GroupBoxProcessStatus.Name = "GroupBoxProcessStatus"
        Me.GroupBoxProcessStatus.Padding = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.GroupBoxProcessStatus.Size = New System.Drawing.Size(466, 56)
        Me.GroupBoxProcessStatus.TabIndex = 109
        Me.GroupBoxProcessStatus.TabStop = False
        Me.GroupBoxProcessStatus.Text = "Process Status:"
        '
        'ButtonCancelProcess
        '
        Me.ButtonCancelProcess.Location = New System.Drawing.Point(338, 19)
        Me.ButtonCancelProcess.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.ButtonCancelProcess.Name = "ButtonCancelProcess"
        Me.ButtonCancelProcess.Size = New System.Drawing.Size(79, 22)
        Me.ButtonCancelProcess.TabIndex = 115
        Me.ButtonCancelProcess.Text = "Cancel"
        Me.ButtonCancelProcess.UseVisualStyleBackColor = True
        '
        'LabelProgressString
        '
        Me.LabelProgressString.AutoSize = True
        Me.LabelProgressString.Location = New System.Drawing.Point(7, 38)
        Me.LabelProgressString.Name = "LabelProgressString"
        Me.LabelProgressString.Size = New System.Drawing.Size(24, 13)
        Me.LabelProgressString.TabIndex = 114
        Me.LabelProgressString.Text = "Idle"
        '
        'ProgressBar
        '
        Me.ProgressBar.Location = New System.Drawing.Point(6, 24)
        Me.ProgressBar.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.ProgressBar.Name = "ProgressBar"
        Me.ProgressBar.Size = New System.Drawing.Size(326, 11)
        Me.ProgressBar.TabIndex = 113
        '
        'Button_ShowOscilloscope
        '
        Me.Button_ShowOscilloscope.Location = New System.Drawing.Point(43, 296)
        Me.Button_ShowOscilloscope.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.Button_ShowOscilloscope.Name = "Button_ShowOscilloscope"
        Me.Button_ShowOscilloscope.Size = New System.Drawing.Size(134, 22)
        Me.Button_ShowOscilloscope.TabIndex = 89
        Me.Button_ShowOscilloscope.Text = "Show Scope (Memory)"
        Me.Button_ShowOscilloscope.UseVisualStyleBackColor = True
        '
        'Button_SOP_Speed
        '
        Me.Button_SOP_Speed.Enabled = False
        Me.Button_SOP_Speed.Location = New System.Drawing.Point(43, 38)
        Me.Button_SOP_Speed.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.Button_SOP_Speed.Name = "Button_SOP_Speed"
        Me.Button_SOP_Speed.Size = New System.Drawing.Size(134, 22)
        Me.Button_SOP_Speed.TabIndex = 46
        Me.Button_SOP_Speed.Text = "SOP Speed Distrib."
        Me.Button_SOP_Speed.UseVisualStyleBackColor = True
        '
        'MenuStrip1
        '
        Me.MenuStrip1.BackColor = System.Drawing.SystemColors.Control
        Me.MenuStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ToolStripMenuItem1, Me.HelpToolStripMenuItem})
        Me.MenuStrip1.Location = New System.Drawing.Point(0, 0)
        Me.MenuStrip1.Name = "MenuStrip1"
        Me.MenuStrip1.Size = New System.Drawing.Size(677, 24)
        Me.MenuStrip1.TabIndex = 89
        Me.MenuStrip1.Text = "MenuStrip1"
        '
        'ToolStripMenuItem1
        '
        Me.ToolStripMenuItem1.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ImportConfigurationFileToolStripMenuItem, Me.ExportConfigurationFileToolStripMenuItem, Me.HighSensitivityModeToolStripMenuItem, Me.OrientationOfS3ToolStripMenuItem, Me.AutoAveragingAtLowInputPowerToolStripMenuItem, Me.NonnormalizedSOPSetupToolStripMenuItem, Me.ToolStripMenuItem6, Me.ToolStripMenuItem4, Me.ToolStripTimestamp8, Me.AutoSaveFilesToolStripMenuItem, Me.AutSaveFilesSubdirectoriesToolStripMenuItem, Me.PreTriggerDataRatio})
        Me.ToolStripMenuItem1.Enabled = False
        Me.ToolStripMenuItem1.Name = "ToolStripMenuItem1"
        Me.ToolStripMenuItem1.Size = New System.Drawing.Size(61, 20)
        Me.ToolStripMenuItem1.Text = "Settings"
        '
        'ImportConfigurationFileToolStripMenuItem
        '
        Me.ImportConfigurationFileToolStripMenuItem.Name = "ImportConfigurationFileToolStripMenuItem"
        Me.ImportConfigurationFileToolStripMenuItem.Size = New System.Drawing.Size(306, 22)
        Me.ImportConfigurationFileToolStripMenuItem.Text = "Import Configuration File..."
        '
        'ExportConfigurationFileToolStripMenuItem
        '
        Me.ExportConfigurationFileToolStripMenuItem.Name = "ExportConfigurationFileToolStripMenuItem"
        Me.ExportConfigurationFileToolStripMenuItem.Size = New System.Drawing.Size(306, 22)
        Me.ExportConfigurationFileToolStripMenuItem.Text = "Export Configuration File..."
        '
        'HighSensitivityModeToolStripMenuItem
        '
        Me.HighSensitivityModeToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ToolStripComboBoxHighSensitivityMode})
        Me.HighSensitivityModeToolStripMenuItem.Name = "HighSensitivityModeToolStripMenuItem"
        Me.HighSensitivityModeToolStripMenuItem.Size = New System.Drawing.Size(306, 22)
        Me.HighSensitivityModeToolStripMenuItem.Text = "High-Sensitivity Mode"
        '
        'ToolStripComboBoxHighSensitivityMode
        '
        Me.ToolStripComboBoxHighSensitivityMode.Items.AddRange(New Object() {"Auto", "ON", "OFF"})
        Me.ToolStripComboBoxHighSensitivityMode.Name = "ToolStripComboBoxHighSensitivityMode"
        Me.ToolStripComboBoxHighSensitivityMode.Size = New System.Drawing.Size(121, 23)
        '
        'OrientationOfS3ToolStripMenuItem
        '
        Me.OrientationOfS3ToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ToolStripComboBoxS3Orientation})
        Me.OrientationOfS3ToolStripMenuItem.Name = "OrientationOfS3ToolStripMenuItem"
        Me.OrientationOfS3ToolStripMenuItem.Size = New System.Drawing.Size(306, 22)
        Me.OrientationOfS3ToolStripMenuItem.Text = "Orientation of Stokes parameter S3"
        '
        'ToolStripComboBoxS3Orientation
        '
        Me.ToolStripComboBoxS3Orientation.Items.AddRange(New Object() {"x,y,t right-handed", "x,y,z right-handed"})
        Me.ToolStripComboBoxS3Orientation.Name = "ToolStripComboBoxS3Orientation"
        Me.ToolStripComboBoxS3Orientation.Size = New System.Drawing.Size(121, 23)
        '
        'AutoAveragingAtLowInputPowerToolStripMenuItem
        '
        Me.AutoAveragingAtLowInputPowerToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ComboBoxAutoAveraging})
        Me.AutoAveragingAtLowInputPowerToolStripMenuItem.Name = "AutoAveragingAtLowInputPowerToolStripMenuItem"
        Me.AutoAveragingAtLowInputPowerToolStripMenuItem.Size = New System.Drawing.Size(306, 22)
        Me.AutoAveragingAtLowInputPowerToolStripMenuItem.Text = "Auto averaging at low input power"
        '
        'ComboBoxAutoAveraging
        '
        Me.ComboBoxAutoAveraging.Items.AddRange(New Object() {"Disable", "Enable"})
        Me.ComboBoxAutoAveraging.Name = "ComboBoxAutoAveraging"
        Me.ComboBoxAutoAveraging.Size = New System.Drawing.Size(121, 23)
        '
        'NonnormalizedSOPSetupToolStripMenuItem
        '
        Me.NonnormalizedSOPSetupToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ToolStripPowerReference})
        Me.NonnormalizedSOPSetupToolStripMenuItem.Name = "NonnormalizedSOPSetupToolStripMenuItem"
        Me.NonnormalizedSOPSetupToolStripMenuItem.Size = New System.Drawing.Size(306, 22)
        Me.NonnormalizedSOPSetupToolStripMenuItem.Text = "Non-normalized SOP Power Reference [uW]"
        '
        'ToolStripPowerReference
        '
        Me.ToolStripPowerReference.Items.AddRange(New Object() {"8192", "4096", "2048", "1024", "512", "256", "128", "64", "32", "16", "8", "4", "2"})
        Me.ToolStripPowerReference.MaxLength = 5
        Me.ToolStripPowerReference.Name = "ToolStripPowerReference"
        Me.ToolStripPowerReference.Size = New System.Drawing.Size(100, 23)
        '
        'ToolStripMenuItem6
        '
        Me.ToolStripMenuItem6.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ToolStripLogFileDirectory})
        Me.ToolStripMenuItem6.Name = "ToolStripMenuItem6"
        Me.ToolStripMenuItem6.Size = New System.Drawing.Size(306, 22)
        Me.ToolStripMenuItem6.Text = "Log File Directory"
        '
        'ToolStripLogFileDirectory
        '
        Me.ToolStripLogFileDirectory.Items.AddRange(New Object() {"Desktop", "App Dir"})
        Me.ToolStripLogFileDirectory.Name = "ToolStripLogFileDirectory"
        Me.ToolStripLogFileDirectory.Size = New System.Drawing.Size(121, 23)
        '
        'ToolStripMenuItem4
        '
        Me.ToolStripMenuItem4.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ComboBoxBinary})
        Me.ToolStripMenuItem4.Name = "ToolStripMenuItem4"
        Me.ToolStripMenuItem4.Size = New System.Drawing.Size(306, 22)
        Me.ToolStripMenuItem4.Text = "Data File Type"
        '
        'ComboBoxBinary
        '
        Me.ComboBoxBinary.Items.AddRange(New Object() {"Binary", "Text"})
        Me.ComboBoxBinary.Name = "ComboBoxBinary"
        Me.ComboBoxBinary.Size = New System.Drawing.Size(75, 23)
        '
        'ToolStripTimestamp8
        '
        Me.ToolStripTimestamp8.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ToolStripTimestamp})
        Me.ToolStripTimestamp8.Name = "ToolStripTimestamp8"
        Me.ToolStripTimestamp8.Size = New System.Drawing.Size(306, 22)
        Me.ToolStripTimestamp8.Text = "Data File Timestamp"
        '
        'ToolStripTimestamp
        '
        Me.ToolStripTimestamp.Items.AddRange(New Object() {"local", "UTC"})
        Me.ToolStripTimestamp.Name = "ToolStripTimestamp"
        Me.ToolStripTimestamp.Size = New System.Drawing.Size(121, 23)
        '
        'AutoSaveFilesToolStripMenuItem
        '
        Me.AutoSaveFilesToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ComboBoxSaveIndexFile})
        Me.AutoSaveFilesToolStripMenuItem.Name = "AutoSaveFilesToolStripMenuItem"
        Me.AutoSaveFilesToolStripMenuItem.Size = New System.Drawing.Size(306, 22)
        Me.AutoSaveFilesToolStripMenuItem.Text = "Auto-Save Files"
        '
        'ComboBoxSaveIndexFile
        '
        Me.ComboBoxSaveIndexFile.Items.AddRange(New Object() {"Data Files", "Data Files + Index File", "Index File"})
        Me.ComboBoxSaveIndexFile.Name = "ComboBoxSaveIndexFile"
        Me.ComboBoxSaveIndexFile.Size = New System.Drawing.Size(121, 23)
        '
        'AutSaveFilesSubdirectoriesToolStripMenuItem
        '
        Me.AutSaveFilesSubdirectoriesToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ToolStripComboBoxSubDirs})
        Me.AutSaveFilesSubdirectoriesToolStripMenuItem.Name = "AutSaveFilesSubdirectoriesToolStripMenuItem"
        Me.AutSaveFilesSubdirectoriesToolStripMenuItem.Size = New System.Drawing.Size(306, 22)
        Me.AutSaveFilesSubdirectoriesToolStripMenuItem.Text = "Auto-Save Subdirectories"
        '
        'ToolStripComboBoxSubDirs
        '
        Me.ToolStripComboBoxSubDirs.Items.AddRange(New Object() {"Disabled", "Enabled"})
        Me.ToolStripComboBoxSubDirs.Name = "ToolStripComboBoxSubDirs"
        Me.ToolStripComboBoxSubDirs.Size = New System.Drawing.Size(121, 23)
        '
        'PreTriggerDataRatio
        '
        Me.PreTriggerDataRatio.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ComboBoxPreTriggerDataRatio})
        Me.PreTriggerDataRatio.Name = "PreTriggerDataRatio"
        Me.PreTriggerDataRatio.Size = New System.Drawing.Size(306, 22)
        Me.PreTriggerDataRatio.Text = "Pre-Trigger Data Ratio"
        '
        'ComboBoxPreTriggerDataRatio
        '
        Me.ComboBoxPreTriggerDataRatio.Items.AddRange(New Object() {"50%", "25%", "12.5%"})
        Me.ComboBoxPreTriggerDataRatio.Name = "ComboBoxPreTriggerDataRatio"
        Me.ComboBoxPreTriggerDataRatio.Size = New System.Drawing.Size(121, 23)
        '
        'HelpToolStripMenuItem
        '
        Me.HelpToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.AboutToolStripMenuItem, Me.LogFileToolStripMenuItem, Me.ClearLogFileToolStripMenuItem, Me.TooltipsToolStripMenuItem})
        Me.HelpToolStripMenuItem.Name = "HelpToolStripMenuItem"
        Me.HelpToolStripMenuItem.Size = New System.Drawing.Size(44, 20)
        Me.HelpToolStripMenuItem.Text = "Help"
        '
        'AboutToolStripMenuItem
        '
        Me.AboutToolStripMenuItem.Name = "AboutToolStripMenuItem"
        Me.AboutToolStripMenuItem.Size = New System.Drawing.Size(147, 22)
        Me.AboutToolStripMenuItem.Text = "About..."
        '
        'LogFileToolStripMenuItem
        '
        Me.LogFileToolStripMenuItem.Name = "LogFileToolStripMenuItem"
        Me.LogFileToolStripMenuItem.Size = New System.Drawing.Size(147, 22)
        Me.LogFileToolStripMenuItem.Text = "Open Log File"
        '
        'ClearLogFileToolStripMenuItem
        '
        Me.ClearLogFileToolStripMenuItem.Name = "ClearLogFileToolStripMenuItem"
        Me.ClearLogFileToolStripMenuItem.Size = New System.Drawing.Size(147, 22)
        Me.ClearLogFileToolStripMenuItem.Text = "Clear Log File"
        '
        'TooltipsToolStripMenuItem
        '
        Me.TooltipsToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ComboBoxToolTips})
        Me.TooltipsToolStripMenuItem.Name = "TooltipsToolStripMenuItem"
        Me.TooltipsToolStripMenuItem.Size = New System.Drawing.Size(147, 22)
        Me.TooltipsToolStripMenuItem.Text = "ToolTips"
        '
        'ComboBoxToolTips
        '
        Me.ComboBoxToolTips.Items.AddRange(New Object() {"Disabled", "Enabled"})
        Me.ComboBoxToolTips.Name = "ComboBoxToolTips"
        Me.ComboBoxToolTips.Size = New System.Drawing.Size(121, 23)
        '
        'ComboBoxOptBand
        '
        Me.ComboBoxOptBand.FormattingEnabled = True
        Me.ComboBoxOptBand.Items.AddRange(New Object() {"C&L-Band", "O-Band"})
        Me.ComboBoxOptBand.Location = New System.Drawing.Point(92, 4)
        Me.ComboBoxOptBand.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.ComboBoxOptBand.Name = "ComboBoxOptBand"
        Me.ComboBoxOptBand.Size = New System.Drawing.Size(72, 21)
        Me.ComboBoxOptBand.TabIndex = 96
        '
        'Label18
        '
        Me.Label18.AutoSize = True
        Me.Label18.Location = New System.Drawing.Point(9, 8)
        Me.Label18.Name = "Label18"
        Me.Label18.Size = New System.Drawing.Size(71, 13)
        Me.Label18.TabIndex = 95
        Me.Label18.Text = "Optical Band:"
        '
        'LabelSensitiveModeEn
        '
        Me.LabelSensitiveModeEn.AutoSize = True
        Me.LabelSensitiveModeEn.BackColor = System.Drawing.SystemColors.ActiveBorder
        Me.LabelSensitiveModeEn.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.LabelSensitiveModeEn.ForeColor = System.Drawing.Color.Red
        Me.LabelSensitiveModeEn.Location = New System.Drawing.Point(7, 126)
        Me.LabelSensitiveModeEn.Name = "LabelSensitiveModeEn"
        Me.LabelSensitiveModeEn.Size = New System.Drawing.Size(153, 15)
        Me.LabelSensitiveModeEn.TabIndex = 94
        Me.LabelSensitiveModeEn.Text = "High-Sensitivity Mode Enabled"
        '
        'LabelFreqWarning
        '
        Me.LabelFreqWarning.AutoSize = True
        Me.LabelFreqWarning.ForeColor = System.Drawing.Color.Red
        Me.LabelFreqWarning.Location = New System.Drawing.Point(9, 50)
        Me.LabelFreqWarning.Name = "LabelFreqWarning"
        Me.LabelFreqWarning.Size = New System.Drawing.Size(162, 13)
        Me.LabelFreqWarning.TabIndex = 91
        Me.LabelFreqWarning.Text = "Warning: Extrapolated data used"
        '
        'Button_Power_Distribution
        '
        Me.Button_Power_Distribution.Enabled = False
        Me.Button_Power_Distribution.Location = New System.Drawing.Point(43, 4)
        Me.Button_Power_Distribution.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.Button_Power_Distribution.Name = "Button_Power_Distribution"
        Me.Button_Power_Distribution.Size = New System.Drawing.Size(134, 22)
        Me.Button_Power_Distribution.TabIndex = 93
        Me.Button_Power_Distribution.Text = "Input Power Distrib."
        Me.Button_Power_Distribution.UseVisualStyleBackColor = True
        '
        'ButtonShowDeviceInfo
        '
        Me.ButtonShowDeviceInfo.Enabled = False
        Me.ButtonShowDeviceInfo.Location = New System.Drawing.Point(515, 26)
        Me.ButtonShowDeviceInfo.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.ButtonShowDeviceInfo.Name = "ButtonShowDeviceInfo"
        Me.ButtonShowDeviceInfo.Size = New System.Drawing.Size(111, 22)
        Me.ButtonShowDeviceInfo.TabIndex = 94
        Me.ButtonShowDeviceInfo.Text = "Show Device Info"
        Me.ButtonShowDeviceInfo.UseVisualStyleBackColor = True
        '
        'ButtonLanConnect
        '
        Me.ButtonLanConnect.Location = New System.Drawing.Point(259, 26)
        Me.ButtonLanConnect.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.ButtonLanConnect.Name = "ButtonLanConnect"
        Me.ButtonLanConnect.Size = New System.Drawing.Size(110, 22)
        Me.ButtonLanConnect.TabIndex = 98
        Me.ButtonLanConnect.Text = "USB/LAN Connect"
        Me.ButtonLanConnect.UseVisualStyleBackColor = True
        '
        'ComPortBox1
        '
        Me.ComPortBox1.FormattingEnabled = True
        Me.ComPortBox1.Location = New System.Drawing.Point(57, 27)
        Me.ComPortBox1.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.ComPortBox1.Name = "ComPortBox1"
        Me.ComPortBox1.Size = New System.Drawing.Size(195, 21)
        Me.ComPortBox1.TabIndex = 99
        '
        'Label38
        '
        Me.Label38.AutoSize = True
        Me.Label38.Location = New System.Drawing.Point(13, 30)
        Me.Label38.Name = "Label38"
        Me.Label38.Size = New System.Drawing.Size(44, 13)
        Me.Label38.TabIndex = 105
        Me.Label38.Text = "Device:"
        '
        'Button_PM_Refresh
        '
        Me.Button_PM_Refresh.Location = New System.Drawing.Point(376, 26)
        Me.Button_PM_Refresh.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.Button_PM_Refresh.Name = "Button_PM_Refresh"
        Me.Button_PM_Refresh.Size = New System.Drawing.Size(86, 22)
        Me.Button_PM_Refresh.TabIndex = 107
        Me.Button_PM_Refresh.Text = "USB Refresh..."
        Me.Button_PM_Refresh.UseVisualStyleBackColor = True
        '
        'PanelControls
        '
        Me.PanelControls.Controls.Add(Me.Label13)
        Me.PanelControls.Controls.Add(Me.ComboBoxOptBand)
        Me.PanelControls.Controls.Add(Me.Label18)
        Me.PanelControls.Controls.Add(Me.LabelSamplingRate)
        Me.PanelControls.Controls.Add(Me.LabelSensitiveModeEn)
        Me.PanelControls.Controls.Add(Me.ComboBoxNormalization)
        Me.PanelControls.Controls.Add(Me.Label4)
        Me.PanelControls.Controls.Add(Me.LabelFreqWarning)
        Me.PanelControls.Controls.Add(Me.NumBox_ATE)
        Me.PanelControls.Controls.Add(Me.NumBox_Frequency)
        Me.PanelControls.Controls.Add(Me.Label22)
        Me.PanelControls.Controls.Add(Me.Label3)
        Me.PanelControls.Controls.Add(Me.Button_Show_Sphere_Live)
        Me.PanelControls.Controls.Add(Me.PictureBox1)
        Me.PanelControls.Enabled = False
        Me.PanelControls.Location = New System.Drawing.Point(2, 65)
        Me.PanelControls.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.PanelControls.Name = "PanelControls"
        Me.PanelControls.Size = New System.Drawing.Size(185, 222)
        Me.PanelControls.TabIndex = 110
        '
        'Label13
        '
        Me.Label13.AutoSize = True
        Me.Label13.Location = New System.Drawing.Point(7, 78)
        Me.Label13.Name = "Label13"
        Me.Label13.Size = New System.Drawing.Size(112, 13)
        Me.Label13.TabIndex = 103
        Me.Label13.Text = "Sampling / Averaging:"
        '
        'PictureBox1
        '
        Me.PictureBox1.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.PictureBox1.Image = My.Resources.Resources.Sphere
        Me.PictureBox1.Location = New System.Drawing.Point(5, 197)
        Me.PictureBox1.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.PictureBox1.Name = "PictureBox1"
        Me.PictureBox1.Size = New System.Drawing.Size(31, 24)
        Me.PictureBox1.TabIndex = 90
        Me.PictureBox1.TabStop = False
        '
        'PictureBox5
        '
        Me.PictureBox5.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.PictureBox5.Image = CType(resources.GetObject("PictureBox5.Image"), System.Drawing.Image)
        Me.PictureBox5.Location = New System.Drawing.Point(7, 2)
        Me.PictureBox5.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.PictureBox5.Name = "PictureBox5"
        Me.PictureBox5.Size = New System.Drawing.Size(31, 24)
        Me.PictureBox5.TabIndex = 94
        Me.PictureBox5.TabStop = False
        '
        'PictureBox4
        '
        Me.PictureBox4.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.PictureBox4.Image = CType(resources.GetObject("PictureBox4.Image"), System.Drawing.Image)
        Me.PictureBox4.Location = New System.Drawing.Point(7, 36)
        Me.PictureBox4.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.PictureBox4.Name = "PictureBox4"
        Me.PictureBox4.Size = New System.Drawing.Size(31, 24)
        Me.PictureBox4.TabIndex = 92
        Me.PictureBox4.TabStop = False
        '
        'ToolTip1
        '
        Me.ToolTip1.AutoPopDelay = 30000
        Me.ToolTip1.InitialDelay = 500
        Me.ToolTip1.ReshowDelay = 100
        '
        'PictureBox3
        '
        Me.PictureBox3.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.PictureBox3.Image = My.Resources.Resources.Osci
        Me.PictureBox3.Location = New System.Drawing.Point(7, 294)
        Me.PictureBox3.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.PictureBox3.Name = "PictureBox3"
        Me.PictureBox3.Size = New System.Drawing.Size(31, 24)
        Me.PictureBox3.TabIndex = 102
        Me.PictureBox3.TabStop = False
        '
        'Panel1
        '
        Me.Panel1.Controls.Add(Me.Button_Power_Distribution)
        Me.Panel1.Controls.Add(Me.Button_SOP_Speed)
        Me.Panel1.Controls.Add(Me.PictureBox4)
        Me.Panel1.Controls.Add(Me.PictureBox5)
        Me.Panel1.Location = New System.Drawing.Point(0, 324)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(187, 76)
        Me.Panel1.TabIndex = 111
        '
        'Form1
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(677, 434)
        Me.Controls.Add(Me.Panel1)
        Me.Controls.Add(Me.PanelControls)
        Me.Controls.Add(Me.Button_PM_Refresh)
        Me.Controls.Add(Me.GroupBoxProcessStatus)
        Me.Controls.Add(Me.Label38)
        Me.Controls.Add(Me.ComPortBox1)
        Me.Controls.Add(Me.ButtonLanConnect)
        Me.Controls.Add(Me.ButtonShowDeviceInfo)
        Me.Controls.Add(Me.CLoseButton)
        Me.Controls.Add(Me.Label_Connected)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.MenuStrip1)
        Me.Controls.Add(Me.TabControl)
        Me.Controls.Add(Me.Button_ShowOscilloscope)
        Me.Controls.Add(Me.PictureBox3)
        Me.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MainMenuStrip = Me.MenuStrip1
        Me.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.Name = "Form1"
        Me.Text = "Privaren PM1000 Polarimeter Interface "
        CType(Me.Numbox_Memory_Exponent, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.NumBox_Reference_Tau, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.NumBox_Reference_ClkExp, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.Numbox_SOPTrigger_Threshold, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.NumBox_Frequency, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.NumBox_ATE, System.ComponentModel.ISupportInitialize).EndInit()
        Me.TabControl.ResumeLayout(False)
        Me.TabPage1.ResumeLayout(False)
        Me.TabPage1.PerformLayout()
        Me.GroupBox5.ResumeLayout(False)
        Me.GroupBox5.PerformLayout()
        Me.PanelDUSThreshold.ResumeLayout(False)
        Me.PanelDUSThreshold.PerformLayout()
        CType(Me.NumericUpDown_DUS_MinATE, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.NumericUpDown_DUS_threshold, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.NumBox_PowerLeftShift, System.ComponentModel.ISupportInitialize).EndInit()
        Me.TabPage2.ResumeLayout(False)
        Me.TabPage2.PerformLayout()
        Me.GroupBoxGateTrigRisFal.ResumeLayout(False)
        Me.GroupBoxGateTrigRisFal.PerformLayout()
        Me.GroupBoxPowerEvenctEdge.ResumeLayout(False)
        Me.GroupBoxPowerEvenctEdge.PerformLayout()
        Me.GroupBoxPowerEvenctTrigGat.ResumeLayout(False)
        Me.GroupBoxPowerEvenctTrigGat.PerformLayout()
        Me.GroupBox3.ResumeLayout(False)
        Me.GroupBox3.PerformLayout()
        CType(Me.NumBoxBNCDelayClkExp, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.NumBoxBNCDelayTau, System.ComponentModel.ISupportInitialize).EndInit()
        Me.GroupBox2.ResumeLayout(False)
        Me.GroupBox2.PerformLayout()
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox1.PerformLayout()
        Me.TabPage3.ResumeLayout(False)
        Me.TabPage3.PerformLayout()
        Me.TabControl2.ResumeLayout(False)
        Me.TabPage8.ResumeLayout(False)
        Me.TabPage8.PerformLayout()
        Me.GroupBoxPowerTransients.ResumeLayout(False)
        Me.GroupBoxPowerTransients.PerformLayout()
        CType(Me.NumericUpDown_PowTransFact, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.NumBox_PowThreshold, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.NumBox_PowTarget, System.ComponentModel.ISupportInitialize).EndInit()
        Me.TabPage7.ResumeLayout(False)
        Me.TabPage7.PerformLayout()
        CType(Me.PowerThreshForSOPTRig, System.ComponentModel.ISupportInitialize).EndInit()
        Me.TabPage4.ResumeLayout(False)
        Me.TabPage4.PerformLayout()
        Me.GroupBoxPDLCalibration.ResumeLayout(False)
        Me.GroupBoxPDLCalibration.PerformLayout()
        Me.GroupBox6.ResumeLayout(False)
        Me.GroupBox6.PerformLayout()
        CType(Me.NumericFanHysteresis, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.NumericFanSetpoint, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.NumericHeatSetpoint, System.ComponentModel.ISupportInitialize).EndInit()
        Me.GroupBoxUserCalibration.ResumeLayout(False)
        Me.TabPage5.ResumeLayout(False)
        Me.TabPage5.PerformLayout()
        Me.GroupBox4.ResumeLayout(False)
        Me.GroupBox4.PerformLayout()
        Me.GroupBox_Mueller.ResumeLayout(False)
        Me.GroupBox_Mueller.PerformLayout()
        Me.GroupBox_PDL.ResumeLayout(False)
        Me.TabPage6.ResumeLayout(False)
        Me.TabPage6.PerformLayout()
        Me.GroupBoxDemodulation.ResumeLayout(False)
        Me.GroupBoxDemodulation.PerformLayout()
        CType(Me.NumericUpDownMeasDelay, System.ComponentModel.ISupportInitialize).EndInit()
        Me.GroupBoxModulation.ResumeLayout(False)
        Me.GroupBoxModulation.PerformLayout()
        CType(Me.NumericUpDownModulationPeriod, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.NumericUpDownModulationDepth, System.ComponentModel.ISupportInitialize).EndInit()
        Me.GroupBoxProcessStatus.ResumeLayout(False)
        Me.GroupBoxProcessStatus.PerformLayout()
        Me.MenuStrip1.ResumeLayout(False)
        Me.MenuStrip1.PerformLayout()
        Me.PanelControls.ResumeLayout(False)
        Me.PanelControls.PerformLayout()
        CType(Me.PictureBox1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.PictureBox5, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.PictureBox4, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.PictureBox3, System.ComponentModel.ISupportInitialize).EndInit()
        Me.Panel1.ResumeLayout(False)
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
End Class
