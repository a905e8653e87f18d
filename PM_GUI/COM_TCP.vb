' Talks to a measuring device over TCP on port 5025 with short binary frames: five-byte register
' writes, three-byte single reads, multi-address reads, and bulk transfers started by writing
' registers 616 to 619. Connect must run first, because it creates the socket the other methods
' use and checks what kind of device is at the address. Simple reads go through ReadRegister_RAW,
' which clears out unread bytes, sends the request and takes a single Receive as the reply. The
' bulk readers take a Form1.DeviceParams, use its TcpDev socket, and wait by polling Available.
' Failures are reported through MsgBox, return codes, the ResStr text and Form1's log file.
Imports System.Net.Sockets
Imports System.Net
Imports System.Threading
Public Class COM_TCP
    ''' <summary>
    ''' Returns 1 only when the connection opens and the device's reply starts with the chosen
    ''' prefix; every other path returns 0. Any old socket is shut down and closed first, and the
    ''' error text from that is appended to ResStr. Descr is narrowed to "EPS", "LU" or "PM"; any
    ''' other prefix counts as "PM". On success Descr is replaced by the reply with its spaces
    ''' removed.
    ''' </summary>
    Function Connect(ByRef LocalSocket As Socket, ByVal IP As String, ByRef Descr As String, ByRef ResStr As String) As Integer
        Dim ret As Integer = 0

        Try
            If LocalSocket IsNot Nothing Then
                LocalSocket.Shutdown(SocketShutdown.Both)
            End If

        Catch ex As Exception
            ResStr = ResStr + ex.ToString()
        End Try

        Try
            If LocalSocket IsNot Nothing Then LocalSocket.Close()
        Catch ex2 As Exception
            ResStr = ResStr + ex2.ToString()
        End Try

        ' The 4000 ms timeouts set here also cover later calls. In ReadRegister_RAW, a Receive
        ' that times out is caught, so a device that stays silent gives 0 bytes.
        LocalSocket = New Socket(AddressFamily.InterNetwork, SocketType.Stream, ProtocolType.Tcp)
        LocalSocket.ReceiveTimeout = 4000
        LocalSocket.SendTimeout = 4000
        LocalSocket.NoDelay = True
        LocalSocket.ReceiveBufferSize = 32768

        Dim ClientIPEndPoint As New IPEndPoint(IPAddress.Parse(IP), 5025)

        ' Connecting asynchronously lets the attempt give up after 2 seconds. A plain Connect
        ' would wait for the operating system's own timeout.
        Dim Connecting As IAsyncResult = LocalSocket.BeginConnect(ClientIPEndPoint, Nothing, Nothing)
        If Connecting.AsyncWaitHandle.WaitOne(2000, False) = False Then
            ResStr = ResStr + "Handle not received."
            MsgBox("Timeout connecting to " & IP)
            Return 0
        End If
        Try
            LocalSocket.EndConnect(Connecting)
        Catch ex As SocketException
            ResStr = ResStr + ex.ToString()
            MsgBox("Cannot connect to " & IP)
            Return 0
        End Try

        ' The fixed request is chosen by the prefix of Descr. ANS holds 32 bytes, so a reply is
        ' never longer than 32 bytes.
        Dim REQ(33) As Byte
        Dim ANS(31) As Byte
        If (Descr.StartsWith("EPS")) Then
            REQ = {&H4D, &H10, &H0, &H60, &H0, &H61, &H0, &H62, &H0, &H63, &H0, &H64, &H0, &H65, &H0, &H66, &H0, &H67, &H0, &H68, &H0, &H69, &H0, &H6A, &H0, &H6B, &H0, &H6C, &H0, &H6D, &H0, &H6E, &H0, &H6F}
            Descr = "EPS"
        ElseIf (Descr.StartsWith("LU")) Then
            REQ = {&H4D, &H10, &H0, &H44, &H0, &H45, &H0, &H46, &H0, &H47, &H0, &H48, &H0, &H49, &H0, &H4A, &H0, &H4B, &H0, &H4C, &H0, &H4D, &H0, &H4E, &H0, &H4F, &H0, &H50, &H0, &H51, &H0, &H52, &H0, &H53}
            Descr = "LU"
        Else
            REQ = {&H4D, &H10, &H2, &H90, &H2, &H91, &H2, &H92, &H2, &H93, &H2, &H94, &H2, &H95, &H2, &H96, &H2, &H97, &H2, &H98, &H2, &H99, &H2, &H9A, &H2, &H9B, &H2, &H9C, &H2, &H9D, &H2, &H9E, &H2, &H9F}
            Descr = "PM"
        End If

        Dim NumBytes As Integer
        NumBytes = ReadRegister_RAW(LocalSocket, REQ, ANS)
        If NumBytes < 32 Then
            MsgBox("Cannot read from Device: " & NumBytes)
        Else
            If NumBytes <> 32 Then MsgBox("bytesRec1 (32) = " & NumBytes)

            ' The reply is read as ASCII and its spaces are removed before the prefix test. For
            ' example, Descr "EPS-2" is first cut to "EPS", and the cleaned reply must then begin
            ' with "EPS".
            Dim asciis As New System.Text.ASCIIEncoding()
            Dim reference As String = asciis.GetString(ANS)
            reference = reference.Replace(" ", "")
            If reference.StartsWith(Descr) Then
                ret = 1
                Descr = reference
            Else
                MsgBox("Device is not a " & Descr & ": " & reference)
            End If
        End If
        Return ret

    End Function
    ''' <summary>
    ''' Returns 1 if Shutdown or Close succeeds, and 0 only if both throw. ResStr is overwritten,
    ''' not appended to, with the exception texts, each ending in a carriage return.
    ''' </summary>
    Function Disconnect(ByRef LanDev As Socket, ByRef ResStr As String) As Integer
        Dim ret As Integer = 0
        Dim retStr As String = ""


        Try
            LanDev.Shutdown(SocketShutdown.Both)
            ret = 1
        Catch ex As Exception
            retStr = retStr + ex.ToString() + Chr(13)
        End Try

        Try
            LanDev.Close()
            ret = 1
        Catch ex As Exception
            retStr = retStr + ex.ToString() + Chr(13)
        End Try


        ResStr = retStr

        Return ret
    End Function
    ''' <summary>
    ''' Sends one frame: the byte "W", then the address and the data, each as big-endian 16-bit
    ''' values. For example, RegAddr 617 gives the bytes 2 and 105. No reply is read, and the result
    ''' is 1 unless Send throws.
    ''' </summary>
    Public Function WriteRegister(ByRef Dev As Socket, ByVal RegAddr As UInt16, ByVal RegData As UInt16) As Integer ' -1 = invalid address, 1=ok
        Dim buf(4) As Byte
        buf(0) = Convert.ToByte("W"c)
        buf(1) = RegAddr >> 8
        buf(2) = RegAddr Mod 256
        buf(3) = RegData >> 8
        buf(4) = RegData Mod 256
        Dev.Send(buf)
        WriteRegister = 1
    End Function
    ''' <summary>
    ''' Sends "R" plus a big-endian address. The first two reply bytes form a big-endian value, so
    ''' bytes 1 and 44 give 300. With fewer than 2 bytes, RegData is 0. The raw byte count is
    ''' returned, so callers can tell a short reply from a real zero.
    ''' </summary>
    Public Function ReadRegister(ByRef Dev As Socket, ByVal RegAddr As UInt16, ByRef RegData As UInt16) As Integer
        Dim numRx As Integer
        Dim ANS(1023) As Byte
        Dim REQ(2) As Byte
        REQ(0) = Convert.ToByte("R"c)
        REQ(1) = RegAddr >> 8
        REQ(2) = RegAddr Mod 256
        numRx = ReadRegister_RAW(Dev, REQ, ANS)
        If numRx >= 2 Then
            If numRx > 2 Then MsgBox("bytesRec3(2) = " & numRx)
            RegData = ANS(0) * 256 + ANS(1)
        Else
            RegData = 0
        End If
        Return numRx
    End Function
    ''' <summary>
    ''' Builds "M", the address count, and then one big-endian address pair for each entry. Three
    ''' addresses give an 8-byte request. The loop condition lets the request be sent only once. No
    ''' reply closes the socket, sets RegData to zeros and returns 0. Otherwise each pair of reply
    ''' bytes becomes one value, and an odd trailing byte is dropped.
    ''' </summary>
    Function ReadRegister(ByRef Dev As Socket, ByVal RegAddr() As UInt16, ByRef RegData() As UInt16) As Integer
        Dim ANS(1023) As Byte
        Dim NumAddr As Integer
        NumAddr = RegAddr.Length
        Dim REQ(2 * NumAddr + 1) As Byte  'req = 0x4D  , NumAd , Addr 3, Several Addr.
        REQ(0) = Convert.ToByte("M"c)
        REQ(1) = NumAddr
        For i As Integer = 1 To NumAddr
            REQ(i * 2) = RegAddr(i - 1) >> 8
            REQ(i * 2 + 1) = RegAddr(i - 1) Mod 256
        Next
        Dim numRx As Integer = 0
        Dim NumRetries As Integer = 0
        While (numRx = 0 And NumRetries < 1)
            numRx = ReadRegister_RAW(Dev, REQ, ANS)
            NumRetries = NumRetries + 1
        End While
        If numRx = 0 Then
            Dim ResStr As String = ""
            Disconnect(Dev, ResStr)
            Dim Params(RegAddr.Length) As UInt16
            RegData = Params
            Return 0
        Else    'if ret < 2 there is some problem
            If (numRx <> RegAddr.Count * 2) Then MsgBox("bytesRec4 (" & RegAddr.Count * 2 & ") = " & numRx)
            Dim Params((numRx \ 2) - 1) As UInt16
            For i As Integer = 1 To numRx \ 2
                Params(i - 1) = ANS((i - 1) * 2) * 256 + ANS((i - 1) * 2 + 1)
            Next
            RegData = Params
            Return 1
        End If
    End Function
    ''' <summary>
    ''' Writes RegStart to 617 and RegStop to 619. It writes 616 only when RegData is 743 or 741,
    ''' each with its own value. It then waits until (RegStop - RegStart + 1) * 2 bytes are waiting;
    ''' registers 10 to 19 need 20 bytes. The caller must size BurstArr for that many values.
    ''' </summary>
    Function ReadRegisterBurst(ByRef Dev As Form1.DeviceParams, ByVal RegAddr As UInt16, ByVal RegStart As UInt16, ByVal RegStop As UInt16, ByVal RegData As UInt16, ByRef BurstArr() As UInt16) As Integer
        Dim ret As Integer = -2
        Dim nrBytesExpected As Integer = (RegStop - RegStart + 1) * 2
        Dim BurstAns(4095) As Byte
        Dim totalRetries As Integer = 0
        Do
            Dim numRx As Integer = 0
            Dim numRetries As Integer = 0
            Dim ts1 As DateTime = Now
            Dim ts2 As DateTime = Now
            While (numRx < nrBytesExpected And numRetries < 1000)
                ' Unread bytes from an earlier exchange are discarded so they are not mistaken for
                ' this reply.
                If Dev.TcpDev.Available > 0 Then Dev.TcpDev.Receive(BurstAns)
                Call WriteRegister(Dev.TcpDev, 617, RegStart)
                System.Threading.Thread.Sleep(10)
                Call WriteRegister(Dev.TcpDev, 619, RegStop)
                System.Threading.Thread.Sleep(10)
                If RegData = 743 Then
                    Call WriteRegister(Dev.TcpDev, 616, 27275)
                ElseIf RegData = 741 Then
                    Call WriteRegister(Dev.TcpDev, 616, 27276)
                End If
                Dim timeout As Integer = 0
                ' Polls about every millisecond, up to 2000 times, so each attempt waits roughly 2
                ' seconds or more.
                While (Dev.TcpDev.Available < nrBytesExpected And timeout < 2000)
                    timeout = timeout + 1
                    System.Threading.Thread.Sleep(1)
                End While
                If (Dev.TcpDev.Available >= nrBytesExpected) Then
                    numRx = Dev.TcpDev.Receive(BurstAns)
                    For i As Integer = 0 To RegStop - RegStart
                        ' Here the first byte of each pair is the low byte, the reverse of
                        ' ReadRegister.
                        BurstArr(i) = BurstAns(2 * i) + BurstAns(2 * i + 1) * 256
                    Next
                    ret = 1
                End If
                numRetries += 1
            End While

            If numRetries >= 1000 Then
                Form1.AddToLogFile(Form1.LOGFILE_FULLPATHNAME, vbCr & DateTime.Now.ToString("yyyy/MM/dd HH:mm:ss") & vbCr)
                Form1.AddToLogFile(Form1.LOGFILE_FULLPATHNAME, "ReadRegisterBurst: Max. sequences reached during transfer of Frame" & vbCr)
            End If
            Dim ts4 As DateTime = Now
            ' When a full round fails, the round is repeated up to 10 more times before -2 is
            ' returned. DoEvents keeps the form responsive between rounds.
            If (ret <> 1) Then
                totalRetries += 1
                If totalRetries > 10 Then
                    Exit Do
                End If
                Application.DoEvents()
            End If
        Loop While ret <> 1
        Return ret
    End Function

    ''' <summary>
    ''' FrMode 0 asks for 4096 bytes, and any other mode asks for 2048. BurstArr is reallocated to
    ''' exactly that size. Because Receive cannot fill more than the array holds, one successful
    ''' Receive ends the attempt. The result is 1, or -2 after the outer retries run out.
    ''' </summary>
    Function ReadRegisterFr(ByRef Dev As Form1.DeviceParams, ByVal FrMode As UInt16, ByVal BlockNr As UInt16, ByRef BurstArr() As Byte) As Integer
        Dim ret As Integer = -2
        Dim nrBytesExpected As Integer = 0
        If FrMode = 0 Then
            nrBytesExpected = (4096)
        Else
            nrBytesExpected = (2048)
        End If
        ReDim BurstArr(nrBytesExpected - 1)

        Dim totalRetries As Integer = 0
        Do
            Dim numRx As Integer = 0
            Dim numRetries As Integer = 0

            Dim ts1 As DateTime = Now
            Dim ts2 As DateTime = Now
            While (numRx < nrBytesExpected And numRetries < 1000)
                ' Unread bytes are shown in a message box and then thrown away, so the next
                ' Receive sees only the new reply.
                If Dev.TcpDev.Available > 0 Then
                    MsgBox("Dev.lanDev.Available. " + Dev.TcpDev.Available.ToString)
                    Dim BurstAns(Dev.TcpDev.Available - 1) As Byte
                    Dev.TcpDev.Receive(BurstAns)
                End If
                If FrMode = 0 Then
                    Call WriteRegister(Dev.TcpDev, 617, BlockNr)
                    System.Threading.Thread.Sleep(10)
                    Call WriteRegister(Dev.TcpDev, 618, 0)
                    System.Threading.Thread.Sleep(10)
                    Call WriteRegister(Dev.TcpDev, 616, 27273)
                Else
                    ' BlockNr * 16384 must fit in UInt16: BlockNr 2 gives 32768, and BlockNr 4 or
                    ' more does not fit. The trigger value is 59860 + FrMode, so FrMode 2 sends
                    ' 59862.
                    Call WriteRegister(Dev.TcpDev, 617, BlockNr * 16384)
                    System.Threading.Thread.Sleep(10)
                    Call WriteRegister(Dev.TcpDev, 618, 0)
                    System.Threading.Thread.Sleep(10)
                    Call WriteRegister(Dev.TcpDev, 616, CUShort(59860 + FrMode))
                End If

                Dim timeout As Integer = 0
                While (Dev.TcpDev.Available < nrBytesExpected And timeout < 2000)
                    timeout = timeout + 1
                    System.Threading.Thread.Sleep(1)
                End While
                If (Dev.TcpDev.Available >= nrBytesExpected) Then
                    numRx = Dev.TcpDev.Receive(BurstArr)
                    ret = 1
                End If
                numRetries = numRetries + 1
            End While
            If numRetries >= 1000 Then
                Form1.AddToLogFile(Form1.LOGFILE_FULLPATHNAME, vbCr & DateTime.Now.ToString("yyyy/MM/dd HH:mm:ss") & vbCr)
                Form1.AddToLogFile(Form1.LOGFILE_FULLPATHNAME, "ReadRegisterHS: Max. sequences reached during transfer of Frame" & vbCr)
            End If
            Dim ts4 As DateTime = Now
            If (ret <> 1) Then
                totalRetries += 1
                If totalRetries > 10 Then
                    Exit Do
                End If
                Application.DoEvents()
            End If
        Loop While ret <> 1

        Return ret
    End Function
    ''' <summary>
    ''' Each address returns 8 bytes, unpacked into four big-endian words, so BurstArr needs 4 *
    ''' NumAddr elements. At most 2048 addresses are asked per sequence, which is 16384 bytes, the
    ''' size of HSRegs. Example: NumAddr 5000 is read as 2048, 2048 and 904. A failed sequence
    ''' stops the read and its result is returned; otherwise the last sequence's result is returned.
    ''' </summary>
    Function ReadRegisterHS(ByRef Dev As Form1.DeviceParams, ByVal StartAddr As UInt32, ByVal NumAddr As UInt16, ByRef BurstArr() As UInt16) As Integer
        Dim ret As Integer = -2
        Dim curAddr As Integer = 0
        Dim HSRegs(16383) As Byte
        While (curAddr < NumAddr)
            Dim PacketsinthisSequence As Integer = Math.Min(2048, NumAddr - curAddr)
            ' Each sequence starts where the last one ended, so the second sequence of a
            ' 5000-address read starts at StartAddr + 2048.
            Dim startaddrseq As UInt32 = StartAddr + curAddr
            ret = ReadRegisterHSLAN_requestpackets(Dev, startaddrseq, PacketsinthisSequence, HSRegs)
            If ret <> 1 Then Return ret
            For i = 0 To PacketsinthisSequence - 1
                BurstArr(4 * curAddr + 4 * i) = HSRegs(8 * i) * 256 + HSRegs(8 * i + 1)
                BurstArr(4 * curAddr + 4 * i + 1) = HSRegs(8 * i + 2) * 256 + HSRegs(8 * i + 3)
                BurstArr(4 * curAddr + 4 * i + 2) = HSRegs(8 * i + 4) * 256 + HSRegs(8 * i + 5)
                BurstArr(4 * curAddr + 4 * i + 3) = HSRegs(8 * i + 6) * 256 + HSRegs(8 * i + 7)
            Next
            curAddr += PacketsinthisSequence
        End While

        Return ret
    End Function


    ''' <summary>
    ''' Sends four write frames in a single Send. Register 617 gets MC_BlockNr, 618 gets MC_Mode,
    ''' 619 gets MC_NumBlocks, and 616 gets CMD_ChSet last. Each frame has the WriteRegister layout.
    ''' Res must have room for every byte that arrives, because each Receive is copied in right
    ''' after the bytes gathered so far.
    ''' </summary>
    Private Function ReadRegisterHSLAN_requestpackets(ByRef Dev As Form1.DeviceParams, ByVal startaddrseq As UInt32, ByVal PacketsinthisSequence As Integer, ByRef Res() As Byte) As Integer

        Dim ret As Integer = -1
        Dim ans(65535) As Byte

        Dim nrTotalRCVBytes As Integer = 0
        Dim numRx As Integer = 0


        Dim MC_Mode As UInt16 = 0 'Command channel, setup control register of mem ctrl
        Dim MC_BlockNr As UInt16 = 0 'setup start address block nr of mem ctrl
        Dim MC_NumBlocks As UInt16 = 0 'setup number of blocks of mem ctrl
        Dim CMD_ChSet As UInt16 = &HF7EE 'ls byte enable reply channel only for data message -> e77e 

        Dim DeviceParamArrIDX_MC_Ctrl As UInt16 = 616
        Dim DeviceParamArrIDX_MC_SetBlockNr As UInt16 = 617
        Dim DeviceParamArrIDX_MC_SetNumBlocks As UInt16 = 618
        Dim DeviceParamArrIDX_CMD_ChSet As UInt16 = 619


        Dim fcount2 As Integer = 0

        ' The address is split into two words. For example, startaddrseq &H00030010 gives
        ' MC_BlockNr 16 and MC_Mode 3. Because fcount2 is 0, the offset added to MC_Mode is 0 and
        ' MC_NumBlocks equals PacketsinthisSequence.
        MC_BlockNr = CUShort((startaddrseq And &HFFFFL))  'lower word does not change and is the block selector 
        MC_Mode = CUShort(startaddrseq >> 16) + CUShort(fcount2 * 4096)  'upper word is number of frames and offset of block nr from upper word
        MC_NumBlocks = CUShort(PacketsinthisSequence / (2 ^ (fcount2)))  'only due to upper word offset number of transmitted blocks is decreased by n halfs
        Dim reply_ch As UInt16 = &H997E
        ' This value replaces the &HF7EE set at the declaration, so &H997E is what is sent.
        CMD_ChSet = reply_ch

        Dim REQ As Byte() = {&H57, CUShort(DeviceParamArrIDX_MC_SetBlockNr >> 8), CByte(DeviceParamArrIDX_MC_SetBlockNr Mod 256),
                            CByte(MC_BlockNr >> 8), CByte(MC_BlockNr Mod 256),
                             &H57, CUShort(DeviceParamArrIDX_MC_SetNumBlocks >> 8), CByte(DeviceParamArrIDX_MC_SetNumBlocks Mod 256),
                            CByte(MC_Mode >> 8), CByte(MC_Mode Mod 256),
                             &H57, CUShort(DeviceParamArrIDX_CMD_ChSet >> 8), CByte(DeviceParamArrIDX_CMD_ChSet Mod 256),
                            CByte(MC_NumBlocks >> 8), CByte(MC_NumBlocks Mod 256),
                             &H57, CUShort(DeviceParamArrIDX_MC_Ctrl >> 8), CByte(DeviceParamArrIDX_MC_Ctrl Mod 256),
                            CByte(CMD_ChSet >> 8), CByte(CMD_ChSet Mod 256)
                            }



        Dev.TcpDev.Send(REQ)
        ret = 1

        Dim str1 As DateTime = Now

        Dim numtimeouts As Integer = 0
        ' Bytes are gathered until PacketsinthisSequence * 8 arrive or 2000 empty polls pass. The
        ' poll count is not reset between receives. If fewer bytes arrive, -1 is returned.
        While (nrTotalRCVBytes < (PacketsinthisSequence * 8) And numtimeouts < 2000)
            While ((Dev.TcpDev.Available = 0) And numtimeouts < 2000)  'uscita quando buffer pieno ( o quando dati.available >0??)
                numtimeouts = numtimeouts + 1
                System.Threading.Thread.Sleep(1)
            End While

            If Dev.TcpDev.Available > 0 Then
                numRx = Dev.TcpDev.Receive(ans)
                ret = 1
                Array.Copy(ans, 0, Res, nrTotalRCVBytes, numRx)  'secondo num di rcv aggiunge a res
                nrTotalRCVBytes += numRx
            End If
        End While
        If nrTotalRCVBytes < (PacketsinthisSequence * 8) Then ret = -1

        Dim Laufzeit As TimeSpan = TimeSpan.FromTicks(Now.Ticks - str1.Ticks)
        Return ret
    End Function


    ' Private DAQ Function
    Private Function ReadRegister_RAW(ByRef LocalSocket As Socket, ByVal REQ() As Byte, ByRef ANS() As Byte) As Integer
        If LocalSocket.Available > 0 Then
            MsgBox("LocalSocket.Available = " & LocalSocket.Available)
            LocalSocket.Receive(ANS)
        End If
        Try
            LocalSocket.Send(REQ)
        Catch ex As Exception
        End Try
        Dim numRx As Integer
        Try
            numRx = LocalSocket.Receive(ANS)
        Catch ex As Exception
        End Try
        Return numRx
    End Function

End Class
