Imports System.IO

''' <summary>
''' Writes recorded data sets: the header that Form1.read_header parses back, and the records as
''' Form1.SaveData_BGW writes them (binary 16-byte records or CR-terminated text lines).
''' </summary>
Public Class PM_FileIO

    Public Const HeaderLength As Integer = 1024

    ''' <summary>
    ''' "# key=value;" lines ending in CR, padded with spaces to HeaderLength bytes, the last byte a
    ''' CR. The timestamp is TimeStampRef_10ns as a UTC date: milliseconds, then the rest in 10 ns
    ''' units times 10, as read_header takes it apart.
    ''' </summary>
    Public Sub Write_Header(ByRef sw As BinaryWriter, ByVal fp As Form1.FileParams)
        Dim Ticks As Long = CLng(fp.TimeStampRef_10ns \ 100000UL) * 10000L
        Dim Rest10ns As ULong = fp.TimeStampRef_10ns Mod 100000UL
        Dim TS As New DateTime(Ticks, DateTimeKind.Utc)
        Dim Lines As New List(Of String) From {
            "headerlength=" & HeaderLength & ";",
            "TimestampUTC='" & TS.ToString("yyyy-MM-dd HH:mm:ss.fff", Globalization.CultureInfo.InvariantCulture) & (Rest10ns * 10UL).ToString("000000") & "';",
            "ATE=" & fp.ATE & ";",
            "SamplePeriod_ns=" & fp.SamplingPeriod & ";",
            "ME=" & fp.MemoryExponent & ";",
            "Data1Name=" & If(fp.Data1PowerDOP = Form1.FileParams.Rec_Mode.noDOP_Power, "'Power'", "'DOP'") & ";",
            "PowerLeftShift=" & fp.PowerLeftShift & ";",
            "Normalization=" & fp.NormalizationMode & ";",
            "NonNormPowRef=" & fp.StokesPowerReference & ";",
            "TriggerGatingReg=" & fp.TriggerGatingConfiguration & ";",
            "DynamicUnderSampling=" & If(My.Settings.LastRecWasDUS, 1, 0) & ";",
            "DUSThreshold=" & fp.DUS_threshold & ";",
            "DUSMinATE=" & fp.DUS_MinATE & ";",
            "CyclicRecording=" & If(My.Settings.LastRecWasCyclic, 1, 0) & ";",
            "PreTriggerSamples=" & fp.PreTriggerSamples & ";",
            "SOPTriggerConfiguration=" & fp.SOPTriggerConfiguration & ";",
            "SOPTriggerThreshold=" & fp.SOPTriggerThreshold & ";",
            "SOPTriggerPowerThreshold=" & fp.SOPTriggerPowerThreshold & ";",
            "POWTriggerReference=" & fp.POWTriggerReference & ";",
            "POWTriggerThreshold=" & fp.POWTriggerThreshold & ";"}
        If Not String.IsNullOrEmpty(fp.TriggerSourceString) Then Lines.Add(fp.TriggerSourceString)

        Dim Header As String = ""
        For Each Line As String In Lines
            Header &= "# " & Line & vbCr
        Next
        Header = Header.PadRight(HeaderLength - 1) & vbCr
        sw.Write(Text.Encoding.ASCII.GetBytes(Header))
        fp.Headerlength = HeaderLength
    End Sub

    ''' <summary>
    ''' Writes records 0 .. DataMaxIndex to Form1.System_Filename, as text when its name ends in
    ''' ".txt", else binary. Called on the UI thread, so not through SaveData_BGW, whose progress
    ''' report throws there between worker passes.
    ''' </summary>
    Public Sub SaveData(ByVal fp As Form1.FileParams)
        fp.IsBinary = Not Form1.System_Filename.EndsWith(".txt")
        Using sw As New BinaryWriter(New FileStream(Form1.System_Filename, FileMode.Create))
            Write_Header(sw, fp)
            For i As Integer = 0 To fp.DataMaxIndex
                If fp.IsBinary Then
                    sw.Write(fp.TimeStamps_ns(i))
                    sw.Write(fp.Data1(i))
                    sw.Write(fp.Data2(i))
                    sw.Write(fp.Data3(i))
                    sw.Write(fp.Data4(i))
                Else
                    sw.Write(Text.Encoding.ASCII.GetBytes(CStr(fp.TimeStamps_ns(i)) & ",   " & CStr(fp.Data1(i)) & ",   " & CStr(fp.Data2(i)) & ",   " & CStr(fp.Data3(i)) & ",   " & CStr(fp.Data4(i)) & vbCr))
                End If
            Next
        End Using
    End Sub

End Class
