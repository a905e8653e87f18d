<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class Oscilloscope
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(Oscilloscope))
        Dim ChartArea1 As System.Windows.Forms.DataVisualization.Charting.ChartArea = New System.Windows.Forms.DataVisualization.Charting.ChartArea()
        Dim Legend1 As System.Windows.Forms.DataVisualization.Charting.Legend = New System.Windows.Forms.DataVisualization.Charting.Legend()
        Dim Series1 As System.Windows.Forms.DataVisualization.Charting.Series = New System.Windows.Forms.DataVisualization.Charting.Series()
        Me.LabelSpan = New System.Windows.Forms.Label()
        Me.LabelPower = New System.Windows.Forms.Label()
        Me.Label16 = New System.Windows.Forms.Label()
        Me.Label17 = New System.Windows.Forms.Label()
        Me.Label18 = New System.Windows.Forms.Label()
        Me.Button_Save_Data_Grid = New System.Windows.Forms.Button()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.ComboBoxBlackCurve = New System.Windows.Forms.ComboBox()
        Me.ButtonZoomFit = New System.Windows.Forms.Button()
        Me.ButtonZoomIn = New System.Windows.Forms.Button()
        Me.ButtonZoomOut = New System.Windows.Forms.Button()
        Me.ButtonShiftLeft = New System.Windows.Forms.Button()
        Me.ButtonShiftRight = New System.Windows.Forms.Button()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.NumericUpDown_MemoryBlock = New System.Windows.Forms.NumericUpDown()
        Me.Button_Load_Data = New System.Windows.Forms.Button()
        Me.RadioButtonFile = New System.Windows.Forms.RadioButton()
        Me.RadioButtonMemory = New System.Windows.Forms.RadioButton()
        Me.Chart1 = New System.Windows.Forms.DataVisualization.Charting.Chart()
        Me.LabelTimeRefUTC = New System.Windows.Forms.Label()
        Me.PanelScopeControls2 = New System.Windows.Forms.Panel()
        Me.ButtonFFT = New System.Windows.Forms.Button()
        Me.PanelScopeControls1 = New System.Windows.Forms.Panel()
        Me.ComboBoxSpeedAveraging = New System.Windows.Forms.ComboBox()
        Me.LabelSpeedAveraging = New System.Windows.Forms.Label()
        CType(Me.NumericUpDown_MemoryBlock, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.Chart1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.PanelScopeControls2.SuspendLayout()
        Me.PanelScopeControls1.SuspendLayout()
        Me.SuspendLayout()
        '
        'LabelSpan
        '
        Me.LabelSpan.AutoSize = True
        Me.LabelSpan.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LabelSpan.Location = New System.Drawing.Point(8, 4)
        Me.LabelSpan.Name = "LabelSpan"
        Me.LabelSpan.Size = New System.Drawing.Size(107, 19)
        Me.LabelSpan.TabIndex = 92
        Me.LabelSpan.Text = "Grid: XXX ns"
        '
        'LabelPower
        '
        Me.LabelPower.AutoSize = True
        Me.LabelPower.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LabelPower.Location = New System.Drawing.Point(654, 35)
        Me.LabelPower.Name = "LabelPower"
        Me.LabelPower.Size = New System.Drawing.Size(58, 19)
        Me.LabelPower.TabIndex = 86
        Me.LabelPower.Text = "Power"
        '
        'Label16
        '
        Me.Label16.AutoSize = True
        Me.Label16.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label16.ForeColor = System.Drawing.Color.Green
        Me.Label16.Location = New System.Drawing.Point(172, 34)
        Me.Label16.Name = "Label16"
        Me.Label16.Size = New System.Drawing.Size(75, 19)
        Me.Label16.TabIndex = 85
        Me.Label16.Text = "Stokes 3"
        '
        'Label17
        '
        Me.Label17.AutoSize = True
        Me.Label17.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label17.ForeColor = System.Drawing.Color.Blue
        Me.Label17.Location = New System.Drawing.Point(92, 34)
        Me.Label17.Name = "Label17"
        Me.Label17.Size = New System.Drawing.Size(75, 19)
        Me.Label17.TabIndex = 84
        Me.Label17.Text = "Stokes 2"
        '
        'Label18
        '
        Me.Label18.AutoSize = True
        Me.Label18.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label18.ForeColor = System.Drawing.Color.Red
        Me.Label18.Location = New System.Drawing.Point(12, 34)
        Me.Label18.Name = "Label18"
        Me.Label18.Size = New System.Drawing.Size(75, 19)
        Me.Label18.TabIndex = 83
        Me.Label18.Text = "Stokes 1"
        '
        'Button_Save_Data_Grid
        '
        Me.Button_Save_Data_Grid.Location = New System.Drawing.Point(612, 2)
        Me.Button_Save_Data_Grid.Name = "Button_Save_Data_Grid"
        Me.Button_Save_Data_Grid.Size = New System.Drawing.Size(100, 23)
        Me.Button_Save_Data_Grid.TabIndex = 114
        Me.Button_Save_Data_Grid.Text = "Save data to file"
        Me.Button_Save_Data_Grid.UseVisualStyleBackColor = True
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(256, 36)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(67, 13)
        Me.Label1.TabIndex = 115
        Me.Label1.Text = "Black curve:"
        '
        'ComboBoxBlackCurve
        '
        Me.ComboBoxBlackCurve.FormattingEnabled = True
        Me.ComboBoxBlackCurve.Items.AddRange(New Object() {"Power/DOP", "Speed"})
        Me.ComboBoxBlackCurve.Location = New System.Drawing.Point(322, 32)
        Me.ComboBoxBlackCurve.Name = "ComboBoxBlackCurve"
        Me.ComboBoxBlackCurve.Size = New System.Drawing.Size(83, 21)
        Me.ComboBoxBlackCurve.TabIndex = 116
        '
        'ButtonZoomFit
        '
        Me.ButtonZoomFit.BackgroundImage = CType(resources.GetObject("ButtonZoomFit.BackgroundImage"), System.Drawing.Image)
        Me.ButtonZoomFit.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Stretch
        Me.ButtonZoomFit.Location = New System.Drawing.Point(442, 1)
        Me.ButtonZoomFit.Name = "ButtonZoomFit"
        Me.ButtonZoomFit.Size = New System.Drawing.Size(24, 24)
        Me.ButtonZoomFit.TabIndex = 122
        Me.ButtonZoomFit.UseVisualStyleBackColor = True
        '
        'ButtonZoomIn
        '
        Me.ButtonZoomIn.BackgroundImage = CType(resources.GetObject("ButtonZoomIn.BackgroundImage"), System.Drawing.Image)
        Me.ButtonZoomIn.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Stretch
        Me.ButtonZoomIn.Location = New System.Drawing.Point(494, 1)
        Me.ButtonZoomIn.Name = "ButtonZoomIn"
        Me.ButtonZoomIn.Size = New System.Drawing.Size(24, 24)
        Me.ButtonZoomIn.TabIndex = 123
        Me.ButtonZoomIn.UseVisualStyleBackColor = True
        '
        'ButtonZoomOut
        '
        Me.ButtonZoomOut.BackgroundImage = CType(resources.GetObject("ButtonZoomOut.BackgroundImage"), System.Drawing.Image)
        Me.ButtonZoomOut.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Stretch
        Me.ButtonZoomOut.Location = New System.Drawing.Point(468, 1)
        Me.ButtonZoomOut.Name = "ButtonZoomOut"
        Me.ButtonZoomOut.Size = New System.Drawing.Size(24, 24)
        Me.ButtonZoomOut.TabIndex = 124
        Me.ButtonZoomOut.UseVisualStyleBackColor = True
        '
        'ButtonShiftLeft
        '
        Me.ButtonShiftLeft.BackgroundImage = CType(resources.GetObject("ButtonShiftLeft.BackgroundImage"), System.Drawing.Image)
        Me.ButtonShiftLeft.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Center
        Me.ButtonShiftLeft.Location = New System.Drawing.Point(533, 1)
        Me.ButtonShiftLeft.Name = "ButtonShiftLeft"
        Me.ButtonShiftLeft.Size = New System.Drawing.Size(24, 24)
        Me.ButtonShiftLeft.TabIndex = 125
        Me.ButtonShiftLeft.UseVisualStyleBackColor = True
        '
        'ButtonShiftRight
        '
        Me.ButtonShiftRight.BackgroundImage = CType(resources.GetObject("ButtonShiftRight.BackgroundImage"), System.Drawing.Image)
        Me.ButtonShiftRight.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Center
        Me.ButtonShiftRight.Location = New System.Drawing.Point(559, 1)
        Me.ButtonShiftRight.Name = "ButtonShiftRight"
        Me.ButtonShiftRight.Size = New System.Drawing.Size(24, 24)
        Me.ButtonShiftRight.TabIndex = 126
        Me.ButtonShiftRight.UseVisualStyleBackColor = True
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(3, 8)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(55, 13)
        Me.Label2.TabIndex = 127
        Me.Label2.Text = "Event Nr.:"
        '
        'NumericUpDown_MemoryBlock
        '
        Me.NumericUpDown_MemoryBlock.Enabled = False
        Me.NumericUpDown_MemoryBlock.Location = New System.Drawing.Point(58, 4)
        Me.NumericUpDown_MemoryBlock.Maximum = New Decimal(New Integer() {512, 0, 0, 0})
        Me.NumericUpDown_MemoryBlock.Minimum = New Decimal(New Integer() {1, 0, 0, 0})
        Me.NumericUpDown_MemoryBlock.Name = "NumericUpDown_MemoryBlock"
        Me.NumericUpDown_MemoryBlock.Size = New System.Drawing.Size(52, 20)
        Me.NumericUpDown_MemoryBlock.TabIndex = 128
        Me.NumericUpDown_MemoryBlock.Value = New Decimal(New Integer() {1, 0, 0, 0})
        '
        'Button_Load_Data
        '
        Me.Button_Load_Data.Enabled = False
        Me.Button_Load_Data.Location = New System.Drawing.Point(372, 5)
        Me.Button_Load_Data.Name = "Button_Load_Data"
        Me.Button_Load_Data.Size = New System.Drawing.Size(54, 20)
        Me.Button_Load_Data.TabIndex = 127
        Me.Button_Load_Data.Text = "Select..."
        Me.Button_Load_Data.UseVisualStyleBackColor = True
        '
        'RadioButtonFile
        '
        Me.RadioButtonFile.AutoSize = True
        Me.RadioButtonFile.Location = New System.Drawing.Point(310, 6)
        Me.RadioButtonFile.Name = "RadioButtonFile"
        Me.RadioButtonFile.Size = New System.Drawing.Size(64, 17)
        Me.RadioButtonFile.TabIndex = 129
        Me.RadioButtonFile.Text = "Data file"
        Me.RadioButtonFile.UseVisualStyleBackColor = True
        '
        'RadioButtonMemory
        '
        Me.RadioButtonMemory.AutoSize = True
        Me.RadioButtonMemory.Checked = True
        Me.RadioButtonMemory.Location = New System.Drawing.Point(204, 6)
        Me.RadioButtonMemory.Name = "RadioButtonMemory"
        Me.RadioButtonMemory.Size = New System.Drawing.Size(105, 17)
        Me.RadioButtonMemory.TabIndex = 128
        Me.RadioButtonMemory.TabStop = True
        Me.RadioButtonMemory.Text = "PM1000 Memory"
        Me.RadioButtonMemory.UseVisualStyleBackColor = True
        '
        'Chart1
        '
        Me.Chart1.BackColor = System.Drawing.Color.Transparent
        Me.Chart1.BackImageTransparentColor = System.Drawing.Color.White
        Me.Chart1.BackSecondaryColor = System.Drawing.Color.White
        ChartArea1.Name = "ChartArea1"
        Me.Chart1.ChartAreas.Add(ChartArea1)
        Legend1.Name = "Legend1"
        Me.Chart1.Legends.Add(Legend1)
        Me.Chart1.Location = New System.Drawing.Point(0, 54)
        Me.Chart1.Name = "Chart1"
        Series1.ChartArea = "ChartArea1"
        Series1.Legend = "Legend1"
        Series1.Name = "Series1"
        Me.Chart1.Series.Add(Series1)
        Me.Chart1.Size = New System.Drawing.Size(754, 446)
        Me.Chart1.TabIndex = 131
        Me.Chart1.Text = "Chart1"
        '
        'LabelTimeRefUTC
        '
        Me.LabelTimeRefUTC.AutoSize = True
        Me.LabelTimeRefUTC.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LabelTimeRefUTC.Location = New System.Drawing.Point(8, 36)
        Me.LabelTimeRefUTC.Name = "LabelTimeRefUTC"
        Me.LabelTimeRefUTC.Size = New System.Drawing.Size(328, 19)
        Me.LabelTimeRefUTC.TabIndex = 132
        Me.LabelTimeRefUTC.Text = "TimeRef: 2020/04/16 15:58:42.334969 UTC"
        '
        'PanelScopeControls2
        '
        Me.PanelScopeControls2.Controls.Add(Me.ButtonFFT)
        Me.PanelScopeControls2.Controls.Add(Me.Button_Load_Data)
        Me.PanelScopeControls2.Controls.Add(Me.LabelTimeRefUTC)
        Me.PanelScopeControls2.Controls.Add(Me.RadioButtonMemory)
        Me.PanelScopeControls2.Controls.Add(Me.RadioButtonFile)
        Me.PanelScopeControls2.Controls.Add(Me.LabelSpan)
        Me.PanelScopeControls2.Controls.Add(Me.Button_Save_Data_Grid)
        Me.PanelScopeControls2.Controls.Add(Me.ButtonZoomIn)
        Me.PanelScopeControls2.Controls.Add(Me.ButtonShiftRight)
        Me.PanelScopeControls2.Controls.Add(Me.ButtonZoomFit)
        Me.PanelScopeControls2.Controls.Add(Me.ButtonShiftLeft)
        Me.PanelScopeControls2.Controls.Add(Me.ButtonZoomOut)
        Me.PanelScopeControls2.Location = New System.Drawing.Point(23, 507)
        Me.PanelScopeControls2.Name = "PanelScopeControls2"
        Me.PanelScopeControls2.Size = New System.Drawing.Size(723, 61)
        Me.PanelScopeControls2.TabIndex = 133
        '
        'ButtonFFT
        '
        Me.ButtonFFT.Location = New System.Drawing.Point(442, 28)
        Me.ButtonFFT.Name = "ButtonFFT"
        Me.ButtonFFT.Size = New System.Drawing.Size(76, 23)
        Me.ButtonFFT.TabIndex = 133
        Me.ButtonFFT.Text = "Show FFT"
        Me.ButtonFFT.UseVisualStyleBackColor = True
        '
        'PanelScopeControls1
        '
        Me.PanelScopeControls1.Controls.Add(Me.ComboBoxSpeedAveraging)
        Me.PanelScopeControls1.Controls.Add(Me.LabelSpeedAveraging)
        Me.PanelScopeControls1.Controls.Add(Me.NumericUpDown_MemoryBlock)
        Me.PanelScopeControls1.Controls.Add(Me.Label18)
        Me.PanelScopeControls1.Controls.Add(Me.Label2)
        Me.PanelScopeControls1.Controls.Add(Me.Label17)
        Me.PanelScopeControls1.Controls.Add(Me.ComboBoxBlackCurve)
        Me.PanelScopeControls1.Controls.Add(Me.Label16)
        Me.PanelScopeControls1.Controls.Add(Me.Label1)
        Me.PanelScopeControls1.Location = New System.Drawing.Point(0, 0)
        Me.PanelScopeControls1.Name = "PanelScopeControls1"
        Me.PanelScopeControls1.Size = New System.Drawing.Size(497, 54)
        Me.PanelScopeControls1.TabIndex = 134
        '
        'ComboBoxSpeedAveraging
        '
        Me.ComboBoxSpeedAveraging.Enabled = False
        Me.ComboBoxSpeedAveraging.FormattingEnabled = True
        Me.ComboBoxSpeedAveraging.Items.AddRange(New Object() {"1", "8", "64", "512", "4096"})
        Me.ComboBoxSpeedAveraging.Location = New System.Drawing.Point(438, 32)
        Me.ComboBoxSpeedAveraging.Name = "ComboBoxSpeedAveraging"
        Me.ComboBoxSpeedAveraging.Size = New System.Drawing.Size(49, 21)
        Me.ComboBoxSpeedAveraging.TabIndex = 131
        '
        'LabelSpeedAveraging
        '
        Me.LabelSpeedAveraging.AutoSize = True
        Me.LabelSpeedAveraging.Enabled = False
        Me.LabelSpeedAveraging.Location = New System.Drawing.Point(409, 36)
        Me.LabelSpeedAveraging.Name = "LabelSpeedAveraging"
        Me.LabelSpeedAveraging.Size = New System.Drawing.Size(32, 13)
        Me.LabelSpeedAveraging.TabIndex = 130
        Me.LabelSpeedAveraging.Text = "Step:"
        '
        'Oscilloscope
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(750, 566)
        Me.Controls.Add(Me.PanelScopeControls1)
        Me.Controls.Add(Me.PanelScopeControls2)
        Me.Controls.Add(Me.Chart1)
        Me.Controls.Add(Me.LabelPower)
        Me.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Name = "Oscilloscope"
        Me.Text = "Privaren PM1000: Scope"
        CType(Me.NumericUpDown_MemoryBlock, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.Chart1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.PanelScopeControls2.ResumeLayout(False)
        Me.PanelScopeControls2.PerformLayout()
        Me.PanelScopeControls1.ResumeLayout(False)
        Me.PanelScopeControls1.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents LabelSpan As Label
    Friend WithEvents LabelPower As Label
    Friend WithEvents Label16 As Label
    Friend WithEvents Label17 As Label
    Friend WithEvents Label18 As Label
    Friend WithEvents Button_Save_Data_Grid As Button
    Friend WithEvents Label1 As Label
    Friend WithEvents ComboBoxBlackCurve As ComboBox
    Friend WithEvents ButtonZoomFit As Button
    Friend WithEvents ButtonZoomIn As Button
    Friend WithEvents ButtonZoomOut As Button
    Friend WithEvents ButtonShiftLeft As Button
    Friend WithEvents ButtonShiftRight As Button
    Friend WithEvents Label2 As Label
    Friend WithEvents NumericUpDown_MemoryBlock As NumericUpDown
    Friend WithEvents Button_Load_Data As Button
    Friend WithEvents RadioButtonFile As RadioButton
    Friend WithEvents RadioButtonMemory As RadioButton
    Friend WithEvents Chart1 As DataVisualization.Charting.Chart
    Friend WithEvents LabelTimeRefUTC As Label
    Friend WithEvents PanelScopeControls2 As Panel
    Friend WithEvents PanelScopeControls1 As Panel
    Friend WithEvents ButtonFFT As Button
    Friend WithEvents ComboBoxSpeedAveraging As ComboBox
    Friend WithEvents LabelSpeedAveraging As Label
End Class
