' Tunes and calibrates hardware through the shared Comm register interface, working on a power
' meter (param.DevPM) and on param.DevEPS. The two PDL search routines each move one DAC entry,
' writing it to DevEPS at register 50 + iSect*2 + iUpsmc offset by 8192. They read back power from
' two DevPM registers and stop when BGW reports cancellation. ResetDarkCurrent stores amplifier
' readings into per-mode registers while RegATE is held at 23. SaveCalToFile writes the device's
' 4x4 matrix and shift as text, and LoadCalFromFile parses that text with Text2MMinv and writes it
' back to the device.
Imports System.ComponentModel
Imports System.IO
Imports System.Text
Imports System.Threading
Imports FTD2XX_NET
Imports FTD3XXWU_NET
Imports MathNet.Numerics
Imports MathNet.Numerics.LinearAlgebra.Double

Partial Public Class Form1
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Line search on one DAC entry, first downward (Loop3 = -1), then upward (+1). Each step is
    ''' kept while MaxMin*power keeps falling, so MaxMin = +1 seeks a power minimum and -1 a
    ''' maximum. The first step that does not improve is undone and ends that direction. Example:
    ''' MaxMin = 1, StepWidth = 50, start 100: it tries 50, then 0 while the power drops, and
    ''' restores the last kept value once it does not.
    ''' </summary>
    Private Function PDL_Festschritt(ByRef param As WorkParameters, ByRef DacValueArr(,) As Integer, iSect As Integer, iUpsmc As Integer, MaxMin As Integer, StepWidth As Integer, StepPause As Integer) As Integer
        'scanning over voltage

        Dim PowerTemp As Double
        Dim Active As Boolean = False
        Dim Loop2 As Integer
        Dim Loop3 As Integer

        Dim PowerOld As Double
        Dim MaxDac As Integer = 0

        ' Loop3 goes -1, then +1, and the outer loop ends when it reaches 3.
        Loop3 = -1

        Do

            Active = False
            'X1 ändern Power X2 ermitteln
            Do While Not Active

                DebugString = Loop2 & " " & MaxMin & " " & iSect & " " & iUpsmc & " " & Loop3 & " X1"
                ' Remembers the value before the step, so a step that does not improve can be
                ' restored.
                MaxDac = DacValueArr(iSect, iUpsmc)
                DacValueArr(iSect, iUpsmc) = DacValueArr(iSect, iUpsmc) + Loop3 * StepWidth
                ' Clamps to ±6000, so the value written (8192 + DAC) stays within 2192..14192.
                DacValueArr(iSect, iUpsmc) = Math.Min(6000, DacValueArr(iSect, iUpsmc))
                DacValueArr(iSect, iUpsmc) = Math.Max(-6000, DacValueArr(iSect, iUpsmc))
                DebugString = Loop2 & " " & MaxMin & " " & iSect & " " & iUpsmc & " " & Loop3 & " X2"
                Comm.ReadRegister(param.DevPM, RegCurrentPowerInuW, DummyUShort)
                Comm.ReadRegister(param.DevPM, 523, DummyUShort2)
                ' Power reading taken before the new value is written, so it belongs to the
                ' previous setting. The integer part comes from one register and the 1/65536
                ' fraction from register 523, e.g. 12 and 32768 give 12.5.
                PowerTemp = DummyUShort + DummyUShort2 / 65536
                ' Register address pairs section and sub-index, e.g. iSect = 3, iUpsmc = 1 writes
                ' register 57.
                Comm.WriteRegister(param.DevEPS, 50 + iSect * 2 + iUpsmc, 8192 + DacValueArr(iSect, iUpsmc))
                Thread.Sleep(Math.Max(1, StepPause))
                Comm.ReadRegister(param.DevPM, RegCurrentPowerInuW, DummyUShort)
                Comm.ReadRegister(param.DevPM, 523, DummyUShort2)
                PowerOld = DummyUShort + DummyUShort2 / 65536

                DebugString = Loop2 & " " & MaxMin & " " & iSect & " " & iUpsmc & " " & Loop3 & " X3"
                ' Improvement test: with MaxMin = 1, a lower new power is kept and becomes the
                ' reference for the next step.
                If MaxMin * PowerOld < MaxMin * PowerTemp Then  'new Value worse than old
                    PowerTemp = PowerOld
                Else
                    DebugString = Loop2 & " " & MaxMin & " " & iSect & " " & iUpsmc & " " & Loop3 & " X4"
                    ' Undoes the last step in both the array and the device.
                    DacValueArr(iSect, iUpsmc) = MaxDac
                    Comm.WriteRegister(param.DevEPS, 50 + iSect * 2 + iUpsmc, 8192 + MaxDac)
                    Thread.Sleep(Math.Max(1, StepPause))
                    Active = True
                    DebugString = Loop2 & " " & MaxMin & " " & iSect & " " & iUpsmc & " " & Loop3 & " X5"
                    Thread.Sleep(10)

                End If
                ' Records the best power seen, the lowest for MaxMin > 0 and the highest
                ' otherwise.
                If MaxMin > 0 Then
                    If PowerTemp < param.DevTest.MinIntDac Then
                        param.DevTest.MinIntDac = PowerTemp
                    End If
                Else
                    If PowerTemp > param.DevTest.MaxIntDac Then
                        param.DevTest.MaxIntDac = PowerTemp
                    End If
                End If


                ' Leaves only the inner loop; the outer loop still advances Loop3.
                If BGW.CancellationPending Then Exit Do
            Loop
            Loop3 += +2
        Loop While Loop3 <= +1

        Return 1
    End Function
    ''' <summary>
    ''' Gradient search on one DAC entry. It probes +StepWidth and -StepWidth around the current
    ''' value and moves by a step proportional to the power difference. It stops when the step
    ''' changes sign, when the value passes ±6000, or on cancellation.
    ''' </summary>
    Public Function PDL_Gradientenschritt(ByRef param As WorkParameters, ByRef DacValueArr(,) As Integer, iSect As Integer, iUpsmc As Integer, MaxMin As Integer, StepWidth As Integer, StepPause As Integer) As Integer

        Dim ErrCode As Integer
        Dim Maxdac = 6000


        Dim Active As Boolean = False
        Dim Powerold = 0
        Dim Powertemp As Double
        Dim Powerdone As Double
        Dim DacValueArr3(7, 1) As Integer


        ' Arrays are reference types, so this assignment shares the caller's array, and every
        ' update below also changes DacValueArr.
        DacValueArr3 = DacValueArr

        Dim MyCounter = 0
        Active = False

        Do While Not Active
            Comm.WriteRegister(param.DevEPS, 50 + iSect * 2 + iUpsmc, 8192 + DacValueArr3(iSect, iUpsmc) + StepWidth)
            Thread.Sleep(StepPause)
            Comm.ReadRegister(param.DevPM, RegCurrentPowerInuW, DummyUShort)
            Comm.ReadRegister(param.DevPM, 523, DummyUShort2)
            Powertemp = DummyUShort + DummyUShort2 / 65536

            Comm.WriteRegister(param.DevEPS, 50 + iSect * 2 + iUpsmc, 8192 + DacValueArr3(iSect, iUpsmc) - StepWidth)
            Thread.Sleep(StepPause)
            Comm.ReadRegister(param.DevPM, RegCurrentPowerInuW, DummyUShort)
            Comm.ReadRegister(param.DevPM, 523, DummyUShort2)
            Powerdone = DummyUShort + DummyUShort2 / 65536

            Dim Poweraverage As Double
            Dim DacStepAktuell As Integer

            Poweraverage = (Powertemp + Powerdone) / 2
            ' Example: MaxMin = 1, power 10 at +StepWidth, 12 at -StepWidth, StepWidth = 50: (12 -
            ' 10) * 200 / 50 = 8, so the DAC moves toward the side with lower power. The result is
            ' rounded to Integer.
            DacStepAktuell = (MaxMin * (Powerdone - Powertemp) * 200 / StepWidth)

            DacValueArr3(iSect, iUpsmc) = DacValueArr3(iSect, iUpsmc) + DacStepAktuell

            ' The limit is checked before clamping, so overshooting ends the loop with the value
            ' held at the bound.
            If Math.Abs(DacValueArr3(iSect, iUpsmc)) > Maxdac Then Active = True

            DacValueArr3(iSect, iUpsmc) = Math.Min(DacValueArr3(iSect, iUpsmc), Maxdac)
            DacValueArr3(iSect, iUpsmc) = Math.Max(DacValueArr3(iSect, iUpsmc), -Maxdac)


            Comm.WriteRegister(param.DevEPS, 50 + iSect * 2 + iUpsmc, 8192 + DacValueArr3(iSect, iUpsmc))

            ' The first pass has no previous step to compare with.
            If MyCounter > 0 Then

                ' Powerold holds the previous step, not a power. A sign change, or a zero step
                ' (sign 0), ends the search.
                If Math.Sign(Powerold) <> Math.Sign(DacStepAktuell) Then
                    Active = True
                End If
            End If

            Powerold = DacStepAktuell
            MyCounter += 1

            If BGW.CancellationPending Then
                Active = True
            End If
        Loop
        Return ErrCode
    End Function


    ''' <summary>
    ''' Zeroes and then re-captures four amplifier registers for the normal range (676–679). If
    ''' enabled, it does the same for dual range mode 1 (776–779) and sensitive mode 2 (876–879).
    ''' The value read from 672+i after a 200 ms settle is stored for each channel.
    ''' </summary>
    Public Function ResetDarkCurrent(ByRef param As WorkParameters) As Integer

        Dim MyState As UInt16
        Dim DummyUShort As UInt16

        Comm.ReadRegister(param.DevPM, RegCurrentPowerInuW, MyState)
        ' Saves the current RegATE value so it can be restored at the end.
        Comm.ReadRegister(param.DevPM, RegATE, DummyUShort)

        ' Raw power above 10 blocks on a prompt until the user confirms.
        If MyState > 10 Then MsgBox("Please turn off optical power." & Chr(13) & "Press OK to proceed...")

        Comm.setsensmode(param.DevPM, Form1.SensModeEN.OFF)

        Thread.Sleep(10)

        Comm.WriteRegister(param.DevPM, RegATE, 23)


        Dim VerstaerkerStatus As UInt16
        Dim i As UInt16
        ' Zeroes each register first, so the value read back after the 200 ms settle is taken with
        ' zero in place.
        For i = 0 To 3
            Thread.Sleep(10)
            Comm.WriteRegister(param.DevPM, 676 + i, 0)
        Next
        Thread.Sleep(200)
        For i = 0 To 3
            Comm.ReadRegister(param.DevPM, 672 + i, VerstaerkerStatus)
            Comm.WriteRegister(param.DevPM, 676 + i, VerstaerkerStatus)
        Next

        If param.DualRangeOption Then
            Comm.setsensmode(param.DevPM, Form1.SensModeEN.ON_mode1)


            For i = 0 To 3

                Thread.Sleep(10)
                Comm.WriteRegister(param.DevPM, 776 + i, 0)


            Next
            Thread.Sleep(200)

            For i = 0 To 3

                Comm.ReadRegister(param.DevPM, 672 + i, VerstaerkerStatus)
                Comm.WriteRegister(param.DevPM, 776 + i, VerstaerkerStatus)

            Next
            ' Restores the sensitive mode from the settings after the mode-1 capture.
            Comm.setsensmode(param.DevPM, param.SensitiveModeEn)
        End If


        If param.SensitiveModeNum = 2 Then
            Comm.setsensmode(param.DevPM, Form1.SensModeEN.ON_mode2)


            For i = 0 To 3

                Thread.Sleep(10)
                Comm.WriteRegister(param.DevPM, 876 + i, 0)


            Next
            Thread.Sleep(200)

            For i = 0 To 3

                Comm.ReadRegister(param.DevPM, 672 + i, VerstaerkerStatus)
                Comm.WriteRegister(param.DevPM, 876 + i, VerstaerkerStatus)

            Next
            Comm.setsensmode(param.DevPM, param.SensitiveModeEn)
        End If


        ' Restores the RegATE value read at the start.
        Comm.WriteRegister(param.DevPM, RegATE, DummyUShort)

        MsgBox("New dark current values stored in PM1000 registers." & Chr(13) & "For permanent storage press the button 'Rewrite PM1000 Flash Memory'.")

        Return 1

    End Function


    ''' <summary>
    ''' Reads the matrix (ReadMatrix from register 48) and RegUserCalFP and writes them as text
    ''' lines separated by CR. The output has the form "MMinv = [a     b     c     d;" followed by
    ''' three indented rows and "MMinv_shift = n;". It returns 1 on success and -3 on any exception.
    ''' </summary>
    Public Function SaveCalToFile(ByRef param As WorkParameters) As Integer
        Dim ErrCode As Integer = -3
        ErrCode = 1
        Try
            Using Stream = New FileStream(param.Cal.CalFileName, FileMode.Create)
            Using BinByt As New BinaryWriter(Stream)

            'Actual values
            Dim MMinvCur As New DenseMatrix(4, 4)
            Dim MMinv_shiftCur As UInt16 = 0
            Dim TextLine As String

            Comm.ReadMatrix(param.DevPM, MMinvCur, 48)
            Comm.ReadRegister(param.DevPM, RegUserCalFP, MMinv_shiftCur)

            TextLine = vbCr & "MMinv = ["
            For i = 0 To 3
                For j = 0 To 3
                    ' Format "0" rounds each entry to an integer, using invariant culture.
                    TextLine &= MMinvCur(i, j).ToString("0", Globalization.CultureInfo.InvariantCulture)
                    If j < 3 Then TextLine &= "     "
                Next
                If i = 3 Then
                    TextLine &= "];"
                Else
                    TextLine &= ";" & vbCr & "         "
                End If
            Next
            For i1 = 0 To TextLine.Length - 1
                ' Writes each Char through the writer's encoding with no length prefix, so the
                ' file stays plain text that File.ReadAllLines can split.
                BinByt.Write(TextLine(i1))
            Next
            BinByt.Write(vbCr(0))
            TextLine = "MMinv_shift = " & CStr(MMinv_shiftCur) & ";"
            For i1 = 0 To TextLine.Length - 1
                BinByt.Write(TextLine(i1))
            Next
            BinByt.Write(vbCr(0))

            Stream.Close()
            BinByt.Close()
            End Using
            End Using

        Catch ex As Exception
            ErrCode = -3
        End Try
        Return ErrCode

    End Function
    ''' <summary>
    ''' Parses the text written by SaveCalToFile. A line starting with "MMinv =" gives row 0 after
    ''' "[", and the next three lines give rows 1–3. A line starting with "MMinv_shift =" gives the
    ''' shift. It returns 1 only if a matrix block was found, otherwise -3, and MMinv is cleared
    ''' even when none is found.
    ''' </summary>
    Private Function Text2MMinv(ByVal readLines() As String, ByRef MMinv As DenseMatrix, ByRef MMinv_shift As UInt16) As Integer


        Dim MatrixArr() As String
        MMinv.Clear()

        Dim Counter As Integer = 0


        Dim words() As String
        Dim ErrCode As Integer = -3

        While Counter < readLines.Length
            Dim MatrixTemp As New DenseMatrix(4, 4)
            words = Microsoft.VisualBasic.Split(readLines(Counter), "=")

            'MMinv
            If readLines(Counter).StartsWith("MMinv =") Then
                words = Microsoft.VisualBasic.Split(readLines(Counter), "[")
                ' Strips brackets and semicolons and splits on whitespace. A token that does not
                ' parse is skipped, but its column still counts.
                MatrixArr = System.Text.RegularExpressions.Regex.Split(words(1).Trim.Replace("]", "").Replace(";", ""), "\s+")
                Dim i As Integer
                For i = 0 To MatrixArr.Length - 1
                    Dim doub As Double
                    If Double.TryParse(MatrixArr(i), doub) Then
                        MatrixTemp(0, i) = doub
                    End If
                Next
                For j As Integer = 1 To 3
                    Counter += 1
                    MatrixArr = System.Text.RegularExpressions.Regex.Split(readLines(Counter).Trim.Replace("]", "").Replace(";", ""), "\s+")
                    For i = 0 To MatrixArr.Length - 1
                        Dim doub As Double
                        If Double.TryParse(MatrixArr(i), doub) Then
                            MatrixTemp(j, i) = doub
                        End If
                    Next
                Next
                ' Copies into the caller's matrix.
                MatrixTemp.CopyTo(MMinv)
                ' Moves past the last row, so the shift line is checked right after the matrix in
                ' the same pass.
                Counter += 1
                ErrCode = 1

            End If

            'MMinv_shift
            If Counter < readLines.Length AndAlso readLines(Counter).StartsWith("MMinv_shift =") Then
                MatrixArr = System.Text.RegularExpressions.Regex.Split(readLines(Counter).Trim.Replace("]", "").Replace(";", ""), "=")
                Dim dob As Double
                If Double.TryParse(MatrixArr(1), dob) Then
                    ' CUShort rounds the parsed value to the nearest integer.
                    MMinv_shift = CUShort(dob)
                End If
            End If
            Counter += 1

        End While

        Return ErrCode

    End Function
    Public Function LoadCalFromFile(ByRef param As WorkParameters) As Integer
        Dim ErrCode As Integer = -3
        ErrCode = 1
        Try
            Dim readLines() As String

            readLines = File.ReadAllLines(param.Cal.CalFileName)

            Dim MMinvCur As New DenseMatrix(4, 4)
            Dim MMinv_shiftCur As UInt16 = 0

            ErrCode = Text2MMinv(readLines, MMinvCur, MMinv_shiftCur)
            If ErrCode < 0 Then
                MsgBox("Error while parsing file.")
            Else

                Dim MMinvAdr As Integer = RegUserCalM
                For j = 0 To 3
                    For i = 0 To 3
                        ' Adds 2^15 so signed entries fit UInt16, e.g. -100 is stored as 32668. A
                        ' value outside -32768..32767 throws and is reported by the Catch below.
                        Dim Trans As UInt16 = MMinvCur(i, j) + 2 ^ 15
                        ' Writes column by column: entry (row 1, column 2) goes to RegUserCalM +
                        ' 9.
                        Dim adr As UInt16 = MMinvAdr + j * 4 + i
                        Comm.WriteRegister(param.DevPM, adr, Trans)
                    Next
                Next
                Comm.WriteRegister(param.DevPM, RegUserCalFP, MMinv_shiftCur)
                ' Sets RegUseExtCal to 1 after the matrix and shift are written.
                Comm.WriteRegister(param.DevPM, RegUseExtCal, 1)
            End If

        Catch ex As Exception
            MsgBox("The file could not be read:" & ex.Message)
            ErrCode = -3
        End Try

        Return ErrCode

    End Function
End Class
