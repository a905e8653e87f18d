<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class OscFFT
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
        Dim ChartArea2 As System.Windows.Forms.DataVisualization.Charting.ChartArea = New System.Windows.Forms.DataVisualization.Charting.ChartArea()
        Dim Legend2 As System.Windows.Forms.DataVisualization.Charting.Legend = New System.Windows.Forms.DataVisualization.Charting.Legend()
        Dim Series2 As System.Windows.Forms.DataVisualization.Charting.Series = New System.Windows.Forms.DataVisualization.Charting.Series()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(OscFFT))
        Me.Chart1 = New System.Windows.Forms.DataVisualization.Charting.Chart()
        Me.ComboBoxFreqCover = New System.Windows.Forms.ComboBox()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.PanelScopeControls1 = New System.Windows.Forms.Panel()
        Me.CheckBoxWindowed = New System.Windows.Forms.CheckBox()
        Me.PanelScopeControls2 = New System.Windows.Forms.Panel()
        Me.LabelSpan = New System.Windows.Forms.Label()
        Me.CheckBoxFFTStokes1 = New System.Windows.Forms.CheckBox()
        Me.CheckBoxFFTStokes2 = New System.Windows.Forms.CheckBox()
        Me.CheckBoxFFTStokes3 = New System.Windows.Forms.CheckBox()
        Me.CheckBoxFFTPower = New System.Windows.Forms.CheckBox()
        CType(Me.Chart1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.PanelScopeControls1.SuspendLayout()
        Me.PanelScopeControls2.SuspendLayout()
        Me.SuspendLayout()
        '
        'Chart1
        '
        Me.Chart1.BackColor = System.Drawing.Color.Transparent
        Me.Chart1.BackImageTransparentColor = System.Drawing.Color.White
        Me.Chart1.BackSecondaryColor = System.Drawing.Color.White
        ChartArea2.Name = "ChartArea1"
        Me.Chart1.ChartAreas.Add(ChartArea2)
        Legend2.Name = "Legend1"
        Me.Chart1.Legends.Add(Legend2)
        Me.Chart1.Location = New System.Drawing.Point(0, 30)
        Me.Chart1.Name = "Chart1"
        Series2.ChartArea = "ChartArea1"
        Series2.Legend = "Legend1"
        Series2.Name = "Series1"
        Me.Chart1.Series.Add(Series2)
        Me.Chart1.Size = New System.Drawing.Size(754, 446)
        Me.Chart1.TabIndex = 132
        Me.Chart1.Text = "Chart1"
        '
        'ComboBoxFreqCover
        '
        Me.ComboBoxFreqCover.FormattingEnabled = True
        Me.ComboBoxFreqCover.Items.AddRange(New Object() {"0.1%", "0.2%", "0.5%", "1%", "2%", "5%", "10%", "20%", "50%", "100%"})
        Me.ComboBoxFreqCover.Location = New System.Drawing.Point(555, 4)
        Me.ComboBoxFreqCover.Name = "ComboBoxFreqCover"
        Me.ComboBoxFreqCover.Size = New System.Drawing.Size(83, 21)
        Me.ComboBoxFreqCover.TabIndex = 140
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(469, 8)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(82, 13)
        Me.Label1.TabIndex = 139
        Me.Label1.Text = "Freq. coverage:"
        '
        'PanelScopeControls1
        '
        Me.PanelScopeControls1.Controls.Add(Me.CheckBoxFFTPower)
        Me.PanelScopeControls1.Controls.Add(Me.CheckBoxFFTStokes3)
        Me.PanelScopeControls1.Controls.Add(Me.CheckBoxFFTStokes2)
        Me.PanelScopeControls1.Controls.Add(Me.CheckBoxFFTStokes1)
        Me.PanelScopeControls1.Controls.Add(Me.CheckBoxWindowed)
        Me.PanelScopeControls1.Controls.Add(Me.ComboBoxFreqCover)
        Me.PanelScopeControls1.Controls.Add(Me.Label1)
        Me.PanelScopeControls1.Location = New System.Drawing.Point(12, 0)
        Me.PanelScopeControls1.Name = "PanelScopeControls1"
        Me.PanelScopeControls1.Size = New System.Drawing.Size(734, 26)
        Me.PanelScopeControls1.TabIndex = 141
        '
        'CheckBoxWindowed
        '
        Me.CheckBoxWindowed.AutoSize = True
        Me.CheckBoxWindowed.Checked = True
        Me.CheckBoxWindowed.CheckState = System.Windows.Forms.CheckState.Checked
        Me.CheckBoxWindowed.Location = New System.Drawing.Point(645, 8)
        Me.CheckBoxWindowed.Name = "CheckBoxWindowed"
        Me.CheckBoxWindowed.Size = New System.Drawing.Size(74, 17)
        Me.CheckBoxWindowed.TabIndex = 141
        Me.CheckBoxWindowed.Text = "windowed"
        Me.CheckBoxWindowed.UseVisualStyleBackColor = True
        '
        'PanelScopeControls2
        '
        Me.PanelScopeControls2.Controls.Add(Me.LabelSpan)
        Me.PanelScopeControls2.Location = New System.Drawing.Point(23, 501)
        Me.PanelScopeControls2.Name = "PanelScopeControls2"
        Me.PanelScopeControls2.Size = New System.Drawing.Size(723, 35)
        Me.PanelScopeControls2.TabIndex = 142
        '
        'LabelSpan
        '
        Me.LabelSpan.AutoSize = True
        Me.LabelSpan.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LabelSpan.Location = New System.Drawing.Point(8, 10)
        Me.LabelSpan.Name = "LabelSpan"
        Me.LabelSpan.Size = New System.Drawing.Size(118, 19)
        Me.LabelSpan.TabIndex = 92
        Me.LabelSpan.Text = "Grid: XXX kHz"
        '
        'CheckBoxFFTStokes1
        '
        Me.CheckBoxFFTStokes1.AutoSize = True
        Me.CheckBoxFFTStokes1.Checked = True
        Me.CheckBoxFFTStokes1.CheckState = System.Windows.Forms.CheckState.Checked
        Me.CheckBoxFFTStokes1.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.CheckBoxFFTStokes1.ForeColor = System.Drawing.Color.Red
        Me.CheckBoxFFTStokes1.Location = New System.Drawing.Point(3, 5)
        Me.CheckBoxFFTStokes1.Name = "CheckBoxFFTStokes1"
        Me.CheckBoxFFTStokes1.Size = New System.Drawing.Size(112, 20)
        Me.CheckBoxFFTStokes1.TabIndex = 142
        Me.CheckBoxFFTStokes1.Text = "FFT(Stokes 1)"
        Me.CheckBoxFFTStokes1.UseVisualStyleBackColor = True
        '
        'CheckBoxFFTStokes2
        '
        Me.CheckBoxFFTStokes2.AutoSize = True
        Me.CheckBoxFFTStokes2.Checked = True
        Me.CheckBoxFFTStokes2.CheckState = System.Windows.Forms.CheckState.Checked
        Me.CheckBoxFFTStokes2.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.CheckBoxFFTStokes2.ForeColor = System.Drawing.Color.Blue
        Me.CheckBoxFFTStokes2.Location = New System.Drawing.Point(120, 5)
        Me.CheckBoxFFTStokes2.Name = "CheckBoxFFTStokes2"
        Me.CheckBoxFFTStokes2.Size = New System.Drawing.Size(112, 20)
        Me.CheckBoxFFTStokes2.TabIndex = 143
        Me.CheckBoxFFTStokes2.Text = "FFT(Stokes 2)"
        Me.CheckBoxFFTStokes2.UseVisualStyleBackColor = True
        '
        'CheckBoxFFTStokes3
        '
        Me.CheckBoxFFTStokes3.AutoSize = True
        Me.CheckBoxFFTStokes3.Checked = True
        Me.CheckBoxFFTStokes3.CheckState = System.Windows.Forms.CheckState.Checked
        Me.CheckBoxFFTStokes3.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.CheckBoxFFTStokes3.ForeColor = System.Drawing.Color.Green
        Me.CheckBoxFFTStokes3.Location = New System.Drawing.Point(238, 5)
        Me.CheckBoxFFTStokes3.Name = "CheckBoxFFTStokes3"
        Me.CheckBoxFFTStokes3.Size = New System.Drawing.Size(112, 20)
        Me.CheckBoxFFTStokes3.TabIndex = 144
        Me.CheckBoxFFTStokes3.Text = "FFT(Stokes 3)"
        Me.CheckBoxFFTStokes3.UseVisualStyleBackColor = True
        '
        'CheckBoxFFTPower
        '
        Me.CheckBoxFFTPower.AutoSize = True
        Me.CheckBoxFFTPower.Checked = True
        Me.CheckBoxFFTPower.CheckState = System.Windows.Forms.CheckState.Checked
        Me.CheckBoxFFTPower.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.CheckBoxFFTPower.ForeColor = System.Drawing.Color.Black
        Me.CheckBoxFFTPower.Location = New System.Drawing.Point(351, 5)
        Me.CheckBoxFFTPower.Name = "CheckBoxFFTPower"
        Me.CheckBoxFFTPower.Size = New System.Drawing.Size(100, 20)
        Me.CheckBoxFFTPower.TabIndex = 145
        Me.CheckBoxFFTPower.Text = "FFT(Power)"
        Me.CheckBoxFFTPower.UseVisualStyleBackColor = True
        '
        'OscFFT
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(750, 538)
        Me.Controls.Add(Me.PanelScopeControls2)
        Me.Controls.Add(Me.PanelScopeControls1)
        Me.Controls.Add(Me.Chart1)
        Me.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Name = "OscFFT"
        Me.Text = "Privaren PM1000: Scope (FFT)"
        CType(Me.Chart1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.PanelScopeControls1.ResumeLayout(False)
        Me.PanelScopeControls1.PerformLayout()
        Me.PanelScopeControls2.ResumeLayout(False)
        Me.PanelScopeControls2.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents Chart1 As System.Windows.Forms.DataVisualization.Charting.Chart
    Friend WithEvents ComboBoxFreqCover As System.Windows.Forms.ComboBox
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents PanelScopeControls1 As System.Windows.Forms.Panel
    Friend WithEvents PanelScopeControls2 As System.Windows.Forms.Panel
    Friend WithEvents LabelSpan As System.Windows.Forms.Label
    Friend WithEvents CheckBoxWindowed As System.Windows.Forms.CheckBox
    Friend WithEvents CheckBoxFFTPower As System.Windows.Forms.CheckBox
    Friend WithEvents CheckBoxFFTStokes3 As System.Windows.Forms.CheckBox
    Friend WithEvents CheckBoxFFTStokes2 As System.Windows.Forms.CheckBox
    Friend WithEvents CheckBoxFFTStokes1 As System.Windows.Forms.CheckBox
End Class
