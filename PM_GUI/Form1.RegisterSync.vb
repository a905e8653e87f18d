' Keeps GUI settings and device registers in step, runs the device's speed and power histogram
' units, and applies rotation recalibrations, all through Comm and a WorkParameters passed ByRef.
' Request flags in WorkParameters (the Stop and Start flags, Recal_Rotation) are cleared here once
' their action has run, so each request takes effect once. The update methods write configuration
' on a stop request, then start on a start request, then read a histogram at most once per second.
' CheckRecal builds a 4x4 rotation and writes it either to registers 790 to 805 or into the user
' calibration, then raises NewG. SetNewG writes a 3x3 matrix in fixed point.
Imports PM_GUI.PM_COM
Imports PM1000_sensor_configuration
Imports System.Threading
Imports MathNet.Numerics.LinearAlgebra.Double
Imports System.Numerics
Imports PeakTree

Partial Public Class Form1
    Inherits Form

    ''' <summary>
    ''' Two-way sync of one register using PM_data as the last known device value. A differing GUI
    ''' value wins and is written. Otherwise the device is re-read and masked, and a change made on
    ''' the device side is copied into both GUI_data and PM_data. Example: GUI=5, PM=5, device reads
    ''' &amp;H0107 with Mask &amp;H00FF, giving 7, so both become 7. The mask applies only on the
    ''' read path, and DummyUShort is shared scratch.
    ''' </summary>
    Private Sub SyncReg(ByRef param As WorkParameters, ByRef GUI_data As UShort, ByRef PM_data As UShort, REG As UShort, Mask As UShort)

        If GUI_data <> PM_data Then
            Comm.WriteRegister(param.DevPM, REG, GUI_data)
            PM_data = GUI_data
        Else
            Comm.ReadRegister(param.DevPM, REG, DummyUShort)
            ' Bits outside Mask are dropped so they never count as a change to this setting.
            DummyUShort = DummyUShort And Mask
            If DummyUShort <> GUI_data Then
                GUI_data = DummyUShort
                PM_data = DummyUShort
            End If
        End If

    End Sub

    Public Sub UpdateSpeedDistribution(ByRef param As WorkParameters)

        If param.SpeedDistributionStop = True Then

            ' Register 744 gets 2 before the configuration writes; the start branch below writes 1
            ' to it.
            Comm.WriteRegister(param.DevPM, 744, 2)
            Comm.WriteRegister(param.DevPM, 746, param.HistVexp)
            ' Packs divider times 64 plus tau minus 1, so tau 1..64 fills the low six bits.
            ' Example: HistClkDiv=3, HistTau=10 gives 201. A negative result, such as divider 0
            ' and tau 0, makes CUShort throw OverflowException.
            Comm.WriteRegister(param.DevPM, 748, CUShort(param.HistClkDiv * 64 + param.HistTau - 1))
            ' Stop is handled before start, so with both flags set one call configures and then
            ' starts.
            Thread.Sleep(1)
            param.SpeedDistributionStop = False
        End If

        If param.SpeedDistributionStart = True Then
            Comm.WriteRegister(param.DevPM, 744, 1)
            param.SpeedDistributionStart = False
        End If

        ' With a default SpeedLastUpdate the elapsed time is huge, so the first enabled call reads
        ' at once. SpeedDistributionNewData tells the reader that HistDataArray was refilled.
        If (TimeSpan.FromTicks(Now.Ticks - param.SpeedLastUpdate.Ticks).TotalMilliseconds >= 1000) And param.SpeedDistributionEnUpdate Then
            param.SpeedLastUpdate = Now
            Comm.ReadHistogram(param.DevPM, HistType.FREQ_DISTR, param.HistDataArray)
            param.SpeedDistributionNewData = True
        End If

    End Sub

    Public Sub UpdatePowerDistribution(ByRef param As WorkParameters)

        If param.PowerDistributionStop = True Then

            ' Same sequence as the speed histogram, but 744 gets 8 here and 4 to start.
            Comm.WriteRegister(param.DevPM, 744, 8)
            ' Sample rate times 8 plus selection. Example: PowHistSr=2, PowHistSel=3 gives 19.
            Comm.WriteRegister(param.DevPM, 749, CUShort(param.PowHistSr * 8 + param.PowHistSel))
            Comm.WriteRegister(param.DevPM, 750, CUShort(param.PowHistClkDiv * 64 + param.PowHistTau - 1))
            Thread.Sleep(1)
            param.PowerDistributionStop = False
        End If

        If param.PowerDistributionStart = True Then
            Comm.WriteRegister(param.DevPM, 744, 4)
            param.PowerDistributionStart = False
        End If

        If (TimeSpan.FromTicks(Now.Ticks - param.PowHistLastUpdate.Ticks).TotalMilliseconds >= 1000) And param.PowerDistributionEnUpdate Then
            param.PowHistLastUpdate = Now
            Comm.ReadHistogram(param.DevPM, HistType.POT_DISTR, param.PowHistDataArray)
            param.PowerDistributionNewData = True
        End If

    End Sub

    ''' <summary>
    ''' Recal_Rotation picks one action. With 1 or 4, the measured direction is turned onto the
    ''' positive or negative first axis. With 2, the second and third components are turned into the
    ''' second axis. With 3, the matrix is reset to identity. Each branch resets the value to 0, so
    ''' at most one runs per call.
    ''' </summary>
    Public Sub CheckRecal(ByRef param As WorkParameters)
        Dim ROT_SEL As UShort
        Dim data1 As UShort
        Dim data2 As UShort
        Dim data3 As UShort

        ' Bit 0 of RegUseExtCal selects the target: 0 writes registers 790 to 805, 1 updates the
        ' user calibration matrix. Only with 0 can register 557 flip the sign of the third
        ' component.
        If param.Recal_Rotation = 1 Then
            Comm.ReadRegister(param.DevPM, RegUseExtCal, data1)
            ROT_SEL = data1 And 1
            If ROT_SEL = 0 Then
                Comm.ReadRegister(param.DevPM, 557, data3)
            Else
                data3 = 0
            End If
            Dim valad As New DenseVector(4)
            Comm.ReadRegister(param.DevPM, 536, data2)
            valad(0) = 0.0
            Comm.ReadRegister(param.DevPM, 540, data2)
            ' Offset binary to about -1..1: 32768 gives 0, 0 gives -1, 65535 gives just under 1.
            valad(1) = (data2 - 32768.0) / 32768.0
            Comm.ReadRegister(param.DevPM, 541, data2)
            valad(2) = (data2 - 32768.0) / 32768.0
            Comm.ReadRegister(param.DevPM, 542, data2)
            valad(3) = (data2 - 32768.0) / 32768.0
            ' Normalises the three measured components while slot 0 is still 0, then sets slot 0
            ' to 1. If all three read 32768 the norm is 0 and the entries become NaN.
            valad = valad / (valad.Norm(2))
            valad(0) = 1.0
            If data3 > 0 Then
                valad(3) = -valad(3)
            End If
            Dim mcal As New DenseMatrix(4)
            Comm.ReadMatrix(param.DevPM, mcal, 278)
            ' Raw entries are fixed point with 16384 meaning 1.0.
            mcal = mcal * (1.0 / 2 ^ 14)
            Dim valcal As New DenseVector(4)
            If ROT_SEL = 0 Then
                valcal = mcal.Transpose * valad
            Else
                valcal = valad
            End If
            ' Axis is the cross product v × (1,0,0) = (0, v3, -v2). Theta comes from the chord
            ' length |v - e1| between unit vectors. Example: v=(0,1,0) gives chord √2, theta 90°,
            ' u=(0,0,-1). If v already equals e1, the axis norm is 0 and u is NaN.
            Dim axis As New DenseVector(3)
            axis(0) = 0.0
            axis(1) = valcal(3)
            axis(2) = -valcal(2)
            Dim u As DenseVector = axis / axis.Norm(2)
            Dim vec As New DenseVector(3)
            vec(0) = valcal(1) - 1.0
            vec(1) = valcal(2)
            vec(2) = valcal(3)
            Dim theta As Double = 2 * Math.Asin(vec.Norm(2) / 2)
            Dim ux As Double = u(1)
            Dim uz As Double = u(2)
            Dim matrot As New DenseMatrix(4)
            ' Rodrigues rotation for an axis with no first component, embedded in rows and columns
            ' 1..3. For the example it maps (0,1,0) to (1,0,0).
            matrot(0, 0) = 1.0
            matrot(0, 1) = 0.0
            matrot(0, 2) = 0.0
            matrot(0, 3) = 0.0
            matrot(1, 0) = 0.0
            matrot(1, 1) = Math.Cos(theta)
            matrot(1, 2) = -uz * Math.Sin(theta)
            matrot(1, 3) = ux * Math.Sin(theta)
            matrot(2, 0) = 0.0
            matrot(2, 1) = uz * Math.Sin(theta)
            matrot(2, 2) = ux ^ 2 * (1 - Math.Cos(theta)) + Math.Cos(theta)
            matrot(2, 3) = ux * uz * (1 - Math.Cos(theta))
            matrot(3, 0) = 0.0
            matrot(3, 1) = -ux * Math.Sin(theta)
            matrot(3, 2) = ux * uz * (1 - Math.Cos(theta))
            matrot(3, 3) = uz ^ 2 * (1 - Math.Cos(theta)) + Math.Cos(theta)
            If ROT_SEL = 0 Then
                For X As Byte = 0 To 3
                    For Y As Byte = 0 To 3
                        ' Offset fixed point: value*16384+32768, so 1.0 gives 49152, 0 gives 32768
                        ' and -1.0 gives 16384. Register 790+X*4+Y holds column X, row Y, i.e.
                        ' column-major. Values outside -2..<2 make the UShort conversion throw.
                        data2 = matrot(Y, X) * (2 ^ 14) + (2 ^ 15)
                        Comm.WriteRegister(param.DevPM, 790 + X * 4 + Y, data2)
                    Next
                Next
            Else
                Dim matcal As New DenseMatrix(4)
                Comm.ReadMatrix(param.DevPM, matcal, 48)
                Comm.ReadRegister(param.DevPM, RegUserCalFP, data2)
                ' The rotation is applied on top of the device's current user calibration read
                ' from 48, and RegUserCalFP is passed along unchanged.
                matcal = matrot * matcal
                SetUserCalMatrix(param, matcal, data2)
            End If
            param.Recal_Rotation = 0
            param.NewG = True
        End If

        If param.Recal_Rotation = 4 Then
            Comm.ReadRegister(param.DevPM, RegUseExtCal, data1)
            ROT_SEL = data1 And 1
            If ROT_SEL = 0 Then
                Comm.ReadRegister(param.DevPM, 557, data3)
            Else
                data3 = 0
            End If
            Dim valad As New DenseVector(4)
            Comm.ReadRegister(param.DevPM, 536, data2)
            valad(0) = 0.0
            Comm.ReadRegister(param.DevPM, 540, data2)
            valad(1) = (data2 - 32768.0) / 32768.0
            Comm.ReadRegister(param.DevPM, 541, data2)
            valad(2) = (data2 - 32768.0) / 32768.0
            Comm.ReadRegister(param.DevPM, 542, data2)
            valad(3) = (data2 - 32768.0) / 32768.0
            valad = valad / (valad.Norm(2))
            valad(0) = 1.0
            If data3 > 0 Then
                valad(3) = -valad(3)
            End If
            Dim mcal As New DenseMatrix(4)
            Comm.ReadMatrix(param.DevPM, mcal, 278)
            mcal = mcal * (1.0 / 2 ^ 14)
            Dim valcal As New DenseVector(4)
            If ROT_SEL = 0 Then
                valcal = mcal.Transpose * valad
            Else
                valcal = valad
            End If
            Dim axis As New DenseVector(3)
            axis(0) = 0.0
            ' Axis v × (-e1) = (0, -v3, v2) and chord |v + e1| turn v onto the negative first
            ' axis. Example: v=(0,1,0) gives theta 90° and u=(0,0,1).
            axis(1) = -valcal(3)
            axis(2) = valcal(2)
            Dim u As DenseVector = axis / axis.Norm(2)
            Dim vec As New DenseVector(3)
            vec(0) = valcal(1) + 1.0
            vec(1) = valcal(2)
            vec(2) = valcal(3)
            Dim theta As Double = 2 * Math.Asin(vec.Norm(2) / 2)
            Dim ux As Double = u(1)
            Dim uz As Double = u(2)
            Dim matrot As New DenseMatrix(4)
            matrot(0, 0) = 1.0
            matrot(0, 1) = 0.0
            matrot(0, 2) = 0.0
            matrot(0, 3) = 0.0
            matrot(1, 0) = 0.0
            matrot(1, 1) = Math.Cos(theta)
            matrot(1, 2) = -uz * Math.Sin(theta)
            matrot(1, 3) = ux * Math.Sin(theta)
            matrot(2, 0) = 0.0
            matrot(2, 1) = uz * Math.Sin(theta)
            matrot(2, 2) = ux ^ 2 * (1 - Math.Cos(theta)) + Math.Cos(theta)
            matrot(2, 3) = ux * uz * (1 - Math.Cos(theta))
            matrot(3, 0) = 0.0
            matrot(3, 1) = -ux * Math.Sin(theta)
            matrot(3, 2) = ux * uz * (1 - Math.Cos(theta))
            matrot(3, 3) = uz ^ 2 * (1 - Math.Cos(theta)) + Math.Cos(theta)
            If ROT_SEL = 0 Then
                For X As Byte = 0 To 3
                    For Y As Byte = 0 To 3
                        data2 = matrot(Y, X) * (2 ^ 14) + (2 ^ 15)
                        Comm.WriteRegister(param.DevPM, 790 + X * 4 + Y, data2)
                    Next
                Next
            Else
                Dim matcal As New DenseMatrix(4)
                Comm.ReadMatrix(param.DevPM, matcal, 48)
                Comm.ReadRegister(param.DevPM, RegUserCalFP, data2)
                matcal = matrot * matcal
                SetUserCalMatrix(param, matcal, data2)
            End If
            param.Recal_Rotation = 0
            param.NewG = True
        End If

        If param.Recal_Rotation = 2 Then
            Comm.ReadRegister(param.DevPM, RegUseExtCal, data1)
            ROT_SEL = data1 And 1
            If ROT_SEL = 0 Then
                Comm.ReadRegister(param.DevPM, 557, data3)
            Else
                data3 = 0
            End If
            Dim valad As New DenseVector(4)
            Comm.ReadRegister(param.DevPM, 536, data2)
            valad(0) = 0.0
            Comm.ReadRegister(param.DevPM, 540, data2)
            valad(1) = (data2 - 32768.0) / 32768.0
            Comm.ReadRegister(param.DevPM, 541, data2)
            valad(2) = (data2 - 32768.0) / 32768.0
            Comm.ReadRegister(param.DevPM, 542, data2)
            valad(3) = (data2 - 32768.0) / 32768.0
            valad = valad / (valad.Norm(2))
            valad(0) = 1.0
            If data3 > 0 Then
                valad(3) = -valad(3)
            End If
            Dim mcal As New DenseMatrix(4)
            Comm.ReadMatrix(param.DevPM, mcal, 278)
            mcal = mcal * (1.0 / 2 ^ 14)
            ' With phi = atan2(-v3, v2), the plane rotation gives component 2 = √(v2²+v3²) and
            ' component 3 = 0, leaving component 1. Example: v2=0, v3=1 gives phi=-90° and (1, 0).
            ' This uses valad, not a calibrated vector.
            Dim phi As Double = Math.Atan2(-valad(3), valad(2))
            Dim matrot As New DenseMatrix(4)
            matrot(0, 0) = 1.0
            matrot(0, 1) = 0.0
            matrot(0, 2) = 0.0
            matrot(0, 3) = 0.0
            matrot(1, 0) = 0.0
            matrot(1, 1) = 1.0
            matrot(1, 2) = 0.0
            matrot(1, 3) = 0.0
            matrot(2, 0) = 0.0
            matrot(2, 1) = 0.0
            matrot(2, 2) = Math.Cos(phi)
            matrot(2, 3) = -Math.Sin(phi)
            matrot(3, 0) = 0.0
            matrot(3, 1) = 0.0
            matrot(3, 2) = Math.Sin(phi)
            matrot(3, 3) = Math.Cos(phi)
            Dim matnew As New DenseMatrix(4)
            ' Unlike branches 1 and 4, the written matrix is this rotation times the current
            ' matrix from 278, not the rotation alone.
            matnew = matrot * mcal
            If ROT_SEL = 0 Then
                For X As Byte = 0 To 3
                    For Y As Byte = 0 To 3
                        data2 = matnew(Y, X) * (2 ^ 14) + (2 ^ 15)
                        Comm.WriteRegister(param.DevPM, 790 + X * 4 + Y, data2)
                    Next
                Next
            Else
                Dim matcal As New DenseMatrix(4)
                Comm.ReadMatrix(param.DevPM, matcal, 48)
                Comm.ReadRegister(param.DevPM, RegUserCalFP, data2)
                matcal = matrot * matcal
                SetUserCalMatrix(param, matcal, data2)
            End If
            param.Recal_Rotation = 0
            param.NewG = True
        End If

        If param.Recal_Rotation = 3 Then
            Dim matrota As DenseMatrix = New DenseMatrix(4)
            matrota(0, 0) = 1.0
            matrota(0, 1) = 0.0
            matrota(0, 2) = 0.0
            matrota(0, 3) = 0.0
            matrota(1, 0) = 0.0
            matrota(1, 1) = 1.0
            matrota(1, 2) = 0.0
            matrota(1, 3) = 0.0
            matrota(2, 0) = 0.0
            matrota(2, 1) = 0.0
            matrota(2, 2) = 1.0
            matrota(2, 3) = 0.0
            matrota(3, 0) = 0.0
            matrota(3, 1) = 0.0
            matrota(3, 2) = 0.0
            matrota(3, 3) = 1.0
            Dim data As UShort
            ' Identity in offset form: diagonal 49152 and everything else 32768, written whatever
            ' ROT_SEL is.
            For X As Byte = 0 To 3
                For Y As Byte = 0 To 3
                    data = matrota(Y, X) * (2 ^ 14) + (2 ^ 15)
                    Comm.WriteRegister(param.DevPM, 790 + X * 4 + Y, data)
                Next
            Next
            param.Recal_Rotation = 0
            param.NewG = True
        End If

    End Sub

    ''' <summary>
    ''' Writes SphereRadius to 871, then Gmat scaled by 16384. Registers 688 to 690 take row 1, 691
    ''' to 693 take row 0 negated, and 694 to 696 take row 2. Register 697 is then set to 768.
    ''' </summary>
    Public Sub SetNewG(ByRef param As WorkParameters)

        Comm.WriteRegister(param.DevPM, 871, param.SphereRadius)
        Dim g_temp As New MathNet.Numerics.LinearAlgebra.Single.DenseMatrix(3, 3)
        g_temp = param.Gmat
        Dim g(0 To 8) As Integer
        g(0 + 3) = g_temp(1, 0) * 2 ^ 14
        g(1 + 3) = g_temp(1, 1) * 2 ^ 14
        g(2 + 3) = g_temp(1, 2) * 2 ^ 14
        ' Only row 0 uses Math.Round explicitly; the other rows rely on VB's implicit
        ' Single-to-Integer conversion, which also rounds to nearest.
        g(0 + 0) = -Math.Round(g_temp(0, 0) * 2 ^ 14)
        g(1 + 0) = -Math.Round(g_temp(0, 1) * 2 ^ 14)
        g(2 + 0) = -Math.Round(g_temp(0, 2) * 2 ^ 14)
        g(0 + 6) = g_temp(2, 0) * 2 ^ 14
        g(1 + 6) = g_temp(2, 1) * 2 ^ 14
        g(2 + 6) = g_temp(2, 2) * 2 ^ 14
        For I = 0 To 8
            ' Two's complement in 16 bits. Example: -0.5 becomes -8192 and then 57344. Entries
            ' must stay within -4..<4 or CUShort throws, and beyond ±2 the signed meaning wraps.
            If g(I) < 0 Then
                g(I) = &H10000 + g(I)
            End If
        Next
        Comm.WriteRegister(param.DevPM, 688, CUShort(g(0 + 3)))
        Comm.WriteRegister(param.DevPM, 689, CUShort(g(1 + 3)))
        Comm.WriteRegister(param.DevPM, 690, CUShort(g(2 + 3)))
        Comm.WriteRegister(param.DevPM, 691, CUShort(g(0 + 0)))
        Comm.WriteRegister(param.DevPM, 692, CUShort(g(1 + 0)))
        Comm.WriteRegister(param.DevPM, 693, CUShort(g(2 + 0)))
        Comm.WriteRegister(param.DevPM, 694, CUShort(g(0 + 6)))
        Comm.WriteRegister(param.DevPM, 695, CUShort(g(1 + 6)))
        Comm.WriteRegister(param.DevPM, 696, CUShort(g(2 + 6)))
        Comm.WriteRegister(param.DevPM, 697, 768)
    End Sub

End Class
