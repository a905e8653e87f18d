' Redraws a Stokes-vector sphere view held in two bitmaps of the sphere form: `output` receives
' plotted points and `overlay` receives transparent annotations. UpdateSphere does nothing while a
' register transfer or Mueller measurement runs. Otherwise it either finishes a pending clear or,
' in one pass, does the following: it locks `output`, plots memory-file samples or the live
' bit-plane blocks into a byte copy, and writes the copy back. It then optionally measures the
' object and recentres the view. Finally it either draws a grey line on `overlay`, draws a yellow
' square marking the current state, or erases `overlay`. DrawText and the yellow-pixel helper use
' the same projection and BGRA byte layout.
Imports FTD3XX
Imports FTD2XX_NET.FTD2XX_NET

Imports System.Threading

Imports MathNet.Numerics
Imports MathNet.Numerics.LinearAlgebra
Imports MathNet.Numerics.LinearAlgebra.Single
Imports System.Runtime.InteropServices
Imports System.Windows.Forms.DataVisualization.Charting
Imports System.Drawing.Imaging

Partial Public Class Form1
    Inherits System.Windows.Forms.Form


    ''' <summary>
    ''' Called repeatedly to refresh the sphere display, and ends every non-aborted pass with
    ''' SphereFR.DisplayUpdate.
    ''' </summary>
    Private Sub UpdateSphere()

        Dim ByteArray As Byte()
        Dim ByteArrayLine As Byte()

        Dim i As Integer
        Dim j As Integer
        Dim k As Integer
        Dim AutoClearTime As Integer 'Time interval for auto_clear(s)

        ' While either transfer flag is set, the form is disabled and the method leaves before
        ' DisplayUpdate, so the view stays frozen.
        If RegTransferActive Or MeasMuellerActive Then
            SphereFR.Enabled = False
            Exit Sub
        Else
            UpdateNormalizationLabel()
            SphereFR.Enabled = True
        End If

        'MemoryConfig

        AutoClearTime = CType(SphereFR.NumericUpDownAutoClear.Value, Integer) ' time

        Dim CurrentTime As Date
        ' DateDiff counts whole seconds. With an interval of 5, a last clear at 10:00:00 and a
        ' current time of 10:00:05, the difference is 5 >= 5, so a clear is requested via WP.NewG
        ' and the timer restarts. The erase itself happens only once WP.NewG_Finished is true.
        If SphereFR.IsPaused = False And AutoClearTime > 0 Then
            CurrentTime = Now

            If DateDiff(DateInterval.Second, TimeLastAutoClear, CurrentTime) >= AutoClearTime Then
                WP.NewG = True
                TimeLastAutoClear = Now
            End If
        End If

        ' The flag is reset first so this clear branch runs once per finished clear, and the
        ' memory-fill counters restart from zero with the redrawn sphere.
        If WP.NewG_Finished = True Then
            WP.NewG_Finished = False
            SphereFR.RedrawSphere()
            SphereFilledByMemory = False
            SphereFilledByMemoryFullDepth = False
            SphereFilledByMemoryFullDepthCounter = 0
            SphereFillCounter = 0
            '###########################################################
            'remove depolarazing objects
            Dim bmp5 As Bitmap = SphereFR.overlay
            ' Lock the whole bitmap
            Dim rect5 As New Rectangle(0, 0, bmp5.Width, bmp5.Height)
            ' Get the bitmap data:
            Dim bmpData5 = bmp5.LockBits(rect5, Drawing.Imaging.ImageLockMode.WriteOnly, bmp5.PixelFormat)
            ' Get a pointer to the first scan line:
            Dim scan05 As IntPtr = bmpData5.Scan0
            ' The absolute stride times the height gives the buffer size; e.g. a 100x50 bitmap
            ' with stride 400 gives 20000 bytes.
            Dim stride05 As Integer = bmpData5.Stride
            ' Create a byte array
            Dim size05 = Math.Abs(stride05)
            Dim arraysize05 = size05 * bmp5.Height
            Dim byteArray5 As Byte() = New Byte(arraysize05 - 1) {}
            ' Copy the RGB color values into the array.
            Marshal.Copy(scan05, byteArray5, 0, arraysize05)

            ' Each pixel is treated as four bytes with alpha last, so zeroing bytes 3, 7, 11 and
            ' so on makes the whole overlay transparent while keeping its colours.
            Dim arraydivfour05 = arraysize05 / 4 - 1
            For eraser As Integer = 0 To arraydivfour05
                byteArray5(eraser * 4 + 3) = 0
            Next

            Marshal.Copy(byteArray5, 0, scan05, byteArray5.Length)
            ' Copy the modified data back to the bitmap:
            bmp5.UnlockBits(bmpData5)

            SphereFR.overlay = bmp5

            '###################################################################
            If WP.SphereFile = True Then
                ' SphereLoadFile tells the next non-clear pass to replot the memory data; the
                ' loading label stays visible until that replot ends.
                SphereLoadFile = True
                SphereFR.LabelLoading.Text = "Loading..."
                SphereFR.LabelLoading.Visible = True
            Else
                SphereFR.LabelLoading.Visible = False
            End If

        Else


            ' Live bars update only for a device source connected by any of the four links, and
            ' only while unpaused with live mode on.
            If WP.SphereFile = False And (WP.DevPM.IsConnectedByUSB2 Or WP.DevPM.IsConnectedByUSB3 Or WP.DevPM.IsConnectedByTCP Or WP.DevPM.IsConnectedByUDP) Then
                If SphereFR.IsPaused = False Then
                    If WP.SphereLive Then
                        UpdateBarsFr()
                    End If
                End If
            Else
                If SphereLoadFile = True And System_Filename.Length > 0 Then
                    'Setup for plotting sphere
                End If
            End If


            ' Locked ReadWrite so existing points survive. All plotting below edits ByteArray, and
            ' nothing reaches the bitmap until the copy back.
            Dim bmp2 As Bitmap = SphereFR.output
            ' Lock the whole bitmap
            Dim rect2 As New Rectangle(0, 0, bmp2.Width, bmp2.Height)
            ' Get the bitmap data:
            Dim bmpData2 = bmp2.LockBits(rect2, Drawing.Imaging.ImageLockMode.ReadWrite, bmp2.PixelFormat)
            ' Get a pointer to the first scan line:
            Dim scan02 As IntPtr = bmpData2.Scan0
            Dim stride02 As Integer = bmpData2.Stride
            ' Create a byte array
            Dim size02 = Math.Abs(stride02)
            Dim arraysize02 = size02 * bmp2.Height
            ' Pixel offsets below are computed as 4*(y*Width+x), so rows are addressed as exactly
            ' Width*4 bytes of four-byte pixels.
            ByteArray = New Byte(arraysize02 - 1) {}
            ' Copy the RGB color values into the array.
            Marshal.Copy(scan02, ByteArray, 0, arraysize02)


            ' The format gives width 6 with three decimals, e.g. 0.1234 becomes " 0.123".
            SphereFR.Label1.Text = String.Format("{0,6:#0.000}", PoincObjectSizeRad)


            If SphereLoadFile = True And System_Filename.Length > 0 Then


                ' The flag is cleared before plotting so the file is replotted only once per load.
                SphereLoadFile = False
                For i = 0 To WP.CurrentMemoryParameters.DataMaxIndex - 1

                    Dim TempVector As New DenseVector(3)
                    Dim Norm As Double
                    Dim PoincPoint As Point
                    ' Raw 16-bit samples map to about -1..+1 with the sign inverted: 0 gives +1,
                    ' 32768 gives 0 and 65535 gives -32767/32768.
                    TempVector(0) = -(WP.CurrentMemoryParameters.Data3(i) - 2 ^ 15) / 2 ^ 15
                    TempVector(1) = -(WP.CurrentMemoryParameters.Data2(i) - 2 ^ 15) / 2 ^ 15
                    TempVector(2) = -(WP.CurrentMemoryParameters.Data4(i) - 2 ^ 15) / 2 ^ 15

                    Dim TempVectorRot As New DenseVector(3)
                    ' WP.Gmat applies the current view rotation, and negating component 1 matches
                    ' the screen orientation used for X.
                    TempVectorRot = WP.Gmat * TempVector
                    TempVectorRot(1) = -TempVectorRot(1)


                    ' Norm is the squared in-plane radius, and points at or beyond 1 are divided
                    ' by it rather than by its root. For example, (0.9, 0.6) has Norm 1.17 and
                    ' becomes (0.769, 0.513), with radius about 0.92, inside the disc.
                    Norm = TempVectorRot(1) ^ 2 + TempVectorRot(0) ^ 2
                    If Norm >= 1 Then
                        TempVectorRot(0) = TempVectorRot(0) / Norm
                        TempVectorRot(1) = TempVectorRot(1) / Norm
                    End If

                    ' Component 1 drives X and component 0 drives Y, each scaled by SphereRadius
                    ' about (osx, osy) and clamped into the bitmap. With radius 300, osx 320 and a
                    ' value of 0.5, X is 470.
                    PoincPoint.X = CInt(Math.Max(0, Math.Min(CSng(TempVectorRot(1)) * WP.SphereRadius + SphereFR.osx, CSng(SphereFR.output.Width - 1))))
                    PoincPoint.Y = CInt(Math.Max(0, Math.Min(CSng(TempVectorRot(0)) * WP.SphereRadius + SphereFR.osy, CSng(SphereFR.output.Height - 1))))

                    ' The byte offset is clamped so the three colour writes stay inside the
                    ' buffer.
                    Dim index01 As Integer = Math.Min(Math.Max(0, PoincPoint.Y * 4 * SphereFR.output.Width + PoincPoint.X * 4), ByteArray.Length - 4)

                    ' Bytes are in B,G,R order. Points with component 2 <= 0 are painted red
                    ' unconditionally. Other points are painted blue unless the pixel is already
                    ' pure red (B=0, R=255), so red wins where both hemispheres land.
                    If TempVectorRot(2) <= 0 Then 'left hemisphere
                        ByteArray(index01 + 0) = 0
                        ByteArray(index01 + 1) = 0
                        ByteArray(index01 + 2) = 255
                    Else 'right hemisphere


                        If ByteArray(index01 + 2) < 255 Or ByteArray(index01 + 0) > 0 Then
                            ByteArray(index01 + 0) = 255
                            ByteArray(index01 + 1) = 0
                            ByteArray(index01 + 2) = 0
                        End If
                    End If


                Next
                SphereFR.LabelLoading.Visible = False
            End If


            'Sphere Update
            If SphereFR.IsPaused = False And WP.SphereFile = False And WP.UpdatedBlocks > 0 Then
                'Call the sphere data aggregation and display from here.

                For k = 0 To 4
                    ' The live image is a 5x5 grid of 128x128-pixel blocks. Block (k, j) has bit
                    ' 5k+j in WP.UpdatedBlocks, so only flagged blocks are copied.
                    For j = 0 To 4
                        Dim bitnumber As Byte
                        bitnumber = 5 * k + j
                        ' For example, k=1 and j=2 give bit 7, mask 128.
                        If CInt(CType(2 ^ bitnumber, Integer) And WP.UpdatedBlocks) > 0 Then
                            For i = 0 To 127
                                Dim Cluster2 As Integer
                                Dim xy As Integer
                                Dim Cluster As Integer
                                Dim x As Integer

                                Dim value As Byte
                                Dim value2 As Byte
                                ' The grid spans 640 pixels centred on (osx, osy): row =
                                ' 128k+i+1-320+osy and column = 128j-320+osx. With osy=320, k=0
                                ' and i=0 give row 1.
                                xy = 128 * k + i + 1 - 320 + SphereFR.osy

                                ' Each block row uses 32 bytes: 16 byte pairs, each covering 8
                                ' pixels, with the first byte as the red plane and the second as
                                ' the blue plane.
                                Cluster = 32 * i
                                Cluster2 = 128 * j - 320 + SphereFR.osx
                                For x = 0 To 15
                                    value = WP.SphereData(bitnumber)(Cluster)
                                    value2 = WP.SphereData(bitnumber)(Cluster + 1)

                                    ' The clamp to Length-32 keeps the eight 4-byte pixels written
                                    ' from this offset inside the buffer.
                                    Dim index05 As Integer = Math.Min(Math.Max(0, xy * SphereFR.output.Width * 4 + Cluster2 * 4), ByteArray.Length - 32)
                                    For y = 0 To 7 'increments in y-direction
                                        ' Bit 0 is the leftmost pixel. Red wins when both planes
                                        ' are set, and a pixel with neither bit set keeps its
                                        ' previous colour, so points accumulate.
                                        If (value And 1) > 0 Then
                                            ByteArray(index05 + 0) = 0
                                            ByteArray(index05 + 1) = 0
                                            ByteArray(index05 + 2) = 255

                                        ElseIf (value2 And 1) > 0 Then
                                            ByteArray(index05 + 0) = 255
                                            ByteArray(index05 + 1) = 0
                                            ByteArray(index05 + 2) = 0

                                        End If
                                        ' The bytes shift to expose the next pixel's bits while
                                        ' the offset advances one pixel.
                                        value = value >> 1
                                        value2 = value2 >> 1
                                        index05 = index05 + 4
                                    Next
                                    ' Moves to the next byte pair and 8 pixels to the right.
                                    Cluster = Cluster + 2
                                    Cluster2 = Cluster2 + 8

                                Next

                            Next
                        End If
                    Next
                Next
                DebugForm.DebugLabel2.Text = CStr(WP.UpdatedBlocks)
                ' Resetting the mask means a block is copied again only when it is flagged anew.
                WP.UpdatedBlocks = 0
            End If

            ' Writes the edited pixels back before unlocking, so the plotting becomes visible.
            Marshal.Copy(ByteArray, 0, scan02, ByteArray.Length)
            ' Copy the modified data back to the bitmap:
            SphereFR.output.UnlockBits(bmpData2)

            ' The object is measured from the freshly plotted pixels whenever PER mode is on or a
            ' recentre is pending.
            If SphereFR.CheckBoxPER.Checked = True Or SphereFR.ToCenter = 1 Then 'Automatically adapt the zoom to the width of the PER object
                MeasObjectSize(ByteArray, SphereFR.output.Width, SphereFR.output.Height)
                If SphereFR.ToCenter > 0 Then
                    ' The pending request is cleared so the view recentres once, at the midpoint
                    ' of StartStokes and StopStokes scaled to unit length.
                    SphereFR.ToCenter = 0
                    Dim DispStokes(2) As Single
                    Dim DispStokesNorm As Single
                    Dim DispRotLength As Single
                    Dim DispRotAngle As Single
                    Dim DispRotDpp As Single
                    DispStokes(0) = (StartStokes(0) + StopStokes(0)) / 2
                    DispStokes(1) = (StartStokes(1) + StopStokes(1)) / 2
                    DispStokes(2) = (StartStokes(2) + StopStokes(2)) / 2
                    DispStokesNorm = CSng(Math.Sqrt(DispStokes(0) ^ 2 + DispStokes(1) ^ 2 + DispStokes(2) ^ 2))
                    DispStokes(0) = DispStokes(0) / DispStokesNorm
                    DispStokes(1) = DispStokes(1) / DispStokesNorm
                    DispStokes(2) = DispStokes(2) / DispStokesNorm

                    ' The chord from the midpoint to (0,0,1) gives the central angle
                    ' 2*asin(chord/2). For midpoint (1,0,0), the chord is 1.414 and the angle is
                    ' pi/2.
                    DispRotLength = CSng(Math.Sqrt(DispStokes(0) ^ 2 + DispStokes(1) ^ 2 + (1 - DispStokes(2)) ^ 2))
                    DispRotAngle = CSng(2 * Math.Asin(DispRotLength / 2))
                    ' The in-plane direction is normalised, with a length of 0 replaced by 1 to
                    ' avoid dividing by zero when the midpoint lies on the axis.
                    DispRotDpp = CSng(Math.Sqrt(DispStokes(0) ^ 2 + DispStokes(1) ^ 2))
                    If DispRotDpp = 0 Then
                        DispRotDpp = 1
                    End If
                    DispStokes(0) = DispStokes(0) / DispRotDpp
                    DispStokes(1) = DispStokes(1) / DispRotDpp

                    ' The rotation axis (-s1, s0) is perpendicular to the midpoint's in-plane
                    ' direction.
                    SphereFR.RotToCenter(-DispStokes(1), DispStokes(0), DispRotAngle)
                End If
            End If

            If SphereFR.CheckBoxPER.Checked = True Then
                Dim PoincObjectSizeDeg As Single
                Dim PoincObjectSizeDegLog10dB As Single

                PoincObjectSizeDeg = PoincObjectSizeRad * CSng(180 / Math.PI)
                PoincObjectSizeDegLog10dB = CSng(10 * Math.Log10(Math.Tan(0.5 * Math.Asin(PoincObjectSizeRad / 2)) ^ 2))

                Dim Line2End As Point = PoincObjectEnd
                Dim Line2Start As Point = PoincObjectStart

                Dim bmp As Bitmap = SphereFR.overlay
                ' Lock the whole bitmap
                Dim rect As New Rectangle(0, 0, bmp.Width, bmp.Height)
                ' Get the bitmap data:
                Dim bmpData1 = bmp.LockBits(rect, Drawing.Imaging.ImageLockMode.WriteOnly, bmp.PixelFormat)
                ' Get a pointer to the first scan line:
                Dim scan01 As IntPtr = bmpData1.Scan0
                Dim stride01 As Integer = bmpData1.Stride
                ' Create a byte array
                Dim size01 = Math.Abs(stride01)
                Dim arraysize01 = size01 * bmp.Height
                ByteArrayLine = New Byte(arraysize01 - 1) {}
                ' Copy the RGB color values into the array.
                Marshal.Copy(scan01, ByteArrayLine, 0, arraysize01)
                ' The line walks the dominant axis one pixel per step and rounds the other
                ' coordinate with Math.Round (ties to even). From (10,10) to (14,12) it visits
                ' (11,10), (12,11), (13,12) and (14,12).
                Dim DeltaX As Integer
                Dim DeltaY As Integer
                DeltaX = Line2End.X - Line2Start.X
                DeltaY = Line2End.Y - Line2Start.Y
                Dim Linedone As Boolean
                Dim xLine As Integer
                Dim yLine As Integer
                Dim index1 As Integer
                Dim index2 As Integer
                Dim index3 As Integer

                xLine = Line2Start.X
                yLine = Line2Start.Y
                Linedone = False
                'make array all Transparent


                Dim arraydivfour = arraysize01 / 4 - 1
                ' The overlay is fully cleared in PER mode even when no line is drawn.
                For eraser As Integer = 0 To arraydivfour
                    ByteArrayLine(eraser * 4 + 3) = 0
                Next

                '###################################################################

                If SphereFR.CheckBoxPER.Checked = True And PoincObjectSizeRad > 0.05 Then

                    ' Lines are drawn only when the object exceeds 0.05 rad. Both deltas must be
                    ' non-zero, so a purely horizontal or vertical segment draws nothing.
                    While Linedone = False And DeltaX <> 0 And DeltaY <> 0
                        If Math.Abs(DeltaX) > Math.Abs(DeltaY) Then


                            ' Each step moves first and then paints, so the start pixel is skipped
                            ' and the end pixel is painted in the final pass.
                            If (xLine = Line2End.X) Then
                                Linedone = True
                            Else
                                xLine = xLine + Math.Sign(DeltaX)
                                yLine = CInt(Line2Start.Y + Math.Round((xLine - Line2Start.X) * DeltaY / DeltaX))
                            End If

                            ' The neighbours above and below are painted too, giving a line three
                            ' pixels thick on x-major lines.
                            index1 = 4 * (yLine * bmp.Width + xLine)
                            index2 = 4 * ((yLine + 1) * bmp.Width + xLine)
                            index3 = 4 * ((yLine - 1) * bmp.Width + xLine)
                        Else


                            If (yLine = Line2End.Y) Then
                                Linedone = True
                            Else
                                yLine = yLine + Math.Sign(DeltaY)
                                xLine = CInt(Line2Start.X + Math.Round((yLine - Line2Start.Y) * DeltaX / DeltaY))
                            End If
                            ' For y-major lines the left and right neighbours give the same
                            ' thickness.
                            index1 = 4 * (yLine * bmp.Width + xLine)
                            index2 = 4 * (yLine * bmp.Width + xLine + 1)
                            index3 = 4 * (yLine * bmp.Width + xLine - 1)
                        End If
                        ' Opaque mid-grey (100,100,100) with alpha 255.
                        ByteArrayLine(index1) = 100
                        ByteArrayLine(index1 + 1) = 100
                        ByteArrayLine(index1 + 2) = 100
                        ByteArrayLine(index1 + 3) = 255

                        ByteArrayLine(index2) = 100
                        ByteArrayLine(index2 + 1) = 100
                        ByteArrayLine(index2 + 2) = 100
                        ByteArrayLine(index2 + 3) = 255

                        ByteArrayLine(index3) = 100
                        ByteArrayLine(index3 + 1) = 100
                        ByteArrayLine(index3 + 2) = 100
                        ByteArrayLine(index3 + 3) = 255

                    End While


                End If

                Marshal.Copy(ByteArrayLine, 0, scan01, ByteArrayLine.Length)
                ' Copy the modified data back to the bitmap:
                bmp.UnlockBits(bmpData1)
                SphereFR.overlay = bmp
            ElseIf SphereFR.IsPaused = False And WP.Interrupt = 0 And WP.SphereLive And SphereFR.CheckBoxMarkCurrentSOP.Checked = True Then

                ' Marks the current state only when unpaused, live, with WP.Interrupt at zero and
                ' the checkbox set.
                Dim bmp01 As Bitmap = SphereFR.overlay


                Dim Stokes0 As New DenseVector(3)


                ' The same 16-bit scaling without inversion: 0 gives -1 and 32768 gives 0.
                Stokes0(0) = (WP.Stokes(0) - 2 ^ 15) / 2 ^ 15
                Stokes0(1) = (WP.Stokes(1) - 2 ^ 15) / 2 ^ 15
                Stokes0(2) = (WP.Stokes(2) - 2 ^ 15) / 2 ^ 15

                Dim DummyChangeStokes As Single
                ' Components 0 and 1 are swapped before rotation and component 0 is negated after
                ' it, the same mapping DrawText uses.
                DummyChangeStokes = Stokes0(1)
                Stokes0(1) = Stokes0(0)
                Stokes0(0) = DummyChangeStokes

                Dim RotStokes0 As New DenseVector(3)
                RotStokes0 = WP.Gmat * Stokes0
                RotStokes0(0) = -RotStokes0(0)

                Dim NormRotStokes0 As Double

                ' The same squared-radius pull-in and clamped projection used for file points.
                NormRotStokes0 = RotStokes0(1) ^ 2 + RotStokes0(0) ^ 2
                If NormRotStokes0 >= 1 Then
                    RotStokes0(0) = CSng(RotStokes0(0) / NormRotStokes0)
                    RotStokes0(1) = CSng(RotStokes0(1) / NormRotStokes0)
                End If
                Dim TempPoint03 As New Point
                TempPoint03.X = CInt(Math.Max(0, Math.Min(CSng(RotStokes0(1)) * WP.SphereRadius + SphereFR.osx, CSng(SphereFR.output.Width - 1))))
                TempPoint03.Y = CInt(Math.Max(0, Math.Min(CSng(RotStokes0(0)) * WP.SphereRadius + SphereFR.osy, CSng(SphereFR.output.Height - 1))))


                Dim rect_3 As New Rectangle(0, 0, bmp01.Width, bmp01.Height)
                ' Get the bitmap data:
                Dim bmpData4 = bmp01.LockBits(rect_3, Drawing.Imaging.ImageLockMode.WriteOnly, bmp01.PixelFormat)
                ' Get a pointer to the first scan line:
                Dim scan0_3 As IntPtr = bmpData4.Scan0
                Dim stride03 As Integer = bmpData4.Stride
                ' Create a byte array
                Dim size03 = Math.Abs(stride03)
                Dim arraysize03 = size03 * bmp01.Height
                Dim ByteArrayLine03 As Byte() = New Byte(arraysize03 - 1) {}
                ' Copy the RGB color values into the array.
                Marshal.Copy(scan0_3, ByteArrayLine03, 0, arraysize03)

                'make array all Transparent

                Dim arraydivfour03 = arraysize03 / 4 - 1
                For eraser As Integer = 0 To arraydivfour03
                    ByteArrayLine03(eraser * 4 + 3) = 0
                Next

                ' Moving the corner by 5 centres an 11x11 square outline on the point. Both loops
                ' paint 3-pixel-thick edges, at offsets -1..1 and 9..11 from that corner.
                TempPoint03.X = TempPoint03.X - 5 '-5 to center line
                TempPoint03.Y = TempPoint03.Y - 5
                Dim index04 As Integer
                For eraser02 = -1 To 1
                    For eraser03 As Integer = 0 To 10
                        ' Offsets use the output bitmap's width and buffer length, so the overlay
                        ' is addressed with the output bitmap's geometry.
                        index04 = Math.Min(Math.Max(0, (TempPoint03.Y + eraser02) * 4 * SphereFR.output.Width + (TempPoint03.X + eraser03) * 4), ByteArray.Length - 4)
                        ByteArrayLine03 = bytearray_plotyellow(ByteArrayLine03, index04)
                        index04 = Math.Min(Math.Max(0, (TempPoint03.Y + eraser02 + 10) * 4 * SphereFR.output.Width + (TempPoint03.X + eraser03) * 4), ByteArray.Length - 4)
                        ByteArrayLine03 = bytearray_plotyellow(ByteArrayLine03, index04)
                    Next
                Next


                For eraser03 = -1 To 1
                    For eraser02 = 0 To 10
                        index04 = Math.Min(Math.Max(0, (TempPoint03.Y + eraser02) * 4 * SphereFR.output.Width + (TempPoint03.X + eraser03) * 4), ByteArray.Length - 4)
                        ByteArrayLine03 = bytearray_plotyellow(ByteArrayLine03, index04)
                        index04 = Math.Min(Math.Max(0, (TempPoint03.Y + eraser02) * 4 * SphereFR.output.Width + (TempPoint03.X + eraser03 + 10) * 4), ByteArray.Length - 4)
                        ByteArrayLine03 = bytearray_plotyellow(ByteArrayLine03, index04)
                    Next
                Next
                Marshal.Copy(ByteArrayLine03, 0, scan0_3, ByteArrayLine03.Length)
                bmp01.UnlockBits(bmpData4)
                SphereFR.overlay = bmp01


            Else
                ' With neither PER nor a current-state marker active, the overlay is just made
                ' transparent.
                Dim bmp04 As Bitmap = SphereFR.overlay
                Dim rect4 As New Rectangle(0, 0, bmp04.Width, bmp04.Height)
                ' Get the bitmap data:
                Dim bmpData04 = bmp04.LockBits(rect4, Drawing.Imaging.ImageLockMode.WriteOnly, bmp04.PixelFormat)
                ' Get a pointer to the first scan line:
                Dim scan04 As IntPtr = bmpData04.Scan0
                Dim stride04 As Integer = bmpData04.Stride
                ' Create a byte array
                Dim size04 = Math.Abs(stride04)
                Dim arraysize04 = size04 * bmp04.Height
                Dim byteArray4 As Byte() = New Byte(arraysize04 - 1) {}
                ' Copy the RGB color values into the array.
                Marshal.Copy(scan04, byteArray4, 0, arraysize04)

                Dim arraydivfour04 = arraysize04 / 4 - 1
                For eraser As Integer = 0 To arraydivfour04
                    byteArray4(eraser * 4 + 3) = 0
                Next

                Marshal.Copy(byteArray4, 0, scan04, byteArray4.Length)
                ' Copy the modified data back to the bitmap:
                bmp04.UnlockBits(bmpData04)
                SphereFR.overlay = bmp04
            End If 'PERCheck
        End If

        ' Called on every pass that reaches this point, including the clear pass.
        SphereFR.DisplayUpdate()

    End Sub

    ''' <summary>
    ''' Projects a Stokes vector with the swap, rotation, negation and pull-in used for the
    ''' current-state marker, then draws Text with its top-left corner at that point. The swap
    ''' writes into the caller's vector, since DenseVector is a reference type.
    ''' </summary>
    Private Sub DrawText(ByRef inputoverlay As Bitmap, Stokes As DenseVector, Text As String)


        Dim HotfixChangeStokes As Single
        HotfixChangeStokes = Stokes(1)
        Stokes(1) = Stokes(0)
        Stokes(0) = HotfixChangeStokes


        Dim RotStokes As New DenseVector(3)
        RotStokes = WP.Gmat * Stokes
        RotStokes(0) = -RotStokes(0)

        Dim NormRotStokes As Double

        NormRotStokes = RotStokes(1) ^ 2 + RotStokes(0) ^ 2
        If NormRotStokes >= 1 Then
            RotStokes(0) = CSng(RotStokes(0) / NormRotStokes)
            RotStokes(1) = CSng(RotStokes(1) / NormRotStokes)
        End If

        Dim TempPointNew As Point

        TempPointNew.X = CInt(Math.Max(0, Math.Min(CSng(RotStokes(1)) * WP.SphereRadius + SphereFR.osx, CSng(SphereFR.output.Width - 1))))
        TempPointNew.Y = CInt(Math.Max(0, Math.Min(CSng(RotStokes(0)) * WP.SphereRadius + SphereFR.osy, CSng(SphereFR.output.Height - 1))))

        Dim g As Graphics = Graphics.FromImage(inputoverlay)

        g.SmoothingMode = Drawing2D.SmoothingMode.HighQuality
        g.TextRenderingHint = Drawing.Text.TextRenderingHint.ClearTypeGridFit
        g.CompositingQuality = Drawing2D.CompositingQuality.HighQuality

        Dim drawFont As New Font("Arial", 10)
        Dim drawBrush As New SolidBrush(Color.Black)
        ' Text is black for points with a non-negative component 2 and light grey otherwise.
        If RotStokes(2) < 0 Then
            drawBrush.Color = Color.LightGray
        End If

        g.DrawString(Text, drawFont, drawBrush, TempPointNew.X, TempPointNew.Y)
        ' The brush, font and Graphics are disposed on each call.
        drawBrush.Dispose()
        drawFont.Dispose()
        g.Dispose()
    End Sub

    ''' <summary>
    ''' Writes one opaque pixel with B=0, G=220, R=220 at index and returns the same array instance.
    ''' It performs no bounds check, so callers clamp index first.
    ''' </summary>
    Private Function bytearray_plotyellow(bytearray As Byte(), index As Integer) As Byte()
        bytearray(index) = 0
        bytearray(index + 1) = 220
        bytearray(index + 2) = 220
        bytearray(index + 3) = 255
        Return bytearray
    End Function


End Class
