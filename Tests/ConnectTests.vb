''' <summary>Connecting to the polarimeter stand-in from the main form, as a user does.</summary>
Public Class ConnectTests

    ''' <summary>
    ''' Types the address into ComPortBox1 and clicks the LAN button. It then polls until the label
    ''' reads "Connected" and the tab control is enabled, with a limit of 30 where Disconnect passes
    ''' none.
    ''' </summary>
    Public Shared Sub Connect(form As PM_GUI.Form1, ip As String)
        form.ComPortBox1.Text = ip
        form.ButtonLanConnect.PerformClick()
        Ui.WaitFor(Function() form.Label_Connected.Text = "Connected" AndAlso form.TabControl.Enabled, "the connection", 30)
    End Sub

    ''' <summary>
    ''' The button that connects also disconnects when clicked on a connected form, so the wait is
    ''' only for the label to change back.
    ''' </summary>
    Public Shared Sub Disconnect(form As PM_GUI.Form1)
        form.ButtonLanConnect.PerformClick()
        Ui.WaitFor(Function() form.Label_Connected.Text = "Disconnected", "the disconnection")
    End Sub

    <Fact>
    Public Sub ConnectReadsTheDeviceAndDisconnects()
        Using dev As New DeviceRunner("127.0.0.22", ConnectedPm.Seed)
            Ui.Run(Sub()
                       Dim form As PM_GUI.Form1 = Ui.MainForm()
                       Ui.Click(form.Button_PM_Refresh)
                       ' The refresh finishes after the click returns, so the test waits for
                       ' DevPM.Refresh to clear and for the list to hold two entries.
                       Ui.WaitFor(Function() Not form.WP.DevPM.Refresh And form.ComPortBox1.Items.Count = 2, "the USB list")
                       Connect(form, "127.0.0.22")
                       ' The form only gets a frequency of 193.41 by reading it from the device
                       ' while connecting.
                       Assert.Equal(193.41D, form.NumBox_Frequency.Value)
                       form.ButtonShowDeviceInfo.PerformClick()
                       Dim info As String = PM_GUI.My.MyProject.Forms.InfoBox.LabelInfo.Text
                       Assert.Contains("PM1000 test unit", info)
                       Assert.Contains("S/N 00042", info)
                       Assert.Contains("Firmware 1.0.8.0", info)
                       ' The info box is hidden rather than closed before disconnecting.
                       PM_GUI.My.MyProject.Forms.InfoBox.Hide()
                       Disconnect(form)
                   End Sub)
        End Using
    End Sub

End Class
