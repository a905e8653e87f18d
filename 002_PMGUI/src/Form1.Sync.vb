Imports System.Threading

Partial Public Class Form1
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' The worker: serves on the worker thread the requests that the screens set in
    ''' WorkParameters, through the helpers of Form1. Each request flag is cleared before its action
    ''' and its Finished flag set after; BGW_RunWorkerCompleted reads them and starts the next pass.
    ''' </summary>
    Private Sub SYNC(ByRef param As WorkParameters)
        Dim t_start As DateTime = Now
        param.BGW_Status = 0

        ' Devices
        CheckRefresh(param.DevPM, param.DevList)
        CheckDisconnect(param.DevPM)
        CheckConnect(param.DevPM)
        If param.DevPM.Init Then
            param.DevPM.Init = False
            PM_INIT(param)
            param.DevPM.Init_Finished = True
        End If

        param.BGW_RunTime = TimeSpan.FromTicks(Now.Ticks - t_start.Ticks)
        ' An idle pass waits a little, so that the worker does not spin.
        If param.BGW_RunTime.TotalMilliseconds < 20 Then Thread.Sleep(20)
        param.BGW_Status = 1
    End Sub

End Class
