' Stand-in for the polarimeter and its companion devices (EPS, LU), which are not to be had here.
' It answers the program's LAN protocol (COM_TCP.vb) on TCP <ip>:5025, from a register map and
' memory contents read from a seed file. It computes nothing a device computes: it stores writes,
' answers reads, and sends the bytes a transfer asks for.
'
'   mono DeviceStandIn.exe <ip> <seed file> [<seed file> ...]   (later entries win)
'
' Seed file, one entry a line, # comments, numbers decimal or 0x hex:
'   reg ADDR VALUE            initial register value
'   status ADDR VALUE         ADDR always reads VALUE (writes are accepted, reads don't change)
'   text ADDR STRING          32 ASCII characters, space-padded, two a register, high byte first
'   sample ADDR W0 W1 W2 W3   one memory sample (four 16-bit words) at memory address ADDR
'   frame MODE SELECT HEX     bytes of the transfer of frame mode MODE with register 617 = SELECT
Imports System.Collections.Generic
Imports System.IO
Imports System.Net
Imports System.Net.Sockets

Public Class Device

    Public Const Port As Integer = 5025
    Private Const RegTransfer As Integer = 616

    Public ReadOnly Registers(65535) As UShort
    Public ReadOnly Status As New Dictionary(Of Integer, UShort)
    Public ReadOnly Samples As New Dictionary(Of UInteger, UShort())
    Public ReadOnly Frames As New Dictionary(Of String, Byte())
    Private ReadOnly Log As TextWriter

    Public Sub New(seedLines As IEnumerable(Of String), log As TextWriter)
        Me.Log = log
        For Each raw As String In seedLines
            Dim line As String = raw.Split("#"c)(0).Trim()
            If line.Length = 0 Then Continue For
            Dim parts As String() = line.Split(New Char() {" "c, ChrW(9)}, 3, StringSplitOptions.RemoveEmptyEntries)
            Select Case parts(0)
                Case "reg"
                    Registers(Number(parts(1))) = CUShort(Number(parts(2)))
                Case "status"
                    Status(Number(parts(1))) = CUShort(Number(parts(2)))
                Case "text"
                    Dim text As String = If(parts.Length > 2, parts(2), "").PadRight(32).Substring(0, 32)
                    For i As Integer = 0 To 15
                        Registers(Number(parts(1)) + i) = CUShort(AscW(text(2 * i)) * 256 + AscW(text(2 * i + 1)))
                    Next
                Case "sample"
                    Dim words As String() = parts(2).Split(New Char() {" "c, ChrW(9)}, StringSplitOptions.RemoveEmptyEntries)
                    Samples(CUInt(Number(parts(1)))) = Array.ConvertAll(words, Function(w) CUShort(Number(w)))
                Case "frame"
                    Dim rest As String() = parts(2).Split(New Char() {" "c, ChrW(9)}, StringSplitOptions.RemoveEmptyEntries)
                    Dim hex As String = rest(1)
                    Dim bytes(hex.Length \ 2 - 1) As Byte
                    For i As Integer = 0 To bytes.Length - 1
                        bytes(i) = Convert.ToByte(hex.Substring(2 * i, 2), 16)
                    Next
                    Frames(FrameKey(Number(parts(1)), Number(rest(0)))) = bytes
                Case Else
                    Throw New FormatException("Unknown seed entry: " & raw)
            End Select
        Next
    End Sub

    Private Shared Function Number(text As String) As Integer
        If text.StartsWith("0x", StringComparison.OrdinalIgnoreCase) Then Return Convert.ToInt32(text.Substring(2), 16)
        Return Integer.Parse(text)
    End Function

    Private Shared Function FrameKey(mode As Integer, selector As Integer) As String
        Return mode & "/" & selector
    End Function

    Public Function Read(addr As Integer) As UShort
        If Status.ContainsKey(addr) Then Return Status(addr)
        Return Registers(addr)
    End Function

    ''' <summary>
    ''' Serves the complete frames at the start of input and returns the bytes to send back. The
    ''' count of bytes used is returned in consumed; an incomplete frame stays for the next call.
    ''' </summary>
    Public Function Serve(input As Byte(), length As Integer, ByRef consumed As Integer) As Byte()
        Dim reply As New List(Of Byte)
        consumed = 0
        Do While consumed < length
            Dim p As Integer = consumed
            Select Case ChrW(input(p))
                Case "W"c
                    If length - p < 5 Then Exit Do
                    Dim addr As Integer = input(p + 1) * 256 + input(p + 2)
                    Dim value As Integer = input(p + 3) * 256 + input(p + 4)
                    Registers(addr) = CUShort(value)
                    Log.WriteLine("W {0} = {1}", addr, value)
                    If addr = RegTransfer Then reply.AddRange(Transfer(value))
                    consumed += 5
                Case "R"c
                    If length - p < 3 Then Exit Do
                    Dim addr As Integer = input(p + 1) * 256 + input(p + 2)
                    AddWord(reply, Read(addr))
                    Log.WriteLine("R {0} -> {1}", addr, Read(addr))
                    consumed += 3
                Case "M"c
                    If length - p < 2 OrElse length - p < 2 + 2 * input(p + 1) Then Exit Do
                    Dim n As Integer = input(p + 1)
                    Dim addrs As New List(Of Integer)
                    For i As Integer = 0 To n - 1
                        addrs.Add(input(p + 2 + 2 * i) * 256 + input(p + 3 + 2 * i))
                        AddWord(reply, Read(addrs(i)))
                    Next
                    Log.WriteLine("M {0}", String.Join(",", addrs))
                    consumed += 2 + 2 * n
                Case Else
                    Log.WriteLine("? byte {0} skipped", input(p))
                    consumed += 1
            End Select
        Loop
        Return reply.ToArray()
    End Function

    Private Shared Sub AddWord(reply As List(Of Byte), value As UShort)
        reply.Add(CByte(value >> 8))
        reply.Add(CByte(value And &HFF))
    End Sub

    ''' <summary>The bytes a write to register 616 asks for, with the parameters written before it.</summary>
    Private Function Transfer(command As Integer) As Byte()
        Dim selector As Integer = Registers(617)
        If command = 27273 Then
            Log.WriteLine("transfer frame block {0}", selector)
            Return FrameBytes(0, selector, 4096)
        ElseIf command > 59860 AndAlso command < 59860 + 256 Then
            Log.WriteLine("transfer frame mode {0} select {1}", command - 59860, selector)
            Return FrameBytes(command - 59860, selector, 2048)
        ElseIf command = &H997E Then
            Dim start As UInteger = (CUInt(Registers(618)) << 16) + CUInt(selector)
            Dim count As Integer = Registers(619)
            Log.WriteLine("transfer {0} samples from {1}", count, start)
            Dim bytes As New List(Of Byte)
            For i As UInteger = 0 To CUInt(count) - 1UI
                Dim words As UShort() = Nothing
                If Not Samples.TryGetValue(start + i, words) Then words = New UShort(3) {}
                For w As Integer = 0 To 3
                    AddWord(bytes, If(w < words.Length, words(w), 0US))
                Next
            Next
            Return bytes.ToArray()
        End If
        Return New Byte() {}
    End Function

    Private Function FrameBytes(mode As Integer, selector As Integer, size As Integer) As Byte()
        Dim bytes(size - 1) As Byte
        Dim seeded As Byte() = Nothing
        If Frames.TryGetValue(FrameKey(mode, selector), seeded) Then Array.Copy(seeded, bytes, Math.Min(size, seeded.Length))
        Return bytes
    End Function

    Private Listener As TcpListener
    Private Client As TcpClient

    ''' <summary>Accepts one connection at a time on ip:5025, the next when one closes, until stopped.</summary>
    Public Sub Listen(ip As String)
        Listener = New TcpListener(IPAddress.Parse(ip), Port)
        Listener.Start()
        Log.WriteLine("listening on {0}:{1}", ip, Port)
        Do
            Try
                Client = Listener.AcceptTcpClient()
            Catch ex As Exception When TypeOf ex Is SocketException Or TypeOf ex Is InvalidOperationException
                Exit Do
            End Try
            Client.NoDelay = True
            Log.WriteLine("connected")
            Dim stream As NetworkStream = Client.GetStream()
            Dim buffer(65535) As Byte
            Dim length As Integer = 0
            Try
                Do
                    Dim n As Integer = stream.Read(buffer, length, buffer.Length - length)
                    If n = 0 Then Exit Do
                    length += n
                    Dim consumed As Integer
                    Dim reply As Byte() = Serve(buffer, length, consumed)
                    Array.Copy(buffer, consumed, buffer, 0, length - consumed)
                    length -= consumed
                    If reply.Length > 0 Then stream.Write(reply, 0, reply.Length)
                Loop
            Catch ex As Exception When TypeOf ex Is IOException Or TypeOf ex Is ObjectDisposedException
            End Try
            Client.Close()
            Log.WriteLine("disconnected")
        Loop
    End Sub

    ''' <summary>Stops listening and closes the open connection.</summary>
    Public Sub [Stop]()
        Listener.Stop()
        If Client IsNot Nothing Then Client.Close()
    End Sub

    Public Shared Sub Main(args As String())
        If args.Length < 2 Then
            Console.Error.WriteLine("usage: DeviceStandIn.exe <ip> <seed file> [<seed file> ...]")
            Environment.Exit(2)
        End If
        Dim log As TextWriter = TextWriter.Synchronized(Console.Out)
        Console.Out.Flush()
        Dim dev As New Device(args.Skip(1).SelectMany(Function(f) File.ReadAllLines(f)), log)
        dev.Listen(args(0))
    End Sub

End Class
