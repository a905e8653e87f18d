' Stand-in for FTDI's managed D3XX wrapper (FTD3XXWU_NET), which no registry serves.
' It holds only the members the program calls and sees no USB3 device attached:
' zero devices are listed, and opening any description fails with FT_DEVICE_NOT_FOUND.
Imports System.Collections.Generic
Imports System.Threading

Namespace FTD3XXWU_NET

    ''' <summary>
    ''' Answers every call with a fixed result: counts and lists come back empty with FT_OK, and
    ''' pipe calls move zero bytes and report FT_DEVICE_NOT_OPENED.
    ''' </summary>
    Public Class FTDI

        Public Enum FT_STATUS
            FT_OK = 0
            FT_INVALID_HANDLE = 1
            FT_DEVICE_NOT_FOUND = 2
            FT_DEVICE_NOT_OPENED = 3
            FT_OTHER_ERROR = 32
        End Enum

        Public Class FT_DEVICE_INFO
            Public Description As String = ""
        End Class

        Public Structure FT_DEVICE_DESCRIPTOR
            Public bcdUSB As UShort
        End Structure

        Public Function GetNumberOfDevicesConnected(ByRef numDevs As UInteger) As FT_STATUS
            numDevs = 0
            Return FT_STATUS.FT_OK
        End Function

        Public Function CreateDeviceInfoList(ByRef numDevs As UInteger) As FT_STATUS
            numDevs = 0
            Return FT_STATUS.FT_OK
        End Function

        Public Function GetDeviceInfoList(ByRef devList As List(Of FT_DEVICE_INFO)) As FT_STATUS
            devList.Clear()
            Return FT_STATUS.FT_OK
        End Function

        Public Function GetDescription(devInfo As FT_DEVICE_INFO) As String
            Return devInfo.Description
        End Function

        Public Function OpenByDescription(description As String) As FT_STATUS
            Return FT_STATUS.FT_DEVICE_NOT_FOUND
        End Function

        Public ReadOnly Property DeviceDescriptor As FT_DEVICE_DESCRIPTOR
            Get
                ' Gives a zeroed descriptor, so bcdUSB is 0 here, unlike the real wrapper, which
                ' reports the open device's USB version.
                Return New FT_DEVICE_DESCRIPTOR()
            End Get
        End Property

        Public Function Close() As FT_STATUS
            Return FT_STATUS.FT_INVALID_HANDLE
        End Function

        Public Function WritePipe(pipe As Byte, buffer As Byte(), length As UInteger, ByRef transferred As UInteger) As FT_STATUS
            transferred = 0
            Return FT_STATUS.FT_DEVICE_NOT_OPENED
        End Function

        Public Function ReadPipe(pipe As Byte, buffer As Byte(), length As UInteger, ByRef transferred As UInteger) As FT_STATUS
            transferred = 0
            Return FT_STATUS.FT_DEVICE_NOT_OPENED
        End Function

        Public Function ReadPipeAsync(pipe As Byte, buffer As Byte(), length As UInteger, ByRef transferred As UInteger, ByRef overlapped As NativeOverlapped) As FT_STATUS
            transferred = 0
            Return FT_STATUS.FT_DEVICE_NOT_OPENED
        End Function

        Public Function WaitAsync(ByRef overlapped As NativeOverlapped, ByRef transferred As UInteger, wait As Boolean) As FT_STATUS
            transferred = 0
            Return FT_STATUS.FT_DEVICE_NOT_OPENED
        End Function

    End Class

End Namespace
