''' <summary>The worker (SYNC) against the device stand-in: connect, settings, live data, requests.</summary>
Public Class SyncDeviceTests

    Public Const PmSeed As String = "text 656 PM1000 test unit" & vbLf &
        "reg 645 42" & vbLf & "reg 640 0x1080" & vbLf & "reg 585 0x1A10" & vbLf & "reg 558 1" & vbLf &
        "reg 581 19341" & vbLf & "reg 579 18500" & vbLf & "reg 580 20000" & vbLf & "reg 513 8" & vbLf &
        "reg 709 511" & vbLf & "reg 598 18" & vbLf & "reg 748 9" & vbLf & "reg 750 9" & vbLf & "reg 697 768" & vbLf &
        "reg 522 12" & vbLf & "reg 523 32768" & vbLf & "reg 536 32768" & vbLf &
        "reg 537 49152" & vbLf & "reg 538 32768" & vbLf & "reg 539 32768"

    Private Shared Sub Connect(form As PM_GUI.Form1, ip As String)
        form.ComPortBox1.Text = ip
        form.ButtonLanConnect.PerformClick()
        Ui.WaitFor(Function() form.Label_Connected.Text = "Connected" AndAlso form.TabControl.Enabled, "the connection", 30)
    End Sub

    Private Shared Sub Disconnect(form As PM_GUI.Form1)
        form.ButtonLanConnect.PerformClick()
        Ui.WaitFor(Function() form.Label_Connected.Text = "Disconnected", "the disconnection")
    End Sub

    <Fact>
    Public Sub ConnectReadsTheDeviceAndDisconnects()
        Using dev As New DeviceRunner("127.0.0.21", PmSeed)
            Ui.Run(Sub()
                       Dim form As PM_GUI.Form1 = Ui.MainForm()
                       Connect(form, "127.0.0.21")
                       Assert.Equal("PM1000 test unit", form.WP.ModuleType)
                       Assert.Equal(42, form.WP.SerialNumber)
                       Assert.Equal(193.41D, form.NumBox_Frequency.Value)
                       Disconnect(form)
                   End Sub)
        End Using
    End Sub

End Class
