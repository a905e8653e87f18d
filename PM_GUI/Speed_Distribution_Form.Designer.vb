<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class Speed_Distribution_Form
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

        Me.LabelHistTau = New System.Windows.Forms.Label()
        Me.NumBoxHistTau = New System.Windows.Forms.NumericUpDown()
        Me.LabelHistClkexp = New System.Windows.Forms.Label()
        Me.NumBoxHistClkexp = New System.Windows.Forms.NumericUpDown()
        Me.LabelShiftBits = New System.Windows.Forms.Label()
        Me.NumBoxShiftBits = New System.Windows.Forms.NumericUpDown()
        Me.ButtonStart = New System.Windows.Forms.Button()
        Me.ButtonStop = New System.Windows.Forms.Button()
        Me.LabelWarningDelay = New System.Windows.Forms.Label()
        Dim ChartArea1 As System.Windows.Forms.DataVisualization.Charting.ChartArea = New System.Windows.Forms.DataVisualization.Charting.ChartArea()
        Dim Legend1 As System.Windows.Forms.DataVisualization.Charting.Legend = New System.Windows.Forms.DataVisualization.Charting.Legend()
        Dim Series1 As System.Windows.Forms.DataVisualization.Charting.Series = New System.Windows.Forms.DataVisualization.Charting.Series()
        Me.Chart1 = New System.Windows.Forms.DataVisualization.Charting.Chart()
        CType(Me.Chart1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'LabelHistTau
        '
        Me.LabelHistTau.Location = New System.Drawing.Point(8, 8)
        Me.LabelHistTau.Size = New System.Drawing.Size(60, 23)
        Me.LabelHistTau.Text = "Tau"
        Me.LabelHistTau.Name = "LabelHistTau"
        Me.LabelHistTau.TabIndex = 0
        '
        'NumBoxHistTau
        '
        Me.NumBoxHistTau.Location = New System.Drawing.Point(70, 6)
        Me.NumBoxHistTau.Size = New System.Drawing.Size(60, 20)
        Me.NumBoxHistTau.Minimum = New Decimal(New Integer() {1, 0, 0, 0})
        Me.NumBoxHistTau.Maximum = New Decimal(New Integer() {64, 0, 0, 0})
        Me.NumBoxHistTau.Value = New Decimal(New Integer() {10, 0, 0, 0})
        Me.NumBoxHistTau.Name = "NumBoxHistTau"
        Me.NumBoxHistTau.TabIndex = 1
        '
        'LabelHistClkexp
        '
        Me.LabelHistClkexp.Location = New System.Drawing.Point(140, 8)
        Me.LabelHistClkexp.Size = New System.Drawing.Size(60, 23)
        Me.LabelHistClkexp.Text = "ClkExp"
        Me.LabelHistClkexp.Name = "LabelHistClkexp"
        Me.LabelHistClkexp.TabIndex = 2
        '
        'NumBoxHistClkexp
        '
        Me.NumBoxHistClkexp.Location = New System.Drawing.Point(202, 6)
        Me.NumBoxHistClkexp.Size = New System.Drawing.Size(60, 20)
        Me.NumBoxHistClkexp.Minimum = New Decimal(New Integer() {0, 0, 0, 0})
        Me.NumBoxHistClkexp.Maximum = New Decimal(New Integer() {15, 0, 0, 0})
        Me.NumBoxHistClkexp.Value = New Decimal(New Integer() {0, 0, 0, 0})
        Me.NumBoxHistClkexp.Name = "NumBoxHistClkexp"
        Me.NumBoxHistClkexp.TabIndex = 3
        '
        'LabelShiftBits
        '
        Me.LabelShiftBits.Location = New System.Drawing.Point(272, 8)
        Me.LabelShiftBits.Size = New System.Drawing.Size(60, 23)
        Me.LabelShiftBits.Text = "Shift bits"
        Me.LabelShiftBits.Name = "LabelShiftBits"
        Me.LabelShiftBits.TabIndex = 4
        '
        'NumBoxShiftBits
        '
        Me.NumBoxShiftBits.Location = New System.Drawing.Point(334, 6)
        Me.NumBoxShiftBits.Size = New System.Drawing.Size(60, 20)
        Me.NumBoxShiftBits.Minimum = New Decimal(New Integer() {0, 0, 0, 0})
        Me.NumBoxShiftBits.Maximum = New Decimal(New Integer() {15, 0, 0, 0})
        Me.NumBoxShiftBits.Value = New Decimal(New Integer() {3, 0, 0, 0})
        Me.NumBoxShiftBits.Name = "NumBoxShiftBits"
        Me.NumBoxShiftBits.TabIndex = 5
        '
        'ButtonStart
        '
        Me.ButtonStart.Location = New System.Drawing.Point(410, 4)
        Me.ButtonStart.Size = New System.Drawing.Size(90, 23)
        Me.ButtonStart.Text = "Start"
        Me.ButtonStart.Name = "ButtonStart"
        Me.ButtonStart.TabIndex = 6
        '
        'ButtonStop
        '
        Me.ButtonStop.Location = New System.Drawing.Point(510, 4)
        Me.ButtonStop.Size = New System.Drawing.Size(90, 23)
        Me.ButtonStop.Text = "Stop"
        Me.ButtonStop.Name = "ButtonStop"
        Me.ButtonStop.TabIndex = 7
        '
        'LabelWarningDelay
        '
        Me.LabelWarningDelay.Location = New System.Drawing.Point(8, 40)
        Me.LabelWarningDelay.Size = New System.Drawing.Size(590, 23)
        Me.LabelWarningDelay.ForeColor = System.Drawing.Color.Red
        Me.LabelWarningDelay.Visible = False
        Me.LabelWarningDelay.Name = "LabelWarningDelay"
        Me.LabelWarningDelay.TabIndex = 8
        '
        'Chart1
        '
        Me.Chart1.Anchor = CType(System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right, System.Windows.Forms.AnchorStyles)
        ChartArea1.Name = "ChartArea1"
        Me.Chart1.ChartAreas.Add(ChartArea1)
        Legend1.Name = "Legend1"
        Me.Chart1.Legends.Add(Legend1)
        Me.Chart1.Location = New System.Drawing.Point(8, 70)
        Me.Chart1.Name = "Chart1"
        Series1.ChartArea = "ChartArea1"
        Series1.ChartType = System.Windows.Forms.DataVisualization.Charting.SeriesChartType.Line
        Series1.Legend = "Legend1"
        Series1.Name = "Histogram"
        Me.Chart1.Series.Add(Series1)
        Me.Chart1.Size = New System.Drawing.Size(600, 330)
        Me.Chart1.TabIndex = 9
        '
        'Speed_Distribution_Form
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(616, 408)
        Me.Controls.Add(Me.Chart1)
        Me.Controls.Add(Me.LabelWarningDelay)
        Me.Controls.Add(Me.ButtonStop)
        Me.Controls.Add(Me.ButtonStart)
        Me.Controls.Add(Me.NumBoxShiftBits)
        Me.Controls.Add(Me.LabelShiftBits)
        Me.Controls.Add(Me.NumBoxHistClkexp)
        Me.Controls.Add(Me.LabelHistClkexp)
        Me.Controls.Add(Me.NumBoxHistTau)
        Me.Controls.Add(Me.LabelHistTau)
        Me.Name = "Speed_Distribution_Form"
        Me.Text = "SOP Speed Distribution"
        CType(Me.Chart1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub

    Friend WithEvents LabelHistTau As System.Windows.Forms.Label
    Friend WithEvents NumBoxHistTau As System.Windows.Forms.NumericUpDown
    Friend WithEvents LabelHistClkexp As System.Windows.Forms.Label
    Friend WithEvents NumBoxHistClkexp As System.Windows.Forms.NumericUpDown
    Friend WithEvents LabelShiftBits As System.Windows.Forms.Label
    Friend WithEvents NumBoxShiftBits As System.Windows.Forms.NumericUpDown
    Friend WithEvents ButtonStart As System.Windows.Forms.Button
    Friend WithEvents ButtonStop As System.Windows.Forms.Button
    Friend WithEvents LabelWarningDelay As System.Windows.Forms.Label
    Friend WithEvents Chart1 As System.Windows.Forms.DataVisualization.Charting.Chart
End Class
