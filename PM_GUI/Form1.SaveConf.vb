' Writes the form's GUI settings to a user-chosen .dat file as "key value" text lines grouped
' under "# " section headers, and handles controls that copy their values into fields of WP
' (optical band, fan and heater setpoints, PDL/DOP calibration flags). The PMD evaluation wrappers
' take windows of consecutive Mueller matrices from WP.DevTest, call MatrixAlgorithms.DGD_Evaluate
' on each, store whole-range totals and per-window lists, and then call DGD_ShowResult, which
' formats those totals into ResultForm. Several handlers check GUI_Initialize_Active first, so
' setting those controls during initialization does not push values into WP. Two nested holder
' classes, FileParams and DeviceParams, declare recording and connection state.
Imports System.Net.Sockets
Imports System.Net
Imports System.ComponentModel
Imports System.Runtime.InteropServices
Imports FTD3XXWU_NET
Imports FTD2XX_NET
Imports MathNet.Numerics.LinearAlgebra
Imports MathNet.Numerics
Imports RC_Devices
Imports System.IO


Partial Public Class Form1
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Asks for a target file, then builds the whole configuration as one string from the current
    ''' control states and writes it out in a single pass. A cancelled dialog leaves the disk
    ''' untouched. Any exception from opening or writing is reported in a message box rather than
    ''' thrown to the caller.
    ''' </summary>
    Private Sub SaveConfToFile()
        Dim SaveConfigurationFile As SaveFileDialog = New SaveFileDialog

        ' Lets the user type a new file name. An existing file is replaced, because the stream
        ' below is opened with FileMode.Create, which truncates it.
        SaveConfigurationFile.CheckFileExists = False
        SaveConfigurationFile.CheckPathExists = True
        SaveConfigurationFile.AddExtension = True
        SaveConfigurationFile.Filter = "Text File (*.dat)|*.dat|All Files (*.*)|*.*"
        SaveConfigurationFile.FilterIndex = 1

        If SaveConfigurationFile.ShowDialog() = System.Windows.Forms.DialogResult.OK Then
            Try
                Dim ConfigFile As FileStream = New FileStream(SaveConfigurationFile.FileName, FileMode.Create)
                Dim ConfigStreamWriter As BinaryWriter = New BinaryWriter(ConfigFile)

                Dim RegisterList As List(Of UInt16) = New List(Of UInt16)

                Dim OutStr As String

                'add all register numbers to RegisterList which are to be saved in the ini-file
                'Summary: SOP processor
                RegisterList.Add(&H201)
                RegisterList.Add(&H226)
                RegisterList.Add(&H22D)
                RegisterList.Add(&H22E)
                RegisterList.Add(&H230)
                RegisterList.Add(&H231)
                RegisterList.Add(&H232)
                RegisterList.Add(&H233)
                RegisterList.Add(&H234)
                RegisterList.Add(&H235)
                RegisterList.Add(&H236)
                RegisterList.Add(&H237)
                RegisterList.Add(&H238)
                RegisterList.Add(&H239)
                RegisterList.Add(&H23A)
                RegisterList.Add(&H23B)
                RegisterList.Add(&H23C)
                RegisterList.Add(&H23D)
                RegisterList.Add(&H23E)
                RegisterList.Add(&H23F)
                RegisterList.Add(&H240)
                RegisterList.Add(&H241)
                RegisterList.Add(&H242)
                RegisterList.Add(&H245)
                RegisterList.Add(&H248)
                RegisterList.Add(&H249)
                RegisterList.Add(&H24A)
                RegisterList.Add(&H24B)
                RegisterList.Add(RegPowTransFact)
                RegisterList.Add(RegPowTriggerThres)
                RegisterList.Add(RegPowTriggerRef)
                RegisterList.Add(&H256)
                RegisterList.Add(&H257)
                RegisterList.Add(&H258)
                RegisterList.Add(&H259)
                RegisterList.Add(&H25B)
                RegisterList.Add(&H25C)
                RegisterList.Add(&H260)
                RegisterList.Add(&H262)
                RegisterList.Add(&H263)
                RegisterList.Add(&H267)
                RegisterList.Add(&H26C)
                'Summary: SOP Power CalModule
                RegisterList.Add(&H2C4)
                RegisterList.Add(&H2C9)
                RegisterList.Add(&H2CA)
                RegisterList.Add(&H2CB)
                RegisterList.Add(&H2CC)
                'Summary: Temp Controll CalModule
                RegisterList.Add(&H2DC)
                RegisterList.Add(&H2E2)
                RegisterList.Add(&H2E3)
                RegisterList.Add(&H2EA)
                RegisterList.Add(&H2EB)
                RegisterList.Add(&H2EC)
                RegisterList.Add(&H2ED)
                RegisterList.Add(&H2EE)
                RegisterList.Add(&H3FF)

                'String representing configuration
                'input parameters
                OutStr = "# General: " & vbNewLine
                ' Each entry is a key, one space, the value and vbNewLine (CR LF). Combo boxes are
                ' stored as SelectedIndex, so an empty selection is written as -1.
                OutStr = OutStr & "BandSel " & ComboBoxOptBand.SelectedIndex.ToString & vbNewLine
                OutStr = OutStr & "FreqSel " & NumBox_Frequency.Value.ToString & vbNewLine
                OutStr = OutStr & "ATE " & NumBox_ATE.Value.ToString & vbNewLine
                OutStr = OutStr & "Normalization " & ComboBoxNormalization.SelectedIndex.ToString & vbNewLine
                'Memory controll
                OutStr = OutStr & "# Memory: " & vbNewLine
                OutStr = OutStr & "Data1Name "
                ' Index 0 writes "Power". Any other index, including -1 for no selection, writes
                ' "DOP".
                If ComboBoxRecordStokesDOP.SelectedIndex = 0 Then
                    OutStr = OutStr & "Power" & vbNewLine
                Else
                    OutStr = OutStr & "DOP" & vbNewLine
                End If
                OutStr = OutStr & "PowerLeftShift " & NumBox_PowerLeftShift.Value.ToString & vbNewLine
                ' Boolean.ToString writes the literal words "True" or "False".
                OutStr = OutStr & "PowerLeftShiftAuto " & CheckBoxAutoPowerLeftShift.Checked.ToString & vbNewLine
                OutStr = OutStr & "ME " & Numbox_Memory_Exponent.Value.ToString & vbNewLine
                OutStr = OutStr & "Rec_Type "
                ' Three-way choice: DUS or TRIG when their radio button is checked. MAN is written
                ' whenever neither of those two is checked.
                If RadioButtonDUS.Checked Then
                    OutStr = OutStr & "DUS" & vbNewLine
                ElseIf RadioButtonTriggeredGated.Checked Then
                    OutStr = OutStr & "TRIG" & vbNewLine
                Else
                    OutStr = OutStr & "MAN" & vbNewLine
                End If
                OutStr = OutStr & "DUS_Threshold " & NumericUpDown_DUS_threshold.Value.ToString & vbNewLine
                OutStr = OutStr & "DUS_MinATE " & NumericUpDown_DUS_MinATE.Value.ToString & vbNewLine

                'tool strip settings
                OutStr = OutStr & "# ToolStrip Settings: " & vbNewLine
                OutStr = OutStr & "HiSens_Mode " & ToolStripComboBoxHighSensitivityMode.SelectedIndex.ToString & vbNewLine
                OutStr = OutStr & "S3_Orient " & ToolStripComboBoxS3Orientation.SelectedIndex.ToString & vbNewLine
                OutStr = OutStr & "AutoAvg " & ComboBoxAutoAveraging.SelectedIndex.ToString & vbNewLine
                ' Free text from the tool strip is copied verbatim, not as an index, so the value
                ' is whatever the user typed.
                OutStr = OutStr & "NonNormPowRef " & ToolStripPowerReference.Text & vbNewLine
                OutStr = OutStr & "LogFileDir " & ToolStripLogFileDirectory.SelectedIndex.ToString & vbNewLine
                OutStr = OutStr & "DataFileType " & ComboBoxBinary.SelectedIndex.ToString & vbNewLine
                OutStr = OutStr & "DataFileTimestamp " & ToolStripTimestamp.SelectedIndex.ToString & vbNewLine
                OutStr = OutStr & "AutoSaveFiles " & ComboBoxSaveIndexFile.SelectedIndex.ToString & vbNewLine
                OutStr = OutStr & "AutoSaveSubDir " & ToolStripComboBoxSubDirs.SelectedIndex.ToString & vbNewLine
                OutStr = OutStr & "PreTriggerSamples "
                ' Index 0 maps to 50% and index 1 to 25%. Any other index, including 2 or -1 when
                ' nothing is selected, falls through to 12.5%.
                If ComboBoxPreTriggerDataRatio.SelectedIndex = 0 Then
                    OutStr = OutStr & "50%" & vbNewLine
                ElseIf ComboBoxPreTriggerDataRatio.SelectedIndex = 1 Then
                    OutStr = OutStr & "25%" & vbNewLine
                Else
                    OutStr = OutStr & "12.5%" & vbNewLine
                End If

                'Triggering/Gating
                OutStr = OutStr & "# Triggering/Gating: " & vbNewLine
                OutStr = OutStr & "Int_SOP_Event "
                ' Same TRIG / GAT / DIS pattern as for the POW and BNC events below: the first
                ' button gives TRIG, the second gives GAT, and anything else gives DIS.
                If RadioButtonIntGateTrig1.Checked Then
                    OutStr = OutStr & "TRIG" & vbNewLine
                ElseIf RadioButtonIntGateTrig2.Checked Then
                    OutStr = OutStr & "GAT" & vbNewLine
                Else
                    OutStr = OutStr & "DIS" & vbNewLine
                End If
                ' The _Rising keys store the Checked state of the matching ...ActLow0 radio
                ' button. Code that reads the file back must interpret the value in that sense.
                OutStr = OutStr & "Int_SOP_Event_Rising " & RadioButtonIntGateTrigActLow0.Checked.ToString & vbNewLine
                OutStr = OutStr & "Int_POW_Event "
                If RadioButtonPowGateTrig1.Checked Then
                    OutStr = OutStr & "TRIG" & vbNewLine
                ElseIf RadioButtonPowGateTrig2.Checked Then
                    OutStr = OutStr & "GAT" & vbNewLine
                Else
                    OutStr = OutStr & "DIS" & vbNewLine
                End If
                OutStr = OutStr & "Int_POW_Event_Rising " & RadioButtonPowGateTrigActLow0.Checked.ToString & vbNewLine
                OutStr = OutStr & "Ext_BNC_Event "
                If RadioButtonExtGateTrig1.Checked Then
                    OutStr = OutStr & "TRIG" & vbNewLine
                ElseIf RadioButtonExtGateTrig2.Checked Then
                    OutStr = OutStr & "GAT" & vbNewLine
                Else
                    OutStr = OutStr & "DIS" & vbNewLine
                End If
                OutStr = OutStr & "Ext_BNC_Event_Rising " & RadioButtonExtGateTrigActLow0.Checked.ToString & vbNewLine
                OutStr = OutStr & "BNC_Delay " & NumBoxBNCDelayTau.Value.ToString & vbNewLine
                OutStr = OutStr & "BNC_DelayExp " & NumBoxBNCDelayClkExp.Value.ToString & vbNewLine
                OutStr = OutStr & "Retrigger " & CheckBoxRetrigger.Checked.ToString & vbNewLine
                OutStr = OutStr & "SphereGating " & CheckBoxDispSubjToGating.Checked.ToString & vbNewLine
                OutStr = OutStr & "IntTriggerDelay " & NumBox_Reference_Tau.Value.ToString & vbNewLine
                OutStr = OutStr & "IntTriggerDelayExp " & NumBox_Reference_ClkExp.Value.ToString & vbNewLine
                OutStr = OutStr & "POWTriggerGradient " & RadioButtonPowTrans.Checked.ToString & vbNewLine
                OutStr = OutStr & "POWTriggerGradientDeviation " & NumericUpDown_PowTransFact.Value.ToString & vbNewLine
                OutStr = OutStr & "POWTriggerThreshold " & NumBox_PowThreshold.Value.ToString & vbNewLine
                OutStr = OutStr & "POWTriggerReference " & NumBox_PowTarget.Value.ToString & vbNewLine
                OutStr = OutStr & "SOPTriggerPowerThreshold " & PowerThreshForSOPTRig.Value.ToString & vbNewLine
                OutStr = OutStr & "SOPTriggerThreshold " & Numbox_SOPTrigger_Threshold.Value.ToString & vbNewLine
                OutStr = OutStr & "SOPTriggerExternal " & RadioButton_External_Reference.Checked.ToString & vbNewLine
                ' The three components at indices 0, 1 and 2 of WP.PM_SOPTrigger_SOPReference are
                ' written as separate keys S1, S2 and S3.
                OutStr = OutStr & "SOPTriggerExternalS1 " & WP.PM_SOPTrigger_SOPReference(0).ToString & vbNewLine
                OutStr = OutStr & "SOPTriggerExternalS2 " & WP.PM_SOPTrigger_SOPReference(1).ToString & vbNewLine
                OutStr = OutStr & "SOPTriggerExternalS3 " & WP.PM_SOPTrigger_SOPReference(2).ToString & vbNewLine

                'test functions
                OutStr = OutStr & "# Calibration: " & vbNewLine
                OutStr = OutStr & "FactoryCalibration " & RadioButtonFactoryCalibration.Checked.ToString & vbNewLine
                OutStr = OutStr & "# Device Test: " & vbNewLine
                OutStr = OutStr & "MuellerMatrNrSOPs " & ComboBoxIStates.SelectedIndex.ToString & vbNewLine
                OutStr = OutStr & "MuellerMatrDwellTimeIndex " & ComboBoxDwellTime.SelectedIndex.ToString & vbNewLine

                'Store in File
                For i = 0 To OutStr.Length - 1
                    ConfigStreamWriter.Write(OutStr(i))
                Next

                ConfigFile.Close()
                ConfigStreamWriter.Close()

            Catch ex As Exception
                ' Chr(13) puts the exception message on its own line in the box.
                MsgBox("Error while saving configuration to file:" & Chr(13) & ex.Message)
            End Try
        End If

    End Sub


    ''' <summary>
    ''' Only raises the Refresh flag on WP.DevPM. The handler itself performs no device I/O.
    ''' </summary>
    Private Sub Button_PM_Refresh_Click(sender As System.Object, e As System.EventArgs) Handles Button_PM_Refresh.Click
        WP.DevPM.Refresh = True
    End Sub

    Private Sub ComboBoxOptBand_SelectedIndexChanged(sender As System.Object, e As System.EventArgs) Handles ComboBoxOptBand.SelectedIndexChanged
        If (GUI_Initialize_Active = False) Then
            ' The band index is forwarded only while a connection exists over one of USB2, USB3,
            ' TCP or UDP. Otherwise the combo box changes without effect on WP.
            If (WP.DevPM.IsConnectedByUSB2 = True Or WP.DevPM.IsConnectedByUSB3 = True Or WP.DevPM.IsConnectedByTCP = True Or WP.DevPM.IsConnectedByUDP = True) Then
                ' CUShort of SelectedIndex throws OverflowException for -1, so this line expects a
                ' real selection.
                WP.GUI_BandSel = CUShort(ComboBoxOptBand.SelectedIndex)
            End If
        End If
    End Sub

    Private Sub CalibratePDLToolStripMenuItem_Click(sender As System.Object, e As System.EventArgs)
        PDL_Calibration_Form.Show()
    End Sub
    ''' <summary>
    ''' Resets the DUT calibration and both PDL/DEP correction matrices to the 4x4 identity.
    ''' Multiplying a Mueller matrix by the identity leaves it unchanged, so measurements taken
    ''' afterwards carry no DUT correction.
    ''' </summary>
    Public Sub ClearDUTPDLCal()
        'clear current DUT calibration (to measure current calibration)
        WP.DevTest.CalDUTDUT1 = MathNet.Numerics.LinearAlgebra.Double.DenseMatrix.OfArray(New Double(,) {{1, 0, 0, 0}, {0, 1, 0, 0}, {0, 0, 1, 0}, {0, 0, 0, 1}})
        WP.DevTest.CalPDL_PDLDkopp = MathNet.Numerics.LinearAlgebra.Double.DenseMatrix.OfArray(New Double(,) {{1, 0, 0, 0}, {0, 1, 0, 0}, {0, 0, 1, 0}, {0, 0, 0, 1}})
        WP.DevTest.CalPDL_DEPkopp = MathNet.Numerics.LinearAlgebra.Double.DenseMatrix.OfArray(New Double(,) {{1, 0, 0, 0}, {0, 1, 0, 0}, {0, 0, 1, 0}, {0, 0, 0, 1}})
    End Sub
    Private Sub ButtonClearDUTPDL_Click(sender As System.Object, e As System.EventArgs) Handles ButtonClearDUTPDL.Click
        ClearDUTPDLCal()
    End Sub

    Private Sub CheckBoxCalDOP_CheckedChanged(sender As System.Object, e As System.EventArgs) Handles CheckBoxCalDOP.CheckedChanged
        UpdateCalCheckBoxes()
    End Sub

    Private Sub CheckBoxCalPDL_CheckedChanged(sender As System.Object, e As System.EventArgs) Handles CheckBoxCalPDL.CheckedChanged
        UpdateCalCheckBoxes()
    End Sub

    ''' <summary>
    ''' Shared by both calibration checkboxes. Keeps the calibration start buttons usable only when
    ''' at least one of DOP or PDL calibration is selected.
    ''' </summary>
    Private Sub UpdateCalCheckBoxes()
        'checkbox event: disable buttons to start calibration, if all unchecked
        If (CheckBoxCalDOP.Checked = False And CheckBoxCalPDL.Checked = False) Then
            ButtonCalInputPDL.Enabled = False
            ButtonCalDUTPDL.Enabled = False
        Else
            ButtonCalInputPDL.Enabled = True
            ' Even with a box checked, the DUT button stays disabled unless Button_Mueller_DUT is
            ' enabled, so it mirrors that button's state.
            ButtonCalDUTPDL.Enabled = Button_Mueller_DUT.Enabled
        End If
    End Sub

    ''' <summary>
    ''' Starts an input-side calibration: CalPDL is True and CalPDL_isDUT is False, with the PDL and
    ''' DOP parts chosen by the checkboxes. The message box blocks until acknowledged, so the flags
    ''' are set only after the user confirms.
    ''' </summary>
    Private Sub ButtonCalInputPDL_Click(sender As System.Object, e As System.EventArgs) Handles ButtonCalInputPDL.Click
        MsgBox("Move input fiber at input for 15 seconds," & Chr(13) & "covering as much of the Poincaré sphere as possible.")

        WP.DevTest.CalPDL = True
        WP.DevTest.CalPDL_isDUT = False
        WP.DevTest.CalPDL_PDL = CheckBoxCalPDL.Checked
        WP.DevTest.CalPDL_DOP = CheckBoxCalDOP.Checked

        ' Locks the main controls, menu item and tabs while calibration runs. Nothing in this
        ' handler re-enables them.
        PanelControls.Enabled = False
        ToolStripMenuItem1.Enabled = False
        TabControl.Enabled = False


    End Sub

    ''' <summary>
    ''' DUT-side counterpart of the input calibration: CalPDL is False and CalPDL_isDUT is True.
    ''' Unlike the input calibration, no prompt is shown before the flags are set.
    ''' </summary>
    Private Sub ButtonCalDUTPDL_Click(sender As System.Object, e As System.EventArgs) Handles ButtonCalDUTPDL.Click
        WP.DevTest.CalPDL = False
        WP.DevTest.CalPDL_isDUT = True
        WP.DevTest.CalPDL_PDL = CheckBoxCalPDL.Checked
        WP.DevTest.CalPDL_DOP = CheckBoxCalDOP.Checked

        PanelControls.Enabled = False
        ToolStripMenuItem1.Enabled = False
        TabControl.Enabled = False


    End Sub

    Private Sub ButtonSaveToFile_Click(sender As System.Object, e As System.EventArgs) Handles ButtonSaveToFile.Click
        PDL_Calibration_Form.SavePDLCalibration()
    End Sub

    Private Sub NumericFanSetpoint_ValueChanged(sender As System.Object, e As System.EventArgs) Handles NumericFanSetpoint.ValueChanged
        SetFanSetpoint()
    End Sub

    Private Sub NumericFanHysteresis_ValueChanged(sender As System.Object, e As System.EventArgs) Handles NumericFanHysteresis.ValueChanged
        SetFanSetpoint()
    End Sub

    ''' <summary>
    ''' Packs hysteresis and setpoint into one 16-bit word. Hysteresis is scaled by &amp;H2000
    ''' (8192) and the setpoint is shifted left by 4 (×16). Example: hysteresis 1 and setpoint 40
    ''' give 8192 + 640 = 8832 (&amp;H2280). A setpoint below 512 stays under bit 13 (511 &lt;&lt; 4
    ''' = 8176).
    ''' </summary>
    Private Sub SetFanSetpoint()
        ' Skipped during initialization and while NumericFanHysteresis_BlockEvents is set, so
        ' programmatic updates of either box do not send partial values.
        If GUI_Initialize_Active = False And NumericFanHysteresis_BlockEvents = False Then
            ' Hysteresis goes through Double, so fractional steps scale too (0.5 gives 4096).
            ' CUShort rounds the sum and throws OverflowException above 65535, which is not caught
            ' here.
            WP.GUI_FanSetpoint = CUShort(Convert.ToDouble(NumericFanHysteresis.Value) * &H2000 + (Convert.ToInt32(NumericFanSetpoint.Value) << 4))
        End If
    End Sub

    Private Sub NumericHeatSetpoint_ValueChanged(sender As System.Object, e As System.EventArgs) Handles NumericHeatSetpoint.ValueChanged
        If GUI_Initialize_Active = False Then
            ' Setpoint shifted left by 4, e.g. 25 becomes 400 (&H190). CUShort throws if the
            ' shifted value exceeds 65535.
            WP.GUI_HeatSetpoint = CUShort(Convert.ToInt32(NumericHeatSetpoint.Value) << 4)
        End If
    End Sub

    Private Sub CheckBoxHeatEnable_CheckedChanged(sender As System.Object, e As System.EventArgs) Handles CheckBoxHeatEnable.CheckedChanged
        If GUI_Initialize_Active = False Then
            If CheckBoxHeatEnable.Checked Then
                ' Checked writes the fixed word &HE7E2 and unchecked writes 0. Like the setpoint
                ' handlers, nothing is sent during initialization.
                WP.GUI_HeatEnable = &HE7E2
            Else
                WP.GUI_HeatEnable = 0
            End If
        End If
    End Sub

    ''' <summary>
    ''' Mirrors the checkbox into WP.DevTest.SetNormAfterRefMeas. There is no GUI_Initialize_Active
    ''' check here, so the flag follows the box during initialization as well.
    ''' </summary>
    Private Sub CheckBoxSetNormAfterRefMeas_CheckedChanged(sender As System.Object, e As System.EventArgs) Handles CheckBoxSetNormAfterRefMeas.CheckedChanged
        If (CheckBoxSetNormAfterRefMeas.Checked) Then
            WP.DevTest.SetNormAfterRefMeas = True
        Else
            WP.DevTest.SetNormAfterRefMeas = False
        End If
    End Sub

    ''' <summary>
    ''' Loads a PDL calibration from a text file, with *.m offered first in the filter. Each line is
    ''' passed to PDL_Calibration_Form.Text2PDLCal for parsing.
    ''' </summary>
    Private Sub ButtonLoadFromFile_Click(sender As System.Object, e As System.EventArgs) Handles ButtonLoadFromFile.Click
        Dim OpenFileDlg As OpenFileDialog = New OpenFileDialog
        OpenFileDlg.CheckFileExists = False
        OpenFileDlg.CheckPathExists = True
        OpenFileDlg.AddExtension = True
        OpenFileDlg.Filter = "Text File (*.m)|*.m|All Files (*.*)|*.*"
        OpenFileDlg.FilterIndex = 1

        If OpenFileDlg.ShowDialog() = System.Windows.Forms.DialogResult.OK Then
            Try
                Dim Text_array() As String
                ' Because CheckFileExists is False, a typed name that does not exist reaches
                ' ReadAllLines. The resulting FileNotFoundException is caught below and shown.
                Text_array = System.IO.File.ReadAllLines(OpenFileDlg.FileName)
                PDL_Calibration_Form.Text2PDLCal(Text_array)
                ' Set only when reading and parsing both returned without an exception, since a
                ' throw jumps straight to the Catch.
                WP.DevTest.PDL0korr2Usercal = True
            Catch ex As Exception
                MsgBox("Error while parsing data from file:" & Chr(13) & ex.Message)       'Not line-feed Chr(10)
            End Try
        End If
    End Sub


    ''' <summary>
    ''' Evaluates PMD on WP.DevTest.mMuellerList as it stands. First it computes one result over the
    ''' whole list into the _total fields. If LimitRange is set, it then computes per-window results
    ''' into the mDGD, mPSP, mPMDvec and mhigher_order_PMD lists. Finally it shows everything
    ''' through DGD_ShowResult.
    ''' </summary>
    Public Sub DGD_Evaluate_Wrapper_DLL()
        'function is called when pressing the button "Evaluate PMD"
        'evaluate PMD directly here
        'put result in textbox
        Dim DGD As Double = Nothing
        Dim PSP As New MathNet.Numerics.LinearAlgebra.Double.DenseVector(3)
        Dim PMDvec As New MathNet.Numerics.LinearAlgebra.Double.DenseVector(3)
        Dim higher_order_PMD As Double = Nothing
        Dim DeltaF As Double
        Dim Start_Value As Integer = 1
        ' With Datapoints equal to the list count, the first loop's window for i = 0 spans indices
        ' 0 to Count-1. After one evaluation it exits through Exit For.
        Dim Datapoints As Integer = WP.DevTest.mMuellerList.Count
        Dim Interval As Integer = 1

        ' Only the per-window lists are cleared. The _total fields keep their previous values
        ' until the first loop overwrites them.
        WP.DevTest.mDGD.Clear()
        WP.DevTest.mPSP.Clear()
        WP.DevTest.mPMDvec.Clear()
        WP.DevTest.mhigher_order_PMD.Clear()

        'calculate DGD over total range (first value)
        For i = Start_Value - 1 To WP.DevTest.mMuellerList.Count - 1 Step Datapoints - 1
            Dim MuellerSubMatrx As New List(Of MathNet.Numerics.LinearAlgebra.Double.DenseMatrix)
            MuellerSubMatrx.Clear()
            Dim MMrrEnd As Integer
            Dim ExtraResult As Double
            MMrrEnd = i + Datapoints - 1 '= end index of first set
            ' The MMrrEnd >= i test handles an empty list. With Count 0 the step is -1 and MMrrEnd
            ' is -1 for i = 0, then -2 for i = -1. Both fail the test, so nothing is evaluated and
            ' the old totals remain.
            If MMrrEnd < WP.DevTest.mMuellerList.Count AndAlso MMrrEnd >= i Then
                For j = i To MMrrEnd
                    MuellerSubMatrx.Add(WP.DevTest.mMuellerList(j))
                Next
                ' Frequency span between the last and first point of the window, multiplied by
                ' 1e12 before being handed to DGD_Evaluate.
                DeltaF = (WP.DevTest.mFreqList(MMrrEnd) - WP.DevTest.mFreqList(i)) * 1.0E+12
                MatrixAlgorithms.DGD_Evaluate(MuellerSubMatrx, DeltaF, DGD, PSP, PMDvec, higher_order_PMD, ExtraResult)         'new version - DLL
                ' Results left in DGD, PSP, PMDvec and higher_order_PMD after the call become the
                ' whole-range totals read by DGD_ShowResult.
                WP.DevTest.mDGD_total = DGD
                WP.DevTest.mPSP_total = PSP
                WP.DevTest.mPMDvec_total = PMDvec
                WP.DevTest.mhigher_order_PMD_total = higher_order_PMD
                Exit For
            End If

        Next


        ' Segmented evaluation. Eval.Start is 1-based, so it is shifted by 1. Windows are
        ' Eval.Channels points long.
        If WP.DevTest.Eval.LimitRange Then
            Dim LimRangeStart As Integer = WP.DevTest.Eval.Start  'indicates range start
            Datapoints = WP.DevTest.Eval.Channels
            ' Eval.Values caps how many segments are computed. Zero or negative falls back to the
            ' list count, which no segment count can exceed.
            If WP.DevTest.Eval.Values > 0 Then
                Interval = WP.DevTest.Eval.Values
            Else
                Interval = WP.DevTest.mMuellerList.Count
            End If


            ' Windows advance by Channels-1, so neighbours share their boundary point. Example:
            ' Start 1, Channels 5, Count 13 gives windows 0-4, 4-8 and 8-12. The next start, 12,
            ' would end at 16 and is skipped.
            For i = LimRangeStart - 1 To WP.DevTest.mMuellerList.Count - 1 Step Datapoints - 1
                Dim MuellerSubMatrx As New List(Of MathNet.Numerics.LinearAlgebra.Double.DenseMatrix)
                MuellerSubMatrx.Clear()
                Dim MMrrEnd As Integer
                Dim ExtraResult As Double
                MMrrEnd = i + Datapoints - 1 '= end index of first set
                If MMrrEnd < WP.DevTest.mMuellerList.Count Then
                    For j = i To MMrrEnd
                        MuellerSubMatrx.Add(WP.DevTest.mMuellerList(j))
                    Next
                    DeltaF = (WP.DevTest.mFreqList(MMrrEnd) - WP.DevTest.mFreqList(i)) * 1.0E+12
                    MatrixAlgorithms.DGD_Evaluate(MuellerSubMatrx, DeltaF, DGD, PSP, PMDvec, higher_order_PMD, ExtraResult)         'new version - DLL
                    WP.DevTest.mDGD.Add(DGD)
                    WP.DevTest.mPSP.Add(PSP)
                    WP.DevTest.mPMDvec.Add(PMDvec)
                    WP.DevTest.mhigher_order_PMD.Add(higher_order_PMD)
                    ' Stops as soon as the requested number of segments has been collected.
                    If WP.DevTest.mDGD.Count = Interval Then
                        Exit For
                    End If
                End If
            Next

        End If
        ' Setting TopMost and clearing it again brings SweepLU1000 to the front without keeping it
        ' pinned above other windows.
        SweepLU1000.TopMost = True
        SweepLU1000.TopMost = False
        DGD_ShowResult()
    End Sub

    ''' <summary>
    ''' Same evaluation as DGD_Evaluate_Wrapper_DLL, except MatrixAlgorithms.MuellerKorrByRef is
    ''' called first with the Mueller list and mMuellerJonesRefList.
    ''' </summary>
    Public Sub DGD_Evaluate_Wrapper()
        'function is called when pressing the button "Evaluate PMD"
        'evaluate PMD directly here
        'put result in textbox
        Dim DGD As Double = Nothing
        Dim PSP As New MathNet.Numerics.LinearAlgebra.Double.DenseVector(3)
        Dim PMDvec As New MathNet.Numerics.LinearAlgebra.Double.DenseVector(3)
        Dim higher_order_PMD As Double = Nothing
        Dim DeltaF As Double
        Dim Start_Value As Integer = 1
        Dim Datapoints As Integer = WP.DevTest.mMuellerList.Count
        Dim Interval As Integer = 1

        ' Runs before any window is taken, so both the total and the segment evaluations below
        ' read mMuellerList as it is after this call.
        MatrixAlgorithms.MuellerKorrByRef(WP.DevTest.mMuellerList, WP.DevTest.mMuellerJonesRefList)

        WP.DevTest.mDGD.Clear()
        WP.DevTest.mPSP.Clear()
        WP.DevTest.mPMDvec.Clear()
        WP.DevTest.mhigher_order_PMD.Clear()

        'calculate DGD over total range (first value)
        For i = Start_Value - 1 To WP.DevTest.mMuellerList.Count - 1 Step Datapoints - 1
            Dim MuellerSubMatrx As New List(Of MathNet.Numerics.LinearAlgebra.Double.DenseMatrix)
            MuellerSubMatrx.Clear()
            Dim MMrrEnd As Integer
            Dim ExtraResult As Double
            MMrrEnd = i + Datapoints - 1 '= end index of first set
            If MMrrEnd < WP.DevTest.mMuellerList.Count AndAlso MMrrEnd >= i Then
                For j = i To MMrrEnd
                    MuellerSubMatrx.Add(WP.DevTest.mMuellerList(j))
                Next
                DeltaF = (WP.DevTest.mFreqList(MMrrEnd) - WP.DevTest.mFreqList(i)) * 1.0E+12
                MatrixAlgorithms.DGD_Evaluate(MuellerSubMatrx, DeltaF, DGD, PSP, PMDvec, higher_order_PMD, ExtraResult)         'new version - DLL
                WP.DevTest.mDGD_total = DGD
                WP.DevTest.mPSP_total = PSP
                WP.DevTest.mPMDvec_total = PMDvec
                WP.DevTest.mhigher_order_PMD_total = higher_order_PMD
                Exit For
            End If

        Next


        If WP.DevTest.Eval.LimitRange Then
            Dim LimRangeStart As Integer = WP.DevTest.Eval.Start  'indicates range start
            Datapoints = WP.DevTest.Eval.Channels
            If WP.DevTest.Eval.Values > 0 Then
                Interval = WP.DevTest.Eval.Values
            Else
                Interval = WP.DevTest.mMuellerList.Count
            End If


            ' Windowing is identical to the DLL wrapper: Channels points per window, a stride of
            ' Channels-1, and a stop at Interval segments.
            For i = LimRangeStart - 1 To WP.DevTest.mMuellerList.Count - 1 Step Datapoints - 1
                Dim MuellerSubMatrx As New List(Of MathNet.Numerics.LinearAlgebra.Double.DenseMatrix)
                MuellerSubMatrx.Clear()
                Dim MMrrEnd As Integer
                Dim ExtraResult As Double
                MMrrEnd = i + Datapoints - 1 '= end index of first set
                If MMrrEnd < WP.DevTest.mMuellerList.Count Then
                    For j = i To MMrrEnd
                        MuellerSubMatrx.Add(WP.DevTest.mMuellerList(j))
                    Next
                    DeltaF = (WP.DevTest.mFreqList(MMrrEnd) - WP.DevTest.mFreqList(i)) * 1.0E+12
                    MatrixAlgorithms.DGD_Evaluate(MuellerSubMatrx, DeltaF, DGD, PSP, PMDvec, higher_order_PMD, ExtraResult)         'new version - DLL
                    WP.DevTest.mDGD.Add(DGD)
                    WP.DevTest.mPSP.Add(PSP)
                    WP.DevTest.mPMDvec.Add(PMDvec)
                    WP.DevTest.mhigher_order_PMD.Add(higher_order_PMD)
                    If WP.DevTest.mDGD.Count = Interval Then
                        Exit For
                    End If
                End If
            Next

        End If
        ' Brings SweepLU1000 forward once, then releases TopMost so it behaves as a normal window.
        SweepLU1000.TopMost = True
        SweepLU1000.TopMost = False
        DGD_ShowResult()
    End Sub

    ''' <summary>
    ''' Formats the whole-range totals as labelled lines separated by vbCr. When LimitRange is set,
    ''' it adds the segment text from DGD_segmentdata2text and shows the result in ResultForm.
    ''' </summary>
    Public Sub DGD_ShowResult()
        Dim DGD_Rest As String = ""
        ' Format "e5" gives five decimals in exponent form, e.g. 1.23450e-012. PSP components use
        ' fixed "0.0000" because they are printed without units.
        DGD_Rest += vbCr + "DGD [s]:          " + WP.DevTest.mDGD_total.ToString("e5")
        DGD_Rest += vbCr + "PSP:              " + WP.DevTest.mPSP_total(0).ToString("0.0000")
        DGD_Rest += vbCr + " (output-         " + WP.DevTest.mPSP_total(1).ToString("0.0000")
        DGD_Rest += vbCr + "  referred)       " + WP.DevTest.mPSP_total(2).ToString("0.0000")
        DGD_Rest += vbCr + "PMD vector [s]:   " + WP.DevTest.mPMDvec_total(0).ToString("e5")
        DGD_Rest += vbCr + " (output-         " + WP.DevTest.mPMDvec_total(1).ToString("e5")
        DGD_Rest += vbCr + "  referred)       " + WP.DevTest.mPMDvec_total(2).ToString("e5")
        DGD_Rest += vbCr + "Higher-order PMD: " + WP.DevTest.mhigher_order_PMD_total.ToString("e5")

        ' Turns culture-specific decimal commas into periods, e.g. "1,23450e-012" becomes
        ' "1.23450e-012". The labels contain no commas, so only numbers change. The segment text
        ' is appended afterwards and is not converted by this line.
        DGD_Rest = DGD_Rest.Replace(",", ".")
        If WP.DevTest.Eval.LimitRange Then
            DGD_Rest += vbCr + vbCr + DGD_segmentdata2text()
        End If

        'Display data in results box
        ResultForm.RichTextBox1.Text = DGD_Rest
        ResultForm.Show()
        ' Same TopMost toggle: brings the result window to the front once without pinning it.
        ResultForm.TopMost = True
        ResultForm.TopMost = False

    End Sub

    ''' <summary>
    ''' Plain field holder for one recording's settings and sample buffers. It has no methods, and
    ''' callers read and write the fields directly.
    ''' </summary>
    Public Class FileParams
        ''' <summary>
        ''' The two values match the 0/1 encoding described for Data1PowerDOP.
        ''' </summary>
        Public Enum Rec_Mode As Byte
            noDOP_Power = 0
            DOP = 1
        End Enum
        Public MemoryExponent As Integer
        Public Data1PowerDOP As Byte            ' Contains 0 for power and 1 for stokesparameter DOP
        Public PowerLeftShift As Integer
        Public ATE As Integer
        Public Headerlength As Integer
        Public SamplingPeriod As Integer
        Public StoredSamples As Integer
        Public WithTimestamps As Byte
        Public IsBinary As Boolean
        Public TimeStamp As Date
        Public NormalizationMode As Integer
        Public StokesPowerReference As Integer
        Public TriggerSourceString As String
        Public TriggerGatingConfiguration As Integer
        Public PreTriggerSamples As String
        Public SOPTriggerConfiguration As Integer
        Public SOPTriggerThreshold As Integer
        Public SOPTriggerPowerThreshold As Integer
        Public POWTriggerReference As Integer
        Public POWTriggerThreshold As Integer
        Public DUS_threshold As Integer
        Public DUS_MinATE As Integer

        ''' <summary>
        ''' VB array bounds are inclusive, so each buffer holds 2048 elements, indices 0 to 2047.
        ''' All four data channels and both timestamp arrays share that size.
        ''' </summary>
        Public Data1(2047) As UInt16
        Public Data2(2047) As UInt16
        Public Data3(2047) As UInt16
        Public Data4(2047) As UInt16
        Public TimeStamps_ns(2047) As UInt64
        Public TimeStampsGUI_ns(2047) As UInt64
        Public TimeStampRef_10ns As ULong
        Public TimeStampRefGUI_10ns As ULong = 0
        Public DataMaxIndex As Integer = 0
        ''' <summary>
        ''' Starts at -1, below any valid buffer index, while DataMaxIndex starts at 0.
        ''' </summary>
        Public LastSavedIndex As Integer = -1

        ' Triggered Oscilloscope
        Public OscSaveData As Boolean = False
        ''' <summary>
        ''' The Osc... fields pair a Boolean switch with the file name it uses, for the data file
        ''' and for the index file.
        ''' </summary>
        Public OscSaveFilename As String
        Public OscSaveDataIndexFile As Boolean = False
        Public OscSaveDataIndexFileFilename As String

    End Class

    ''' <summary>
    ''' Per-device connection state: request/finished flag pairs by name, the transport in use, and
    ''' the socket, endpoint and FTDI driver objects. The ComboBoxOptBand handler reads the four
    ''' IsConnectedBy flags on WP.DevPM, and the refresh button sets its Refresh flag.
    ''' </summary>
    Public Class DeviceParams
        Public Connect As Boolean = False
        Public ConnectLAN As Boolean = False
        Public Connect_Finished As Boolean = False
        Public Disconnect As Boolean = False
        Public Disconnect_Finished As Boolean = False
        Public Refresh As Boolean = False
        Public SupportsStream As Boolean = False
        Public SupportsFrStream As Boolean = False
        Public Refresh_Finished As Boolean = False
        Public Init As Boolean = False
        Public Init_Finished As Boolean = False

        'This variable stores the device description or "" if no device has been connected
        Public LastDeviceDescr As String

        Public LastDeviceIP As String

        ''' <summary>
        ''' The four transport flags are independent Booleans. The band handler treats the device as
        ''' connected if any one of them is True.
        ''' </summary>
        Public IsConnectedByUSB2 As Boolean = False
        Public IsConnectedByUSB3 As Boolean = False
        Public IsConnectedByUDP As Boolean = False
        Public IsConnectedByTCP As Boolean = False

        Public TcpDev As Socket
        Public UdpDev As IPEndPoint

        ''' <summary>
        ''' Each DeviceParams instance creates its own FTD3XX and FTD2XX driver objects when it is
        ''' constructed.
        ''' </summary>
        Public ft3Dev As New FTD3XXWU_NET.FTDI
        Public ft2Dev As New FTD2XX_NET.FTDI

    End Class

    Partial Public Class RecordingParameters
        Public GUI_TriggerInRads As Double

    End Class


End Class
