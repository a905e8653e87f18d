<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Class PDL_Calibration_Form
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()>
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
    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(PDL_Calibration_Form))
        Me.ButtonClose = New System.Windows.Forms.Button()
        Me.ButtonCalInputPDL = New System.Windows.Forms.Button()
        Me.ButtonSaveToFile = New System.Windows.Forms.Button()
        Me.ButtonLoadFromFile = New System.Windows.Forms.Button()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.ButtonClearDUTPDL = New System.Windows.Forms.Button()
        Me.ButtonCalDUTPDL = New System.Windows.Forms.Button()
        Me.SuspendLayout()
        '
        'ButtonClose
        '
        Me.ButtonClose.Location = New System.Drawing.Point(302, 75)
        Me.ButtonClose.Name = "ButtonClose"
        Me.ButtonClose.Size = New System.Drawing.Size(75, 23)
        Me.ButtonClose.TabIndex = 0
        Me.ButtonClose.Text = "Close"
        Me.ButtonClose.UseVisualStyleBackColor = True
        '
        'ButtonCalInputPDL
        '
        Me.ButtonCalInputPDL.Location = New System.Drawing.Point(199, 17)
        Me.ButtonCalInputPDL.Name = "ButtonCalInputPDL"
        Me.ButtonCalInputPDL.Size = New System.Drawing.Size(97, 23)
        Me.ButtonCalInputPDL.TabIndex = 1
        Me.ButtonCalInputPDL.Text = "Calibrate INPUT"
        Me.ButtonCalInputPDL.UseVisualStyleBackColor = True
        '
        'ButtonSaveToFile
        '
        Me.ButtonSaveToFile.Location = New System.Drawing.Point(199, 75)
        Me.ButtonSaveToFile.Name = "ButtonSaveToFile"
        Me.ButtonSaveToFile.Size = New System.Drawing.Size(97, 23)
        Me.ButtonSaveToFile.TabIndex = 2
        Me.ButtonSaveToFile.Text = "Save to File"
        Me.ButtonSaveToFile.UseVisualStyleBackColor = True
        '
        'ButtonLoadFromFile
        '
        Me.ButtonLoadFromFile.Location = New System.Drawing.Point(96, 75)
        Me.ButtonLoadFromFile.Name = "ButtonLoadFromFile"
        Me.ButtonLoadFromFile.Size = New System.Drawing.Size(97, 23)
        Me.ButtonLoadFromFile.TabIndex = 3
        Me.ButtonLoadFromFile.Text = "Load from File"
        Me.ButtonLoadFromFile.UseVisualStyleBackColor = True
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(7, 21)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(82, 13)
        Me.Label1.TabIndex = 4
        Me.Label1.Text = "Main Input Port:"
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(8, 50)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(82, 13)
        Me.Label2.TabIndex = 5
        Me.Label2.Text = "DUT Input Port:"
        '
        'ButtonClearDUTPDL
        '
        Me.ButtonClearDUTPDL.Location = New System.Drawing.Point(96, 46)
        Me.ButtonClearDUTPDL.Name = "ButtonClearDUTPDL"
        Me.ButtonClearDUTPDL.Size = New System.Drawing.Size(97, 23)
        Me.ButtonClearDUTPDL.TabIndex = 7
        Me.ButtonClearDUTPDL.Text = "Clear Calibration"
        Me.ButtonClearDUTPDL.UseVisualStyleBackColor = True
        '
        'ButtonCalDUTPDL
        '
        Me.ButtonCalDUTPDL.Location = New System.Drawing.Point(199, 46)
        Me.ButtonCalDUTPDL.Name = "ButtonCalDUTPDL"
        Me.ButtonCalDUTPDL.Size = New System.Drawing.Size(97, 23)
        Me.ButtonCalDUTPDL.TabIndex = 8
        Me.ButtonCalDUTPDL.Text = "Calibrate DUT IN"
        Me.ButtonCalDUTPDL.UseVisualStyleBackColor = True
        '
        'PDL_Calibration_Form
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(392, 110)
        Me.Controls.Add(Me.ButtonCalDUTPDL)
        Me.Controls.Add(Me.ButtonClearDUTPDL)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.ButtonLoadFromFile)
        Me.Controls.Add(Me.ButtonSaveToFile)
        Me.Controls.Add(Me.ButtonCalInputPDL)
        Me.Controls.Add(Me.ButtonClose)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Name = "PDL_Calibration_Form"
        Me.Text = "PM1000 Switch PDL Calibration"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

    Friend WithEvents ButtonClose As Windows.Forms.Button
    Friend WithEvents ButtonCalInputPDL As Windows.Forms.Button
    Friend WithEvents ButtonSaveToFile As Windows.Forms.Button
    Friend WithEvents ButtonLoadFromFile As Windows.Forms.Button
    Friend WithEvents Label1 As Windows.Forms.Label
    Friend WithEvents Label2 As Windows.Forms.Label
    Friend WithEvents ButtonClearDUTPDL As Windows.Forms.Button
    Friend WithEvents ButtonCalDUTPDL As Windows.Forms.Button
End Class
