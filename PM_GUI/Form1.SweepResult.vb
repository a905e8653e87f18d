' Writes sweep results to a MATLAB-style .m text file and updates device-selection controls from
' connection-state flags. SaveSweepResult writes the total DGD, PSP, PMD vector and higher-order
' PMD values. When LimitRange is set, it appends per-segment data from DGD_segmentdata2text. For
' each matrix in WP.DevTest.mMuellerList it then writes the frequency, the matrix, the
' NichtDepolarisierend result, a Jones matrix, the mean loss and the PDL. UpdateLU and UpdateEPS
' react to completion flags on the device objects, clear each flag, and store the last LAN address
' in My.Settings, which UpdateEPS and UpdatePMList read back to offer and preselect that address.
Imports System.Globalization
Imports System.IO
Imports PM_GUI.MatrixAlgorithms
Imports MathNet.Numerics.LinearAlgebra
Imports MathNet.Numerics.LinearAlgebra.Double


Partial Public Class Form1
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Builds the whole file through one BinaryWriter by writing each character with Write(Char),
    ''' so the file holds plain encoded text with no length prefixes, and every line ends with a
    ''' bare carriage return. All numbers use the invariant culture so the decimal separator is
    ''' always a point, as the .m syntax needs.
    ''' </summary>
    Public Sub SaveSweepResult()
        Dim myText As String
        Dim SaveFileDialog As New Windows.Forms.SaveFileDialog
        Dim L, k, i As Integer

        SaveFileDialog.Filter = "Text Files (*.m)|*.m"

        SaveFileDialog.Title = "Save Data As"

        ' Nothing is written if the dialog is cancelled, and FileMode.Create overwrites an
        ' existing file of the same name.
        If SaveFileDialog.ShowDialog() = DialogResult.OK And SaveFileDialog.FileName.Length > 0 Then
            Dim fs As New FileStream(SaveFileDialog.FileName, FileMode.Create)
            Dim w As New BinaryWriter(fs)

            ' The header starts with % so it reads as a comment in the .m file, and the extra CR
            ' written after it leaves a blank line.
            myText = "%Data saved " & Date.UtcNow.ToString("yyyy/MM/dd HH:mm:ss") & " UTC" & vbCr
            For k = 0 To myText.Length - 1
                w.Write(myText.Chars(k))
            Next
            w.Write(vbCr.Chars(0))

            ' The e6 format gives scientific notation with six decimals and a three-digit
            ' exponent, for example 1.5E-12 becomes 1.500000e-012.
            myText = "dgd_gui_total = " & WP.DevTest.mDGD_total.ToString("e6", CultureInfo.InvariantCulture) & ";" & vbCr
            For k = 0 To myText.Length - 1
                w.Write(myText.Chars(k))
            Next

            ' mPSP_total is read as three components and written as a MATLAB column vector [a; b;
            ' c] with four decimals each.
            myText = "psp_gui_total = [" & WP.DevTest.mPSP_total(0).ToString("0.0000", CultureInfo.InvariantCulture) & "; " & WP.DevTest.mPSP_total(1).ToString("0.0000", CultureInfo.InvariantCulture) & "; " & WP.DevTest.mPSP_total(2).ToString("0.0000", CultureInfo.InvariantCulture) & "];" & vbCr
            For k = 0 To myText.Length - 1
                w.Write(myText.Chars(k))
            Next

            myText = "pmd_vector_gui_total = [" & WP.DevTest.mPMDvec_total(0).ToString("e5", CultureInfo.InvariantCulture) & "; " & WP.DevTest.mPMDvec_total(1).ToString("e5", CultureInfo.InvariantCulture) & "; " & WP.DevTest.mPMDvec_total(2).ToString("e5", CultureInfo.InvariantCulture) & "];" & vbCr
            For k = 0 To myText.Length - 1
                w.Write(myText.Chars(k))
            Next
            myText = "higher_order_pmd_gui_total = " & WP.DevTest.mhigher_order_PMD_total.ToString("e5", CultureInfo.InvariantCulture) & ";" & vbCr
            For k = 0 To myText.Length - 1
                w.Write(myText.Chars(k))
            Next

            ' Per-segment data is added only when LimitRange is set, and the leading CR separates
            ' it from the totals with a blank line.
            If WP.DevTest.Eval.LimitRange Then
                myText = DGD_segmentdata2text()
                w.Write(vbCr.Chars(0))
                For k = 0 To myText.Length - 1
                    w.Write(myText.Chars(k))
                Next
            End If

            ' L is the 1-based MATLAB index of the current matrix, and mFreqList(L - 1) is read as
            ' its frequency, so mFreqList needs at least as many entries as mMuellerList.
            L = 0
            For Each M In WP.DevTest.mMuellerList
                L = L + 1

                myText = vbCr & "laserfreq_thz(" & CStr(L) & ") = " & WP.DevTest.mFreqList(L - 1).ToString("000.000000", CultureInfo.InvariantCulture) & ";"
                For k = 0 To myText.Length - 1
                    w.Write(myText.Chars(k))
                Next

                ' Rows are written one at a time, with elements separated by five spaces and rows
                ' by ';' plus a CR and padding that lines continuation rows up under the first,
                ' and the last row closes with '];'. Assigning to (:,:,L) stacks the matrices
                ' along the third dimension.
                myText = vbCr & "muellermat(:,:," & CStr(L) & ") = ["
                For i = 0 To 3
                    For k = 0 To 3
                        myText = myText & M(i, k).ToString("0.00000000", CultureInfo.InvariantCulture)
                        If k < 3 Then myText = myText & "     "
                    Next
                    If i = 3 Then
                        myText = myText & "];"
                    Else
                        myText = myText & ";" & vbCr & "                       "
                    End If
                Next
                For k = 0 To myText.Length - 1
                    w.Write(myText.Chars(k))
                Next

                Dim mueller2 As DenseMatrix
                ' The Jones matrix, mean loss and PDL written below all come from this converted
                ' matrix, not from M.
                mueller2 = DenseMatrix.OfMatrix(NichtDepolarisierend(M))

                myText = vbCr & "muellerjones(:,:," & CStr(L) & ") = ["
                For i = 0 To 3
                    For k = 0 To 3
                        myText = myText & mueller2(i, k).ToString("0.00000000", CultureInfo.InvariantCulture)
                        If k < 3 Then myText = myText & "     "
                    Next
                    If i = 3 Then
                        ' Unlike muellermat, this block ends with a CR, so the jonesmat line that
                        ' follows starts without one.
                        myText = myText & "];" & vbCr
                    Else
                        myText = myText & ";" & vbCr & "                       "
                    End If
                Next
                For k = 0 To myText.Length - 1
                    w.Write(myText.Chars(k))
                Next

                Dim jones(1, 1) As Numerics.Complex
                jones = mueller2jones(mueller2)

                myText = "jonesmat(:,:," & CStr(L) & ") = ["
                ' Each complex element is written as (re ± |im|i), where the sign text comes from
                ' PlusSign applied to the imaginary part and the magnitude B is printed with a
                ' literal i suffix, which MATLAB reads as a complex literal.
                Dim B = Math.Abs(jones(0, 0).Imaginary)
                myText = myText & "(" & jones(0, 0).Real.ToString("0.00000000", CultureInfo.InvariantCulture) & " " & PlusSign(jones(0, 0).Imaginary) & B.ToString("0.00000000i", CultureInfo.InvariantCulture) & ")"
                B = Math.Abs(jones(0, 1).Imaginary)
                myText = myText & "     " _
                & "(" & jones(0, 1).Real.ToString("0.00000000", CultureInfo.InvariantCulture) & " " & PlusSign(jones(0, 1).Imaginary) & B.ToString("0.00000000i", CultureInfo.InvariantCulture) & ");" & vbCr

                B = Math.Abs(jones(1, 0).Imaginary)
                myText = myText & "                    (" & jones(1, 0).Real.ToString("0.00000000", CultureInfo.InvariantCulture) & " " & PlusSign(jones(1, 0).Imaginary) & " " & B.ToString("0.00000000i", CultureInfo.InvariantCulture) & ")"
                B = Math.Abs(jones(1, 1).Imaginary)
                myText = myText & "     " _
                & "(" & jones(1, 1).Real.ToString("0.00000000", CultureInfo.InvariantCulture) & " " & PlusSign(jones(1, 1).Imaginary) & " " & B.ToString("0.00000000i", CultureInfo.InvariantCulture) & ")];" & vbCr
                For k = 0 To myText.Length - 1
                    w.Write(myText.Chars(k))
                Next

                Dim meanloss As Double
                ' Mean loss in dB comes from the (0,0) element, so 0.5 gives -10*log10(0.5) =
                ' 3.0103 dB and 1 gives 0 dB.
                meanloss = -10 * Math.Log10(mueller2(0, 0))
                myText = "meanloss_db(" & CStr(L) & ") = " & meanloss.ToString("0.0000", CultureInfo.InvariantCulture) & ";" & vbCr
                For k = 0 To myText.Length - 1
                    w.Write(myText.Chars(k))
                Next

                Dim PDL As Double
                ' The PDL is taken from MuellerJones2PDL on the same converted matrix and written
                ' with four decimals, like the mean loss.
                PDL = MuellerJones2PDL(mueller2)
                myText = "pdl_db(" & CStr(L) & ") = " & PDL.ToString("0.0000", CultureInfo.InvariantCulture) & ";" & vbCr
                For k = 0 To myText.Length - 1
                    w.Write(myText.Chars(k))
                Next
            Next

            fs.Close()

            w.Close()

        End If

    End Sub

    ''' <summary>
    ''' Returns the per-segment results as .m text, or an empty string when LimitRange is not set.
    ''' Each list becomes indexed assignments starting at 1, and each block is followed by an extra
    ''' CR so that blocks are separated by blank lines.
    ''' </summary>
    Private Function DGD_segmentdata2text() As String
        Dim i, L As Integer
        Dim myText As String
        Dim DGD_text As String = ""

        If WP.DevTest.Eval.LimitRange Then
            ' save det. DGD data to text
            L = WP.DevTest.mDGD.Count
            i = 1
            While i <= L
                ' Indexes mDGD directly, so with three entries this produces dgd_gui(1) to
                ' dgd_gui(3).
                myText = "dgd_gui(" & CStr(i) & ") = " & WP.DevTest.mDGD(i - 1).ToString("e6", CultureInfo.InvariantCulture) & ";" & vbCr
                DGD_text = DGD_text & myText
                i = i + 1
            End While
            DGD_text = DGD_text & CStr(vbCr.Chars(0))

            ' PSP
            i = 1
            ' PSP and PMD vectors become the columns of 3xN matrices through (:,i), using the
            ' first three components of each DenseVector.
            For Each A As DenseVector In WP.DevTest.mPSP
                myText = "psp_gui(:," & CStr(i) & ") = [" & A(0).ToString("0.0000", CultureInfo.InvariantCulture) & "; " & A(1).ToString("0.0000", CultureInfo.InvariantCulture) & "; " & A(2).ToString("0.0000", CultureInfo.InvariantCulture) & "];" & vbCr
                i = i + 1
                DGD_text = DGD_text & myText
            Next

            DGD_text = DGD_text & CStr(vbCr.Chars(0))

            ' PMD_vec
            i = 1
            For Each A As DenseVector In WP.DevTest.mPMDvec
                myText = "pmd_vector_gui(:," & CStr(i) & ") = [" & A(0).ToString("e5", CultureInfo.InvariantCulture) & "; " & A(1).ToString("e5", CultureInfo.InvariantCulture) & "; " & A(2).ToString("e5", CultureInfo.InvariantCulture) & "];" & vbCr
                i = i + 1
                DGD_text = DGD_text & myText
            Next

            DGD_text = DGD_text & CStr(vbCr.Chars(0))

            ' higher_order_pmd
            If WP.DevTest.Eval.Channels > 3 Then
                i = 1
                For Each A As Double In WP.DevTest.mhigher_order_PMD
                    myText = "higher_order_pmd_gui(" & CStr(i) & ") = " & A.ToString("e5", CultureInfo.InvariantCulture) & ";" & vbCr
                    i = i + 1
                    DGD_text = DGD_text & myText
                Next
            End If

        End If
        Return DGD_text
    End Function

    ''' <summary>
    ''' Reacts to completion flags on WP.DevLU. Each flag is cleared before it is acted on, so a
    ''' finished refresh, disconnect or init is handled once even when this sub runs repeatedly.
    ''' </summary>
    Private Sub UpdateLU()

        If WP.DevLU.Refresh_Finished Then
            WP.DevLU.Refresh_Finished = False
            ' Hands the current device list to SweepLU1000 before asking it to rebuild its list.
            SweepLU1000.LuDevList = WP.DevList
            SweepLU1000.UpdateList()
        End If

        If WP.DevLU.Disconnect_Finished Then
            WP.DevLU.Disconnect_Finished = False
            SweepLU1000.GroupBoxSweepSettings.Enabled = False
            SweepLU1000.RichTextBox1.Text = ""
            SweepLU1000.GroupBoxSweepSettings.Enabled = False
            SweepLU1000.Button_LU_Refresh.Enabled = True
            SweepLU1000.ComboBox_LU_List.Enabled = True
            SweepLU1000.Button_LU_Connect.Text = "USB/LAN Connect"
        End If
        If WP.DevLU.Init_Finished Then
            WP.DevLU.Init_Finished = False
            ' A TCP or UDP connection counts as LAN and its device IP is stored. For any other
            ' connection only the LAN flag is cleared, so the stored IP keeps its previous value.
            If WP.DevLU.IsConnectedByTCP Or WP.DevLU.IsConnectedByUDP Then

                My.Settings.LuLastConnectedByLan = True
                My.Settings.LuLastIpAddress = WP.DevLU.LastDeviceIP
            Else

                My.Settings.LuLastConnectedByLan = False
            End If
            My.Settings.Save()

            SweepLU1000.UpdateLUSettings()

        End If
    End Sub

    ''' <summary>
    ''' Uses the same flag pattern as UpdateLU, for WP.DevEPS. Init and Disconnect set the connect
    ''' button, the device selection and the PDL and Mueller groups to opposite states.
    ''' </summary>
    Private Sub UpdateEPS()

        If WP.DevEPS.Refresh_Finished Then
            WP.DevEPS.Refresh_Finished = False
            ComboBox_EPS_List.Items.Clear()
            If WP.DevList.Count = 0 Then
                ComboBox_EPS_List.Items.Add("Type IP address...")
                ComboBox_EPS_List.Items.Add("Internal scrambler card")
            Else
                ComboBox_EPS_List.Items.Add("Sel. USB dev. / Type IP address...")
                ComboBox_EPS_List.Items.Add("Internal scrambler card")
                ' Only entries whose names start with EPS1000 or EPX1000 are listed.
                For Each Dev In WP.DevList
                    If Dev.StartsWith("EPS1000") Or Dev.StartsWith("EPX1000") Then
                        ComboBox_EPS_List.Items.Add(Dev)
                    End If
                Next

            End If
            ' The stored IP is always appended as the final item, so index Count - 1 selects it
            ' when the last connection was over LAN.
            ComboBox_EPS_List.Items.Add(My.Settings.EpsLastIpAddress)
            If My.Settings.EpsLastConnectedByLan Then

                ComboBox_EPS_List.SelectedIndex = ComboBox_EPS_List.Items.Count - 1
            ElseIf ComboBox_EPS_List.Items.Count = 3 Then

                ' Three items means no matching USB device was listed in either layout, so index
                ' 1, the internal scrambler card, is chosen.
                ComboBox_EPS_List.SelectedIndex = 1
            Else

                ComboBox_EPS_List.SelectedIndex = 0
            End If
        End If
        If WP.DevEPS.Init_Finished Then
            WP.DevEPS.Init_Finished = False
            If WP.DevEPS.IsConnectedByTCP Or WP.DevEPS.IsConnectedByUDP Then

                My.Settings.EpsLastConnectedByLan = True
                My.Settings.EpsLastIpAddress = WP.DevEPS.LastDeviceIP
            Else

                My.Settings.EpsLastConnectedByLan = False
            End If
            My.Settings.Save()
            Button_EPS_Refresh.Enabled = False
            ComboBox_EPS_List.Enabled = False
            GroupBox_PDL.Enabled = True
            GroupBox_Mueller.Enabled = True
            Button_EPS_Connect.Text = "Disconnect"
        End If
        If WP.DevEPS.Disconnect_Finished Then
            WP.DevEPS.Disconnect_Finished = False
            Button_EPS_Refresh.Enabled = True
            ComboBox_EPS_List.Enabled = True
            GroupBox_PDL.Enabled = False
            GroupBox_Mueller.Enabled = False
            Button_EPS_Connect.Text = "USB/LAN Connect"
        End If
    End Sub

    ''' <summary>
    ''' Rebuilds ComPortBox1 from WP.DevList, keeping only names that start with PM1000 or PMS1000,
    ''' and appends the stored PM IP as the last item.
    ''' </summary>
    Private Sub UpdatePMList()
        ComPortBox1.Items.Clear()
        If WP.DevList.Count = 0 Then
            ComPortBox1.Items.Add("Type IP address....")
        Else
            ComPortBox1.Items.Add("Sel. USB dev. / Type IP address...")
            For Each Dev In WP.DevList
                If Dev.StartsWith("PM1000") Or Dev.StartsWith("PMS1000") Then
                    ComPortBox1.Items.Add(Dev)
                End If
            Next
        End If
        ComPortBox1.Items.Add(My.Settings.PmLastIpAddress)
        If My.Settings.PmLastConnectedByLan Then
            ' If the last PM connection was over LAN, the stored IP is preselected.
            ComPortBox1.SelectedIndex = ComPortBox1.Items.Count - 1
        Else
            ' Three items occurs only when the device list is not empty and exactly one PM device
            ' matched, so that device at index 1 is selected and connected at once through
            ' PM_Connect. An empty list gives only two items.
            If ComPortBox1.Items.Count = 3 Then
                ComPortBox1.SelectedIndex = 1
                PM_Connect()
            Else
                ComPortBox1.SelectedIndex = 0
            End If
        End If
    End Sub


End Class
