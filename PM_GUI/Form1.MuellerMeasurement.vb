Imports MathNet.Numerics.LinearAlgebra.Double
Imports MathNet.Numerics
Imports System.Threading
Imports System.ComponentModel
Imports PM_GUI.PM_COM.NormalizationCode

Partial Public Class Form1
    Inherits System.Windows.Forms.Form



    Private Function MeasMuellerBGW(ByVal OptimizeTable As Boolean, ByVal MeasDUT As Boolean, ByVal AVG As Integer, ByVal EnableForm As Boolean, ByRef param As WorkParameters, ByVal CheckAlarm As Boolean, ByVal LuReg As UInt16, ByVal LuCh As UInt16, ByVal PathisDUT As Boolean) As Integer
        ' summary: creates SOP and measures the output Stokes parameters, place the results of the measured Stokes vectors in param.DevTest.mSoutRef or param.DevTest.mSoutDUT and the identified Mueller-Matrix in param.DevTest.mMueller
        'arguments:  OptimizeTable      performs a full optimization of the SOP if set to True, otherwise only smaller adjustments are made that keeps the previous SOP relatively constant
        '            MeasDUT            True if DUT measurement
        '            EnableForm         allows fBGW to close the form if an error occurs
        '            CheckAlarm         checks and distributes the interupt
        'return value: errorcode >=0: success
        Dim err As Integer = 0 ' =0: Success; >0: Success, but constraint limits reached; <0: Error
        Dim IntRegValue As UInt16 = 0
        Dim mS As New DenseMatrix(4, param.DevTest.NumStatesInTable)

        ' Without CheckAlarm, IntRegValue stays 0 and the measurement always proceeds. A pending
        ' interrupt returns -1 and leaves all results untouched.
        If CheckAlarm Then IntRegValue = IsThereAnInterrupt(param.DevPM)
        If (IntRegValue = 0) Then
            If param.DevTest.SyncBNC Then
                If MeasDUT Then
                    Comm.WriteRegister(param.DevPM, 739, param.RecPar.BNCDelayClkExp * 512 + param.RecPar.BNCDelayTau)
                Else
                    Comm.WriteRegister(param.DevPM, 739, 0)
                End If

                If OptimizeTable Then
                    SelectSin(param)
                    err = sCalibrateVoltage_Sync(param)
                End If
                If err >= 0 Then
                    Comm.SetNormalization(param.DevPM, PM_COM.NormalizationCode.NonNormalized)
                    Comm.GetNonNormPowerRef(param.DevPM, DummyUInt16)
                    ' The reference-power register is a fraction of 2^16. For example, 32768 gives
                    ' 0.5, which scales every measured Stokes vector.
                    Dim fPRef As Double = DummyUInt16 / (2 ^ 16)
                    Dim mSout As New DenseMatrix(param.DevTest.NumStatesInTable, 4)
                    err = EPS_MeasTable(param, param.DevTest.NumStatesInTable, 0, AVG, mSout, LuReg, LuCh)
                    ' EPS_MeasTable fills one row per state. Transposing gives one column per
                    ' state, the same layout fMeasureStokes produces.
                    mS = DirectCast(mSout.Transpose, DenseMatrix).Multiply(fPRef)

                End If
                ' Register 739 always ends with the BNC delay. The zero written for the reference
                ' measurement lasts only for that measurement.
                Comm.WriteRegister(param.DevPM, 739, param.RecPar.BNCDelayClkExp * 512 + param.RecPar.BNCDelayTau)
            Else
                If OptimizeTable Then
                    SelectSin(param)
                    sCalibrateVoltage(param)
                End If
                If (BGW.CancellationPending = False) Then
                    Dim value As Integer
                    ' 250000000 / 10 - 1 = 24999999 is split into a low word (30783) and a high
                    ' word (381) for the paired registers.
                    value = 250000000 / 10 - 1
                    Comm.WriteRegister(param.DevEPS, 250, value Mod 65536)
                    Comm.WriteRegister(param.DevEPS, 251, CInt(Math.Truncate(value / 65536)))

                    EPS_WriteTable(param.DevEPS, param.DevTest.mVolt, 0, param.DevTest.EPSSpeedTable)
                    Comm.WriteRegister(param.DevEPS, 228, param.DevTest.mVolt.RowCount) ' set length of table

                    ' ****** EPS: Pulse Mode ! pulse mode should be used to reduce noise... (in case of write table: only first 16 entries are used)
                    If param.DevTest.NumStatesInTable = 3 Or param.DevTest.NumStatesInTable = 1 Then
                        Comm.WriteRegister(param.DevEPS, 239, 3) 'deactivate secure mode
                        Comm.WriteRegister(param.DevEPS, 229, 127) 'max.voltage
                        Comm.WriteRegister(param.DevEPS, 126, 0) 'delay wait for trigger [x*10ns]
                        Comm.WriteRegister(param.DevEPS, 132, 0) 'trigger delay on both sides [x*10ns]
                        Comm.WriteRegister(param.DevEPS, 224, 0) 'reset counters
                        Comm.WriteRegister(param.DevEPS, 218, 1) 'set continuous waiting
                        Comm.WriteRegister(param.DevEPS, 225, 1) 'start EPS for analog mode with pulse table '0x0001
                        Comm.WriteRegister(param.DevEPS, 220, 0)  'set pulse group offset
                        Comm.WriteRegister(param.DevEPS, 222, value Mod 65536)
                        Comm.WriteRegister(param.DevEPS, 223, CInt(Math.Truncate(value / 65536)))
                        Comm.WriteRegister(param.DevEPS, 226, 2) 'set pulse group amount (PCNT)
                        Comm.WriteRegister(param.DevEPS, 225, 1) ' start EPS for analog mode with pulse table

                    End If
                End If

                ' When OptimizeTable is set, nothing is measured and mS stays zero. The check at
                ' 94 then stores no result.
                If (BGW.CancellationPending = False And OptimizeTable = False) Then
                    fMeasureStokes(param, mS)
                End If
            End If

            If (BGW.CancellationPending = False And OptimizeTable = False And err >= 0) Then
                ' Both paths apply the same PDL and depolarization correction matrices before
                ' storing.
                If MeasDUT = False Then
                    'Reference measurement
                    param.DevTest.mSoutRef = DirectCast(DirectCast(param.DevTest.CalPDL_PDLDkopp.Multiply(param.DevTest.CalPDL_DEPkopp), DenseMatrix).Multiply(mS), DenseMatrix)
                Else
                    'DUT measurement
                    param.DevTest.mSoutDUT = DirectCast(DirectCast(param.DevTest.CalPDL_PDLDkopp.Multiply(param.DevTest.CalPDL_DEPkopp), DenseMatrix).Multiply(mS), DenseMatrix)

                    If param.DevTest.NumStatesInTable > 3 Then
                        ' Least-squares Mueller estimate M = Sdut·Srefᵀ·(Sref·Srefᵀ)⁻¹. It needs
                        ' more than three states so the 4×4 product can be inverted, and it reads
                        ' mSoutRef, so a reference run must come before the DUT run.
                        Dim M As DenseMatrix = DirectCast(DirectCast(param.DevTest.mSoutDUT.Multiply(param.DevTest.mSoutRef.Transpose), DenseMatrix).Multiply(DirectCast(DirectCast(param.DevTest.mSoutRef.Multiply(param.DevTest.mSoutRef.Transpose()), DenseMatrix).Inverse(), DenseMatrix)), DenseMatrix)
                        If PathisDUT Then
                            ' Right-multiplying by the inverse of CalDUTDUT1 removes that
                            ' calibration matrix from the estimate.
                            param.DevTest.mMueller = DirectCast(M.Multiply(DirectCast(param.DevTest.CalDUTDUT1.Inverse(), DenseMatrix)), DenseMatrix)
                        Else
                            param.DevTest.mMueller = M
                        End If
                    End If
                End If
            End If
        Else
            err = -1
        End If
        Return err

    End Function


    Private Sub fMeasureStokes(ByRef param As WorkParameters, ByRef mSMessLocal As DenseMatrix)

        Comm.WriteRegister(param.DevPM, RegATE, 15) 'enable accurate power measurement
        ' The caller's matrix is replaced, with one column per table row. A cancel leaves the
        ' remaining columns at zero.
        mSMessLocal = New DenseMatrix(4, param.DevTest.mVolt.RowCount)
        'Measure S parameters
        Dim str As String = "Measuring SOP..."
        BGW.ReportProgress(0, str)
        For i As Integer = 0 To param.DevTest.mVolt.RowCount - 1
            str = "Measuring SOP " & i + 1 & " of " & param.DevTest.mVolt.RowCount & "..."
            ' Progress is reported at the midpoint of each state.
            BGW.ReportProgress((i + 0.5) / param.DevTest.mVolt.RowCount * 100, str)
            System.Windows.Forms.Application.DoEvents()

            'Set register
            For k As Integer = 0 To 15
                ' Registers 50..65 hold the 16 channel voltages, each offset by 8192.
                Comm.WriteRegister(param.DevEPS, 50 + k, 8192 + param.DevTest.mVolt(i, k))
            Next

            ' Wait one second after the voltage change before reading the polarimeter.
            Thread.Sleep(1000)


            mSMessLocal.SetColumn(i, getStokes_uW(param.DevPM))
            If (BGW.CancellationPending = True) Then
                Exit For
            End If
        Next

    End Sub

    Private Function getStokes_uW(ByVal DevPM As DeviceParams) As MathNet.Numerics.LinearAlgebra.Vector(Of Double)
        ' summary: measures the output Stokes parameters
        'arguments: DevPM       PM device structure
        'return value: S parameters
        Dim mS As New DenseVector(4)
        Dim b As UInt16

        ' S0 is read as an integer part from 522 plus a 1/2^16 fraction from 523.
        Comm.ReadRegister(DevPM, RegCurrentPowerInuW, b)
        mS(0) = b
        Comm.ReadRegister(DevPM, 523, b)
        ' CSng limits each component to single precision, about seven significant digits.
        mS(0) = CSng(mS(0) + b / 2 ^ 16)

        Comm.ReadRegister(DevPM, 530, b)
        ' The high word is offset binary, so 32768 means 0. The low word has bit 15 flipped before
        ' it is scaled as a fraction, so a register pair of 32768, 32768 gives exactly 0.
        mS(1) = CSng(b - 2 ^ 15)
        Comm.ReadRegister(DevPM, 531, b)
        mS(1) = CSng(mS(1) + (b Xor 2 ^ 15) / 2 ^ 16)

        Comm.ReadRegister(DevPM, 532, b)
        mS(2) = CSng(b - 2 ^ 15)
        Comm.ReadRegister(DevPM, 533, b)
        mS(2) = CSng(mS(2) + (b Xor 2 ^ 15) / 2 ^ 16)

        Comm.ReadRegister(DevPM, 534, b)
        mS(3) = CSng(b - 2 ^ 15)
        Comm.ReadRegister(DevPM, 535, b)
        mS(3) = CSng(mS(3) + (b Xor 2 ^ 15) / 2 ^ 16)

        Return mS

    End Function

    Private Function getI(ByVal DevPM As DeviceParams) As MathNet.Numerics.LinearAlgebra.Vector(Of Double)
        ' summary: measures the output logarithmic results for testing 
        Dim mI As New DenseVector(4)
        Dim b, c As UInt16

        Comm.ReadRegister(DevPM, 514, b)
        mI(0) = b
        Comm.ReadRegister(DevPM, 518, b)
        mI(1) = b
        Comm.ReadRegister(DevPM, 519, b)
        mI(2) = b
        Comm.ReadRegister(DevPM, 520, b)
        mI(3) = b

        ' All four readings share one exponent from register 521. For example, c = 3 divides each
        ' by 8.
        Comm.ReadRegister(DevPM, 521, c)
        mI(0) = mI(0) / (2 ^ c)
        mI(1) = mI(1) / (2 ^ c)
        mI(2) = mI(2) / (2 ^ c)
        mI(3) = mI(3) / (2 ^ c)
        Return mI
    End Function

    Public Function sCalibrateVoltage_Sync(ByRef param As WorkParameters) As Integer
        Dim MCM190607inarow As Boolean = True
        Dim Err As Integer = -1
        ' Channel numbers are 1-based, so the matrix column is WRind - 1. Every channel gets four
        ' refinement passes, giving 64 passes in this order.
        Dim WRinds() As Byte = {7, 8, 9, 10, 5, 6, 11, 12, 3, 4, 13, 14, 1, 2, 15, 16}

        Dim svoll, sist As DenseVector
        Dim sistnorm As DenseVector

        Dim Vmax = 6000

        Dim datalen As UInt16 = param.DevTest.mSin_soll.ColumnCount
        ' The table starts from all-zero voltages on every call and is loaded at 218 before the
        ' trigger setup.
        param.DevTest.mVolt_sync = New DenseMatrix(datalen, 16)
        Dim mVoltSave As New DenseMatrix(datalen, 16)

        Comm.WriteRegister(param.DevEPS, 180, 0)  'set register address to zero: WRbeg=0
        Comm.WriteRegister(param.DevEPS, 239, 3) 'deactivate secure mode
        Comm.WriteRegister(param.DevEPS, 229, 127) 'max.voltage
        EPS_WriteTable(param.DevEPS, param.DevTest.mVolt_sync, 0, param.DevTest.EPSSpeedTable)
        Comm.WriteRegister(param.DevEPS, 228, datalen)  'set length of table

        'set up EPS for analog mode
        Comm.WriteRegister(param.DevEPS, 126, 0)      'delay wait for trigger [x*10ns]
        Comm.WriteRegister(param.DevEPS, 132, 0)      'trigger delay on both sides [x*10ns]
        Comm.WriteRegister(param.DevEPS, 224, 0)      'reset counter
        Comm.WriteRegister(param.DevEPS, 218, 1)      'set continuous waiting
        Comm.WriteRegister(param.DevEPS, 225, 1)      'start EPS for analog mode with pulse table '0x0001
        Comm.WriteRegister(param.DevEPS, 229, 127)    'max.voltage
        Comm.WriteRegister(param.DevEPS, 220, 0)      'set pulse group offset

        Dim PulseLen As Integer
        ' PulseLen is picked by the same DwellTimeIndex as the measurement frequency at 257, so
        ' both must be changed together. Every value here is below 65536, so register 223 receives
        ' 0.
        Select Case param.DevTest.DwellTimeIndex

            Case 0
                PulseLen = 24576

            Case 1
                PulseLen = 2560

            Case 2
                PulseLen = 256

            Case 3
                PulseLen = 32
            Case Else
                PulseLen = 25000
        End Select

        Comm.WriteRegister(param.DevEPS, 222, PulseLen Mod 65536)
        Comm.WriteRegister(param.DevEPS, 223, PulseLen >> 16)
        Comm.WriteRegister(param.DevEPS, 226, 2)      'set pulse group amount (PCNT)
        Comm.WriteRegister(param.DevEPS, 225, 1)      ' start EPS for analog mode with pulse table

        '*********
        'set register for periodical measurement
        Comm.WriteRegister(param.DevPM, 585, 13) ' PComIntReg: pm_data_ready IntMaskReg: pm_data_ready and pm_ALARM

        Select Case param.DevTest.DwellTimeIndex

            Case 0
                Comm.WriteRegister(param.DevPM, RegATE, 13) 'set measurement frequency: 781kHz
            Case 1
                Comm.WriteRegister(param.DevPM, RegATE, 10)   'set measurement frequency: 100kHz
            Case 2
                Comm.WriteRegister(param.DevPM, RegATE, 6)   'set measurement frequency: 12.2kHz
            Case 3
                Comm.WriteRegister(param.DevPM, RegATE, 3)   'set measurement frequency: 1.5kHz
            Case Else
                Comm.WriteRegister(param.DevPM, RegATE, 13)   'set measurement frequency: 781kHz
        End Select

        'measurement and determining the optimum voltage states a column after the other
        Dim str As String

        ' set non normalized mode to measure optical power and automatically switch off the optical normalization
        Comm.GetMemoryPowerLeftShift(param.DevPM, param.RecPar.MemoryPowerLeftShift)
        ' The shift read at 275 is kept in RecPar. It is either restored at 458 or replaced at
        ' 448.
        Comm.SetMemoryPowerLeftShift(param.DevPM, 3)
        Comm.SetNormalization(param.DevPM, PM_COM.NormalizationCode.Standard)

        'perform the automatic optical normalization 
        Comm.WriteRegister(param.DevPM, 738, 10) '10ms period
        Comm.WriteRegister(param.DevPM, 607, 0) ' AUTO-LEVEL
        Comm.WriteRegister(param.DevPM, 604, 1) ' Averaging active
        Comm.WriteRegister(param.DevPM, 715, 1) ' Enable TSE

        str = "Optimizing..."
        BGW.ReportProgress(0, str)

        param.DevTest.DoutNull = New DenseMatrix(datalen, 4)
        Dim Dout1 As New DenseMatrix(datalen, 4)
        Dim Dout2 As New DenseMatrix(datalen, 4)

        For i As Integer = 0 To WRinds.Length - 1
            If (BGW.CancellationPending = True) Then
                Err = -3
                Exit For
            Else
                'Pulse length and voltage srep
                Dim WRlen As Byte
                WRlen = 9

                Dim deltav As Integer = 2 ^ WRlen 
                Dim WRind = WRinds(i)

                str = "Optimizing voltages, step " & i + 1 & " of " & WRinds.Length & "..."
                ' Progress runs from 0 at the first channel to 100 at the sixteenth.
                BGW.ReportProgress(i / (WRinds.Length - 1) * 100, str)
                System.Windows.Forms.Application.DoEvents()
                ' From this we can regress the actual measured voltage (see also master thesis "SOP generatorboard" page 39)
                For j = 1 To 4
                    If (BGW.CancellationPending = True) Then
                        Err = -3
                        Exit For
                    Else
                        System.Windows.Forms.Application.DoEvents()
                        'take the actual measured data of mSin_ist

                        For k As Integer = 0 To datalen - 1
                            For l As Integer = 0 To 15
                                mVoltSave(k, l) = param.DevTest.mVolt_sync(k, l)
                            Next
                        Next


                        For k As Integer = 0 To datalen - 1
                            param.DevTest.mVolt_sync(k, WRind - 1) = mVoltSave(k, WRind - 1) - deltav
                        Next

                        Dim starttime As Date = Now()
                        'write table 
                        EPS_WriteTable(param.DevEPS, param.DevTest.mVolt_sync, WRind, param.DevTest.EPSSpeedTable)
                        Dim endtime As Date = Now()

                        '********************************************
                        'Measure S0out,k
                        Err = EPS_MeasTable(param, datalen, 1, 1, Dout1, 0, 0)
                        If Err < 0 Then Exit For


                        '********************************************
                        'Measure Soutnull,k
                        Dim ende As Date = Now()
                        Dim sd1 As TimeSpan = TimeSpan.FromTicks(endtime.Ticks - starttime.Ticks)
                        Dim sd2 As TimeSpan = TimeSpan.FromTicks(ende.Ticks - endtime.Ticks)


                        ' Restore the nominal voltage before measuring DoutNull. After the loop,
                        ' DoutNull therefore holds the last nominal-voltage measurement, and the
                        ' normalization step below depends on it.
                        For k As Integer = 0 To datalen - 1
                            param.DevTest.mVolt_sync(k, WRind - 1) = mVoltSave(k, WRind - 1)
                        Next
                        EPS_WriteTable(param.DevEPS, param.DevTest.mVolt_sync, WRind, param.DevTest.EPSSpeedTable)

                        Err = EPS_MeasTable(param, datalen, 1, 1, param.DevTest.DoutNull, 0, 0)
                        If Err < 0 Then Exit For


                        '********************************************
                        ' Measure S0out,k+1
                        For k As Integer = 0 To datalen - 1
                            param.DevTest.mVolt_sync(k, WRind - 1) = mVoltSave(k, WRind - 1) + deltav
                        Next
                        EPS_WriteTable(param.DevEPS, param.DevTest.mVolt_sync, WRind, param.DevTest.EPSSpeedTable)

                        Err = EPS_MeasTable(param, datalen, 1, 1, Dout2, 0, 0)
                        If Err < 0 Then Exit For

                        'calculate and set optimum voltage
                        sist = New DenseVector(3)  '= S(sin,cos,cos&sin)
                        Dim sdiff = New DenseVector(3)  '= S(sin,cos,cos&sin)
                        sistnorm = New DenseVector(3)  '= S(sin,cos,cos&sin)
                        Dim StoReg As New DenseVector(3)

                        For k As Integer = 0 To datalen - 1


                            'determine optimum voltage
                            'quadratic regression
                            svoll = DirectCast(New MathNet.Numerics.LinearAlgebra.Double.DenseVector(New Double() {param.DevTest.mSin_soll(1, k), param.DevTest.mSin_soll(2, k), param.DevTest.mSin_soll(3, k)}), MathNet.Numerics.LinearAlgebra.Vector(Of Double))
                            ' Only S1..S3 (columns 1-3) are compared with the target. S0 in column
                            ' 0 is ignored here.
                            sistnorm = DirectCast(New MathNet.Numerics.LinearAlgebra.Double.DenseVector(New Double() {(Dout1)(k, 1), (Dout1)(k, 2), (Dout1)(k, 3)}), MathNet.Numerics.LinearAlgebra.Vector(Of Double))
                            sdiff = DirectCast(New MathNet.Numerics.LinearAlgebra.Double.DenseVector(New Double() {(param.DevTest.DoutNull)(k, 1), (param.DevTest.DoutNull)(k, 2), (param.DevTest.DoutNull)(k, 3)}), MathNet.Numerics.LinearAlgebra.Vector(Of Double))
                            sist = DirectCast(New MathNet.Numerics.LinearAlgebra.Double.DenseVector(New Double() {(Dout2)(k, 1), (Dout2)(k, 2), (Dout2)(k, 3)}), MathNet.Numerics.LinearAlgebra.Vector(Of Double))

                            'S = S-let
                            StoReg(0) = sistnorm * svoll
                            StoReg(1) = sdiff * svoll
                            StoReg(2) = sist * svoll
                            Dim p() As Double
                            ' Fit the projection onto the target state at the steps -1, 0 and +1
                            ' (voltage minus, nominal, plus). Fit.Polynomial returns coefficients
                            ' lowest order first.
                            p = Fit.Polynomial({-1, 0, 1}, {StoReg(0), StoReg(1), StoReg(2)}, 2, MathNet.Numerics.LinearRegression.DirectRegressionMethod.QR)
                            'switch sign of linear term
                            Dim temps As Double = p(0)
                            p(0) = p(2)
                            p(2) = temps


                            Dim deltau As Double
                            ' The vertex is used only when the parabola opens downward. Otherwise
                            ' deltau = 2 forces the fallback below.
                            If p(0) < 0 Then
                                deltau = -p(1) / (2 * p(0))
                            Else
                                deltau = 2
                            End If

                            Dim deltav2 As Integer
                            ' When the vertex lies outside [-1, 1], take whichever sampled step
                            ' gave the largest projection instead. sregInd - 1 maps indices 0, 1,
                            ' 2 to -1, 0, +1.
                            If Math.Abs(deltau) > 1 Then
                                Dim sreg As Double = -1000
                                Dim sregInd As Integer = 1
                                For s As Integer = 0 To 2
                                    If StoReg(s) > sreg Then
                                        sreg = StoReg(s)
                                        sregInd = s
                                    End If
                                Next s
                                deltau = sregInd - 1
                            End If

                            ' deltav is 2^9 = 512, so deltau = 0.25 gives a step of 128 and the
                            ' step stays within ±512.
                            deltav2 = CInt(deltau * deltav) 'Einheitskreisspannung rechnen -1 bis 1




                            param.DevTest.mVolt_sync(k, WRind - 1) = mVoltSave(k, WRind - 1) + deltav2 'hier kommt ein Sprung drin
                            ' Clamp each channel voltage to ±Vmax (6000).
                            If param.DevTest.mVolt_sync(k, WRind - 1) > Vmax Then
                                param.DevTest.mVolt_sync(k, WRind - 1) = Vmax
                            ElseIf param.DevTest.mVolt_sync(k, WRind - 1) < -Vmax Then
                                param.DevTest.mVolt_sync(k, WRind - 1) = -Vmax
                            End If

                        Next
                        'write table 

                        EPS_WriteTable(param.DevEPS, param.DevTest.mVolt_sync, WRind, param.DevTest.EPSSpeedTable)

                        ' Err here is from the last measurement and was already checked.
                        ' Cancellation leaves -3, and 434 then ends the channel loop.
                        If Err < 0 Then Exit For

                    End If
                Next j

                If Err < 0 Then Exit For
            End If
        Next i
        '*****************************************
        '*****************************************
        'Check if values are within the given limits
        If MCM190607inarow And param.DevTest.SetNormAfterRefMeas Then
            Dim P0 As Double = 0
            For i = 0 To param.DevTest.DoutNull.RowCount - 1
                If param.DevTest.DoutNull(i, 0) > P0 Then P0 = param.DevTest.DoutNull(i, 0)
            Next
            ' P0 is the largest S0 of the final nominal measurement, scaled by 8192.
            P0 = P0 * 8192
            If P0 > 1 Then
                'set normalisation again automatically for max P0
                param.RecPar.MemoryPowerLeftShift = 16 - Math.Floor(Math.Log(P0) / Math.Log(2)) - 1
                param.RecPar.MemoryPowerLeftShift_changed = True
                param.PowerReference = 2 ^ (16 - param.RecPar.MemoryPowerLeftShift)
                Comm.SetNonNormPowerRef(param.DevPM, param.PowerReference)
                Comm.SetMemoryPowerLeftShift(param.DevPM, CType(param.RecPar.MemoryPowerLeftShift, UInt16))

                ' The DUT path reuses the reference normalization.
                param.PowerReference_DUT = param.PowerReference
                param.RecPar.MemoryPowerLeftShift_DUT = param.RecPar.MemoryPowerLeftShift
            Else
                Comm.SetMemoryPowerLeftShift(param.DevPM, param.RecPar.MemoryPowerLeftShift)
            End If
        Else
            Comm.SetMemoryPowerLeftShift(param.DevPM, param.RecPar.MemoryPowerLeftShift)
        End If

        Return Err
    End Function

End Class
