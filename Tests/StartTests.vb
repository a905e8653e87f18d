Public Class StartTests

    <Fact>
    Public Sub MainFormIsForm1AndItsWorkerRuns()
        Ui.Run(Sub()
                   Dim form As PM_GUI.Form1 = Ui.MainForm()
                   Assert.Same(PM_GUI.My.MyProject.Forms.Form1, form)
                   ' Form1_Load asks for a device list and starts the worker; the worker's pass
                   ' ends in BGW_RunWorkerCompleted, which fills the device box.
                   Ui.WaitFor(Function() form.ComPortBox1.Items.Count = 2, "the first worker pass")
                   Assert.Equal("Type IP address....", form.ComPortBox1.Items(0))
               End Sub)
    End Sub

End Class
