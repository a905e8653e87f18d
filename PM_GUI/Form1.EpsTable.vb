' Tunes, loads and reads back the 16 coil voltages of the EPS device (param.DevEPS) against
' polarization readings from param.DevPM. It also provides live register polls, triggered memory
' measurements, a laser-channel sweep and an extinction maximum/minimum search. Coil voltages are
' written as a signed offset plus 8192, either into live registers starting at 50 or into table
' registers starting at 250/252; the offsets are kept in param.DevTest.mVolt or in the PDL
' best-SOP matrices. The long-running routines report progress through BGW and check
' BGW.CancellationPending between steps, with WorkParameters carrying the devices and the results.
' LU_LastSwitch holds the time of the last laser channel change: EPS_MeasTable sets it when it
' releases a channel, and SweepLU1000Func waits PauseTime_ms from it before measuring.
Imports System.IO
Imports System.Threading
Imports FTD3XX
Imports MathNet.Numerics
Imports MathNet.Numerics.LinearAlgebra
Imports MathNet.Numerics.LinearAlgebra.Double
Imports MultiLaser_regstrings
Imports PM_GUI.Form1
Imports PM_GUI.FTD3XX_NET

Partial Public Class Form1
    Inherits Form


    ''' <summary>
    ''' For each target column of mSin_soll, tunes the coil voltages one coil at a time so the dot
    ''' product of the measured Stokes vector with that target is maximized. The routine makes a
    ''' coarse pass with step 512 and then a fine pass with step 256. For each coil it probes +step,
    ''' 0 and -step, fits a parabola, and moves the voltage toward the vertex until the correction
    ''' changes sign or hits the ±dblDeltaMax clamp.
    ''' </summary>
    Private Sub sCalibrateVoltage(ByRef param As WorkParameters)
        Comm.WriteRegister(param.DevPM, RegATE, 15)
        ' These are 1-based coil numbers, turned into register 50+n-1 and mVolt column n-1, and
        ' they are tuned in this order. Coils 1, 2, 15 and 16 are not listed, so they keep the
        ' value written from mVolt before tuning.
        Dim arrVoltNr As Byte() = New Byte() {7, 8, 9, 10, 5, 6, 11, 12, 3, 4, 13, 14}

        Dim vectorc0 As New DenseVector(3)          'Stokes Vektor 0
        Dim vectorc1 As New DenseVector(3)          'Stokes Vektor 1
        Dim vectorc2 As New DenseVector(3)          'Stokes Vektor 2
        Dim vectorI As New DenseVector(3)           'Intensitaetsvektor
        Dim dblSign As Double = 0
        Dim blnDone As Boolean = False
        ' This is the clamp on the offset around the 8192 midpoint, so tuned registers stay within
        ' 2192..14192.
        Dim dblDeltaMax As Integer = 6000          '(Range bei DAC für abstast)  6000 bei 18 bit; 3000 bei 17 bit; 1500 bei 16 bit
        Dim ind As Integer
        Dim SweepChParStr As String
        Dim blnVal As Integer

        'Messmatrix leeren
        param.DevTest.mVolt = DenseMatrix.Create(param.DevTest.mSin_soll.ColumnCount, 16, 0.0)
        SweepChParStr = "Optimizing..."
        BGW.ReportProgress(0, SweepChParStr)
        Comm.WriteRegister(param.DevEPS, 229, 0)        'Eigene Spannungen: Fewerte; Verhindert einschwingen der Femspannung falls Pulffern zuvor benutzt wurde
        Dim Vct_Pin_soll As New DenseVector(3)
        ' Progress is reported at the middle of each target, e.g. with 4 targets and i=0 it is
        ' CInt(12.5)=12.
        For i = 0 To param.DevTest.mSin_soll.ColumnCount - 1
            If BGW.CancellationPending = True Then Exit For
            SweepChParStr = "Optimizing SOP " & CType(i + 1, String) & " of " & CType(param.DevTest.mSin_soll.ColumnCount, String) & "..."
            BGW.ReportProgress(CInt((i + 0.5) / param.DevTest.mSin_soll.ColumnCount * 100), SweepChParStr)
            Application.DoEvents()
            Vct_Pin_soll = param.DevTest.mSin_soll.Column(i)

            ' Loads this target's whole row, all zeros on a fresh call, and waits 500 ms for the
            ' coils to settle before probing.
            For ind = 0 To 15
                Comm.WriteRegister(param.DevEPS, 50 + ind, CType(8192 + param.DevTest.mVolt(i, ind), UInt16))
            Next
            Thread.Sleep(500)

            For blnValTestNr = 0 To 1

                If blnValTestNr = 0 Then
                    blnVal = 9 'Coarse Tuning
                Else
                    blnVal = 8 'Fine Tuning
                End If
                ' 2^9=512 for the coarse pass and 2^8=256 for the fine pass; the exponent result
                ' is a Double converted to Integer.
                Dim tDelta As Integer = 2 ^ blnVal

                For vind = 0 To arrVoltNr.Length - 1
                    If BGW.CancellationPending = True Then Exit For
                    Dim iVoltNr As Byte = arrVoltNr(vind)
                    dblSign = 0
                    blnDone = False

                    While blnDone = False

                        ' Each loop pass takes three probes around the current value, waiting 5 ms
                        ' after each write before reading the Stokes vector.
                        Comm.WriteRegister(param.DevEPS, 50 + iVoltNr - 1, CType(8192 + param.DevTest.mVolt(i, iVoltNr - 1) + tDelta, UInt16))
                        Thread.Sleep(5)
                        vectorc0 = CType(getStokes(param.DevPM), DenseVector)

                        Comm.WriteRegister(param.DevEPS, 50 + iVoltNr - 1, CType(8192 + param.DevTest.mVolt(i, iVoltNr - 1), UInt16))
                        Thread.Sleep(5)
                        vectorc1 = CType(getStokes(param.DevPM), DenseVector)

                        Comm.WriteRegister(param.DevEPS, 50 + iVoltNr - 1, CType(8192 + param.DevTest.mVolt(i, iVoltNr - 1) - tDelta, UInt16))
                        Thread.Sleep(5)
                        vectorc2 = CType(getStokes(param.DevPM), DenseVector)

                        ' The +step probe goes to index 2, the centre to 1 and -step to 0, so
                        ' index s corresponds to x = s-1 on the fit abscissae -1, 0, 1.
                        vectorI(2) = vectorc0 * Vct_Pin_soll
                        vectorI(1) = vectorc1 * Vct_Pin_soll
                        vectorI(0) = vectorc2 * Vct_Pin_soll

                        ' Fit.Polynomial returns coefficients lowest order first, and the swap
                        ' moves the quadratic term into coeff(0). The vertex -b/(2a) is used only
                        ' for a downward parabola. Example: samples 0.4, 0.6, 0.5 give a=-0.15 and
                        ' b=0.05, so the vertex is 0.167 and the correction is CInt(0.167*512)=85.
                        Dim coeff As Double() = Fit.Polynomial(New Double() {-1, 0, 1}, New Double() {vectorI(0), vectorI(1), vectorI(2)}, 2, LinearRegression.DirectRegressionMethod.QR)
                        Dim tempc As Double = coeff(0)
                        coeff(0) = coeff(2)
                        coeff(2) = tempc
                        Dim dblFit As Double
                        If coeff(0) < 0 Then
                            dblFit = -coeff(1) / (2 * coeff(0))
                        Else
                            ' A value of 2 for a flat or upward fit forces the fallback below.
                            dblFit = 2       'Scheitelpunkt ausserhalb Bereich
                        End If
                        ' When the vertex lies beyond one step, the best of the three samples is
                        ' used instead. Example: 0.3, 0.5, 0.6 give a vertex of 1.5, so the
                        ' largest sample at s=2 gives dblFit=1 and a full step up.
                        If Math.Abs(dblFit) > 1 Then
                            'Check ob Fit ausserhalb Bereich liegt
                            Dim dblMax As Double = -1000
                            Dim intMax As Integer = 1
                            For s = 0 To 2
                                ' The strict comparison keeps the lower index on ties.
                                If vectorI(s) > dblMax Then
                                    dblMax = vectorI(s)
                                    intMax = s
                                End If
                            Next
                            dblFit = intMax - 1

                        End If

                        ' CInt rounds the fractional step to whole DAC counts.
                        Dim iVoltCorr As Integer = CInt(dblFit * tDelta)

                        param.DevTest.mVolt(i, iVoltNr - 1) = param.DevTest.mVolt(i, iVoltNr - 1) + iVoltCorr

                        ' Reaching the clamp ends the search for this coil even if the optimum
                        ' lies further out.
                        If param.DevTest.mVolt(i, iVoltNr - 1) > dblDeltaMax Then
                            param.DevTest.mVolt(i, iVoltNr - 1) = dblDeltaMax
                            blnDone = True
                        ElseIf param.DevTest.mVolt(i, iVoltNr - 1) < -dblDeltaMax Then
                            param.DevTest.mVolt(i, iVoltNr - 1) = -dblDeltaMax
                            blnDone = True
                        End If
                        ' Leaves the coil at its corrected value and waits 20 ms before the next
                        ' probe round or the next coil.
                        Comm.WriteRegister(param.DevEPS, 50 + iVoltNr - 1, CType(8192 + param.DevTest.mVolt(i, iVoltNr - 1), UInt16))  ' sin
                        Thread.Sleep(20)

                        ' The loop stops once the correction reverses direction, i.e. the optimum
                        ' was crossed. A fit of exactly 0 stores dblSign=0, so the sign check is
                        ' skipped on the next pass.
                        If dblSign <> 0 Then
                            If Math.Sign(dblSign) <> Math.Sign(dblFit) Then
                                blnDone = True      'Nulldurchgang überfahren
                            End If
                        End If
                        dblSign = dblFit
                        Application.DoEvents()                'Threating für Progressbar
                    End While
                Next

            Next

        Next


    End Sub


    '-------------------------------------------------------------------

    Public Sub SyncBarsFr(ByRef param As WorkParameters)
        ' Reads ten status registers in one call and spreads them into param: interrupt, power,
        ' DOP, three Stokes values, a 32-bit block counter and a change flag.
        Dim value As UShort() = New UShort(9) {}         'Intialisierung von value; das muss scheinbar so gerüftelt sein
        Dim ReadRegs As UShort() = New UShort(9) {}

        ReadRegs(0) = 512
        ' PowerExtraATE selects which register pair supplies the integer and fractional power.
        If param.PowerExtraATE = True Then
            ReadRegs(1) = 705         'momentane Power im string, welcher für at zuständig ist
            ReadRegs(2) = 706
        Else
            ReadRegs(1) = RegCurrentPowerInuW
            ReadRegs(2) = RegCurrentPowerInuW + 1
        End If
        ' Each normalization choice maps DOP and the three Stokes values to its own register set.
        ' Any other value leaves ReadRegs(3..6) at 0.
        If param.GUI_Normierung = 0 Then             'if x/c
            ReadRegs(3) = 536
            ReadRegs(4) = 551
            ReadRegs(5) = 552
            ReadRegs(6) = 553
        ElseIf param.GUI_Normierung = 1 Then             'if x/c
            ReadRegs(3) = 536
            ReadRegs(4) = 540
            ReadRegs(5) = 541
            ReadRegs(6) = 542
        ElseIf param.GUI_Normierung = 2 Then             'if 1/P
            ReadRegs(3) = 543
            ReadRegs(4) = 547
            ReadRegs(5) = 548
            ReadRegs(6) = 549
        End If

        ReadRegs(7) = 874
        ReadRegs(8) = 875
        ReadRegs(9) = 697

        ' value is filled in the same order as ReadRegs, so the indexes below match the
        ' assignments above.
        Comm.ReadRegister(param.DevPM, ReadRegs, value)

        param.Interrupt = value(0)
        ' A nonzero interrupt is passed on in param.Interrupt and then cleared on the device.
        If param.Interrupt > 0 Then         'wenn interrupt reg !=0
            Comm.WriteRegister(param.DevPM, 512, 0)         'lösche interupt register
        End If

        ' Integer microwatts plus a 16-bit fraction, e.g. 12 and 32768 give 12.5 µW.
        param.PowerSin_uW = value(1) + value(2) / 2 ^ 16
        param.DOP = value(3)

        param.Stokes(0) = value(4)
        param.Stokes(1) = value(5)
        param.Stokes(2) = value(6)
        ' Low word 874 and high word 875, e.g. 5 and 1 give 65541.
        param.UpdatedBlocks = CUInt(value(7) + 2 ^ 16 * value(8))

        ' An all-ones read is ignored. Otherwise, if either of the two low bits is set, only those
        ' bits are cleared and a new normalization constant is fetched.
        If value(9) < 65535 AndAlso (value(9) And &H3US) > 0 Then
            Comm.WriteRegister(param.DevPM, 697, CUShort(value(9) And &HFFFCUS))         'lösche ChangeBit
            GetNewG(param)                          'neue normierungskonstante bestimmen
        End If

    End Sub
    ''' <summary>
    ''' Reads status in memory-measurement mode. Register 587 bit 1 decides whether register 734
    ''' holds power, scaled by 2^(register 586), or DOP, and LastMeasStokesDOP records which one was
    ''' stored.
    ''' </summary>
    Public Sub SyncBarsFrMemory(ByRef param As WorkParameters)

        Dim value As UShort() = New UShort(8) {}
        Dim ReadRegs As UShort() = New UShort(8) {}
        '--------   prepare message
        ReadRegs = {586, 587, 734, 735, 736, 737, 874, 875, 584}

        Comm.ReadRegister(param.DevPM, ReadRegs, value)
        Dim ExpFac As UShort = value(0)
        If (value(1) And &H2US) = 0 Then     'Power measurement

            param.LastMeasStokesDOP = 0
            ' Example: 640 with an exponent of 6 gives 10 µW.
            param.PowerSin_uW = value(2) / 2 ^ ExpFac

        Else
            param.LastMeasStokesDOP = 1
            param.DOP = value(2)
        End If

        param.Stokes(0) = value(3)
        param.Stokes(1) = value(4)
        param.Stokes(2) = value(5)
        param.UpdatedBlocks = CUInt(value(6) + 2 ^ 16 * value(7))

    End Sub

    ''' <summary>
    ''' Writes one section per matrix row: it selects the section in 219, writes the chosen coil
    ''' voltages with the 8192 offset, then writes a bitmask of those coils to 221. nvolt=0 writes
    ''' all 16 coils with mask 65535, and nvolt=n writes only coil n-1, e.g. nvolt=3 gives coil 2
    ''' and mask 4.
    ''' </summary>
    Public Sub EPS_WriteTable(ByRef DevEPS As DeviceParams, mVolt_Write As DenseMatrix, nvolt As Byte, EPSSpeedTable As Boolean)
        'Write whole table to EPS memory
        Dim i As Integer             'current sop
        Dim coil As Integer          'current coil
        Dim coil_str As UShort       'coil string for activation of coils
        Dim col_start As Int32
        Dim col_end As Int32

        If nvolt = 0 Then
            col_start = 0
            col_end = 15
        Else
            col_start = nvolt - 1
            col_end = nvolt - 1
        End If

        For i = 0 To mVolt_Write.RowCount - 1
            Comm.WriteRegister(DevEPS, 219, i)            'current section
            coil_str = 0
            For coil = col_start To col_end
                ' The speed table uses register base 252, the normal table base 250, so coil 15
                ' lands on 267 or 265.
                If EPSSpeedTable Then
                    Comm.WriteRegister(DevEPS, 252 + coil, CType(mVolt_Write(i, coil) + 8192, UInt16))       'current voltage
                Else
                    Comm.WriteRegister(DevEPS, 250 + coil, CType(mVolt_Write(i, coil) + 8192, UInt16))
                End If
                coil_str += CType(2 ^ coil, UInt16)       'activate coil
            Next
            Comm.WriteRegister(DevEPS, 221, coil_str)            'apply coils

        Next
    End Sub

    ''' <summary>
    ''' Measures npos EPS states AVG times each through the PM's memory. It sets the sample count,
    ''' arms the trigger, fires a pulse from the EPS, polls until the run ends, reads the raw
    ''' records back, averages them and scales them into Dout rows of S0 and three Stokes
    ''' components. It returns 1 on success or -1 on timeout.
    ''' </summary>
    Private Function EPS_MeasTable(ByRef param As WorkParameters, ByVal npos As UInt16, ByVal normalization As Byte, AVG As Integer, ByRef Dout As DenseMatrix, LuReg As UInt16, LuCh As UInt16) As Integer
        'Normalization scheme (x/c or l/P) A/C
        'LuCh OPTIONAL Switch off LU-channel during measurement
        'Measure EPS states at a given set; read info via UDP
        Dim TrigMode As Boolean = False
        ' Forces at least one pass so the count, the buffer size and the average divisor are
        ' nonzero.
        If AVG < 1 Then
            AVG = 1
        End If

        Comm.WriteRegister(param.DevEPS, 226, 2)        'nochmal sicherstellen 2017-05-18 

        Dim ip As Boolean = param.DevPM.IsConnectedByTCP
        Dim TotalMeasLength As UInteger = AVG * npos

        ' The 32-bit sample count is split into a low word (608) and a high word (593). Example:
        ' AVG=4 and npos=20000 give 80000, written as low 14464 and high 1.
        Comm.WriteRegister(param.DevPM, 608, CUShort(TotalMeasLength And &HFFFFUI))
        Comm.WriteRegister(param.DevPM, 593, CUShort(TotalMeasLength >> 16))
        Comm.WriteRegister(param.DevPM, 615, 0)
        Dim tdataTrig As Integer = 1                     'Trigger number with rising edge for external trigger (1....6)
        Dim tpol As Integer = 0                                    'edge or flank 0=rise 1=fall
        Dim tNumericTrig As Integer = 0         'No evaluation of numerical output

        ' With the defaults the trigger word is 32+1=33: data trigger 1 on a rising edge, no
        ' numeric evaluation.
        Comm.WriteRegister(param.DevPM, RegSDRAMTrigger, CType(tpol * 64 + tdataTrig * 32 + tNumericTrig * 4 + 1, UInt16))        'Start measurement and  Clear all interrupt register for PM params
        Thread.Sleep(10)
        Comm.WriteRegister(param.DevEPS, 226, 3)                        'Send tigger pulse 


        'read until measurement finished
        Dim value As UInt16 = 1
        Dim timeout As Boolean = False
        Dim starttime As DateTime = Now()
        ' Only bit 0 of 584 is kept, and the loop runs while it reads 1. The wait gives up once
        ' the elapsed whole seconds exceed 5, then shows a message and returns -1.
        Do While value = 1 And timeout = False
            Comm.ReadRegister(param.DevPM, CType(584, UInt16), value)         'read registers
            value = CType(value Mod 2, UInt16)     '0 if not started, 1 in meas, 2 if stopped
            If TimeSpan.FromTicks(Now.Ticks - starttime.Ticks).Seconds > 5 Then        'Timeout with message box
                timeout = True
                MsgBox("Timeout reached. Check BNC cable.")         'Will be error for next 
            End If
        Loop

        ' Writing LuCh to the laser register releases the channel. Stamping LU_LastSwitch restarts
        ' the settling wait that SweepLU1000Func measures from.
        If LuCh > 0 Then        'release LU channel
            Comm.WriteRegister(param.DevLU, LuReg, LuCh)
            LU_LastSwitch = Now
        End If
        If TrigMode = True Then         'Werte auf default stellen
            Comm.WriteRegister(param.DevEPS, 226, 2)
        End If
        If timeout = True Then
            EPS_MeasTable = -1
        Else
            ' Needs each Data array to hold at least npos entries.
            Array.Clear(param.CurrentMemoryParameters.Data1, 0, npos)       'Neues Array erzeugen für das Holen der Messwerte
            Array.Clear(param.CurrentMemoryParameters.Data2, 0, npos)       'Neues Array erzeugen für das Holen der Messwerte
            Array.Clear(param.CurrentMemoryParameters.Data3, 0, npos)       'Neues Array erzeugen für das Holen der Messwerte
            Array.Clear(param.CurrentMemoryParameters.Data4, 0, npos)       'Neues Array erzeugen für das Holen der Messwerte
            ' Each sample is four 16-bit words, so the buffer has 4*AVG*npos elements laid out as
            ' AVG consecutive blocks of 4*npos.
            Dim varay As UShort() = New UShort(4 * AVG * npos - 1) {}
            Comm.ReadRegisterHS(param.DevPM, 0, AVG * npos, varay)          'Get works The readout length is always in 32 bit words

            'Average if AVG>1

            If AVG > 1 Then
                ' Each element of block 0 becomes the mean of the same position in all AVG blocks,
                ' e.g. AVG=2 and npos=3 average indices 4i+j and 12+4i+j. Every sum is read before
                ' its slot is overwritten, and the quotient is rounded to a UShort.
                Dim sumv As UInteger
                For i = 0 To npos - 1
                    For j = 0 To 3 'components
                        sumv = 0
                        For avgcount = 0 To AVG - 1
                            sumv = sumv + varay(avgcount * 4 * npos + 4 * i + j)
                        Next
                        varay(4 * i + j) = sumv / AVG
                    Next
                Next
            End If

            Try

                ' normalization 0 keeps S0 raw and maps the other components to 2*v-65536, so
                ' 49152 becomes 32768. Any other value gives S0/65536 and v/32768-1, so 49152
                ' becomes 0.5. A Dout too small for npos rows ends up in the message box.
                If normalization = 0 Then
                    For i = 0 To npos - 1
                        '64 Bit Stokes-Vektor zusammenfuegen und Umwandlung in dec
                        Dout(i, 0) = varay(4 * i)
                        Dout(i, 1) = 2.0 * varay(4 * i + 1) - 65536
                        Dout(i, 2) = 2.0 * varay(4 * i + 2) - 65536
                        Dout(i, 3) = 2.0 * varay(4 * i + 3) - 65536
                    Next
                Else
                    For i = 0 To npos - 1
                        '64 Bit Stokes-Vektor zusammenfuegen und Umwandlung in dec
                        Dout(i, 0) = varay(4 * i) / 65536
                        Dout(i, 1) = varay(4 * i + 1) / 32768 - 1
                        Dout(i, 2) = varay(4 * i + 2) / 32768 - 1
                        Dout(i, 3) = varay(4 * i + 3) / 32768 - 1
                    Next
                End If

            Catch ex As Exception
                MsgBox(ex.ToString)
            End Try

            EPS_MeasTable = 1

        End If


    End Function


    ''' <summary>
    ''' Reads S0 and three Stokes components with four separate reads. S0 is scaled by 1/32768, and
    ''' the others are centred on 32768, giving values from -1 up to just below 1. The result has
    ''' four elements with S0 at index 0.
    ''' </summary>
    Private Function getStokes(ByRef DevPM As DeviceParams) As MathNet.Numerics.LinearAlgebra.Vector(Of Double)           'Messe Stokesvektor

        Dim vectorStokes As New DenseVector(4)
        Dim Value As UShort
        Dim Sx, Sy, Sz, S0 As Double

        Comm.ReadRegister(DevPM, &H218, Value)         's0
        S0 = Value / 2 ^ 15
        vectorStokes(0) = S0

        Comm.ReadRegister(DevPM, &H21CUS, Value)         'sx
        Sx = (Value - 2 ^ 15) / 2 ^ 15
        vectorStokes(1) = Sx

        Comm.ReadRegister(DevPM, &H21DUS, Value)         'sy
        Sy = (Value - 2 ^ 15) / 2 ^ 15
        vectorStokes(2) = Sy
        Comm.ReadRegister(DevPM, &H21EUS, Value)         'sz
        Sz = (Value - 2 ^ 15) / 2 ^ 15
        vectorStokes(3) = Sz
        Return vectorStokes
    End Function

    ''' <summary>
    ''' Sweeps laser channels FirstChannel..LastChannel and measures at each one. Reference mode
    ''' (neither flag set) stores mSoutRef per channel in mRefArr. DUT mode reuses those references
    ''' by sweep position and collects mMueller and the frequency. Auto-switch mode measures the
    ''' reference and then the DUT at each channel by toggling switch bit 0. It returns the last
    ''' MeasMuellerBGW result, or 0 if none ran.
    ''' </summary>
    Private Function SweepLU1000Func(ByRef param As WorkParameters) As Integer      'maximale distanz ist 127
        Dim SwitchStatus As UShort
        Dim LuCurrentChannel As UShort
        Dim Swit As Boolean = True
        Dim returnval As Integer = 0
        Dim tStart As Integer = param.DevTest.FirstChannel
        Dim tStop As Integer = param.DevTest.LastChannel
        Dim tStep As Integer = param.DevTest.ChannelStep
        Dim tPause As Integer = param.DevTest.PauseTime_ms
        Dim mRefList As New List(Of DenseMatrix)

        Dim SweepChParStr As String
        Dim SwPM As Boolean
        Dim ut As DateTime

        SweepChParStr = "Measuring..."
        BGW.ReportProgress(0, SweepChParStr)

        'Messlist löschen bei DUT und swich

        If param.DevTest.SweepIsDUT = True Or param.DevTest.SweepAutoSwitch = True Then
            ' Clears the result lists the chosen mode fills: Mueller/frequency lists for DUT or
            ' auto-switch, otherwise the reference list.
            param.DevTest.mMuellerList.Clear()
            param.DevTest.mFreqList.Clear()
        Else
            param.DevTest.mRefArr.Clear()
        End If

        Dim IterationDUT As Integer = 0

        If param.DevTest.SweepAutoSwitch Then       'Read out Switch status
            Comm.ReadRegister(param.DevPM, 942, SwitchStatus)
        End If
        SwPM = False
        ' SwitchStatus keeps its default 0 unless auto-switch read it, so SwPM then starts False.
        If (SwitchStatus And &H1US) > 0 Then SwPM = True
        Dim LuReg As UShort
        ' Each laser has a 128-register block, and offset 48 is its channel register. The current
        ' channel is saved so it can be restored at the end.
        LuReg = CType(param.DevTest.SweepLaserNr * 128, UShort)
        Comm.ReadRegister(param.DevLU, LuReg + 48, LuCurrentChannel)         'read actual channel
        Comm.WriteRegister(param.DevLU, LuReg + 48, CType(tStart + tStep, UShort))         'select first channel
        LU_LastSwitch = Now
        ut = Now

        While ut - LU_LastSwitch < TimeSpan.FromMilliseconds(tPause)         'Delay after switching the current channel 
            Thread.Sleep(1)
            Application.DoEvents()
            If BGW.CancellationPending = True Then Exit While
            ut = Now
        End While

        Dim LaserIndex As Integer = param.DevTest.SweepLaserNr - 1
        Dim LuNextChannel As UShort = 0

        ' The channel write is skipped only when LuNextChannel is nonzero at the top of a pass; it
        ' is reset to 0 right after the check.
        For iChannel = tStart To tStop Step tStep
            IterationDUT = IterationDUT + 1
            If LuNextChannel = 0 Then
                Comm.WriteRegister(param.DevLU, LuReg + 48, CType(iChannel, UShort))
                LU_LastSwitch = Now
            End If
            LuNextChannel = 0

            If param.DevTest.SweepAutoSwitch Then
                SetSwitchStatus(param, SwitchStatus And &HFFFEUS)
                SwPM = False
            End If

            SweepChParStr = "Measuring at channel " & iChannel & "..."
            BGW.ReportProgress(If(tStop = tStart, 0, CInt((iChannel - tStart) / (tStop - tStart) * 100)), SweepChParStr)

            ' The start frequency is scaled to 1/10000 units, rounded, then the grid spacing per
            ' channel step is added. Example: 191.3 with spacing 500 at channel 3 gives
            ' (1913000+1000)/10000 = 191.4, sent as 19140.
            Dim dblFreq As Double = CInt(Math.Round(param.LU_StartFrequency(LaserIndex) * 10000) + (iChannel - 1) * param.LU_CurrentGridSpacing(LaserIndex)) / 10000
            Comm.WriteRegister(param.DevPM, RegOptFrequency, CUShort(dblFreq * 100))
            ut = Now
            ' Waits until PauseTime_ms has passed since the last recorded channel switch before
            ' measuring.
            While ut - LU_LastSwitch < TimeSpan.FromMilliseconds(tPause)
                Application.DoEvents()
                ut = Now
            End While

            If BGW.CancellationPending = True Then Exit For
            ' A reference is measured only in auto-switch or reference mode. Pure DUT mode instead
            ' takes the reference stored at the same sweep position, so it needs an earlier
            ' reference sweep with at least as many channels.
            If param.DevTest.SweepAutoSwitch = True Or param.DevTest.SweepIsDUT = False Then                  'Nur Bei Reference measurement

                If param.DevTest.SweepAutoSwitch = False Then
                    returnval = MeasMuellerBGW(False, False, 1, False, param, False, LuReg + 48, LuNextChannel, SwPM)         'Trigger vor Messung ein
                Else
                    returnval = MeasMuellerBGW(False, False, 1, False, param, False, 0, 0, SwPM)           'Trigger vor Messung ein
                End If
                Application.DoEvents()
                param.DevTest.mRefArr.Add(param.DevTest.mSoutRef)
            Else
                Try
                    param.DevTest.mSoutRef = param.DevTest.mRefArr(IterationDUT - 1)
                Catch ex As Exception
                    MsgBox(ex.ToString)
                End Try
            End If


            ' In auto-switch mode bit 0 is set before the DUT measurement, with a short 10 ms wait
            ' after switching.
            If Swit = True And param.DevTest.SweepAutoSwitch = True Then
                SetSwitchStatus(param, SwitchStatus Or &H1US)
                SwPM = True
                Thread.Sleep(10)
            End If

            If BGW.CancellationPending = True Then Exit For

            If param.DevTest.SweepIsDUT = True Or param.DevTest.SweepAutoSwitch = True Then
                returnval = MeasMuellerBGW(False, True, 1, False, param, False, LuReg + 48, LuNextChannel, SwPM)
                Application.DoEvents()
                ' mMuellerList and mFreqList get one entry per measured channel, so their indices
                ' stay aligned.
                param.DevTest.mMuellerList.Add(param.DevTest.mMueller)
                param.DevTest.mFreqList.Add(dblFreq)

            End If
        Next

        ' Restores the switch word that was read at the start and the laser channel that was
        ' active before the sweep.
        If param.DevTest.SweepAutoSwitch Then       'wieder auf startwert bringen
            SetSwitchStatus(param, SwitchStatus)
        End If
        Comm.WriteRegister(param.DevLU, LuReg + 48, LuCurrentChannel)         'reset previous channel
        Return (returnval)

    End Function

    ''' <summary>
    ''' Writes the switch word and returns the write's result. When MemoryPowerLeftShiftAutoDUT is
    ''' set, bit 0 also selects the DUT or the reference power reference and left shift, and the
    ''' sensitivity mode is toggled only if MemoryPowerLeftShift_DUT_SensMode is set.
    ''' </summary>
    Public Function SetSwitchStatus(ByRef param As WorkParameters, SwitchStatus As UShort) As Integer
        SetSwitchStatus = Comm.WriteRegister(param.DevPM, 942, SwitchStatus)
        If param.RecPar.MemoryPowerLeftShiftAutoDUT = True Then
            If (SwitchStatus And &H1US) > 0 Then        'switch hochgestellt: DUT
                Comm.SetNonNormPowerRef(param.DevPM, param.PowerReference_DUT)
                Comm.SetMemoryPowerLeftShift(param.DevPM, param.RecPar.MemoryPowerLeftShift_DUT)
                If param.RecPar.MemoryPowerLeftShift_DUT_SensMode = True Then
                    Comm.setsensmode(param.DevPM, SensModeEN.ON_mode1)
                End If
            Else            'Switch herunter: Reference
                Comm.SetNonNormPowerRef(param.DevPM, param.PowerReference)
                Comm.SetMemoryPowerLeftShift(param.DevPM, param.RecPar.MemoryPowerLeftShift)
                If param.RecPar.MemoryPowerLeftShift_DUT_SensMode = True Then
                    Comm.setsensmode(param.DevPM, SensModeEN.OFF)
                End If
            End If
        End If
    End Function

    ''' <summary>
    ''' Runs two coil-voltage searches, first toward maximum power and then toward minimum. Each
    ''' pass loads its best-known voltages, refines the eight coil pairs through PDL_Festschritt,
    ''' then stores the mean of 100 power reads in MaxIntDac or MinIntDac. The ATE register is
    ''' restored to GUI_ATE afterwards, and the result is 1, or -3 if cancelled.
    ''' </summary>
    Public Function PDL_Extinction_messen(ByRef param As WorkParameters) As Integer


        Dim Ret As Integer = -3
        Comm.WriteRegister(param.DevEPS, 229, 0)         'disable LU-LOC
        Dim tSingleSopLU As UShort = 0
        tSingleSopLU = param.GUI_ATE

        Dim CoilStep() As Integer = New Integer(1) {}
        Dim CoilATE() As UInt16 = New UInt16(1) {}
        CoilStep(0) = param.DevTest.ExtinctionStep1
        CoilStep(1) = param.DevTest.ExtinctionStep2
        CoilATE(0) = param.DevTest.ExtinctionATE1
        CoilATE(1) = param.DevTest.ExtinctionATE2

        ' Index (pair, member) maps to live register 50 + pair*2 + member. Both matrices start at
        ' zero, i.e. raw 8192 on every coil.
        Dim mBestSopMin(7, 1) As Integer
        Dim mBestSopMax(7, 1) As Integer
        Dim mBestSopNow(7, 1) As Integer
        Dim tMinMax As Integer = -1        'Max=-1 Min=1
        ' tMinMax runs -1 (maximum), then 1 (minimum), then 3 ends the loop.
        While tMinMax < 2
            Dim SearchText As String = ""
            If tMinMax < 0 Then
                ' Array assignment shares the same array, so element changes made through
                ' mBestSopNow also appear in the pass's own matrix.
                mBestSopNow = mBestSopMax
                SearchText = "Searching for maximum ..."
                param.DevTest.MaxIntDac = 0
            Else
                mBestSopNow = mBestSopMin
                SearchText = "Searching for minimum ..."
                param.DevTest.MinIntDac = 65536
            End If
            BGW.ReportProgress(0, SearchText)
            For m0 As UShort = 0 To 7
                For m1 As UShort = 0 To 1
                    Comm.WriteRegister(param.DevEPS, 50 + m0 * 2 + m1, CUShort(8192 + mBestSopNow(m0, m1)))
                Next
            Next
            Thread.Sleep(500)

            For CoilSum = 0 To 7
                ' Progress steps through 0, 14, 29 … 100 over the eight coil pairs.
                BGW.ReportProgress(CInt(CoilSum / 7 * 100), SearchText)
                Application.DoEvents()
                Dim tCoil As Integer
                Dim tCoilATE As UInt16
                ' Pairs 0..3 use step and ATE setting 1, and pairs 4..7 use step and ATE setting
                ' 2.
                If CoilSum < 4 Then
                    tCoil = CoilStep(0)
                    tCoilATE = CoilATE(0)
                Else
                    tCoil = CoilStep(1)
                    tCoilATE = CoilATE(1)
                End If
                Comm.WriteRegister(param.DevPM, RegATE, tCoilATE)         'ATE-Register setzen

                Dim StepNr As Integer = 100

                For Tingle As Integer = 0 To 1

                    PDL_Festschritt(param, mBestSopNow, CoilSum, Tingle, tMinMax, tCoil, StepNr)
                    If BGW.CancellationPending = True Then Exit For

                Next
                If BGW.CancellationPending = True Then Exit For
            Next
            If BGW.CancellationPending Then Exit While

            If tMinMax < 0 Then mBestSopMax = mBestSopNow Else mBestSopMin = mBestSopNow

            If BGW.CancellationPending = False Then
                Dim AvgMaxMin As Double = 0   'Durchschnitt Max/Min bilden
                If tMinMax < 0 Then
                    For t = 1 To 100
                        Comm.ReadRegister(param.DevPM, RegCurrentPowerInuW, DummyUShort)
                        Comm.ReadRegister(param.DevPM, RegCurrentPowerInuW + 1, DummyUShort2)
                        ' Each read adds integer µW plus the 16-bit fraction/65536, and the sum
                        ' over 100 reads is divided by 100.
                        AvgMaxMin = AvgMaxMin + DummyUShort + DummyUShort2 / 65536        'Sout
                    Next
                    param.DevTest.MaxIntDac = AvgMaxMin / 100


                Else
                    For t = 1 To 100
                        Comm.ReadRegister(param.DevPM, RegCurrentPowerInuW, DummyUShort)
                        Comm.ReadRegister(param.DevPM, RegCurrentPowerInuW + 1, DummyUShort2)
                        AvgMaxMin = AvgMaxMin + DummyUShort + DummyUShort2 / 65536        'Sout
                    Next
                    param.DevTest.MinIntDac = AvgMaxMin / 100

                End If
            End If

            tMinMax = tMinMax + 2
        End While

        ' Puts back the ATE value captured from GUI_ATE before the search.
        Comm.WriteRegister(param.DevPM, RegATE, tSingleSopLU)         'ATE-Register setzen

        Ret = 1

        If BGW.CancellationPending = True Then
            Ret = -3
        End If
        Return Ret
    End Function


End Class
