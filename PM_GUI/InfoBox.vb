''' <summary>
''' Dialog whose close button just closes the form, nothing else.
''' </summary>
Public Class InfoBox
    Private Sub ButtonClose_Click(sender As Object, e As EventArgs) Handles ButtonClose.Click
        Me.Close()
    End Sub
End Class
