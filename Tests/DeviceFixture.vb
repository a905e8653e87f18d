Imports System.IO
Imports System.Threading

''' <summary>
''' Starts the device stand-in (stubs/Device) in this process on a loopback address, with a seed
''' file the test writes, for the program's own PM_COM to talk to.
''' </summary>
Public Class DeviceRunner
    Implements IDisposable

    Public ReadOnly Device As DeviceStandIn.Device
    Public ReadOnly Log As New StringWriter
    Private ReadOnly Listener As Thread

    Public Sub New(ip As String, seed As String)
        Me.New(ip, seed.Split({vbLf}, StringSplitOptions.None))
    End Sub

    Public Sub New(ip As String, seedLines As String())
        Device = New DeviceStandIn.Device(seedLines, TextWriter.Synchronized(Log))
        Listener = New Thread(Sub() Device.Listen(ip)) With {.IsBackground = True}
        Listener.Start()
        Dim until As DateTime = Now.AddSeconds(5)
        Do Until Log.ToString().Contains("listening") Or Now > until
            Thread.Sleep(10)
        Loop
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        Device.Stop()
    End Sub

End Class
