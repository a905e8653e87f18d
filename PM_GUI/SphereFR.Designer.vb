<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class SphereFR
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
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

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.PictureBoxSphere = New System.Windows.Forms.PictureBox()
        Me.PictureBoxBars = New System.Windows.Forms.PictureBox()
        Me.LabelPower_mW = New System.Windows.Forms.Label()
        Me.LabelPower_dB = New System.Windows.Forms.Label()
        Me.LabelDOPTitle = New System.Windows.Forms.Label()
        Me.LabelDOPValue = New System.Windows.Forms.Label()
        Me.LabelStokes1Title = New System.Windows.Forms.Label()
        Me.LabelStokes1Value = New System.Windows.Forms.Label()
        Me.LabelStokes2Title = New System.Windows.Forms.Label()
        Me.LabelStokes2Value = New System.Windows.Forms.Label()
        Me.LabelStokes3Title = New System.Windows.Forms.Label()
        Me.LabelStokes3Value = New System.Windows.Forms.Label()
        Me.LabelNormalizationTitle = New System.Windows.Forms.Label()
        Me.LabelNormalizationMode = New System.Windows.Forms.Label()
        Me.LabelAutoClear = New System.Windows.Forms.Label()
        Me.NumericUpDownAutoClear = New System.Windows.Forms.NumericUpDown()
        Me.LabelPowerAveraging = New System.Windows.Forms.Label()
        Me.NumericUpDownPowerAveraging = New System.Windows.Forms.NumericUpDown()
        Me.RadioButtonLive = New System.Windows.Forms.RadioButton()
        Me.RadioButtonPause = New System.Windows.Forms.RadioButton()
        Me.CheckBoxMarkCurrentSOP = New System.Windows.Forms.CheckBox()
        Me.CheckBoxPER = New System.Windows.Forms.CheckBox()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.Button_Recal_Horizontal = New System.Windows.Forms.Button()
        Me.Button_Recal_Linear = New System.Windows.Forms.Button()
        Me.Button_Recal_Reset = New System.Windows.Forms.Button()
        Me.LabelLoading = New System.Windows.Forms.Label()
        Me.SuspendLayout()
        '
        'PictureBoxSphere
        '
        Me.PictureBoxSphere.BackColor = System.Drawing.Color.White
        Me.PictureBoxSphere.Location = New System.Drawing.Point(0, 0)
        Me.PictureBoxSphere.Size = New System.Drawing.Size(560, 560)
        Me.PictureBoxSphere.SizeMode = System.Windows.Forms.PictureBoxSizeMode.Zoom
        Me.PictureBoxSphere.Name = "PictureBoxSphere"
        Me.PictureBoxSphere.TabIndex = 0
        '
        'PictureBoxBars
        '
        Me.PictureBoxBars.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.PictureBoxBars.BackColor = System.Drawing.Color.White
        Me.PictureBoxBars.Location = New System.Drawing.Point(570, 8)
        Me.PictureBoxBars.Size = New System.Drawing.Size(180, 100)
        Me.PictureBoxBars.Name = "PictureBoxBars"
        Me.PictureBoxBars.TabIndex = 1
        '
        'LabelPower_mW
        '
        Me.LabelPower_mW.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.LabelPower_mW.Location = New System.Drawing.Point(570, 116)
        Me.LabelPower_mW.Size = New System.Drawing.Size(95, 23)
        Me.LabelPower_mW.Text = "n.def."
        Me.LabelPower_mW.Name = "LabelPower_mW"
        Me.LabelPower_mW.TabIndex = 2
        '
        'LabelPower_dB
        '
        Me.LabelPower_dB.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.LabelPower_dB.Location = New System.Drawing.Point(670, 116)
        Me.LabelPower_dB.Size = New System.Drawing.Size(95, 23)
        Me.LabelPower_dB.Text = "n.def."
        Me.LabelPower_dB.Name = "LabelPower_dB"
        Me.LabelPower_dB.TabIndex = 3
        '
        'LabelDOPTitle
        '
        Me.LabelDOPTitle.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.LabelDOPTitle.Location = New System.Drawing.Point(570, 144)
        Me.LabelDOPTitle.Size = New System.Drawing.Size(95, 23)
        Me.LabelDOPTitle.Text = "DOP"
        Me.LabelDOPTitle.Name = "LabelDOPTitle"
        Me.LabelDOPTitle.TabIndex = 4
        '
        'LabelDOPValue
        '
        Me.LabelDOPValue.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.LabelDOPValue.Location = New System.Drawing.Point(670, 144)
        Me.LabelDOPValue.Size = New System.Drawing.Size(95, 23)
        Me.LabelDOPValue.Text = "n.def."
        Me.LabelDOPValue.Name = "LabelDOPValue"
        Me.LabelDOPValue.TabIndex = 5
        '
        'LabelStokes1Title
        '
        Me.LabelStokes1Title.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.LabelStokes1Title.Location = New System.Drawing.Point(570, 172)
        Me.LabelStokes1Title.Size = New System.Drawing.Size(95, 23)
        Me.LabelStokes1Title.Text = "S1"
        Me.LabelStokes1Title.Name = "LabelStokes1Title"
        Me.LabelStokes1Title.TabIndex = 6
        '
        'LabelStokes1Value
        '
        Me.LabelStokes1Value.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.LabelStokes1Value.Location = New System.Drawing.Point(670, 172)
        Me.LabelStokes1Value.Size = New System.Drawing.Size(95, 23)
        Me.LabelStokes1Value.Text = "0"
        Me.LabelStokes1Value.Name = "LabelStokes1Value"
        Me.LabelStokes1Value.TabIndex = 7
        '
        'LabelStokes2Title
        '
        Me.LabelStokes2Title.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.LabelStokes2Title.Location = New System.Drawing.Point(570, 200)
        Me.LabelStokes2Title.Size = New System.Drawing.Size(95, 23)
        Me.LabelStokes2Title.Text = "S2"
        Me.LabelStokes2Title.Name = "LabelStokes2Title"
        Me.LabelStokes2Title.TabIndex = 8
        '
        'LabelStokes2Value
        '
        Me.LabelStokes2Value.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.LabelStokes2Value.Location = New System.Drawing.Point(670, 200)
        Me.LabelStokes2Value.Size = New System.Drawing.Size(95, 23)
        Me.LabelStokes2Value.Text = "0"
        Me.LabelStokes2Value.Name = "LabelStokes2Value"
        Me.LabelStokes2Value.TabIndex = 9
        '
        'LabelStokes3Title
        '
        Me.LabelStokes3Title.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.LabelStokes3Title.Location = New System.Drawing.Point(570, 228)
        Me.LabelStokes3Title.Size = New System.Drawing.Size(95, 23)
        Me.LabelStokes3Title.Text = "S3"
        Me.LabelStokes3Title.Name = "LabelStokes3Title"
        Me.LabelStokes3Title.TabIndex = 10
        '
        'LabelStokes3Value
        '
        Me.LabelStokes3Value.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.LabelStokes3Value.Location = New System.Drawing.Point(670, 228)
        Me.LabelStokes3Value.Size = New System.Drawing.Size(95, 23)
        Me.LabelStokes3Value.Text = "0"
        Me.LabelStokes3Value.Name = "LabelStokes3Value"
        Me.LabelStokes3Value.TabIndex = 11
        '
        'LabelNormalizationTitle
        '
        Me.LabelNormalizationTitle.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.LabelNormalizationTitle.Location = New System.Drawing.Point(570, 256)
        Me.LabelNormalizationTitle.Size = New System.Drawing.Size(95, 23)
        Me.LabelNormalizationTitle.Text = "Normalization:"
        Me.LabelNormalizationTitle.Name = "LabelNormalizationTitle"
        Me.LabelNormalizationTitle.TabIndex = 12
        '
        'LabelNormalizationMode
        '
        Me.LabelNormalizationMode.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.LabelNormalizationMode.Location = New System.Drawing.Point(670, 256)
        Me.LabelNormalizationMode.Size = New System.Drawing.Size(95, 23)
        Me.LabelNormalizationMode.Text = ""
        Me.LabelNormalizationMode.Name = "LabelNormalizationMode"
        Me.LabelNormalizationMode.TabIndex = 13
        '
        'LabelAutoClear
        '
        Me.LabelAutoClear.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.LabelAutoClear.Location = New System.Drawing.Point(570, 284)
        Me.LabelAutoClear.Size = New System.Drawing.Size(95, 23)
        Me.LabelAutoClear.Text = "Auto clear (s)"
        Me.LabelAutoClear.Name = "LabelAutoClear"
        Me.LabelAutoClear.TabIndex = 14
        '
        'NumericUpDownAutoClear
        '
        Me.NumericUpDownAutoClear.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.NumericUpDownAutoClear.Location = New System.Drawing.Point(670, 284)
        Me.NumericUpDownAutoClear.Size = New System.Drawing.Size(95, 23)
        Me.NumericUpDownAutoClear.Maximum = New Decimal(New Integer() {3600, 0, 0, 0})
        Me.NumericUpDownAutoClear.Name = "NumericUpDownAutoClear"
        Me.NumericUpDownAutoClear.TabIndex = 15
        '
        'LabelPowerAveraging
        '
        Me.LabelPowerAveraging.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.LabelPowerAveraging.Location = New System.Drawing.Point(570, 312)
        Me.LabelPowerAveraging.Size = New System.Drawing.Size(95, 23)
        Me.LabelPowerAveraging.Text = "Power averaging"
        Me.LabelPowerAveraging.Name = "LabelPowerAveraging"
        Me.LabelPowerAveraging.TabIndex = 16
        '
        'NumericUpDownPowerAveraging
        '
        Me.NumericUpDownPowerAveraging.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.NumericUpDownPowerAveraging.Location = New System.Drawing.Point(670, 312)
        Me.NumericUpDownPowerAveraging.Size = New System.Drawing.Size(95, 23)
        Me.NumericUpDownPowerAveraging.Maximum = New Decimal(New Integer() {7, 0, 0, 0})
        Me.NumericUpDownPowerAveraging.Name = "NumericUpDownPowerAveraging"
        Me.NumericUpDownPowerAveraging.TabIndex = 17
        '
        'RadioButtonLive
        '
        Me.RadioButtonLive.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.RadioButtonLive.Location = New System.Drawing.Point(570, 340)
        Me.RadioButtonLive.Size = New System.Drawing.Size(95, 23)
        Me.RadioButtonLive.Text = "Live"
        Me.RadioButtonLive.Checked = True
        Me.RadioButtonLive.Name = "RadioButtonLive"
        Me.RadioButtonLive.TabIndex = 18
        '
        'RadioButtonPause
        '
        Me.RadioButtonPause.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.RadioButtonPause.Location = New System.Drawing.Point(670, 340)
        Me.RadioButtonPause.Size = New System.Drawing.Size(95, 23)
        Me.RadioButtonPause.Text = "Pause"
        Me.RadioButtonPause.Name = "RadioButtonPause"
        Me.RadioButtonPause.TabIndex = 19
        '
        'CheckBoxMarkCurrentSOP
        '
        Me.CheckBoxMarkCurrentSOP.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.CheckBoxMarkCurrentSOP.Location = New System.Drawing.Point(570, 368)
        Me.CheckBoxMarkCurrentSOP.Size = New System.Drawing.Size(180, 23)
        Me.CheckBoxMarkCurrentSOP.Text = "Mark current SOP"
        Me.CheckBoxMarkCurrentSOP.Checked = True
        Me.CheckBoxMarkCurrentSOP.Name = "CheckBoxMarkCurrentSOP"
        Me.CheckBoxMarkCurrentSOP.TabIndex = 20
        '
        'CheckBoxPER
        '
        Me.CheckBoxPER.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.CheckBoxPER.Location = New System.Drawing.Point(570, 396)
        Me.CheckBoxPER.Size = New System.Drawing.Size(95, 23)
        Me.CheckBoxPER.Text = "PER"
        Me.CheckBoxPER.Name = "CheckBoxPER"
        Me.CheckBoxPER.TabIndex = 21
        '
        'Label1
        '
        Me.Label1.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Label1.Location = New System.Drawing.Point(670, 396)
        Me.Label1.Size = New System.Drawing.Size(95, 23)
        Me.Label1.Text = ""
        Me.Label1.Name = "Label1"
        Me.Label1.TabIndex = 22
        '
        'Button_Recal_Horizontal
        '
        Me.Button_Recal_Horizontal.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Button_Recal_Horizontal.Location = New System.Drawing.Point(570, 424)
        Me.Button_Recal_Horizontal.Size = New System.Drawing.Size(180, 23)
        Me.Button_Recal_Horizontal.Text = "Recal. Horizontal"
        Me.Button_Recal_Horizontal.Name = "Button_Recal_Horizontal"
        Me.Button_Recal_Horizontal.TabIndex = 23
        '
        'Button_Recal_Linear
        '
        Me.Button_Recal_Linear.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Button_Recal_Linear.Location = New System.Drawing.Point(570, 452)
        Me.Button_Recal_Linear.Size = New System.Drawing.Size(180, 23)
        Me.Button_Recal_Linear.Text = "Recal. Linear"
        Me.Button_Recal_Linear.Name = "Button_Recal_Linear"
        Me.Button_Recal_Linear.TabIndex = 24
        '
        'Button_Recal_Reset
        '
        Me.Button_Recal_Reset.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Button_Recal_Reset.Location = New System.Drawing.Point(570, 480)
        Me.Button_Recal_Reset.Size = New System.Drawing.Size(180, 23)
        Me.Button_Recal_Reset.Text = "Recal. Reset"
        Me.Button_Recal_Reset.Name = "Button_Recal_Reset"
        Me.Button_Recal_Reset.TabIndex = 25
        '
        'LabelLoading
        '
        Me.LabelLoading.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.LabelLoading.Location = New System.Drawing.Point(570, 508)
        Me.LabelLoading.Size = New System.Drawing.Size(180, 23)
        Me.LabelLoading.Text = "Loading..."
        Me.LabelLoading.Visible = False
        Me.LabelLoading.Name = "LabelLoading"
        Me.LabelLoading.TabIndex = 26
        '
        'SphereFR
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(760, 560)
        Me.Controls.Add(Me.LabelLoading)
        Me.Controls.Add(Me.Button_Recal_Reset)
        Me.Controls.Add(Me.Button_Recal_Linear)
        Me.Controls.Add(Me.Button_Recal_Horizontal)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.CheckBoxPER)
        Me.Controls.Add(Me.CheckBoxMarkCurrentSOP)
        Me.Controls.Add(Me.RadioButtonPause)
        Me.Controls.Add(Me.RadioButtonLive)
        Me.Controls.Add(Me.NumericUpDownPowerAveraging)
        Me.Controls.Add(Me.LabelPowerAveraging)
        Me.Controls.Add(Me.NumericUpDownAutoClear)
        Me.Controls.Add(Me.LabelAutoClear)
        Me.Controls.Add(Me.LabelNormalizationMode)
        Me.Controls.Add(Me.LabelNormalizationTitle)
        Me.Controls.Add(Me.LabelStokes3Value)
        Me.Controls.Add(Me.LabelStokes3Title)
        Me.Controls.Add(Me.LabelStokes2Value)
        Me.Controls.Add(Me.LabelStokes2Title)
        Me.Controls.Add(Me.LabelStokes1Value)
        Me.Controls.Add(Me.LabelStokes1Title)
        Me.Controls.Add(Me.LabelDOPValue)
        Me.Controls.Add(Me.LabelDOPTitle)
        Me.Controls.Add(Me.LabelPower_dB)
        Me.Controls.Add(Me.LabelPower_mW)
        Me.Controls.Add(Me.PictureBoxBars)
        Me.Controls.Add(Me.PictureBoxSphere)
        Me.Name = "SphereFR"
        Me.Text = "Poincare Sphere"
        Me.ResumeLayout(False)

    End Sub

    Friend WithEvents PictureBoxSphere As System.Windows.Forms.PictureBox
    Friend WithEvents PictureBoxBars As System.Windows.Forms.PictureBox
    Friend WithEvents LabelPower_mW As System.Windows.Forms.Label
    Friend WithEvents LabelPower_dB As System.Windows.Forms.Label
    Friend WithEvents LabelDOPTitle As System.Windows.Forms.Label
    Friend WithEvents LabelDOPValue As System.Windows.Forms.Label
    Friend WithEvents LabelStokes1Title As System.Windows.Forms.Label
    Friend WithEvents LabelStokes1Value As System.Windows.Forms.Label
    Friend WithEvents LabelStokes2Title As System.Windows.Forms.Label
    Friend WithEvents LabelStokes2Value As System.Windows.Forms.Label
    Friend WithEvents LabelStokes3Title As System.Windows.Forms.Label
    Friend WithEvents LabelStokes3Value As System.Windows.Forms.Label
    Friend WithEvents LabelNormalizationTitle As System.Windows.Forms.Label
    Friend WithEvents LabelNormalizationMode As System.Windows.Forms.Label
    Friend WithEvents LabelAutoClear As System.Windows.Forms.Label
    Friend WithEvents NumericUpDownAutoClear As System.Windows.Forms.NumericUpDown
    Friend WithEvents LabelPowerAveraging As System.Windows.Forms.Label
    Friend WithEvents NumericUpDownPowerAveraging As System.Windows.Forms.NumericUpDown
    Friend WithEvents RadioButtonLive As System.Windows.Forms.RadioButton
    Friend WithEvents RadioButtonPause As System.Windows.Forms.RadioButton
    Friend WithEvents CheckBoxMarkCurrentSOP As System.Windows.Forms.CheckBox
    Friend WithEvents CheckBoxPER As System.Windows.Forms.CheckBox
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Button_Recal_Horizontal As System.Windows.Forms.Button
    Friend WithEvents Button_Recal_Linear As System.Windows.Forms.Button
    Friend WithEvents Button_Recal_Reset As System.Windows.Forms.Button
    Friend WithEvents LabelLoading As System.Windows.Forms.Label
End Class
