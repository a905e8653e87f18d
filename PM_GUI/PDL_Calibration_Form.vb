' Reads and writes polarization calibration data as MATLAB-style .m text files and shares it with
' the rest of the program through the matrices and lists on Form1.WP.DevTest. The sweep pair
' stores one calfreq_thz value plus one 4x4 PDLDkorr and one 4x4 DEPkorr matrix per frequency.
' SavePDLCalibration and Text2PDLCal handle a single set of MMinv, MMinv_shift, DUTDUT1, PDLDkorr
' and DEPkorr. SaveSout0, LoadSout0 and Text2Sout0 handle a list of 4-row Sout0 matrices. Writers
' emit CR-only line breaks and write matrix entries in invariant culture; each matrix reader finds
' a known name, takes row 0 from the text after "[" and reads the next three lines as rows 1 to 3,
' skipping % lines and any other unrecognised lines.
Imports System.Text.RegularExpressions
Imports MathNet.Numerics.LinearAlgebra
Imports MathNet.Numerics.LinearAlgebra.Double

Public Class PDL_Calibration_Form

    ''' <summary>
    ''' Replaces the frequency list and the two per-frequency matrix lists with the contents of a
    ''' file in the layout Save_PDLDkorr_DEPkorr_Sweep writes, and keeps the result only when all
    ''' three counts match.
    ''' </summary>
    Sub Load_PDLDkorr_DEPkorr_Sweep()
        ' With CheckFileExists off, a name that does not exist makes ReadAllLines throw; that
        ' exception is caught below, so the existing lists stay as they were.
        Dim openDialog As New OpenFileDialog() With {
            .CheckFileExists = False,
            .CheckPathExists = True,
            .AddExtension = True,
            .Filter = "Text File (*.m)|*.m|All Files (*.*)|*.*",
            .FilterIndex = 1
        }

        ' The lists are cleared only after a successful read, so a cancelled dialog or a failed
        ' read leaves the previous calibration in place.
        Dim fileSelected As Boolean = False
        Dim fileReadLines As String() = {""}

        If openDialog.ShowDialog() = DialogResult.OK Then
            Try
                fileReadLines = System.IO.File.ReadAllLines(openDialog.FileName)
                fileSelected = True
            Catch ex As Exception
                MsgBox("Error while parsing data from file:" & vbCr & ex.Message)
            End Try
        End If
        If fileSelected Then
            Dim fileData() As String
            Dim i As Integer

            Form1.WP.DevTest.mFreqList.Clear()
            Form1.WP.DevTest.CalPDL_PDLDkoppList.Clear()
            Form1.WP.DevTest.CalPDL_DEPkoppList.Clear()

            ' The loop variable is also advanced inside the matrix blocks, so the three row lines
            ' of a matrix are consumed and never tested as headers.
            For i = 0 To fileReadLines.Length - 1
                ' A fresh zero-filled matrix is created for each line, so each list entry is its
                ' own object and any token that fails to parse leaves 0 in its cell.
                Dim CalPDL As New DenseMatrix(4, 4)
                ' Splitting on "(" leaves the bare name in the first element, e.g.
                ' "PDLDkorr(:,:,2) = [" gives "PDLDkorr".
                fileData = Split(fileReadLines(i), "(")
                If fileData(0) = "calfreq_thz" Then ' Frequency information
                    ' Example: "calfreq_thz(2) = 193.5000;" gives " 193.5000;" after "=", which
                    ' becomes the single token "193.5000" once it is trimmed and "]" and ";" are
                    ' removed; only the first token is used.
                    fileData = Split(fileReadLines(i), "=")
                    fileData = Regex.Split(fileData(1).Trim().Replace("]", "").Replace(";", ""), "\s+")
                    Dim value As Double
                    ' Invariant culture with NumberStyles.Any reads "." as the decimal point
                    ' whatever the system locale, matching the writer; a value that fails to parse
                    ' adds nothing and so leads to the count mismatch below.
                    If Double.TryParse(fileData(0), System.Globalization.NumberStyles.Any, System.Globalization.CultureInfo.InvariantCulture, value) Then
                        Form1.WP.DevTest.mFreqList.Add(value)
                    End If
                End If
                ' fileData is reused, so after a calfreq line it holds number tokens and cannot
                ' match here; a line is handled by one branch at most.
                If fileData(0) = "DEPkorr" Then ' DEPkorr information
                    fileData = Split(fileReadLines(i), "[")
                    ' Row 0 comes from the text after "[", e.g. "[1.0     0.0     0.0     0.0;"
                    ' gives four tokens for columns 0 to 3; a row may hold at most four tokens.
                    fileData = Regex.Split(fileData(1).Trim().Replace("]", "").Replace(";", ""), "\s+")
                    Dim j As Integer
                    Dim value As Double
                    For j = 0 To fileData.Length - 1
                        If Double.TryParse(fileData(j), System.Globalization.NumberStyles.Any, System.Globalization.CultureInfo.InvariantCulture, value) Then
                            CalPDL(0, j) = value
                        End If
                    Next
                    ' Rows 1 to 3 come from the next three lines, which must exist after each
                    ' header line.
                    For j = 1 To 3
                        i = i + 1
                        fileData = Regex.Split(fileReadLines(i).Trim().Replace("]", "").Replace(";", ""), "\s+")
                        For k = 0 To fileData.Length - 1
                            Dim value2 As Double
                            If Double.TryParse(fileData(k), System.Globalization.NumberStyles.Any, System.Globalization.CultureInfo.InvariantCulture, value2) Then
                                CalPDL(j, k) = value2
                            End If
                        Next
                    Next
                    ' Entries are appended in file order, so the nth DEPkorr is paired with the
                    ' nth frequency by position; the index inside the parentheses is not read.
                    Form1.WP.DevTest.CalPDL_DEPkoppList.Add(CalPDL)
                End If
                ' Same parsing as the DEPkorr block, but the matrix goes to the PDLDkorr list.
                If fileData(0) = "PDLDkorr" Then ' PDLDkorr information
                    fileData = Split(fileReadLines(i), "[")
                    fileData = Regex.Split(fileData(1).Trim().Replace("]", "").Replace(";", ""), "\s+")
                    Dim j As Integer
                    Dim value As Double
                    For j = 0 To fileData.Length - 1
                        If Double.TryParse(fileData(j), System.Globalization.NumberStyles.Any, System.Globalization.CultureInfo.InvariantCulture, value) Then
                            CalPDL(0, j) = value
                        End If
                    Next
                    For j = 1 To 3
                        i = i + 1
                        fileData = Regex.Split(fileReadLines(i).Trim().Replace("]", "").Replace(";", ""), "\s+")
                        For k = 0 To fileData.Length - 1
                            Dim value2 As Double
                            If Double.TryParse(fileData(k), System.Globalization.NumberStyles.Any, System.Globalization.CultureInfo.InvariantCulture, value2) Then
                                CalPDL(j, k) = value2
                            End If
                        Next
                    Next
                    Form1.WP.DevTest.CalPDL_PDLDkoppList.Add(CalPDL)
                End If
            Next

            ' The counts are shown even when they match, so the user can check how many blocks
            ' were found.
            MsgBox("Result of calibration file parsing: " &
                   vbCr & "Number of Frequencies: " & Form1.WP.DevTest.mFreqList.Count &
                   vbCr & "Number of PDLDkorr Matrices: " & Form1.WP.DevTest.CalPDL_PDLDkoppList.Count &
                   vbCr & "Number of DEPkorr Matrices: " & Form1.WP.DevTest.CalPDL_DEPkoppList.Count)

            ' Example: 3 frequencies, 3 PDLDkorr and 2 DEPkorr matrices fail this test and all
            ' three lists are emptied, so this loader never leaves lists of unequal length.
            If (Form1.WP.DevTest.mFreqList.Count <> Form1.WP.DevTest.CalPDL_PDLDkoppList.Count) Or (Form1.WP.DevTest.mFreqList.Count <> Form1.WP.DevTest.CalPDL_DEPkoppList.Count) Then
                MsgBox("Error parsing calibration file: " &
                   vbCr & "Number of Frequencies: " & Form1.WP.DevTest.mFreqList.Count &
                   vbCr & "Number of PDLDkorr Matrices: " & Form1.WP.DevTest.CalPDL_PDLDkoppList.Count &
                   vbCr & "Number of DEPkorr Matrices: " & Form1.WP.DevTest.CalPDL_DEPkoppList.Count)
                Form1.WP.DevTest.mFreqList.Clear()
                Form1.WP.DevTest.CalPDL_PDLDkoppList.Clear()
                Form1.WP.DevTest.CalPDL_DEPkoppList.Clear()
            End If
        End If
    End Sub

    ''' <summary>
    ''' Writes each frequency in mFreqList with the PDLDkorr and DEPkorr matrices at the same index,
    ''' so both matrix lists need at least as many entries as the frequency list.
    ''' </summary>
    Sub Save_PDLDkorr_DEPkorr_Sweep()
        Dim trace_str As String
        Dim i As Integer
        Dim j As Integer
        Dim k As Integer

        Dim custsavedlg As New SaveFileDialog
        custsavedlg.Filter = "Text Files (*.m)|*.m"
        custsavedlg.Title = "Save Data As"

        If custsavedlg.ShowDialog = Windows.Forms.DialogResult.OK And (custsavedlg.FileName.Length > 0) Then

            ' FileMode.Create truncates an existing file of the same name.
            Dim fs As New IO.FileStream(custsavedlg.FileName, IO.FileMode.Create)
            Dim w As New IO.BinaryWriter(fs)
            ' Lines starting with % are comments in MATLAB, and the loaders skip them.
            trace_str = "%Data saved " & DateTime.UtcNow.ToString("yyyy/MM/dd HH:mm:ss") & " UTC" + Chr(13)
            ' BinaryWriter.Write(Char) writes each character encoded (UTF-8 by default) without
            ' the length prefix that Write(String) would add, so the file stays plain text; "°"
            ' takes two bytes.
            For i = 0 To trace_str.Length - 1
                w.Write(trace_str.Chars(i))
            Next i

            trace_str = "%Board temperature: " & Form1.WP.DevTest.CalTempDegrees.ToString("0.00") & " °C" + Chr(13)
            For i = 0 To trace_str.Length - 1
                w.Write(trace_str.Chars(i))
            Next i
            ' The extra CR leaves a blank line between the header and the data.
            w.Write(CChar(Chr(13)))

            For k = 0 To Form1.WP.DevTest.mFreqList.Count - 1

                ' The leading CR puts each entry on its own line, k + 1 gives MATLAB's 1-based
                ' index, and "000.0000" pads to three integer digits, e.g. 5.5 becomes "005.5000".
                trace_str = Chr(13) & "calfreq_thz(" & k + 1 & ") = " & Form1.WP.DevTest.mFreqList.Item(k).ToString("000.0000", System.Globalization.CultureInfo.InvariantCulture) & ";"
                For i = 0 To trace_str.Length - 1
                    w.Write(trace_str.Chars(i))
                Next i


                ' Columns are separated by five spaces and rows by ";", a CR and spaces; the
                ' loader trims whitespace, so the padding only aligns the rows under "[".
                trace_str = Chr(13) & "PDLDkorr(:,:," & k + 1 & ") = ["
                For i = 0 To 3
                    For j = 0 To 3
                        trace_str = trace_str & Form1.WP.DevTest.CalPDL_PDLDkoppList(k)(i, j).ToString("0.00000000", System.Globalization.CultureInfo.InvariantCulture)
                        If (j < 3) Then
                            trace_str = trace_str & "     "
                        End If
                    Next
                    ' Only the fourth row closes with "];", so each matrix spans exactly one
                    ' header line plus three row lines, which is what the loader consumes.
                    If i = 3 Then
                        trace_str = trace_str & "];"
                    Else
                        trace_str = trace_str & ";" & Chr(13) & "                   "
                    End If
                Next i
                For i = 0 To trace_str.Length - 1
                    w.Write(trace_str.Chars(i))
                Next i


                trace_str = Chr(13) & "DEPkorr(:,:," & k + 1 & ") = ["
                For i = 0 To 3
                    For j = 0 To 3
                        trace_str = trace_str & Form1.WP.DevTest.CalPDL_DEPkoppList(k)(i, j).ToString("0.00000000", System.Globalization.CultureInfo.InvariantCulture)
                        If (j < 3) Then
                            trace_str = trace_str & "     "
                        End If
                    Next
                    If i = 3 Then
                        trace_str = trace_str & "];"
                    Else
                        trace_str = trace_str & ";" & Chr(13) & "                   "
                    End If
                Next i
                For i = 0 To trace_str.Length - 1
                    w.Write(trace_str.Chars(i))
                Next i
                ' The trailing CR leaves a blank line between frequencies; blank lines match no
                ' name when loaded.
                w.Write(CChar(Chr(13)))
            Next k

            fs.Close()
            w.Close()
        End If
    End Sub

    ''' <summary>
    ''' Writes one calibration set in the layout Text2PDLCal reads back.
    ''' </summary>
    Sub SavePDLCalibration()
        Dim trace_str As String
        Dim i As Integer
        Dim j As Integer

        Dim custsavedlg As New SaveFileDialog
        custsavedlg.Filter = "Text Files (*.m)|*.m"
        custsavedlg.Title = "Save Data As"

        If custsavedlg.ShowDialog = Windows.Forms.DialogResult.OK And (custsavedlg.FileName.Length > 0) Then

            Dim fs As New IO.FileStream(custsavedlg.FileName, IO.FileMode.Create)
            Dim w As New IO.BinaryWriter(fs)
            trace_str = "%Data saved " & DateTime.UtcNow.ToString("yyyy/MM/dd HH:mm:ss") & " UTC" + Chr(13)
            For i = 0 To trace_str.Length - 1
                w.Write(trace_str.Chars(i))
            Next i

            trace_str = "%Board temperature: " & Form1.WP.DevTest.CalTempDegrees.ToString("0.00") & " °C" + Chr(13)
            For i = 0 To trace_str.Length - 1
                w.Write(trace_str.Chars(i))
            Next i

            ' The frequency and temperature go only into % comment lines, so Text2PDLCal does not
            ' restore them.
            trace_str = "%Cal. Frequency: " & Form1.WP.DevTest.CalFreqTHz.ToString("0.00") & " THz" + Chr(13)
            For i = 0 To trace_str.Length - 1
                w.Write(trace_str.Chars(i))
            Next i
            w.Write(CChar(Chr(13)))

            trace_str = Chr(13) & "MMinv = ["
            For i = 0 To 3
                For j = 0 To 3
                    ' Format "0" rounds each MMinv entry to a whole number, so any fractional part
                    ' is not stored.
                    trace_str = trace_str & Form1.WP.DevTest.CalMMinv(i, j).ToString("0", System.Globalization.CultureInfo.InvariantCulture)
                    If (j < 3) Then
                        trace_str = trace_str & "     "
                    End If
                Next
                If i = 3 Then
                    trace_str = trace_str & "];" 'lf is not in binary, cr is
                Else
                    trace_str = trace_str & ";" & Chr(13) & "         "
                End If
            Next i
            For i = 0 To trace_str.Length - 1
                w.Write(trace_str.Chars(i))
            Next i
            w.Write(CChar(Chr(13)))

            ' This line has no leading CR because the CR written after MMinv already starts a new
            ' line.
            trace_str = "MMinv_shift = " & Form1.WP.DevTest.CalMMinv_shift & ";"
            For i = 0 To trace_str.Length - 1
                w.Write(trace_str.Chars(i))
            Next i
            w.Write(CChar(Chr(13)))

            ' DUTDUT1, PDLDkorr and DEPkorr use the same eight-decimal, four-line layout as MMinv.
            trace_str = Chr(13) & "DUTDUT1 = ["
            For i = 0 To 3
                For j = 0 To 3
                    trace_str = trace_str & Form1.WP.DevTest.CalDUTDUT1(i, j).ToString("0.00000000", System.Globalization.CultureInfo.InvariantCulture)
                    If (j < 3) Then
                        trace_str = trace_str & "     "
                    End If
                Next
                If i = 3 Then
                    trace_str = trace_str & "];" 'lf is not in binary, cr is
                Else
                    trace_str = trace_str & ";" & Chr(13) & "           "
                End If
            Next i
            For i = 0 To trace_str.Length - 1
                w.Write(trace_str.Chars(i))
            Next i
            w.Write(CChar(Chr(13)))

            trace_str = Chr(13) & "PDLDkorr = ["
            For i = 0 To 3
                For j = 0 To 3
                    trace_str = trace_str & Form1.WP.DevTest.CalPDL_PDLDkopp(i, j).ToString("0.00000000", System.Globalization.CultureInfo.InvariantCulture)
                    If (j < 3) Then
                        trace_str = trace_str & "     "
                    End If
                Next
                If i = 3 Then
                    trace_str = trace_str & "];" 'lf is not in binary, cr is
                Else
                    trace_str = trace_str & ";" & Chr(13) & "           "
                End If
            Next i
            For i = 0 To trace_str.Length - 1
                w.Write(trace_str.Chars(i))
            Next i
            w.Write(CChar(Chr(13)))

            trace_str = Chr(13) & "DEPkorr = ["
            For i = 0 To 3
                For j = 0 To 3
                    trace_str = trace_str & Form1.WP.DevTest.CalPDL_DEPkopp(i, j).ToString("0.00000000", System.Globalization.CultureInfo.InvariantCulture)
                    If (j < 3) Then
                        trace_str = trace_str & "     "
                    End If
                Next
                If i = 3 Then
                    trace_str = trace_str & "];" 'lf is not in binary, cr is
                Else
                    trace_str = trace_str & ";" & Chr(13) & "           "
                End If
            Next i
            For i = 0 To trace_str.Length - 1
                w.Write(trace_str.Chars(i))
            Next i
            w.Write(CChar(Chr(13)))

            fs.Close()
            w.Close()
        End If
    End Sub

    ''' <summary>
    ''' Writes every matrix in the list as a 4-row block, using the first four rows and all columns
    ''' of each matrix.
    ''' </summary>
    Sub SaveSout0(ByRef Sout0 As List(Of DenseMatrix))
        Dim trace_str As String
        Dim i As Integer
        Dim j As Integer
        Dim k As Integer

        Dim custsavedlg As New SaveFileDialog
        custsavedlg.Filter = "Text Files (*.m)|*.m"
        custsavedlg.Title = "Save Data As"

        If custsavedlg.ShowDialog = Windows.Forms.DialogResult.OK And (custsavedlg.FileName.Length > 0) Then

            Dim fs As New IO.FileStream(custsavedlg.FileName, IO.FileMode.Create)
            Dim w As New IO.BinaryWriter(fs)
            trace_str = "%Data saved " & DateTime.UtcNow.ToString("yyyy/MM/dd HH:mm:ss") & " UTC" + Chr(13)
            For i = 0 To trace_str.Length - 1
                w.Write(trace_str.Chars(i))
            Next i
            w.Write(CChar(Chr(13)))

            For k = 0 To Sout0.Count - 1

                trace_str = Chr(13) & "Sout0(:,:," & k + 1 & ") = ["
                For i = 0 To 3
                    ' Columns are separated by nine spaces; the column count follows each matrix,
                    ' while Text2Sout0 reads back at most 14 columns.
                    For j = 0 To Sout0(k).ColumnCount - 1
                        trace_str = trace_str & Sout0(k)(i, j).ToString("0.00000000", System.Globalization.CultureInfo.InvariantCulture)
                        If (j < Sout0(k).ColumnCount - 1) Then
                            trace_str = trace_str & "         "
                        End If
                    Next
                    If i = 3 Then
                        trace_str = trace_str & "];"
                    Else
                        trace_str = trace_str & ";" & Chr(13) & "            "
                    End If
                Next i
                For i = 0 To trace_str.Length - 1
                    w.Write(trace_str.Chars(i))
                Next i
                ' The CR after each block leaves a blank line before the next Sout0 entry.
                w.Write(CChar(Chr(13)))
            Next k

            fs.Close()
            w.Close()
        End If
    End Sub

    ''' <summary>
    ''' The Try covers both the file read and Text2Sout0, so a parsing exception is shown in a
    ''' message box; since Text2Sout0 clears the list first, Sout0 then holds only the matrices
    ''' parsed before the failure.
    ''' </summary>
    Sub LoadSout0(ByRef Sout0 As List(Of DenseMatrix))
        Dim openDialog As New OpenFileDialog() With {
            .CheckFileExists = False,
            .CheckPathExists = True,
            .AddExtension = True,
            .Filter = "Text File (*.m)|*.m|All Files (*.*)|*.*",
            .FilterIndex = 1
        }

        If openDialog.ShowDialog() = DialogResult.OK Then
            Try
                Dim fileReadLines As String() = System.IO.File.ReadAllLines(openDialog.FileName)
                Text2Sout0(fileReadLines, Sout0)
            Catch ex As Exception
                MsgBox("Error while parsing data from file:" & vbCr & ex.Message)
            End Try
        End If
    End Sub

    ''' <summary>
    ''' Scans the lines for the single-set names and copies each matrix found into the existing
    ''' DevTest matrix; a name that does not appear leaves its target unchanged.
    ''' </summary>
    Sub Text2PDLCal(ByVal readLines As String())
        Dim fileData() As String
        Dim i As Integer
        For i = 0 To readLines.Length - 1
            Dim CalPDL As New DenseMatrix(4, 4)
            fileData = Split(readLines(i), "=")

            ' The space before "=" keeps this test from matching "MMinv_shift =" lines.
            If readLines(i).StartsWith("MMinv =") Then
                fileData = Split(readLines(i), "[")
                fileData = Regex.Split(fileData(1).Trim().Replace("]", "").Replace(";", ""), "\s+")
                Dim j As Integer
                Dim value As Double
                For j = 0 To fileData.Length - 1
                    ' MMinv tokens are parsed with the current culture settings, unlike the
                    ' invariant-culture parsing in the other blocks.
                    If Double.TryParse(fileData(j), value) Then
                        CalPDL(0, j) = value
                    End If
                Next
                For j = 1 To 3
                    ' Advancing i consumes the three row lines, so the StartsWith tests below see
                    ' the last row line and do not match it.
                    i = i + 1
                    fileData = Regex.Split(readLines(i).Trim().Replace("]", "").Replace(";", ""), "\s+")
                    For k = 0 To fileData.Length - 1
                        Dim value2 As Double
                        If Double.TryParse(fileData(k), value2) Then
                            CalPDL(j, k) = value2
                        End If
                    Next
                Next
                ' CopyTo writes the values into the existing CalMMinv object, so every holder of
                ' that reference sees the new values; the target must be 4x4.
                CalPDL.CopyTo(Form1.WP.DevTest.CalMMinv)
            End If

            If readLines(i).StartsWith("MMinv_shift =") Then
                ' Example: "MMinv_shift = 12;" becomes "MMinv_shift = 12", and splitting on "="
                ' leaves " 12" in the second element.
                fileData = Regex.Split(readLines(i).Trim().Replace("]", "").Replace(";", ""), "=")
                Dim value As Double
                If Double.TryParse(fileData(1), value) Then
                    ' CUShort rounds to the nearest whole number, with halves going to the even
                    ' value, and throws OverflowException outside 0 to 65535; nothing here catches
                    ' it.
                    Form1.WP.DevTest.CalMMinv_shift = CUShort(value)
                End If
            End If

            ' DUTDUT1, PDLDkorr and DEPkorr use the same four-line layout and are parsed in
            ' invariant culture.
            If readLines(i).StartsWith("DUTDUT1 =") Then
                fileData = Split(readLines(i), "[")
                fileData = Regex.Split(fileData(1).Trim().Replace("]", "").Replace(";", ""), "\s+")
                Dim j As Integer
                Dim value As Double
                For j = 0 To fileData.Length - 1
                    If Double.TryParse(fileData(j), System.Globalization.NumberStyles.Any, System.Globalization.CultureInfo.InvariantCulture, value) Then
                        CalPDL(0, j) = value
                    End If
                Next
                For j = 1 To 3
                    i = i + 1
                    fileData = Regex.Split(readLines(i).Trim().Replace("]", "").Replace(";", ""), "\s+")
                    For k = 0 To fileData.Length - 1
                        Dim value2 As Double
                        If Double.TryParse(fileData(k), System.Globalization.NumberStyles.Any, System.Globalization.CultureInfo.InvariantCulture, value2) Then
                            CalPDL(j, k) = value2
                        End If
                    Next
                Next
                CalPDL.CopyTo(Form1.WP.DevTest.CalDUTDUT1)
            End If

            If readLines(i).StartsWith("PDLDkorr =") Then
                fileData = Split(readLines(i), "[")
                fileData = Regex.Split(fileData(1).Trim().Replace("]", "").Replace(";", ""), "\s+")
                Dim j As Integer
                Dim value As Double
                For j = 0 To fileData.Length - 1
                    If Double.TryParse(fileData(j), System.Globalization.NumberStyles.Any, System.Globalization.CultureInfo.InvariantCulture, value) Then
                        CalPDL(0, j) = value
                    End If
                Next
                For j = 1 To 3
                    i = i + 1
                    fileData = Regex.Split(readLines(i).Trim().Replace("]", "").Replace(";", ""), "\s+")
                    For k = 0 To fileData.Length - 1
                        Dim value2 As Double
                        If Double.TryParse(fileData(k), System.Globalization.NumberStyles.Any, System.Globalization.CultureInfo.InvariantCulture, value2) Then
                            CalPDL(j, k) = value2
                        End If
                    Next
                Next
                CalPDL.CopyTo(Form1.WP.DevTest.CalPDL_PDLDkopp)
            End If

            If readLines(i).StartsWith("DEPkorr =") Then
                fileData = Split(readLines(i), "[")
                fileData = Regex.Split(fileData(1).Trim().Replace("]", "").Replace(";", ""), "\s+")
                Dim j As Integer
                Dim value As Double
                For j = 0 To fileData.Length - 1
                    If Double.TryParse(fileData(j), System.Globalization.NumberStyles.Any, System.Globalization.CultureInfo.InvariantCulture, value) Then
                        CalPDL(0, j) = value
                    End If
                Next
                For j = 1 To 3
                    i = i + 1
                    fileData = Regex.Split(readLines(i).Trim().Replace("]", "").Replace(";", ""), "\s+")
                    For k = 0 To fileData.Length - 1
                        Dim value2 As Double
                        If Double.TryParse(fileData(k), System.Globalization.NumberStyles.Any, System.Globalization.CultureInfo.InvariantCulture, value2) Then
                            CalPDL(j, k) = value2
                        End If
                    Next
                Next
                CalPDL.CopyTo(Form1.WP.DevTest.CalPDL_DEPkopp)
            End If
        Next
    End Sub

    ''' <summary>
    ''' Empties Sout0 and appends one 4x14 matrix for each "Sout0(" block, in file order.
    ''' </summary>
    Sub Text2Sout0(ByVal readLines As String(), ByRef Sout0 As List(Of DenseMatrix))
        Dim fileData() As String
        Dim i As Integer = 0
        Dim CalPDL As DenseMatrix
        Sout0.Clear()
        For i = 0 To readLines.Length - 1
            ' The width is fixed at 14 columns: rows with fewer tokens leave zeros on the right,
            ' and a row with more than 14 tokens indexes past the last column.
            CalPDL = New DenseMatrix(4, 14)
            fileData = Split(readLines(i), "=")

            ' Only the text before "=" is tested, so any line whose name starts with "Sout0("
            ' begins a block.
            If fileData(0).StartsWith("Sout0(") Then
                fileData = Split(readLines(i), "[")
                fileData = Regex.Split(fileData(1).Trim().Replace("]", "").Replace(";", ""), "\s+")
                Dim j As Integer
                Dim value As Double
                For j = 0 To fileData.Length - 1
                    If Double.TryParse(fileData(j), System.Globalization.NumberStyles.Any, System.Globalization.CultureInfo.InvariantCulture, value) Then
                        CalPDL(0, j) = value
                    End If
                Next
                For j = 1 To 3
                    i += 1
                    ' Each block needs three further lines after its header; i is advanced so
                    ' those lines are not tested again as headers.
                    fileData = Regex.Split(readLines(i).Trim().Replace("]", "").Replace(";", ""), "\s+")
                    For k = 0 To fileData.Length - 1
                        Dim value2 As Double
                        If Double.TryParse(fileData(k), System.Globalization.NumberStyles.Any, System.Globalization.CultureInfo.InvariantCulture, value2) Then
                            CalPDL(j, k) = value2
                        End If
                    Next
                Next
                Sout0.Add(CalPDL)
            End If
        Next
    End Sub

End Class
