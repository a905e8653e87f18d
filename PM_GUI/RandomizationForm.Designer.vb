<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class RandomizationForm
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(RandomizationForm))
        Me.LabelRandomization = New System.Windows.Forms.Label()
        Me.ButtonAccept = New System.Windows.Forms.Button()
        Me.ButtonContinue = New System.Windows.Forms.Button()
        Me.ButtonRestart = New System.Windows.Forms.Button()
        Me.ButtonCancel = New System.Windows.Forms.Button()
        Me.LabelMatrices = New System.Windows.Forms.Label()
        Me.SuspendLayout()
        '
        'LabelRandomization
        '
        Me.LabelRandomization.AutoSize = True
        Me.LabelRandomization.Location = New System.Drawing.Point(12, 28)
        Me.LabelRandomization.Name = "LabelRandomization"
        Me.LabelRandomization.Size = New System.Drawing.Size(155, 13)
        Me.LabelRandomization.TabIndex = 0
        Me.LabelRandomization.Text = "Achieved Randomization : 0.47"
        '
        'ButtonAccept
        '
        Me.ButtonAccept.Location = New System.Drawing.Point(101, 82)
        Me.ButtonAccept.Name = "ButtonAccept"
        Me.ButtonAccept.Size = New System.Drawing.Size(83, 23)
        Me.ButtonAccept.TabIndex = 1
        Me.ButtonAccept.Text = "Accept"
        Me.ButtonAccept.UseVisualStyleBackColor = True
        '
        'ButtonContinue
        '
        Me.ButtonContinue.Location = New System.Drawing.Point(101, 53)
        Me.ButtonContinue.Name = "ButtonContinue"
        Me.ButtonContinue.Size = New System.Drawing.Size(83, 23)
        Me.ButtonContinue.TabIndex = 2
        Me.ButtonContinue.Text = "Continue 15 s"
        Me.ButtonContinue.UseVisualStyleBackColor = True
        '
        'ButtonRestart
        '
        Me.ButtonRestart.Location = New System.Drawing.Point(12, 53)
        Me.ButtonRestart.Name = "ButtonRestart"
        Me.ButtonRestart.Size = New System.Drawing.Size(83, 23)
        Me.ButtonRestart.TabIndex = 3
        Me.ButtonRestart.Text = "Restart"
        Me.ButtonRestart.UseVisualStyleBackColor = True
        '
        'ButtonCancel
        '
        Me.ButtonCancel.Location = New System.Drawing.Point(12, 82)
        Me.ButtonCancel.Name = "ButtonCancel"
        Me.ButtonCancel.Size = New System.Drawing.Size(83, 23)
        Me.ButtonCancel.TabIndex = 4
        Me.ButtonCancel.Text = "Cancel"
        Me.ButtonCancel.UseVisualStyleBackColor = True
        '
        'LabelMatrices
        '
        Me.LabelMatrices.AutoSize = True
        Me.LabelMatrices.Location = New System.Drawing.Point(12, 9)
        Me.LabelMatrices.Name = "LabelMatrices"
        Me.LabelMatrices.Size = New System.Drawing.Size(124, 13)
        Me.LabelMatrices.TabIndex = 5
        Me.LabelMatrices.Text = "Measured Matrices : 345"
        '
        'RandomizationForm
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(195, 111)
        Me.Controls.Add(Me.LabelMatrices)
        Me.Controls.Add(Me.ButtonCancel)
        Me.Controls.Add(Me.ButtonRestart)
        Me.Controls.Add(Me.ButtonContinue)
        Me.Controls.Add(Me.ButtonAccept)
        Me.Controls.Add(Me.LabelRandomization)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Name = "RandomizationForm"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

    Friend WithEvents LabelRandomization As Label
    Friend WithEvents ButtonAccept As Button
    Friend WithEvents ButtonContinue As Button
    Friend WithEvents ButtonRestart As Button
    Friend WithEvents ButtonCancel As Button
    Friend WithEvents LabelMatrices As Label
End Class
