Imports System.Drawing.Imaging

''' <summary>
''' The Poincaré sphere window. Form1.UpdateSphere writes pixel rows into output (the sphere and
''' its points) and overlay (markers drawn on top); DisplayUpdate shows both. The sphere's centre
''' in the bitmaps is (osx, osy).
''' </summary>
Public Class SphereFR

    ' Form1.UpdateSphere places a 640 x 640 grid of sphere blocks centred on (osx, osy).
    Private Const BitmapSize As Integer = 660

    Public output As New Bitmap(BitmapSize, BitmapSize, PixelFormat.Format32bppArgb)
    Public overlay As New Bitmap(BitmapSize, BitmapSize, PixelFormat.Format32bppArgb)
    Public osx As Integer = BitmapSize \ 2
    Public osy As Integer = BitmapSize \ 2
    Public IsPaused As Boolean = False
    ''' <summary>1 asks Form1.UpdateSphere to turn the view onto the measured object once.</summary>
    Public ToCenter As Integer = 0

    Private Sub SphereFR_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        RedrawSphere()
    End Sub

    ''' <summary>
    ''' Draws the empty sphere (outline, equator and meridian of radius WP.SphereRadius) into
    ''' output and clears overlay.
    ''' </summary>
    Public Sub RedrawSphere()
        Dim r As Integer = Form1.WP.SphereRadius
        Using g As Graphics = Graphics.FromImage(output)
            g.Clear(Color.White)
            g.SmoothingMode = Drawing2D.SmoothingMode.AntiAlias
            Using p As New Pen(Color.Gray, 1)
                g.DrawEllipse(p, osx - r, osy - r, 2 * r, 2 * r)
                g.DrawEllipse(p, osx - r, osy - r \ 4, 2 * r, r \ 2)
                g.DrawLine(p, osx, osy - r, osx, osy + r)
                g.DrawLine(p, osx - r, osy, osx + r, osy)
            End Using
        End Using
        Using g As Graphics = Graphics.FromImage(overlay)
            g.Clear(Color.Transparent)
        End Using
        DisplayUpdate()
    End Sub

    ''' <summary>
    ''' Shows output with the opaque pixels of overlay on top. Both are combined from their pixel
    ''' rows, the way Form1 writes them.
    ''' </summary>
    Public Sub DisplayUpdate()
        Dim rect As New Rectangle(0, 0, output.Width, output.Height)
        Dim shown As New Bitmap(output.Width, output.Height, PixelFormat.Format32bppArgb)
        Dim src As BitmapData = output.LockBits(rect, ImageLockMode.ReadOnly, PixelFormat.Format32bppArgb)
        Dim top As BitmapData = overlay.LockBits(rect, ImageLockMode.ReadOnly, PixelFormat.Format32bppArgb)
        Dim dst As BitmapData = shown.LockBits(rect, ImageLockMode.WriteOnly, PixelFormat.Format32bppArgb)
        Dim pixels(src.Stride * rect.Height - 1) As Byte
        Dim marks(pixels.Length - 1) As Byte
        Runtime.InteropServices.Marshal.Copy(src.Scan0, pixels, 0, pixels.Length)
        Runtime.InteropServices.Marshal.Copy(top.Scan0, marks, 0, marks.Length)
        For i As Integer = 0 To pixels.Length - 4 Step 4
            If marks(i + 3) > 0 Then Array.Copy(marks, i, pixels, i, 4)
        Next
        Runtime.InteropServices.Marshal.Copy(pixels, 0, dst.Scan0, pixels.Length)
        shown.UnlockBits(dst)
        overlay.UnlockBits(top)
        output.UnlockBits(src)
        Dim old As Image = PictureBoxSphere.Image
        PictureBoxSphere.Image = shown
        If old IsNot Nothing Then old.Dispose()
    End Sub

    ''' <summary>Fits the sphere picture to the window, beside the controls.</summary>
    Public Sub FormResize()
        Dim side As Integer = Math.Max(100, Math.Min(ClientSize.Width - PictureBoxBars.Width - 20, ClientSize.Height))
        PictureBoxSphere.Size = New Size(side, side)
        DisplayUpdate()
    End Sub

    Private Sub SphereFR_Resize(sender As Object, e As EventArgs) Handles MyBase.Resize
        If PictureBoxSphere IsNot Nothing And WindowState <> FormWindowState.Minimized Then FormResize()
    End Sub

    ''' <summary>
    ''' Turns the display by Angle (rad) about the axis (AxisX, AxisY, 0) so that the measured
    ''' object comes to the centre, and asks the worker to send the new G matrix (which clears the
    ''' sphere).
    ''' </summary>
    Public Sub RotToCenter(ByVal AxisX As Single, ByVal AxisY As Single, ByVal Angle As Single)
        Dim Axis As New MathNet.Numerics.LinearAlgebra.Double.DenseVector({AxisX, AxisY, 0.0})
        Dim R As MathNet.Numerics.LinearAlgebra.Matrix(Of Single) = MatrixAlgorithms.fRotationOfvp(Axis, Angle).Map(Function(x) CSng(x))
        Form1.WP.Gmat = R * Form1.WP.Gmat
        Form1.WP.NewG = True
    End Sub

    ''' <summary>
    ''' Bars of DOP and S1..S3 from the raw values Form1 hands on: {power µW * 65536, DOP (32768 =
    ''' 1), S1, S2, S3 (offset binary, 32768 = 0)}.
    ''' </summary>
    Public Sub PlotBars(ByVal Values As Single())
        Dim bmp As New Bitmap(PictureBoxBars.Width, PictureBoxBars.Height)
        Dim bars As Single() = {Values(1) / 32768.0F, (Values(2) - 32768.0F) / 32768.0F, (Values(3) - 32768.0F) / 32768.0F, (Values(4) - 32768.0F) / 32768.0F}
        Dim names As String() = {"DOP", "S1", "S2", "S3"}
        Dim w As Integer = bmp.Width \ bars.Length
        Dim mid As Integer = bmp.Height \ 2
        Using g As Graphics = Graphics.FromImage(bmp)
            g.Clear(Color.White)
            g.DrawLine(Pens.Gray, 0, mid, bmp.Width, mid)
            For i As Integer = 0 To bars.Length - 1
                Dim h As Integer = CInt(Math.Max(-1, Math.Min(1, bars(i))) * (mid - 12))
                g.FillRectangle(If(i = 0, Brushes.Green, Brushes.SteelBlue), i * w + 4, Math.Min(mid, mid - h), w - 8, Math.Abs(h))
                g.DrawString(names(i), Font, Brushes.Black, i * w + 4, 0)
            Next
        End Using
        Dim old As Image = PictureBoxBars.Image
        PictureBoxBars.Image = bmp
        If old IsNot Nothing Then old.Dispose()
    End Sub

    Private Sub RadioButtonLive_CheckedChanged(sender As Object, e As EventArgs) Handles RadioButtonLive.CheckedChanged
        IsPaused = Not RadioButtonLive.Checked
    End Sub

    Private Sub NumericUpDownPowerAveraging_ValueChanged(sender As Object, e As EventArgs) Handles NumericUpDownPowerAveraging.ValueChanged
        Form1.WP.GUI_PowerExtraATE = CUShort(NumericUpDownPowerAveraging.Value)
    End Sub

    ' CheckRecal (Form1.RegisterSync.vb): 1 turns the SOP onto horizontal, 2 into the linear plane, 3 resets.
    Private Sub Button_Recal_Horizontal_Click(sender As Object, e As EventArgs) Handles Button_Recal_Horizontal.Click
        Form1.WP.Recal_Rotation = 1
    End Sub

    Private Sub Button_Recal_Linear_Click(sender As Object, e As EventArgs) Handles Button_Recal_Linear.Click
        Form1.WP.Recal_Rotation = 2
    End Sub

    Private Sub Button_Recal_Reset_Click(sender As Object, e As EventArgs) Handles Button_Recal_Reset.Click
        Form1.WP.Recal_Rotation = 3
    End Sub

    Private Sub SphereFR_FormClosing(sender As Object, e As FormClosingEventArgs) Handles MyBase.FormClosing
        If e.CloseReason = CloseReason.UserClosing Then
            e.Cancel = True
            Form1.CloseSphereFr()
        End If
    End Sub

End Class
