' Sets up shared worker state and the form at startup, and provides helpers for parsing matrix
' text and writing log files. The load handler fills WP with 25 byte buffers and a fixed 3x3
' matrix, locks the tab pages, and restores control selections from saved settings. It then starts
' the background worker with WP as its argument. Because the worker receives WP, every field must
' be set before RunWorkerAsync is called.
Imports System.ComponentModel
Imports System.IO
Imports System.Text
Imports System.Text.RegularExpressions

Imports MathNet.Numerics.LinearAlgebra

Imports FTD2XX_NET

Imports System.Globalization

Partial Public Class Form1
    Inherits System.Windows.Forms.Form


    ' -------------------------------------------------------------------------
    '  Workers


    Private Sub Form1_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load


        Dim ii As Integer

        For ii = 0 To 24
            ' Creates buffers for indices 0 to 24, each 4096 bytes long.
            WP.SphereData(ii) = New Byte(4095) {}
        Next

        ' Each row is a unit vector and the rows are mutually perpendicular, so the matrix is
        ' orthonormal; the third row points along the (1,1,1) diagonal.
        WP.Gmat = MathNet.Numerics.LinearAlgebra.Single.DenseMatrix.OfArray(New Single(,) _
        {
            {-1 / Math.Sqrt(6), -1 / Math.Sqrt(6), 2 / Math.Sqrt(6)},
            {1 / Math.Sqrt(2), -1 / Math.Sqrt(2), 0},
            {1 / Math.Sqrt(3), 1 / Math.Sqrt(3), 1 / Math.Sqrt(3)}
        })


        ' Objects:
        TabControl.Enabled = False

        TabControl.TabPages(0).Enabled = False
        TabControl.TabPages(1).Enabled = False
        TabControl.TabPages(2).Enabled = False
        TabControl.TabPages(3).Enabled = False
        TabControl.TabPages(4).Enabled = False
        ' The sixth page may not exist, so the out-of-range error is swallowed and loading
        ' continues.
        Try
            TabControl.TabPages(5).Enabled = False
        Catch ex As Exception

        End Try


        ' -------------------------------------------------------------------------
        '  Load settings and initialize stuff.

        ComboBoxToolTips.SelectedIndex = My.Settings.Showtooltips
        ComboBoxBinary.SelectedIndex = My.Settings.UseBinaryFiles
        ToolStripTimestamp.SelectedIndex = My.Settings.TimestampType
        ComboBoxSaveIndexFile.SelectedIndex = My.Settings.SaveIndexFile
        ComboBoxAutoAveraging.SelectedIndex = My.Settings.AutoAverage
        ' A stored value of 0 gives an averaging factor of 1; any other value gives 3.
        If My.Settings.AutoAverage = 0 Then
            WP.PM_AutoAverage = 1
        Else
            WP.PM_AutoAverage = 3
        End If

        PowerThreshForSOPTRig.Value = My.Settings.PowerThreshForSOPTRig
        ComboBoxPreTriggerDataRatio.SelectedIndex = My.Settings.PreTriggerRatio
        ' Reads the index back from the combo box after it has been restored, so WP matches what
        ' the control shows.
        WP.PM_PreTriggerRatio = ComboBoxPreTriggerDataRatio.SelectedIndex
        ComboBoxIStates.SelectedIndex = 4 'set state to 5 at statup for DOP data collection
        ComboBoxDwellTime.SelectedIndex = 0 'set DwellTime to 10 ms at statup for DOP data collection

        'Refresh to display at startup, disable when problems occur
        WP.DevPM.Refresh = True
        WP.DevEPS.Refresh = True

        ' Activate the Background worker
        BGW.WorkerReportsProgress = True
        BGW.WorkerSupportsCancellation = True
        ' Runs last so the worker sees the fully initialised WP.
        BGW.RunWorkerAsync(WP)
    End Sub

    Public Sub Text2Matrix(ByVal readLines() As String, ByRef MatrixList As List(Of MathNet.Numerics.LinearAlgebra.Double.DenseMatrix))
        For i = 0 To readLines.Length - 1
            Dim Mtmp As New MathNet.Numerics.LinearAlgebra.Double.DenseMatrix(4, 4)
            ' A matrix starts on a line whose text before the first "(" is exactly "muellerjones".
            ' The values after its first "[" form row 0, and the next three lines form rows 1 to
            ' 3, so three lines must follow. Advancing i skips those rows in the outer loop.
            Dim parts() As String = Split(readLines(i), "(")
            If parts(0) = "muellerjones" Then
                parts = Split(readLines(i), "[")
                ' Brackets and semicolons are stripped and the text is split on whitespace, so "1
                ' 0 0 0;" fills row 0 with 1,0,0,0. A token that does not parse still uses up its
                ' column, and that cell stays 0.
                Dim strArray() As String = System.Text.RegularExpressions.Regex.Split(parts(1).Trim.Replace("]", "").Replace(";", ""), "\s+")
                Dim value As Double
                For j = 0 To strArray.Length - 1
                    If (Double.TryParse(strArray(j), NumberStyles.Any, CultureInfo.InvariantCulture, value)) Then
                        Mtmp(0, j) = value
                    End If
                Next

                For ii = 1 To 3
                    i += 1
                    strArray = System.Text.RegularExpressions.Regex.Split(readLines(i).Trim.Replace("]", "").Replace(";", ""), "\s+")
                    For j = 0 To strArray.Length - 1
                        Dim value2 As Double
                        If (Double.TryParse(strArray(j), NumberStyles.Any, CultureInfo.InvariantCulture, value2)) Then
                            Mtmp(ii, j) = value2
                        End If
                    Next
                Next
                MatrixList.Add(Mtmp)
            End If
        Next

    End Sub

    ''' <summary>
    ''' A new file gets AboutString and a carriage return before the first entry, while an existing
    ''' file gets only the text. No line end is added, and errors are shown in a message box rather
    ''' than thrown.
    ''' </summary>
    Public Sub AddToLogFile(ByVal FullPath As String, ByVal LogString As String)
        If Not (System.IO.File.Exists(FullPath)) Then

            Try
                System.IO.File.WriteAllText(FullPath, AboutString + vbCr + LogString)
            Catch ex As Exception
                MsgBox(ex.ToString)
            End Try
        Else
            Try
                System.IO.File.AppendAllText(FullPath, LogString)
            Catch ex As Exception
                MsgBox(ex.ToString)
            End Try
        End If
    End Sub

    Public Sub AddToLogFileDebug(ByVal FullPath As String, ByVal LogString As String)
    End Sub
End Class
