' Moves captured trace data between the device's sample memory, the form's in-memory data set and
' files on disk, and adds two small form helpers. Daten_laden_ts reads a reference timestamp from
' registers, then pulls the trace in blocks of four 16-bit channel words per sample and treats any
' first-channel word of &HFF00 or more as a trigger marker. It then lays the samples into
' param.CurrentMemoryParameters: by sweep table, by marker-derived timestamps, by rotation around
' a single marker, or raw. SaveData_BGW later writes that same data set to a file, and
' DataMaxIndex and LastSavedIndex decide where each step continues. Both long routines report
' progress through BGW and pump the message loop.
Imports System.ComponentModel
Imports System.Timers
Imports System.IO
Imports System.Numerics
Imports MathNet.Numerics
Imports FTD2XX_NET
Imports System.Text.RegularExpressions
Imports MathNet.Numerics.IntegralTransforms
Imports System.Windows.Forms.DataVisualization.Charting
Imports System.Drawing.Drawing2D

Partial Public Class Form1
    Inherits System.Windows.Forms.Form

    'Required by the Windows Form Designer

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        ' The Finally block ensures the base form is disposed even if disposing the designer
        ' components throws.
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

#Region " Save Disortion "
    ''' <summary>
    ''' Writes samples LastSavedIndex+1 through DataMaxIndex of fp, so repeated calls after further
    ''' loads append only the new part. Each sample is written as a timestamp followed by the four
    ''' channel values, either as binary values or as one comma-separated text line.
    ''' </summary>
    Public Sub SaveData_BGW(ByVal fp As FileParams)
        Dim OSCDatatoWrite = "", i As Integer
        Dim text2add = "Saving..."

        BGW.ReportProgress(0, text2add)
        Application.DoEvents()

        ' The format is chosen from the file name alone, and the choice is stored back into fp so
        ' it travels with the parameters.
        If fp.OscSaveFilename.EndsWith(".txt") Then
            fp.IsBinary = False
        Else
            fp.IsBinary = True
        End If

        Dim saveFilestream As System.IO.FileStream
        Dim saveFileWriter As BinaryWriter
        ' A negative LastSavedIndex means nothing has been saved yet: the file is created
        ' (overwriting any existing one) and gets a header first; otherwise the new samples are
        ' appended after what is already there, without a second header.
        If Not fp.LastSavedIndex >= 0 Then
            saveFilestream = New System.IO.FileStream(fp.OscSaveFilename, System.IO.FileMode.Create)
            saveFileWriter = New BinaryWriter(CType(saveFilestream, System.IO.Stream))
            FileIO.Write_Header(saveFileWriter, fp)
            AddToDebugFile("new file    save_index = [ " & CStr(fp.LastSavedIndex + 1) & " " & CStr(fp.DataMaxIndex) & " ];")
        Else
            saveFilestream = New System.IO.FileStream(fp.OscSaveFilename, System.IO.FileMode.Append)
            saveFileWriter = New BinaryWriter(CType(saveFilestream, System.IO.Stream))
            AddToDebugFile(fp.OscSaveFilename)
            AddToDebugFile("append file save_index = [ " & CStr(fp.LastSavedIndex + 1) & " " & CStr(fp.DataMaxIndex) & " ];")
        End If
        ' Worked example for the progress value: with LastSavedIndex = -1 and DataMaxIndex =
        ' 32767, at i = 16384 the ratio is 16385 / 32769, reported as about 50 percent.
        For i = fp.LastSavedIndex + 1 To fp.DataMaxIndex
            ' Progress is only reported every 16384 samples, so the UI round trip does not slow
            ' the per-sample write loop.
            If (i Mod (16 * 1024)) = 0 Then
                BGW.ReportProgress(((i - fp.LastSavedIndex) / (fp.DataMaxIndex - fp.LastSavedIndex + 1)) * 100, text2add)
                Application.DoEvents()
            End If

            ' In binary mode every record has the same fixed layout, since each field is written
            ' with the writer's native encoding for its type.
            If fp.IsBinary Then
                saveFileWriter.Write(fp.TimeStamps_ns(i))
                saveFileWriter.Write(fp.Data1(i))
                saveFileWriter.Write(fp.Data2(i))
                saveFileWriter.Write(fp.Data3(i))
                saveFileWriter.Write(fp.Data4(i))
            Else
                ' Text lines end with a carriage return only, and the channel values are converted
                ' to unsigned integers before formatting.
                OSCDatatoWrite = CStr(fp.TimeStamps_ns(i)) & ",   " & CStr(CUInt(fp.Data1(i))) & ",   " & CStr(CUInt(fp.Data2(i))) & ",   " & CStr(CUInt(fp.Data3(i))) & ",   " & CStr(CUInt(fp.Data4(i))) & CStr(vbCr)
                ' The line is written one character at a time through the BinaryWriter, so no
                ' length prefix is written, as BinaryWriter would add for a whole string.
                For j = 0 To OSCDatatoWrite.Length - 1
                    saveFileWriter.Write(OSCDatatoWrite(j))
                Next
            End If

        Next
        saveFilestream.Close()
        saveFileWriter.Close()
    End Sub
#End Region

#Region "Load data new timestamp calculation "
    ''' <summary>
    ''' Loads the address range OscLoadStartAddr..OscLoadStopAddr from the device into
    ''' param.CurrentMemoryParameters, either replacing the data set or appending after its current
    ''' DataMaxIndex. It also fills timestamps and trigger metadata. If the background worker is
    ''' cancelled during the transfer, it sets param.BGW_IsCancelled and returns before any
    ''' reordering or metadata is stored.
    ''' </summary>
    Public Sub Daten_laden_ts(ByRef param As WorkParameters)


        '*** Set parameters ***
        Dim i As Integer
        'from directly side-loaded trace no timestamps are available, thus timestampcorrection is not applied when loaded from DataMax_common_Appending- folder


        '*** First reading of timestamps ***
        'This timestamp is from the DSP. It is exacty the timestamp of the scope trace. 
        Dim TimeStampRef_10ns As ULong
        Dim TimeStampRef_s As ULong
        Dim TimeStampRef_ns As ULong

        param.CurrentMemoryParameters.TimeStampRefGUI_10ns = 0

        'Read part 2 of lowest timestamp word (TS_word0_pt2) - [TS_bit0 to TS_bit20] <- [0x32C0 Register bit0 to bit20] 
        '(ReadReg-value @ addr 812 / 0x032C) ***
        Comm.ReadRegister(param.DevPM, &H32C, DummyUShort)
        ' Register &H32C provides the highest part of the seconds value, shifted up by 21 bits.
        TimeStampRef_s = CULng(DummyUShort) << 21  '2^21
        'Read sub second timestamp bits: part 1
        Comm.ReadRegister(param.DevPM, &H32D, DummyUShort)
        ' Register &H32D supplies seconds bits 5 and up, overlapping into the same sum as the
        ' &H32C part.
        TimeStampRef_s = TimeStampRef_s + (CULng(DummyUShort) << 5)       '2^5
        'Read sub second timestamp bits: part 0
        Comm.ReadRegister(param.DevPM, &H32E, DummyUShort)
        ' Register &H32E is split: its top 5 bits are the lowest seconds bits, and its low 11 bits
        ' become the upper part of the nanosecond value. For example, &H0801 adds 1 second and
        ' 65536 ns.
        TimeStampRef_s = TimeStampRef_s + (CULng(DummyUShort) >> 11)
        ' The low 11 bits of &H32E are shifted left 16 so that register &H32F can fill in the
        ' lowest 16 nanosecond bits.
        TimeStampRef_ns = CULng(DummyUShort And &H7FF) << 16
        Comm.ReadRegister(param.DevPM, &H32F, DummyUShort)
        TimeStampRef_ns = TimeStampRef_ns + DummyUShort
        ' Seconds times ten million plus nanoseconds divided by ten, which is the 100 ns tick unit
        ' that the DateTime constructor on the next line expects. The division is done in Double
        ' and rounded by CULng.
        TimeStampRef_10ns = TimeStampRef_s * 10000000UL + CULng(TimeStampRef_ns / 10)
        Dim TimeStampRefDate As New DateTime(CLng(TimeStampRef_10ns))


        Try
            Dim test As ULong

            test = TimeStampRef_s * 100000000UL + TimeStampRef_ns

        Catch ex As Exception
            MsgBox(ex.ToString)
        End Try

        ' The stored reference uses a different scale from the tick value above: seconds times
        ' 10^8 plus the raw nanosecond count. The tick value is kept locally for the clock-ratio
        ' correction further down.
        param.CurrentMemoryParameters.TimeStampRef_10ns = TimeStampRef_s * 100000000UL + TimeStampRef_ns

        '*** Normally the PM1000 10GHz 21-bit counter allows for 11 days before overflow but we 
        '*** decided to limit the time stamp reading such that the 8 msb are not read. The reason 
        '*** is related to limited range and jitter of the long counter in the DSP. The future 
        '*** PMs with fast interconnects between DSP and FPGA won't have this short rollover time.

        '*** Some initial values ***        
        Dim conv As Double = 1
        ' The address range is inclusive, so Start 0 and Stop 1023 give 1024 samples.
        Dim oscLoadLength = param.OscLoadStopAddr - param.OscLoadStartAddr + 1
        Dim oscLoadFinalIndex As Integer

        ' When appending, the arrays must hold the existing DataMaxIndex+1 entries plus the new
        ' block. For example, DataMaxIndex 999 and 1024 new samples give 2024 slots. Otherwise
        ' they are sized to just this load.
        If param.OscLoadDataAppend Then
            ' only last tracepart appended
            oscLoadFinalIndex = param.CurrentMemoryParameters.DataMaxIndex + 1 + oscLoadLength
        Else
            oscLoadFinalIndex = oscLoadLength
        End If

        ' ReDim Preserve keeps existing samples and timestamps, which the append paths below write
        ' after.
        ReDim Preserve param.CurrentMemoryParameters.Data1(oscLoadFinalIndex - 1)
        ReDim Preserve param.CurrentMemoryParameters.Data2(oscLoadFinalIndex - 1)
        ReDim Preserve param.CurrentMemoryParameters.Data3(oscLoadFinalIndex - 1)
        ReDim Preserve param.CurrentMemoryParameters.Data4(oscLoadFinalIndex - 1)
        ReDim Preserve param.CurrentMemoryParameters.TimeStamps_ns(oscLoadFinalIndex - 1)


        '*** Redim SCOPE-data-arrays according to number of data points to read (chosen with register 601) ***
        Dim Data1(oscLoadLength - 1) As UShort
        Dim Data2(oscLoadLength - 1) As UShort
        Dim Data3(oscLoadLength - 1) As UShort
        Dim Data4(oscLoadLength - 1) As UShort

        Dim BlockLengthLimit As Integer                                         ' number of bytes bulk-transferred 
        Dim SamplesProgress As String
        Dim TriggeredStateIndex As Integer
        Dim BytesToRead As UInt32                               '' Auxiliary to keep trace of what is read from loop
        Dim CurrentAddr As Integer
        Dim TotalSamplesRead As Integer


        ' BlockLengthLimit is counted in samples per high-speed read, and it depends on the
        ' transport the device is connected by.
        If param.DevPM.IsConnectedByUSB2 Then
            BlockLengthLimit = 512 * 16                                         '' FTDI; count of this variable is in WORDS -> Usually 512 BYTES 
        ElseIf param.DevPM.IsConnectedByUSB3 Then
            If param.DevPM.SupportsStream Then
                BlockLengthLimit = 256 * 1024 * 8                               '' FMC; count of this variable is in WORDS -> Usually 2 MB  
            Else
                BlockLengthLimit = 256 * 2                                      '' XMC -> Usually 1 kB 
            End If
        ElseIf param.DevPM.IsConnectedByUDP Then
            BlockLengthLimit = 256 * 1024 * 8                                   '' FMC; count of this variable is in WORDS -> Usually 2 MB  
        Else
            BlockLengthLimit = 512 * 4
        End If


        ' Each sample arrives as four 16-bit words, so the buffer holds four words per sample. For
        ' USB2, 8192 samples give a 32768-word buffer.
        Dim ReadBuffer(BlockLengthLimit * 8 / 2 - 1) As UInt16

        '*** Finally reading of source data, reassembling and display ***
        SamplesProgress = "Loading..."
        BGW.ReportProgress(0, SamplesProgress)                                  'Added 20190812 (reset progress bar)
        Dim TriggeredIndex = 0
        Dim TriggeredCount As UInt32 = 0
        CurrentAddr = param.OscLoadStartAddr
        TotalSamplesRead = 0

        ' The loop stops once the samples read reach Stop minus Start. The last block is clipped
        ' to Stop-CurrentAddr+1, so the final read takes in the inclusive end address. For
        ' example, a range of 0..16383 at 8192 per block takes exactly two reads.
        Do While (param.OscLoadStopAddr - param.OscLoadStartAddr - TotalSamplesRead > 0) And (Not BGW.CancellationPending)
            ' Each read asks for a full block, or only what is left up to the stop address.
            BytesToRead = CInt(Math.Min(BlockLengthLimit, param.OscLoadStopAddr - CurrentAddr + 1))
            ' Only a return value of 1 advances CurrentAddr and TotalSamplesRead. Any other result
            ' shows a message and the next pass requests the same block again.
            If (Comm.ReadRegisterHS(param.DevPM, CurrentAddr, BytesToRead, ReadBuffer) = 1) Then


                ' The interleaved words are split into the four channels: word 4i goes to channel
                ' 1, word 4i+1 to channel 2, and so on.
                For i = 0 To BytesToRead - 1
                    Data1(TotalSamplesRead + i) = ReadBuffer(i * 4)         '' Only 16 bit are relevant
                    Data2(TotalSamplesRead + i) = ReadBuffer(i * 4 + 1)
                    Data3(TotalSamplesRead + i) = ReadBuffer(i * 4 + 2)
                    Data4(TotalSamplesRead + i) = ReadBuffer(i * 4 + 3)

                    ' A first-channel word of &HFF00 or above marks a trigger sample.
                    ' TriggeredIndex ends up at the last marker in the trace, and TriggeredCount
                    ' selects the reassembly branch below.
                    If Data1(TotalSamplesRead + i) >= &HFF00 Then
                        TriggeredIndex = TotalSamplesRead + i
                        TriggeredCount += 1
                    End If
                Next
                CurrentAddr = CurrentAddr + BytesToRead
                TotalSamplesRead = TotalSamplesRead + BytesToRead
            Else
                MsgBox("status=0")
            End If

            ' Cancellation leaves CurrentMemoryParameters resized but not refilled; callers are
            ' expected to check BGW_IsCancelled.
            If BGW.CancellationPending Then
                param.BGW_IsCancelled = True
                Exit Sub
            End If

            ' The percentage is based on Stop minus Start, not the inclusive length, so the last
            ' block can report slightly more than 100.
            BGW.ReportProgress(CInt(TotalSamplesRead / (param.OscLoadStopAddr - param.OscLoadStartAddr) * 100), SamplesProgress)
            Application.DoEvents()
        Loop

        SamplesProgress = "Processing"
        BGW.ReportProgress(0, SamplesProgress)

        Dim settings(3) As Integer


        If Not BGW.CancellationPending Then
            Dim SOP0state As Integer = 0


            ' The correction factor is only measured when markers exist and the correction is
            ' supported; otherwise it stays 1.
            If SupportsTimestampCorrection And (TriggeredCount > 0) Then
                Dim TimeBefore As DateTime = DateTime.UtcNow
                Comm.ReadRegister(param.DevPM, &H25D, DummyUShort)
                ' The FPGA clock is assembled from three 16-bit registers into a 48-bit count,
                ' highest part first.
                Dim FPGAClock As Long = CLng(DummyUShort) << 32
                Comm.ReadRegister(param.DevPM, &H25E, DummyUShort)
                FPGAClock = FPGAClock + (CLng(DummyUShort) << 16)
                Comm.ReadRegister(param.DevPM, &H25F, DummyUShort)
                FPGAClock = FPGAClock + CLng(DummyUShort)
                ' conv is the PC time elapsed since the reference timestamp, in 100 ns ticks
                ' divided by 10, per FPGA clock count. It later scales marker timestamps into the
                ' reference's time base.
                conv = (TimeBefore.Ticks - CLng(TimeStampRef_10ns)) / 10 / FPGAClock
            End If


            ' For sweep data, each frequency owns a block of NumStatesInTable+1 samples: one
            ' marker plus one sample per state.
            If param.OscLoadSweepDataTriggered Then
                Dim idx As Integer
                Dim StateOffset As Integer
                For k = 0 To param.DevTest.mFreqList.Count - 1
                    ' idx is the start of block k in the raw trace, while TriggeredStateIndex is
                    ' where its states go in the output, which has no marker slots.
                    idx = k * (param.DevTest.NumStatesInTable + 1)
                    Dim SweepSOP0state As Integer = 0
                    ' Finds the marker's position in the block. If none of the first
                    ' NumStatesInTable samples is a marker, the position ends at NumStatesInTable,
                    ' which is the last slot.
                    While (SweepSOP0state < param.DevTest.NumStatesInTable) And (Data1(idx + SweepSOP0state) < &HFF00)
                        SweepSOP0state += 1
                    End While
                    TriggeredStateIndex = k * param.DevTest.NumStatesInTable
                    For LoadState = 1 To param.DevTest.NumStatesInTable
                        ' States are read starting after the marker and wrap modulo the block
                        ' size, so the marker itself is skipped. For example, with 4 states and
                        ' the marker at position 2, the offsets taken are 3, 4, 0, 1.
                        StateOffset = (SweepSOP0state + LoadState) Mod (param.DevTest.NumStatesInTable + 1)      '03 Nov 2020 This line replaces changes from 28-Jan
                        param.CurrentMemoryParameters.Data1(TriggeredStateIndex + LoadState - 1) = Data1(idx + StateOffset)
                        param.CurrentMemoryParameters.Data2(TriggeredStateIndex + LoadState - 1) = Data2(idx + StateOffset)
                        param.CurrentMemoryParameters.Data3(TriggeredStateIndex + LoadState - 1) = Data3(idx + StateOffset)
                        param.CurrentMemoryParameters.Data4(TriggeredStateIndex + LoadState - 1) = Data4(idx + StateOffset)
                    Next
                Next
                ' The output holds exactly NumStatesInTable states per frequency, regardless of
                ' how many samples were loaded.
                param.CurrentMemoryParameters.DataMaxIndex = param.DevTest.mFreqList.Count * param.DevTest.NumStatesInTable - 1
            ElseIf TriggeredCount > 2 Then    'Single capture contains at least one trigger index and one SOP period pair. Add additional condition in case of segmented memory.
                Dim triggeredCounter As Integer = 0
                Dim foundTrigger As Boolean = False
                Dim nextTriggerIdx As Integer
                Dim nextTS_ns As ULong = 0
                Dim pwr_high As Integer
                Dim pwr_mid As Integer
                Dim pwr_low As Integer

                Dim NextTriggerIdxOffset As Integer = 0


                ' A start address on a 2^LastMeasMemoryExponent boundary begins a new data set at
                ' index 0. Any other start is treated as a continuation and written after the
                ' current DataMaxIndex.
                If param.OscLoadStartAddr Mod (2 ^ param.LastMeasMemoryExponent) = 0 Then
                    param.CurrentMemoryParameters.DataMaxIndex = 0
                Else
                    NextTriggerIdxOffset = param.CurrentMemoryParameters.DataMaxIndex + 1
                End If
                ' Each non-marker sample is kept only if a marker follows it somewhere later in
                ' this load, and it takes that marker's timestamp. Samples after the last marker
                ' are dropped.
                For i = 0 To TotalSamplesRead - 1
                    ' 255 * 256 equals &HFF00, so this is the non-marker test matching the marker
                    ' test used during the transfer.
                    If Data1(i) < (255 * 256) Then
                        foundTrigger = False
                        nextTriggerIdx = i

                        ' The search for the following marker restarts from each sample, so a run
                        ' of samples before one marker all find that same marker.
                        While (nextTriggerIdx < TotalSamplesRead - 1) And (Not foundTrigger)
                            nextTriggerIdx += 1
                            If Data1(nextTriggerIdx) >= &HFF00 Then
                                Dim triggerState = Data1(nextTriggerIdx) Mod 256
                                ' Subtracting &H8000 and adding 65536 when negative flips the top
                                ' bit of the 16-bit word. For example, 1 becomes 32769 and &H8001
                                ' becomes 1.
                                pwr_high = Data2(nextTriggerIdx) - CInt(&H80 * &H100)
                                If pwr_high < 0 Then
                                    pwr_high = 65536 + pwr_high                 ' signed to unsigned
                                End If
                                pwr_mid = Data3(nextTriggerIdx) - CInt(&H80 * &H100)
                                If pwr_mid < 0 Then
                                    pwr_mid = 65536 + pwr_mid                   ' signed to unsigned
                                End If
                                pwr_low = Data4(nextTriggerIdx) - CInt(&H80 * &H100)
                                If pwr_low < 0 Then
                                    pwr_low = 65536 + pwr_low                   ' signed to unsigned
                                End If

                                ' The low byte of the marker's first word supplies bits 48 and up,
                                ' and the three corrected words supply bits 32 to 47, 16 to 31 and
                                ' 0 to 15.
                                nextTS_ns = CULng(triggerState * (2 ^ 48) + pwr_high * (2 ^ 32) + pwr_mid * (2 ^ 16) + pwr_low)
                                foundTrigger = True


                            End If
                        End While

                        ' The output counter only advances for kept samples, so output indices
                        ' stay contiguous.
                        If foundTrigger Then
                            param.CurrentMemoryParameters.Data1(NextTriggerIdxOffset + triggeredCounter) = Data1(i)
                            param.CurrentMemoryParameters.Data2(NextTriggerIdxOffset + triggeredCounter) = Data2(i)
                            param.CurrentMemoryParameters.Data3(NextTriggerIdxOffset + triggeredCounter) = Data3(i)
                            param.CurrentMemoryParameters.Data4(NextTriggerIdxOffset + triggeredCounter) = Data4(i)
                            param.CurrentMemoryParameters.TimeStamps_ns(NextTriggerIdxOffset + triggeredCounter) = nextTS_ns
                            triggeredCounter += 1
                        End If


                    End If

                    If i Mod 1000 = 0 Then
                        BGW.ReportProgress((i / TotalSamplesRead) * 100, SamplesProgress)
                        Application.DoEvents()
                    End If
                Next


                ' The GUI reference is shifted by the first kept timestamp, scaled by the
                ' PC-to-FPGA clock ratio and divided by 10.
                If SupportsTimestampCorrection Then
                    param.CurrentMemoryParameters.TimeStampRefGUI_10ns = param.CurrentMemoryParameters.TimeStampRef_10ns + CULng(conv * param.CurrentMemoryParameters.TimeStamps_ns(0) / 10)

                End If

                ' DataMaxIndex counts only kept samples, so it can be smaller than the loaded
                ' range.
                param.CurrentMemoryParameters.DataMaxIndex = NextTriggerIdxOffset + triggeredCounter - 1
                '(2l^(LastMeasMemoryExponent)-TriggeredIndex) = TotalSamplesRead (because calculation with 0=based in Data1)
            ElseIf (TriggeredCount > 0) Then
                ' With one or two markers, the trace is treated as circular around the last
                ' marker. The samples after it move to the front and the samples before it follow,
                ' and the marker is left out. With 2^E = 1024 and the marker at 100, samples
                ' 101..1023 go to 0..922.
                Array.Copy(Data1, TriggeredIndex + 1, param.CurrentMemoryParameters.Data1, 0, CInt(2 ^ param.LastMeasMemoryExponent - TriggeredIndex - 1))
                BGW.ReportProgress(1 / 8 * 100, SamplesProgress)
                Application.DoEvents()
                Array.Copy(Data2, TriggeredIndex + 1, param.CurrentMemoryParameters.Data2, 0, CInt(2 ^ param.LastMeasMemoryExponent - TriggeredIndex - 1))
                BGW.ReportProgress(2 / 8 * 100, SamplesProgress)
                Application.DoEvents()
                Array.Copy(Data3, TriggeredIndex + 1, param.CurrentMemoryParameters.Data3, 0, CInt(2 ^ param.LastMeasMemoryExponent - TriggeredIndex - 1))
                BGW.ReportProgress(3 / 8 * 100, SamplesProgress)
                Application.DoEvents()
                Array.Copy(Data4, TriggeredIndex + 1, param.CurrentMemoryParameters.Data4, 0, CInt(2 ^ param.LastMeasMemoryExponent - TriggeredIndex - 1))
                BGW.ReportProgress(4 / 8 * 100, SamplesProgress)
                Application.DoEvents()
                ' The samples from before the marker start right after the moved tail; in the
                ' 1024/100 example, samples 0..99 land at 923..1022.
                Array.Copy(Data1, 0, param.CurrentMemoryParameters.Data1, CInt(2 ^ param.LastMeasMemoryExponent - TriggeredIndex) - 1, TriggeredIndex)
                BGW.ReportProgress(5 / 8 * 100, SamplesProgress)
                Application.DoEvents()
                Array.Copy(Data2, 0, param.CurrentMemoryParameters.Data2, CInt(2 ^ param.LastMeasMemoryExponent - TriggeredIndex) - 1, TriggeredIndex)
                BGW.ReportProgress(6 / 8 * 100, SamplesProgress)
                Application.DoEvents()
                Array.Copy(Data3, 0, param.CurrentMemoryParameters.Data3, CInt(2 ^ param.LastMeasMemoryExponent - TriggeredIndex) - 1, TriggeredIndex)
                BGW.ReportProgress(7 / 8 * 100, SamplesProgress)
                Application.DoEvents()
                Array.Copy(Data4, 0, param.CurrentMemoryParameters.Data4, CInt(2 ^ param.LastMeasMemoryExponent - TriggeredIndex) - 1, TriggeredIndex)
                BGW.ReportProgress(8 / 8 * 100, SamplesProgress)
                Application.DoEvents()
                ' One less than the loaded range, because the marker sample was removed.
                param.CurrentMemoryParameters.DataMaxIndex = param.OscLoadStopAddr - param.OscLoadStartAddr - 1

                ' Bits 5 to 7 of the marker's first word give the trigger mode, which is tested
                ' later to pick the trigger-source text.
                SOP0state = CInt((Data1(CInt(TriggeredIndex)) >> 5) Mod 8)      'Determine the state the SOP was captured in (keeps track of previous power) 

                ' Combine four raw count values into value from 0-up to 31 (16-bit)  
                settings(0) = CInt(Data1(CInt(TriggeredIndex)) Mod 32)
                ' Only the low 5 bits of the marker's first word go into settings(0), unlike the
                ' sweep-free segmented branch, which uses its whole low byte.
                settings(1) = CInt(Data2(CInt(TriggeredIndex)) - &H80 * &H100)             '   0x80 = 128 (signed to unsigned) <<8 because spy-version only shifts 16 bits -> <<11 would be correct
                settings(2) = CInt(Data3(CInt(TriggeredIndex)) - &H80 * &H100)             '   0x80 = 128 (signed to unsigned)
                settings(3) = CInt(Data4(CInt(TriggeredIndex)) - &H80 * &H100)             '   0x80 = 128 (signed to unsigned)

                ' Transform negative raw values into positive
                If settings(1) < 0 Then
                    settings(1) = settings(1) + &H10000
                End If

                If settings(2) < 0 Then
                    settings(2) = settings(2) + &H10000
                End If

                If settings(3) < 0 Then
                    settings(3) = settings(3) + &H10000
                End If

                '*** Combine all the reference timestamp elements ***
                '*** The timestampref needs to correspond to the trace index ***
                Dim TimeStampRef As ULong

                ' 2.81474976710656E+14 = 2^48    ; 4294967296 = 2^32
                TimeStampRef = CULng(settings(0) * 2.81474976710656E+14 + settings(1) * 4294967296.0# + settings(2) * 65536.0# + settings(3))     'Update 20190602: valid if trigger is approached from rising edge only

                ' Correct the trace reference with the factor between PC clock and FPGA clock
                Dim TimeStampRefCorrNeg As Long = CLng(conv * TimeStampRef)     ' Correct trace reference

                ' The four settings form TimeStampRef as settings(0)*2^48 + settings(1)*2^32 +
                ' settings(2)*2^16 + settings(3). The GUI reference adds the clock-corrected value
                ' times 100. Decimal lets the unsigned reference and the signed correction be
                ' added without mixed-type overflow.
                param.CurrentMemoryParameters.TimeStampRefGUI_10ns = Convert.ToUInt64(New Decimal(param.CurrentMemoryParameters.TimeStampRef_10ns) + New Decimal(TimeStampRefCorrNeg * 100))

                '*** Set new TimeStampRef for DataMaxIndex-value "n" ***          
                param.CurrentMemoryParameters.TimeStampRef_10ns = param.CurrentMemoryParameters.TimeStampRef_10ns + TimeStampRef * 100UL

                ' Both references are moved back by 2^(memory exponent + ATE), the span of the
                ' trace in these units, so they refer to its first sample rather than the trigger.
                param.CurrentMemoryParameters.TimeStampRef_10ns = param.CurrentMemoryParameters.TimeStampRef_10ns - CULng(2 ^ (param.LastMeasMemoryExponent + param.LastMeasATE))
                param.CurrentMemoryParameters.TimeStampRefGUI_10ns = param.CurrentMemoryParameters.TimeStampRefGUI_10ns - CULng(2 ^ (param.LastMeasMemoryExponent + param.LastMeasATE))

                '*** Set very first TimeStamp to 0 ***
                param.CurrentMemoryParameters.TimeStamps_ns(0) = 0

                '*** Calculate remaining DAQ-times ***                
                For i = 1 To (param.OscLoadStopAddr - param.OscLoadStartAddr)
                    ' Samples are evenly spaced by 10 * 2^ATE; with ATE = 3, each step adds 80.
                    param.CurrentMemoryParameters.TimeStamps_ns(i) = param.CurrentMemoryParameters.TimeStamps_ns(i - 1) + CULng((2 ^ param.LastMeasATE) * 10)
                Next

                AddToDebugFile("      DataMaxIndex " & param.CurrentMemoryParameters.DataMaxIndex)

            Else        'No trigger detected within the captured data: save raw binary values in GUI memory index 0 for debugging purposes

                Dim NextTriggerIdxOffset As Integer = 0

                ' Without markers, loads starting on a 2^DUS_ME boundary replace the data set, and
                ' other loads append to it.
                If param.OscLoadStartAddr Mod (2 ^ DUS_ME) = 0 Then                              ' for debugging memory extension
                    ' The local arrays are assigned by reference, so the arrays resized above are
                    ' discarded, and the data arrays now hold exactly the loaded length.
                    param.CurrentMemoryParameters.Data1 = Data1
                    param.CurrentMemoryParameters.Data2 = Data2
                    param.CurrentMemoryParameters.Data3 = Data3
                    param.CurrentMemoryParameters.Data4 = Data4
                    param.CurrentMemoryParameters.DataMaxIndex = param.OscLoadStopAddr - param.OscLoadStartAddr

                    param.CurrentMemoryParameters.TimeStamps_ns(0) = 0

                    '*** Calculate remaining DAQ-times ***                
                    For i = 1 To (param.OscLoadStopAddr - param.OscLoadStartAddr)
                        param.CurrentMemoryParameters.TimeStamps_ns(i) = param.CurrentMemoryParameters.TimeStamps_ns(i - 1) + CULng((2 ^ param.LastMeasATE) * 10)
                    Next

                Else

                    ' Raw samples are appended after the current DataMaxIndex, with no filtering.
                    NextTriggerIdxOffset = param.CurrentMemoryParameters.DataMaxIndex + 1

                    For i = 0 To (param.OscLoadStopAddr - param.OscLoadStartAddr)                    ' loop from zero to 2^n
                        param.CurrentMemoryParameters.Data1(NextTriggerIdxOffset + i) = Data1(i)
                        param.CurrentMemoryParameters.Data2(NextTriggerIdxOffset + i) = Data2(i)
                        param.CurrentMemoryParameters.Data3(NextTriggerIdxOffset + i) = Data3(i)
                        param.CurrentMemoryParameters.Data4(NextTriggerIdxOffset + i) = Data4(i)

                        ' Each appended timestamp continues from the previous entry. For i = 0
                        ' that is the last sample already in the set, so the timeline continues
                        ' across loads.
                        param.CurrentMemoryParameters.TimeStamps_ns(NextTriggerIdxOffset + i) = param.CurrentMemoryParameters.TimeStamps_ns(NextTriggerIdxOffset + i - 1) + CULng((2 ^ param.LastMeasATE) * 10)
                    Next
                    param.CurrentMemoryParameters.DataMaxIndex = NextTriggerIdxOffset + param.OscLoadStopAddr - param.OscLoadStartAddr
                End If
            End If

            ' Everything from here on tags the loaded data set with the acquisition settings and
            ' with trigger registers read now, so later views and exports can interpret it.
            param.CurrentMemoryParameters.MemoryExponent = param.LastMeasMemoryExponent             ' This line is needed to define the masking for rising/falling edge.
            param.CurrentMemoryParameters.Data1PowerDOP = CByte(param.LastMeasStokesDOP)            ' Copy oscilloscope window parameters into the data-set. This is not a user interface parameter, but used internally to check if "Upsample Alignment" or "Downsample" is appropriate
            param.CurrentMemoryParameters.PowerLeftShift = param.RecPar.MemoryPowerLeftShift
            param.CurrentMemoryParameters.ATE = param.LastMeasATE
            param.CurrentMemoryParameters.NormalizationMode = param.LastMeasNormalization
            param.CurrentMemoryParameters.StokesPowerReference = param.PowerReference

            Comm.ReadRegister(param.DevPM, &H256, DummyUShort)
            param.CurrentMemoryParameters.SOPTriggerConfiguration = DummyUShort

            Comm.ReadRegister(param.DevPM, &H25B, DummyUShort)                 ' Get SOP-trigger threshold for display in memory-index       
            param.CurrentMemoryParameters.SOPTriggerThreshold = DummyUShort
            param.CurrentMemoryParameters.POWTriggerReference = param.PowerRef
            param.CurrentMemoryParameters.POWTriggerThreshold = param.PowerThresh
            Comm.ReadRegister(param.DevPM, &H25C, DummyUShort)
            param.CurrentMemoryParameters.TriggerGatingConfiguration = DummyUShort

            param.CurrentMemoryParameters.SOPTriggerPowerThreshold = param.RecPar.PowerThreshForSOPTRig

            Comm.ReadRegister(param.DevPM, &H2CA, DummyUShort)
            param.CurrentMemoryParameters.DUS_threshold = DummyUShort
            Comm.ReadRegister(param.DevPM, &H2CC, DummyUShort)
            param.CurrentMemoryParameters.DUS_MinATE = DummyUShort

            ' Maps the ratio code to the fraction of the trace taken before the trigger: 0 is one
            ' half, 1 is one quarter, and anything else is one eighth.
            If param.PM_PreTriggerRatio = 0 Then    'Before sending, PM_PreTriggerRatio was decremented by 1
                param.CurrentMemoryParameters.PreTriggerSamples = "0.5"
            ElseIf param.PM_PreTriggerRatio = 1 Then
                param.CurrentMemoryParameters.PreTriggerSamples = "0.25"
            Else
                param.CurrentMemoryParameters.PreTriggerSamples = "0.125"
            End If

            Dim d_triggersource As Double
            Dim S_triggersource As String

            Dim TriggerMode As Integer

            ' Converts the trigger setting to rad/s using a time unit of 10*Tau*2^ClkExp
            ' nanoseconds. The result is formatted with a k or M prefix; for example, 2,500,000
            ' becomes "2.50 Mrad/s".
            d_triggersource = param.RecPar.GUI_TriggerInRads / ((10 * param.GUI_Reference_Intern_Tau) * 2 ^ param.GUI_Reference_Intern_ClkExp / 1000 / 1000 / 1000) ' ns -> s
            If d_triggersource > 1000000.0 Then
                S_triggersource = Format((d_triggersource / 1000000.0), "0.00") & " Mrad/s"
            ElseIf d_triggersource > 1000.0 Then
                S_triggersource = Format((d_triggersource / 1000.0), "0.00") & " krad/s"
            Else : S_triggersource = Format((d_triggersource), "0.00") & " rad/s"
            End If

            ' SOP0state is only set in the single-marker branch, so other branches end with mode 0
            ' and an empty source string.
            TriggerMode = SOP0state

            ' The bits are tested in priority order: SOP, then external. With bit 4 alone,
            ' TriggerSourceString keeps its previous value.
            If (TriggerMode And 1) > 0 Then
                param.CurrentMemoryParameters.TriggerSourceString = "TriggerSource='SOP " & S_triggersource & "';"
            ElseIf (TriggerMode And 2) > 0 Then
                param.CurrentMemoryParameters.TriggerSourceString = "TriggerSource='EXT';"
            ElseIf (TriggerMode And 4) > 0 Then
                ' Trigger source AMP
            Else
                param.CurrentMemoryParameters.TriggerSourceString = ""
            End If

        End If '' Not BGW.CancellationPending Then
    End Sub
#End Region
    ''' <summary>
    ''' Clears and then reads the alarm register at &amp;H200. If any bit is set, it shows one
    ''' dialog listing the recognized causes, and it always returns the raw value. For example, a
    ''' value of 6 lists both overrange and underrange.
    ''' </summary>
    Public Function IsThereAnInterrupt(ByRef DevPM As DeviceParams) As UInt16
        Dim raw_data As UInt16 = 0
        ' Identify alarm status 

        Comm.WriteRegister(DevPM, &H200, 0)               ' address 0x200

        ' Reading after writing 0 means the returned bits reflect conditions present now, not a
        ' stale value.
        Comm.ReadRegister(DevPM, &H200, raw_data)         ' address 0x200

        ' Bits other than &H2, &H4 and &H10 still trigger the dialog, but only as the numeric
        ' value.
        If raw_data > 0 Then
            Dim msg = "Alarm condition present: " & raw_data
            If ((raw_data And &H2) > 0) Then
                msg = msg & vbCr & "Input power overrange."
            End If
            If ((raw_data And &H4) > 0) Then
                msg = msg & vbCr & "Input power underrange."
            End If
            If ((raw_data And &H10) > 0) Then
                msg = msg & vbCr & "Critical board temperature."
            End If
            MsgBox(msg)

        End If
        Return raw_data
    End Function

    ''' <summary>
    ''' Places frm at the center of the parent's client area in screen coordinates or, with no
    ''' parent, of the working area of the screen containing frm's current location.
    ''' </summary>
    Public Shared Sub CenterForm(ByVal frm As Form, Optional ByVal parent As Form = Nothing)
        Dim area As Rectangle
        If parent IsNot Nothing Then
            area = parent.RectangleToScreen(parent.ClientRectangle)
        Else
            area = Screen.FromPoint(frm.Location).WorkingArea
        End If
        ' Integer division keeps the position whole. For example, a 1920-wide area and a 400-wide
        ' form give x = Left + 760. A form larger than the area gets a negative offset.
        Dim x As Integer = area.Left + (area.Width - frm.Width) \ 2
        Dim y As Integer = area.Top + (area.Height - frm.Height) \ 2
        frm.Location = New Point(x, y)
    End Sub
End Class
