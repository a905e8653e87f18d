' Lets the user pick a configuration file and applies each setting in it to the form's controls
' and to the SOP reference values held in WP. Each line not starting with "#" is split on spaces
' into a key and a value. The key picks a Select Case branch. The value is first rewritten to use
' the current culture's decimal separator, so the numeric checks and conversions parse it. Numeric
' values are clamped to each control's Minimum/Maximum or item range before they are assigned.
' Lines are applied in file order, so a key that repeats takes its last value. The three SOP
' reference keys depend on that order.
Imports System.Net.Sockets
Imports System.IO
Imports System.Runtime.InteropServices
Imports System.Security.Cryptography
Imports MathNet.Numerics
Imports FTD2XX_NET
Imports System.Threading.Thread
Imports FTD3XX_NET
Imports System.Windows.Forms.DataVisualization.Charting
Imports System.Numerics
Imports System.Math

Partial Public Class Form1
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Does nothing if the dialog is cancelled. Otherwise it reads the whole file and handles it
    ''' line by line. Settings applied before a later line is reached stay applied, because nothing
    ''' is rolled back. Any change handlers wired to these controls run as each value is assigned,
    ''' in the order the keys appear in the file.
    ''' </summary>
    Private Sub LoadConfFromFile()
        Dim openFileDialog As New OpenFileDialog
        openFileDialog.CheckFileExists = True
        openFileDialog.CheckPathExists = True
        openFileDialog.AddExtension = True
        openFileDialog.Filter = "Text File (*.dat)|*.dat|All Files (*.*)|*.*"
        ' FilterIndex is 1-based, so 1 preselects the "*.dat" entry rather than "All Files".
        openFileDialog.FilterIndex = 1
        If openFileDialog.ShowDialog() = DialogResult.OK Then
            Dim configContent() As String
            ' ReadAllLines loads the whole file into memory at once. Line endings are stripped, so
            ' the last token on a line carries no trailing CR.
            configContent = IO.File.ReadAllLines(openFileDialog.FileName)
            For Each line In configContent
                ' Only a "#" in the very first column marks a comment. A line indented with a
                ' space before "#" is split and treated as a key line.
                If Not line.StartsWith("#") Then
                    ' Splitting on a single space means consecutive spaces produce empty fields.
                    ' "ATE  5" gives lineSplit(1) = "", which fails IsNumeric and is ignored.
                    ' Tokens after the second are dropped, so a value containing spaces keeps only
                    ' its first word.
                    Dim lineSplit() As String = Split(line, " ")
                    ' Blank lines and lines holding only a key split into fewer than two fields.
                    ' They are skipped silently and never reach the unknown-key message.
                    If lineSplit.Length >= 2 Then
                        ' Both "," and "." are mapped to the current culture's decimal separator,
                        ' so "1.5" and "1,5" both parse. Under a culture using ",", "1.5" becomes
                        ' "1,5" and CDec yields 1.5. A thousands separator is also rewritten:
                        ' under "." cultures "1,000.5" turns into "1.000.5", which fails IsNumeric
                        ' and is skipped. The replacement applies to text values too, such as
                        ' NonNormPowRef.
                        lineSplit(1) = Replace(lineSplit(1), ",", Globalization.CultureInfo.CurrentCulture.NumberFormat.NumberDecimalSeparator)
                        lineSplit(1) = Replace(lineSplit(1), ".", Globalization.CultureInfo.CurrentCulture.NumberFormat.NumberDecimalSeparator)
                        Select Case lineSplit(0)
                            Case "BandSel"
                                ' IsNumeric guards the conversion so that non-numeric text leaves
                                ' the control unchanged instead of throwing. CInt rounds
                                ' fractional input to even, so "2.5" selects index 2 and "3.5"
                                ' selects index 4.
                                If IsNumeric(lineSplit(1)) Then
                                    Dim targetIndex As Integer = CInt(lineSplit(1))
                                    ' Clamped to 0..Count-1 so SelectedIndex never receives an
                                    ' out-of-range value. With three items, 7 becomes Min(2, 7) =
                                    ' 2 and -4 becomes Max(0, -4) = 0. Unlike the HiSens_Mode
                                    ' group further down, -1 cannot survive here, so a valid file
                                    ' always leaves an item selected.
                                    targetIndex = Min(ComboBoxOptBand.Items.Count - 1, targetIndex)
                                    targetIndex = Max(0, targetIndex)
                                    ComboBoxOptBand.SelectedIndex = targetIndex
                                End If
                            Case "FreqSel"
                                If IsNumeric(lineSplit(1)) Then
                                    ' CDec parses with the current culture, which is why the
                                    ' separator was normalized above.
                                    Dim targetValue As Decimal = CDec(lineSplit(1))
                                    ' Clamping before assigning Value avoids the
                                    ' ArgumentOutOfRangeException that NumericUpDown raises for
                                    ' values outside its range. With Maximum 100, a file value of
                                    ' 250 is stored as 100. The same Min/Max pattern repeats for
                                    ' every NumericUpDown key below.
                                    targetValue = Min(NumBox_Frequency.Maximum, targetValue)
                                    targetValue = Max(NumBox_Frequency.Minimum, targetValue)
                                    NumBox_Frequency.Value = targetValue
                                End If
                            Case "ATE"
                                If IsNumeric(lineSplit(1)) Then
                                    Dim targetValue As Decimal = CDec(lineSplit(1))
                                    targetValue = Min(NumBox_ATE.Maximum, targetValue)
                                    targetValue = Max(NumBox_ATE.Minimum, targetValue)
                                    NumBox_ATE.Value = targetValue
                                End If
                            Case "Normalization"
                                If IsNumeric(lineSplit(1)) Then
                                    Dim targetIndex As Integer = CInt(lineSplit(1))
                                    targetIndex = Min(ComboBoxNormalization.Items.Count - 1, targetIndex)
                                    targetIndex = Max(0, targetIndex)
                                    ComboBoxNormalization.SelectedIndex = targetIndex
                                End If
                            Case "Data1Name"
                                ' Only the exact text "Power" selects item 0. Any other value,
                                ' including "power", selects item 1.
                                If lineSplit(1) = "Power" Then
                                    ComboBoxRecordStokesDOP.SelectedIndex = 0
                                Else
                                    ComboBoxRecordStokesDOP.SelectedIndex = 1
                                End If
                            Case "PowerLeftShift"
                                If IsNumeric(lineSplit(1)) Then
                                    Dim targetValue As Decimal = CDec(lineSplit(1))
                                    targetValue = Min(NumBox_PowerLeftShift.Maximum, targetValue)
                                    targetValue = Max(NumBox_PowerLeftShift.Minimum, targetValue)
                                    NumBox_PowerLeftShift.Value = targetValue
                                End If
                            Case "PowerLeftShiftAuto"
                                ' Only the exact text "True" checks the box. "true", "1" or "Yes"
                                ' all uncheck it, and the other boolean keys below follow the same
                                ' rule.
                                If lineSplit(1) = "True" Then
                                    CheckBoxAutoPowerLeftShift.Checked = True
                                Else
                                    CheckBoxAutoPowerLeftShift.Checked = False
                                End If
                            Case "ME"
                                If IsNumeric(lineSplit(1)) Then
                                    Dim targetValue As Decimal = CDec(lineSplit(1))
                                    targetValue = Min(Numbox_Memory_Exponent.Maximum, targetValue)
                                    targetValue = Max(Numbox_Memory_Exponent.Minimum, targetValue)
                                    Numbox_Memory_Exponent.Value = targetValue
                                End If
                            Case "Rec_Type"
                                ' "DUS" and "TRIG" select their radio buttons, and any other value
                                ' falls back to RadioButtonNormal. A misspelled value therefore
                                ' silently switches to normal recording.
                                If lineSplit(1) = "DUS" Then
                                    RadioButtonDUS.Checked = True
                                ElseIf lineSplit(1) = "TRIG" Then
                                    RadioButtonTriggeredGated.Checked = True
                                Else
                                    RadioButtonNormal.Checked = True
                                End If
                            Case "DUS_Threshold"
                                If IsNumeric(lineSplit(1)) Then
                                    Dim targetValue As Decimal = CDec(lineSplit(1))
                                    targetValue = Min(NumericUpDown_DUS_threshold.Maximum, targetValue)
                                    targetValue = Max(NumericUpDown_DUS_threshold.Minimum, targetValue)
                                    NumericUpDown_DUS_threshold.Value = targetValue
                                End If
                            Case "DUS_MinATE"
                                If IsNumeric(lineSplit(1)) Then
                                    Dim targetValue As Decimal = CDec(lineSplit(1))
                                    targetValue = Min(NumericUpDown_DUS_MinATE.Maximum, targetValue)
                                    targetValue = Max(NumericUpDown_DUS_MinATE.Minimum, targetValue)
                                    NumericUpDown_DUS_MinATE.Value = targetValue
                                End If
                            Case "HiSens_Mode"
                                If IsNumeric(lineSplit(1)) Then
                                    Dim targetValue As Integer = CInt(lineSplit(1))
                                    ' Unlike BandSel, this index may stay at -1 to clear the
                                    ' selection; other values are clamped to a valid item index.
                                    ' The same holds for S3_Orient, AutoAvg, LogFileDir,
                                    ' DataFileType, DataFileTimestamp, AutoSaveFiles and
                                    ' AutoSaveSubDir.
                                    targetValue = Max(-1, Min(ToolStripComboBoxHighSensitivityMode.Items.Count - 1, targetValue))
                                    ' With four items, the result is Max(-1, Min(3, x)). An x of 9
                                    ' becomes 3, -1 stays -1, and -5 becomes -1.
                                    ToolStripComboBoxHighSensitivityMode.SelectedIndex = targetValue
                                End If
                            Case "S3_Orient"
                                If IsNumeric(lineSplit(1)) Then
                                    Dim targetValue As Integer = CInt(lineSplit(1))
                                    targetValue = Max(-1, Min(ToolStripComboBoxS3Orientation.Items.Count - 1, targetValue))
                                    ToolStripComboBoxS3Orientation.SelectedIndex = targetValue
                                End If
                            Case "AutoAvg"
                                If IsNumeric(lineSplit(1)) Then
                                    Dim targetValue As Integer = CInt(lineSplit(1))
                                    targetValue = Max(-1, Min(ComboBoxAutoAveraging.Items.Count - 1, targetValue))
                                    ComboBoxAutoAveraging.SelectedIndex = targetValue
                                End If
                            Case "NonNormPowRef"
                                ' Assigned without validation. The text is only the first
                                ' space-delimited token, with any "," or "." already replaced by
                                ' the culture's decimal separator.
                                ToolStripPowerReference.Text = lineSplit(1)
                            Case "LogFileDir"
                                If IsNumeric(lineSplit(1)) Then
                                    Dim targetValue As Integer = CInt(lineSplit(1))
                                    targetValue = Max(-1, Min(ToolStripLogFileDirectory.Items.Count - 1, targetValue))
                                    ToolStripLogFileDirectory.SelectedIndex = targetValue
                                End If
                            Case "DataFileType"
                                If IsNumeric(lineSplit(1)) Then
                                    Dim targetValue As Integer = CInt(lineSplit(1))
                                    targetValue = Max(-1, Min(ComboBoxBinary.Items.Count - 1, targetValue))
                                    ComboBoxBinary.SelectedIndex = targetValue
                                End If
                            Case "DataFileTimestamp"
                                If IsNumeric(lineSplit(1)) Then
                                    Dim targetValue As Integer = CInt(lineSplit(1))
                                    targetValue = Max(-1, Min(ToolStripTimestamp.Items.Count - 1, targetValue))
                                    ToolStripTimestamp.SelectedIndex = targetValue
                                End If
                            Case "AutoSaveFiles"
                                If IsNumeric(lineSplit(1)) Then
                                    Dim targetValue As Integer = CInt(lineSplit(1))
                                    targetValue = Max(-1, Min(ComboBoxSaveIndexFile.Items.Count - 1, targetValue))
                                    ComboBoxSaveIndexFile.SelectedIndex = targetValue
                                End If
                            Case "AutoSaveSubDir"
                                If IsNumeric(lineSplit(1)) Then
                                    Dim targetValue As Integer = CInt(lineSplit(1))
                                    targetValue = Max(-1, Min(ToolStripComboBoxSubDirs.Items.Count - 1, targetValue))
                                    ToolStripComboBoxSubDirs.SelectedIndex = targetValue
                                End If
                            Case "PreTriggerSamples"
                                ' Matched as literal text, because "%" is untouched by the
                                ' separator replacement. Any value other than "50%" or "25%"
                                ' selects index 2.
                                If lineSplit(1) = "50%" Then
                                    ComboBoxPreTriggerDataRatio.SelectedIndex = 0
                                ElseIf lineSplit(1) = "25%" Then
                                    ComboBoxPreTriggerDataRatio.SelectedIndex = 1
                                Else
                                    ComboBoxPreTriggerDataRatio.SelectedIndex = 2
                                End If
                            Case "Int_SOP_Event"
                                ' "TRIG" maps to button 1, "GAT" to button 2, and anything else to
                                ' button 0. Int_POW_Event and Ext_BNC_Event below use the same
                                ' mapping on their own button sets.
                                If lineSplit(1) = "TRIG" Then
                                    RadioButtonIntGateTrig1.Checked = True
                                ElseIf lineSplit(1) = "GAT" Then
                                    RadioButtonIntGateTrig2.Checked = True
                                Else
                                    RadioButtonIntGateTrig0.Checked = True
                                End If
                            Case "Int_SOP_Event_Rising"
                                ' "True" checks the ActLow0 button, and every other value checks
                                ' ActLow1. The POW and BNC "_Rising" keys below map the same way.
                                If lineSplit(1) = "True" Then
                                    RadioButtonIntGateTrigActLow0.Checked = True
                                Else
                                    RadioButtonIntGateTrigActLow1.Checked = True
                                End If
                            Case "Int_POW_Event"
                                If lineSplit(1) = "TRIG" Then
                                    RadioButtonPowGateTrig1.Checked = True
                                ElseIf lineSplit(1) = "GAT" Then
                                    RadioButtonPowGateTrig2.Checked = True
                                Else
                                    RadioButtonPowGateTrig0.Checked = True
                                End If
                            Case "Int_POW_Event_Rising"
                                If lineSplit(1) = "True" Then
                                    RadioButtonPowGateTrigActLow0.Checked = True
                                Else
                                    RadioButtonPowGateTrigActLow1.Checked = True
                                End If
                            Case "Ext_BNC_Event"
                                If lineSplit(1) = "TRIG" Then
                                    RadioButtonExtGateTrig1.Checked = True
                                ElseIf lineSplit(1) = "GAT" Then
                                    RadioButtonExtGateTrig2.Checked = True
                                Else
                                    RadioButtonExtGateTrig0.Checked = True
                                End If
                            Case "Ext_BNC_Event_Rising"
                                If lineSplit(1) = "True" Then
                                    RadioButtonExtGateTrigActLow0.Checked = True
                                Else
                                    RadioButtonExtGateTrigActLow1.Checked = True
                                End If
                            ' The tau value and the exponent on the next key go into separate
                            ' controls. Each is clamped to its own control's range, independently
                            ' of the other.
                            Case "BNC_Delay"
                                If IsNumeric(lineSplit(1)) Then
                                    Dim targetValue As Decimal = CDec(lineSplit(1))
                                    targetValue = Min(NumBoxBNCDelayTau.Maximum, targetValue)
                                    targetValue = Max(NumBoxBNCDelayTau.Minimum, targetValue)
                                    NumBoxBNCDelayTau.Value = targetValue
                                End If
                            Case "BNC_DelayExp"
                                If IsNumeric(lineSplit(1)) Then
                                    Dim targetValue As Decimal = CDec(lineSplit(1))
                                    targetValue = Min(NumBoxBNCDelayClkExp.Maximum, targetValue)
                                    targetValue = Max(NumBoxBNCDelayClkExp.Minimum, targetValue)
                                    NumBoxBNCDelayClkExp.Value = targetValue
                                End If
                            Case "Retrigger"
                                If lineSplit(1) = "True" Then
                                    CheckBoxRetrigger.Checked = True
                                Else
                                    CheckBoxRetrigger.Checked = False
                                End If
                            Case "SphereGating"
                                If lineSplit(1) = "True" Then
                                    CheckBoxDispSubjToGating.Checked = True
                                Else
                                    CheckBoxDispSubjToGating.Checked = False
                                End If
                            Case "IntTriggerDelay"
                                If IsNumeric(lineSplit(1)) Then
                                    Dim targetValue As Decimal = CDec(lineSplit(1))
                                    targetValue = Min(NumBox_Reference_Tau.Maximum, targetValue)
                                    targetValue = Max(NumBox_Reference_Tau.Minimum, targetValue)
                                    NumBox_Reference_Tau.Value = targetValue
                                End If
                            Case "IntTriggerDelayExp"
                                If IsNumeric(lineSplit(1)) Then
                                    Dim targetValue As Decimal = CDec(lineSplit(1))
                                    targetValue = Min(NumBox_Reference_ClkExp.Maximum, targetValue)
                                    targetValue = Max(NumBox_Reference_ClkExp.Minimum, targetValue)
                                    NumBox_Reference_ClkExp.Value = targetValue
                                End If
                            Case "POWTriggerGradient"
                                ' "True" selects RadioButtonPowTrans and any other value selects
                                ' RadioButtonPowThresh. The deviation and threshold keys that
                                ' follow only set their number boxes and do not change which
                                ' button is checked.
                                If lineSplit(1) = "True" Then
                                    RadioButtonPowTrans.Checked = True
                                Else
                                    RadioButtonPowThresh.Checked = True
                                End If
                            Case "POWTriggerGradientDeviation"
                                If IsNumeric(lineSplit(1)) Then
                                    Dim targetValue As Decimal = CDec(lineSplit(1))
                                    targetValue = Min(NumericUpDown_PowTransFact.Maximum, targetValue)
                                    targetValue = Max(NumericUpDown_PowTransFact.Minimum, targetValue)
                                    NumericUpDown_PowTransFact.Value = targetValue
                                End If
                            Case "POWTriggerThreshold"
                                If IsNumeric(lineSplit(1)) Then
                                    Dim targetValue As Decimal = CDec(lineSplit(1))
                                    targetValue = Min(NumBox_PowThreshold.Maximum, targetValue)
                                    targetValue = Max(NumBox_PowThreshold.Minimum, targetValue)
                                    NumBox_PowThreshold.Value = targetValue
                                End If
                            Case "POWTriggerReference"
                                If IsNumeric(lineSplit(1)) Then
                                    Dim targetValue As Decimal = CDec(lineSplit(1))
                                    targetValue = Min(NumBox_PowTarget.Maximum, targetValue)
                                    targetValue = Max(NumBox_PowTarget.Minimum, targetValue)
                                    NumBox_PowTarget.Value = targetValue
                                End If
                            Case "SOPTriggerPowerThreshold"
                                If IsNumeric(lineSplit(1)) Then
                                    Dim targetValue As Decimal = CDec(lineSplit(1))
                                    targetValue = Min(PowerThreshForSOPTRig.Maximum, targetValue)
                                    targetValue = Max(PowerThreshForSOPTRig.Minimum, targetValue)
                                    PowerThreshForSOPTRig.Value = targetValue
                                End If
                            Case "SOPTriggerThreshold"
                                If IsNumeric(lineSplit(1)) Then
                                    Dim targetValue As Decimal = CDec(lineSplit(1))
                                    targetValue = Min(Numbox_SOPTrigger_Threshold.Maximum, targetValue)
                                    targetValue = Max(Numbox_SOPTrigger_Threshold.Minimum, targetValue)
                                    Numbox_SOPTrigger_Threshold.Value = targetValue
                                End If
                            Case "SOPTriggerExternal"
                                ' "True" checks the external-reference button, and anything else
                                ' checks the delayed-reference button. The three
                                ' SOPTriggerExternalS* keys below set the reference values
                                ' themselves.
                                If lineSplit(1) = "True" Then
                                    RadioButton_External_Reference.Checked = True
                                Else
                                    RadioButton_Delayed_Reference.Checked = True
                                End If

                            Case "SOPTriggerExternalS1"
                                If IsNumeric(lineSplit(1)) Then
                                    ' S1 and S2 only store into WP's reference array at indices 0
                                    ' and 1, with no range check and no UI update. The value is
                                    ' parsed as Decimal and then narrowed to Single.
                                    WP.PM_SOPTrigger_SOPReference(0) = Convert.ToSingle(CDec(lineSplit(1)))
                                End If
                            Case "SOPTriggerExternalS2"
                                If IsNumeric(lineSplit(1)) Then
                                    WP.PM_SOPTrigger_SOPReference(1) = Convert.ToSingle(CDec(lineSplit(1)))
                                End If
                            Case "SOPTriggerExternalS3"
                                If IsNumeric(lineSplit(1)) Then
                                    ' S3 is the only key that refreshes the label and sets the
                                    ' reference flag. S1 and S2 must therefore come before S3 in
                                    ' the file for the label to show them. If S3 is missing, S1
                                    ' and S2 are stored but this method neither displays them nor
                                    ' sets the flag.
                                    WP.PM_SOPTrigger_SOPReference(2) = Convert.ToSingle(CDec(lineSplit(1)))
                                    ' Format uses the current culture and two decimals. A
                                    ' reference of (0.7071, -0.7071, 0) displays as "[0.71; -0.71;
                                    ' 0.00]" under a culture using ".".
                                    Label_ReferenceSOP.Text = "[" & Format(WP.PM_SOPTrigger_SOPReference(0), "0.00") & "; " &
                                        Format(WP.PM_SOPTrigger_SOPReference(1), "0.00") & "; " &
                                        Format(WP.PM_SOPTrigger_SOPReference(2), "0.00") & "]"
                                    ' Set only after all three components have been written on
                                    ' this path. Any earlier S3 line in the same file sets it too,
                                    ' using whatever indices 0 and 1 held at that moment.
                                    WP.PM_SOPTrigger_SetReference = True
                                End If
                            Case "FactoryCalibration"
                                ' "True" selects factory calibration, and anything else selects
                                ' external calibration.
                                If lineSplit(1) = "True" Then
                                    RadioButtonFactoryCalibration.Checked = True
                                Else
                                    RadioButtonExtCalibration.Checked = True
                                End If
                            Case "MuellerMatrNrSOPs"
                                If IsNumeric(lineSplit(1)) Then
                                    Dim targetIndex As Integer = CInt(lineSplit(1))
                                    targetIndex = Min(ComboBoxIStates.Items.Count - 1, targetIndex)
                                    targetIndex = Max(0, targetIndex)
                                    ' Clamped to 0..Count-1 like BandSel, so a valid numeric value
                                    ' always leaves an item selected.
                                    ComboBoxIStates.SelectedIndex = targetIndex
                                End If
                            Case "MuellerMatrDwellTimeIndex"
                                If IsNumeric(lineSplit(1)) Then
                                    Dim targetIndex As Integer = CInt(lineSplit(1))
                                    targetIndex = Min(ComboBoxDwellTime.Items.Count - 1, targetIndex)
                                    targetIndex = Max(0, targetIndex)
                                    ' With five dwell-time items, a file value of 12 becomes 4 and
                                    ' -2 becomes 0.
                                    ComboBoxDwellTime.SelectedIndex = targetIndex
                                End If
                            Case Else
                                ' Shows the original line, not the separator-rewritten tokens. The
                                ' box is modal and shown once per unknown line, and loading
                                ' continues after it is dismissed, so each unrecognised key in a
                                ' file produces its own message.
                                MsgBox("unknown command: " & line)
                        End Select
                    End If
                End If
            Next

        End If
    End Sub

End Class
