' Stand-in for FTDI's managed D2XX wrapper (FTD2XX_NET), which no registry serves.
' It holds only the members COM_USB2 calls. It sees no USB device attached unless the
' environment variable FTD2XX_STANDIN names one as DESCRIPTION@HOST:PORT: then it lists that
' one device, and an open device carries the bytes written to it and read from it over TCP to
' that address (a plain bridge to the device stand-in: no protocol of its own).
Imports System.Net.Sockets

Namespace FTD2XX_NET

    Public Class FTDI

        Public Enum FT_STATUS
            FT_OK = 0
            FT_INVALID_HANDLE = 1
            FT_DEVICE_NOT_FOUND = 2
            FT_DEVICE_NOT_OPENED = 3
            FT_IO_ERROR = 4
            FT_OTHER_ERROR = 32
        End Enum

        Public Class FT_DEVICE_INFO_NODE
            Public Description As String = ""
        End Class

        Private Link As TcpClient
        Private ReadTimeout As Integer = 4000

        ''' <summary>The device FTD2XX_STANDIN names: description, host and port, or Nothing.</summary>
        Private Shared Function NamedDevice() As String()
            Dim spec As String = Environment.GetEnvironmentVariable("FTD2XX_STANDIN")
            If String.IsNullOrEmpty(spec) OrElse spec.LastIndexOf("@"c) < 0 Then Return Nothing
            Dim at As Integer = spec.LastIndexOf("@"c)
            Dim hostPort As String() = spec.Substring(at + 1).Split(":"c)
            If hostPort.Length <> 2 Then Return Nothing
            Return {spec.Substring(0, at), hostPort(0), hostPort(1)}
        End Function

        Public Function GetNumberOfDevices(ByRef numDevs As UInteger) As FT_STATUS
            numDevs = If(NamedDevice() Is Nothing, 0UI, 1UI)
            Return FT_STATUS.FT_OK
        End Function

        Public Function GetDeviceList(devList As FT_DEVICE_INFO_NODE()) As FT_STATUS
            Dim dev As String() = NamedDevice()
            If dev IsNot Nothing AndAlso devList.Length > 0 Then devList(0) = New FT_DEVICE_INFO_NODE With {.Description = dev(0)}
            Return FT_STATUS.FT_OK
        End Function

        Public Function OpenByDescription(description As String) As FT_STATUS
            Dim dev As String() = NamedDevice()
            If dev Is Nothing OrElse dev(0) <> description Then Return FT_STATUS.FT_DEVICE_NOT_FOUND
            Try
                Link = New TcpClient(dev(1), CInt(dev(2))) With {.NoDelay = True}
            Catch ex As SocketException
                Link = Nothing
                Return FT_STATUS.FT_DEVICE_NOT_OPENED
            End Try
            Return FT_STATUS.FT_OK
        End Function

        Public Function Close() As FT_STATUS
            If Link Is Nothing Then Return FT_STATUS.FT_INVALID_HANDLE
            Link.Close()
            Link = Nothing
            Return FT_STATUS.FT_OK
        End Function

        Public Function SetTimeouts(readTimeoutMs As UInteger, writeTimeoutMs As UInteger) As FT_STATUS
            ReadTimeout = CInt(readTimeoutMs)
            Return FT_STATUS.FT_OK
        End Function

        Public Function Write(buffer As Byte(), numBytesToWrite As Integer, ByRef numBytesWritten As UInteger) As FT_STATUS
            numBytesWritten = 0
            If Link Is Nothing Then Return FT_STATUS.FT_INVALID_HANDLE
            Try
                Link.GetStream().Write(buffer, 0, numBytesToWrite)
            Catch ex As Exception
                Return FT_STATUS.FT_IO_ERROR
            End Try
            numBytesWritten = CUInt(numBytesToWrite)
            Return FT_STATUS.FT_OK
        End Function

        ''' <summary>Reads until numBytesToRead bytes came or the read timeout passed, as D2XX does.</summary>
        Public Function Read(buffer As Byte(), numBytesToRead As UInteger, ByRef numBytesRead As UInteger) As FT_STATUS
            numBytesRead = 0
            If Link Is Nothing Then Return FT_STATUS.FT_INVALID_HANDLE
            Link.ReceiveTimeout = ReadTimeout
            Try
                Do While numBytesRead < numBytesToRead
                    Dim n As Integer = Link.GetStream().Read(buffer, CInt(numBytesRead), CInt(numBytesToRead - numBytesRead))
                    If n = 0 Then Exit Do
                    numBytesRead += CUInt(n)
                Loop
            Catch ex As Exception
                ' the read timeout passed: return what came
            End Try
            Return FT_STATUS.FT_OK
        End Function

    End Class

End Namespace
