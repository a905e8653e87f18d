' Loads a recorded measurement file into WP.CurrentMemoryParameters as a timestamp array plus four
' 16-bit data channels. read_header first parses the text header, a run of CR-terminated
' "key=value" lines, into a FileParams, which also records whether the file is binary or text.
' Daten_laden_FromFile then reopens the file and decodes the body according to that flag, using
' header fields such as Headerlength, PowerLeftShift and SamplingPeriod. getNumeric turns header
' values into integers, and DataMaxIndex records the last filled sample index.
Imports FTD2XX_NET
Imports FTD3XXWU_NET
Imports System.Runtime.InteropServices
Imports System.Math
Imports System.Numerics
Imports System.IO.Ports
Imports System.IO
Imports System.Windows.Forms.DataVisualization.Charting
Imports MathNet.Numerics

Partial Public Class Form1
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Reads System_Filename in two passes: the header goes through its own stream, and the data
    ''' goes through a second stream. Text files are read a third time, whole, through
    ''' File.ReadAllLines.
    ''' </summary>
    Public Sub Daten_laden_FromFile()
        Dim Punkt As String = System.Globalization.CultureInfo.CurrentCulture.NumberFormat.NumberDecimalSeparator
        Dim ReadingStartIndex As Integer

        Dim fs_UR As System.IO.FileStream = Nothing
        ' This stream is closed again before the body is read, so the header pass leaves no open
        ' handle behind.
        Try
            fs_UR = New System.IO.FileStream(System_Filename, FileMode.Open, FileAccess.Read)
            Dim sr_UR As New System.IO.BinaryReader(fs_UR)
            WP.CurrentMemoryParameters = read_header(sr_UR)
            fs_UR.Close()
            sr_UR.Close()
        Catch ex As Exception
            If fs_UR IsNot Nothing Then fs_UR.Close()
            MsgBox(ex.ToString)
            Exit Sub
        End Try

        ' Provisional size from the header's ME field: ME = 20 gives 1,048,576 slots. Both
        ' branches below size the arrays again from the file contents.
        ReadingStartIndex = CInt(2 ^ WP.CurrentMemoryParameters.MemoryExponent)

        ReDim WP.CurrentMemoryParameters.Data1(0 To ReadingStartIndex - 1)
        ReDim WP.CurrentMemoryParameters.Data2(0 To ReadingStartIndex - 1)
        ReDim WP.CurrentMemoryParameters.Data3(0 To ReadingStartIndex - 1)
        ReDim WP.CurrentMemoryParameters.Data4(0 To ReadingStartIndex - 1)
        ReDim WP.CurrentMemoryParameters.TimeStamps_ns(0 To ReadingStartIndex - 1)

        ' The wait cursor and RegTransferActive stay set for the whole load. The Finally block
        ' restores both whether decoding succeeds or throws.
        Cursor = Cursors.WaitCursor
        RegTransferActive = True
        Dim fs As New System.IO.FileStream(System_Filename, FileMode.Open, FileAccess.Read)
        Dim Dateilaenge As Long = WP.CurrentMemoryParameters.Headerlength

        Dim sr As New System.IO.BinaryReader(fs)
        Dim i As Integer = 0
        ' This Try has no Catch, so a parse or conversion error leaves the partly filled arrays in
        ' place. The exception still propagates to the caller after Finally runs.
        Try
        If WP.CurrentMemoryParameters.IsBinary Then
            'Daten im binären Format aus .bin Dateien lesen
            sr.BaseStream.Position = WP.CurrentMemoryParameters.Headerlength
            Dim Temp_reading As UInt16 = 0
            Dim Temp As UInt64 = 0
            ' The count is taken from the full file length, header included, so it is an upper
            ' bound. For example, a 1024-byte header followed by ten records gives 1184 bytes, 74
            ' slots, and DataMaxIndex 9.
            Dim Anzahl_Messpunkte As Integer = CInt(Ceiling(sr.BaseStream.Length / 16))
            ReDim WP.CurrentMemoryParameters.TimeStamps_ns(0 To Anzahl_Messpunkte - 1)
            ReDim WP.CurrentMemoryParameters.Data1(0 To Anzahl_Messpunkte - 1)
            ReDim WP.CurrentMemoryParameters.Data2(0 To Anzahl_Messpunkte - 1)
            ReDim WP.CurrentMemoryParameters.Data3(0 To Anzahl_Messpunkte - 1)
            ReDim WP.CurrentMemoryParameters.Data4(0 To Anzahl_Messpunkte - 1)

            ' Each record is 16 bytes: an 8-byte timestamp followed by four 2-byte channel values.
            ' The loop stops once fewer than 16 bytes remain, so a trailing partial record is
            ' ignored.
            While sr.BaseStream.Position <= (sr.BaseStream.Length - 16)
                ' Bytes are combined least significant first. For example, bytes 10 27 followed by
                ' six zeros give 0x2710 = 10000.
                Temp = CULng(sr.ReadByte + sr.ReadByte * 2 ^ 8 + sr.ReadByte * 2 ^ 16 + sr.ReadByte * 2 ^ 24 + sr.ReadByte * 2 ^ 32 + sr.ReadByte * 2 ^ 40 + sr.ReadByte * 2 ^ 48 + sr.ReadByte * 2 ^ 56)

                WP.CurrentMemoryParameters.TimeStamps_ns(i) = Temp  'Timestamp einspeichern

                ' Low byte comes first, so the bytes 34 12 give 0x1234 = 4660.
                Temp_reading = CUShort(sr.ReadByte + sr.ReadByte * 2 ^ 8)
                WP.CurrentMemoryParameters.Data1(i) = Temp_reading
                Temp_reading = CUShort(sr.ReadByte + sr.ReadByte * 2 ^ 8)
                WP.CurrentMemoryParameters.Data2(i) = Temp_reading
                Temp_reading = CUShort(sr.ReadByte + sr.ReadByte * 2 ^ 8)
                WP.CurrentMemoryParameters.Data3(i) = Temp_reading
                Temp_reading = CUShort(sr.ReadByte + sr.ReadByte * 2 ^ 8)
                WP.CurrentMemoryParameters.Data4(i) = Temp_reading
                i = i + 1                                               'In Punktzähler hochzählen
            End While

        Else
            'Daten im Text-Format aus .txt Dateien lesen
            Dim lines() As String = IO.File.ReadAllLines(System_Filename)
            ReDim WP.CurrentMemoryParameters.TimeStamps_ns(0 To lines.Length - 1)
            ReDim WP.CurrentMemoryParameters.Data1(0 To lines.Length - 1)
            ReDim WP.CurrentMemoryParameters.Data2(0 To lines.Length - 1)
            ReDim WP.CurrentMemoryParameters.Data3(0 To lines.Length - 1)
            ReDim WP.CurrentMemoryParameters.Data4(0 To lines.Length - 1)
            For Each line In lines
                Dim Werte() As String
                If line.StartsWith("#") = False Then
                    Werte = Split(line, ",")
                    ' Any "." in the line selects the scaled decimal format. Lines without a "."
                    ' are read as raw integers.
                    If line.Contains(".") Then
                        If IsNumeric(Werte(0)) Then WP.CurrentMemoryParameters.TimeStamps_ns(i) = CULng(Werte(0))
                        If IsNumeric(Werte(1)) Then
                            ' The "." is swapped for the current culture's decimal separator, so
                            ' CDbl parses the value correctly where the separator is a comma.
                            Werte(1) = Werte(1).Replace(".", Punkt)
                            ' Column 1 is multiplied by 1000 and shifted by PowerLeftShift. For
                            ' example, 0.5 with PowerLeftShift 2 gives 0.5 × 1000 × 4 = 2000.
                            WP.CurrentMemoryParameters.Data1(i) = CUShort(CDbl(Werte(1)) * 1000 * 2 ^ WP.CurrentMemoryParameters.PowerLeftShift)
                        End If
                        If IsNumeric(Werte(2)) Then
                            Werte(2) = Werte(2).Replace(".", Punkt)
                            ' Maps a value in -1..1 to offset binary and caps it at 65535. For
                            ' example, -1 becomes 0, 0.5 becomes 49152, and 1 becomes 65536, which
                            ' the cap turns into 65535.
                            WP.CurrentMemoryParameters.Data2(i) = CUShort(Min(CDbl(Werte(2)) * 2 ^ 15 + 2 ^ 15, CDbl(UShort.MaxValue)))
                        End If
                        If IsNumeric(Werte(3)) Then
                            Werte(3) = Werte(3).Replace(".", Punkt)
                            WP.CurrentMemoryParameters.Data3(i) = CUShort(Min(CDbl(Werte(3)) * 2 ^ 15 + 2 ^ 15, CDbl(UShort.MaxValue)))
                        End If
                        If IsNumeric(Werte(4)) Then
                            Werte(4) = Werte(4).Replace(".", Punkt)
                            WP.CurrentMemoryParameters.Data4(i) = CUShort(Min(CDbl(Werte(4)) * 2 ^ 15 + 2 ^ 15, CDbl(UShort.MaxValue)))
                        End If
                        i += 1                                               'In Punktzähler hochzählen
                    Else
                        ' Integer rows with five or more fields carry their own timestamp; the
                        ' first five columns are copied unconverted.
                        If Werte.Length >= 5 Then
                            If IsNumeric(Werte(0)) Then WP.CurrentMemoryParameters.TimeStamps_ns(i) = CULng(Werte(0))
                            If IsNumeric(Werte(1)) Then WP.CurrentMemoryParameters.Data1(i) = CUShort(Werte(1))
                            If IsNumeric(Werte(2)) Then WP.CurrentMemoryParameters.Data2(i) = CUShort(Werte(2))
                            If IsNumeric(Werte(3)) Then WP.CurrentMemoryParameters.Data3(i) = CUShort(Werte(3))
                            If IsNumeric(Werte(4)) Then WP.CurrentMemoryParameters.Data4(i) = CUShort(Werte(4))
                            i += 1                                               'In Punktzähler hochzählen
                        ElseIf Werte.Length >= 4 Then 'If samples/sec < 87 the timestamp is missing and has to be generated here as the list counter, each having the period of WP.CurrentMemoryParameters.SamplingPeriod)
                            If IsNumeric(Werte(0)) Then
                                ' Four-field rows get a generated timestamp of 0 for the first row
                                ' and the previous timestamp plus SamplingPeriod after that. For
                                ' example, a period of 1000 gives 0, 1000, 2000. Rows whose first
                                ' value is 65280 (256*255) or more, and rows with fewer than four
                                ' fields, are dropped without advancing i.
                                If CUShort(Werte(0)) < 256 * 255 Then

                                    If i = 0 Then
                                        WP.CurrentMemoryParameters.TimeStamps_ns(0) = 0
                                    Else
                                        WP.CurrentMemoryParameters.TimeStamps_ns(i) = Convert.ToUInt64(WP.CurrentMemoryParameters.TimeStamps_ns(i - 1) + WP.CurrentMemoryParameters.SamplingPeriod)
                                    End If

                                    WP.CurrentMemoryParameters.Data1(i) = CUShort(Werte(0))
                                    If IsNumeric(Werte(1)) Then WP.CurrentMemoryParameters.Data2(i) = CUShort(Werte(1))
                                    If IsNumeric(Werte(2)) Then WP.CurrentMemoryParameters.Data3(i) = CUShort(Werte(2))
                                    If IsNumeric(Werte(3)) Then WP.CurrentMemoryParameters.Data4(i) = CUShort(Werte(3))
                                    i += 1                                               'In Punktzähler hochzählen
                                End If
                            End If
                        End If
                    End If
                End If
            Next
            WP.CurrentMemoryParameters.DataMaxIndex = i - 1
        End If

        ' i counts the samples stored, so an empty body yields DataMaxIndex = -1. Any slots above
        ' this index are unused.
        WP.CurrentMemoryParameters.DataMaxIndex = i - 1         'Höchsten vorhandenen index des Speicherarrays festhalten
        Finally
        fs.Close()
        sr.Close()
        Cursor = Cursors.Default
        RegTransferActive = False
        End Try
    End Sub


    ''' <summary>
    ''' Removes trailing non-digit characters one at a time, then converts what is left. For
    ''' example, "1024;" becomes 1024. Only trailing junk is removed, so "12ab3" returns 0, and a
    ''' value with no leading digits, such as "'Power'", also returns 0. Expects a non-empty string.
    ''' </summary>
    Private Function getNumeric(ByVal EinString As String) As Integer
        Dim Restring As String = EinString
        Dim Rewert As Integer = 0
        While Not IsNumeric(Restring(Restring.Length - 1)) And Restring.Length > 1
            Restring = Mid(Restring, 1, Restring.Length - 1)
        End While
        If IsNumeric(Restring) Then Rewert = CInt(Restring)
        Return Rewert
    End Function

    ''' <summary>
    ''' Parses header lines from sr until Headerlength bytes have been consumed. Recognised keys are
    ''' copied into a fresh FileParams, and unknown keys are ignored. The stream is left positioned
    ''' at the end of the header.
    ''' </summary>
    Public Function read_header(ByRef sr As System.IO.BinaryReader) As FileParams
        Dim TEMP_FileParams As New FileParams
        ' The extension test is case-sensitive and compares the last four characters of
        ' System_Filename. Any other extension returns Nothing before a single byte is read.
        If Mid(System_Filename, System_Filename.Length - 3) = ".txt" Then
            TEMP_FileParams.IsBinary = False
        ElseIf Mid(System_Filename, System_Filename.Length - 3) = ".bin" Then
            TEMP_FileParams.IsBinary = True
        Else
            Return Nothing      'Wenn die Dateiendung nicht passt, dann Empty Return
        End If

        TEMP_FileParams.TimeStampRefGUI_10ns = 0
        Dim tempbyte As Byte
        Dim Valid As Boolean = True
        Dim LenPart() As String
        Dim line As String
        ' Acts as the read limit until a headerlength key replaces it.
        Dim Headerlength As Integer = 1024
        Dim rec_length As Integer = 0
        ' Both flags are cleared on every header read, so they reflect only the file being loaded
        ' now.
        My.Settings.LastRecWasDUS = False
        My.Settings.LastRecWasCyclic = False
        While Valid = True
            tempbyte = 0
            line = ""
            ' Bytes are read one at a time, each taken as a single character. A line ends at CR
            ' (13) or when the byte budget runs out, so the CR stays in the line.
            While tempbyte <> 13 And rec_length < Headerlength  'while not carriage return.
                tempbyte = sr.ReadByte()
                rec_length += 1
                line += ChrW(tempbyte)
            End While
            ' Only LF is removed here. Values that are kept as text strip Chr(13) themselves, and
            ' getNumeric drops it as trailing junk.
            line = line.Replace(Chr(10), "")
            LenPart = Split(line, "=")
            ' Removes leading and trailing "#" and spaces, so "# ME" and "ME" match the same key.
            LenPart(0) = LenPart(0).Trim("#"c, " "c)

            ' Updating Headerlength here changes where the outer loop stops, so the bytes consumed
            ' end up equal to the declared header length.
            If LenPart(0) = "headerlength" Then
                Headerlength = getNumeric(LenPart(1))
            End If
            If LenPart(0) = "TimestampUTC" Or LenPart(0) = "Timestamp" Then
                Dim tempstr As String = LenPart(1)
                tempstr = tempstr.Replace(";", "").Replace(Chr(13), "").Replace("'", "")
                ' The part after "." is split into milliseconds and a remainder. For example, the
                ' fraction "123456789" gives TS_ms "123" and TS10ns "456789".
                Dim TSparts() As String = Split(tempstr, ".")
                Dim TS10ns As String = "0"
                Dim TS_ms As String = "000"
                If TSparts.Length > 1 Then
                    TS_ms = TSparts(1)
                    If TS_ms.Length > 3 Then
                        TS10ns = TS_ms.Substring(3)
                        TS_ms = TS_ms.Substring(0, 3)
                    End If
                End If

                Dim TS As DateTime
                ' Exactly two colons means hh:mm:ss, with milliseconds appended after a ".". Any
                ' other count takes the last colon as the seconds/fraction separator instead.
                If tempstr.Length - tempstr.Replace(":", "").Length = 2 Then
                    TS = Convert.ToDateTime(TSparts(0) + "." + TS_ms)
                Else
                    Dim hh As Integer = TSparts(0).LastIndexOf(":")
                    TSparts(0) = TSparts(0).Remove(hh, 1).Insert(hh, ".")
                    TS = Convert.ToDateTime(TSparts(0))
                End If
                ' "UTC" keys are tagged as UTC and the others as local time. ToUniversalTime then
                ' converts only the local ones, so both end up in UTC.
                If LenPart(0) = "TimestampUTC" Then
                    TS = DateTime.SpecifyKind(TS, DateTimeKind.Utc)
                Else
                    TS = DateTime.SpecifyKind(TS, DateTimeKind.Local)
                End If
                TS = TS.ToUniversalTime
                ' Ticks are 100 ns, so multiplying by 10 gives 10 ns units. The remainder digits
                ' are added after integer division by 10: "456789" adds 45678.
                TEMP_FileParams.TimeStampRef_10ns = CULng(TS.Ticks) * 10UL + CULng(Math.Floor(getNumeric(TS10ns) / 10))
            End If

            ' Same parsing as above but always uses the "." join and stores the result in
            ' TimeStampRefGUI_10ns. That field is 0 when the key is absent.
            If LenPart(0) = "TimestampUTC_Win" Or LenPart(0) = "Timestamp_Win" Then
                Dim tempstr As String = LenPart(1)
                tempstr = tempstr.Replace(";", "").Replace(Chr(13), "").Replace("'", "")
                Dim TSparts() As String = Split(tempstr, ".")
                Dim TS10ns As String = "0"
                Dim TS_ms As String = "000"
                If TSparts.Count > 1 Then
                    TS_ms = TSparts(1)
                    If TS_ms.Length > 3 Then
                        TS10ns = TS_ms.Substring(3)
                        TS_ms = TS_ms.Substring(0, 3)
                    End If
                End If

                Dim TS As DateTime = Convert.ToDateTime(TSparts(0) + "." + TS_ms)
                If LenPart(0) = "TimestampUTC_Win" Then
                    TS = DateTime.SpecifyKind(TS, DateTimeKind.Utc)
                Else
                    TS = DateTime.SpecifyKind(TS, DateTimeKind.Local)
                End If
                TS = TS.ToUniversalTime
                TEMP_FileParams.TimeStampRefGUI_10ns = CULng(TS.Ticks) * 10UL + CULng(Math.Floor(getNumeric(TS10ns) / 10))
            End If

            If LenPart(0) = "ATE" Then
                TEMP_FileParams.ATE = getNumeric(LenPart(1))
            End If

            If LenPart(0) = "SamplePeriod_ns" Then
                TEMP_FileParams.SamplingPeriod = getNumeric(LenPart(1))
            End If

            If LenPart(0) = "ME" Then
                TEMP_FileParams.MemoryExponent = getNumeric(LenPart(1))
            End If

            If LenPart(0) = "Data1Name" Then
                ' The comparison includes the quotes, so only a value beginning with 'Power'
                ' selects noDOP_Power. Every other value selects DOP.
                If Mid(LenPart(1), 1, 7) = "'Power'" Then
                    TEMP_FileParams.Data1PowerDOP = FileParams.Rec_Mode.noDOP_Power
                Else
                    TEMP_FileParams.Data1PowerDOP = FileParams.Rec_Mode.DOP
                End If
            End If

            If LenPart(0) = "PowerLeftShift" Then
                TEMP_FileParams.PowerLeftShift = getNumeric(LenPart(1))
            End If

            If LenPart(0) = "Normalization" Then
                TEMP_FileParams.NormalizationMode = getNumeric(LenPart(1))
            End If

            If LenPart(0) = "NonNormPowRef" Then
                TEMP_FileParams.StokesPowerReference = getNumeric(LenPart(1))
            End If

            If LenPart(0) = "TriggerGatingReg" Then
                TEMP_FileParams.TriggerGatingConfiguration = getNumeric(LenPart(1))
            End If

            If LenPart(0) = "DynamicUnderSampling" Then
                ' Any positive value sets the application setting. Because the flag was cleared
                ' earlier, a header without the key leaves it False.
                If getNumeric(LenPart(1)) > 0 Then My.Settings.LastRecWasDUS = True
            End If
            If LenPart(0) = "DUSThreshold" Then
                TEMP_FileParams.DUS_threshold = getNumeric(LenPart(1))
            End If
            If LenPart(0) = "DUSMinATE" Then
                TEMP_FileParams.DUS_MinATE = getNumeric(LenPart(1))
            End If

            If LenPart(0) = "CyclicRecording" Then
                If getNumeric(LenPart(1)) > 0 Then My.Settings.LastRecWasCyclic = True
            End If

            If LenPart(0) = "PreTriggerSamples" Then
                ' Kept as text, with only ";" and CR removed.
                TEMP_FileParams.PreTriggerSamples = LenPart(1).Replace(";", "").Replace(Chr(13), "")
            End If

            If LenPart(0) = "TriggerSource" Then
                ' Stores the whole "TriggerSource=value" pair, key included.
                TEMP_FileParams.TriggerSourceString = LenPart(0) + "=" + LenPart(1).Replace(Chr(13), "")
            End If
            If LenPart(0) = "SOPTriggerConfiguration" Then
                TEMP_FileParams.SOPTriggerConfiguration = getNumeric(LenPart(1))
            End If
            If LenPart(0) = "SOPTriggerThreshold" Then
                TEMP_FileParams.SOPTriggerThreshold = getNumeric(LenPart(1))
            End If
            If LenPart(0) = "SOPTriggerPowerThreshold" Then
                TEMP_FileParams.SOPTriggerPowerThreshold = getNumeric(LenPart(1))
            End If
            If LenPart(0) = "POWTriggerReference" Then
                TEMP_FileParams.POWTriggerReference = getNumeric(LenPart(1))
            End If
            If LenPart(0) = "POWTriggerThreshold" Then
                TEMP_FileParams.POWTriggerThreshold = getNumeric(LenPart(1))
            End If

            ' The inner loop never reads past Headerlength, so this ends parsing with exactly that
            ' many bytes consumed.
            If rec_length >= Headerlength Then
                Valid = False
            End If
        End While

        TEMP_FileParams.Headerlength = Headerlength
        read_header = TEMP_FileParams

    End Function

    ''' <summary>
    ''' Lets other code switch the form's cursor to busy and back to default.
    ''' </summary>
    Public Sub Wait_Cursor()
        Cursor = Cursors.WaitCursor
    End Sub
    Public Sub Default_Cursor()
        Cursor = Cursors.Default
    End Sub
End Class
