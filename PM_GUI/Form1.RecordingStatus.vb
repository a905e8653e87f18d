' Turns recorded sweep data into Mueller matrices, tracks recording progress to drive the GUI and
' the transfer and save requests, and prepares a new measurement. AnalyzeSweepDataTriggered splits
' the loaded memory into one 4-row matrix per sweep step. It stores these as either the reference
' set or the DUT set, and solves one matrix per step once a DUT sweep follows a reference sweep of
' equal length. UpdateRecordingStatus reads state that the recorder publishes in WP, such as
' SDRAMActive, CurBlock_New and PM_CurAddr. It answers by setting OscLoadStartAddr,
' OscLoadStopAddr, OscLoadData and OscSaveData, keeping its progress in NextAutoTransferBlock,
' Transfer_NextAddr and PM_CurBlock_Rounds. MeasureActivate resets that progress and those
' parameters, so it must run before a new recording is polled.
Imports System.IO
Imports FTD3XXWU_NET
Imports System.Threading
Imports System.Math
Imports MathNet.Numerics
Imports MathNet.Numerics.LinearAlgebra.Double
Imports MathNet.Numerics.LinearAlgebra

Partial Public Class Form1
    Inherits System.Windows.Forms.Form


    ''' <summary>
    ''' Rebuilds the reference list or the DUT list, chosen by SweepIsDUT, from the current memory.
    ''' Each group of NumStatesInTable consecutive samples becomes one 4xN matrix. Row 0 is Data1
    ''' unchanged, and rows 1-3 are Data2-Data4 mapped by 2*x-65536, so a raw 32768 gives 0, 49152
    ''' gives 32768 and 0 gives -65536.
    ''' </summary>
    Private Sub AnalyzeSweepDataTriggered()

        Dim DebugBoolean As Boolean = False
        Dim i, j As Integer

        ' Only the list for the current sweep kind is cleared, because a DUT sweep needs the
        ' earlier reference list intact to pair with it below.
        If WP.DevTest.SweepIsDUT = False Then
            WP.DevTest.mRefArr.Clear()
        Else
            WP.DevTest.mDutArr.Clear()
        End If

        Dim LoadCount = WP.DevTest.NumStatesInTable
        ' i advances in strides of LoadCount, so each pass reads samples i to i+LoadCount-1; with
        ' LoadCount 4 and DataMaxIndex 11, i takes 0, 4 and 8 and yields three matrices.
        For i = 0 To WP.CurrentMemoryParameters.DataMaxIndex Step LoadCount
            ' Zero-filled matrix with 4 rows and LoadCount columns; each column holds one state of
            ' the table.
            Dim SDRAMMatrix = DenseMatrix.Create(4, LoadCount, 0)
            For j = 0 To LoadCount - 1
                SDRAMMatrix(0, j) = WP.CurrentMemoryParameters.Data1(i + j)
                SDRAMMatrix(1, j) = 2 * WP.CurrentMemoryParameters.Data2(i + j) - 65536
                SDRAMMatrix(2, j) = 2 * WP.CurrentMemoryParameters.Data3(i + j) - 65536
                SDRAMMatrix(3, j) = 2 * WP.CurrentMemoryParameters.Data4(i + j) - 65536
            Next

            If WP.DevTest.SweepIsDUT = False Then
                WP.DevTest.mRefArr.Add(SDRAMMatrix)
                ' The DUT sweep button is enabled only after a reference sweep has been stored,
                ' which enforces reference-then-DUT order.
                SweepLU1000.ButtonExtSweepDUT.Enabled = True
            Else
                WP.DevTest.mDutArr.Add(SDRAMMatrix)
            End If

        Next

        'DEBUG
        If DebugBoolean And WP.DevTest.SweepIsDUT Then
            MsgBox(WP.DevTest.mRefArr.Item(0).ToMatrixString + vbNewLine + WP.DevTest.mDutArr.Item(0).ToMatrixString)
        End If
        'DEBUG

        Dim Matrices_All_Extinction_Specified As Boolean = False
        ' Per-step correction is applied only when there is exactly one correction matrix per
        ' reference step; any other count skips correction without notice.
        If WP.DevTest.SweepExtMMinvList.Count = WP.DevTest.mRefArr.Count Then
            Matrices_All_Extinction_Specified = True
        End If

        If WP.DevTest.SweepIsDUT Then

            ' Steps are paired by index, so unequal counts abort here, before mMuellerList is
            ' cleared, and the previous results stay in place.
            If WP.DevTest.mRefArr.Count <> WP.DevTest.mDutArr.Count Then
                MsgBox("Steps in REF and DUT Sweep are not equal!")
                Exit Sub
            End If

            ' Cleared so that list index i always matches sweep step i.
            WP.DevTest.mMuellerList.Clear()

            For i = 0 To WP.DevTest.mRefArr.Count - 1

                Dim m1tmp = WP.DevTest.mRefArr.Item(i)
                Dim m2tmp = WP.DevTest.mDutArr.Item(i)

                If Matrices_All_Extinction_Specified Then

                    ' Each measured matrix is first multiplied by the inverse of SweepExtMMinv and
                    ' then by the step's matrix from SweepExtMMinvList. This swaps the common
                    ' correction for a step-specific one, and reference and DUT get the same pair.
                    Dim Ref1_tmp = WP.DevTest.SweepExtMMinv.Inverse.Multiply(m1tmp)
                    m1tmp = WP.DevTest.SweepExtMMinvList.Item(i).Multiply(Ref1_tmp)

                    Dim DUT1_tmp = WP.DevTest.SweepExtMMinv.Inverse.Multiply(m2tmp)
                    m2tmp = WP.DevTest.SweepExtMMinvList.Item(i).Multiply(DUT1_tmp)

                End If

                'Berechnung
                WP.DevTest.mMueller = m2tmp.Multiply(m1tmp.Transpose).Multiply((m1tmp.Multiply(m1tmp.Transpose)).Inverse)
                ' The line above solves M*R = D in the least-squares sense as M = D R^T (R
                ' R^T)^-1, giving a 4x4 matrix from reference R and DUT D. R R^T must be
                ' invertible, which needs at least four linearly independent reference columns.
                WP.DevTest.mMuellerList.Add(WP.DevTest.mMueller)

            Next

            ' Evaluation runs only after the whole list is built, and saving and re-evaluation are
            ' enabled only from here on.
            DGD_Evaluate_Wrapper()
            SweepLU1000.ButtonSaveFile.Enabled = True
            SweepLU1000.Button_PMD_ReEvaluate.Enabled = True

        Else

            ' A fresh reference sweep has no matching DUT results yet, so saving and re-evaluation
            ' stay disabled until the next DUT sweep.
            SweepLU1000.ButtonSaveFile.Enabled = False
            SweepLU1000.Button_PMD_ReEvaluate.Enabled = False

        End If

    End Sub

    ''' <summary>
    ''' Each call refreshes the status display from WP. In cyclic mode it schedules whole blocks by
    ''' number, and in DUS mode it schedules address ranges between Transfer_NextAddr and the
    ''' recorder's current address. It sets the load and save flags and advances its own counters so
    ''' that the next call continues where this one stopped.
    ''' </summary>
    Private Sub UpdateRecordingStatus()

        ' TestMode is fixed at True here, so the final save check depends only on the auto-save
        ' and SDRAM flags.
        Dim TestMode As Boolean = True

        'New data recorded?
        If WP.OscLoadDataFinished Then
            ' Resetting the flag makes the plot refresh happen once per finished load.
            WP.OscLoadDataFinished = False

            'update pictures
            If OscilloscopeIsShown Then
                If WP.RecPar.GUI_SDRAM_IsActive Then
                    'update block #
                    If WP.SDRAM_IsCyclic Then
                        ' Max(1, ...) keeps the block selector at least 1 while
                        ' NextAutoTransferBlock is still 0 after MeasureActivate.
                        Oscilloscope.NumericUpDown_MemoryBlock.Maximum = Max(1, NextAutoTransferBlock)
                        Oscilloscope.NumericUpDown_MemoryBlock.Value = Max(1, NextAutoTransferBlock)
                    End If
                Else
                    Oscilloscope.Button_Save_Data_Grid.Enabled = True
                    Oscilloscope.NumericUpDown_MemoryBlock.Enabled = True
                End If
                Oscilloscope.Data_Replot_zoomtotal()
                Application.DoEvents()
            End If

        End If

        'SDRAM toggletransferflag buffer --------------------------
        Dim SDRAM_ToggleTransferFlag As Integer = 0
        ' Bit 15 of SDRAMActive is used as the transfer flag, while bit 0 (tested with Mod 2)
        ' marks active recording; for example &H8001 gives 1 here and 1 for Mod 2.
        SDRAM_ToggleTransferFlag = WP.SDRAMActive >> 15
        'SDRAM toggletransferflag buffer --------------------------

        'waiting for recording thread -----------------------------

        If WP.CurBlock_New < WP.PM_CurBlock Then
            ' The hardware block counter wraps, so a new value below the previous one counts as
            ' one completed round.
            PM_CurBlock_Rounds = PM_CurBlock_Rounds + 1
        End If
        ' Stored after the comparison so the next call compares against this value.
        WP.PM_CurBlock = WP.CurBlock_New

        ' The true block is rounds times blocks per memory plus the current block, where blocks
        ' per memory is 2^(PM_Max_Memory_Exponent - LastMeasMemoryExponent); with exponents 30 and
        ' 26 that is 16, so 2 rounds at block 5 give 37.
        PM_CurBlock_True = CUInt(PM_CurBlock_Rounds * (2 ^ (WP.PM_Max_Memory_Exponent - WP.LastMeasMemoryExponent)) + WP.PM_CurBlock)

        'write to GUI ---------------------------------------------
        Label_CurBlock.Text = Format(PM_CurBlock_True, "000")

        Label_CurAddress.Text = Format(WP.PM_CurAddr, "000")


        ' While the transfer flag is set, the block count is hidden and a waiting text is shown
        ' instead.
        If SDRAM_ToggleTransferFlag > 0 Then
            Label_CurBlockText.Text = "Waiting for file transfer..."
            Label_CurBlock.Visible = False
        Else
            Label_CurBlockText.Text = "Full Blocks Recorded:"
            Label_CurBlock.Visible = True
        End If

        'debug ----------------------------------------------------
        If (WP.SDRAMActive Mod 2) > 0 And False Then
            AddToLogFileDebug(LOGFILE_FULLPATHNAME, "    WP.PM_CurAddr:" & WP.PM_CurAddr & "    WP.PM_CurBlock:" & WP.PM_CurBlock & vbCr)
        End If

        ' Transfers are scheduled only when auto-saving or when the oscilloscope is shown;
        ' otherwise only the status display is updated.
        If WP.GUI_AutoSave Or OscilloscopeIsShown Then
            If WP.SDRAM_IsCyclic Then

                ' A request is issued only when the scheduled block differs from the true count.
                ' Auto-save advances by one block so every block is saved in order even if several
                ' have finished since the last call; otherwise the request jumps straight to the
                ' newest block.
                If NextAutoTransferBlock <> PM_CurBlock_True Then
                    If OscilloscopeIsShown Or ComboBoxSaveIndexFile.SelectedIndex < 2 Then
                        'new data has been recorded
                        If WP.GUI_AutoSave Then
                            'autosaving
                            NextAutoTransferBlock = NextAutoTransferBlock + 1
                        Else
                            NextAutoTransferBlock = PM_CurBlock_True
                        End If

                        If Oscilloscope.NumericUpDown_MemoryBlock.Maximum < Max(1, NextAutoTransferBlock) Then
                            Oscilloscope.NumericUpDown_MemoryBlock.Maximum = Max(1, NextAutoTransferBlock)
                        End If
                        Oscilloscope.NumericUpDown_MemoryBlock.Value = Max(1, NextAutoTransferBlock)
                        ' Start is (block - 1) modulo blocks per memory, times the block size, and
                        ' stop is the end of that block; with exponents 30 and 26, block 17 gives
                        ' (16 mod 16) = 0, so the range is 0 to 2^26-1.
                        WP.OscLoadStartAddr = CInt((NextAutoTransferBlock - 1) Mod (2 ^ (WP.PM_Max_Memory_Exponent - WP.GUI_Memory_Exponent))) * (2 ^ WP.GUI_Memory_Exponent)
                        WP.OscLoadStopAddr = WP.OscLoadStartAddr + CInt(2 ^ WP.GUI_Memory_Exponent - 1)

                        ' Append is off so the load replaces earlier data; OscLoadData is set only
                        ' after both addresses are in place.
                        WP.OscLoadDataAppend = False
                        WP.OscLoadData = True

                        If WP.GUI_AutoSave Then

                            'recording folder
                            System_Filename = System_Filename_Rumpf & Format(NextAutoTransferBlock, "_000") & System_Filename_Ext
                            ' The index file name is built from the path and file parts, apart
                            ' from the per-block data file name.
                            If ComboBoxSaveIndexFile.SelectedIndex > 0 Then
                                WP.CurrentMemoryParameters.OscSaveDataIndexFileFilename = System_Filename_Path & "\" & System_Filename_File & "_index.txt"
                                WP.CurrentMemoryParameters.OscSaveDataIndexFile = True
                            End If

                            'check remaining free space on HDD
                            Dim drinfo As IO.DriveInfo
                            ' Reading free space can throw, for example for an unavailable drive;
                            ' remaining_bytes then stays 0, which falls into the under-1-GB branch
                            ' and stops auto-save.
                            drinfo = My.Computer.FileSystem.GetDriveInfo(System_Filename)

                            Dim remaining_bytes As Long = 0
                            Try
                                remaining_bytes = drinfo.TotalFreeSpace
                            Catch ex As Exception
                                AddToLogFile(LOGFILE_FULLPATHNAME, vbCr & DateTime.UtcNow.ToString("yyyy/MM/dd HH:mm:ss") & vbCr)
                                AddToLogFile(LOGFILE_FULLPATHNAME, ex.ToString & vbCr)
                            End Try
                            ' 1 * 2^30 is 1,073,741,824 bytes.
                            If remaining_bytes > 1 * (2 ^ 30) Then
                                HDDSpaceLeft = 1
                            Else
                                HDDSpaceLeft = 0
                                MsgBox("Available disk space less than 1 GB.")
                            End If
                            If HDDSpaceLeft = 0 Then
                                'cancel now
                                WP.GUI_AutoSave = False
                                ButtonStartSaving.Text = "Start Saving"
                                ButtonStartSaving.BackColor = Color.Transparent
                            End If
                            ' Auto-save ends after this request once recording is no longer active
                            ' and either the block number modulo blocks per memory has caught up
                            ' with the hardware block, or a single block fills the whole memory.
                            If (((NextAutoTransferBlock Mod (2 ^ (WP.PM_Max_Memory_Exponent - WP.GUI_Memory_Exponent))) = WP.PM_CurBlock) Or (WP.GUI_Memory_Exponent = WP.PM_Max_Memory_Exponent)) And Not WP.RecPar.GUI_SDRAM_IsActive Then
                                'last file has been recorded
                                WP.GUI_AutoSave = False
                                ButtonStartSaving.Text = "Start Saving"
                                ButtonStartSaving.BackColor = Color.Transparent
                            End If
                            ' Block numbers above 0 get a three-digit suffix, for example block 7
                            ' gives the base name plus _007 plus the extension.
                            If NextAutoTransferBlock > 0 Then
                                WP.CurrentMemoryParameters.OscSaveFilename = System_Filename_Rumpf & Format(NextAutoTransferBlock, "_000") & System_Filename_Ext
                            Else
                                WP.CurrentMemoryParameters.OscSaveFilename = System_Filename_Rumpf & System_Filename_Ext
                            End If
                            ' -1 marks that nothing of the new file has been saved yet;
                            ' OscSaveData then requests the save.
                            WP.CurrentMemoryParameters.LastSavedIndex = -1
                            WP.CurrentMemoryParameters.OscSaveData = True
                            AddToLogFileDebug(LOGFILE_FULLPATHNAME, "   Save Data Index " & WP.CurrentMemoryParameters.LastSavedIndex & " to " & WP.CurrentMemoryParameters.DataMaxIndex & vbCr)

                        End If

                    End If

                End If
            Else
                'DUS
                Dim Elapsedtimespan As TimeSpan = TimeSpan.FromTicks(Now.Ticks - DUS_LastNow.Ticks)
                ' The transfer flag only counts while recording is active (bit 0 set); it then
                ' advances the address by one block.
                Dim SDRAM_ToggleTransferFlag_bool As Integer = 0
                If SDRAM_ToggleTransferFlag = 1 And (WP.SDRAMActive Mod 2 > 0) Then
                    SDRAM_ToggleTransferFlag_bool = 1
                End If
                ' The absolute address is (true block + flag) times the block size, plus
                ' PM_CurAddr within its block; with exponent 20, true block 3, flag 0 and
                ' PM_CurAddr 1,048,600, this gives 3*1,048,576 + 24.
                PM_CurAddr_True = (PM_CurBlock_True + SDRAM_ToggleTransferFlag_bool) * (2 ^ (WP.LastMeasMemoryExponent)) + WP.PM_CurAddr Mod (2 ^ (WP.LastMeasMemoryExponent))
                ' Nothing is scheduled until the recorder has moved past the last transferred
                ' address.
                If PM_CurAddr_True <> Transfer_NextAddr Then
                    ' When recording has stopped and auto-save is off, the range runs from
                    ' Transfer_NextAddr to one before the current address, both wrapped to the
                    ' memory size. If the two ends lie in different blocks, the start moves to the
                    ' start of the stop block, so with exponent 10 a start of 1000 and stop of
                    ' 1100 become 1024 to 1100.
                    If ((WP.SDRAMActive Mod 2) = 0) And Not WP.GUI_AutoSave Then
                        WP.OscLoadStartAddr = Transfer_NextAddr Mod (2 ^ (WP.PM_Max_Memory_Exponent))
                        WP.OscLoadStopAddr = Convert.ToDouble(PM_CurAddr_True - 1) Mod (2 ^ (WP.PM_Max_Memory_Exponent))
                        Dim prev_addr As Integer = WP.OscLoadStopAddr \ CUInt(2 ^ (WP.LastMeasMemoryExponent))
                        Dim curr_addr As Integer = WP.OscLoadStartAddr \ CUInt(2 ^ (WP.LastMeasMemoryExponent))
                        If prev_addr <> curr_addr Then
                            WP.OscLoadStartAddr = prev_addr * (2 ^ (WP.LastMeasMemoryExponent))
                        End If
                        ' A range shorter than 4 samples is not loaded, and Transfer_NextAddr is
                        ' not advanced, so those samples are picked up by a later call.
                        If (WP.OscLoadStopAddr - WP.OscLoadStartAddr) >= 4 Then
                            WP.OscLoadData = True
                            Transfer_NextAddr = PM_CurAddr_True
                        Else
                            WP.OscLoadData = False
                        End If
                    End If
                    ' While recording, the same range logic runs, but DUS_LastNow limits it to at
                    ' most once every 2 seconds.
                    If ((WP.SDRAMActive Mod 2) > 0) And Not WP.GUI_AutoSave Then
                        If Elapsedtimespan.TotalSeconds > 2 Then
                            DUS_LastNow = Now
                            WP.OscLoadStartAddr = Transfer_NextAddr Mod (2 ^ (WP.PM_Max_Memory_Exponent))
                            WP.OscLoadStopAddr = Convert.ToDouble(PM_CurAddr_True - 1) Mod (2 ^ (WP.PM_Max_Memory_Exponent))
                            Dim prev_addr As Integer = WP.OscLoadStopAddr \ CUInt(2 ^ (WP.LastMeasMemoryExponent))
                            Dim curr_addr As Integer = WP.OscLoadStartAddr \ CUInt(2 ^ (WP.LastMeasMemoryExponent))
                            If prev_addr <> curr_addr Then
                                WP.OscLoadStartAddr = prev_addr * (2 ^ (WP.LastMeasMemoryExponent))
                                AddToLogFileDebug(LOGFILE_FULLPATHNAME, "LoadStopBlock <> LoadStartBlock: " & WP.OscLoadStartAddr & " " & WP.OscLoadStopAddr & vbCr)
                            End If

                            If (WP.OscLoadStopAddr - WP.OscLoadStartAddr) >= 4 Then
                                WP.OscLoadData = True
                                Transfer_NextAddr = PM_CurAddr_True
                            Else
                                WP.OscLoadData = False
                            End If
                        End If
                    End If
                    ' Auto-save loads from Transfer_NextAddr to the end of its block when
                    ' PM_CurAddr has moved into a later block, or else to one before PM_CurAddr.
                    ' Transfer_NextAddr then continues right after the stop, so with exponent 10,
                    ' 1000 and 1100 give a stop of 1023 and a next address of 1024.
                    If WP.GUI_AutoSave Then
                        Dim prev_addr As Integer = WP.PM_CurAddr \ CUInt(2 ^ (WP.LastMeasMemoryExponent))
                        Dim curr_addr As Integer = Transfer_NextAddr \ CUInt(2 ^ (WP.LastMeasMemoryExponent))
                        If prev_addr <> curr_addr Then
                            WP.OscLoadStopAddr = (curr_addr + 1) * (2 ^ (WP.LastMeasMemoryExponent)) - 1
                            AddToLogFileDebug(LOGFILE_FULLPATHNAME, "------------------------> End Block" & vbCr)
                        Else
                            WP.OscLoadStopAddr = WP.PM_CurAddr - 1
                        End If
                        WP.OscLoadStartAddr = Transfer_NextAddr Mod (2 ^ (WP.PM_Max_Memory_Exponent))
                        WP.CurrentMemoryParameters.OscSaveData = True
                        WP.OscLoadData = True
                        Transfer_NextAddr = CUInt((WP.OscLoadStopAddr + 1) Mod (2 ^ (WP.PM_Max_Memory_Exponent)))
                    End If
                    ' The block selector follows the stop address, so a stop of 1023 with exponent
                    ' 10 shows block 1.
                    If WP.OscLoadData Then
                        Dim blockind As Integer = WP.OscLoadStopAddr \ CUInt(2 ^ (WP.LastMeasMemoryExponent))
                        Oscilloscope.NumericUpDown_MemoryBlock.Value = 1
                        If Oscilloscope.NumericUpDown_MemoryBlock.Maximum < Max(1, blockind + 1) Then
                            Oscilloscope.NumericUpDown_MemoryBlock.Maximum = Max(1, blockind + 1)
                        End If
                        Oscilloscope.NumericUpDown_MemoryBlock.Value = Max(1, blockind + 1)
                        ' A start on a block boundary begins a new file: the file name comes from
                        ' NextAutoTransferBlock, LastSavedIndex is reset and the counter advances.
                        ' Any other start appends to the current block's data.
                        If (WP.OscLoadStartAddr Mod (2 ^ WP.LastMeasMemoryExponent)) = 0 Then
                            If NextAutoTransferBlock > 0 Then
                                WP.CurrentMemoryParameters.OscSaveFilename = System_Filename_Rumpf & Format(NextAutoTransferBlock, "_000") & System_Filename_Ext
                            Else
                                WP.CurrentMemoryParameters.OscSaveFilename = System_Filename_Rumpf & System_Filename_Ext
                            End If
                            WP.CurrentMemoryParameters.LastSavedIndex = -1
                            If WP.GUI_AutoSave Then
                                NextAutoTransferBlock += 1
                            Else
                                NextAutoTransferBlock = PM_CurBlock_True + 1
                            End If
                            WP.OscLoadDataAppend = False
                            AddToLogFileDebug(LOGFILE_FULLPATHNAME, "------------------------>  Begin Block " & NextAutoTransferBlock & vbCr)
                        Else
                            WP.OscLoadDataAppend = True
                        End If
                        AddToLogFileDebug(LOGFILE_FULLPATHNAME, "   LastSavedIndex = " & WP.CurrentMemoryParameters.LastSavedIndex & vbCr)
                        AddToLogFileDebug(LOGFILE_FULLPATHNAME, "WP.OscLoadStartAddr = " & WP.OscLoadStartAddr & "                WP.OscLoadStopAddr = " & WP.OscLoadStopAddr & "                WP.PM_CurAddr = " & WP.PM_CurAddr & vbCr)
                    End If
                Else
                    'no new data recorded -> check for saving
                    If TestMode And WP.GUI_AutoSave And (Not WP.RecPar.GUI_SDRAM_IsActive) Then
                        If WP.CurrentMemoryParameters.LastSavedIndex < WP.CurrentMemoryParameters.DataMaxIndex Then
                            If WP.CurrentMemoryParameters.LastSavedIndex < 0 Then
                                WP.CurrentMemoryParameters.OscSaveFilename = System_Filename_Rumpf & System_Filename_Ext
                            End If
                            WP.CurrentMemoryParameters.OscSaveData = True
                            AddToLogFileDebug(LOGFILE_FULLPATHNAME, "   Save Data Index " & WP.CurrentMemoryParameters.LastSavedIndex & " to " & WP.CurrentMemoryParameters.DataMaxIndex & vbCr)
                        End If
                        'stop recording
                        WP.GUI_AutoSave = False
                        ButtonStartSaving.Text = "Start Saving"
                        ButtonStartSaving.BackColor = Color.Transparent
                    End If
                End If
            End If
        End If

        'show recording status
        If (WP.SDRAMActive Mod 2) = 1 Then
            ' Bit 0 of SDRAMActive drives the indicators and GUI_SDRAM_IsActive, which the
            ' branches above read on the next call.
            DebugForm.Button1.BackColor = Color.LightGreen
        Else
            DebugForm.Button1.BackColor = Color.Transparent
        End If
        DebugForm.labelcurraddr.Text = WP.PM_CurAddr
        DebugForm.Label1.Text = "Data1.Length = " & WP.CurrentMemoryParameters.Data1.Length
        DebugForm.Label2.Text = "Maxindex = " & WP.CurrentMemoryParameters.DataMaxIndex

        If (WP.SDRAMActive Mod 2) = 1 Then
            ' Scope controls are locked while recording. The stop text is shown only when
            ' recording is not cancelled, and the start text only when GUI_MeasActivate is False.
            WP.RecPar.GUI_SDRAM_IsActive = True
            Oscilloscope.PanelScopeControls1.Enabled = False
            Oscilloscope.PanelScopeControls2.Enabled = False
            If Not (RecordingIsCancelled) Then
                Button_Activate_Int_Trigger.Text = "Stop Recording"
                Button_Activate_Int_Trigger.BackColor = Color.LightGreen
            End If
        Else
            WP.RecPar.GUI_SDRAM_IsActive = False
            Oscilloscope.PanelScopeControls1.Enabled = True
            Oscilloscope.PanelScopeControls2.Enabled = True
            If Not (GUI_MeasActivate) Then
                Button_Activate_Int_Trigger.Text = "Start Recording"
                Button_Activate_Int_Trigger.BackColor = Color.Transparent
            End If
        End If

    End Sub

    ''' <summary>
    ''' Copies the GUI parameters into the LastMeas fields and RecPar, resets every transfer counter
    ''' that UpdateRecordingStatus uses, and encodes the chosen mode in MeasActivate. DUS gives 313.
    ''' Triggered/gated gives &amp;H10+&amp;H8+&amp;H4+&amp;H1 = 29, plus 1024 with retrigger
    ''' (1053). Any other mode gives 1.
    ''' </summary>
    Private Sub MeasureActivate()
        'sets up all parameters for new measurement. called when button is clicked or automatically in auto-averaging or auto-saving mode

        'update last used parameters
        WP.LastMeasMemoryExponent = WP.GUI_Memory_Exponent
        ' LastMeasMemoryExponent, set just above, sets the block size used by
        ' UpdateRecordingStatus, so it is copied before any polling of the new recording.
        WP.LastMeasStokesDOP = WP.MeasStokesDOP
        WP.LastMeasNormalization = WP.GUI_Normierung
        WP.LastMeasATE = WP.GUI_ATE
        NextAutoTransferBlock = 0
        NextAutoTransferAddr = 0

        'new algorithm
        WP.CurrentMemoryParameters.LastSavedIndex = -1
        WP.RecPar.NumberOfSamples = 0

        'set-up recording thread data
        WP.RecPar.DUS_threshold = NumericUpDown_DUS_threshold.Value * 2 ^ 15
        WP.RecPar.DUS_MinATE = NumericUpDown_DUS_MinATE.Value
        If CheckBoxAutoPowerLeftShift.Checked Then
            WP.RecPar.MemoryPowerLeftShiftAuto = True
        Else
            WP.RecPar.MemoryPowerLeftShiftAuto = False
        End If
        WP.RecPar.MemoryPowerLeftShift = NumBox_PowerLeftShift.Value
        My.Settings.PowerThreshForSOPTRig = PowerThreshForSOPTRig.Value
        WP.RecPar.PowerThreshForSOPTRig = PowerThreshForSOPTRig.Value

        ' The mode flags are cleared here and set again only by the selected mode. A
        ' triggered/gated choice with no trigger source leaves IsCyclic False and MeasActivate
        ' unchanged.
        WP.SDRAM_IsDUS = False
        WP.SDRAM_IsCyclic = False
        My.Settings.LastRecWasCyclic = False
        My.Settings.LastRecWasDUS = False
        DUS_LastNow = Now
        Transfer_NextAddr = 0
        WP.OscLoadStartAddr = 0

        'Set Measurement mode
        WP.RecPar.MaxRearmBlocks = 1

        If RadioButtonDUS.Checked Then
            WP.RecPar.MeasActivate = 313
            WP.SDRAM_IsDUS = True
            My.Settings.LastRecWasDUS = True

            ' The rearm limit is blocks per memory minus one, clamped to 1..65535; exponents 30
            ' and 26 give 15, and equal exponents give 0, which is raised to 1.
            Dim DUSMaxBlocks As UInteger = CUInt(2 ^ (WP.PM_Max_Memory_Exponent - WP.GUI_Memory_Exponent) - 1)
            If DUSMaxBlocks > UInt16.MaxValue Then DUSMaxBlocks = UInt16.MaxValue
            If DUSMaxBlocks < 1 Then DUSMaxBlocks = 1
            WP.RecPar.MaxRearmBlocks = DUSMaxBlocks

        ElseIf RadioButtonTriggeredGated.Checked Then

            If WP.GUI_IntGateTrigEnable <> 1 And WP.GUI_PowGateTrigEnable <> 1 And WP.GUI_ExtGateTrigEnable <> 1 Then
                MsgBox("Warning: For event recording at least one trigger source must be selected in the 'Triggering/Gating' tab.")
            Else
                Dim D_Retrigger As UShort
                If CheckBoxRetrigger.Checked Then D_Retrigger = 1 Else D_Retrigger = 0

                WP.RecPar.MeasActivate = D_Retrigger * 1024 + &H10 + &H8 + &H4 + &H1 'retrigger *1024
                WP.SDRAM_IsCyclic = True
                My.Settings.LastRecWasCyclic = True

            End If

            ' Computed even when the trigger warning was shown.
            Dim CycMaxBlocks As UInteger = CUInt(2 ^ (WP.PM_Max_Memory_Exponent - WP.GUI_Memory_Exponent) - 1)
            If CycMaxBlocks > UInt16.MaxValue Then CycMaxBlocks = UInt16.MaxValue
            If CycMaxBlocks < 1 Then CycMaxBlocks = 1
            WP.RecPar.MaxRearmBlocks = CycMaxBlocks

        Else
            Dim DUSMaxBlocks As UShort = 0
            ' Any other mode: MeasActivate is 1 and MaxRearmBlocks stays 1.
            WP.RecPar.MeasActivate = DUSMaxBlocks + 1
        End If

        Oscilloscope.PanelScopeControls1.Enabled = False
        Oscilloscope.PanelScopeControls2.Enabled = False

        ' Block counters restart at zero so the wrap detection and the true block count begin
        ' fresh.
        WP.PM_CurBlock = 0
        PM_CurBlock_True = 0
        PM_CurBlock_Rounds = 0

        ' Persists the settings changed above, including the last-recording mode flags.
        My.Settings.Save()

    End Sub

#Region "Declarations"

    '/********************************************************************/
    '/* <Oscilloscope control>                                           */
    '/********************************************************************/
    'Tag<Oscilloscope control>

    '/********************************************************************/
    '/* </Oscilloscope control>                                          */
    '/********************************************************************/
    'Tag</Oscilloscope control>

#End Region

End Class
