' Event handlers of the main form that turn control changes into fields on the shared WP object.
' Most actions only set request flags on WP or its device objects (Connect, Disconnect,
' SaveCalToFile, MeasExtinction and so on) instead of doing the work here. Derived labels such as
' recording time, reference delay and threshold angle are recomputed from the WP fields each time
' one of their inputs changes. Preferences are written to My.Settings and saved immediately on
' every change. Requests that may take a while first disable PanelControls, ToolStripMenuItem1 and
' TabControl, and none of these handlers enables them again.
Option Strict Off
Option Explicit On

Imports System.IO
Imports System.Runtime.InteropServices
Imports System.Windows.Forms
Imports FTD2XX_NET
Imports FTD3XXWU_NET
Imports Microsoft.VisualBasic.DateAndTime

Partial Public Class Form1
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Recording time is the sample count 2^exponent times the sample period 2^ATE × 1e-8 s. For
    ''' example, exponent 20 and ATE 0 give 2^20 × 1e-8 ≈ 0.0105 s. That falls in the "&lt; 1"
    ''' branch and is shown as "10.5 ms". In DUS mode, DUS_ME replaces the GUI exponent and the
    ''' result is halved.
    ''' </summary>
    Private Sub UpdateMemoryTimeText()

        Dim Time As Single
        If Not RadioButtonDUS.Checked Then
            Time = 2 ^ WP.GUI_Memory_Exponent * 2 ^ WP.GUI_ATE * 1.0E-8
        Else
            Time = 2 ^ DUS_ME * 2 ^ WP.GUI_ATE * 1.0E-8 / 2
        End If

        Dim TimeUnit As String

        ' The value is scaled into the largest unit that keeps it readable: µs below 1 ms, ms
        ' below 1 s, then s, min and h, and days for anything from 24 h upward. Format ".0" prints
        ' no leading zero, so 0.5 µs appears as ".5 µs".
        If Time < 0.001 Then
            Time = Time * 1000000
            TimeUnit = " µs"
        ElseIf Time < 1 Then
            Time = Time * 1000
            TimeUnit = " ms"
        ElseIf Time < 60 Then
            TimeUnit = " s"
        ElseIf Time < 60 * 60 Then
            TimeUnit = " min"
            Time = Time / 60
        ElseIf Time < 60 * 60 * 24 Then
            TimeUnit = " h"
            Time = Time / (60 * 60)
        Else
            TimeUnit = " d"
            Time = Time / (60 * 60) / 24
        End If

        If Not RadioButtonDUS.Checked Then
            Label_RecordingTime.Text = Format(Time, ".0") & TimeUnit
        Else
            ' DUS mode uses a different format pattern from normal mode, so the two readouts of
            ' the same label differ in their text.
            Label_RecordingTime.Text = Format(Time, ">= .0") & TimeUnit
        End If

    End Sub

    Private Sub Numbox_Memory_Exponent_ValueChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles Numbox_Memory_Exponent.ValueChanged

        ' The exponent is clamped to the range 10 to PM_Max_Memory_Exponent, so entering 8 stores
        ' 10. The 10D literal keeps the comparison in Decimal, which is the type of
        ' NumericUpDown.Value.
        WP.GUI_Memory_Exponent = Math.Max(10D, Math.Min(WP.PM_Max_Memory_Exponent, Numbox_Memory_Exponent.Value))

        ' While DUS_ME_Fixed is set, DUS_ME keeps its own value and stops following this control.
        If Not DUS_ME_Fixed Then
            DUS_ME = Math.Max(10D, Math.Min(WP.PM_Max_Memory_Exponent, Numbox_Memory_Exponent.Value))
        End If


        ' Both texts read the fields just written, so they must be refreshed after the assignments
        ' above.
        UpdateMemorySamplesText()
        UpdateMemoryTimeText()

    End Sub

    Private Sub Numbox_SOPTrigger_Threshold_ValueChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles Numbox_SOPTrigger_Threshold.ValueChanged

        ' The guard stops control values that are loaded during initialization from being written
        ' back as if the user had changed them.
        If Not GUI_Initialize_Active Then
            ' The threshold is scaled to 16 bits as round(65536 × v²) and capped at 65535. So v =
            ' 0.5 gives 16384, and v = 1 gives 65536, which is clipped to 65535.
            WP.PM_SOPTrigger_Threshold = Math.Min(65535.0#, Math.Round(2 ^ 16 * Numbox_SOPTrigger_Threshold.Value ^ 2))
            WP.PM_SOPTrigger_Threshold_Set = True
            ' The same value is shown as the angle 2·asin(v). For example, v = 0.5 gives 1.047 and
            ' is shown as "(1.05 rad)".
            WP.RecPar.GUI_TriggerInRads = 2 * Math.Asin(Numbox_SOPTrigger_Threshold.Value)
            Label_Threshold_In_Radians.Text = "(" & Format(WP.RecPar.GUI_TriggerInRads, "0.00") & " rad)"

            UpdateLabelThresKrads()
        End If

    End Sub

    Private Sub ComboBox_Reference_SOP_Changed(ByVal sender As Object, ByVal e As System.EventArgs) Handles ComboBox_Reference_SOP.SelectedIndexChanged
        Set_Reference_SOP()
    End Sub

    Private Sub Button_Set_Reference_SOP_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button_Set_Reference_SOP.Click
        Set_Reference_SOP()
    End Sub

    ''' <summary>
    ''' This method is shared by the combo box selection and the Set button, so typed text and list
    ''' entries go through the same parsing.
    ''' </summary>
    Private Sub Set_Reference_SOP()
        Dim DSep As String = System.Globalization.CultureInfo.CurrentCulture.NumberFormat.NumberDecimalSeparator
        ' Both ',' and '.' are mapped to the current culture's decimal separator and spaces are
        ' removed before splitting on ';'. As a result, "0.5; -0.5; 0.7" parses the same way under
        ' a comma culture and under a dot culture.
        Dim s() As String = Split(Replace(Replace(Replace(ComboBox_Reference_SOP.Text, ",", DSep), ".", DSep), " ", ""), ";")

        ' All three parts are parsed before any is stored, so a part that is not a number leaves
        ' the reference as it was.
        Dim v(2) As Single
        ' The non-short-circuit And makes all three TryParse calls run and fill v. Any failure, or
        ' a count of parts other than three, only shows the format hint.
        If s.Length <> 3 OrElse Not (Single.TryParse(s(0), v(0)) And Single.TryParse(s(1), v(1)) And Single.TryParse(s(2), v(2))) Then
            MsgBox("Please insert SOP in Format '0.00; 0.00; 0.00' or select from list.")
        Else
            For i As Integer = 0 To 2
                WP.PM_SOPTrigger_SOPReference(i) = v(i)
            Next
            ' The reference is scaled to unit length. For example, (3; 0; 4) has magnitude 5 and
            ' becomes (0.6; 0; 0.8). An all-zero entry skips the division and stays zero.
            Dim SOP_Betrag As Single = Math.Sqrt(WP.PM_SOPTrigger_SOPReference(0) ^ 2 + WP.PM_SOPTrigger_SOPReference(1) ^ 2 + WP.PM_SOPTrigger_SOPReference(2) ^ 2)
            If SOP_Betrag > 0.0# Then
                For i As Integer = 0 To 2
                    WP.PM_SOPTrigger_SOPReference(i) = WP.PM_SOPTrigger_SOPReference(i) / SOP_Betrag
                Next
            End If

            ' The flag is raised only on the valid branch, so rejected input sends no new
            ' reference.
            WP.PM_SOPTrigger_SetReference = True
        End If
    End Sub

    ''' <summary>
    ''' Only a request flag is set here. The current SOP itself is not read in this handler.
    ''' </summary>
    Private Sub Button_Set_Current_SOP_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button_Set_Current_SOP.Click
        WP.PM_SOPTrigger_SetCurrSOP = True
    End Sub

    Private Sub Button_Set_Opposite_SOP_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button_Set_Opposite_SOP.Click
        WP.PM_SOPTrigger_SetOppoSOP = True
    End Sub

    Private Sub NumBox_Frequency_ValueChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles NumBox_Frequency.ValueChanged
        ' The frequency is held in hundredths, so 193.41 becomes 19341. Because the result is
        ' stored in a UInt16, the representable range is 0 to 655.35.
        Dim Absolute_Frequency As UInt16 = Math.Round(Convert.ToSingle(NumBox_Frequency.Value) * 100.0!)

        If Not GUI_Initialize_Active Then
            ' The warning appears only when the value actually changes while user calibration
            ' (GUI_ExtCalibration = 1) is selected. The new frequency is stored anyway.
            If (WP.GUI_FreqSel <> Absolute_Frequency) And (WP.GUI_ExtCalibration = 1) Then
                MsgBox("Please select Factory calibration " & vbCr & _
                       "instead of User Calibration in the" & vbCr & _
                       "Calibration tab for Frequency" & vbCr & _
                       "changes to take effect", vbOKOnly, Nothing)

            End If

            WP.GUI_FreqSel = Absolute_Frequency
        End If

    End Sub


    ''' <summary>
    ''' After ATE changes, the delay warnings on this form and on the speed and power distribution
    ''' forms are re-evaluated against the new sampling period.
    ''' </summary>
    Private Sub NumBox_ATE_ValueChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles NumBox_ATE.ValueChanged
        WP.GUI_ATE = NumBox_ATE.Value
        UpdateSamplingRateText()
        UpdateMemoryTimeText()

        ' Delay (Tau × 2^ClkExp) and sampling period (2^ATE) use the same clock unit. For example,
        ' Tau 3, ClkExp 2 and ATE 4 give 12 < 16, which triggers the first warning. Tau 100,
        ' ClkExp 2 and ATE 4 pass that test (400 ≥ 16) but hit the second one, because 2 < 4.
        If WP.GUI_Reference_Intern_Tau * 2 ^ WP.GUI_Reference_Intern_ClkExp < (2 ^ WP.GUI_ATE) Then
            LabelWarningDelay.Visible = True
            LabelWarningDelay.Text = ">>Warning: Delay shorter than sampling period!<<"
        ElseIf WP.GUI_Reference_Intern_ClkExp < WP.GUI_ATE Then
            LabelWarningDelay.Visible = True
            LabelWarningDelay.Text = ">>Warning: ClkExp smaller than ATE!<<"
        Else
            LabelWarningDelay.Visible = False
        End If

        ' My.Forms returns the default instance and creates it on first access, so the
        ' distribution forms get their labels set even if they have never been shown.
        If WP.HistTau * 2 ^ WP.HistClkDiv < (2 ^ WP.GUI_ATE) Then
            My.Forms.Speed_Distribution_Form.LabelWarningDelay.Visible = True
            My.Forms.Speed_Distribution_Form.LabelWarningDelay.Text = ">>Warning: Delay shorter than sampling period!<<"
        ElseIf WP.HistClkDiv < WP.GUI_ATE Then
            My.Forms.Speed_Distribution_Form.LabelWarningDelay.Visible = True
            My.Forms.Speed_Distribution_Form.LabelWarningDelay.Text = ">>Warning: ClkExp smaller than ATE!<<"
        Else
            My.Forms.Speed_Distribution_Form.LabelWarningDelay.Visible = False
        End If

        ' The same two tests are applied to the power histogram's Tau and clock divider.
        If WP.PowHistTau * 2 ^ WP.PowHistClkDiv < (2 ^ WP.GUI_ATE) Then
            My.Forms.Power_Distribution_Form.LabelWarningDelay.Visible = True
            My.Forms.Power_Distribution_Form.LabelWarningDelay.Text = ">>Warning: Delay shorter than sampling period!<<"
        ElseIf WP.PowHistClkDiv < WP.GUI_ATE Then
            My.Forms.Power_Distribution_Form.LabelWarningDelay.Visible = True
            My.Forms.Power_Distribution_Form.LabelWarningDelay.Text = ">>Warning: ClkExp smaller than ATE!<<"
        Else
            My.Forms.Power_Distribution_Form.LabelWarningDelay.Visible = False
        End If
    End Sub

    ''' <summary>
    ''' Whether this click stops or starts is decided by the SDRAM activity flag rather than by the
    ''' button caption.
    ''' </summary>
    Private Sub Button_Activate_Int_Trigger_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button_Activate_Int_Trigger.Click
        If WP.RecPar.GUI_SDRAM_IsActive = True Then
            ' Stopping raises both the local cancel flag and WP.RecPar.MeasCancel, and it resets
            ' the button straight away.
            RecordingIsCancelled = True
            Button_Activate_Int_Trigger.Text = "Start Recording"
            Button_Activate_Int_Trigger.BackColor = Color.Transparent
            WP.RecPar.MeasCancel = True
        Else
            RecordingIsCancelled = False
            Button_Activate_Int_Trigger.Text = "Stop Recording"
            Button_Activate_Int_Trigger.BackColor = Color.LightGreen

            ' Starting resets the file counter in the label and in WP.FilesSaved before raising
            ' GUI_MeasActivate. This makes a new recording count files from 000.
            Label_CurFile.Text = Format(0, "000")
            WP.FilesSaved = 0

            GUI_MeasActivate = True
        End If
    End Sub


    ''' <summary>
    ''' The reference delay label shows 10 × Tau × 2^ClkExp ns, which is the same 10 ns unit used
    ''' for the recording time. For example, Tau 5 and ClkExp 3 give "= 400 ns".
    ''' </summary>
    Private Sub NumBox_Reference_Tau_ValueChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles NumBox_Reference_Tau.ValueChanged
        WP.GUI_Reference_Intern_Tau = NumBox_Reference_Tau.Value

        ' Changing the delay also flags the threshold settings as changed, the same way the
        ' threshold box does.
        WP.PM_SOPTrigger_Threshold_Set = True
        Label_Reference_Delay.Text = "= " & CStr(10 * WP.GUI_Reference_Intern_Tau * 2 ^ WP.GUI_Reference_Intern_ClkExp) & " ns"

        UpdateLabelThresKrads()
    End Sub


    Private Sub NumBox_Reference_ClkExp_ValueChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles NumBox_Reference_ClkExp.ValueChanged
        ' Same recomputation as the Tau handler, driven by the exponent instead.
        WP.GUI_Reference_Intern_ClkExp = NumBox_Reference_ClkExp.Value

        WP.PM_SOPTrigger_Threshold_Set = True
        Label_Reference_Delay.Text = "= " & CStr(10 * WP.GUI_Reference_Intern_Tau * 2 ^ WP.GUI_Reference_Intern_ClkExp) & " ns"

        UpdateLabelThresKrads()

    End Sub

    ''' <summary>
    ''' CheckedChanged fires on both check and uncheck, so this single handler covers switching the
    ''' internal delayed reference on and off.
    ''' </summary>
    Private Sub RadioButton_Delayed_Reference_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles RadioButton_Delayed_Reference.CheckedChanged
        If RadioButton_Delayed_Reference.Checked Then
            WP.GUI_Reference_Use_Intern = 1
        Else
            WP.GUI_Reference_Use_Intern = 0
        End If

        WP.PM_SOPTrigger_Threshold_Set = True
        Label_Reference_Delay.Text = "= " & CStr(10 * WP.GUI_Reference_Intern_Tau * 2 ^ WP.GUI_Reference_Intern_ClkExp) & " ns"

        UpdateLabelThresKrads()


    End Sub

    ''' <summary>
    ''' Only devices connected over USB2 or USB3 get a Disconnect request. The TCP and UDP branches
    ''' do nothing, and the form closes without waiting for any disconnect to finish.
    ''' </summary>
    Private Sub CLoseButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CLoseButton.Click
        If WP.DevPM.IsConnectedByUSB2 Or WP.DevPM.IsConnectedByUSB3 Then
            WP.DevPM.Disconnect = True
        ElseIf WP.DevPM.IsConnectedByTCP Or WP.DevPM.IsConnectedByUDP Then
        End If

        If WP.DevEPS.IsConnectedByUSB2 Or WP.DevEPS.IsConnectedByUSB3 Then
            WP.DevEPS.Disconnect = True
        ElseIf WP.DevEPS.IsConnectedByTCP Or WP.DevEPS.IsConnectedByUDP Then
        End If

        If WP.DevLU.IsConnectedByUSB2 Or WP.DevLU.IsConnectedByUSB3 Then
            WP.DevLU.Disconnect = True
        ElseIf WP.DevLU.IsConnectedByTCP Or WP.DevLU.IsConnectedByUDP Then
        End If


        Me.Close()

    End Sub

    Private Sub Form1_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing

    End Sub

    ''' <summary>
    ''' The sphere is switched to live mode and flagged for a mode change and a new graph before it
    ''' is shown.
    ''' </summary>
    Private Sub Button_Show_Sphere_Live_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button_Show_Sphere_Live.Click
        SphereFR.RadioButtonLive.Checked = True

        WP.SphereLive = True
        WP.SphereSetMode = True
        WP.NewG = True

        OpenSphereFr()

    End Sub

    ''' <summary>
    ''' ShowSphereFr keeps Show from being called again on an already visible form, while FormResize
    ''' runs on every call.
    ''' </summary>
    Public Sub OpenSphereFr()
        If Not WP.ShowSphereFr Then
            SphereFR.Show()
            WP.ShowSphereFr = True
        End If

        SphereFR.FormResize()
    End Sub

    ''' <summary>
    ''' The form is hidden rather than closed, so the same SphereFR instance can be shown again by
    ''' OpenSphereFr.
    ''' </summary>
    Public Sub CloseSphereFr()
        SphereFR.Hide()
        WP.ShowSphereFr = False
    End Sub

    Private Sub ComboBoxNormalization_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles ComboBoxNormalization.SelectedIndexChanged
        WP.GUI_Normierung = ComboBoxNormalization.SelectedIndex
    End Sub

    ''' <summary>
    ''' Together with MouseLeave, this keeps ComboBoxNormalization_Protect True exactly while the
    ''' pointer is over the combo box.
    ''' </summary>
    Private Sub ComboBoxNormalization_MouseEnter(ByVal sender As Object, ByVal e As System.EventArgs) Handles ComboBoxNormalization.MouseEnter
        ComboBoxNormalization_Protect = True
    End Sub

    Private Sub ComboBoxNormalization_MouseLeave(ByVal sender As Object, ByVal e As System.EventArgs) Handles ComboBoxNormalization.MouseLeave
        ComboBoxNormalization_Protect = False
    End Sub

    ''' <summary>
    ''' With any device connection, the oscilloscope opens in memory mode and reloads data. Without
    ''' one, it falls back to file mode.
    ''' </summary>
    Private Sub Button_ShowOscilloscope_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button_ShowOscilloscope.Click
        My.Forms.Oscilloscope.Show()
        OscilloscopeIsShown = True

        If WP.DevPM.IsConnectedByUSB2 Or WP.DevPM.IsConnectedByUSB3 Or WP.DevPM.IsConnectedByTCP Or WP.DevPM.IsConnectedByUDP Then
            My.Forms.Oscilloscope.RadioButtonMemory.Checked = True
            My.Forms.Oscilloscope.Data_Reload()
        Else
            My.Forms.Oscilloscope.RadioButtonFile.Checked = True
        End If
    End Sub

    ''' <summary>
    ''' Each radio handler acts only on the button that becomes checked. The uncheck event of the
    ''' previous button therefore writes nothing, and each group stores exactly one value (0, 1 or
    ''' 2) per change.
    ''' </summary>
    Private Sub RadioButtonIntGateTrig0_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles RadioButtonIntGateTrig0.CheckedChanged
        If RadioButtonIntGateTrig0.Checked Then
            WP.GUI_IntGateTrigEnable = 0
        End If
    End Sub

    Private Sub RadioButtonIntGateTrig1_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles RadioButtonIntGateTrig1.CheckedChanged
        If RadioButtonIntGateTrig1.Checked Then
            WP.GUI_IntGateTrigEnable = 1
        End If
    End Sub

    Private Sub RadioButtonIntGateTrig2_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles RadioButtonIntGateTrig2.CheckedChanged
        If RadioButtonIntGateTrig2.Checked Then
            WP.GUI_IntGateTrigEnable = 2
        End If
    End Sub

    Private Sub RadioButtonIntGateTrigActLow0_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles RadioButtonIntGateTrigActLow0.CheckedChanged
        If RadioButtonIntGateTrigActLow0.Checked Then
            WP.GUI_IntGateTrigActiveLow = 0
        End If
    End Sub

    Private Sub RadioButtonIntGateTrigActLow1_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles RadioButtonIntGateTrigActLow1.CheckedChanged
        If RadioButtonIntGateTrigActLow1.Checked Then
            WP.GUI_IntGateTrigActiveLow = 1
        End If
    End Sub

    Private Sub RadioButtonPowGateTrig0_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles RadioButtonPowGateTrig0.CheckedChanged
        If RadioButtonPowGateTrig0.Checked Then
            WP.GUI_PowGateTrigEnable = 0
        End If
    End Sub

    Private Sub RadioButtonPowGateTrig1_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles RadioButtonPowGateTrig1.CheckedChanged
        If RadioButtonPowGateTrig1.Checked Then
            WP.GUI_PowGateTrigEnable = 1
        End If
    End Sub

    Private Sub RadioButtonPowGateTrig2_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles RadioButtonPowGateTrig2.CheckedChanged
        If RadioButtonPowGateTrig2.Checked Then
            WP.GUI_PowGateTrigEnable = 2
        End If
    End Sub

    Private Sub RadioButtonPowGateTrigActLow0_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles RadioButtonPowGateTrigActLow0.CheckedChanged
        If RadioButtonPowGateTrigActLow0.Checked Then
            WP.GUI_PowGateTrigActiveLow = 0
        End If
    End Sub

    Private Sub RadioButtonPowGateTrigActLow1_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles RadioButtonPowGateTrigActLow1.CheckedChanged
        If RadioButtonPowGateTrigActLow1.Checked Then
            WP.GUI_PowGateTrigActiveLow = 1
        End If
    End Sub

    Private Sub RadioButtonExtGateTrig0_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles RadioButtonExtGateTrig0.CheckedChanged
        If RadioButtonExtGateTrig0.Checked Then
            WP.GUI_ExtGateTrigEnable = 0
        End If
    End Sub

    Private Sub RadioButtonExtGateTrig1_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles RadioButtonExtGateTrig1.CheckedChanged
        If RadioButtonExtGateTrig1.Checked Then
            WP.GUI_ExtGateTrigEnable = 1
        End If
    End Sub

    Private Sub RadioButtonExtGateTrig2_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles RadioButtonExtGateTrig2.CheckedChanged
        If RadioButtonExtGateTrig2.Checked Then
            WP.GUI_ExtGateTrigEnable = 2
        End If
    End Sub

    Private Sub RadioButtonExtGateTrigActLow0_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles RadioButtonExtGateTrigActLow0.CheckedChanged
        If RadioButtonExtGateTrigActLow0.Checked Then
            WP.GUI_ExtGateTrigActiveLow = 0
        End If
    End Sub

    Private Sub RadioButtonExtGateTrigActLow1_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles RadioButtonExtGateTrigActLow1.CheckedChanged
        If RadioButtonExtGateTrigActLow1.Checked Then
            WP.GUI_ExtGateTrigActiveLow = 1
        End If
    End Sub

    ''' <summary>
    ''' Value 1 selects user calibration and enables its group box. The frequency handler checks the
    ''' same value to show its warning.
    ''' </summary>
    Private Sub RadioButtonExtCalibration_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles RadioButtonExtCalibration.CheckedChanged
        If RadioButtonExtCalibration.Checked Then
            WP.GUI_ExtCalibration = 1
            GroupBoxUserCalibration.Enabled = True

        Else
            WP.GUI_ExtCalibration = 0
            GroupBoxUserCalibration.Enabled = False
        End If
    End Sub

    ''' <summary>
    ''' Index 0 puts the log file on the desktop, and any other index puts it in the application
    ''' folder. The current LogString is then appended to the newly selected file.
    ''' </summary>
    Private Sub ToolStripLogFileDirectoryChanged() Handles ToolStripLogFileDirectory.SelectedIndexChanged
        If ToolStripLogFileDirectory.SelectedIndex = 0 Then
            My.Settings.LogFilePathIsApp = 0
            My.Settings.Save()
            LOGFILE_FULLPATHNAME = System.Environment.GetFolderPath(System.Environment.SpecialFolder.Desktop) & "\" & LOGFILE_NAME
        Else
            My.Settings.LogFilePathIsApp = 1
            My.Settings.Save()
            LOGFILE_FULLPATHNAME = Application.StartupPath & "\" & LOGFILE_NAME
        End If
        AddToLogFile(LOGFILE_FULLPATHNAME, vbCr & LogString & vbCr)
    End Sub

    ''' <summary>
    ''' Index 0 turns tooltips off, and any other index turns them on. The index itself is
    ''' persisted.
    ''' </summary>
    Private Sub ShowToolTipsChanged() Handles ComboBoxToolTips.SelectedIndexChanged
        If ComboBoxToolTips.SelectedIndex = 0 Then
            ToolTip1.Active = False
        Else
            ToolTip1.Active = True
        End If
        My.Settings.Showtooltips = ComboBoxToolTips.SelectedIndex
        My.Settings.Save()
    End Sub

    Private Sub UseBinaryFilesChanged() Handles ComboBoxBinary.SelectedIndexChanged
        My.Settings.UseBinaryFiles = ComboBoxBinary.SelectedIndex
        My.Settings.Save()
    End Sub

    ''' <summary>
    ''' Index 0 shows local time, and any other index shows UTC. The settings are saved only after
    ''' the display flag has been updated.
    ''' </summary>
    Private Sub ToolStripTimestampChanged() Handles ToolStripTimestamp.SelectedIndexChanged
        My.Settings.TimestampType = ToolStripTimestamp.SelectedIndex
        If ToolStripTimestamp.SelectedIndex = 0 Then
            GUI_DispTimeAsUTC = False
        Else
            GUI_DispTimeAsUTC = True
        End If
        My.Settings.Save()
    End Sub

    Private Sub SubDirsChanged() Handles ToolStripComboBoxSubDirs.SelectedIndexChanged
        My.Settings.SubDirs = CByte(ToolStripComboBoxSubDirs.SelectedIndex)
        My.Settings.Save()
    End Sub

    Private Sub SaveIndexFileChanged() Handles ComboBoxSaveIndexFile.SelectedIndexChanged
        My.Settings.SaveIndexFile = ComboBoxSaveIndexFile.SelectedIndex
        My.Settings.Save()
    End Sub

    ''' <summary>
    ''' The two choices map to averaging values 5 and 7, but the setting stores the combo index
    ''' rather than the value.
    ''' </summary>
    Private Sub AutoAverageChanged() Handles ComboBoxAutoAveraging.SelectedIndexChanged
        My.Settings.AutoAverage = CByte(ComboBoxAutoAveraging.SelectedIndex)
        My.Settings.Save()
        If ComboBoxAutoAveraging.SelectedIndex = 0 Then
            WP.PM_AutoAverage = 5
        Else
            WP.PM_AutoAverage = 7
        End If
    End Sub
    Private Sub ComboBoxPreTriggerDataRatioChanged(sender As Object, e As EventArgs) Handles ComboBoxPreTriggerDataRatio.SelectedIndexChanged
        ' The ratio sent is the index plus 4 (index 0 gives 4), while the setting keeps the bare
        ' index.
        WP.PM_PreTriggerRatio = ComboBoxPreTriggerDataRatio.SelectedIndex + 4
        My.Settings.PreTriggerRatio = ComboBoxPreTriggerDataRatio.SelectedIndex
        My.Settings.Save()
    End Sub

    ''' <summary>
    ''' The value is applied only on Enter. Non-numeric text is replaced with 4096 first, so it
    ''' yields a reference of 32768 + 4096 = 36864.
    ''' </summary>
    Private Sub ToolStripPowerReferenceKeyDown(sender As Object, e As KeyEventArgs) Handles ToolStripPowerReference.KeyDown
        If e.KeyData = Keys.Enter Then
            If Not IsNumeric(ToolStripPowerReference.Text) Then
                ToolStripPowerReference.Text = "4096"
            End If
            ' Entries are capped at 32767 and offset by 2^15. The setting stores the uncapped
            ' entered number.
            WP.PowerReference = 2 ^ 15 + Math.Min(32767, CInt(ToolStripPowerReference.Text))
            My.Settings.PowerReference = CInt(ToolStripPowerReference.Text)
            My.Settings.Save()
        End If
    End Sub

    ''' <summary>
    ''' Choosing a list entry turns off the automatic left shift and sets the shift to 3 plus the
    ''' index (index 2 gives 5). It then applies the same reference formula as the Enter path.
    ''' </summary>
    Private Sub ToolStripPowerReference_Click(sender As Object, e As EventArgs) Handles ToolStripPowerReference.SelectedIndexChanged
        CheckBoxAutoPowerLeftShift.Checked = False
        NumBox_PowerLeftShift.Value = 3 + ToolStripPowerReference.SelectedIndex
        WP.RecPar.MemoryPowerLeftShift = 3 + ToolStripPowerReference.SelectedIndex
        WP.PowerReference = 2 ^ 15 + Math.Min(32767, CInt(ToolStripPowerReference.Text))
        My.Settings.PowerReference = CInt(ToolStripPowerReference.Text)
        My.Settings.Save()
    End Sub

    ''' <summary>
    ''' This handler has no Handles clause. It combines InfoString and FreqString into one message
    ''' in the shared InfoBox.
    ''' </summary>
    Private Sub InfoToolStripMenuItem_Click(sender As Object, e As EventArgs)
        My.Forms.InfoBox.LabelInfo.Text = InfoString & vbCr & FreqString
        My.Forms.InfoBox.Show()
    End Sub

    Private Sub AboutToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles AboutToolStripMenuItem.Click
        My.Forms.InfoBox.LabelInfo.Text = AboutString
        My.Forms.InfoBox.Show()
    End Sub

    Private Sub ButtonCopyCalFromFactory_Click(sender As Object, e As EventArgs) Handles ButtonCopyCalFromFactory.Click
        WP.Cal.CopyCalFromFactory = True
    End Sub

    ''' <summary>
    ''' The controls are locked and the path is stored before SaveCalToFile is raised, so the
    ''' request carries its file name.
    ''' </summary>
    Private Sub ButtonSaveCalToFile_Click(sender As Object, e As EventArgs) Handles ButtonSaveCalToFile.Click

        Dim MyDialog As New SaveFileDialog

        MyDialog.Filter = "Text Files (*.txt)|*.txt"
        MyDialog.Title = "Save data as"

        If MyDialog.ShowDialog() = DialogResult.OK And MyDialog.FileName.Length > 0 Then

            WP.Cal.CalFileName = MyDialog.FileName
            PanelControls.Enabled = False
            ToolStripMenuItem1.Enabled = False
            TabControl.Enabled = False
            WP.Cal.SaveCalToFile = True
        End If

    End Sub

    ''' <summary>
    ''' With CheckFileExists off, a name that does not exist can be returned. Only the folder has to
    ''' exist.
    ''' </summary>
    Private Sub ButtonLoadCalFromFile_Click(sender As Object, e As EventArgs) Handles ButtonLoadCalFromFile.Click

        Dim MyDialog As New OpenFileDialog
        MyDialog.CheckFileExists = False
        MyDialog.CheckPathExists = True

        MyDialog.AddExtension = True
        MyDialog.Filter = "Text File (*.txt)|*.txt|All Files (*.*)|*.*"
        MyDialog.FilterIndex = 1

        If MyDialog.ShowDialog() = DialogResult.OK Then

            WP.Cal.CalFileName = MyDialog.FileName
            PanelControls.Enabled = False
            ToolStripMenuItem1.Enabled = False
            TabControl.Enabled = False
            WP.Cal.LoadCalFromFile = True
        End If

    End Sub


    ''' <summary>
    ''' The confirmation appears as soon as the flag is set.
    ''' </summary>
    Private Sub ButtonWriteCalToFlash_Click(sender As Object, e As EventArgs) Handles ButtonWriteCalToFlash.Click
        WP.WriteCalToFlash = True
        MsgBox("User configuration has been stored in PM1000 Flash memory")
    End Sub

    ''' <summary>
    ''' Same lockout pattern as the calibration file requests, followed by the dark-current reset
    ''' flag.
    ''' </summary>
    Private Sub ButtonResetDarkCurrent_Click(sender As Object, e As EventArgs) Handles ButtonResetDarkCurrent.Click
        PanelControls.Enabled = False
        ToolStripMenuItem1.Enabled = False
        TabControl.Enabled = False
        WP.Cal.ResetDarkCurrent = True
    End Sub

    ''' <summary>
    ''' Process.Start opens the log with the program associated with its file type.
    ''' </summary>
    Private Sub LogFileToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles LogFileToolStripMenuItem.Click
        If File.Exists(LOGFILE_FULLPATHNAME) Then
            System.Diagnostics.Process.Start(LOGFILE_FULLPATHNAME)
        Else
            MsgBox("Log File Does Not Exist")
        End If
    End Sub

    ''' <summary>
    ''' The log is overwritten with AboutString and the current LogString. Any write error is shown
    ''' in a message box instead of being thrown.
    ''' </summary>
    Private Sub ClearLogFile()
        Try
            File.WriteAllText(LOGFILE_FULLPATHNAME, (AboutString & vbCr & LogString))
        Catch ex As Exception
            MsgBox(ex.ToString())
        End Try
    End Sub

    Private Sub ClearLogFileToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles ClearLogFileToolStripMenuItem.Click
        ClearLogFile()
    End Sub
    Private Sub Button_EPS_Refresh_Click(sender As Object, e As EventArgs) Handles Button_EPS_Refresh.Click
        WP.DevEPS.Refresh = True
    End Sub
    Private Sub EPS_Connect()
        ' Any connection flag counts as connected, so a click while connected always takes the
        ' disconnect path.
        If WP.DevEPS.IsConnectedByTCP Or WP.DevEPS.IsConnectedByUDP Or WP.DevEPS.IsConnectedByUSB2 Or WP.DevEPS.IsConnectedByUSB3 Then
            ' A shared descriptor means the EPS is using the PM's link. Only the EPS's own flags
            ' and its copy of the PM's socket are cleared, so the PM connection is not closed,
            ' neither now nor by the EPS's next connect.
            If WP.DevEPS.LastDeviceDescr = WP.DevPM.LastDeviceDescr Then
                WP.DevEPS.IsConnectedByUSB2 = False
                WP.DevEPS.IsConnectedByUSB3 = False
                WP.DevEPS.IsConnectedByTCP = False
                WP.DevEPS.IsConnectedByUDP = False
                WP.DevEPS.TcpDev = Nothing
                WP.DevEPS.LastDeviceDescr = ""
                WP.DevEPS.Disconnect_Finished = True
            Else
                WP.DevEPS.Disconnect = True
            End If
        Else
            Dim Device_Descr As String = ComboBox_EPS_List.Text
            ' Names starting with EPS1000, EPX1000 or Internal go through device description. Any
            ' other text is treated as an IPv4 address.
            If Device_Descr.StartsWith("EPS1000") Or Device_Descr.StartsWith("EPX1000") Or Device_Descr.StartsWith("Internal") Then
                ' LogString is rebuilt from USBLogString and the call details, which discards any
                ' earlier log text held in it.
                LogString = USBLogString & vbCr
                LogString = LogString & "USB_Connect called at " & Date.UtcNow.ToString("yyyy/MM/dd HH:mm:ss") & vbCr
                LogString = LogString & "EPS_Description = " & Device_Descr & vbCr
                ' Internal copies the PM's link flags and device handles and raises Init instead
                ' of Connect. This lets the EPS reuse the PM's link, which is why a matching
                ' LastDeviceDescr later identifies the shared case.
                If Device_Descr.StartsWith("Internal") Then
                    WP.DevEPS.SupportsStream = WP.DevPM.SupportsStream
                    WP.DevEPS.LastDeviceDescr = WP.DevPM.LastDeviceDescr
                    WP.DevEPS.LastDeviceIP = WP.DevPM.LastDeviceIP
                    WP.DevEPS.IsConnectedByUSB2 = WP.DevPM.IsConnectedByUSB2
                    WP.DevEPS.IsConnectedByUSB3 = WP.DevPM.IsConnectedByUSB3
                    WP.DevEPS.IsConnectedByTCP = WP.DevPM.IsConnectedByTCP
                    WP.DevEPS.IsConnectedByUDP = WP.DevPM.IsConnectedByUDP
                    WP.DevEPS.TcpDev = WP.DevPM.TcpDev
                    WP.DevEPS.UdpDev = WP.DevPM.UdpDev
                    WP.DevEPS.ft3Dev = WP.DevPM.ft3Dev
                    WP.DevEPS.ft2Dev = WP.DevPM.ft2Dev
                    WP.DevEPS.Init = True
                Else
                    WP.DevEPS.LastDeviceDescr = Device_Descr
                    WP.DevEPS.Connect = True
                End If
            Else
                Dim Device_IP_OK As Boolean = False
                Dim Parts As String() = ComboBox_EPS_List.Text.Split(CType(".", Char()))
                If Parts.Length = 4 Then
                    Device_IP_OK = True
                    For i As Integer = 0 To 3
                        If IsNumeric(Parts(i)) Then
                            Dim NumValue As Integer = CInt(Parts(i))
                            If NumValue < 0 Or NumValue > 255 Then
                                Device_IP_OK = False
                            End If
                        Else
                            Device_IP_OK = False
                        End If
                    Next
                End If
                If Device_IP_OK Then
                    WP.DevEPS.LastDeviceIP = ComboBox_EPS_List.Text
                    ' A fixed description of "EPS" is stored for LAN connections.
                    WP.DevEPS.LastDeviceDescr = "EPS"
                    WP.DevEPS.ConnectLAN = True
                Else
                    MsgBox("Invalid device name:" & vbCr & Device_Descr)
                End If
            End If
        End If
    End Sub

    Private Sub Button_EPS_Connect_Click(sender As Object, e As EventArgs) Handles Button_EPS_Connect.Click
        EPS_Connect()
    End Sub

    ''' <summary>
    ''' This handler has no Handles clause and only forwards to PDL_Evaluate.
    ''' </summary>
    Private Sub Button_Extinction_PDL_Evaluate_Click(sender As Object, e As EventArgs)
        PDL_Evaluate()
    End Sub


    Private Sub Button_Extinction_PDL_Measurement_Click(sender As Object, e As EventArgs) Handles Button_Extinction_PDL_Measurement.Click

        ' Fixed ATE and step values are written to DevTest before the measurement flag is raised,
        ' and the controls are locked before it is raised.
        WP.DevTest.ExtinctionATE1 = 17
        WP.DevTest.ExtinctionATE2 = 19

        WP.DevTest.ExtinctionStep1 = 200
        WP.DevTest.ExtinctionStep2 = 50

        PanelControls.Enabled = False
        ToolStripMenuItem1.Enabled = False
        TabControl.Enabled = False

        WP.DevTest.MeasExtinction = True


    End Sub


    ''' <summary>
    ''' The table buttons are disabled before StopTable is raised. This handler does not enable them
    ''' again.
    ''' </summary>
    Private Sub Button_Table_Stop_Click(sender As Object, e As EventArgs) Handles Button_Table_Stop.Click
        Button_Mueller_DUT.Enabled = False
        Button_Mueller_REF.Enabled = False
        Button_Sweep_LU1000.Enabled = False
        ButtonCalDUTPDL.Enabled = False
        WP.DevTest.StopTable = True
    End Sub


End Class
