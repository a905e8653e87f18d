' Turns measured polarization data into display text, bar values and warning labels on the sphere
' form and the main form. MeasObjectSize scans a rendered sphere bitmap for pixels of one marker
' colour and projects the extreme pixels onto a unit sphere. It stores the widest angular span in
' PoincObjectSizeRad, which UpdateNormalizationLabel later turns into a PER figure. UpdateBarsFile
' and UpdateBarsFr fill the same labels and bar plot, one from stored memory data and one from
' live WP values; both treat Stokes words as offset binary with 32768 as zero. The remaining
' methods format frequency limits, trigger rate, sampling rate and block size from WP settings.
Imports System.Security
Imports System.Net.Mime.MediaTypeNames
Imports System.Threading.Thread
Imports System.Reflection.Emit
Imports System.Math
Imports System.Drawing.Drawing2D
Imports System.Windows.Forms.DataVisualization.Charting
Imports System.Drawing.Imaging
Imports System.Drawing
Imports System.Net.WebRequestMethods
Imports System.Data.Common
Imports System.Web
Imports System.Numerics
Imports MathNet.Numerics.LinearAlgebra.Complex.Solvers
Imports MathNet.Numerics
Imports FTD2XX_NET
Imports System.Runtime.Intrinsics
Imports MathNet.Numerics.Statistics
Imports System.Windows.Forms.VisualStyles.VisualStyleElement
Imports MathNet.Numerics.LinearAlgebra.Factorization
Imports MathNet.Numerics.Providers.LinearAlgebra.Mkl
Imports MathNet.Numerics.LinearAlgebra
Imports System.Runtime.InteropServices.Marshal
Imports System.Runtime.CompilerServices
Imports System.Security.Cryptography
Imports System.Numerics.Matrix4x4
Imports FTD3XXWU_NET.FTD3XX

Partial Public Class Form1
    Inherits System.Windows.Forms.Form


    ''' <summary>
    ''' Expects 4 bytes per pixel and a row stride of exactly 4*xsize bytes. The results go to form
    ''' fields: PoincObjectStart/End get the chosen endpoint pixels, StartStokes/StopStokes get
    ''' their unit-sphere vectors, and PoincObjectSizeRad gets the angle in radians between them.
    ''' </summary>
    Private Sub MeasObjectSize(rgbValues As Byte(), xsize As Integer, ysize As Integer) 'Größe des vermessenen Polarisationszustandes bestimmen
        Dim PoincObject_Left As Point
        Dim PoincObject_Right As Point
        Dim PoincObject_Top As Point
        Dim PoincObject_Bottom As Point
        Dim PoincObject_Diag1 As Point
        Dim PoincObject_Diag2 As Point
        Dim PoincObject_Diag3 As Point
        Dim PoincObject_Diag4 As Point
        Dim PoincResolvedBig1 As Boolean = False
        Dim PoincResolvedBig2 As Boolean = False
        Dim pos As Integer
        Dim Disturbed As Integer
        Dim ovr As Single

        ' Every candidate point starts at the sphere centre pixel, so a search that finds nothing
        ' leaves the centre, which later projects to (0, 0, ±1).
        PoincObject_Left.X = SphereFR.osx
        PoincObject_Left.Y = SphereFR.osy
        PoincObject_Right.X = SphereFR.osx
        PoincObject_Right.Y = SphereFR.osy
        PoincObject_Top.X = SphereFR.osx
        PoincObject_Top.Y = SphereFR.osy
        PoincObject_Bottom.X = SphereFR.osx
        PoincObject_Bottom.Y = SphereFR.osy
        PoincObject_Diag1.X = SphereFR.osx
        PoincObject_Diag1.Y = SphereFR.osy
        PoincObject_Diag2.X = SphereFR.osx
        PoincObject_Diag2.Y = SphereFR.osy
        PoincObject_Diag3.X = SphereFR.osx
        PoincObject_Diag3.Y = SphereFR.osy
        PoincObject_Diag4.X = SphereFR.osx
        PoincObject_Diag4.Y = SphereFR.osy

        ' Column scans start at Disturbed+1, so the leftmost xsize-ysize+1 columns are never
        ' examined; for a 600x500 buffer the scans begin at column 101.
        Disturbed = xsize - ysize

        'ist die Verteilung halbkugelförmig: nach oben und unten suchen ....
        For ovr = 1 To -1 Step -2
            'Kleine Halbachsen
            'links nach rechts, oben nach unten
            Dim r As Byte
            Dim g As Byte
            Dim b As Byte
            ' There are two passes. With ovr = 1 the code looks for the byte triple (0,0,255), and
            ' with ovr = -1 it looks for (255,0,0). The ovr value of the pass that ends the loop
            ' becomes the sign of every z coordinate below. The found flags are not reset between
            ' passes, so a hit from the first pass stays counted in the second.
            If ovr = 1 Then
                r = 0
                g = 0
                b = 255
            Else
                r = 255
                g = 0
                b = 0
            End If
            ' The leftmost match is the first hit in a column-by-column scan, with each column
            ' scanned from the top.
            For x As Integer = Disturbed + 1 To xsize - 1
                For y As Integer = 0 To ysize - 1
                    ' The byte offset is row-major, so for xsize 600 the pixel (10, 2) gives
                    ' 4*(1200+10) = 4840. Bytes pos..pos+2 are compared and the fourth byte is
                    ' ignored.
                    pos = 4 * (xsize * y + x)
                    If rgbValues(pos + 0) = r And rgbValues(pos + 1) = g And rgbValues(pos + 2) = b Then '204?
                        PoincObject_Left.X = x
                        PoincObject_Left.Y = y
                        PoincResolvedBig1 = True
                        GoTo foundstart
                    End If
                Next y
            Next x
foundstart:
            'rechts nach links, oben nach unten
            For x As Integer = xsize - 1 To Disturbed + 1 Step -1
                For y As Integer = 0 To ysize - 1
                    pos = 4 * (xsize * y + x)
                    If rgbValues(pos + 0) = r And rgbValues(pos + 1) = g And rgbValues(pos + 2) = b Then '204?
                        PoincObject_Right.X = x
                        PoincObject_Right.Y = y
                        PoincResolvedBig2 = True
                        GoTo foundstop
                    End If
                Next y
            Next x
foundstop:
            'oben nach unten, links nach rechts
            For y As Integer = 0 To ysize - 1
                For x As Integer = Disturbed + 1 To xsize - 1
                    pos = 4 * (xsize * y + x)
                    If rgbValues(pos + 0) = r And rgbValues(pos + 1) = g And rgbValues(pos + 2) = b Then '204?
                        PoincObject_Top.X = x
                        PoincObject_Top.Y = y
                        GoTo foundoterlinks
                    End If
                Next x
            Next y
foundoterlinks:
            'unten nach oben, links nach rechts
            For y As Integer = ysize - 1 To 0 Step -1
                For x As Integer = Disturbed + 1 To xsize - 1
                    pos = 4 * (xsize * y + x)
                    If rgbValues(pos + 0) = r And rgbValues(pos + 1) = g And rgbValues(pos + 2) = b Then '204?
                        PoincObject_Bottom.X = x
                        PoincObject_Bottom.Y = y
                        GoTo foundunterrechts
                    End If
                Next x
            Next y
foundunterrechts:
            'links nach rechs, unten nach oben
            'Diagonalen: Quadrant IV
            For x As Integer = PoincObject_Left.X To PoincObject_Top.X Step 1
                For xn As Integer = 0 To PoincObject_Left.Y - PoincObject_Top.Y Step 1
                    pos = 4 * (xsize * (PoincObject_Top.Y + xn) + (x - xn))
                    If rgbValues(pos + 0) = r And rgbValues(pos + 1) = g And rgbValues(pos + 2) = b Then '204?
                        PoincObject_Diag1.X = x - xn
                        PoincObject_Diag1.Y = PoincObject_Top.Y + xn
                        GoTo foundpunt1
                    End If
                    If x - xn = PoincObject_Left.X Then Exit For
                Next xn
            Next x
foundpunt1:
            'rechts nach links, unten nach oben
            'Diagonalen; Quadrant III
            For x As Integer = PoincObject_Right.X To PoincObject_Bottom.X Step -1
                ' The bottommost point has the largest Y, so Right.Y - Bottom.Y is zero or
                ' negative and xn counts down from 0. The pixel (x-xn, Bottom.Y+xn) therefore
                ' moves up and to the right from the bottom row until it reaches column Right.X.
                For xn As Integer = 0 To PoincObject_Right.Y - PoincObject_Bottom.Y Step -1
                    pos = 4 * (xsize * (PoincObject_Bottom.Y + xn) + (x - xn))
                    If rgbValues(pos + 0) = r And rgbValues(pos + 1) = g And rgbValues(pos + 2) = b Then '204?
                        PoincObject_Diag2.X = x - xn
                        PoincObject_Diag2.Y = PoincObject_Bottom.Y + xn
                        GoTo foundpunt2
                    End If
                    If x - xn = PoincObject_Right.X Then Exit For
                Next xn
            Next x
foundpunt2:
            'links nach rechs, oben nach unten
            'Diagonalen: Quadrant II
            For x As Integer = PoincObject_Left.X To PoincObject_Bottom.X Step 1
                For xn As Integer = 0 To PoincObject_Bottom.Y - PoincObject_Left.Y Step 1
                    pos = 4 * (xsize * (PoincObject_Bottom.Y - xn) + (x - xn))
                    If rgbValues(pos + 0) = r And rgbValues(pos + 1) = g And rgbValues(pos + 2) = b Then '204?
                        PoincObject_Diag3.X = x - xn
                        PoincObject_Diag3.Y = PoincObject_Bottom.Y - xn
                        GoTo foundpunt3
                    End If
                    If x - xn = PoincObject_Left.X Then Exit For
                Next xn
            Next x
foundpunt3:
            'rechts nach links, oben nach unten
            'Diagonalen: Quadrant 1
            For x As Integer = PoincObject_Right.X To PoincObject_Top.X Step -1
                For xn As Integer = 0 To PoincObject_Right.Y - PoincObject_Top.Y Step 1
                    pos = 4 * (xsize * (PoincObject_Top.Y + xn) + (x - xn))
                    If rgbValues(pos + 0) = r And rgbValues(pos + 1) = g And rgbValues(pos + 2) = b Then '204?
                        PoincObject_Diag4.X = x - xn
                        PoincObject_Diag4.Y = PoincObject_Top.Y + xn
                        GoTo foundallpunts
                    End If
                    If x - xn = PoincObject_Top.X Then Exit For
                Next xn
            Next x
foundallpunts:
            ' If the first pass resolves, the loop ends with ovr = 1. Otherwise the red pass runs.
            ' If that also fails, ovr runs past -1, but the flags stay False and ovr is not read
            ' afterwards.
            If PoincResolvedBig1 = True And PoincResolvedBig2 = True Then Exit For
        Next ovr

        Dim sphrad As Single = 0.0F
        If PoincResolvedBig1 = True And PoincResolvedBig2 = True Then
            Dim bigaxis1 As Integer = CType(Sqrt(((PoincObject_Left.X - PoincObject_Right.X) ^ 2 + (PoincObject_Left.Y - PoincObject_Right.Y) ^ 2)), Integer)
            Dim bigaxis2 As Integer = CType(Sqrt(((PoincObject_Top.X - PoincObject_Bottom.X) ^ 2 + (PoincObject_Top.Y - PoincObject_Bottom.Y) ^ 2)), Integer)
            Dim sa1 As Single() = {0.0F, 0.0F, 0.0F}
            Dim sa2 As Single() = {0.0F, 0.0F, 0.0F}
            ' Each pixel is mapped to a unit vector. The x and y offsets from the centre are
            ' divided by WP.SphereRadius and clamped to [-1,1], and z = ovr*sqrt(1-x²-y²) is
            ' floored at 0 inside the root so pixels outside the disc land on the rim. For
            ' example, with radius 100 the pixel offset (60,0) gives (0.6, 0, ±0.8).
            sa1(0) = Min(1, Max(-1, (PoincObject_Left.X - SphereFR.osx) / WP.SphereRadius))
            sa1(1) = Min(1, Max(-1, (PoincObject_Left.Y - SphereFR.osy) / WP.SphereRadius))
            sa1(2) = (ovr * Sqrt(Max(0, 1 - sa1(0) ^ 2 - sa1(1) ^ 2)))
            sa2(0) = Min(1, Max(-1, (PoincObject_Right.X - SphereFR.osx) / WP.SphereRadius))
            sa2(1) = Min(1, Max(-1, (PoincObject_Right.Y - SphereFR.osy) / WP.SphereRadius))
            sa2(2) = (ovr * Sqrt(Max(0, 1 - sa2(0) ^ 2 - sa2(1) ^ 2)))
            Dim salr(2) As Single
            salr(0) = sa1(0) - sa2(0)
            salr(1) = sa1(1) - sa2(1)
            salr(2) = sa1(2) - sa2(2)
            ' The chord between two unit vectors is at most 2 and is clamped there, so Asin stays
            ' defined. The angle 2*asin(chord/2) is the arc between them: (0.6,0,0.8) and
            ' (-0.6,0,0.8) have chord 1.2, so the arc is 2*asin(0.6) ≈ 1.287 rad.
            Dim soll As Single = Min(2, Sqrt(salr(0) ^ 2 + salr(1) ^ 2 + salr(2) ^ 2))
            Dim n1 As Single = (2 * Asin(soll / 2))
            Dim sa3 As Single() = {0.0F, 0.0F, 0.0F}
            Dim sa4 As Single() = {0.0F, 0.0F, 0.0F}
            sa3(0) = Min(1, Max(-1, (PoincObject_Top.X - SphereFR.osx) / WP.SphereRadius))
            sa3(1) = Min(1, Max(-1, (PoincObject_Top.Y - SphereFR.osy) / WP.SphereRadius))
            sa3(2) = (ovr * Sqrt(Max(0, 1 - sa3(0) ^ 2 - sa3(1) ^ 2)))
            sa4(0) = Min(1, Max(-1, (PoincObject_Bottom.X - SphereFR.osx) / WP.SphereRadius))
            sa4(1) = Min(1, Max(-1, (PoincObject_Bottom.Y - SphereFR.osy) / WP.SphereRadius))
            sa4(2) = (ovr * Sqrt(Max(0, 1 - sa4(0) ^ 2 - sa4(1) ^ 2)))
            salr(0) = sa3(0) - sa4(0)
            salr(1) = sa3(1) - sa4(1)
            salr(2) = sa3(2) - sa4(2)
            soll = Min(2, Sqrt(salr(0) ^ 2 + salr(1) ^ 2 + salr(2) ^ 2))
            Dim n2 As Single = 2 * Asin(soll / 2)
            Dim sa5 As Single() = {0.0F, 0.0F, 0.0F}
            Dim sa6 As Single() = {0.0F, 0.0F, 0.0F}
            sa5(0) = Min(1, Max(-1, (PoincObject_Diag1.X - SphereFR.osx) / WP.SphereRadius))
            sa5(1) = Min(1, Max(-1, (PoincObject_Diag1.Y - SphereFR.osy) / WP.SphereRadius))
            sa5(2) = (ovr * Sqrt(Max(0, 1 - sa5(0) ^ 2 - sa5(1) ^ 2)))
            sa6(0) = Min(1, Max(-1, (PoincObject_Diag2.X - SphereFR.osx) / WP.SphereRadius))
            sa6(1) = Min(1, Max(-1, (PoincObject_Diag2.Y - SphereFR.osy) / WP.SphereRadius))
            sa6(2) = (ovr * Sqrt(Max(0, 1 - sa6(0) ^ 2 - sa6(1) ^ 2)))
            salr(0) = sa5(0) - sa6(0)
            salr(1) = sa5(1) - sa6(1)
            salr(2) = sa5(2) - sa6(2)
            soll = Min(2, Sqrt(salr(0) ^ 2 + salr(1) ^ 2 + salr(2) ^ 2))
            Dim n3 As Single = 2 * Asin(soll / 2)
            Dim sa7 As Single() = {0.0F, 0.0F, 0.0F}
            Dim sa8 As Single() = {0.0F, 0.0F, 0.0F}
            sa7(0) = Min(1, Max(-1, (PoincObject_Diag3.X - SphereFR.osx) / WP.SphereRadius))
            sa7(1) = Min(1, Max(-1, (PoincObject_Diag3.Y - SphereFR.osy) / WP.SphereRadius))
            sa7(2) = (ovr * Sqrt(Max(0, 1 - sa7(0) ^ 2 - sa7(1) ^ 2)))
            sa8(0) = Min(1, Max(-1, (PoincObject_Diag4.X - SphereFR.osx) / WP.SphereRadius))
            sa8(1) = Min(1, Max(-1, (PoincObject_Diag4.Y - SphereFR.osy) / WP.SphereRadius))
            sa8(2) = (ovr * Sqrt(Max(0, 1 - sa8(0) ^ 2 - sa8(1) ^ 2)))
            salr(0) = sa7(0) - sa8(0)
            salr(1) = sa7(1) - sa8(1)
            salr(2) = sa7(2) - sa8(2)
            soll = Min(2, Sqrt(salr(0) ^ 2 + salr(1) ^ 2 + salr(2) ^ 2))
            Dim n4 As Single = 2 * Asin(soll / 2)
            ' The widest of the four arcs wins. Only a strictly larger value replaces the current
            ' one, so on a tie between n1 and n2 the top/bottom pair is kept, and later ties keep
            ' the earlier pair.
            If n1 > n2 Then
                PoincObjectStart = PoincObject_Left
                PoincObjectEnd = PoincObject_Right
                sphrad = n1
                StartStokes = sa1
                StopStokes = sa2
            Else
                PoincObjectStart = PoincObject_Top
                PoincObjectEnd = PoincObject_Bottom
                sphrad = n2
                StartStokes = sa3
                StopStokes = sa4
            End If
            If n3 > sphrad Then
                PoincObjectStart = PoincObject_Diag1
                PoincObjectEnd = PoincObject_Diag2
                sphrad = n3
                StartStokes = sa5
                StopStokes = sa6
            End If
            If n4 > sphrad Then
                PoincObjectStart = PoincObject_Diag3
                PoincObjectEnd = PoincObject_Diag4
                sphrad = n4
                StartStokes = sa7
                StopStokes = sa8
            End If
        Else
            ' When no marker pixel was found, the size is zero and both endpoints are (0,0).
            ' StartStokes and StopStokes keep their previous contents.
            sphrad = 0.0F
            PoincObjectStart.X = 0
            PoincObjectStart.Y = 0
            PoincObjectEnd.X = 0
            PoincObjectEnd.Y = 0
        End If
        ' UpdateNormalizationLabel reads this value; a zero here is shown there as "PER: inf.".
        PoincObjectSizeRad = sphrad
        Exit Sub
    End Sub

    ''' <summary>
    ''' Shows the sample at index DataMaxIndex from the stored memory arrays. Data1 holds either
    ''' power or DOP, depending on FileData1PowerDOP, and the quantity it does not hold is shown as
    ''' "n.def.".
    ''' </summary>
    Private Sub UpdateBarsFile()
        Dim len As Integer = WP.CurrentMemoryParameters.DataMaxIndex - 1
        Dim mw As UInt16 = 0
        Dim dop As UInt16 = 0

        If FileData1PowerDOP = 0 Then
            ' The raw power word is scaled down by 2^PowerLeftShift into a UInt16 count that the
            ' labels treat as microwatts. For example, 5000 is shown as "5.000 mW" and 10*log10(5)
            ' ≈ 6.99 dBm.
            mw = CType(WP.CurrentMemoryParameters.Data1(CType(WP.CurrentMemoryParameters.DataMaxIndex, Integer)) / 2 ^ WP.CurrentMemoryParameters.PowerLeftShift, UInt16)
            SphereFR.LabelPower_mW.Text = Format(mw / 1000, "0.000") & " mW"
            SphereFR.LabelPower_dB.Text = Format(10 * Log10(mw / 1000), "0.00") & " dBm"
            SphereFR.LabelDOPValue.Text = "n.def."
        Else
            ' DOP is fixed-point with 32768 meaning 1, so 16384 is shown as "0.500".
            dop = WP.CurrentMemoryParameters.Data1(CType(WP.CurrentMemoryParameters.DataMaxIndex, Integer))
            SphereFR.LabelPower_mW.Text = "n.def."
            SphereFR.LabelPower_dB.Text = "n.def."
            SphereFR.LabelDOPValue.Text = Format(dop / 32768, "0.000")
        End If
        ' Stokes words are offset binary: (v-32768)/32768, so 49152 gives 0.500, 32768 gives 0 and
        ' 0 gives -1. The field width is 6 and is padded on the left.
        SphereFR.LabelStokes1Value.Text = [String].Format("{0,6:#0.000}", (WP.CurrentMemoryParameters.Data2(CType(WP.CurrentMemoryParameters.DataMaxIndex, Integer)) - 32768) / 32768)
        SphereFR.LabelStokes2Value.Text = [String].Format("{0,6:#0.000}", (WP.CurrentMemoryParameters.Data3(CType(WP.CurrentMemoryParameters.DataMaxIndex, Integer)) - 32768) / 32768)
        SphereFR.LabelStokes3Value.Text = [String].Format("{0,6:#0.000}", (WP.CurrentMemoryParameters.Data4(CType(WP.CurrentMemoryParameters.DataMaxIndex, Integer)) - 32768) / 32768)

#If REGIONCULTURE = "1" Then
        ' When compiled with REGIONCULTURE = "1", decimal commas produced by the current culture
        ' are turned into points.
        SphereFR.LabelPower_mW.Text = SphereFR.LabelPower_mW.Text.Replace(",", ".")
        SphereFR.LabelPower_dB.Text = SphereFR.LabelPower_dB.Text.Replace(",", ".")
        SphereFR.LabelDOPValue.Text = SphereFR.LabelDOPValue.Text.Replace(",", ".")
        SphereFR.LabelStokes1Value.Text = SphereFR.LabelStokes1Value.Text.Replace(",", ".")
        SphereFR.LabelStokes2Value.Text = SphereFR.LabelStokes2Value.Text.Replace(",", ".")
        SphereFR.LabelStokes3Value.Text = SphereFR.LabelStokes3Value.Text.Replace(",", ".")
#End If
        ' Power goes to the bar plot as microwatts times 65536, the same scaling UpdateBarsFr
        ' uses. DOP and the three Stokes words are passed raw.
        SphereFR.PlotBars(New System.Single() {mw * 65536.0, dop, WP.CurrentMemoryParameters.Data2(CType(WP.CurrentMemoryParameters.DataMaxIndex, Integer)), WP.CurrentMemoryParameters.Data3(CType(WP.CurrentMemoryParameters.DataMaxIndex, Integer)), WP.CurrentMemoryParameters.Data4(CType(WP.CurrentMemoryParameters.DataMaxIndex, Integer))})
        Exit Sub

    End Sub

    ''' <summary>
    ''' Shows live values from WP. Any nonzero WP.Interrupt ends the update after at most
    ''' relabelling the power fields, so DOP, the Stokes labels and the bars keep their old
    ''' contents.
    ''' </summary>
    Private Sub UpdateBarsFr()
        'Balken aktualisieren und dabei Leistung aufteilen:
        '1. Scheinleistung und Scheinleistungs-dB vermindern um Leistungsanteil PER
        '2. Umformung zur Prüfung ob alle Balken proportional
        '3. Darstellung der Messwerte 
        If WP.Interrupt > 0 Then
            ' Only the first matching bit is reported, in the order 0x2, 0x4, 0x8. A set bit
            ' outside these three still causes the early exit.
            If (WP.Interrupt And &H2) > 0 Then
                SphereFR.LabelPower_mW.Text = "Overrange"
                SphereFR.LabelPower_dB.Text = "Overrange"
            ElseIf (WP.Interrupt And &H4) > 0 Then
                SphereFR.LabelPower_mW.Text = "Underrange"
                SphereFR.LabelPower_dB.Text = "Underrange"
            ElseIf (WP.Interrupt And &H8) > 0 Then
                SphereFR.LabelPower_mW.Text = "Gating active"
                SphereFR.LabelPower_dB.Text = "Gating active"
            Else
                'nicht klassifizierbare Interruptsignale einfach ignorieren
            End If
            Exit Sub
        End If
        Dim p As Single = WP.PowerSin_uW / 1000.0F
        ' The unit is picked by size, with p in mW. 0.25 mW is shown as "0.250 mW", 0.05 mW as
        ' "50.000 uW", and 0.00002 mW as "20.000 nW".
        If p >= 10 ^ -1.0F Then
            SphereFR.LabelPower_mW.Text = Format(p, "0.000") & " mW"
        Else
            If p >= 10 ^ -4.0F Then
                SphereFR.LabelPower_mW.Text = Format(p * 1000, "0.000") & " uW"
            Else
                SphereFR.LabelPower_mW.Text = Format(p * 1000000, "0.000") & " nW"
            End If
        End If
        ' dBm is always computed from the unscaled mW value, whatever unit the mW label chose.
        SphereFR.LabelPower_dB.Text = Format(10 * Log10(p), "0.00") & " dBm"
        SphereFR.LabelDOPValue.Text = Format(WP.DOP / 32768, "0.000")
        ' When the sphere is not live, LastMeasStokesDOP decides which quantity was measured. A
        ' value of 0 blanks DOP, and any other value blanks both power labels.
        If WP.SphereLive = False Then
            If WP.LastMeasStokesDOP = 0 Then
                SphereFR.LabelDOPValue.Text = "n.def."
            Else
                SphereFR.LabelPower_mW.Text = "n.def."
                SphereFR.LabelPower_dB.Text = "n.def."
            End If
        End If
        SphereFR.LabelStokes1Value.Text = [String].Format("{0,6:#0.000}", (WP.Stokes(0) - 32768) / 32768)
        SphereFR.LabelStokes2Value.Text = [String].Format("{0,6:#0.000}", (WP.Stokes(1) - 32768) / 32768)
        SphereFR.LabelStokes3Value.Text = [String].Format("{0,6:#0.000}", (WP.Stokes(2) - 32768) / 32768)
#If REGIONCULTURE = "1" Then
        SphereFR.LabelPower_mW.Text = SphereFR.LabelPower_mW.Text.Replace(",", ".")
        SphereFR.LabelPower_dB.Text = SphereFR.LabelPower_dB.Text.Replace(",", ".")
        SphereFR.LabelDOPValue.Text = SphereFR.LabelDOPValue.Text.Replace(",", ".")
        SphereFR.LabelStokes1Value.Text = SphereFR.LabelStokes1Value.Text.Replace(",", ".")
        SphereFR.LabelStokes2Value.Text = SphereFR.LabelStokes2Value.Text.Replace(",", ".")
        SphereFR.LabelStokes3Value.Text = SphereFR.LabelStokes3Value.Text.Replace(",", ".")
#End If
        ' Power in microwatts is scaled by 65536 for the bar plot, the same as mw*65536 in
        ' UpdateBarsFile.
        SphereFR.PlotBars(New System.Single() {WP.PowerSin_uW * &H10000, WP.DOP, WP.Stokes(0), WP.Stokes(1), WP.Stokes(2)})

        Exit Sub
    End Sub

    Private Sub UpdateNormalizationLabel()
        ' Mode 0 forces the PER display off and locks the checkbox, so the branch below then
        ' always shows the mode name.
        If WP.GUI_Normierung = 0 Then
            'default mode can be defined by the user -> adapt GUI
            SphereFR.CheckBoxPER.Checked = False
            SphereFR.CheckBoxPER.Enabled = False
        Else
            SphereFR.CheckBoxPER.Enabled = True
        End If
        If SphereFR.CheckBoxPER.Checked = True Then
            'size
            If PoincObjectSizeRad = 0 Then
                SphereFR.LabelNormalizationTitle.Text = "PER: inf."
            Else
                ' PER = 10*log10(cos²(d/4)/sin²(d/4)) = 20*log10(cot(d/4)). For d = π/2, cot(π/8)
                ' ≈ 2.414 gives about 7.66 dB, and for d = π the result is 0 dB.
                Dim p As Single = 10 * Log10(Pow(Cos(PoincObjectSizeRad / 4), 2) / Pow(Sin(PoincObjectSizeRad / 4), 2))
                SphereFR.LabelNormalizationTitle.Text = "PER: " & [String].Format("{0,6:#0.00 dB}", p)
#If REGIONCULTURE = "1" Then
                SphereFR.LabelNormalizationTitle.Text = SphereFR.LabelNormalizationTitle.Text.Replace(",", ".")
#End If
            End If
            ' The raw angle in radians is shown next to the PER value, with the closing
            ' parenthesis inside the format string.
            SphereFR.LabelNormalizationMode.Text = "      (d=" & [String].Format("{0,6:#0.00 rad)}", PoincObjectSizeRad)
#If REGIONCULTURE = "1" Then
            SphereFR.LabelNormalizationMode.Text = SphereFR.LabelNormalizationMode.Text.Replace(",", ".")
#End If
        Else
            'otherwise
            SphereFR.LabelNormalizationTitle.Text = "Normalization mode:"
            ' A GUI_Normierung value other than 0, 1 or 2 leaves the previous mode text in place.
            If WP.GUI_Normierung = 0 Then SphereFR.LabelNormalizationMode.Text = "Non-normalized"
            If WP.GUI_Normierung = 1 Then SphereFR.LabelNormalizationMode.Text = "Standard"
            If WP.GUI_Normierung = 2 Then SphereFR.LabelNormalizationMode.Text = "Exact"
        End If
    End Sub

    ''' <summary>
    ''' Frequencies are stored in hundredths of a THz, so GUI_FreqSel = 19350 appears as 193.50 THz.
    ''' </summary>
    Private Sub UpdateFreq()
        'calculate reasonable values for min and max limits
        NumBox_Frequency.Minimum = 0
        ' Value is assigned before the device limits. Widening to 0..655 first keeps the
        ' assignment from falling outside whatever limits were left from an earlier call.
        NumBox_Frequency.Maximum = 655
        NumBox_Frequency.Value = CType(Round(WP.GUI_FreqSel / 100.0, 2), Decimal)
        ' The control is narrowed to the device limits only after Value has been set.
        NumBox_Frequency.Minimum = CType(Round(CType(WP.PM_MinFreq, Double) / 100.0, 2), Decimal)
        NumBox_Frequency.Maximum = CType(Round(CType(WP.PM_MaxFreq, Double) / 100.0, 2), Decimal)
        ' The info text is built with lines joined by carriage returns. The interpolation lines
        ' are added only when that area is non-empty (min < max).
        FreqString = "Min. Extr. Freq.: " & Format(WP.PM_MinFreq / 100.0, "000.0 THz") & Chr(13)
        FreqString = FreqString & "Max. Extr. Freq.: " & Format(WP.PM_MaxFreq / 100.0, "000.0 THz") & Chr(13)
        FreqString = FreqString & "Min. Cal. Freq.:  " & Format(WP.PM_MinCalFreq / 100.0, "000.0 THz") & Chr(13)
        FreqString = FreqString & "Max. Cal. Freq.:  " & Format(WP.PM_MaxCalFreq / 100.0, "000.0 THz") & Chr(13)
        If WP.PM_MinInterpFreq < WP.PM_MaxInterpFreq Then
            FreqString = FreqString & "Interp. Area Start:  " & Format(WP.PM_MinInterpFreq / 100.0, "000.0 THz") & Chr(13)
            FreqString = FreqString & "Interp. Area Stop:  " & Format(WP.PM_MaxInterpFreq / 100.0, "000.0 THz") & Chr(13)
        End If
        ' The warning is shown when the selected frequency lies outside the calibrated range or
        ' inside the interpolation area. A selected frequency of zero or less never shows it.
        If (((WP.GUI_FreqSel < WP.PM_MinCalFreq) Or (WP.GUI_FreqSel > WP.PM_MaxCalFreq))) And WP.GUI_FreqSel / 100.0 > 0 Then
            LabelFreqWarning.Visible = True
        ElseIf (WP.GUI_FreqSel >= WP.PM_MinInterpFreq) And (WP.GUI_FreqSel <= WP.PM_MaxInterpFreq) And WP.GUI_FreqSel / 100.0 > 0 Then
            LabelFreqWarning.Visible = True
        Else
            LabelFreqWarning.Visible = False
        End If
    End Sub

    Private Sub UpdateLabelThresKrads()
        ' The delay is 10*Tau*2^ClkExp nanoseconds, so the divisor converts it to seconds. For
        ' example, Tau = 25, ClkExp = 2 and a trigger of 2 rad give 1000 ns, which is 2,000,000
        ' rad/s.
        Dim kradprosec As Double = CType(WP.RecPar.GUI_TriggerInRads, Double) / (10 * WP.GUI_Reference_Intern_Tau * Pow(2, WP.GUI_Reference_Intern_ClkExp) / 1000.0F / 1000.0F / 1000.0F)
        Dim p As String
        ' The thresholds are strict, so a rate of exactly 1,000,000 is shown as "1000.00 krad/s".
        If kradprosec > 1000000 Then
            p = Format(kradprosec / 1000000, "0.00") & " Mrad/s"
        ElseIf kradprosec > 1000 Then
            p = Format(kradprosec / 1000, "0.00") & " krad/s"
        Else
            p = Format(kradprosec, "0.00") & " rad/s"
        End If
        LabelThresKrads.Text = p
        ' Both sides are counts of the same 10 ns tick that UpdateSamplingRateText divides 1e8 by.
        ' The delay Tau*2^ClkExp is compared with the sampling period 2^ATE, and the ClkExp check
        ' is reached only if that first test passes.
        If WP.GUI_Reference_Intern_Tau * Pow(2, WP.GUI_Reference_Intern_ClkExp) < Pow(2, WP.GUI_ATE) Then
            LabelWarningDelay.Visible = True
            LabelWarningDelay.Text = ">>Warning: Delay shorter than sampling period!<<"
        ElseIf WP.GUI_Reference_Intern_ClkExp < WP.GUI_ATE Then
            LabelWarningDelay.Visible = True
            LabelWarningDelay.Text = ">>Warning: ClkExp smaller than ATE!<<"
        Else
            LabelWarningDelay.Visible = False
        End If
    End Sub

    Private Sub UpdateSamplingRateText()
        ' The base rate of 1e8 samples/s is halved per ATE step. ATE = 0 gives "(100.0 MS/s)" and
        ' ATE = 10 gives 97656.25, shown as "(97.7 kS/s)".
        Dim sammpp As Single = CType(10 ^ 8 / Pow(2, WP.GUI_ATE), Single)
        Dim sampp As String = " S/s)"
        If sammpp > 1000000 Then
            sampp = " MS/s)"
            sammpp /= 1000000
        ElseIf sammpp > 1000 Then
            sampp = " kS/s)"
            sammpp /= 1000
        End If
        ' The opening parenthesis is part of the format string and the closing one is in the unit
        ' suffix.
        LabelSamplingRate.Text = Format(sammpp, "(.0") & sampp
    End Sub

    Private Sub UpdateMemorySamplesText()
        ' A block holds 2^GUI_Memory_Exponent samples. Exponent 16 shows "64 KiS/Block", 20 shows
        ' "1 MiS/Block", and an exponent below 10 shows a fraction such as 0.5 KiS.
        If WP.GUI_Memory_Exponent < 20 Then
            Label_Samples_Per_Block.Text = "(" & Pow(2, WP.GUI_Memory_Exponent - 10) & " KiS/Block)"
        Else
            Label_Samples_Per_Block.Text = "(" & Pow(2, WP.GUI_Memory_Exponent - 20) & " MiS/Block)"
        End If
    End Sub

End Class
