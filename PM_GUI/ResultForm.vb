''' <summary>Shows the text of a measurement result (Mueller matrix, PDL, DGD) that Form1 puts in RichTextBox1.</summary>
Public Class ResultForm
End Class
