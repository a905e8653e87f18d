' Reads and writes 16-bit registers and bulk FIFO data on an FPGA-based device through the FT3 USB
' driver. Every transfer sends a small frame on pipe 2: a command word, parameters and a
' rotating-XOR checksum, packed little-endian. The reply is read back from pipe 130. The public
' ReadRegister, WriteRegister and ReadRegisterFr wrap single-attempt cores in a retry loop that
' closes and reopens the device after repeated failures. The block and stream reads first program
' start-address registers and send a command word to register 0x268. They then either poll
' register reads until the reported FIFO fill level reaches the requested count and fetch the
' FIFO, or toggle streaming and read the pipe directly.
Option Explicit On

Imports System.Threading
Imports FTD3XXWU_NET


Public Class COM_USB3

    Private Const ShowCRC As Boolean = False

    ''' <summary>
    ''' FT_OK is the driver's success value; FT_OTHER_ERROR is the generic failure used to
    ''' initialise statuses and to report checksum or acknowledge mismatches.
    ''' </summary>
    Private Const FT_OK As FTDI.FT_STATUS = 0
    Private Const FT_OTHER_ERROR As FTDI.FT_STATUS = 32

    ''' <summary>
    ''' Busy-waits by comparing DateTime.Now ticks, which are 100 ns each, so the target is
    ''' microseconds*10 ticks; the thread is held for the whole wait.
    ''' </summary>
    Private Sub Pause_us_alt(ByVal microseconds As Integer)

        Dim t_start, t_current As Date
        Dim cnt As System.TimeSpan

        t_start = Now
        t_current = Now
        cnt = TimeSpan.FromTicks(t_current.Ticks - t_start.Ticks)
        Do While cnt.Ticks < microseconds * 10
            t_current = Now
            cnt = TimeSpan.FromTicks(t_current.Ticks - t_start.Ticks)
        Loop

    End Sub

    ''' <summary>
    ''' Busy-waits on a Stopwatch; Elapsed.Ticks are TimeSpan ticks of 100 ns, so 50 microseconds
    ''' means looping until 500 ticks have passed.
    ''' </summary>
    Private Sub Pause_us(ByVal microseconds As Integer)
        Dim timer As New Diagnostics.Stopwatch
        timer.Start()
        While timer.Elapsed.Ticks < microseconds * 10
            ' do nothing
        End While
        timer.Stop()
    End Sub

    ''' <summary>
    ''' Closes the FT3 handle if the device is marked connected; returns FT_OTHER_ERROR when it was
    ''' not marked connected.
    ''' </summary>
    Public Function Disconnect(ByRef Dev As PM_GUI.Form1.DeviceParams) As FTDI.FT_STATUS

        Dim Counter As Integer
        Dim ftStatus As FTDI.FT_STATUS = FT_OTHER_ERROR

        If Dev.IsConnectedByUSB3 Then

            ' close all previous connections
            Counter = 0
            ' Repeats Close until it succeeds or has been called 11 times; Counter reaches 11 on
            ' the eleventh call, which ends the loop.
            Do
                ftStatus = Dev.ft3Dev.Close ' close any old connection
                Counter += 1
            Loop Until (ftStatus = FT_OK Or Counter > 10)

        End If

        ' The flag is cleared even when every Close attempt failed, so callers treat the device as
        ' disconnected either way.
        Dev.IsConnectedByUSB3 = False

        Return ftStatus
    End Function

    ''' <summary>
    ''' Enumerates FT3 devices and appends each non-empty description to Descr, which is not cleared
    ''' first. Driver errors are shown in message boxes rather than thrown. The returned status
    ''' comes from the last of the count or list calls.
    ''' </summary>
    Public Function AppendList(ByRef Descr As List(Of String)) As FTDI.FT_STATUS

        Dim ftStatus As FTDI.FT_STATUS = FT_OTHER_ERROR
        ' A fresh DeviceParams is created only to reach its ft3Dev driver object for enumeration;
        ' no device is opened here.
        Dim Dev As New PM_GUI.Form1.DeviceParams
        Dim numDevs As UInt32 = 0
        Dim devList As New List(Of FTDI.FT_DEVICE_INFO)
        Dim tmpDescr As String

        ' Determine the number of FTDI devices connected
        Try
            ftStatus = Dev.ft3Dev.GetNumberOfDevicesConnected(numDevs)
        Catch ex As Exception
            MsgBox("Can't access FT3 driver: " & vbCrLf & ex.Message)
        End Try

        If ftStatus <> FT_OK Then
            MsgBox("Can't access FT3 driver: ftStatus = " & CInt(ftStatus))
        End If


        ' The info list is built and fetched only when counting succeeded and found at least one
        ' device; otherwise devList stays empty.
        If ftStatus = FT_OK And numDevs > 0 Then
            ' Populate our device list

            Try
                ftStatus = Dev.ft3Dev.CreateDeviceInfoList(numDevs)
            Catch ex As Exception
                MsgBox("Can't access FT3 driver: " & vbCrLf & ex.Message)
            End Try

            Try
                ftStatus = Dev.ft3Dev.GetDeviceInfoList(devList)
            Catch ex As Exception
                MsgBox("Can't access FT3 driver: " & vbCrLf & ex.Message)
            End Try

        End If

        ' With an empty devList this loop does nothing, so zero devices yields an unchanged Descr
        ' and, if counting succeeded, FT_OK.
        For Each devInfo As FTDI.FT_DEVICE_INFO In devList
            Try
                tmpDescr = Dev.ft3Dev.GetDescription(devInfo)
                If tmpDescr.Length > 0 Then
                    Descr.Add(tmpDescr)
                End If
            Catch ex As Exception
                MsgBox("Can't access FT3 driver: " & vbCrLf & ex.Message)
            End Try
        Next devInfo

        Return ftStatus
    End Function

    ''' <summary>
    ''' Opens the device whose description matches DevDescr and marks it connected only on success;
    ''' on failure the flag is left untouched.
    ''' </summary>
    Public Function Connect(ByRef Dev As PM_GUI.Form1.DeviceParams, ByRef DevDescr As String) As FTDI.FT_STATUS

        Dim ftStatus As FTDI.FT_STATUS

        ftStatus = Dev.ft3Dev.OpenByDescription(DevDescr)
        If ftStatus = FT_OK Then
            Dev.IsConnectedByUSB3 = True
            Dim DevDsr As FTDI.FT_DEVICE_DESCRIPTOR = Dev.ft3Dev.DeviceDescriptor
            If (0 And DevDsr.bcdUSB < &H300) Then
                MsgBox("*** Warning: Device is NOT connected using USB3.0 cable or port!" & String.Format("  0x{000:X}", (DevDsr.bcdUSB)))
            End If
        End If

        Return ftStatus
    End Function

    ''' <summary>
    ''' Reopens by description like Connect, without reading the device descriptor; the retry
    ''' wrappers call it right after Disconnect.
    ''' </summary>
    Public Function ReConnect(ByRef Dev As PM_GUI.Form1.DeviceParams, ByRef DevDescr As String) As FTDI.FT_STATUS

        Dim ftStatus As FTDI.FT_STATUS

        ftStatus = Dev.ft3Dev.OpenByDescription(DevDescr)
        If ftStatus = FT_OK Then
            Dev.IsConnectedByUSB3 = True
        End If

        Return ftStatus
    End Function

    ''' <summary>
    ''' Checksum over the first length words: each step rotates the 16-bit value left by one bit and
    ''' XORs in the next word. Example from 65535 for a read of address 0: rotate gives 0xFFFF, XOR
    ''' 0x52 gives 0xFFAD, rotate gives 0xFF5B, XOR 0 stays, rotate gives 0xFEB7, XOR 0 gives
    ''' 0xFEB7.
    ''' </summary>
    Private Function CRC16(ByVal CRC As UInt16, ByRef data As UInt16(), ByVal length As UInt16) As UInt16

        Dim i As UInt16

        For i = 0 To length - 1
            CRC = CRC << 1 Or CRC >> 15
            CRC = CRC Xor data(i)
        Next

        Return CRC
    End Function

    ''' <summary>
    ''' Like CRC16, but the value is rotated once per group of four words and all four are XORed in;
    ''' index i+3 is read, so length must be a multiple of 4 within the array.
    ''' </summary>
    Private Function CRC16_Fifo(ByVal CRC As UInt16, ByRef data As UInt16(), ByVal length As UInt16) As UInt16

        Dim i As UInt16

        For i = 0 To length - 1 Step 4
            CRC = CRC << 1 Or CRC >> 15
            CRC = CRC Xor data(i)
            CRC = CRC Xor data(i + 1)
            CRC = CRC Xor data(i + 2)
            CRC = CRC Xor data(i + 3)
        Next

        Return CRC
    End Function

    ''' <summary>
    ''' Retries the single-register read up to 20 times. From the ninth attempt on, each failure
    ''' closes and reopens the device and tries once more in the same pass. From the eleventh on,
    ''' each failure also sleeps one second, so a dead link costs roughly ten seconds before the
    ''' failure status is returned.
    ''' </summary>
    Public Function ReadRegister(ByRef Device As PM_GUI.Form1.DeviceParams, ByVal Addr As UInt16, ByRef Data As UInt16, ByRef fifolength As UInt16, ByRef fifocrc_fpga As UInt16) As FTDI.FT_STATUS

        Dim ftStatus As FTDI.FT_STATUS = FT_OTHER_ERROR
        Dim Counter As Integer

        Counter = 0
        Do While ftStatus <> 0 And Counter < 20

            ftStatus = ReadRegister_core(Device.ft3Dev, Addr, Data, fifolength, fifocrc_fpga)
            Counter += 1

            If ftStatus <> 0 And Counter > 8 Then
                Disconnect(Device)
                ReConnect(Device, Device.LastDeviceDescr)
                ftStatus = ReadRegister_core(Device.ft3Dev, Addr, Data, fifolength, fifocrc_fpga)
            End If

            If ftStatus <> 0 And Counter > 10 Then
                Thread.Sleep(1000)
            End If

        Loop


        Return ftStatus
    End Function

    ''' <summary>
    ''' One register read: sends an 8-byte 'R' frame, then reads 8 reply bytes as four words. Word 0
    ''' becomes fifolength, word 2 Data and word 3 fifocrc_fpga. The outputs are written only when
    ''' the reply checksum matches.
    ''' </summary>
    Private Function ReadRegister_core(ByRef Device As FTD3XXWU_NET.FTDI, ByVal Addr As UInt16, ByRef Data As UInt16, ByRef fifolength As UInt16, ByRef fifocrc_fpga As UInt16) As FTDI.FT_STATUS
        Dim i As UInt16
        Dim ftStatus As FTDI.FT_STATUS = FT_OTHER_ERROR

        Dim NumBytesToTransfer As UInt32
        Dim NumBytesTransfered As UInt32

        ' VB array bounds are upper indices, so these hold 5 words and 9 bytes; only 4 words and
        ' the first 8 bytes form the frame.
        Dim DataWrd(4) As UInt16
        Dim DataByte(8) As Byte
        Dim DataByteReceived(8) As Byte

        Dim CRC As UInt16
        Dim CRC_FPGA As UInt16


        ' Request frame: command letter, address, a zero data word, and the CRC16 of those three
        ' words seeded with 65535.
        DataWrd(0) = Asc("R") ' read command
        DataWrd(1) = Addr
        DataWrd(2) = 0
        CRC = CRC16(65535, DataWrd, 3)
        DataWrd(3) = CRC

        ' Each word is split low byte first; 'R' (0x0052) becomes bytes 0x52, 0x00.
        For i = 0 To 3
            DataByte(2 * i) = DataWrd(i) And &HFF
            DataByte(2 * i + 1) = (DataWrd(i) >> 8) And &HFF
        Next

        ' Pipe 2 is the outgoing pipe; 130 (0x82) is the matching incoming pipe; the reply is read
        ' only if all 8 bytes were sent.
        ftStatus = Device.WritePipe(2, DataByte, 8, NumBytesToTransfer)

        If ftStatus = FT_OK And NumBytesToTransfer = 8 Then
            NumBytesTransfered = 0
            ftStatus = Device.ReadPipe(130, DataByteReceived, 8, NumBytesTransfered)

            ' The reply bytes are decoded little-endian, matching how the request was packed.
            For i = 0 To 3
                DataWrd(i) = BitConverter.ToUInt16(DataByteReceived, 2 * i)
            Next


            ' The expected reply check continues the request checksum by one more rotate-and-XOR
            ' over the returned data word, and is compared with the word at byte offset 2.
            CRC_FPGA = BitConverter.ToUInt16(DataByteReceived, 2)
            CRC = CRC << 1 Or CRC >> 15
            CRC = CRC Xor DataWrd(2)

            If (CRC <> CRC_FPGA) Then
                ftStatus = FT_OTHER_ERROR
            Else
                Data = DataWrd(2)
                fifolength = DataWrd(0)
                fifocrc_fpga = DataWrd(3)
            End If

        End If

        Return ftStatus
    End Function

    ''' <summary>
    ''' Reads each address into the matching Data element, so Data needs at least Addr.Length
    ''' entries; fifolength and fifocrc_fpga keep the last read's values, and only the last status
    ''' is returned.
    ''' </summary>
    Public Function ReadRegister(ByRef Device As PM_GUI.Form1.DeviceParams, ByVal Addr() As UInt16, ByRef Data() As UInt16, ByRef fifolength As UInt16, ByRef fifocrc_fpga As UInt16) As FTDI.FT_STATUS
        Dim ftStatus As FTDI.FT_STATUS = FT_OTHER_ERROR
        Dim i As Integer

        For i = 0 To Addr.Length - 1
            ftStatus = ReadRegister(Device, Addr(i), Data(i), fifolength, fifocrc_fpga)
        Next

        Return ftStatus
    End Function

    ''' <summary>
    ''' Write counterpart of ReadRegister with the same retry, reconnect and one-second back-off
    ''' schedule.
    ''' </summary>
    Public Function WriteRegister(ByRef DeviceParams As PM_GUI.Form1.DeviceParams, ByVal Addr As UInt16, ByVal Data As UInt16) As FTDI.FT_STATUS

        Dim ftStatus As FTDI.FT_STATUS = FT_OTHER_ERROR
        Dim Counter As Integer

        Counter = 0
        Do While ftStatus <> 0 And Counter < 20

            ftStatus = WriteRegister_core(DeviceParams.ft3Dev, Addr, Data)
            Counter += 1

            If ftStatus <> 0 And Counter > 8 Then
                Disconnect(DeviceParams)
                ReConnect(DeviceParams, DeviceParams.LastDeviceDescr)
                ftStatus = WriteRegister_core(DeviceParams.ft3Dev, Addr, Data)
            End If

            If ftStatus <> 0 And Counter > 10 Then
                Thread.Sleep(1000)
            End If

        Loop

        Return ftStatus
    End Function

    ''' <summary>
    ''' Sends an 8-byte 'W' frame with address, data and checksum. The reply overwrites the same
    ''' byte buffer, and success requires its first word to be the acknowledge value 0xCCCC.
    ''' </summary>
    Public Function WriteRegister_core(ByRef Device As FTD3XXWU_NET.FTDI, ByVal Addr As UInt16, ByVal Data As UInt16) As FTDI.FT_STATUS
        Dim i As UInt16
        Dim ftStatus As FTDI.FT_STATUS = FT_OTHER_ERROR

        Dim NumBytesToTransfer As UInt32
        Dim NumBytesTransfered As UInt32

        Dim DataWrd(4) As UInt16
        Dim DataByte(8) As Byte

        Dim CRC As UInt16

        DataWrd(0) = Asc("W") ' write command
        DataWrd(1) = Addr
        DataWrd(2) = Data
        CRC = CRC16(65535, DataWrd, 3)
        DataWrd(3) = CRC

        For i = 0 To 3
            DataByte(2 * i) = DataWrd(i) And &HFF
            DataByte(2 * i + 1) = (DataWrd(i) >> 8) And &HFF
        Next

        NumBytesTransfered = 0
        ftStatus = Device.WritePipe(2, DataByte, 8, NumBytesTransfered)
        If ftStatus = FT_OK Then
            ftStatus = Device.ReadPipe(130, DataByte, 8, NumBytesTransfered)
            For i = 0 To 3
                DataWrd(i) = BitConverter.ToUInt16(DataByte, 2 * i)
            Next
            ' Any other first word, including a stale or empty reply buffer, turns an otherwise
            ' successful transfer into FT_OTHER_ERROR.
            If (DataWrd(0) <> &HCCCC) Then ftStatus = FT_OTHER_ERROR ' confirmation
        End If

        Return ftStatus
    End Function

    ''' <summary>
    ''' Sends an 'F' frame with zero parameters, then reads NumAddr*8 bytes, four 16-bit words per
    ''' entry, into DataVec8, which must be at least that long.
    ''' </summary>
    Private Function ReadFifo(ByRef Device As FTD3XXWU_NET.FTDI, ByVal NumAddr As UInt16, ByRef DataVec8() As Byte, ByVal Debug As UInt32) As FTDI.FT_STATUS
        Dim i As UInt16
        Dim ftStatus As FTDI.FT_STATUS = FT_OTHER_ERROR

        Dim NumBytesToTransfer As UInt32
        Dim NumBytesTransfered As UInt32

        Dim DataWrd(4) As UInt16
        Dim DataByte(8) As Byte

        Dim CRC As UInt16

        DataWrd(0) = Asc("F") ' read fifo command
        DataWrd(1) = 0
        DataWrd(2) = 0
        CRC = CRC16(65535, DataWrd, 3)
        DataWrd(3) = CRC

        For i = 0 To 3
            DataByte(2 * i) = DataWrd(i) And &HFF
            DataByte(2 * i + 1) = (DataWrd(i) >> 8) And &HFF
        Next

        NumBytesTransfered = 0
        ftStatus = Device.WritePipe(2, DataByte, 8, NumBytesTransfered)
        If ftStatus = FT_OK Then
            ' NumAddr*8 is the byte count; for 512 entries this is 4096 bytes.
            ftStatus = Device.ReadPipe(130, DataVec8, NumAddr * 8, NumBytesTransfered)
            Debug = NumBytesTransfered
        End If

        Return ftStatus
    End Function

    ''' <summary>
    ''' Requests a burst over RegStart..RegStop, waits until the device's FIFO holds the matching
    ''' number of 4-word entries, then reads them. The data is unpacked into BurstArr and checked
    ''' against the FIFO checksum the device reported.
    ''' </summary>
    Public Function ReadRegisterBurst(ByRef DeviceParams As PM_GUI.Form1.DeviceParams, ByVal RegAddr As UInt16, ByVal RegStart As UInt16, ByVal RegStop As UInt16, ByVal RegData As UInt16, ByRef BurstArr As UInt16()) As FTDI.FT_STATUS
        Dim ftStatus As FTDI.FT_STATUS = FT_OTHER_ERROR

        Dim i As UInt16, k As UInt16, j As UInt16, m As UInt16
        Dim tmpNumAddr As UInt16
        Dim FpgaSTop As UInt16
        Dim tmpCalcCRC As UInt16
        Dim tmp16 As UInt16

        Dim NumBytesToTransfer As UInt32
        Dim NumBytesTransfered As UInt32

        Dim DataWrd(5) As UInt16
        Dim DataByte(11) As Byte

        Dim TmpByteArr(1) As Byte

        Dim CRC As UInt16

        ' This command is 6 words (marker 0x5959, four parameters, checksum over the first five)
        ' and thus 12 bytes, longer than the 4-word register frames.
        DataWrd(0) = &H5959
        DataWrd(1) = RegAddr
        DataWrd(2) = RegStart
        DataWrd(3) = RegStop
        DataWrd(4) = RegData
        CRC = CRC16(65535, DataWrd, 5)
        DataWrd(5) = CRC

        For i = 0 To 5
            DataByte(2 * i) = DataWrd(i) And &HFF
            DataByte(2 * i + 1) = (DataWrd(i) >> 8) And &HFF
        Next


        NumBytesTransfered = 0
        j = 0
        FpgaSTop = 0

        ' Resends the command and reads a 2-byte reply up to 10 times, stopping once the reply
        ' word, assembled low byte first, equals the acknowledge 0xCCCC.
        Do Until FpgaSTop = &HCCCC Or j >= 10
            ftStatus = DeviceParams.ft3Dev.WritePipe(2, DataByte, 12, NumBytesTransfered)
            ftStatus = DeviceParams.ft3Dev.ReadPipe(130, TmpByteArr, 2, NumBytesTransfered)
            FpgaSTop = CUShort(TmpByteArr(0) + TmpByteArr(1) * 256)
            j += 1
        Loop

        If (FpgaSTop <> &HCCCC) Then ftStatus = FT_OTHER_ERROR ' confirmation


        NumBytesTransfered = 0
        CRC = 0

        tmpNumAddr = 0
        tmpCalcCRC = 0

        ' Entries of four words: RegStart 0 and RegStop 63 give 64/4 = 16 entries; the division
        ' yields a Double that CUShort rounds.
        Dim NumAddr As UInt16 = CUShort((RegStop - RegStart + 1) / 4)

        Dim Result As Integer = 0

        ' Polls register 0 only for its fill level and checksum outputs; the loop ends only when
        ' the level reaches NumAddr or a read fails.
        Do While tmpNumAddr < NumAddr And Result = 0
            Result = ReadRegister(DeviceParams, 0, tmp16, tmpNumAddr, tmpCalcCRC)
        Loop

        Dim StCRCCalc As UInt32 = NumBytesTransfered
        Dim CRCCalc As UInt16 = 0

        If (tmpNumAddr = NumAddr And Result = 0) Then

            ' 8*NumAddr is an upper bound, so the buffer holds one byte more than the FIFO read
            ' fills.
            Dim DataVec8(8 * NumAddr) As Byte
            ftStatus = ReadFifo(DeviceParams.ft3Dev, NumAddr, DataVec8, StCRCCalc)

            ' BurstArr must hold 4*NumAddr words; 16 entries fill indices 0 to 63.
            For i = 0 To 4 * NumAddr - 1 ' split byte array in short array
                BurstArr(i) = BitConverter.ToUInt16(DataVec8, 2 * i)
            Next

            ' The checksum is compared with tmpCalcCRC, the FIFO checksum from the final poll; if
            ' polling failed, CRCCalc stays 0 and Result forces the error.
            CRCCalc = CRC16_Fifo(65535, BurstArr, 4 * NumAddr)

        End If


        If (CRCCalc <> tmpCalcCRC Or Result <> 0) Then
            ftStatus = FT_OTHER_ERROR ' confirmation
        End If


        Return ftStatus

    End Function

    ''' <summary>
    ''' Programs a start address and entry count, sends command 0x997D to register 0x268, then polls
    ''' and reads the FIFO as in ReadRegisterBurst. DataVec must hold 4*NumAddr words.
    ''' </summary>
    Public Function ReadRegisterHS(ByRef DeviceParams As PM_GUI.Form1.DeviceParams, ByVal StartAddr As UInt32, ByVal NumAddr As UInt16, ByRef DataVec() As UInt16) As FTDI.FT_STATUS
        Dim ftStatus As FTDI.FT_STATUS = FT_OTHER_ERROR

        Dim i As UInt16
        Dim tmpNumAddr As UInt16

        Dim tmp16 As UInt16, CRC_FPGA As UInt16, CRCCalc As UInt16
        Dim StCRCCalc As UInt32

        ' The 32-bit start address is split across two registers: 0x12345 writes 0x2345 to 0x269
        ' and 0x1 to 0x26A; each step runs only if the previous one succeeded.
        ftStatus = WriteRegister(DeviceParams, &H269, StartAddr And &HFFFF)

        If (ftStatus = FT_OK) Then
            ftStatus = WriteRegister(DeviceParams, &H26A, StartAddr >> 16)
        End If

        If (ftStatus = FT_OK) Then
            ftStatus = WriteRegister(DeviceParams, &H26B, NumAddr)
        End If

        If (ftStatus = FT_OK) Then
            ftStatus = WriteRegister(DeviceParams, &H268, &H997D)  ' Kommando an FPGA senden: Fifo freimachen
        End If

        tmpNumAddr = 0
        CRC_FPGA = 0
        CRCCalc = 0

        ' Same fill-level poll as the burst read; it has no attempt cap and stops only on reaching
        ' NumAddr or on a failed read, which has already exhausted ReadRegister's retries.
        Do While (tmpNumAddr < NumAddr And ftStatus = FT_OK)
            ftStatus = ReadRegister(DeviceParams, 0, tmp16, tmpNumAddr, CRC_FPGA)

        Loop

        StCRCCalc = 0
        CRCCalc = 0

        If (tmpNumAddr = NumAddr And ftStatus = FT_OK) Then

            Dim DataVec8(8 * NumAddr) As Byte
            ftStatus = ReadFifo(DeviceParams.ft3Dev, NumAddr, DataVec8, StCRCCalc)

            ' split byte array in short array
            For i = 0 To 4 * NumAddr - 1
                DataVec(i) = BitConverter.ToUInt16(DataVec8, 2 * i)
            Next

            ' The FIFO checksum covers all 4*NumAddr words in groups of four and must equal the
            ' value reported by the last poll.
            CRCCalc = CRC16_Fifo(65535, DataVec, CUShort(4 * NumAddr))

        End If

        If (CRCCalc <> CRC_FPGA) Then
            ftStatus = FT_OTHER_ERROR ' confirmation
        End If

        Return ftStatus

    End Function

    ''' <summary>
    ''' Sends the 'S' frame that the stream readers use to switch streaming; no reply is read, so
    ''' only the write status is checked.
    ''' </summary>
    Private Function SetStream(ByRef Device As FTDI) As FTDI.FT_STATUS
        Dim i As UInt16
        Dim ftStatus As FTDI.FT_STATUS
        Dim NumBytesTransfered As UInt32

        Dim DataWrd(4) As UInt16
        Dim DataByte(8) As Byte
        Dim CRC As UInt16

        DataWrd(0) = Asc("S") ' Toggle stream
        DataWrd(1) = 0
        DataWrd(2) = 0
        CRC = CRC16(65535, DataWrd, 3)
        DataWrd(3) = CRC

        For i = 0 To 3
            DataByte(2 * i) = DataWrd(i) And &HFF
            DataByte(2 * i + 1) = (DataWrd(i) >> 8) And &HFF
        Next

        ftStatus = Device.WritePipe(2, DataByte, 8, NumBytesTransfered)

        Return ftStatus

    End Function

    ''' <summary>
    ''' Streams NumAddr entries without polling. It sets the start address, sends 0x997D and toggles
    ''' streaming, then does one overlapped read of NumAddr*8 bytes and blocks on WaitAsync until it
    ''' completes.
    ''' </summary>
    Public Function ReadStreamAsync(ByRef DeviceParams As PM_GUI.Form1.DeviceParams, ByVal StartAddr As UInt32, ByVal NumAddr As UInt32, ByRef DataVec() As UInt16) As FTDI.FT_STATUS
        Dim ftStatus As FTDI.FT_STATUS = FT_OTHER_ERROR

        Dim NumBytesTransfered As UInt32
        Dim Overlapped As New Threading.NativeOverlapped()

        Dim DataVec8(8 * NumAddr) As Byte

        ftStatus = WriteRegister(DeviceParams, &H269, StartAddr And &HFFFF)

        If (ftStatus = FT_OK) Then
            ftStatus = WriteRegister(DeviceParams, &H26A, StartAddr >> 16)
        End If

        If (ftStatus = FT_OK) Then
            ftStatus = WriteRegister(DeviceParams, &H268, &H997D)  ' Kommando an FPGA senden: Fifo freimachen
        End If

        If (ftStatus = FT_OK) Then
            ftStatus = SetStream(DeviceParams.ft3Dev)  ' Toggle stream 
        End If

        If (ftStatus = FT_OK) Then
            ' The overlapped read is waited on immediately, so the call behaves synchronously;
            ' DataVec8 must stay alive until WaitAsync returns.
            ftStatus = DeviceParams.ft3Dev.ReadPipeAsync(130, DataVec8, NumAddr * 8, NumBytesTransfered, Overlapped)

            ftStatus = DeviceParams.ft3Dev.WaitAsync(Overlapped, NumBytesTransfered, True)
        End If

        ' DataVec is filled only when the full NumAddr*8 bytes arrived; a short transfer leaves it
        ' unchanged even with an OK status.
        If (ftStatus = FT_OK And NumBytesTransfered = NumAddr * 8) Then

            Dim i As Integer

            ' split byte array in short array
            For i = 0 To 4 * NumAddr - 1
                DataVec(i) = BitConverter.ToUInt16(DataVec8, 2 * i)
            Next

        End If

        Return ftStatus

    End Function

    ''' <summary>
    ''' Frame-block read with the same 20-attempt, reconnect and sleep schedule as ReadRegister;
    ''' since the core and the register calls also retry, a persistent failure can take a long time.
    ''' </summary>
    Public Function ReadRegisterFr(ByRef DeviceParams As PM_GUI.Form1.DeviceParams, ByVal BlockNr As UInt16, ByRef ByteVec() As Byte) As FTDI.FT_STATUS
        Dim ftStatus As FTDI.FT_STATUS = FT_OTHER_ERROR
        Dim Counter As Integer

        Counter = 0
        Do While ftStatus <> 0 And Counter < 20

            ftStatus = ReadRegisterFr_core(DeviceParams, BlockNr, ByteVec)
            Counter += 1

            If ftStatus <> 0 And Counter > 8 Then
                Disconnect(DeviceParams)
                ReConnect(DeviceParams, DeviceParams.LastDeviceDescr)
                ftStatus = ReadRegisterFr_core(DeviceParams, BlockNr, ByteVec)
            End If

            If ftStatus <> 0 And Counter > 10 Then
                Thread.Sleep(1000)
            End If

        Loop

        Return ftStatus
    End Function


    ''' <summary>
    ''' Reads one 4096-byte frame block into ByteVec, which must hold 4096 bytes, retrying
    ''' internally up to 10 times. After reading, it confirms through register 617 that the device
    ''' served the requested block.
    ''' </summary>
    Public Function ReadRegisterFr_core(ByRef DeviceParams As PM_GUI.Form1.DeviceParams, ByVal BlockNr As UInt16, ByRef ByteVec() As Byte) As FTDI.FT_STATUS
        Dim ftStatus As FTDI.FT_STATUS = FT_OTHER_ERROR
        Dim i As Integer
        Dim k, tmpNumAddr, CRC_FPGA, tmp16, BlockNrFPGA As UInt16

        Dim NumBytesTransfered As UInt32
        Dim TmpShortArr(2047) As UInt16

        i = 0
        Do While (ftStatus <> 0 And i < 10)

            ' The block number goes to register 0x269, followed by command 0x6A88 on 0x268, before
            ' each attempt's data transfer.
            ftStatus = WriteRegister(DeviceParams, &H269, BlockNr)

            tmpNumAddr = 0
            tmp16 = 0
            CRC_FPGA = 0

            If (ftStatus = FT_OK) Then
                ftStatus = WriteRegister(DeviceParams, &H268, &H6A88)  ' Kommando an FPGA senden: Fifo freimachen
            End If

            ' Devices flagged SupportsFrStream deliver the block as a raw stream; the others are
            ' read through the polled FIFO path with a checksum check.
            If (DeviceParams.SupportsFrStream = True) Then

                If (ftStatus = FT_OK) Then
                    ftStatus = SetStream(DeviceParams.ft3Dev)  ' Toggle stream 
                End If

                If (ftStatus = FT_OK) Then
                    ' The stream path reads 4096 bytes directly and has no checksum check; only
                    ' the block-number check below guards it.
                    ftStatus = DeviceParams.ft3Dev.ReadPipe(130, ByteVec, 4096, NumBytesTransfered)
                End If

            Else
                ' read data as register values


                k = 0
                ' Polls register 512 until the fill level reaches 512 entries (512*8 = 4096
                ' bytes), giving up after 10000 polls or a failed read.
                Do While (tmpNumAddr < 512 And ftStatus = FT_OK And k < 10000)
                    ftStatus = ReadRegister(DeviceParams, 512, tmp16, tmpNumAddr, CRC_FPGA)
                    k = k + 1
                Loop

                Dim StCRCCalc As UInt32 = 0
                Dim CRCCalc As UInt16 = 0

                If (tmpNumAddr = 512 And ftStatus = FT_OK) Then

                    ftStatus = ReadFifo(DeviceParams.ft3Dev, 512, ByteVec, StCRCCalc)

                    ' The 4096 bytes become 2048 words so CRC16_Fifo can check 512 groups of four
                    ' against the reported FIFO checksum.
                    For k = 0 To 2047
                        TmpShortArr(k) = BitConverter.ToUInt16(ByteVec, 2 * k)
                    Next
                    CRCCalc = CRC16_Fifo(65535, TmpShortArr, 2048)


                    If (CRCCalc <> CRC_FPGA) Then
                        ftStatus = FT_OTHER_ERROR ' confirmation
                    End If

                Else
                    ftStatus = FT_OTHER_ERROR
                End If

            End If

            ' now let's check if we read our frame data from the right block
            BlockNrFPGA = 0
            ' Register 617 returns the block number the device actually served; this read also
            ' overwrites tmpNumAddr and CRC_FPGA, which are reset at the next attempt.
            If (ftStatus = FT_OK) Then ftStatus = ReadRegister(DeviceParams, 617, BlockNrFPGA, tmpNumAddr, CRC_FPGA)

            ' A mismatch shows a message box and forces another attempt of the inner loop.
            If (ftStatus = FT_OK And BlockNr <> BlockNrFPGA) Then
                MsgBox("BlockNr = " & BlockNr & ", BlockNr_FPGA = " & BlockNrFPGA)
                ftStatus = FT_OTHER_ERROR ' data from wrong block! Frame readout not successfull, let's try it again
            End If

            i = i + 1
        Loop

        Return ftStatus

    End Function

End Class
