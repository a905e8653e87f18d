' Closes the dialog from each of its four buttons, setting a distinct DialogResult first, so the
' code that opened it can tell which button was pressed.
Imports System.Windows.Forms


Public Class RandomizationForm

    Private Sub ButtonCancel_Click(sender As Object, e As EventArgs) Handles ButtonCancel.Click
        Me.DialogResult = DialogResult.Cancel
        Me.Close()
    End Sub

    Private Sub ButtonAccept_Click(sender As Object, e As EventArgs) Handles ButtonAccept.Click
        Me.DialogResult = DialogResult.OK
        Me.Close()
    End Sub

    Private Sub ButtonRestart_Click(sender As Object, e As EventArgs) Handles ButtonRestart.Click
        ' Restart is reported as No and Continue as Yes, so callers must test these result values
        ' rather than expecting restart-specific ones.
        Me.DialogResult = DialogResult.No
        Me.Close()
    End Sub

    Private Sub ButtonContinue_Click(sender As Object, e As EventArgs) Handles ButtonContinue.Click
        Me.DialogResult = DialogResult.Yes
        Me.Close()
    End Sub
End Class
