<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class SweepLU1000
    Inherits System.Windows.Forms.Form

    'Das Formular überschreibt den Löschvorgang, um die Komponentenliste zu bereinigen.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Wird vom Windows Form-Designer benötigt.
    Private components As System.ComponentModel.IContainer

    'Hinweis: Die folgende Prozedur ist für den Windows Form-Designer erforderlich.
    'Das Bearbeiten ist mit dem Windows Form-Designer möglich.  
    'Das Bearbeiten mit dem Code-Editor ist nicht möglich.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(SweepLU1000))
        Me.Button_LU_Connect = New System.Windows.Forms.Button()
        Me.Button_LU_Refresh = New System.Windows.Forms.Button()
        Me.ComboBox_LU_List = New System.Windows.Forms.ComboBox()
        Me.RichTextBox1 = New System.Windows.Forms.RichTextBox()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.GroupBoxSweepSettings = New System.Windows.Forms.GroupBox()
        Me.ButtonSweepREF = New System.Windows.Forms.Button()
        Me.Label7 = New System.Windows.Forms.Label()
        Me.NumericLaserNr = New System.Windows.Forms.NumericUpDown()
        Me.CheckBoxAutoSwitch = New System.Windows.Forms.CheckBox()
        Me.ButtonSweepDUT = New System.Windows.Forms.Button()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.NumericUpDownPauseTime = New System.Windows.Forms.NumericUpDown()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.NumericUpDownChannelStep = New System.Windows.Forms.NumericUpDown()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.NumericUpDownLastChannel = New System.Windows.Forms.NumericUpDown()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.NumericUpDownFirstChannel = New System.Windows.Forms.NumericUpDown()
        Me.ButtonSaveFile = New System.Windows.Forms.Button()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.ButtonClose = New System.Windows.Forms.Button()
        Me.ButtonExtSweepREF = New System.Windows.Forms.Button()
        Me.ButtonExtSweepDUT = New System.Windows.Forms.Button()
        Me.Label8 = New System.Windows.Forms.Label()
        Me.NumericExtChannels = New System.Windows.Forms.NumericUpDown()
        Me.NumericExtFrequencyGrid = New System.Windows.Forms.NumericUpDown()
        Me.Label10 = New System.Windows.Forms.Label()
        Me.NumericExtStartFreq = New System.Windows.Forms.NumericUpDown()
        Me.GroupBoxExt = New System.Windows.Forms.GroupBox()
        Me.ButtonLoadSweepCalibration = New System.Windows.Forms.Button()
        Me.ButtonRunSweepCalibration = New System.Windows.Forms.Button()
        Me.Panel2 = New System.Windows.Forms.Panel()
        Me.Label9 = New System.Windows.Forms.Label()
        Me.NumericExtStartWlen = New System.Windows.Forms.NumericUpDown()
        Me.RadioButtonFrequencyGrid = New System.Windows.Forms.RadioButton()
        Me.RadioButtonWavelengthGrid = New System.Windows.Forms.RadioButton()
        Me.NumericExtWavelengthGrid = New System.Windows.Forms.NumericUpDown()
        Me.Panel1 = New System.Windows.Forms.Panel()
        Me.RadioButtonLaserWithBlanking = New System.Windows.Forms.RadioButton()
        Me.RadioButtonLaserWithStepTrigger = New System.Windows.Forms.RadioButton()
        Me.LabelStopFreq = New System.Windows.Forms.Label()
        Me.CheckBoxRefCalFile = New System.Windows.Forms.CheckBox()
        Me.GroupBoxLU = New System.Windows.Forms.GroupBox()
        Me.RadioButtonLU = New System.Windows.Forms.RadioButton()
        Me.RadioButtonExt = New System.Windows.Forms.RadioButton()
        Me.CheckBoxLimitPMDEvaluation = New System.Windows.Forms.CheckBox()
        Me.NumericPMDEvalStart = New System.Windows.Forms.NumericUpDown()
        Me.PanelPMDEvaluation = New System.Windows.Forms.Panel()
        Me.Label15 = New System.Windows.Forms.Label()
        Me.Label14 = New System.Windows.Forms.Label()
        Me.Label13 = New System.Windows.Forms.Label()
        Me.NumericPMDEvalNumVal = New System.Windows.Forms.NumericUpDown()
        Me.Label12 = New System.Windows.Forms.Label()
        Me.NumericPMDEvalNumChan = New System.Windows.Forms.NumericUpDown()
        Me.Label11 = New System.Windows.Forms.Label()
        Me.CheckBoxAutoSelPowerSettings = New System.Windows.Forms.CheckBox()
        Me.PanelAutoPowerRef = New System.Windows.Forms.Panel()
        Me.Label17 = New System.Windows.Forms.Label()
        Me.CheckBoxHighSensMode = New System.Windows.Forms.CheckBox()
        Me.ComboBoxPowerReference = New System.Windows.Forms.ComboBox()
        Me.Label16 = New System.Windows.Forms.Label()
        Me.Label20 = New System.Windows.Forms.Label()
        Me.Button_PMD_ReEvaluate = New System.Windows.Forms.Button()
        Me.GroupBoxSweepSettings.SuspendLayout()
        CType(Me.NumericLaserNr, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.NumericUpDownPauseTime, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.NumericUpDownChannelStep, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.NumericUpDownLastChannel, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.NumericUpDownFirstChannel, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.NumericExtChannels, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.NumericExtFrequencyGrid, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.NumericExtStartFreq, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.GroupBoxExt.SuspendLayout()
        Me.Panel2.SuspendLayout()
        CType(Me.NumericExtStartWlen, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.NumericExtWavelengthGrid, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.Panel1.SuspendLayout()
        Me.GroupBoxLU.SuspendLayout()
        CType(Me.NumericPMDEvalStart, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.PanelPMDEvaluation.SuspendLayout()
        CType(Me.NumericPMDEvalNumVal, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.NumericPMDEvalNumChan, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.PanelAutoPowerRef.SuspendLayout()
        Me.SuspendLayout()
        '
        'Button_LU_Connect
        '
        Me.Button_LU_Connect.Location = New System.Drawing.Point(204, 25)
        Me.Button_LU_Connect.Name = "Button_LU_Connect"
        Me.Button_LU_Connect.Size = New System.Drawing.Size(110, 22)
        Me.Button_LU_Connect.TabIndex = 96
        Me.Button_LU_Connect.Text = "USB/LAN Connect"
        Me.Button_LU_Connect.UseVisualStyleBackColor = True
        '
        'Button_LU_Refresh
        '
        Me.Button_LU_Refresh.Location = New System.Drawing.Point(319, 25)
        Me.Button_LU_Refresh.Name = "Button_LU_Refresh"
        Me.Button_LU_Refresh.Size = New System.Drawing.Size(86, 22)
        Me.Button_LU_Refresh.TabIndex = 95
        Me.Button_LU_Refresh.Text = "USB Refresh..."
        Me.Button_LU_Refresh.UseVisualStyleBackColor = True
        '
        'ComboBox_LU_List
        '
        Me.ComboBox_LU_List.FormattingEnabled = True
        Me.ComboBox_LU_List.Items.AddRange(New Object() {"Please select device"})
        Me.ComboBox_LU_List.Location = New System.Drawing.Point(14, 26)
        Me.ComboBox_LU_List.Name = "ComboBox_LU_List"
        Me.ComboBox_LU_List.Size = New System.Drawing.Size(184, 21)
        Me.ComboBox_LU_List.TabIndex = 94
        '
        'RichTextBox1
        '
        Me.RichTextBox1.Location = New System.Drawing.Point(14, 79)
        Me.RichTextBox1.Name = "RichTextBox1"
        Me.RichTextBox1.Size = New System.Drawing.Size(184, 140)
        Me.RichTextBox1.TabIndex = 99
        Me.RichTextBox1.Text = ""
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(8, 58)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(98, 13)
        Me.Label1.TabIndex = 100
        Me.Label1.Text = "LU1000 Properties:"
        '
        'GroupBoxSweepSettings
        '
        Me.GroupBoxSweepSettings.Controls.Add(Me.ButtonSweepREF)
        Me.GroupBoxSweepSettings.Controls.Add(Me.Label7)
        Me.GroupBoxSweepSettings.Controls.Add(Me.NumericLaserNr)
        Me.GroupBoxSweepSettings.Controls.Add(Me.CheckBoxAutoSwitch)
        Me.GroupBoxSweepSettings.Controls.Add(Me.ButtonSweepDUT)
        Me.GroupBoxSweepSettings.Controls.Add(Me.Label5)
        Me.GroupBoxSweepSettings.Controls.Add(Me.NumericUpDownPauseTime)
        Me.GroupBoxSweepSettings.Controls.Add(Me.Label3)
        Me.GroupBoxSweepSettings.Controls.Add(Me.NumericUpDownChannelStep)
        Me.GroupBoxSweepSettings.Controls.Add(Me.Label2)
        Me.GroupBoxSweepSettings.Controls.Add(Me.NumericUpDownLastChannel)
        Me.GroupBoxSweepSettings.Controls.Add(Me.Label4)
        Me.GroupBoxSweepSettings.Controls.Add(Me.NumericUpDownFirstChannel)
        Me.GroupBoxSweepSettings.Location = New System.Drawing.Point(221, 74)
        Me.GroupBoxSweepSettings.Name = "GroupBoxSweepSettings"
        Me.GroupBoxSweepSettings.Size = New System.Drawing.Size(270, 145)
        Me.GroupBoxSweepSettings.TabIndex = 101
        Me.GroupBoxSweepSettings.TabStop = False
        '
        'ButtonSweepREF
        '
        Me.ButtonSweepREF.Location = New System.Drawing.Point(58, 115)
        Me.ButtonSweepREF.Name = "ButtonSweepREF"
        Me.ButtonSweepREF.Size = New System.Drawing.Size(99, 23)
        Me.ButtonSweepREF.TabIndex = 107
        Me.ButtonSweepREF.Text = "Run Ref. Sweep"
        Me.ButtonSweepREF.UseVisualStyleBackColor = True
        '
        'Label7
        '
        Me.Label7.AutoSize = True
        Me.Label7.Location = New System.Drawing.Point(26, 16)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(53, 13)
        Me.Label7.TabIndex = 105
        Me.Label7.Text = "Laser Nr.:"
        '
        'NumericLaserNr
        '
        Me.NumericLaserNr.Location = New System.Drawing.Point(86, 13)
        Me.NumericLaserNr.Maximum = New Decimal(New Integer() {4, 0, 0, 0})
        Me.NumericLaserNr.Minimum = New Decimal(New Integer() {1, 0, 0, 0})
        Me.NumericLaserNr.Name = "NumericLaserNr"
        Me.NumericLaserNr.Size = New System.Drawing.Size(48, 20)
        Me.NumericLaserNr.TabIndex = 104
        Me.NumericLaserNr.Value = New Decimal(New Integer() {1, 0, 0, 0})
        '
        'CheckBoxAutoSwitch
        '
        Me.CheckBoxAutoSwitch.AutoSize = True
        Me.CheckBoxAutoSwitch.Location = New System.Drawing.Point(14, 87)
        Me.CheckBoxAutoSwitch.Name = "CheckBoxAutoSwitch"
        Me.CheckBoxAutoSwitch.Size = New System.Drawing.Size(226, 17)
        Me.CheckBoxAutoSwitch.TabIndex = 103
        Me.CheckBoxAutoSwitch.Text = "Automatic switch Ref. /DUT at each Freq."
        Me.CheckBoxAutoSwitch.UseVisualStyleBackColor = True
        '
        'ButtonSweepDUT
        '
        Me.ButtonSweepDUT.Enabled = False
        Me.ButtonSweepDUT.Location = New System.Drawing.Point(165, 115)
        Me.ButtonSweepDUT.Name = "ButtonSweepDUT"
        Me.ButtonSweepDUT.Size = New System.Drawing.Size(99, 23)
        Me.ButtonSweepDUT.TabIndex = 102
        Me.ButtonSweepDUT.Text = "Run DUT Sweep"
        Me.ButtonSweepDUT.UseVisualStyleBackColor = True
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.Location = New System.Drawing.Point(139, 59)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(80, 13)
        Me.Label5.TabIndex = 52
        Me.Label5.Text = "Pause Time [s]:"
        '
        'NumericUpDownPauseTime
        '
        Me.NumericUpDownPauseTime.DecimalPlaces = 2
        Me.NumericUpDownPauseTime.Increment = New Decimal(New Integer() {5, 0, 0, 131072})
        Me.NumericUpDownPauseTime.Location = New System.Drawing.Point(220, 56)
        Me.NumericUpDownPauseTime.Maximum = New Decimal(New Integer() {999, 0, 0, 0})
        Me.NumericUpDownPauseTime.Name = "NumericUpDownPauseTime"
        Me.NumericUpDownPauseTime.Size = New System.Drawing.Size(44, 20)
        Me.NumericUpDownPauseTime.TabIndex = 51
        Me.NumericUpDownPauseTime.Value = New Decimal(New Integer() {5, 0, 0, 131072})
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(139, 36)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(74, 13)
        Me.Label3.TabIndex = 50
        Me.Label3.Text = "Channel Step:"
        '
        'NumericUpDownChannelStep
        '
        Me.NumericUpDownChannelStep.Location = New System.Drawing.Point(220, 33)
        Me.NumericUpDownChannelStep.Maximum = New Decimal(New Integer() {999, 0, 0, 0})
        Me.NumericUpDownChannelStep.Minimum = New Decimal(New Integer() {1, 0, 0, 0})
        Me.NumericUpDownChannelStep.Name = "NumericUpDownChannelStep"
        Me.NumericUpDownChannelStep.Size = New System.Drawing.Size(44, 20)
        Me.NumericUpDownChannelStep.TabIndex = 49
        Me.NumericUpDownChannelStep.Value = New Decimal(New Integer() {1, 0, 0, 0})
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(11, 60)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(72, 13)
        Me.Label2.TabIndex = 48
        Me.Label2.Text = "Last Channel:"
        '
        'NumericUpDownLastChannel
        '
        Me.NumericUpDownLastChannel.Location = New System.Drawing.Point(86, 57)
        Me.NumericUpDownLastChannel.Maximum = New Decimal(New Integer() {999, 0, 0, 0})
        Me.NumericUpDownLastChannel.Minimum = New Decimal(New Integer() {1, 0, 0, 0})
        Me.NumericUpDownLastChannel.Name = "NumericUpDownLastChannel"
        Me.NumericUpDownLastChannel.Size = New System.Drawing.Size(48, 20)
        Me.NumericUpDownLastChannel.TabIndex = 47
        Me.NumericUpDownLastChannel.Value = New Decimal(New Integer() {1, 0, 0, 0})
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Location = New System.Drawing.Point(11, 38)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(71, 13)
        Me.Label4.TabIndex = 46
        Me.Label4.Text = "First Channel:"
        '
        'NumericUpDownFirstChannel
        '
        Me.NumericUpDownFirstChannel.Location = New System.Drawing.Point(86, 35)
        Me.NumericUpDownFirstChannel.Maximum = New Decimal(New Integer() {999, 0, 0, 0})
        Me.NumericUpDownFirstChannel.Minimum = New Decimal(New Integer() {1, 0, 0, 0})
        Me.NumericUpDownFirstChannel.Name = "NumericUpDownFirstChannel"
        Me.NumericUpDownFirstChannel.Size = New System.Drawing.Size(48, 20)
        Me.NumericUpDownFirstChannel.TabIndex = 45
        Me.NumericUpDownFirstChannel.Value = New Decimal(New Integer() {1, 0, 0, 0})
        '
        'ButtonSaveFile
        '
        Me.ButtonSaveFile.Enabled = False
        Me.ButtonSaveFile.Location = New System.Drawing.Point(324, 553)
        Me.ButtonSaveFile.Name = "ButtonSaveFile"
        Me.ButtonSaveFile.Size = New System.Drawing.Size(99, 23)
        Me.ButtonSaveFile.TabIndex = 104
        Me.ButtonSaveFile.Text = "Save Data to File"
        Me.ButtonSaveFile.UseVisualStyleBackColor = True
        '
        'Label6
        '
        Me.Label6.AutoSize = True
        Me.Label6.Location = New System.Drawing.Point(218, 58)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(84, 13)
        Me.Label6.TabIndex = 102
        Me.Label6.Text = "Sweep Settings:"
        '
        'ButtonClose
        '
        Me.ButtonClose.Location = New System.Drawing.Point(431, 553)
        Me.ButtonClose.Name = "ButtonClose"
        Me.ButtonClose.Size = New System.Drawing.Size(99, 23)
        Me.ButtonClose.TabIndex = 103
        Me.ButtonClose.Text = "Close"
        Me.ButtonClose.UseVisualStyleBackColor = True
        '
        'ButtonExtSweepREF
        '
        Me.ButtonExtSweepREF.Location = New System.Drawing.Point(279, 144)
        Me.ButtonExtSweepREF.Name = "ButtonExtSweepREF"
        Me.ButtonExtSweepREF.Size = New System.Drawing.Size(99, 23)
        Me.ButtonExtSweepREF.TabIndex = 109
        Me.ButtonExtSweepREF.Text = "Rec. Ref. Sweep"
        Me.ButtonExtSweepREF.UseVisualStyleBackColor = True
        '
        'ButtonExtSweepDUT
        '
        Me.ButtonExtSweepDUT.Enabled = False
        Me.ButtonExtSweepDUT.Location = New System.Drawing.Point(384, 144)
        Me.ButtonExtSweepDUT.Name = "ButtonExtSweepDUT"
        Me.ButtonExtSweepDUT.Size = New System.Drawing.Size(100, 23)
        Me.ButtonExtSweepDUT.TabIndex = 108
        Me.ButtonExtSweepDUT.Text = "Rec. DUT Sweep"
        Me.ButtonExtSweepDUT.UseVisualStyleBackColor = True
        '
        'Label8
        '
        Me.Label8.AutoSize = True
        Me.Label8.Location = New System.Drawing.Point(37, 86)
        Me.Label8.Name = "Label8"
        Me.Label8.Size = New System.Drawing.Size(54, 13)
        Me.Label8.TabIndex = 111
        Me.Label8.Text = "Channels:"
        '
        'NumericExtChannels
        '
        Me.NumericExtChannels.Location = New System.Drawing.Point(97, 83)
        Me.NumericExtChannels.Maximum = New Decimal(New Integer() {99999, 0, 0, 0})
        Me.NumericExtChannels.Minimum = New Decimal(New Integer() {2, 0, 0, 0})
        Me.NumericExtChannels.Name = "NumericExtChannels"
        Me.NumericExtChannels.Size = New System.Drawing.Size(48, 20)
        Me.NumericExtChannels.TabIndex = 110
        Me.NumericExtChannels.Value = New Decimal(New Integer() {21, 0, 0, 0})
        '
        'NumericExtFrequencyGrid
        '
        Me.NumericExtFrequencyGrid.DecimalPlaces = 2
        Me.NumericExtFrequencyGrid.Enabled = False
        Me.NumericExtFrequencyGrid.Location = New System.Drawing.Point(140, 26)
        Me.NumericExtFrequencyGrid.Maximum = New Decimal(New Integer() {1000, 0, 0, 0})
        Me.NumericExtFrequencyGrid.Minimum = New Decimal(New Integer() {1, 0, 0, 0})
        Me.NumericExtFrequencyGrid.Name = "NumericExtFrequencyGrid"
        Me.NumericExtFrequencyGrid.Size = New System.Drawing.Size(57, 20)
        Me.NumericExtFrequencyGrid.TabIndex = 112
        Me.NumericExtFrequencyGrid.Value = New Decimal(New Integer() {50, 0, 0, 0})
        '
        'Label10
        '
        Me.Label10.AutoSize = True
        Me.Label10.Location = New System.Drawing.Point(74, 28)
        Me.Label10.Name = "Label10"
        Me.Label10.Size = New System.Drawing.Size(62, 13)
        Me.Label10.TabIndex = 115
        Me.Label10.Text = "Step [GHz]:"
        '
        'NumericExtStartFreq
        '
        Me.NumericExtStartFreq.DecimalPlaces = 2
        Me.NumericExtStartFreq.Enabled = False
        Me.NumericExtStartFreq.Increment = New Decimal(New Integer() {1, 0, 0, 131072})
        Me.NumericExtStartFreq.Location = New System.Drawing.Point(140, 3)
        Me.NumericExtStartFreq.Maximum = New Decimal(New Integer() {999, 0, 0, 0})
        Me.NumericExtStartFreq.Minimum = New Decimal(New Integer() {1, 0, 0, 0})
        Me.NumericExtStartFreq.Name = "NumericExtStartFreq"
        Me.NumericExtStartFreq.Size = New System.Drawing.Size(57, 20)
        Me.NumericExtStartFreq.TabIndex = 114
        Me.NumericExtStartFreq.Value = New Decimal(New Integer() {1917, 0, 0, 65536})
        '
        'GroupBoxExt
        '
        Me.GroupBoxExt.Controls.Add(Me.ButtonLoadSweepCalibration)
        Me.GroupBoxExt.Controls.Add(Me.ButtonRunSweepCalibration)
        Me.GroupBoxExt.Controls.Add(Me.Panel2)
        Me.GroupBoxExt.Controls.Add(Me.Panel1)
        Me.GroupBoxExt.Controls.Add(Me.LabelStopFreq)
        Me.GroupBoxExt.Controls.Add(Me.Label8)
        Me.GroupBoxExt.Controls.Add(Me.ButtonExtSweepDUT)
        Me.GroupBoxExt.Controls.Add(Me.ButtonExtSweepREF)
        Me.GroupBoxExt.Controls.Add(Me.NumericExtChannels)
        Me.GroupBoxExt.Enabled = False
        Me.GroupBoxExt.Location = New System.Drawing.Point(39, 373)
        Me.GroupBoxExt.Name = "GroupBoxExt"
        Me.GroupBoxExt.Size = New System.Drawing.Size(494, 175)
        Me.GroupBoxExt.TabIndex = 116
        Me.GroupBoxExt.TabStop = False
        '
        'ButtonLoadSweepCalibration
        '
        Me.ButtonLoadSweepCalibration.Location = New System.Drawing.Point(112, 144)
        Me.ButtonLoadSweepCalibration.Name = "ButtonLoadSweepCalibration"
        Me.ButtonLoadSweepCalibration.Size = New System.Drawing.Size(99, 23)
        Me.ButtonLoadSweepCalibration.TabIndex = 131
        Me.ButtonLoadSweepCalibration.Text = "Load Calibration"
        Me.ButtonLoadSweepCalibration.UseVisualStyleBackColor = True
        '
        'ButtonRunSweepCalibration
        '
        Me.ButtonRunSweepCalibration.Location = New System.Drawing.Point(7, 144)
        Me.ButtonRunSweepCalibration.Name = "ButtonRunSweepCalibration"
        Me.ButtonRunSweepCalibration.Size = New System.Drawing.Size(99, 23)
        Me.ButtonRunSweepCalibration.TabIndex = 130
        Me.ButtonRunSweepCalibration.Text = "Run Calibration"
        Me.ButtonRunSweepCalibration.UseVisualStyleBackColor = True
        '
        'Panel2
        '
        Me.Panel2.Controls.Add(Me.Label9)
        Me.Panel2.Controls.Add(Me.NumericExtStartWlen)
        Me.Panel2.Controls.Add(Me.RadioButtonFrequencyGrid)
        Me.Panel2.Controls.Add(Me.NumericExtFrequencyGrid)
        Me.Panel2.Controls.Add(Me.RadioButtonWavelengthGrid)
        Me.Panel2.Controls.Add(Me.NumericExtWavelengthGrid)
        Me.Panel2.Controls.Add(Me.Label10)
        Me.Panel2.Controls.Add(Me.NumericExtStartFreq)
        Me.Panel2.Location = New System.Drawing.Point(250, 19)
        Me.Panel2.Name = "Panel2"
        Me.Panel2.Size = New System.Drawing.Size(233, 108)
        Me.Panel2.TabIndex = 129
        '
        'Label9
        '
        Me.Label9.AutoSize = True
        Me.Label9.Location = New System.Drawing.Point(83, 80)
        Me.Label9.Name = "Label9"
        Me.Label9.Size = New System.Drawing.Size(55, 13)
        Me.Label9.TabIndex = 128
        Me.Label9.Text = "Step [nm]:"
        '
        'NumericExtStartWlen
        '
        Me.NumericExtStartWlen.DecimalPlaces = 2
        Me.NumericExtStartWlen.Increment = New Decimal(New Integer() {1, 0, 0, 131072})
        Me.NumericExtStartWlen.Location = New System.Drawing.Point(138, 56)
        Me.NumericExtStartWlen.Maximum = New Decimal(New Integer() {1999, 0, 0, 0})
        Me.NumericExtStartWlen.Minimum = New Decimal(New Integer() {1, 0, 0, 0})
        Me.NumericExtStartWlen.Name = "NumericExtStartWlen"
        Me.NumericExtStartWlen.Size = New System.Drawing.Size(59, 20)
        Me.NumericExtStartWlen.TabIndex = 127
        Me.NumericExtStartWlen.Value = New Decimal(New Integer() {1550, 0, 0, 0})
        '
        'RadioButtonFrequencyGrid
        '
        Me.RadioButtonFrequencyGrid.AutoSize = True
        Me.RadioButtonFrequencyGrid.Location = New System.Drawing.Point(3, 3)
        Me.RadioButtonFrequencyGrid.Name = "RadioButtonFrequencyGrid"
        Me.RadioButtonFrequencyGrid.Size = New System.Drawing.Size(135, 17)
        Me.RadioButtonFrequencyGrid.TabIndex = 123
        Me.RadioButtonFrequencyGrid.Text = "Frequency, Start [THz]:"
        Me.RadioButtonFrequencyGrid.UseVisualStyleBackColor = True
        '
        'RadioButtonWavelengthGrid
        '
        Me.RadioButtonWavelengthGrid.AutoSize = True
        Me.RadioButtonWavelengthGrid.Checked = True
        Me.RadioButtonWavelengthGrid.Location = New System.Drawing.Point(3, 57)
        Me.RadioButtonWavelengthGrid.Name = "RadioButtonWavelengthGrid"
        Me.RadioButtonWavelengthGrid.Size = New System.Drawing.Size(137, 17)
        Me.RadioButtonWavelengthGrid.TabIndex = 124
        Me.RadioButtonWavelengthGrid.TabStop = True
        Me.RadioButtonWavelengthGrid.Text = "Wavelength, Start [nm]:"
        Me.RadioButtonWavelengthGrid.UseVisualStyleBackColor = True
        '
        'NumericExtWavelengthGrid
        '
        Me.NumericExtWavelengthGrid.DecimalPlaces = 3
        Me.NumericExtWavelengthGrid.Increment = New Decimal(New Integer() {1, 0, 0, 131072})
        Me.NumericExtWavelengthGrid.Location = New System.Drawing.Point(138, 79)
        Me.NumericExtWavelengthGrid.Maximum = New Decimal(New Integer() {1, 0, 0, 0})
        Me.NumericExtWavelengthGrid.Minimum = New Decimal(New Integer() {1, 0, 0, 196608})
        Me.NumericExtWavelengthGrid.Name = "NumericExtWavelengthGrid"
        Me.NumericExtWavelengthGrid.Size = New System.Drawing.Size(59, 20)
        Me.NumericExtWavelengthGrid.TabIndex = 125
        Me.NumericExtWavelengthGrid.Value = New Decimal(New Integer() {1, 0, 0, 0})
        '
        'Panel1
        '
        Me.Panel1.Controls.Add(Me.RadioButtonLaserWithBlanking)
        Me.Panel1.Controls.Add(Me.RadioButtonLaserWithStepTrigger)
        Me.Panel1.Location = New System.Drawing.Point(14, 19)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(205, 48)
        Me.Panel1.TabIndex = 128
        '
        'RadioButtonLaserWithBlanking
        '
        Me.RadioButtonLaserWithBlanking.AutoSize = True
        Me.RadioButtonLaserWithBlanking.Location = New System.Drawing.Point(3, 5)
        Me.RadioButtonLaserWithBlanking.Name = "RadioButtonLaserWithBlanking"
        Me.RadioButtonLaserWithBlanking.Size = New System.Drawing.Size(188, 17)
        Me.RadioButtonLaserWithBlanking.TabIndex = 121
        Me.RadioButtonLaserWithBlanking.Text = "Laser with blanking between steps"
        Me.RadioButtonLaserWithBlanking.UseVisualStyleBackColor = True
        '
        'RadioButtonLaserWithStepTrigger
        '
        Me.RadioButtonLaserWithStepTrigger.AutoSize = True
        Me.RadioButtonLaserWithStepTrigger.Checked = True
        Me.RadioButtonLaserWithStepTrigger.Location = New System.Drawing.Point(3, 26)
        Me.RadioButtonLaserWithStepTrigger.Name = "RadioButtonLaserWithStepTrigger"
        Me.RadioButtonLaserWithStepTrigger.Size = New System.Drawing.Size(146, 17)
        Me.RadioButtonLaserWithStepTrigger.TabIndex = 122
        Me.RadioButtonLaserWithStepTrigger.TabStop = True
        Me.RadioButtonLaserWithStepTrigger.Text = "Laser with step trigger out"
        Me.RadioButtonLaserWithStepTrigger.UseVisualStyleBackColor = True
        '
        'LabelStopFreq
        '
        Me.LabelStopFreq.AutoSize = True
        Me.LabelStopFreq.Location = New System.Drawing.Point(34, 111)
        Me.LabelStopFreq.Name = "LabelStopFreq"
        Me.LabelStopFreq.Size = New System.Drawing.Size(180, 13)
        Me.LabelStopFreq.TabIndex = 127
        Me.LabelStopFreq.Text = "Stopfreq.: 198.00 THz  (1620.00 nm)"
        '
        'CheckBoxRefCalFile
        '
        Me.CheckBoxRefCalFile.AutoSize = True
        Me.CheckBoxRefCalFile.Location = New System.Drawing.Point(9, 11)
        Me.CheckBoxRefCalFile.Name = "CheckBoxRefCalFile"
        Me.CheckBoxRefCalFile.Size = New System.Drawing.Size(112, 17)
        Me.CheckBoxRefCalFile.TabIndex = 117
        Me.CheckBoxRefCalFile.Text = "Use calibration file"
        Me.CheckBoxRefCalFile.UseVisualStyleBackColor = True
        '
        'GroupBoxLU
        '
        Me.GroupBoxLU.BackColor = System.Drawing.SystemColors.Control
        Me.GroupBoxLU.Controls.Add(Me.ComboBox_LU_List)
        Me.GroupBoxLU.Controls.Add(Me.Button_LU_Refresh)
        Me.GroupBoxLU.Controls.Add(Me.Button_LU_Connect)
        Me.GroupBoxLU.Controls.Add(Me.RichTextBox1)
        Me.GroupBoxLU.Controls.Add(Me.Label1)
        Me.GroupBoxLU.Controls.Add(Me.Label6)
        Me.GroupBoxLU.Controls.Add(Me.GroupBoxSweepSettings)
        Me.GroupBoxLU.Location = New System.Drawing.Point(39, 125)
        Me.GroupBoxLU.Name = "GroupBoxLU"
        Me.GroupBoxLU.Size = New System.Drawing.Size(494, 230)
        Me.GroupBoxLU.TabIndex = 118
        Me.GroupBoxLU.TabStop = False
        '
        'RadioButtonLU
        '
        Me.RadioButtonLU.AutoSize = True
        Me.RadioButtonLU.Checked = True
        Me.RadioButtonLU.Location = New System.Drawing.Point(9, 108)
        Me.RadioButtonLU.Name = "RadioButtonLU"
        Me.RadioButtonLU.Size = New System.Drawing.Size(241, 17)
        Me.RadioButtonLU.TabIndex = 119
        Me.RadioButtonLU.TabStop = True
        Me.RadioButtonLU.Text = "Privaren LU1000, connected by USB or LAN"
        Me.RadioButtonLU.UseVisualStyleBackColor = True
        '
        'RadioButtonExt
        '
        Me.RadioButtonExt.AutoSize = True
        Me.RadioButtonExt.Location = New System.Drawing.Point(9, 360)
        Me.RadioButtonExt.Name = "RadioButtonExt"
        Me.RadioButtonExt.Size = New System.Drawing.Size(165, 17)
        Me.RadioButtonExt.TabIndex = 120
        Me.RadioButtonExt.Text = "Other laser, controlled by user"
        Me.RadioButtonExt.UseVisualStyleBackColor = True
        '
        'CheckBoxLimitPMDEvaluation
        '
        Me.CheckBoxLimitPMDEvaluation.AutoSize = True
        Me.CheckBoxLimitPMDEvaluation.Location = New System.Drawing.Point(9, 34)
        Me.CheckBoxLimitPMDEvaluation.Name = "CheckBoxLimitPMDEvaluation"
        Me.CheckBoxLimitPMDEvaluation.Size = New System.Drawing.Size(156, 17)
        Me.CheckBoxLimitPMDEvaluation.TabIndex = 121
        Me.CheckBoxLimitPMDEvaluation.Text = "Limit PMD evaluation range"
        Me.CheckBoxLimitPMDEvaluation.UseVisualStyleBackColor = True
        '
        'NumericPMDEvalStart
        '
        Me.NumericPMDEvalStart.Location = New System.Drawing.Point(10, 29)
        Me.NumericPMDEvalStart.Maximum = New Decimal(New Integer() {99999, 0, 0, 0})
        Me.NumericPMDEvalStart.Minimum = New Decimal(New Integer() {1, 0, 0, 0})
        Me.NumericPMDEvalStart.Name = "NumericPMDEvalStart"
        Me.NumericPMDEvalStart.Size = New System.Drawing.Size(57, 20)
        Me.NumericPMDEvalStart.TabIndex = 129
        Me.NumericPMDEvalStart.Value = New Decimal(New Integer() {1, 0, 0, 0})
        '
        'PanelPMDEvaluation
        '
        Me.PanelPMDEvaluation.Controls.Add(Me.Label15)
        Me.PanelPMDEvaluation.Controls.Add(Me.Label14)
        Me.PanelPMDEvaluation.Controls.Add(Me.Label13)
        Me.PanelPMDEvaluation.Controls.Add(Me.NumericPMDEvalNumVal)
        Me.PanelPMDEvaluation.Controls.Add(Me.Label12)
        Me.PanelPMDEvaluation.Controls.Add(Me.NumericPMDEvalNumChan)
        Me.PanelPMDEvaluation.Controls.Add(Me.Label11)
        Me.PanelPMDEvaluation.Controls.Add(Me.NumericPMDEvalStart)
        Me.PanelPMDEvaluation.Enabled = False
        Me.PanelPMDEvaluation.Location = New System.Drawing.Point(165, 4)
        Me.PanelPMDEvaluation.Name = "PanelPMDEvaluation"
        Me.PanelPMDEvaluation.Size = New System.Drawing.Size(252, 54)
        Me.PanelPMDEvaluation.TabIndex = 130
        '
        'Label15
        '
        Me.Label15.AutoSize = True
        Me.Label15.Location = New System.Drawing.Point(85, 14)
        Me.Label15.Name = "Label15"
        Me.Label15.Size = New System.Drawing.Size(56, 13)
        Me.Label15.TabIndex = 135
        Me.Label15.Text = "combined:"
        '
        'Label14
        '
        Me.Label14.AutoSize = True
        Me.Label14.Location = New System.Drawing.Point(173, 14)
        Me.Label14.Name = "Label14"
        Me.Label14.Size = New System.Drawing.Size(72, 13)
        Me.Label14.TabIndex = 134
        Me.Label14.Text = "values (0=all):"
        '
        'Label13
        '
        Me.Label13.AutoSize = True
        Me.Label13.Location = New System.Drawing.Point(176, 3)
        Me.Label13.Name = "Label13"
        Me.Label13.Size = New System.Drawing.Size(63, 13)
        Me.Label13.TabIndex = 132
        Me.Label13.Text = "No. of PMD"
        '
        'NumericPMDEvalNumVal
        '
        Me.NumericPMDEvalNumVal.Location = New System.Drawing.Point(179, 30)
        Me.NumericPMDEvalNumVal.Maximum = New Decimal(New Integer() {99999, 0, 0, 0})
        Me.NumericPMDEvalNumVal.Name = "NumericPMDEvalNumVal"
        Me.NumericPMDEvalNumVal.Size = New System.Drawing.Size(57, 20)
        Me.NumericPMDEvalNumVal.TabIndex = 133
        '
        'Label12
        '
        Me.Label12.AutoSize = True
        Me.Label12.Location = New System.Drawing.Point(76, 3)
        Me.Label12.Name = "Label12"
        Me.Label12.Size = New System.Drawing.Size(82, 13)
        Me.Label12.TabIndex = 130
        Me.Label12.Text = "No. of channels"
        '
        'NumericPMDEvalNumChan
        '
        Me.NumericPMDEvalNumChan.Location = New System.Drawing.Point(88, 29)
        Me.NumericPMDEvalNumChan.Maximum = New Decimal(New Integer() {99999, 0, 0, 0})
        Me.NumericPMDEvalNumChan.Minimum = New Decimal(New Integer() {2, 0, 0, 0})
        Me.NumericPMDEvalNumChan.Name = "NumericPMDEvalNumChan"
        Me.NumericPMDEvalNumChan.Size = New System.Drawing.Size(57, 20)
        Me.NumericPMDEvalNumChan.TabIndex = 131
        Me.NumericPMDEvalNumChan.Value = New Decimal(New Integer() {2, 0, 0, 0})
        '
        'Label11
        '
        Me.Label11.AutoSize = True
        Me.Label11.Location = New System.Drawing.Point(3, 13)
        Me.Label11.Name = "Label11"
        Me.Label11.Size = New System.Drawing.Size(70, 13)
        Me.Label11.TabIndex = 108
        Me.Label11.Text = "Startchannel:"
        '
        'CheckBoxAutoSelPowerSettings
        '
        Me.CheckBoxAutoSelPowerSettings.AutoSize = True
        Me.CheckBoxAutoSelPowerSettings.Location = New System.Drawing.Point(9, 64)
        Me.CheckBoxAutoSelPowerSettings.Name = "CheckBoxAutoSelPowerSettings"
        Me.CheckBoxAutoSelPowerSettings.Size = New System.Drawing.Size(150, 17)
        Me.CheckBoxAutoSelPowerSettings.TabIndex = 131
        Me.CheckBoxAutoSelPowerSettings.Text = "Auto-select power settings"
        Me.CheckBoxAutoSelPowerSettings.UseVisualStyleBackColor = True
        '
        'PanelAutoPowerRef
        '
        Me.PanelAutoPowerRef.Controls.Add(Me.Label17)
        Me.PanelAutoPowerRef.Controls.Add(Me.CheckBoxHighSensMode)
        Me.PanelAutoPowerRef.Controls.Add(Me.ComboBoxPowerReference)
        Me.PanelAutoPowerRef.Controls.Add(Me.Label16)
        Me.PanelAutoPowerRef.Controls.Add(Me.Label20)
        Me.PanelAutoPowerRef.Enabled = False
        Me.PanelAutoPowerRef.Location = New System.Drawing.Point(154, 62)
        Me.PanelAutoPowerRef.Name = "PanelAutoPowerRef"
        Me.PanelAutoPowerRef.Size = New System.Drawing.Size(332, 46)
        Me.PanelAutoPowerRef.TabIndex = 136
        '
        'Label17
        '
        Me.Label17.AutoSize = True
        Me.Label17.Location = New System.Drawing.Point(186, 27)
        Me.Label17.Name = "Label17"
        Me.Label17.Size = New System.Drawing.Size(24, 13)
        Me.Label17.TabIndex = 138
        Me.Label17.Text = "uW"
        '
        'CheckBoxHighSensMode
        '
        Me.CheckBoxHighSensMode.AutoSize = True
        Me.CheckBoxHighSensMode.Location = New System.Drawing.Point(220, 25)
        Me.CheckBoxHighSensMode.Name = "CheckBoxHighSensMode"
        Me.CheckBoxHighSensMode.Size = New System.Drawing.Size(107, 17)
        Me.CheckBoxHighSensMode.TabIndex = 137
        Me.CheckBoxHighSensMode.Text = "High-Sens. mode"
        Me.CheckBoxHighSensMode.UseVisualStyleBackColor = True
        '
        'ComboBoxPowerReference
        '
        Me.ComboBoxPowerReference.FormattingEnabled = True
        Me.ComboBoxPowerReference.Items.AddRange(New Object() {"8192", "4096", "2048", "1024", "512", "256", "128", "64", "32", "16", "8", "4", "2"})
        Me.ComboBoxPowerReference.Location = New System.Drawing.Point(132, 23)
        Me.ComboBoxPowerReference.Name = "ComboBoxPowerReference"
        Me.ComboBoxPowerReference.Size = New System.Drawing.Size(53, 21)
        Me.ComboBoxPowerReference.TabIndex = 136
        '
        'Label16
        '
        Me.Label16.AutoSize = True
        Me.Label16.Location = New System.Drawing.Point(5, 27)
        Me.Label16.Name = "Label16"
        Me.Label16.Size = New System.Drawing.Size(127, 13)
        Me.Label16.TabIndex = 135
        Me.Label16.Text = "DUT: Normalization level:"
        '
        'Label20
        '
        Me.Label20.AutoSize = True
        Me.Label20.Location = New System.Drawing.Point(5, 5)
        Me.Label20.Name = "Label20"
        Me.Label20.Size = New System.Drawing.Size(208, 13)
        Me.Label20.TabIndex = 108
        Me.Label20.Text = "REF: See ""Settings"" menu in main window"
        '
        'Button_PMD_ReEvaluate
        '
        Me.Button_PMD_ReEvaluate.Enabled = False
        Me.Button_PMD_ReEvaluate.Location = New System.Drawing.Point(423, 34)
        Me.Button_PMD_ReEvaluate.Name = "Button_PMD_ReEvaluate"
        Me.Button_PMD_ReEvaluate.Size = New System.Drawing.Size(77, 22)
        Me.Button_PMD_ReEvaluate.TabIndex = 103
        Me.Button_PMD_ReEvaluate.Text = "Re-evaluate"
        Me.Button_PMD_ReEvaluate.UseVisualStyleBackColor = True
        '
        'SweepLU1000
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(534, 581)
        Me.Controls.Add(Me.Button_PMD_ReEvaluate)
        Me.Controls.Add(Me.PanelAutoPowerRef)
        Me.Controls.Add(Me.CheckBoxAutoSelPowerSettings)
        Me.Controls.Add(Me.PanelPMDEvaluation)
        Me.Controls.Add(Me.CheckBoxLimitPMDEvaluation)
        Me.Controls.Add(Me.RadioButtonExt)
        Me.Controls.Add(Me.RadioButtonLU)
        Me.Controls.Add(Me.GroupBoxLU)
        Me.Controls.Add(Me.CheckBoxRefCalFile)
        Me.Controls.Add(Me.GroupBoxExt)
        Me.Controls.Add(Me.ButtonSaveFile)
        Me.Controls.Add(Me.ButtonClose)
        Me.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Name = "SweepLU1000"
        Me.Text = "Wavelength Sweep"
        Me.GroupBoxSweepSettings.ResumeLayout(False)
        Me.GroupBoxSweepSettings.PerformLayout()
        CType(Me.NumericLaserNr, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.NumericUpDownPauseTime, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.NumericUpDownChannelStep, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.NumericUpDownLastChannel, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.NumericUpDownFirstChannel, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.NumericExtChannels, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.NumericExtFrequencyGrid, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.NumericExtStartFreq, System.ComponentModel.ISupportInitialize).EndInit()
        Me.GroupBoxExt.ResumeLayout(False)
        Me.GroupBoxExt.PerformLayout()
        Me.Panel2.ResumeLayout(False)
        Me.Panel2.PerformLayout()
        CType(Me.NumericExtStartWlen, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.NumericExtWavelengthGrid, System.ComponentModel.ISupportInitialize).EndInit()
        Me.Panel1.ResumeLayout(False)
        Me.Panel1.PerformLayout()
        Me.GroupBoxLU.ResumeLayout(False)
        Me.GroupBoxLU.PerformLayout()
        CType(Me.NumericPMDEvalStart, System.ComponentModel.ISupportInitialize).EndInit()
        Me.PanelPMDEvaluation.ResumeLayout(False)
        Me.PanelPMDEvaluation.PerformLayout()
        CType(Me.NumericPMDEvalNumVal, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.NumericPMDEvalNumChan, System.ComponentModel.ISupportInitialize).EndInit()
        Me.PanelAutoPowerRef.ResumeLayout(False)
        Me.PanelAutoPowerRef.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents Button_LU_Connect As System.Windows.Forms.Button
    Friend WithEvents Button_LU_Refresh As System.Windows.Forms.Button
    Friend WithEvents ComboBox_LU_List As System.Windows.Forms.ComboBox
    Friend WithEvents RichTextBox1 As System.Windows.Forms.RichTextBox
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents GroupBoxSweepSettings As System.Windows.Forms.GroupBox
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents NumericUpDownLastChannel As System.Windows.Forms.NumericUpDown
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents NumericUpDownFirstChannel As System.Windows.Forms.NumericUpDown
    Friend WithEvents ButtonSweepDUT As System.Windows.Forms.Button
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents NumericUpDownPauseTime As System.Windows.Forms.NumericUpDown
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents NumericUpDownChannelStep As System.Windows.Forms.NumericUpDown
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents ButtonClose As System.Windows.Forms.Button
    Friend WithEvents Label7 As System.Windows.Forms.Label
    Friend WithEvents NumericLaserNr As System.Windows.Forms.NumericUpDown
    Friend WithEvents CheckBoxAutoSwitch As System.Windows.Forms.CheckBox
    Friend WithEvents ButtonSweepREF As System.Windows.Forms.Button
    Friend WithEvents ButtonSaveFile As System.Windows.Forms.Button
    Friend WithEvents ButtonExtSweepREF As System.Windows.Forms.Button
    Friend WithEvents ButtonExtSweepDUT As System.Windows.Forms.Button
    Friend WithEvents Label8 As System.Windows.Forms.Label
    Friend WithEvents NumericExtChannels As System.Windows.Forms.NumericUpDown
    Friend WithEvents NumericExtFrequencyGrid As System.Windows.Forms.NumericUpDown
    Friend WithEvents Label10 As System.Windows.Forms.Label
    Friend WithEvents NumericExtStartFreq As System.Windows.Forms.NumericUpDown
    Friend WithEvents GroupBoxExt As System.Windows.Forms.GroupBox
    Friend WithEvents CheckBoxRefCalFile As System.Windows.Forms.CheckBox
    Friend WithEvents GroupBoxLU As System.Windows.Forms.GroupBox
    Friend WithEvents RadioButtonLU As System.Windows.Forms.RadioButton
    Friend WithEvents RadioButtonExt As System.Windows.Forms.RadioButton
    Friend WithEvents RadioButtonLaserWithStepTrigger As System.Windows.Forms.RadioButton
    Friend WithEvents RadioButtonLaserWithBlanking As System.Windows.Forms.RadioButton
    Friend WithEvents LabelStopFreq As System.Windows.Forms.Label
    Friend WithEvents NumericExtWavelengthGrid As System.Windows.Forms.NumericUpDown
    Friend WithEvents RadioButtonWavelengthGrid As System.Windows.Forms.RadioButton
    Friend WithEvents RadioButtonFrequencyGrid As System.Windows.Forms.RadioButton
    Friend WithEvents Panel2 As System.Windows.Forms.Panel
    Friend WithEvents Panel1 As System.Windows.Forms.Panel
    Friend WithEvents Label9 As System.Windows.Forms.Label
    Friend WithEvents NumericExtStartWlen As System.Windows.Forms.NumericUpDown
    Friend WithEvents CheckBoxLimitPMDEvaluation As System.Windows.Forms.CheckBox
    Friend WithEvents NumericPMDEvalStart As System.Windows.Forms.NumericUpDown
    Friend WithEvents PanelPMDEvaluation As System.Windows.Forms.Panel
    Friend WithEvents Label14 As System.Windows.Forms.Label
    Friend WithEvents Label13 As System.Windows.Forms.Label
    Friend WithEvents NumericPMDEvalNumVal As System.Windows.Forms.NumericUpDown
    Friend WithEvents Label12 As System.Windows.Forms.Label
    Friend WithEvents NumericPMDEvalNumChan As System.Windows.Forms.NumericUpDown
    Friend WithEvents Label11 As System.Windows.Forms.Label
    Friend WithEvents Label15 As System.Windows.Forms.Label
    Friend WithEvents CheckBoxAutoSelPowerSettings As System.Windows.Forms.CheckBox
    Friend WithEvents PanelAutoPowerRef As System.Windows.Forms.Panel
    Friend WithEvents Label16 As System.Windows.Forms.Label
    Friend WithEvents Label20 As System.Windows.Forms.Label
    Friend WithEvents CheckBoxHighSensMode As System.Windows.Forms.CheckBox
    Friend WithEvents ComboBoxPowerReference As System.Windows.Forms.ComboBox
    Friend WithEvents Label17 As System.Windows.Forms.Label
    Friend WithEvents Button_PMD_ReEvaluate As System.Windows.Forms.Button
    Friend WithEvents ButtonLoadSweepCalibration As Button
    Friend WithEvents ButtonRunSweepCalibration As Button
End Class
