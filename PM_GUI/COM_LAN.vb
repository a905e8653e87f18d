' Talks to one device over TCP port 5025 with a small byte-command protocol: "W" frames write a
' 16-bit register, and "R" and "M" frames read one or several registers, with addresses and values
' sent high byte first. Connect opens the socket and checks the device's identity string. Every
' other method then uses that socket, either directly or through the lanDev field of a
' Form1.DeviceParams. Single and multi reads go through ReadRegister_RAW, while the burst, frame
' and HS reads write control registers and then poll Available until enough data has arrived.
Imports System.Net.Sockets
Imports System.Net
Imports System.Text
Imports System.Threading

Public Class COM_LAN
    ''' <summary>
    ''' Replaces LocalSocket with a fresh connection and returns 1 only when the device's identity
    ''' reply starts with the family picked from Descr. In that case Descr is overwritten with the
    ''' full reply. Errors from closing the old socket and from EndConnect are appended to ResStr,
    ''' and the other failures are shown in message boxes.
    ''' </summary>
    Public Function Connect(ByRef LocalSocket As Socket, ByVal IP As String, ByRef Descr As String, ByRef ResStr As String) As Integer
        ' False converts to 0, so the function returns 0 unless the identity check succeeds.
        Dim Success As Integer = False
        Dim ip_end As IPEndPoint
        Dim syncr As IAsyncResult
        Dim SendBuf As Byte()
        Dim ReadBuf As Byte()
        Dim bytesread As Integer
        ' Shutting down and closing the previous socket may throw, for example if it was never
        ' connected. Those exceptions are only appended to ResStr so that reconnecting still goes
        ' ahead.
        Try
            LocalSocket.Shutdown(SocketShutdown.Both)
        Catch ex As Exception
            ResStr += ex.ToString
        End Try
        Try
            LocalSocket.Close()
        Catch ex As Exception
            ResStr += ex.ToString
        End Try
        ' The 4000 ms timeouts bound the blocking Send and Receive in ReadRegister_RAW, so a
        ' silent device makes a read return 0 rather than hang.
        LocalSocket = New Socket(AddressFamily.InterNetwork, SocketType.Stream, ProtocolType.Tcp) With {
            .ReceiveTimeout = 4000,
            .SendTimeout = 4000,
            .NoDelay = True,
            .ReceiveBufferSize = 32768
        }
        ' IPAddress.Parse is outside any Try, so a malformed IP string throws out of Connect.
        ip_end = New IPEndPoint(IPAddress.Parse(IP), 5025)
        syncr = LocalSocket.BeginConnect(ip_end, Nothing, Nothing)
        ' Waits at most 2000 ms for the asynchronous connect. EndConnect is only called when the
        ' wait handle is signalled in time.
        If syncr.AsyncWaitHandle.WaitOne(2000, False) = False Then
            ResStr += "Handle not received."
            MsgBox("Timeout connecting to " + IP)
        ElseIf Not EndConnectOk(LocalSocket, syncr, ResStr) Then
            MsgBox("Cannot connect to " + IP)
        Else
            ReDim SendBuf(33)
            ReDim ReadBuf(31)
            ' The prefix of Descr selects one of three "M" requests, each with a count of 16
            ' followed by 16 address pairs. Descr is then normalised to "EPS", "LU" or "PM", which
            ' is the prefix the reply must carry. For example, a Descr of "LU2" becomes "LU".
            If Descr.StartsWith("EPS") Then
                SendBuf = New Byte() _
                        {Asc("M"c), 16,
                                    0, 96, 0, 97, 0, 98, 0, 99, 0, 100, 0, 101, 0, 102, 0, 103,
                                    0, 104, 0, 105, 0, 106, 0, 107, 0, 108, 0, 109, 0, 110, 0, 111}
                Descr = "EPS"
            ElseIf Descr.StartsWith("LU") Then
                SendBuf = New Byte() _
                        {Asc("M"c), 16,
                                    0, 68, 0, 69, 0, 70, 0, 71, 0, 72, 0, 73, 0, 74, 0, 75,
                                    0, 76, 0, 77, 0, 78, 0, 79, 0, 80, 0, 81, 0, 82, 0, 83}
                Descr = "LU"
            Else
                SendBuf = New Byte() _
                        {Asc("M"c), 16,
                                    2, 144, 2, 145, 2, 146, 2, 147, 2, 148, 2, 149, 2, 150, 2, 151,
                                    2, 152, 2, 153, 2, 154, 2, 155, 2, 156, 2, 157, 2, 158, 2, 159}
                Descr = "PM"
            End If
            ' The answer to 16 registers is 32 bytes, which is exactly the size of ReadBuf.
            bytesread = ReadRegister_RAW(LocalSocket, SendBuf, ReadBuf)
            If bytesread < 32 Then
                MsgBox("Cannot read from Device: " + CStr(bytesread))
            Else
                If bytesread <> 32 Then
                    MsgBox("bytesRec1 (32) = " + CStr(bytesread))
                End If
                Dim tmp As New ASCIIEncoding()
                ' The 32 reply bytes are read as ASCII text, and every space is removed before the
                ' prefix check. A reply such as "P M 1 2" therefore becomes "PM12".
                Dim tmpstr As String = tmp.GetString(ReadBuf)
                tmpstr = tmpstr.Replace(" ", "")
                If tmpstr.StartsWith(Descr) Then
                    Success = 1
                    Descr = tmpstr
                Else
                    MsgBox("Device is not a " + Descr + ": " + tmpstr)
                End If
            End If
        End If
        Return Success
    End Function

    ''' <summary>
    ''' Turns an EndConnect exception into False and appends its text to ResStr, so Connect can
    ''' report the failure without a Try of its own.
    ''' </summary>
    Private Function EndConnectOk(ByVal LocalSocket As Socket, ByVal syncr As IAsyncResult, ByRef ResStr As String) As Boolean
        Try
            LocalSocket.EndConnect(syncr)
            Return True
        Catch ex As Exception
            ResStr += ex.ToString
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Returns 1 if either Shutdown or Close succeeded. ResStr is replaced rather than appended to,
    ''' and holds one line per exception.
    ''' </summary>
    Public Function Disconnect(ByRef LanDev As Socket, ByRef ResStr As String) As Integer
        Dim success As Integer = 0
        Dim DisconnectRes As String = ""
        Try
            LanDev.Shutdown(SocketShutdown.Both)
            success = 1
        Catch ex As Exception
            DisconnectRes += ex.ToString() + vbCr
        End Try
        Try
            LanDev.Close()
            success = 1
        Catch ex As Exception
            DisconnectRes += ex.ToString() + vbCr
        End Try
        ResStr = DisconnectRes
        Return success
    End Function

    Public Sub New()

    End Sub
    ''' <summary>
    ''' Sends a five-byte frame and reads no reply; 1 is returned whatever Send reports. For
    ''' example, RegAddr 617 with RegData 27275 is sent as "W", 2, 105, 106, 139.
    ''' </summary>
    Public Function WriteRegister(ByRef Dev As Socket, ByVal RegAddr As UShort, ByVal RegData As UShort) As Integer
        Dim SendBuf() As Byte = New Byte() _
            {Asc("W"c), CByte(RegAddr \ 256), CByte(RegAddr Mod 256), CByte(RegData \ 256), CByte(RegData Mod 256)}
        Dim sendBytes As Integer = Dev.Send(SendBuf)
        Return 1
    End Function

    ''' <summary>
    ''' Sends "R" followed by the address and takes the first two reply bytes as a big-endian value.
    ''' For example, a reply of 1, 44 gives 300. The number of bytes received is returned, and a
    ''' reply shorter than two bytes yields RegData 0.
    ''' </summary>
    Public Function ReadRegister(ByRef Dev As Socket, ByVal RegAddr As UShort, ByRef RegData As UShort) As Integer
        Dim ReadBuf(1023) As Byte
        Dim SendBuf() As Byte = New Byte() _
            {Asc("R"c), CByte(RegAddr \ 256), CByte(RegAddr Mod 256)}
        Dim bytesread As Integer = ReadRegister_RAW(Dev, SendBuf, ReadBuf)
        If bytesread < 2 Then
            RegData = 0
        Else
            If bytesread > 2 Then
                MsgBox("bytesRec3(2) = " + CStr(bytesread))
            End If
            RegData = ReadBuf(0) * 256 + ReadBuf(1)
        End If
        Return bytesread
    End Function

    ''' <summary>
    ''' Reads several registers in one "M" request made of the count byte followed by address pairs.
    ''' The count is a single byte, so RegAddr may hold at most 255 entries. On success RegData is
    ''' replaced by a new array with one value per two bytes received.
    ''' </summary>
    Public Function ReadRegister(ByRef Dev As Form1.DeviceParams, ByVal RegAddr() As UShort, ByRef RegData() As UShort) As Integer
        Dim Success As Integer
        Dim ReadBuf(1023) As Byte
        Dim AddrLen As Integer = RegAddr.Length
        ' The buffer holds 2 * AddrLen + 2 bytes. For three addresses that is 8 bytes: "M", 3 and
        ' three high/low pairs.
        Dim SendBuf(2 * AddrLen + 1) As Byte
        SendBuf(0) = Asc("M"c)
        SendBuf(1) = CByte(AddrLen)
        Dim i As Integer
        For i = 1 To AddrLen
            SendBuf(2 * i) = RegAddr(i - 1) \ 256
            SendBuf(2 * i + 1) = RegAddr(i - 1) Mod 256
        Next
        Dim bytesread As Integer = 0
        Dim retry As Integer = 0
        ' With retry < 1 the body runs once, so there is a single attempt.
        While bytesread = 0 And retry < 1
            bytesread = ReadRegister_RAW(Dev.lanDev, SendBuf, ReadBuf)
            retry += 1
        End While
        ' No answer at all disconnects the device's socket, so a later call has to reconnect
        ' before reading again.
        If bytesread = 0 Then
            Dim res As String = ""
            Disconnect(Dev.lanDev, res)
            ReDim RegData(RegAddr.Length)
            Success = 0
        Else
            Dim numBytes As Integer = RegAddr.Count * 2
            If bytesread <> numBytes Then
                MsgBox("bytesRec4 (" + CStr(numBytes) + ") = " + CStr(bytesread))
            End If
            ' Values are decoded from the bytes actually received, so a short reply gives fewer
            ' values than there are addresses.
            Dim ReadBufCount As Integer = bytesread \ 2
            Dim ReadBufCountArr(ReadBufCount - 1) As UInt16
            For i = 1 To bytesread \ 2
                ReadBufCountArr(i - 1) = CUShort(ReadBuf(2 * (i - 1)) * 256 + ReadBuf(2 * (i - 1) + 1))
            Next
            RegData = ReadBufCountArr
            Success = 1
        End If
        Return Success
    End Function

    ''' <summary>
    ''' Requests the register range RegStart..RegStop and decodes the reply low byte first, unlike
    ''' the reads above. RegData only chooses the command word. Returns 1 on success, or -2 after 11
    ''' failed outer passes.
    ''' </summary>
    Public Function ReadRegisterBurst(ByRef Dev As Form1.DeviceParams, ByVal RegAddr As UShort, ByVal RegStart As UShort, ByVal RegStop As UShort, ByVal RegData As UShort, ByRef BurstArr() As UInt16) As Integer
        Dim Success As Integer = -2
        ' Two bytes per register. For example, RegStart 10 and RegStop 19 expect 20 bytes and fill
        ' BurstArr(0) to BurstArr(9). RegStop must not be below RegStart.
        Dim ExpectedSize = (CUShort(RegStop - RegStart) + 1) * 2
        Dim ReadBuf(4095) As Byte
        Dim repeat As Integer = 0
        Do
            Dim DataRead As Integer = 0
            Dim retry As Integer = 0
            Dim tstart As DateTime = Now()
            Dim tstart2 As DateTime = Now()
            While DataRead < ExpectedSize And retry < 1000
                ' Stale bytes are drained before each request so that they are not taken as part
                ' of this reply.
                If Dev.lanDev.Available > 0 Then Dev.lanDev.Receive(ReadBuf)

                WriteRegister(Dev.lanDev, 617, RegStart)
                Thread.Sleep(10)
                WriteRegister(Dev.lanDev, 619, RegStop)
                Thread.Sleep(10)

                ' 743 and 741 each write their own value to register 616. Any other RegData writes
                ' only the two range registers.
                If RegData = 743 Then
                    WriteRegister(Dev.lanDev, 616, 27275)
                ElseIf RegData = 741 Then
                    WriteRegister(Dev.lanDev, 616, 27276)
                End If


                Dim retry_avail As Integer = 0
                ' Polls in 1 ms steps, up to about 2000 ms, until the whole reply is buffered.
                ' Only then is it read with a single Receive.
                While Dev.lanDev.Available < ExpectedSize And retry_avail < 2000
                    Thread.Sleep(1)
                    retry_avail += 1
                End While
                If Dev.lanDev.Available >= ExpectedSize Then
                    DataRead = Dev.lanDev.Receive(ReadBuf)
                    Dim size As UInt16 = CUShort(RegStop - RegStart)
                    Dim i As Integer = 0
                    For i = 0 To size
                        BurstArr(i) = CUShort(ReadBuf(2 * i) + ReadBuf(2 * i + 1) * 256)
                    Next
                    Success = 1
                End If
                retry += 1
            End While
            ' The inner loop allows up to 1000 request cycles. Running out of them is logged with
            ' a timestamp to Form1's log file.
            If retry >= 1000 Then
                PM_GUI.Form1.AddToLogFile(PM_GUI.Form1.LOGFILE_FULLPATHNAME, vbCr + Date.Now.ToString("yyyy/MM/dd HH:mm:ss") + vbCr)
                PM_GUI.Form1.AddToLogFile(PM_GUI.Form1.LOGFILE_FULLPATHNAME, "ReadRegisterBurst: Max. sequences reached during transfer of Frame" + vbCr)
            End If
            Dim tstop As DateTime = Now()
            ' A failed pass yields to the UI with DoEvents and tries again. The counter stops the
            ' loop after the eleventh failure.
            If Success <> 1 Then
                repeat += 1
                If repeat > 10 Then Exit Do
                System.Windows.Forms.Application.DoEvents()
            End If
        Loop While Success <> 1
        Return Success

    End Function
    ''' <summary>
    ''' Requests block BlockNr as one 4096-byte frame. The block number goes to register 617, and
    ''' then 27273 is written to 616. The retry, drain and logging scheme is the same as in
    ''' ReadRegisterBurst.
    ''' </summary>
    Public Function ReadRegisterFr(ByRef Dev As Form1.DeviceParams, ByVal BlockNr As UShort, ByRef BurstArr() As Byte) As Integer
        Dim Success As Integer = -2
        Dim ExpectedSize = 4096
        ReDim BurstArr(4095) ' = frame back to PMFw
        Dim ReadBuf(4095) As Byte 'all buffer from PMIf
        Dim repeat As Integer = 0
        Do
            Dim DataRead As Integer = 0
            Dim retry As Integer = 0
            Dim tstart As DateTime = Now()
            Dim tstart2 As DateTime = Now()
            While DataRead < ExpectedSize And retry < 1000
                If Dev.lanDev.Available > 0 Then Dev.lanDev.Receive(ReadBuf)

                WriteRegister(Dev.lanDev, 617, BlockNr)
                Thread.Sleep(10)

                WriteRegister(Dev.lanDev, 616, 27273)


                Dim retry_avail As Integer = 0
                While Dev.lanDev.Available < ExpectedSize And retry_avail < 2000
                    Thread.Sleep(1)
                    retry_avail += 1
                End While
                If Dev.lanDev.Available >= ExpectedSize Then
                    DataRead = Dev.lanDev.Receive(ReadBuf)
                    ' BurstArr is made to refer to the local receive array, so the array allocated
                    ' at the start of the method is not the one returned.
                    BurstArr = ReadBuf
                    Success = 1
                End If
                retry += 1
            End While
            If retry >= 1000 Then
                PM_GUI.Form1.AddToLogFile(PM_GUI.Form1.LOGFILE_FULLPATHNAME, vbCr + Date.Now.ToString("yyyy/MM/dd HH:mm:ss") + vbCr)
                PM_GUI.Form1.AddToLogFile(PM_GUI.Form1.LOGFILE_FULLPATHNAME, "ReadRegisterHS: Max. sequences reached during transfer of Frame" + vbCr)
            End If
            Dim tstop As DateTime = Now()
            If Success <> 1 Then
                repeat += 1
                If repeat > 10 Then Exit Do
                System.Windows.Forms.Application.DoEvents()
            End If
        Loop While Success <> 1
        Return Success

    End Function
    ''' <summary>
    ''' Reads NumAddr entries of 8 bytes each starting at StartAddr, and unpacks every entry into
    ''' four big-endian UInt16 values. BurstArr must therefore hold 4 * NumAddr values. Only the
    ''' Success of the last chunk is returned.
    ''' </summary>
    Public Function ReadRegisterHS(ByRef Dev As Form1.DeviceParams, ByVal StartAddr As UInt32, ByVal NumAddr As UInt16, ByRef BurstArr() As UInt16) As Integer
        Dim Success As Integer = -2
        Dim CurrentStartAddr = 0

        Dim ReadBuf(4096 * 4 - 1) As Byte
        While CurrentStartAddr < NumAddr
            ' Chunks are at most 2048 entries, because 2048 * 8 bytes fills ReadBuf exactly. For
            ' example, NumAddr 5000 is read as 2048, 2048 and 904 entries.
            Dim entriesinthissequence = Math.Min(2048, NumAddr - CurrentStartAddr)
            Dim currentstartaddrseq = CUInt(StartAddr + CurrentStartAddr)
            Success = ReadRegisterHSLAN_requestpackets(Dev, currentstartaddrseq, entriesinthissequence, ReadBuf)
            For i As Integer = 0 To entriesinthissequence - 1
                BurstArr(4 * CurrentStartAddr + 4 * i) = ReadBuf(8 * i) * 256 + ReadBuf(8 * i + 1)
                BurstArr(4 * CurrentStartAddr + 4 * i + 1) = ReadBuf(8 * i + 2) * 256 + ReadBuf(8 * i + 3)
                BurstArr(4 * CurrentStartAddr + 4 * i + 2) = ReadBuf(8 * i + 4) * 256 + ReadBuf(8 * i + 5)
                BurstArr(4 * CurrentStartAddr + 4 * i + 3) = ReadBuf(8 * i + 6) * 256 + ReadBuf(8 * i + 7)
            Next
            CurrentStartAddr += entriesinthissequence
        End While

        Return Success
    End Function
    ''' <summary>
    ''' Sends four "W" frames in one Send: the low address word, the high address word, the packet
    ''' count and the start command. It then gathers 8 bytes per packet into Res, which must have
    ''' room for PacketsinthisSequence * 8 bytes. Returns 1 if the full amount arrived, otherwise
    ''' -1.
    ''' </summary>
    Private Function ReadRegisterHSLAN_requestpackets(ByRef Dev As Form1.DeviceParams, ByVal startaddrseq As UInt32, ByVal PacketsinthisSequence As Integer, ByRef Res() As Byte) As Integer
        Dim ResHSAddr(4096 * 16 - 1) As Byte
        Dim Success As Integer = -1
        Dim SeqCounter As Integer = 0
        Dim datapos As Integer = 0
        Dim LANRes As Integer = 0
        Dim REG_BurstCmd_689 As UShort = 617 '0x0269; //Start register for HS PM Readout
        Dim REG_BurstStartAddr_827 As UInt16 = 618 '0x026A; // Address of the PMIfBurstReadStartAddr register
        Dim REG_BurstBlocksizeinPackets_691 As UInt16 = 619 '0x026B; //Address of the PMIfBurstReadEndAddr register
        Dim REG_BurstReadCmd_689 As UInt16 = 616 '0x0268; //Address of the PMIfBurstReadCmd register
        Dim BurstLANSeqStartAddr As UInt16
        Dim BurstLANSeqStartAddrBase As UInt16
        Dim BurstLANSeqPackets As UInt16
        Dim REG_BurstCmd1_send As UInt16 = 39294 '0x997E;
        Dim bytesSend As Integer
        'This interface requests LANHSCopySize/ 8 (one packet is 8 bytes)
        BurstLANSeqStartAddr = startaddrseq And 65535
        ' SeqCounter stays 0, so the base is simply the upper 16 bits and the packet count is
        ' unchanged. For example, startaddrseq 0x00012345 sends 0x2345 to 617 and 1 to 618.
        BurstLANSeqStartAddrBase = (startaddrseq >> 16) + SeqCounter * 4096
        BurstLANSeqPackets = PacketsinthisSequence / (2 ^ SeqCounter)
        Dim SendBuf() As Byte = New Byte() _
            {Asc("W"c), CByte(REG_BurstCmd_689 \ 256), CByte(REG_BurstCmd_689 Mod 256), CByte(BurstLANSeqStartAddr \ 256), CByte(BurstLANSeqStartAddr Mod 256),
             Asc("W"c), CByte(REG_BurstStartAddr_827 \ 256), CByte(REG_BurstStartAddr_827 Mod 256), CByte(BurstLANSeqStartAddrBase \ 256), CByte(BurstLANSeqStartAddrBase Mod 256),
             Asc("W"c), CByte(REG_BurstBlocksizeinPackets_691 \ 256), CByte(REG_BurstBlocksizeinPackets_691 Mod 256), CByte(BurstLANSeqPackets \ 256), CByte(BurstLANSeqPackets Mod 256),
             Asc("W"c), CByte(REG_BurstReadCmd_689 \ 256), CByte(REG_BurstReadCmd_689 Mod 256), CByte(REG_BurstCmd1_send \ 256), CByte(REG_BurstCmd1_send Mod 256)}

        bytesSend = Dev.lanDev.Send(SendBuf)

        Success = 1
        Dim startsendzeit As DateTime = Now()
        Dim startsend As Integer = 0
        'Wait for the transmit
        While datapos < PacketsinthisSequence * 8 And startsend < 2000

            While Dev.lanDev.Available = 0 And startsend < 2000
                Thread.Sleep(1)
                startsend += 1
            End While
            LANRes = 0
            If Dev.lanDev.Available > 0 Then
                LANRes = Dev.lanDev.Receive(ResHSAddr)
                Success = 1
            End If
            ' Each Receive fills the 64 KiB scratch buffer from offset 0, so its bytes are
            ' appended to Res at datapos. If nothing was received, LANRes is 0 and the copy does
            ' nothing.
            Array.Copy(ResHSAddr, 0, Res, datapos, LANRes)
            datapos += LANRes

        End While
        If datapos < PacketsinthisSequence * 8 Then Success = -1
        Dim stopsendzeit As DateTime = Now()
        Dim deltadatenzeit As TimeSpan = TimeSpan.FromTicks(stopsendzeit.Ticks - startsendzeit.Ticks)

        Return Success
    End Function

    ''' <summary>
    ''' Sends REQ and takes a single Receive into ANS as the whole answer, so at most ANS.Length
    ''' bytes are read. Exceptions, including a receive timeout, are swallowed, and bytesRead then
    ''' stays 0.
    ''' </summary>
    Private Function ReadRegister_RAW(ByRef LocalSocket As Socket, ByVal REQ() As Byte, ByRef ANS() As Byte) As Integer
        Dim sendBytes As Integer
        Dim bytesRead As Integer
        ' Leftover bytes from an earlier exchange are reported and read into ANS first, so that
        ' they are not mistaken for the answer. ANS is then overwritten by the real reply.
        If LocalSocket.Available > 0 Then
            MsgBox("LocalSocket.Available = " + CStr(LocalSocket.Available))
            Dim BytesRem As Integer = LocalSocket.Receive(ANS)
        End If
        Try
            sendBytes = LocalSocket.Send(REQ)
        Catch ex As Exception
        End Try
        Try
            bytesRead = LocalSocket.Receive(ANS)
        Catch ex As Exception
        End Try
        Return bytesRead

    End Function
End Class
