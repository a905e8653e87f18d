' Talks to a device over UDP using fixed 12-byte requests: six 16-bit words holding a command
' letter, arguments and a checksum from CRC16. Single-register reads and writes retry up to 20
' times and accept one 8-byte reply that starts with a status word. The block reads collect
' 1024-byte datagrams, and their chunking wrappers call the raw versions page by page. Connect
' builds on ReadRegister. Each call opens and closes its own UdpClient, so no socket state carries
' over between calls; failures show a MsgBox and return 0.
Imports System.Net
Imports System.Net.Sockets
Imports System.Text

Public Class COM_UDP

 ''' <summary>
 ''' For each of the first length words, rotates crc left by one bit within 16 bits and then XORs in
 ''' the word. Starting from &amp;HFFFF, the rotation keeps FFFF, and XOR with "W" (&amp;H57) gives
 ''' &amp;HFFA8 after the first word.
 ''' </summary>
 Private Function CRC16(crc As UInt16, ByRef data As UInt16(), length As UInt16) As UInt16
        Dim i As UInt16
        For i = 0 To length - 1
            ' The left shift of the UInt16 drops the top bit and the right shift by 15 brings it
            ' back at bit 0, forming a 16-bit rotate; e.g. &H8001 becomes &H0003.
            crc = CUInt(crc << 1) Or CUInt(crc >> (16 - 1))
            crc = CUInt(crc) Xor CUInt(data(i))
        Next i
        Return crc
    End Function


    ''' <summary>
    ''' Reads 16 registers from 656 upward to build a 32-byte name, two ASCII characters per
    ''' register with the high byte first. It returns 1 and puts the space-stripped name in ResStr
    ''' only when the name starts with Descr. On a mismatch it shows a message and returns 0. If any
    ''' read fails it returns 0 and leaves ResStr unchanged.
    ''' </summary>
    Public Function Connect(ByRef LocalEndPoint As System.Net.IPEndPoint, ByRef Descr As String, ByRef ResStr As String) As Integer
        Dim res As Integer = 0
        Dim udpResp As Byte()
        Dim read_val As UInt16 = 0

        res = 1

        'Get description/name of the device
        ReDim udpResp(31) ' 32 Byte

        Dim i As Integer
        For i = 0 To 15
            ' After a failed read res stays 0, so the remaining reads are skipped and their bytes
            ' stay zero.
            If res > 0 Then
                res = ReadRegister(LocalEndPoint, 656 + i, read_val)
                If res > 0 Then
                    ' e.g. a value of &H4142 stores "A" and then "B".
                    udpResp((2 * i)) = CByte(read_val >> 8)
                    udpResp((2 * i) + 1) = CByte(read_val And 255)
                End If
            End If
        Next
        ' res is the reply length (8) from the last successful read; any nonzero value counts as
        ' true.
        If res Then
            Dim devName As String = System.Text.Encoding.ASCII.GetString(udpResp) 'Check if device name starts with Descr
            ' Only spaces are removed; zero bytes decode to NUL characters and stay in devName and
            ' ResStr.
            devName = devName.Replace(" ", "") 'Remove Whitespaces
            If devName.StartsWith(Descr) Then
                res = 1
                ResStr = devName
            Else
                res = 0
                MsgBox("Device is not a " & Descr & ": " & devName)
            End If
        End If

        Return res
    End Function


    ''' <summary>
    ''' No socket is held between calls, so this only reports success.
    ''' </summary>
    Public Function Disconnect(ByRef LocalEndPoint As System.Net.IPEndPoint, ByRef ResStr As String) As Integer
        ResStr = "Disconnected from UDP."
        Return 1
    End Function


    ''' <summary>
    ''' Request words are "W", the address, the data, two zero words and the checksum of the first
    ''' five. Returns 1 only if an exact 8-byte reply arrives within 20 attempts and starts with the
    ''' status &amp;HAAAA.
    ''' </summary>
    Public Function WriteRegister(ByRef EP As System.Net.IPEndPoint, RegAddr As UInt16, RegData As UInt16) As Integer
        Dim traArr As UInt16()
        ReDim traArr(5)
        traArr(0) = Asc("W")
        traArr(1) = RegAddr
        traArr(2) = RegData
        traArr(3) = 0
        traArr(4) = 0
        Dim crc As UInt16 = CRC16(&HFFFF, traArr, 5)
        traArr(5) = crc


        ''Send Data
        Dim udpResp As Byte()
        Dim udpRespLen As Integer

        ' BlockCopy lays the six words out in the host's memory byte order, giving a 12-byte
        ' datagram.
        Dim send_a(traArr.Length * 2 - 1) As Byte
        Buffer.BlockCopy(traArr, 0, send_a, 0, send_a.Length)
        Dim udpClient As New UdpClient
        Dim i As Integer = 0
        ' Each pass resends the request and busy-polls Available for up to 0.2 s. The loop ends
        ' only when exactly 8 bytes are queued, so 20 unanswered passes take about 4 s.
        Do While Not (udpRespLen = 8) And i < 20
            i = i + 1 'avoid endless loop
            udpClient.Send(send_a, send_a.Length, EP)
            udpRespLen = udpClient.Available
            Dim t_start As DateTime = Now
            Dim t_end As DateTime = Now
            Dim time_delta As Double = 0

            Do While udpRespLen < 8 And time_delta < 0.2
                time_delta = (Now - t_start).TotalSeconds
                udpRespLen = udpClient.Available
            Loop

            If udpRespLen = 8 Then
                ' Receive replaces EP with the sender's endpoint, and because EP is ByRef, the
                ' caller sees that change.
                udpResp = udpClient.Receive(EP)
            End If
        Loop
        udpClient.Close()
        If udpRespLen <> 8 Then
            Return 0
        End If
        Dim response(udpResp.Length \ 2 - 1) As UInt16
        Buffer.BlockCopy(udpResp, 0, response, 0, udpResp.Length)

        Dim res_int As UInt16 = 0
        Select Case response(0)
            Case &HAAAA
                res_int = 1
            Case &HCCCC
                MsgBox("CRC ERROR during UDP write")
            Case &HEEEE
                MsgBox("COMMAND ERROR during UDP write")
            Case Else
                MsgBox("UNKNOWN ERROR during UDP write")
        End Select

        Return res_int
    End Function


    ''' <summary>
    ''' Sends "R" with the address. In the reply, word 0 is the status, word 1 a checksum and word 2
    ''' the data. Returns 8 (the reply length) on success and 0 otherwise, and callers test for a
    ''' value above 0.
    ''' </summary>
    Public Function ReadRegister(ByRef EP As System.Net.IPEndPoint, RegAddr As UInt16, ByRef RegData As UInt16) As Integer

        Dim traArr As UInt16()
        ReDim traArr(5)
        traArr(0) = Asc("R")
        traArr(1) = RegAddr
        traArr(2) = 0
        traArr(3) = 0
        traArr(4) = 0
        Dim crc0 As UInt16 = CRC16(&HFFFF, traArr, 5)
        traArr(5) = crc0

        ''Send Data
        Dim udpResp As Byte()
        Dim udpRespLen As Integer

        Dim send_a(traArr.Length * 2 - 1) As Byte
        Buffer.BlockCopy(traArr, 0, send_a, 0, send_a.Length)
        Dim udpClient As New UdpClient
        Dim i As Integer = 0
        Do While Not (udpRespLen = 8) And i < 20
            i = i + 1 'avoid endless loop
            udpClient.Send(send_a, send_a.Length, EP)
            udpRespLen = udpClient.Available
            Dim t_start As DateTime = Now
            Dim t_end As DateTime = Now
            Dim time_delta As Double = 0

            Do While udpRespLen < 8 And time_delta < 0.2
                time_delta = (Now - t_start).TotalSeconds
                udpRespLen = udpClient.Available
            Loop

            If udpRespLen = 8 Then
                udpResp = udpClient.Receive(EP)
            End If
        Loop
        udpClient.Close()
        If udpRespLen <> 8 Then
            Return 0
        End If
        Dim response(udpRespLen \ 2 - 1) As UInt16
        Buffer.BlockCopy(udpResp, 0, response, 0, udpResp.Length)

        Dim res_int As UInt16 = 0
        Select Case response(0)
            Case &HAAAA
                ' RegData is set before the checksum test below, so a 0 return can still leave it
                ' changed.
                RegData = response(2)
                res_int = 1
            Case &HCCCC
                MsgBox("CRC ERROR during UDP read")
            Case &HEEEE
                MsgBox("COMMAND ERROR during UDP read")
            Case Else
                MsgBox("UNKNOWN ERROR during UDP read")
        End Select

        ' The reply checksum continues from the request checksum crc0 over the data word only. For
        ' example, crc0 &H1234 rotates to &H2468, and XOR with data &H0001 gives &H2469. This test
        ' runs whatever the status was.
        Dim crc1 As UInt16 = CRC16(crc0, {response(2), 0}, 1)
        If crc1 <> response(1) Then
            MsgBox("WRONG CRC in UDP response")
            res_int = 0  'bad overall operation
        End If


        If res_int = 1 Then
            Return udpResp.Length
        Else
            Return 0
        End If
    End Function

    ''' <summary>
    ''' Reads the addresses one at a time, in order, into a freshly zeroed RegData. It stops at the
    ''' first failure, so that entry and later ones stay 0. Returns the last single-read result: 8
    ''' when all succeed, 0 after a failure, and 1 for an empty list.
    ''' </summary>
    Public Function ReadRegister(ByRef EP As System.Net.IPEndPoint, RegAddr() As UInt16, ByRef RegData() As UInt16) As Integer
        Dim len As Integer = RegAddr.Length
        Dim data_read As UInt16 = 0
        ReDim RegData(len - 1)
        Dim res As Integer
        res = 1
        For i As Integer = 0 To len - 1
            If res > 0 Then
                res = ReadRegister(EP, RegAddr(i), data_read)
                If res > 0 Then
                    RegData(i) = data_read
                End If
            End If
        Next
        Return res
    End Function

    ''' <summary>
    ''' Sends one "B" request with no retry and always resizes BurstArr to 512 words. It waits up to
    ''' 1 s, then succeeds only if exactly 1024 bytes are queued, copying them as 512 words;
    ''' otherwise it shows the byte count and returns 0.
    ''' </summary>
    Public Function ReadRegisterBurst_raw(ByRef EP As System.Net.IPEndPoint, RegAddr As UInt16, RegStart As UInt16, RegData As UInt16, ByRef BurstArr() As UInt16) As Integer
        Dim traArr As UInt16()
        ReDim traArr(5)
        traArr(0) = Asc("B")
        traArr(1) = RegAddr
        traArr(2) = RegStart
        traArr(3) = 0
        traArr(4) = RegData
        Dim crc As UInt16 = CRC16(&HFFFF, traArr, 5)
        traArr(5) = crc

        ''Send Data
        Dim udpMaxRespLen As Integer = 2 * 512
        Dim udpResp As Byte() 'Max response length = 2 bytest per 16-bit reg.  So dim to 1024 = 512 registers.
        ReDim udpResp(udpMaxRespLen - 1)

        Dim BurstLen As Integer = 512 '1 page

        ReDim BurstArr(BurstLen - 1) 'initialize Read data array to right length

        Dim send_a(traArr.Length * 2 - 1) As Byte 'Write data into byte array
        Buffer.BlockCopy(traArr, 0, send_a, 0, send_a.Length)
        Dim udpClient As New UdpClient
        udpClient.Send(send_a, send_a.Length, EP)
        'convert byte array from UDP response into ushort array like response and read data / res  
        Dim t_start As DateTime = Now
        Dim t_end As DateTime = Now
        Dim time_delta As Double = 0
        Do While udpClient.Available < udpMaxRespLen And time_delta < 1
            time_delta = (Now - t_start).TotalSeconds
        Loop


        If udpClient.Available = udpMaxRespLen Then
            udpResp = udpClient.Receive(EP)
            udpClient.Close()

            Buffer.BlockCopy(udpResp, 0, BurstArr, 0, BurstLen * 2)
            Return 1
        Else
            Dim availBytes As Integer = udpClient.Available
            udpClient.Close()
            MsgBox("ReadRegisterBurst: udpClient.Available = " & availBytes)
            Return 0
        End If

    End Function

    ''' <summary>
    ''' Reads RegStart through RegStop inclusive in 512-word pages, each requested from RegStart +
    ''' r, keeping only the words still needed. For example, 0 to 999 gives 1000 words: the first
    ''' page fills 0 to 511, and the second starts at 512 and keeps 488 words. Returns the last
    ''' page's result, so 1 only when every page arrived.
    ''' </summary>
    Public Function ReadRegisterBurst(ByRef EP As System.Net.IPEndPoint, RegAddr As UInt16, RegStart As UInt16, RegStop As UInt16, RegData As UInt16, ByRef BurstArr() As UInt16) As Integer
        Dim res As Integer
        Dim BurstLen As Integer = RegStop - RegStart + 1
        Dim r As Integer = 0

        ReDim BurstArr(BurstLen - 1)
        Dim BurstData(511) As UInt16

        While r < BurstLen
            Dim tmpres As Integer = ReadRegisterBurst_raw(EP, RegAddr, RegStart + r, RegData, BurstData)
            res = tmpres
            Dim WriteLen As Integer = Math.Min(512, BurstLen - r)
            If tmpres > 0 Then
                ' BlockCopy offsets are in bytes, hence 2 * r for 16-bit words.
                Buffer.BlockCopy(BurstData, 0, BurstArr, 2 * r, 2 * WriteLen)
                ' r only advances on success. A failed page ends the read.
                r = r + WriteLen
            Else
                Exit While
            End If
        End While

        Return res
    End Function

    ''' <summary>
    ''' Sends "T" with start word BlockNr * 2048 (block 3 gives 6144) and expects four 1024-byte
    ''' datagrams, 4096 bytes in all. Each of up to 20 attempts resends the request and collects
    ''' pages for 0.3 s. On success BurstArr becomes the whole buffer.
    ''' </summary>
    Public Function ReadRegisterFr(ByRef EP As System.Net.IPEndPoint, FrMode As UInt16, BlockNr As UInt16, ByRef BurstArr() As Byte) As Integer
        Dim BurstLen As Integer = 4
        Dim pagelen As Integer = 1024 'bytes
        Dim traArr As UInt16()
        'Create command
        ReDim traArr(5)
        traArr(0) = Asc("T") 'read fast
        traArr(1) = 0
        traArr(2) = BlockNr * 2048 'start address
        traArr(3) = 0
        traArr(4) = 0
        Dim crc As UInt16 = CRC16(&HFFFF, traArr, 5)
        traArr(5) = crc
        'Prepare response array
        Dim udpResp As Byte()  'Response array
        Dim udpMaxRespLen As Integer = BurstLen * pagelen
        ReDim udpResp(udpMaxRespLen - 1)
        'Write data into byte array
        Dim send_a(traArr.Length * 2 - 1) As Byte
        Buffer.BlockCopy(traArr, 0, send_a, 0, send_a.Length)

        Dim udpClient As New UdpClient
        Dim i As Integer = 0
        Dim udpRespLen As Integer = 0
        ' udpRespLen is reset after each send, so pages from an earlier attempt are overwritten.
        Do While Not (udpRespLen = udpMaxRespLen) And i < 20
            i = i + 1 'avoid endless loop
            'Send command
            udpClient.Send(send_a, send_a.Length, EP)
            udpRespLen = 0
            Dim t_start As DateTime = Now
            Dim t_end As DateTime = Now
            Dim time_delta As Double = 0
            'Read response
            Do While udpRespLen < udpMaxRespLen And time_delta < 0.3
                time_delta = (Now - t_start).TotalSeconds
                ' A page is taken once 1024 bytes are queued, and exactly 1024 bytes of that
                ' datagram are copied, so each reply datagram must be one full page.
                If udpClient.Available >= pagelen Then
                    Dim tmparr As Byte() = udpClient.Receive(EP)
                    Buffer.BlockCopy(tmparr, 0, udpResp, udpRespLen, pagelen)
                    udpRespLen = udpRespLen + pagelen
                End If
            Loop
        Loop

        udpClient.Close()

        If udpRespLen = udpMaxRespLen Then
            BurstArr = udpResp
            Return 1
        Else
            MsgBox("ReadRegisterFr: BytesReceived = " & udpRespLen)
            Return 0
        End If

    End Function


    ''' <summary>
    ''' Reads NumAddr addresses from a 32-bit StartAddr, at 8 bytes (four words) per address,
    ''' rounded up to whole 512-address pages; each 1024-byte datagram carries 128 addresses. For
    ''' example, NumAddr 1000 rounds to 1024, so s = 2, the command word is 1, and 8192 bytes arrive
    ''' as 8 datagrams. Of those, only 8000 bytes are copied out. BurstArr is not resized here.
    ''' </summary>
    Public Function ReadRegisterHS_raw(ByRef EP As System.Net.IPEndPoint, StartAddr As UInt32, NumAddr As UInt16, ByRef BurstArr() As UInt16) As Integer
        ' NumPages holds the address count rounded up to a multiple of 512; s is the number of
        ' 512-address pages.
        Dim NumPages As UInt16 = Math.Ceiling(Math.Min(131072, NumAddr) / 512.0) * 512
        Dim s As UInt16 = Math.Ceiling(NumPages / 512.0) 'Number of 512 Buffers = send response in packets of  512 buffers = 1 page

        Dim pagelen As Integer = 1024 'bytes
        Dim traArr As UInt16()
        'Create command
        ReDim traArr(5)
        traArr(0) = Asc("S") 'read "mode" highspeed
        ' The start address is split into high and low words; word 3 carries the page count minus
        ' one.
        traArr(1) = StartAddr >> 16
        traArr(2) = StartAddr And 65535UL
        traArr(3) = s - 1
        traArr(4) = 0

        Dim crc As UInt16 = CRC16(65535, traArr, 5)
        traArr(5) = crc

        'Prepare response array
        Dim udpMaxRespLen As Integer = NumPages * 8
        Dim udpResp As Byte()  'Response array
        ReDim udpResp(pagelen - 1)
        Dim udpTotalResp(udpMaxRespLen - 1) As Byte

        'Write data into byte array
        Dim send_a(traArr.Length * 2 - 1) As Byte
        Buffer.BlockCopy(traArr, 0, send_a, 0, send_a.Length)

        'Send and receive data
        Dim udpClient As New UdpClient
        Dim i As Integer = 0
        Dim udpRespLen As Integer = 0
        Do While Not (udpRespLen = udpMaxRespLen) And i < 20
            i = i + 1 'avoid endless loop
            'Send command
            udpClient.Send(send_a, send_a.Length, EP)
            udpRespLen = 0
            Dim t_start As DateTime = Now
            Dim t_end As DateTime = Now
            Dim time_delta As Double = 0
            'Read response 
            Do While udpRespLen < udpMaxRespLen And time_delta < 1
                time_delta = (Now - t_start).TotalSeconds
                If udpClient.Available >= pagelen Then
                    udpResp = udpClient.Receive(EP)
                    Buffer.BlockCopy(udpResp, 0, udpTotalResp, udpRespLen, pagelen)
                    udpRespLen = udpRespLen + pagelen
                End If
            Loop
        Loop

        udpClient.Close()

        If udpRespLen = udpMaxRespLen Then
            ' Copies at most NumAddr * 8 bytes, dropping the padding added by rounding up.
            Buffer.BlockCopy(udpTotalResp, 0, BurstArr, 0, Math.Min(udpRespLen, NumAddr * 8))
            Return 1
        Else
            MsgBox("ReadRegisterHS_raw: BytesReceived = " & udpRespLen)
            Return 0
        End If

    End Function

    ''' <summary>
    ''' Fetches NumAddr addresses in chunks of at most 8192, each read from StartAddr + r and placed
    ''' at byte offset r * 8. For example, 20000 addresses take chunks of 8192, 8192 and 3616. It
    ''' stops at the first failed chunk and returns that chunk's result. NumAddr 0 skips the loop
    ''' and returns 0.
    ''' </summary>
    Public Function ReadRegisterHS(ByRef EP As System.Net.IPEndPoint, StartAddr As UInt32, NumAddr As UInt32, ByRef BurstArr() As UInt16) As Integer
        Dim res As Integer = 0
        Dim blockread As UInt32 = 8192

        Dim r As UInt32 = 0

        ReDim BurstArr(NumAddr * 4 - 1)

        ' Holds the largest chunk: 8192 addresses times four words, the 65536 bytes a full chunk
        ' copies.
        Dim BurstData(blockread * 4 - 1) As UInt16

        While r < NumAddr
            Dim writeableAddr As UInt16 = Math.Min(blockread, NumAddr - r)
            Dim readAddr As UInt32 = StartAddr + r
            res = ReadRegisterHS_raw(EP, readAddr, writeableAddr, BurstData)
            If res > 0 Then
                Buffer.BlockCopy(BurstData, 0, BurstArr, r * 8, writeableAddr * 8)
                r = r + writeableAddr
            Else
                Exit While
            End If
        End While

        Return res
    End Function

End Class
