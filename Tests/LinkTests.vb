Imports System.IO

''' <summary>The program's own links (PM_COM over TCP and over USB2) to the device stand-in.</summary>
Public Class LinkTests

    ''' <summary>Register reads and writes, a sphere frame and memory samples through PM_COM.</summary>
    Private Shared Sub ReadAndWrite(comm As PM_GUI.PM_COM, dev As PM_GUI.Form1.DeviceParams)
        ' The register calls return 1 on success, and a value written to register 600 must read
        ' back unchanged.
        Assert.Equal(1, comm.WriteRegister(dev, 600, 1234))
        Dim value As UShort
        Assert.Equal(1, comm.ReadRegister(dev, 600, value))
        Assert.Equal(1234US, value)
        Dim values As UShort() = Nothing
        ' A multi-register read returns values in the order they were asked for: 645 before 640,
        ' as in the seed, not sorted by address.
        Assert.Equal(1, comm.ReadRegister(dev, {645US, 640US}, values))
        Assert.Equal({42US, &H1080US}, values)
        Dim frame As Byte() = Nothing
        ' The frame comes back as 4096 bytes although the seed supplies only two. The bytes after
        ' those two read as zero.
        Assert.Equal(1, comm.ReadRegisterFr(dev, 3, frame))
        Assert.Equal(4096, frame.Length)
        Assert.Equal({&HAB, &HCD, 0}, frame.Take(3).ToArray())
        Dim samples(4 * 3 - 1) As UShort
        ' Each sample fills four words. Starting at &H10002 with a count of 3, the seed holds
        ' samples only at &H10002 and &H10004, so words 4..7, from &H10003, stay zero.
        Assert.Equal(1, comm.ReadRegisterHS(dev, &H10002UI, 3, samples))
        Assert.Equal({1US, 2US, 3US, 4US, 0US, 0US, 0US, 0US, 5US, 6US, 7US, 8US}, samples)
    End Sub

    ''' <summary>
    ''' On connecting, the text at register 656 becomes LastDeviceDescr with its space removed.
    ''' </summary>
    Private Shared ReadOnly Seed As String() = {"text 656 PM1000 link", "reg 645 42", "reg 640 0x1080", "frame 0 3 ABCD", "sample 0x10002 1 2 3 4", "sample 0x10004 5 6 7 8"}

    <Fact>
    Public Sub LanLinkReachesTheDeviceStandIn()
        ' The seed goes through a temporary file and is read back before the device starts. The
        ' file is deleted after the device is disposed.
        Dim seedFile As String = Path.GetTempFileName()
        File.WriteAllLines(seedFile, Seed)
        Using device As New DeviceRunner("127.0.0.27", File.ReadAllLines(seedFile))
            Ui.Run(Sub()
                       Dim comm As New PM_GUI.PM_COM
                       Dim dev As New PM_GUI.Form1.DeviceParams With {.LastDeviceIP = "127.0.0.27", .LastDeviceDescr = "PM"}
                       ' LAN_Connect returns a positive number on success and overwrites the "PM"
                       ' description with the device's text.
                       Assert.True(comm.LAN_Connect(dev) > 0)
                       Assert.True(dev.IsConnectedByTCP)
                       Assert.Equal("PM1000link", dev.LastDeviceDescr)
                       ReadAndWrite(comm, dev)
                       comm.LAN_Disconnect(dev)
                   End Sub)
        End Using
        File.Delete(seedFile)
    End Sub

    <Fact>
    Public Sub Usb2LinkBridgesToTheDeviceStandIn()
        Using device As New DeviceRunner("127.0.0.25", Seed)
            Ui.Run(Sub()
                       Dim comm As New PM_GUI.PM_COM
                       Dim list As New List(Of String)
                       Dim dev As New PM_GUI.Form1.DeviceParams
                       ' Without a device named, no USB device is seen, and connecting falls to USB3, which sees none either.
                       Environment.SetEnvironmentVariable("FTD2XX_STANDIN", Nothing)
                       ' For the USB calls, 0 means success, unlike the 1 the register calls
                       ' return. An empty list still counts as success.
                       Assert.Equal(0, comm.USB_CreateList(list))
                       Assert.Empty(list)
                       ' A failed USB2 connect goes on to USB3, and that attempt is recorded in
                       ' Form1.USBLogString.
                       Assert.NotEqual(0, comm.USB_Connect(dev, "PM1000 link"))
                       Assert.Contains("Could not connect device via USB3.", PM_GUI.My.MyProject.Forms.Form1.USBLogString)
                       Assert.False(dev.IsConnectedByUSB2)

                       ' The variable pairs the device name with the TCP endpoint of the test
                       ' device, so the USB2 link is carried over that connection.
                       Environment.SetEnvironmentVariable("FTD2XX_STANDIN", "PM1000 link@127.0.0.25:5025")
                       Assert.Equal(0, comm.USB_CreateList(list))
                       Assert.Equal({"PM1000 link"}, list)
                       Assert.Equal(0, comm.USB_Connect(dev, "PM1000 link"))
                       Assert.True(dev.IsConnectedByUSB2)
                       ReadAndWrite(comm, dev)
                       comm.USB_Disconnect(dev)
                       Assert.False(dev.IsConnectedByUSB2)
                       ' Environment variables are process-wide, so the variable is cleared to
                       ' keep other tests from seeing a USB device.
                       Environment.SetEnvironmentVariable("FTD2XX_STANDIN", Nothing)
                   End Sub)
        End Using
    End Sub

    <Fact>
    Public Sub LanMemoryReadThatStopsShortFails()
        ' A bare listener serves as the device here, so that the test controls exactly which bytes
        ' are answered.
        Dim device As New Net.Sockets.TcpListener(Net.IPAddress.Parse("127.0.0.23"), 5025)
        device.Start()
        Ui.Run(Sub()
                   Dim dev As New PM_GUI.Form1.DeviceParams With {.IsConnectedByTCP = True, .TcpDev = New Net.Sockets.Socket(Net.Sockets.AddressFamily.InterNetwork, Net.Sockets.SocketType.Stream, Net.Sockets.ProtocolType.Tcp)}
                   dev.TcpDev.Connect("127.0.0.23", 5025)
                   Using peer As Net.Sockets.Socket = device.AcceptSocket()
                       ' Of the two samples asked for, one arrives.
                       peer.Send(New Byte() {0, 1, 0, 2, 0, 3, 0, 4})
                       ' Two samples need eight words, but only eight bytes, one sample's worth,
                       ' are sent.
                       Dim samples(7) As UShort
                       ' The read must fail rather than report success with a half-filled buffer.
                       Assert.NotEqual(1, New PM_GUI.PM_COM().ReadRegisterHS(dev, 0, 2, samples))
                   End Using
                   dev.TcpDev.Close()
               End Sub)
        device.Stop()
    End Sub

End Class
