Partial Class Form1
    Inherits System.Windows.Forms.Form

    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents Label9 As System.Windows.Forms.Label
    Friend WithEvents Label10 As System.Windows.Forms.Label
    Friend WithEvents Label11 As System.Windows.Forms.Label
    Friend WithEvents Label_Current_Trigger_Signal As System.Windows.Forms.Label
    Friend WithEvents Numbox_Memory_Exponent As System.Windows.Forms.NumericUpDown
    Friend WithEvents RadioButton_Delayed_Reference As System.Windows.Forms.RadioButton
    Friend WithEvents RadioButton_External_Reference As System.Windows.Forms.RadioButton
    Friend WithEvents NumBox_Reference_Tau As System.Windows.Forms.NumericUpDown
    Friend WithEvents NumBox_Reference_ClkExp As System.Windows.Forms.NumericUpDown
    Friend WithEvents Numbox_SOPTrigger_Threshold As System.Windows.Forms.NumericUpDown
    Friend WithEvents Button_Activate_Int_Trigger As System.Windows.Forms.Button
    Friend WithEvents Label_Reference_Delay As System.Windows.Forms.Label
    Friend WithEvents ComboBox_Reference_SOP As System.Windows.Forms.ComboBox
    Friend WithEvents Button_Set_Current_SOP As System.Windows.Forms.Button
    Friend WithEvents Button_Set_Reference_SOP As System.Windows.Forms.Button
    Friend WithEvents Label_Samples_Per_Block As System.Windows.Forms.Label
    Friend WithEvents Label_ReferenceSOP As System.Windows.Forms.Label
    Friend WithEvents Label_Threshold_In_Radians As System.Windows.Forms.Label
    Friend WithEvents NumBox_Frequency As System.Windows.Forms.NumericUpDown
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Label_Connected As System.Windows.Forms.Label
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents NumBox_ATE As System.Windows.Forms.NumericUpDown
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents CLoseButton As System.Windows.Forms.Button
    Friend WithEvents Button_Show_Sphere_Live As System.Windows.Forms.Button
    Friend WithEvents LabelSamplingRate As System.Windows.Forms.Label
    Friend WithEvents Label15 As System.Windows.Forms.Label
    Friend WithEvents Label_RecordingTime As System.Windows.Forms.Label
    Friend WithEvents ComboBoxNormalization As System.Windows.Forms.ComboBox
    Friend WithEvents Label22 As System.Windows.Forms.Label
    Friend WithEvents TabControl As System.Windows.Forms.TabControl
    Friend WithEvents TabPage1 As System.Windows.Forms.TabPage
    Friend WithEvents TabPage2 As System.Windows.Forms.TabPage
    Friend WithEvents TabPage3 As System.Windows.Forms.TabPage
    Friend WithEvents Button_ShowOscilloscope As System.Windows.Forms.Button
    Friend WithEvents GroupBoxGateTrigRisFal As System.Windows.Forms.GroupBox
    Friend WithEvents RadioButtonIntGateTrig0 As System.Windows.Forms.RadioButton
    Friend WithEvents RadioButtonIntGateTrig2 As System.Windows.Forms.RadioButton
    Friend WithEvents RadioButtonIntGateTrig1 As System.Windows.Forms.RadioButton
    Friend WithEvents RadioButtonIntGateTrigActLow1 As System.Windows.Forms.RadioButton
    Friend WithEvents RadioButtonIntGateTrigActLow0 As System.Windows.Forms.RadioButton
    Friend WithEvents GroupBox3 As System.Windows.Forms.GroupBox
    Friend WithEvents RadioButtonExtGateTrigActLow1 As System.Windows.Forms.RadioButton
    Friend WithEvents RadioButtonExtGateTrigActLow0 As System.Windows.Forms.RadioButton
    Friend WithEvents GroupBox2 As System.Windows.Forms.GroupBox
    Friend WithEvents RadioButtonExtGateTrig0 As System.Windows.Forms.RadioButton
    Friend WithEvents RadioButtonExtGateTrig1 As System.Windows.Forms.RadioButton

End Class
