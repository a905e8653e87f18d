Option Explicit On

Imports System.Threading
Imports FTD2XX_NET


''' <summary>
''' The USB2 link over FTDI's D2XX wrapper. The command frames on the byte stream are those of
''' COM_TCP: 'W', 'R', 'M' and the transfers a write to register 616 starts.
''' </summary>
Public Class COM_USB2

    Private Const FT_OK As FTDI.FT_STATUS = 0
    Private Const FT_OTHER_ERROR As FTDI.FT_STATUS = 32

    ''' <summary>
    ''' Enumerates attached D2XX devices through a fresh DeviceParams and appends each non-empty
    ''' description to Descr, which is not cleared first. The returned status is that of the last
    ''' driver call, with 0 meaning success.
    ''' </summary>
    Public Function AppendList(ByRef Descr As List(Of String)) As Integer

        Dim Dev As New PM_GUI.Form1.DeviceParams
        Dim numDevs As UInt32 = 0
        Dim ftStatus As FTDI.FT_STATUS = Dev.ft2Dev.GetNumberOfDevices(numDevs)

        If ftStatus = FT_OK And numDevs > 0 Then
            ' An upper bound of numDevs - 1 gives exactly numDevs slots. Nodes the driver leaves
            ' Nothing are skipped below.
            Dim devList(numDevs - 1) As FTDI.FT_DEVICE_INFO_NODE
            ftStatus = Dev.ft2Dev.GetDeviceList(devList)
            For Each devInfo As FTDI.FT_DEVICE_INFO_NODE In devList
                If devInfo IsNot Nothing AndAlso devInfo.Description.Length > 0 Then Descr.Add(devInfo.Description)
            Next devInfo
        End If

        Return ftStatus
    End Function

    Public Function Connect(ByRef Dev As PM_GUI.Form1.DeviceParams, ByRef DevDescr As String) As Integer

        Dim ftStatus As FTDI.FT_STATUS = Dev.ft2Dev.OpenByDescription(DevDescr)
        If ftStatus = FT_OK Then
            ' Read and write timeouts of 4000 ms bound how long Request waits, and a read that
            ' times out short becomes FT_OTHER_ERROR there.
            Dev.ft2Dev.SetTimeouts(4000, 4000)
            Dev.IsConnectedByUSB2 = True
        End If

        Return ftStatus
    End Function

    Public Function Disconnect(ByRef Dev As PM_GUI.Form1.DeviceParams) As Integer

        ' Without an open USB2 link, Close is not called and FT_OTHER_ERROR is returned. The flag
        ' is cleared either way.
        Dim ftStatus As FTDI.FT_STATUS = FT_OTHER_ERROR
        If Dev.IsConnectedByUSB2 Then ftStatus = Dev.ft2Dev.Close
        Dev.IsConnectedByUSB2 = False

        Return ftStatus
    End Function

    Private Function Send(ByRef Dev As PM_GUI.Form1.DeviceParams, ByVal REQ() As Byte) As FTDI.FT_STATUS
        Dim NumBytesWritten As UInt32
        ' Only the driver status is returned. NumBytesWritten is not compared with REQ.Length.
        Return Dev.ft2Dev.Write(REQ, REQ.Length, NumBytesWritten)
    End Function

    ''' <summary>
    ''' Sends REQ and reads exactly ANS.Length bytes. FT_OTHER_ERROR when fewer came.
    ''' </summary>
    Private Function Request(ByRef Dev As PM_GUI.Form1.DeviceParams, ByVal REQ() As Byte, ByRef ANS() As Byte) As FTDI.FT_STATUS
        Dim NumBytesRead As UInt32
        Dim ftStatus As FTDI.FT_STATUS = Send(Dev, REQ)
        If ftStatus = FT_OK Then ftStatus = Dev.ft2Dev.Read(ANS, ANS.Length, NumBytesRead)
        If ftStatus = FT_OK And NumBytesRead <> ANS.Length Then ftStatus = FT_OTHER_ERROR
        Return ftStatus
    End Function

    Private Function WriteFrame(ByVal RegAddr As UInt16, ByVal RegData As UInt16) As Byte()
        ' Five bytes, with the address and the data each sent high byte first. Example: RegAddr
        ' 616 gives 2 and 104.
        Return {Convert.ToByte("W"c), RegAddr >> 8, RegAddr Mod 256, RegData >> 8, RegData Mod 256}
    End Function

    Public Function WriteRegister(ByRef Dev As PM_GUI.Form1.DeviceParams, ByVal RegAddr As UInt16, ByVal RegData As UInt16) As Integer
        ' No answer is read after a write frame. 1 means the driver accepted the bytes, and -3
        ' means it did not.
        If Send(Dev, WriteFrame(RegAddr, RegData)) = FT_OK Then Return 1
        Return -3
    End Function

    Public Function ReadRegister(ByRef Dev As PM_GUI.Form1.DeviceParams, ByVal RegAddr As UInt16, ByRef RegData As UInt16) As Integer
        Dim ANS(1) As Byte
        If Request(Dev, {Convert.ToByte("R"c), RegAddr >> 8, RegAddr Mod 256}, ANS) <> FT_OK Then Return -3
        ' The answer is big-endian, so bytes 1 and 44 give 300. RegData is left unchanged on
        ' failure.
        RegData = ANS(0) * 256 + ANS(1)
        Return 1
    End Function

    Public Function ReadRegister(ByRef Dev As PM_GUI.Form1.DeviceParams, ByVal RegAddr() As UInt16, ByRef RegData() As UInt16) As Integer
        Dim NumAddr As Integer = RegAddr.Length
        ' The frame is 'M', a count byte, then one high/low pair per address, 2N + 2 bytes in all.
        ' Example: 588 and 589 give 'M', 2, 2, 76, 2, 77. More than 255 addresses overflow at
        ' REQ(1).
        Dim REQ(2 * NumAddr + 1) As Byte
        Dim ANS(2 * NumAddr - 1) As Byte
        REQ(0) = Convert.ToByte("M"c)
        REQ(1) = NumAddr
        For i As Integer = 1 To NumAddr
            REQ(i * 2) = RegAddr(i - 1) >> 8
            REQ(i * 2 + 1) = RegAddr(i - 1) Mod 256
        Next
        If Request(Dev, REQ, ANS) <> FT_OK Then Return -3
        Dim Params(NumAddr - 1) As UInt16
        For i As Integer = 0 To NumAddr - 1
            Params(i) = ANS(2 * i) * 256 + ANS(2 * i + 1)
        Next
        RegData = Params
        Return 1
    End Function

    ''' <summary>
    ''' As COM_TCP.ReadRegisterBurst: start to 617, stop to 619, the trigger picked by RegData to
    ''' 616, then (RegStop - RegStart + 1) * 2 bytes.
    ''' </summary>
    Public Function ReadRegisterBurst(ByRef Dev As PM_GUI.Form1.DeviceParams, ByVal RegAddr As UInt16, ByVal RegStart As UInt16, ByVal RegStop As UInt16, ByVal RegData As UInt16, ByRef BurstArr() As UInt16) As Integer
        ' BurstArr is not resized, so it must already hold RegStop - RegStart + 1 elements.
        ' Example: RegStart 0 and RegStop 9 read 20 bytes.
        Dim BurstAns((RegStop - RegStart + 1) * 2 - 1) As Byte
        ' RegData only selects the trigger: 743 picks 27275, and any other value picks 27276.
        Dim Trigger As UInt16 = If(RegData = 743, 27275, 27276)
        ' The statuses of the two setup writes are ignored. Only the triggering Request can return
        ' -2.
        Send(Dev, WriteFrame(617, RegStart))
        Send(Dev, WriteFrame(619, RegStop))
        If Request(Dev, WriteFrame(616, Trigger), BurstAns) <> FT_OK Then Return -2
        For i As Integer = 0 To RegStop - RegStart
            ' Burst words arrive low byte first, unlike in ReadRegister: bytes 52 and 18 give
            ' 4660.
            BurstArr(i) = BurstAns(2 * i) + BurstAns(2 * i + 1) * 256
        Next
        Return 1
    End Function

    ''' <summary>
    ''' A sphere frame (mode 0): block number to 617, 0 to 618, trigger 27273 to 616, 4096 bytes.
    ''' </summary>
    Public Function ReadRegisterFr(ByRef Dev As PM_GUI.Form1.DeviceParams, ByVal BlockNr As UInt16, ByRef ByteVec() As Byte) As Integer
        ' ReDim replaces the caller's array with a fresh 4096-byte buffer, so its size on entry
        ' does not matter.
        ReDim ByteVec(4095)
        Send(Dev, WriteFrame(617, BlockNr))
        Send(Dev, WriteFrame(618, 0))
        If Request(Dev, WriteFrame(616, 27273), ByteVec) <> FT_OK Then Return -2
        Return 1
    End Function

    ''' <summary>
    ''' Memory samples, 8 bytes each, as four words high byte first, in sequences of at most 2048
    ''' as COM_TCP.ReadRegisterHS asks them: block (low address word) to 617, high address word to
    ''' 618, count to 619, &amp;H997E to 616.
    ''' </summary>
    Public Function ReadRegisterHS(ByRef Dev As PM_GUI.Form1.DeviceParams, ByVal StartAddr As UInt32, ByVal NumAddr As UInt32, ByRef DataVec() As UInt16) As FTDI.FT_STATUS
        Dim ftStatus As FTDI.FT_STATUS = FT_OK
        Dim curAddr As UInt32 = 0
        While curAddr < NumAddr And ftStatus = FT_OK
            ' NumAddr 5000 runs as chunks of 2048, 2048 and 904.
            Dim Packets As Integer = Math.Min(2048, NumAddr - curAddr)
            Dim Addr As UInt32 = StartAddr + curAddr
            Dim HSRegs(8 * Packets - 1) As Byte
            ' The 32-bit address is split: 0x00030012 sends 18 to 617 and 3 to 618.
            Send(Dev, WriteFrame(617, Addr And &HFFFFUI))
            Send(Dev, WriteFrame(618, Addr >> 16))
            Send(Dev, WriteFrame(619, Packets))
            ftStatus = Request(Dev, WriteFrame(616, &H997E), HSRegs)
            ' Each sample fills four consecutive words, so DataVec must hold 4 * NumAddr words.
            ' This copy also runs after a failed Request, before the loop ends.
            For i As Integer = 0 To 4 * Packets - 1
                DataVec(4 * curAddr + i) = HSRegs(2 * i) * 256 + HSRegs(2 * i + 1)
            Next
            curAddr += Packets
        End While
        Return ftStatus
    End Function

End Class
