' Provides shared numeric routines for polarization work on 4-element Stokes-style vectors (index
' 0 is intensity, 1..3 the polarized part) and 4x4 Mueller-style matrices built on Math.NET dense
' types. It covers interpolation, text-file exchange of flat arrays, Mueller-to-Jones conversion,
' builders for rotation and diattenuation matrices, and decompositions. The calibration routines
' chain these helpers: gen_MMinv fits a correction matrix, the trace is scaled to 4,
' NichtDepolarisierend is applied repeatedly to split off a depolarizing factor, and fMSplit
' separates the rest into rotations and a core that rotation2Mueller and muellerPDL rebuild.
' DGD_Evaluate runs fMSplit on each matrix of a sequence and fits a line through unwrapped
' rotation angles. Every member is Shared, so results travel only through return values and ByRef
' parameters.
Imports System.ComponentModel
Imports MathNet

''' <summary>
''' Has no fields, so nothing carries over between calls, and some failures only show a message box
''' while the method carries on.
''' </summary>
Public Class MatrixAlgorithms


    ''' <summary>
    ''' Computes the inverse hyperbolic tangent as half the difference of two logarithms. It is
    ''' finite only for |x| &lt; 1: x = 1 gives +Infinity and |x| &gt; 1 gives NaN. For example, x =
    ''' 0.5 gives 0.5*(ln 1.5 - ln 0.5) = 0.5*ln 3 ≈ 0.549. The calibration code passes vector
    ''' lengths here, so those lengths must stay below 1.
    ''' </summary>
    Public Shared Function ATanh(x As Double) As Double
        Return (Math.Log(1 + x) - Math.Log(1 - x)) / 2
    End Function
    ''' <summary>
    ''' Straight-line interpolation through (x1,y1) and (x2,y2), which also extrapolates outside
    ''' [x1,x2]. For example, x1=0, x2=10, y1=2, y2=4, x=5 gives 2 + 0.5*2 = 3. When x1 = x2 the
    ''' division gives Infinity or NaN.
    ''' </summary>
    Public Shared Function Interpolate(x1 As Double, x2 As Double, y1 As Double, y2 As Double, x As Double) As Double
        Return y1 + (x - x1) / (x2 - x1) * (y2 - y1)
    End Function
    ''' <summary>
    ''' Interpolates each entry of two 4x4 matrices on its own with the same x. The loops are fixed
    ''' at 4x4, so smaller inputs throw and larger ones contribute only their top-left block.
    ''' </summary>
    Public Shared Function InterpolateMatrix(x1 As Double, x2 As Double, y1 As MathNet.Numerics.LinearAlgebra.Double.DenseMatrix, y2 As MathNet.Numerics.LinearAlgebra.Double.DenseMatrix, x As Double) As MathNet.Numerics.LinearAlgebra.Double.DenseMatrix
        Dim returnY As MathNet.Numerics.LinearAlgebra.Double.DenseMatrix = MathNet.Numerics.LinearAlgebra.Double.DenseMatrix.Create(4, 4, 0.0)

        For i As Integer = 0 To 3
            For j As Integer = 0 To 3
                returnY(i, j) = MatrixAlgorithms.Interpolate(x1, x2, y1(i, j), y2(i, j), x)
            Next
        Next

        Return returnY

    End Function
#Region "I/O Functions"
    ''' <summary>
    ''' Writes data as rows*columns values in row-major order, reading element (ii, jj) at
    ''' ii*columns+jj. data must hold at least that many values, and ByRef is not used to change it.
    ''' </summary>
    Public Shared Sub DoubleArr2File(ByVal filename As String, ByRef data() As Double, ByVal rows As Integer, ByVal columns As Integer)
        Dim tempReadIO As System.IO.StreamWriter
        ' The False argument truncates an existing file instead of appending to it.
        tempReadIO = My.Computer.FileSystem.OpenTextFileWriter(filename, False)
        Dim ttemp As String = ""
        For ii As Integer = 0 To rows - 1
            ttemp = ""
            For jj As Integer = 0 To columns - 1
                ' Each value gets five decimals, a '.' separator from the invariant culture, and a
                ' trailing space, so 1.5 becomes "1.50000 " and every line ends with a space.
                ttemp = ttemp.ToString & _
                        data(ii * columns + jj).ToString("0.00000 ", System.Globalization.CultureInfo.InvariantCulture)
            Next
            tempReadIO.WriteLine(ttemp)
        Next
        tempReadIO.Close()
    End Sub
    ''' <summary>
    ''' Reads whitespace-separated numbers back into data at i*columns+j. The file's line count
    ''' drives the outer loop rather than rows, so data must be large enough for every line in the
    ''' file. Tokens that fail to parse leave their slot unchanged. A line written by
    ''' DoubleArr2File, such as "1.00000 2.00000 ", splits into "1.00000", "2.00000" and an empty
    ''' token, and the empty token is skipped.
    ''' </summary>
    Public Shared Sub File2DoubleArr(ByVal filename As String, ByRef data() As Double, ByVal rows As Integer, ByVal columns As Integer)
        Dim readLines() As String = {""}
        Dim isParsed As Boolean = False
        Try
            readLines = System.IO.File.ReadAllLines(filename)
            isParsed = True
        Catch ex As Exception
            ' Any read failure only shows a message box, and isParsed stays False, so data is left
            ' unchanged.
            MsgBox("Error while parsing data from file:" + Chr(13) + ex.Message)
        End Try

        If isParsed Then
            For i As Integer = 0 To readLines.Length - 1
                ' Splits on single spaces, so two spaces in a row produce an empty token, which
                ' TryParse rejects.
                Dim temp() As String = Split(readLines(i), " ")
                ' Reads at most the first four tokens of each line, whatever columns is, so wider
                ' rows keep their old values from the fifth column on.
                For j As Integer = 0 To Math.Min(4, temp.Length) - 1
                    Dim value As Double
                    If Double.TryParse(temp(j), System.Globalization.NumberStyles.Any, System.Globalization.CultureInfo.InvariantCulture, value) Then
                        data(i * columns + j) = value
                    End If

                Next
            Next
        End If
    End Sub
#End Region

#Region "Eigene Berechnung Ig_ko"

    ''' <summary>
    ''' Fits a 4x4 correction matrix by fixed-point iteration. On each of jjmax passes, the current
    ''' matrix is applied to every input vector. Each result is then replaced by its fully polarized
    ''' ideal (1, unit direction). A least-squares matrix A with A*ideal ≈ raw is solved for, and
    ''' its inverse becomes the next correction. With jjmax = 0 the starting matrix is returned as
    ''' is. ximax must not exceed Ig_ko.Count, and the ideals must span four dimensions.
    ''' </summary>
    Public Shared Function gen_MMinv(ByRef Ig_ko As List(Of MathNet.Numerics.LinearAlgebra.Double.DenseVector), _
                                     ByVal MMinv_ko_ext As MathNet.Numerics.LinearAlgebra.Double.DenseMatrix, _
                                     ByVal jjmax As Integer, _
                                     ByVal ximax As Integer) As MathNet.Numerics.LinearAlgebra.Double.DenseMatrix

        ' Starts from the caller's matrix, but every later step replaces the variable with a newly
        ' computed matrix, so the caller's object is not changed here.
        Dim MMinv_ko As MathNet.Numerics.LinearAlgebra.Double.DenseMatrix = MMinv_ko_ext
        ' Keeps, for each pass, the RMS of 1 minus the degree of polarization as a convergence
        ' measure. It is stored only locally.
        Dim var1u As Double() = New Double(jjmax) {}

        Dim Ig_korj As List(Of MathNet.Numerics.LinearAlgebra.Double.DenseVector)
        Dim doplgrad As List(Of Double)

        Dim varc As Double
        Dim Ms As MathNet.Numerics.LinearAlgebra.Double.DenseMatrix
        Dim DO1 As MathNet.Numerics.LinearAlgebra.Double.DenseMatrix
        Dim DI As MathNet.Numerics.LinearAlgebra.Double.DenseMatrix
        Dim Ig_koj As MathNet.Numerics.LinearAlgebra.Double.DenseVector
        Dim Giet As MathNet.Numerics.LinearAlgebra.Double.DenseVector
        ' ---------------------------------


        For jjk As Integer = 0 To jjmax - 1
            ' Rebuilt on every pass from the original Ig_ko, so corrections do not pile up on the
            ' vectors; only MMinv_ko carries the combined effect.
            Ig_korj = New List(Of MathNet.Numerics.LinearAlgebra.Double.DenseVector)
            For ix As Integer = 0 To Ig_ko.Count - 1
                ' correct input Stokes vector
                Giet = Ig_ko.Item(ix)
                Ig_koj = MMinv_ko.Multiply(Giet)
                Ig_korj.Add(Ig_koj)
            Next ' ix
            doplgrad = New List(Of Double)
            For Each currentG As MathNet.Numerics.LinearAlgebra.Double.DenseVector In Ig_korj
                ' 1 - |(s1,s2,s3)|/s0 is 0 for a fully polarized vector. For example,
                ' (1,0.6,0,0.8) gives 0, and (2,1,0,0) gives 1 - 1/2 = 0.5. A zero s0 gives
                ' Infinity or NaN.
                doplgrad.Add(1.0 - _
                             Math.Sqrt(Math.Pow(currentG.Item(1), 2.0) + Math.Pow(currentG.Item(2), 2.0) + Math.Pow(currentG.Item(3), 2.0)) / _
                             currentG.Item(0))
            Next
            varc = 0.0
            For Each currentChiG As Double In doplgrad
                varc = varc + Math.Pow(currentChiG, 2.0)
            Next   'varc = sum(doplgradsqr)
            ' RMS over ximax samples. For example, values 0.5 and 0 with ximax = 2 give
            ' sqrt(0.25)/sqrt(2) ≈ 0.354.
            varc = Math.Sqrt(varc) / Math.Sqrt(ximax)  ' sqrt(sum/imax)
            var1u(jjk) = varc

            ' Ms holds one ideal, fully polarized vector per sample, as a column.
            Ms = New MathNet.Numerics.LinearAlgebra.Double.DenseMatrix(4, ximax)
            For il As Integer = 1 To 3
                For ik As Integer = 0 To ximax - 1
                    ' Rows 1..3 become the unit direction scaled by s0. The next two loops set row
                    ' 0 and then divide that s0 back out.
                    Ms.Item(il, ik) = Ig_korj.Item(ik).Item(il) / Math.Sqrt(Math.Pow(Ig_korj.Item(ik).Item(1), 2.0) + _
                                                                            Math.Pow(Ig_korj.Item(ik).Item(2), 2.0) + _
                                                                            Math.Pow(Ig_korj.Item(ik).Item(3), 2.0)) * _
                                        Ig_korj.Item(ik).Item(0)
                Next
            Next


            For ik As Integer = 0 To ximax - 1
                Ms.Item(0, ik) = 1.0
            Next

            For il As Integer = 1 To 3
                For ik As Integer = 0 To ximax - 1
                    ' After this division each column is (1, ux, uy, uz) with a unit-length
                    ' polarized part. For example, a corrected (2,1,0,0) becomes (1,1,0,0).
                    Ms.Item(il, ik) = Ms.Item(il, ik) / Ig_korj.Item(ik).Item(0)
                Next
            Next


            ' 3. inputvector
            DO1 = New MathNet.Numerics.LinearAlgebra.Double.DenseMatrix(4, ximax)
            For il As Integer = 0 To 3
                For ik As Integer = 0 To ximax - 1
                    ' DO1 keeps the uncorrected inputs, so the fit links ideal states to raw
                    ' measurements rather than to the previous correction.
                    DO1.Item(il, ik) = Ig_ko.Item(ik).Item(il)
                Next
            Next

            ' (Ms*Msᵀ)⁻¹ exists only if the ideal columns span all four dimensions, so at least
            ' four well-spread samples are needed. A degenerate set can yield NaN entries, which
            ' the _vect caller checks with ContainsNaN.
            DI = Ms.Multiply(Ms.Transpose()).Inverse()
            ' DO1*Msᵀ*(Ms*Msᵀ)⁻¹ is the least-squares A minimizing ||A*Ms - DO1||. Inverting it
            ' gives the raw-to-ideal map that the next pass applies.
            MMinv_ko = DO1.Multiply(Ms.Transpose()).Multiply(DI).Inverse()
        Next 'jjk
        Return MMinv_ko
    End Function


#End Region
    ''' <summary>
    ''' Builds a 2x2 complex Jones matrix from a 4x4 Mueller matrix. Amplitudes come from square
    ''' roots of sums over the top-left 2x2 block, and phases come from complex combinations of the
    ''' other blocks. A Mueller matrix holds no overall phase, so one reference phase is fixed by
    ''' the branch below.
    ''' </summary>
    Public Shared Function mueller2jones(ByVal M As MathNet.Numerics.LinearAlgebra.Double.DenseMatrix) As System.Numerics.Complex(,)
        Dim Je(1, 1) As System.Numerics.Complex
        Dim t1 As System.Numerics.Complex
        Dim t2 As System.Numerics.Complex
        Dim t3 As System.Numerics.Complex
        Dim t4 As System.Numerics.Complex
        Dim r1 As System.Numerics.Complex
        Dim r2 As System.Numerics.Complex
        Dim r3 As System.Numerics.Complex
        Dim i As System.Numerics.Complex
        Dim temp As System.Numerics.Complex
        Dim B As System.Numerics.Complex
        Dim C As System.Numerics.Complex

        ' Identity example: t1 = sqrt(0.5*(1+0+0+1)) = 1, t4 = 1, and t2 = t3 = 0. A negative sum
        ' from noisy input gives an imaginary amplitude instead of an exception.
        t1 = System.Numerics.Complex.Sqrt(0.5 * (M.Item(0, 0) + M.Item(0, 1) + M.Item(1, 0) + M.Item(1, 1)))
        t2 = System.Numerics.Complex.Sqrt(0.5 * (M.Item(0, 0) - M.Item(0, 1) + M.Item(1, 0) - M.Item(1, 1)))
        t3 = System.Numerics.Complex.Sqrt(0.5 * (M.Item(0, 0) + M.Item(0, 1) - M.Item(1, 0) - M.Item(1, 1)))
        t4 = System.Numerics.Complex.Sqrt(0.5 * (M.Item(0, 0) - M.Item(0, 1) - M.Item(1, 0) + M.Item(1, 1)))

        ' The imaginary unit is parsed from text through the Math.NET extension.
        i = MathNet.Numerics.ComplexExtensions.ToComplex("0 + 1i")
        B = 0.5 * (M.Item(2, 2) + M.Item(3, 3) - (i * (M.Item(2, 3) - M.Item(3, 2))))
        C = 0.5 * (M.Item(0, 2) + M.Item(1, 2) + (i * (M.Item(0, 3) + M.Item(1, 3))))
        temp = 0.5 * (M.Item(2, 0) + M.Item(2, 1) - (i * (M.Item(3, 0) + M.Item(3, 1))))
        r2 = 0.5 * (M.Item(2, 2) - M.Item(3, 3) - (i * (M.Item(2, 3) + M.Item(3, 2))))
        r3 = 0.5 * (M.Item(0, 2) - M.Item(1, 2) + (i * (M.Item(0, 3) - M.Item(1, 3))))

        ' Chooses whichever of B or r2 has the larger magnitude as the phase reference, because
        ' the phase of a near-zero complex number is unreliable. For the identity, B = 1 and r2 =
        ' 0, so the first branch runs with r1 = 1 and Je becomes the 2x2 identity.
        If (System.Numerics.Complex.Abs(B) > System.Numerics.Complex.Abs(r2)) Then
            ' Half of B's phase goes to Je(0,0) and the conjugate half to Je(1,1), so the diagonal
            ' phases differ by B's phase.
            r1 = System.Numerics.Complex.Exp(i * 0.5 * B.Phase)

            Je(0, 0) = t1 * r1
            Je(1, 1) = t4 * System.Numerics.Complex.Conjugate(r1)
            Je(0, 1) = t2 * r1 * System.Numerics.Complex.Exp(i * C.Phase)
            Je(1, 0) = t3 * r1 * System.Numerics.Complex.Exp(i * temp.Phase)
        Else
            ' In the other branch, the half phase of -r2 is split between the off-diagonal terms,
            ' and the diagonal terms take their phases from temp and r3.
            r1 = System.Numerics.Complex.Exp((i * 0.5 * (-r2).Phase))
            Je(1, 0) = t3 * r1
            Je(0, 1) = -t2 * System.Numerics.Complex.Conjugate(r1)
            Je(0, 0) = t1 * r1 * System.Numerics.Complex.Exp(-i * temp.Phase)
            Je(1, 1) = t4 * r1 * System.Numerics.Complex.Exp(i * r3.Phase)
        End If
        Return Je
    End Function
    ''' <summary>
    ''' Takes column 0 of each matrix as a sample vector and normalizes it by its intensity. It then
    ''' forms the 3x3 covariance of the polarized parts about their mean and returns 3 times the
    ''' smallest singular value. Samples spread evenly over the whole unit sphere have covariance
    ''' I/3, giving 1. Samples confined to one plane through the mean give 0. Any zero intensity
    ''' makes the result NaN.
    ''' </summary>
    Public Shared Function getRandomization(ByRef Sout0 As List(Of MathNet.Numerics.LinearAlgebra.Double.DenseMatrix)) As Double
        Dim temp As MathNet.Numerics.LinearAlgebra.Double.DenseMatrix = New MathNet.Numerics.LinearAlgebra.Double.DenseMatrix(4, Sout0.Count)
        For i = 0 To Sout0.Count - 1

            ' Only column 0 of each matrix is read. Mueller matrices must therefore be at least 4
            ' rows high.
            temp.Item(0, i) = Sout0.Item(i).Item(0, 0)
            temp.Item(1, i) = Sout0.Item(i).Item(1, 0)
            temp.Item(2, i) = Sout0.Item(i).Item(2, 0)
            temp.Item(3, i) = Sout0.Item(i).Item(3, 0)
        Next

        Dim varvec1 As MathNet.Numerics.LinearAlgebra.Double.DenseVector = New MathNet.Numerics.LinearAlgebra.Double.DenseVector(Sout0.Count)
        For i = 0 To Sout0.Count - 1

            ' Rows 3, 2, 1 are divided before row 0, because row 0 is the divisor. Normalizing it
            ' first would set it to 1 and leave the other rows unscaled.
            temp.Item(3, i) = temp.Item(3, i) / temp.Item(0, i)
            temp.Item(2, i) = temp.Item(2, i) / temp.Item(0, i)
            temp.Item(1, i) = temp.Item(1, i) / temp.Item(0, i)
            temp.Item(0, i) = temp.Item(0, i) / temp.Item(0, i)
            ' Per-sample degree of polarization after normalization. This loop reads only the
            ' current sample.
            varvec1(i) = Math.Sqrt(Math.Pow(temp.Item(1, i), 2.0) + Math.Pow(temp.Item(2, i), 2.0) + Math.Pow(temp.Item(3, i), 2.0))
        Next

        Dim varvec2 As MathNet.Numerics.LinearAlgebra.Double.DenseVector = New Double(3) {}
        For i = 0 To Sout0.Count - 1
            varvec2(0) = varvec2(0) + temp.Item(0, i)
            varvec2(1) = varvec2(1) + temp.Item(1, i)
            varvec2(2) = varvec2(2) + temp.Item(2, i)
            varvec2(3) = varvec2(3) + temp.Item(3, i)
        Next

        Dim varvec3 As MathNet.Numerics.LinearAlgebra.Double.DenseVector = New Double(3) {}
        For i = 0 To 3
            ' Mean normalized vector over all samples. An empty list divides 0 by 0 here.
            varvec3(i) = varvec2(i) / Sout0.Count
        Next

        For i = 0 To Sout0.Count - 1
            temp.Item(0, i) = temp.Item(0, i) - varvec3(0)
            temp.Item(1, i) = temp.Item(1, i) - varvec3(1)
            temp.Item(2, i) = temp.Item(2, i) - varvec3(2)
            temp.Item(3, i) = temp.Item(3, i) - varvec3(3)
        Next i
        ' Row and column 0 are dropped because row 0 is all zeros after centering (every sample
        ' had 1 there). Only the covariance of the polarized parts remains.
        Dim var2x2 As MathNet.Numerics.LinearAlgebra.Double.DenseMatrix = temp.Multiply(temp.Transpose()).Divide(Sout0.Count).SubMatrix(1, 3, 1, 3)

        Dim mindegree As Double = varvec1.Minimum()

        Dim u3c As MathNet.Numerics.LinearAlgebra.Double.DenseVector = var2x2.Svd().S

        ' The covariance is symmetric positive semidefinite, so its singular values equal its
        ' eigenvalues. The smallest one is the variance along the least-spread direction, and the
        ' factor 3 scales a uniform sphere up to 1.
        Dim maxdP As Double = 3.0 * u3c.Minimum()

        Return maxdP
    End Function

    ''' <summary>
    ''' Runs the same calculation as the overload above, but on sample vectors directly instead of
    ''' on column 0 of matrices.
    ''' </summary>
    Public Shared Function getRandomization(ByRef Sout0 As List(Of MathNet.Numerics.LinearAlgebra.Double.DenseVector)) As Double
        Dim temp As MathNet.Numerics.LinearAlgebra.Double.DenseMatrix = New MathNet.Numerics.LinearAlgebra.Double.DenseMatrix(4, Sout0.Count)
        For i = 0 To Sout0.Count - 1

            temp.Item(0, i) = Sout0.Item(i).Item(0)
            temp.Item(1, i) = Sout0.Item(i).Item(1)
            temp.Item(2, i) = Sout0.Item(i).Item(2)
            temp.Item(3, i) = Sout0.Item(i).Item(3)
        Next

        Dim varvec1 As MathNet.Numerics.LinearAlgebra.Double.DenseVector = New MathNet.Numerics.LinearAlgebra.Double.DenseVector(Sout0.Count)
        For i = 0 To Sout0.Count - 1

            temp.Item(3, i) = temp.Item(3, i) / temp.Item(0, i)
            temp.Item(2, i) = temp.Item(2, i) / temp.Item(0, i)
            temp.Item(1, i) = temp.Item(1, i) / temp.Item(0, i)
            temp.Item(0, i) = temp.Item(0, i) / temp.Item(0, i)
            varvec1(i) = Math.Sqrt(Math.Pow(temp.Item(1, i), 2.0) + Math.Pow(temp.Item(2, i), 2.0) + Math.Pow(temp.Item(3, i), 2.0))
        Next

        Dim varvec2 As MathNet.Numerics.LinearAlgebra.Double.DenseVector = New Double(3) {}
        For i = 0 To Sout0.Count - 1
            varvec2(0) = varvec2(0) + temp.Item(0, i)
            varvec2(1) = varvec2(1) + temp.Item(1, i)
            varvec2(2) = varvec2(2) + temp.Item(2, i)
            varvec2(3) = varvec2(3) + temp.Item(3, i)
        Next

        Dim varvec3 As MathNet.Numerics.LinearAlgebra.Double.DenseVector = New Double(3) {}
        For i = 0 To 3
            varvec3(i) = varvec2(i) / Sout0.Count
        Next

        For i = 0 To Sout0.Count - 1
            temp.Item(0, i) = temp.Item(0, i) - varvec3(0)
            temp.Item(1, i) = temp.Item(1, i) - varvec3(1)
            temp.Item(2, i) = temp.Item(2, i) - varvec3(2)
            temp.Item(3, i) = temp.Item(3, i) - varvec3(3)
        Next i
        Dim var2x2 As MathNet.Numerics.LinearAlgebra.Double.DenseMatrix = temp.Multiply(temp.Transpose()).Divide(Sout0.Count).SubMatrix(1, 3, 1, 3)

        Dim mindegree As Double = varvec1.Minimum()

        Dim u3c As MathNet.Numerics.LinearAlgebra.Double.DenseVector = var2x2.Svd().S

        Dim maxdP As Double = 3.0 * u3c.Minimum()

        Return maxdP
    End Function

    ''' <summary>
    ''' Returns 10*log10 of the ratio between the largest and the smallest singular value. (cosh s +
    ''' sinh s)/(cosh s - sinh s) = e^(2s), and s = 0.5*ln(σ0/σ3). For example, σ0 = 2 and σ3 = 0.5
    ''' give s ≈ 0.693 and a ratio of 4, which is ≈ 6.02 dB. A zero σ3 gives Infinity rather than an
    ''' exception.
    ''' </summary>
    Public Shared Function MuellerJones2PDL(ByVal mMuellerJones As MathNet.Numerics.LinearAlgebra.Double.DenseMatrix) As Double
        Dim result As Double = 0.0
        Dim EW As MathNet.Numerics.LinearAlgebra.Double.DenseMatrix
        Dim skalar As Double
        Try
            ' Math.NET returns singular values in descending order on W's diagonal, so W(0,0) is
            ' the largest and W(3,3) the smallest. The matrix must be 4x4 or larger.
            EW = mMuellerJones.Svd().W
        Catch ex As Exception
            MsgBox(ex.ToString)
        End Try
        Try
            skalar = 0.5 * Math.Log(EW(0, 0) / EW(3, 3))
        Catch ex As Exception
            MsgBox(ex.ToString)
        End Try
        Try
            result = 10 * Math.Log10((Math.Cosh(skalar) + Math.Sinh(skalar)) / (Math.Cosh(skalar) - Math.Sinh(skalar)))
        Catch ex As Exception
            MsgBox(ex.ToString)
        End Try

        Return result
    End Function

    ''' <summary>
    ''' Flattens in column-major order: element (i,j) goes to j*rows+i, so a 2x2 [[a,b],[c,d]]
    ''' becomes {a,c,b,d}. This differs from the row-major indexing of DoubleArr2File. Returns False
    ''' and leaves arr untouched when arr is too short.
    ''' </summary>
    Public Shared Function DenseMatrix2Double(ByRef MM As MathNet.Numerics.LinearAlgebra.Double.DenseMatrix, ByRef arr As Double()) As Boolean
        Dim rows As Integer = MM.RowCount
        Dim columns As Integer = MM.ColumnCount

        If arr.Length >= rows * columns Then
            For j As Integer = 0 To columns - 1
                For i As Integer = 0 To rows - 1
                    arr(j * rows + i) = MM(i, j)
                Next
            Next
            Return True
        Else
            Return False
        End If

    End Function

    ''' <summary>
    ''' Inverse of DenseMatrix2Double, filling column by column from j*rows+i.
    ''' </summary>
    Public Shared Function Double2DenseMatrix(ByRef arr As Double(), _
                                                         ByVal rows As Integer, _
                                                         ByVal columns As Integer) As MathNet.Numerics.LinearAlgebra.Double.DenseMatrix
        'this function returns a DenseMatrix

        Dim MM As MathNet.Numerics.LinearAlgebra.Double.DenseMatrix = New MathNet.Numerics.LinearAlgebra.Double.DenseMatrix(rows, columns)

        ' When arr is too short, the freshly created all-zero matrix of the requested size is
        ' returned without any signal.
        If arr.Length >= rows * columns Then
            For j As Integer = 0 To columns - 1
                For i As Integer = 0 To rows - 1
                    MM(i, j) = arr(j * rows + i)
                Next
            Next
        End If
        Return MM
    End Function

    ''' <summary>
    ''' Embeds a 3x3 matrix in the lower-right block of a 4x4 matrix with 1 at (0,0) and zeros
    ''' elsewhere in row and column 0. The intensity component therefore passes unchanged, and G
    ''' acts only on components 1..3. G must be at least 3x3.
    ''' </summary>
    Public Shared Function rotation2Mueller(ByVal G As MathNet.Numerics.LinearAlgebra.Double.DenseMatrix) As MathNet.Numerics.LinearAlgebra.Double.DenseMatrix

        Dim mMuellerRotation As MathNet.Numerics.LinearAlgebra.Double.DenseMatrix = New MathNet.Numerics.LinearAlgebra.Double.DenseMatrix(4, 4)

        mMuellerRotation(0, 0) = 1.0
        mMuellerRotation(0, 1) = 0.0
        mMuellerRotation(0, 2) = 0.0
        mMuellerRotation(0, 3) = 0.0

        mMuellerRotation(1, 0) = 0.0
        mMuellerRotation(1, 1) = G(0, 0)
        mMuellerRotation(1, 2) = G(0, 1)
        mMuellerRotation(1, 3) = G(0, 2)


        mMuellerRotation(2, 0) = 0.0
        mMuellerRotation(2, 1) = G(1, 0)
        mMuellerRotation(2, 2) = G(1, 1)
        mMuellerRotation(2, 3) = G(1, 2)


        mMuellerRotation(3, 0) = 0.0
        mMuellerRotation(3, 1) = G(2, 0)
        mMuellerRotation(3, 2) = G(2, 1)
        mMuellerRotation(3, 3) = G(2, 2)

        Return mMuellerRotation

    End Function


    ''' <summary>
    ''' Returns Sga times a block-diagonal matrix. The top block [[cosh γ, sinh γ],[sinh γ, cosh γ]]
    ''' couples components 0 and 1, and the bottom block turns components 2 and 3 by angle delta.
    ''' For γ = atanh(0.5), cosh ≈ 1.155 and sinh ≈ 0.577, so an input of (1,0,0,0) leaves with
    ''' polarized fraction tanh γ = 0.5. γ = 0 and delta = 0 give Sga times the identity.
    ''' </summary>
    Public Shared Function muellerPPPS(ByVal Sga As Double, ByVal gamma As Double, ByVal delta As Double) As MathNet.Numerics.LinearAlgebra.Double.DenseMatrix

        Dim Tga As Double = Math.Cosh(gamma)
        Dim song As Double = Math.Sinh(gamma)
        Dim cos2om As Double = Math.Cos(delta)
        Dim snd2om As Double = Math.Sin(delta)
        'Mueller-Matrix generieren
        Dim DSMueller As MathNet.Numerics.LinearAlgebra.Double.DenseMatrix = New MathNet.Numerics.LinearAlgebra.Double.DenseMatrix(4, 4)

        DSMueller(0, 0) = Tga
        DSMueller(0, 1) = song
        DSMueller(0, 2) = 0.0
        DSMueller(0, 3) = 0.0

        DSMueller(1, 0) = song
        DSMueller(1, 1) = Tga
        DSMueller(1, 2) = 0.0
        DSMueller(1, 3) = 0.0

        DSMueller(2, 0) = 0.0
        DSMueller(2, 1) = 0.0
        DSMueller(2, 2) = cos2om
        DSMueller(2, 3) = -snd2om

        DSMueller(3, 0) = 0.0
        DSMueller(3, 1) = 0.0
        DSMueller(3, 2) = snd2om
        DSMueller(3, 3) = cos2om

        ' Multiply with a scalar returns a new scaled matrix, so the whole matrix, including the
        ' intensity row, scales by Sga.
        Return DSMueller.Multiply(Sga)

    End Function

    ''' <summary>
    ''' Standard right-handed 3D cross product. For example, (1,0,0)×(0,1,0) = (0,0,1). Only indices
    ''' 0..2 are read, so the inputs need at least three entries.
    ''' </summary>
    Public Shared Function CrossProduct(ByVal a As MathNet.Numerics.LinearAlgebra.Double.DenseVector, _
                                        ByVal b As MathNet.Numerics.LinearAlgebra.Double.DenseVector) As MathNet.Numerics.LinearAlgebra.Double.DenseVector

        Dim result As MathNet.Numerics.LinearAlgebra.Double.DenseVector = MathNet.Numerics.LinearAlgebra.Double.DenseVector.Create(3, 0.0)
        result(0) = a(1) * b(2) - a(2) * b(1)
        result(1) = a(2) * b(0) - a(0) * b(2)
        result(2) = a(0) * b(1) - a(1) * b(0)
        Return result

    End Function

    ''' <summary>
    ''' Euclidean length over every entry of x. An empty vector gives 0.
    ''' </summary>
    Public Shared Function Norm(ByVal x As MathNet.Numerics.LinearAlgebra.Double.DenseVector) As Double
        Dim result As Double = 0.0

        For i As Integer = 0 To x.Count - 1
            result = result + Math.Pow(x(i), 2.0)
        Next


        result = Math.Sqrt(result)

        Return result
    End Function

#Region "Mueller-Calibration"
    ''' <summary>
    ''' Builds a 3x3 matrix whose third column is vektor3 and whose first two columns complete a
    ''' right-handed frame: v1×v2 = vektor3. The frame is orthonormal only when vektor3 is a unit
    ''' vector, which muellerPDL ensures. For example, vektor3 = (0,0,1) picks axis 0, giving v2 =
    ''' (0,1,0) and v1 = (1,0,0), so the result is the identity.
    ''' </summary>
    Public Shared Function Y_Yinv_(ByVal vektor3 As MathNet.Numerics.LinearAlgebra.Double.DenseVector) As MathNet.Numerics.LinearAlgebra.Double.DenseMatrix

        Dim v1 As MathNet.Numerics.LinearAlgebra.Double.DenseVector
        Dim v2 As MathNet.Numerics.LinearAlgebra.Double.DenseVector

        Dim result3x3 As MathNet.Numerics.LinearAlgebra.Double.DenseMatrix = New MathNet.Numerics.LinearAlgebra.Double.DenseMatrix(3, 3)
        Dim nn1 As Integer
        ' Starting mi at 2.0 lets any component below 2 in magnitude win. Because of the strict <,
        ' ties keep the earliest index.
        Dim mi As Double = 2.0
        Dim ex As Double = 0.0
        Dim ma As Double = 0.0
        Dim nn1n As Double = 0.0
        For j As Integer = 0 To 2
            ex = Math.Abs(vektor3(j))
            If ex < mi Then
                mi = ex
                nn1 = j
            End If
            nn1n = Math.Abs(vektor3(j)) 'nn1n nur als Test
            If nn1n > ma Then
                ma = nn1n
            End If

        Next
        ' The unit axis along the smallest component is the one least parallel to vektor3, which
        ' keeps the cross product below well away from zero length.
        v1 = MathNet.Numerics.LinearAlgebra.Double.DenseVector.Create(3, 0.0)
        v1(nn1) = 1.0
        v2 = CrossProduct(vektor3, v1)
        ' Normalizing v2 makes v1 below a unit vector as well whenever vektor3 is a unit vector,
        ' since v2 is then perpendicular to it.
        v2 = v2 / Norm(v2)
        ' v2×vektor3 completes the frame. With this order, v1×v2 = vektor3 and the determinant is
        ' +1.
        v1 = CrossProduct(v2, vektor3)

        result3x3(0, 0) = v1(0)
        result3x3(0, 1) = v2(0)
        result3x3(0, 2) = vektor3(0)
        result3x3(1, 0) = v1(1)
        result3x3(1, 1) = v2(1)
        result3x3(1, 2) = vektor3(1)
        result3x3(2, 0) = v1(2)
        result3x3(2, 1) = v2(2)
        result3x3(2, 2) = vektor3(2)

        Return result3x3

    End Function
#End Region
#Region "Auszug Sub MuellerKorrByRef"
    ''' <summary>
    ''' Replaces each matrix in mMuellerArr with matrix*reference⁻¹, pairing by position. The
    ''' reference's effect is thereby removed from the input side. The caller's list variable is
    ''' pointed at a new list. When the counts differ, nothing changes and no signal is given. A
    ''' singular reference makes Inverse produce non-finite entries.
    ''' </summary>
    Public Shared Sub MuellerKorrByRef(ByRef mMuellerArr As List(Of MathNet.Numerics.LinearAlgebra.Double.DenseMatrix), ByRef mMuellerRefArr As List(Of MathNet.Numerics.LinearAlgebra.Double.DenseMatrix))

        Dim expected_divisor As Boolean = mMuellerArr.Count = mMuellerRefArr.Count

        If expected_divisor Then

            'list for corrected Mueller matrices
            Dim mMuellerCorrArr As List(Of MathNet.Numerics.LinearAlgebra.Double.DenseMatrix) = New List(Of MathNet.Numerics.LinearAlgebra.Double.DenseMatrix)
            mMuellerCorrArr.Clear()
            Dim counter As Integer = 0
            For Each currentMueller As MathNet.Numerics.LinearAlgebra.Double.DenseMatrix In mMuellerArr
                Dim mMuelleri As MathNet.Numerics.LinearAlgebra.Double.DenseMatrix = MathNet.Numerics.LinearAlgebra.Double.DenseMatrix.Create(4, 4, 0.0)
                ' Copies into a fresh 4x4 matrix so that the caller's original matrix objects are
                ' not altered. CopyTo needs matching dimensions, so inputs must be 4x4.
                currentMueller.CopyTo(mMuelleri)
                Dim mMuellerRefInv As MathNet.Numerics.LinearAlgebra.Double.DenseMatrix = mMuellerRefArr(counter).Inverse()
                ' Right-multiplies by the inverse. The order matters because the product is not
                ' commutative.
                mMuelleri = mMuelleri.Multiply(mMuellerRefInv)
                mMuellerCorrArr.Add(mMuelleri)
                counter = counter + 1

            Next currentMueller

            ' Works because the parameter is ByRef. The caller sees the new list, and the old
            ' list's matrices remain unchanged.
            mMuellerArr = mMuellerCorrArr

        End If


    End Sub
#End Region

    ''' <summary>
    ''' Builds Tga*R*P*Rᵀ, where P = muellerPPPS(Tga, gamma, delta) acts along component 1 and R
    ''' rotates that axis onto the direction of v. The result is the same effect aligned with v. For
    ''' example, v = (0,0,1) and gamma = atanh(0.5) with scale 1 give entries (0,3) = (3,0) ≈ 0.577
    ''' and (0,0) ≈ 1.155. A zero v divides by zero.
    ''' </summary>
    Public Shared Function muellerPDL(ByVal v As MathNet.Numerics.LinearAlgebra.Double.DenseVector, ByVal gamma As Double, ByVal Tga As Double, ByVal delta As Double) As MathNet.Numerics.LinearAlgebra.Double.DenseMatrix

        'codes the eigenvectors into a 4x4 matrix
        Dim vl As Double = Math.Sqrt(Math.Pow(v(0), 2.0) + Math.Pow(v(1), 2.0) + Math.Pow(v(2), 2.0))

        ' Passing the normalized v keeps the frame orthonormal. v ends up as the third column.
        Dim retPDL As MathNet.Numerics.LinearAlgebra.Double.DenseMatrix = Y_Yinv_(v / vl)

        'PPPS-matrix: 
        Dim DSMueller As MathNet.Numerics.LinearAlgebra.Double.DenseMatrix = muellerPPPS(Tga, gamma, delta)

        'matrix bringing PPPS into PDL
        Dim V1 As MathNet.Numerics.LinearAlgebra.Double.DenseMatrix = New MathNet.Numerics.LinearAlgebra.Double.DenseMatrix(3, 3)
        ' Reorders the columns to (v, v1, v2). This is a cyclic shift, so the determinant stays
        ' +1, and the rotation now maps axis 1 onto v.
        V1.Item(0, 0) = retPDL.Item(0, 2)
        V1.Item(1, 0) = retPDL.Item(1, 2)
        V1.Item(2, 0) = retPDL.Item(2, 2)

        V1.Item(0, 1) = retPDL.Item(0, 0)
        V1.Item(1, 1) = retPDL.Item(1, 0)
        V1.Item(2, 1) = retPDL.Item(2, 0)

        V1.Item(0, 2) = retPDL.Item(0, 1)
        V1.Item(1, 2) = retPDL.Item(1, 1)
        V1.Item(2, 2) = retPDL.Item(2, 1)

        retPDL = V1

        Dim result4x4 As MathNet.Numerics.LinearAlgebra.Double.DenseMatrix = New MathNet.Numerics.LinearAlgebra.Double.DenseMatrix(4, 4)
        result4x4 = rotation2Mueller(retPDL)

        ' The sandwich R*P*Rᵀ with an orthogonal R keeps the eigenvalues of P and only turns its
        ' preferred axis. Row and column 0 of R are (1,0,0,0), so intensity is not mixed into the
        ' rotation.
        Return result4x4.Multiply(DSMueller.Multiply(result4x4.Transpose()))



    End Function


    ''' <summary>
    ''' Same cross product as CrossProduct. A wrong length only shows a message box and the method
    ''' continues: longer vectors use their first three entries, and shorter ones throw on indexing.
    ''' </summary>
    Public Shared Function fCross(ByVal vLeft As MathNet.Numerics.LinearAlgebra.Double.DenseVector, ByVal vright As MathNet.Numerics.LinearAlgebra.Double.DenseVector) As MathNet.Numerics.LinearAlgebra.Double.DenseVector

        If vLeft.Count <> 3 Or vright.Count <> 3 Then
            MessageBox.Show("Error! Vectors must have length 3")
        End If

        Dim Vret As MathNet.Numerics.LinearAlgebra.Double.DenseVector = New MathNet.Numerics.LinearAlgebra.Double.DenseVector(3)
        Vret(0) = vLeft(1) * vright(2) - vLeft(2) * vright(1)
        Vret(1) = -vLeft(0) * vright(2) + vLeft(2) * vright(0)
        Vret(2) = vLeft(0) * vright(1) - vLeft(1) * vright(0)

        Return Vret

    End Function

    ''' <summary>
    ''' Rodrigues rotation matrix for angle p about axis v, which must already be a unit vector
    ''' because it is not normalized here. For example, v = (0,0,1) and p = π/2 give
    ''' [[0,-1,0],[1,0,0],[0,0,1]], which turns x onto y.
    ''' </summary>
    Public Shared Function fRotationOfvp(ByVal v As MathNet.Numerics.LinearAlgebra.Double.DenseVector, ByVal p As Double) As MathNet.Numerics.LinearAlgebra.Double.DenseMatrix


        Dim rip As MathNet.Numerics.LinearAlgebra.Double.DenseMatrix = New MathNet.Numerics.LinearAlgebra.Double.DenseMatrix(3)

        Dim ux As Double = v.Item(0)
        Dim uy As Double = v.Item(1)
        Dim uz As Double = v.Item(2)
        Dim snw As Double = Math.Sin(p)
        Dim csw As Double = Math.Cos(p)
        Dim cst As Double = 1 - csw
        Dim xs As Double = ux * cst
        Dim ys As Double = uy * cst
        Dim zs As Double = uz * cst
        Dim xx As Double = ux * xs
        Dim yy As Double = uy * ys
        Dim zz As Double = uz * zs
        Dim xy As Double = ux * ys
        Dim yz As Double = uy * zs
        Dim zx As Double = uz * xs
        Dim xsn As Double = ux * snw
        Dim ysn As Double = uy * snw
        Dim zsn As Double = uz * snw

        ' Each entry is rounded to Single before being stored, so R*Rᵀ differs from the identity
        ' by about 1e-7.
        rip.Item(0, 0) = CType((xx + csw), Single)
        rip.Item(0, 1) = CType((xy - zsn), Single)
        rip.Item(0, 2) = CType((zx + ysn), Single)
        rip.Item(1, 0) = CType((xy + zsn), Single)
        rip.Item(1, 1) = CType((yy + csw), Single)
        rip.Item(1, 2) = CType((yz - xsn), Single)
        rip.Item(2, 0) = CType((zx - ysn), Single)
        rip.Item(2, 1) = CType((yz + xsn), Single)
        rip.Item(2, 2) = CType((zz + csw), Single)

        Return rip

    End Function

    ''' <summary>
    ''' Splits a 3x3 rotation MER into a rotation SBA about an axis perpendicular to component 1,
    ''' plus a remainder PS whose first row becomes (1,0,0) up to Single rounding. With invert = 0,
    ''' MER = PS*SBA. With invert &gt; 0 the work is done on the transpose and the outputs are
    ''' transposed back, so MER = SBA*PS. retPS is PS's turning angle about component 1.
    ''' </summary>
    Public Shared Sub fER2PSxSBA(ByVal MER As MathNet.Numerics.LinearAlgebra.Double.DenseMatrix, ByVal invert As Integer, ByRef PS As MathNet.Numerics.LinearAlgebra.Double.DenseMatrix, ByRef SBA As MathNet.Numerics.LinearAlgebra.Double.DenseMatrix, ByRef retPS As Double, ByRef retSBA As Double, ByRef ev3SBA As MathNet.Numerics.LinearAlgebra.Double.DenseVector)

        ' Transposing swaps the side on which SBA is split off. The final block below undoes the
        ' transpose.
        If invert > 0 Then
            MER = MER.Transpose()
        End If

        Dim ev1ER As MathNet.Numerics.LinearAlgebra.Double.DenseVector = MER.Row(0)

        Dim ev1 As MathNet.Numerics.LinearAlgebra.Double.DenseVector = MathNet.Numerics.LinearAlgebra.Double.DenseVector.OfArray(New Double() {1.0, 0.0, 0.0})
        'special case: no rotation which would combine whole Mueller matrix into depolariser:
        ev3SBA = fCross(ev1ER, ev1)

        ' If the first row of MER is ±(1,0,0), the cross product is zero, so the y axis is used
        ' instead. retSBA then comes out as 0 or π.
        If ev3SBA.Norm(2.0) > 0 Then
            ev3SBA = ev3SBA / CType(ev3SBA.Norm(2.0), Single)
        Else
            ev3SBA = MathNet.Numerics.LinearAlgebra.Double.DenseVector.OfArray(New Double() {0.0, 1.0, 0.0})
        End If

        ' e1×ev3SBA is perpendicular to both, so e1 and ev2 span the plane in which the first row
        ' of MER lies.
        Dim ev2 As MathNet.Numerics.LinearAlgebra.Double.DenseVector = fCross(MathNet.Numerics.LinearAlgebra.Double.DenseVector.OfArray(New Double() {1.0, 0.0, 0.0}), ev3SBA)

        Dim GG As Double = ev2.DotProduct(ev1ER)

        Dim FF As Double = ev1ER(0)

        Dim tempComplexC As System.Numerics.Complex = MathNet.Numerics.ComplexExtensions.ToComplex(ev1ER(0).ToString() + "+" + ev2.DotProduct(ev1ER).ToString() + "i")
        ' Angle of the first row of MER within the (e1, ev2) plane. For example, row (0,1,0) gives
        ' ev3SBA = (0,0,-1) and ev2 = (0,1,0), so the angle is π/2. The rotation by π/2 about
        ' (0,0,-1) then maps (0,1,0) back to (1,0,0).
        retSBA = System.Math.Atan2(ev2.DotProduct(ev1ER), ev1ER(0))

        SBA = fRotationOfvp(ev3SBA, retSBA)

        ' Since SBA carries the first row of MER onto e1, MER*SBAᵀ has first row (1,0,0). Being
        ' orthogonal, it then has first column (1,0,0) too.
        PS = MER.Multiply(SBA.Transpose())

        Dim tempComplexD As System.Numerics.Complex = MathNet.Numerics.ComplexExtensions.ToComplex(PS(1, 1).ToString() + "+" + PS(2, 1).ToString() + "i")
        retPS = tempComplexD.Phase


        ' Angle of PS in the plane of components 2 and 3, in (-π, π].
        retPS = System.Math.Atan2(PS(2, 1), PS(1, 1))

        ' Transposes PS and SBA back for the inverted case. retPS and the axis are negated because
        ' the transpose of a rotation turns the opposite way.
        If invert > 0 Then
            PS = PS.Transpose
            retPS = -retPS
            SBA = SBA.Transpose
            ev3SBA = -ev3SBA
        End If

    End Sub

    ''' <summary>
    ''' Returns a non-depolarizing approximation of a 4x4 Mueller matrix. The matrix is expanded in
    ''' the four 2x2 basis matrices of sigma into a 4x4 Hermitian matrix H = 0.5*Σ
    ''' M(a,k)*conj(σa)⊗σk. H is then replaced by the rank-one part λ*v*vᴴ of the eigenpair stored
    ''' at index 3 and mapped back with the same basis. The output is real and rounded to Single per
    ''' entry.
    ''' </summary>
    Public Shared Function NichtDepolarisierend(ByVal xMueller As MathNet.Numerics.LinearAlgebra.Double.DenseMatrix) As MathNet.Numerics.LinearAlgebra.Double.DenseMatrix

        Dim R4x4 As MathNet.Numerics.LinearAlgebra.Double.DenseMatrix = MathNet.Numerics.LinearAlgebra.Double.DenseMatrix.Create(4, 4, 0.0)

        ' reale 4-dim qubits - basis
        Dim sigma As System.Numerics.Complex(,,) = {{{1, 0}, {0, 1}}, _
                                                    {{1, 0}, {0, -1}}, _
                                                    {{0, 1}, {1, 0}}, _
                                                    {{0, MathNet.Numerics.ComplexExtensions.ToComplex("0 - 1i")}, {MathNet.Numerics.ComplexExtensions.ToComplex("0 + 1i"), 0}}}


        ' Accumulator for H. Each term is a 4x4 Kronecker product weighted by one Mueller entry.
        Dim matSum As MathNet.Numerics.LinearAlgebra.Complex.DenseMatrix = MathNet.Numerics.LinearAlgebra.Complex.DenseMatrix.Create(4, 4, 0)
        Dim vecEig As MathNet.Numerics.LinearAlgebra.Complex.DenseVector
        Dim matEig As MathNet.Numerics.LinearAlgebra.Complex.DenseMatrix

        For a As Integer = 0 To 3
            For k As Integer = 0 To 3

                Dim sigma_f(1, 1) As System.Numerics.Complex
                Dim sigma_g(1, 1) As System.Numerics.Complex

                For i As Integer = 0 To 1
                    For j As Integer = 0 To 1
                        sigma_f(i, j) = sigma(a, i, j)
                        sigma_g(i, j) = sigma(k, i, j)
                    Next
                Next

                Dim mat_sigma_f As MathNet.Numerics.LinearAlgebra.Complex.DenseMatrix = MathNet.Numerics.LinearAlgebra.Complex.DenseMatrix.OfArray(sigma_f)
                Dim mat_sigma_g As MathNet.Numerics.LinearAlgebra.Complex.DenseMatrix = MathNet.Numerics.LinearAlgebra.Complex.DenseMatrix.OfArray(sigma_g)

                ' xMueller.At(a,k) selects the weight, so row a pairs with the conjugated basis
                ' matrix and column k with the plain one.
                matSum = matSum.Add(mat_sigma_f.Conjugate().KroneckerProduct(mat_sigma_g).Multiply(xMueller.At(a, k)))

            Next
        Next

        matSum = matSum.Multiply(0.5)

        vecEig = matSum.Evd().EigenValues
        matEig = matSum.Evd().EigenVectors

        ' Outer product of the retained eigenvector with its conjugate, scaled by its eigenvalue.
        ' A rank-one H corresponds to a Mueller matrix that does not depolarize.
        matSum = matEig.Column(3).ToColumnMatrix().Multiply(matEig.Column(3).ToRowMatrix().Conjugate()).Multiply(vecEig(3))

        Dim vecSum As MathNet.Numerics.LinearAlgebra.Complex.DenseVector

        For c As Integer = 0 To 3
            For d As Integer = 0 To 3

                Dim sigma_f(1, 1) As System.Numerics.Complex
                Dim sigma_g(1, 1) As System.Numerics.Complex

                For i As Integer = 0 To 1
                    For j As Integer = 0 To 1
                        sigma_f(i, j) = sigma(c, i, j)
                        sigma_g(i, j) = sigma(d, i, j)

                    Next
                Next

                Dim mat_sigma_f As MathNet.Numerics.LinearAlgebra.Complex.DenseMatrix = MathNet.Numerics.LinearAlgebra.Complex.DenseMatrix.OfArray(sigma_f)
                Dim mat_sigma_g As MathNet.Numerics.LinearAlgebra.Complex.DenseMatrix = MathNet.Numerics.LinearAlgebra.Complex.DenseMatrix.OfArray(sigma_g)

                vecSum = mat_sigma_f.KroneckerProduct(mat_sigma_g.Conjugate()).ColumnSums()

                ' Sums all entries of the element-wise product of H with σc⊗conj(σd), which
                ' inverts the expansion above. Only the real part is kept because the Mueller
                ' entries are real.
                R4x4(c, d) = CType(matSum.PointwiseMultiply(mat_sigma_f.KroneckerProduct(mat_sigma_g.Conjugate())).ColumnSums().Sum().Real, Single)


            Next
        Next


        ' This factor of 0.5 matches the one used to build H, so the expansion and the inversion
        ' round-trip.
        R4x4 = R4x4.Multiply(0.5)

        Return R4x4


    End Function

    ''' <summary>
    ''' Decomposes MM into Fout*PP*Fin after first replacing it with its non-depolarizing
    ''' approximation. Fin and Fout are orthogonal and PP is symmetric, with an upper 2x2
    ''' cosh/sinh-like block. The 3x3 blocks of Fin and Fout are then each split by fER2PSxSBA.
    ''' Results return through the ByRef parameters in this order: total angle, PP times the middle
    ''' rotations, the middle rotation, the input-side rotation, the output-side rotation, and PP.
    ''' </summary>
    Public Shared Sub fMSplit(ByVal MM As MathNet.Numerics.LinearAlgebra.Double.DenseMatrix, ByRef retPS As Double, ByRef PPPS As MathNet.Numerics.LinearAlgebra.Double.DenseMatrix, ByRef PS As MathNet.Numerics.LinearAlgebra.Double.DenseMatrix, ByRef SBA1 As MathNet.Numerics.LinearAlgebra.Double.DenseMatrix, ByRef SBA2 As MathNet.Numerics.LinearAlgebra.Double.DenseMatrix, ByRef PP As MathNet.Numerics.LinearAlgebra.Double.DenseMatrix)
        ' The SVD below works on this approximation, not on MM itself.
        Dim Kronecker As MathNet.Numerics.LinearAlgebra.Double.DenseMatrix = NichtDepolarisierend(MM)
        'function for PPPS decomposition

        Dim SpinSphere As MathNet.Numerics.LinearAlgebra.Factorization.Svd(Of Double) = Kronecker.Svd(True)

        Dim mW As MathNet.Numerics.LinearAlgebra.Matrix(Of Double) = SpinSphere.W
        Dim mU As MathNet.Numerics.LinearAlgebra.Matrix(Of Double) = SpinSphere.U
        Dim mVT As MathNet.Numerics.LinearAlgebra.Matrix(Of Double) = SpinSphere.VT
        Dim vS As MathNet.Numerics.LinearAlgebra.Vector(Of Double) = SpinSphere.S
        Dim Rot As MathNet.Numerics.LinearAlgebra.Double.DenseMatrix = MathNet.Numerics.LinearAlgebra.Double.DenseMatrix.Create(4, 4, 0.0)

        ' Fixed orthogonal matrix that mixes singular directions 0 and 3 with weights ±1/√2 and
        ' places 1 and 2 at positions 3 and 2. With K = U*W*Vᵀ, K =
        ' (U*Rotᵀ)*(Rot*W*Rotᵀ)*(Rot*Vᵀ). The Single cast makes Rot orthogonal only to about 1e-7.
        Rot(0, 0) = CType((1.0 / Math.Sqrt(2.0)), Single)
        Rot(0, 3) = CType((1.0 / Math.Sqrt(2.0)), Single)
        Rot(1, 0) = CType((1.0 / Math.Sqrt(2.0)), Single)
        Rot(1, 3) = CType(-(1.0 / Math.Sqrt(2.0)), Single)
        Rot(2, 2) = 1.0
        Rot(3, 1) = 1.0
        ' Flipping a column of Rot is Rot times a diagonal ±1 matrix, which commutes with W. PP
        ' therefore stays the same while the signs of Fin and Fout follow U.
        If mU.Item(0, 0) < 0.0 Then
            For i As Integer = 0 To 3
                Rot.Item(i, 0) = Rot.Item(i, 0) * -1.0
            Next
        End If
        If mU.Item(0, 3) < 0.0 Then
            For i As Integer = 0 To 3
                Rot.Item(i, 3) = Rot.Item(i, 3) * -1.0
            Next
        End If
        Dim Fin As MathNet.Numerics.LinearAlgebra.Double.DenseMatrix = Rot.Multiply(mVT)
        ' After the loop all of row 3 of Rot is negated, so Fin = Rot*Vᵀ has a positive
        ' determinant. PP's row-3 off-diagonal entries are zero, so PP is not changed by this
        ' flip.
        If Fin.Determinant < 0.0 Then
            For i As Integer = 0 To 3
                Rot.Item(3, i) = Rot.Item(3, i) * -1.0
                Fin = Rot.Multiply(mVT)
            Next
        End If

        ' Fout = U*Rotᵀ completes the product K = Fout*PP*Fin.
        Dim Fout As MathNet.Numerics.LinearAlgebra.Double.DenseMatrix = mU.Multiply(Rot.Transpose())

        ' With singular values w0..w3, PP(0,0) = PP(1,1) = (w0+w3)/2, PP(0,1) = PP(1,0) =
        ' (w0-w3)/2, PP(2,2) = w2 and PP(3,3) = w1. For example, w0 = 3 and w3 = 1 give 2 and 1,
        ' which is the 2*[[cosh,sinh],[sinh,cosh]] shape with tanh = 0.5.
        PP = Rot.Multiply(mW.Multiply(Rot.Transpose()))


        ' check if matrix is already in PDL-form
        ' and extract corresponding S2

        Dim Fintemp_1 As MathNet.Numerics.LinearAlgebra.Double.DenseVector = Fin.Column(0)
        Dim Fintemp_2 As MathNet.Numerics.LinearAlgebra.Double.DenseVector = Fin.Row(0)
        Dim Fouttemp_1 As MathNet.Numerics.LinearAlgebra.Double.DenseVector = Fout.Column(0)
        Dim Fouttemp_2 As MathNet.Numerics.LinearAlgebra.Double.DenseVector = Fout.Row(0)
        Dim compare As MathNet.Numerics.LinearAlgebra.Double.DenseVector = MathNet.Numerics.LinearAlgebra.Double.DenseVector.OfArray(New Double() {1.0, 0, 0, 0})
        ' L1 spread of the singular values about their mean. A value near zero means all four are
        ' equal, so the SVD directions are arbitrary.
        Dim eigenvaluediff As Double = vS.Subtract(vS.Sum() / 4.0).Norm(1.0)
        ' When Fin and Fout already have e1 as first row and column and the singular values are
        ' all equal, Fin is reset to the identity. Fout is then recomputed as K*Fin⁻¹*PP⁻¹ so that
        ' the product still equals K.
        If ((Fintemp_1.Subtract(compare).Norm(1.0) + Fintemp_2.Subtract(compare).Norm(1.0) + Fouttemp_1.Subtract(compare).Norm(1.0) + Fouttemp_2.Subtract(compare).Norm(1.0)) < (10 ^ -10) And eigenvaluediff < (10 ^ -10)) Then

            Fin = MathNet.Numerics.LinearAlgebra.Double.DenseMatrix.CreateDiagonal(4, 4, 1.0)
            Fout = Kronecker.Multiply(Fin.Inverse()).Multiply(PP.Inverse())

        End If

        '###################################################

        Dim CalOut As MathNet.Numerics.LinearAlgebra.Double.DenseMatrix = MathNet.Numerics.LinearAlgebra.Double.DenseMatrix.Create(3, 3, 0.0)
        Dim ret1 As Double
        Dim ret2 As Double
        Dim ev3 As MathNet.Numerics.LinearAlgebra.Double.DenseVector = New MathNet.Numerics.LinearAlgebra.Double.DenseVector(3)
        ' Fin's 3x3 block is split as CalOut*SBA1, with invert = 0. This needs Fin's row and
        ' column 0 to be (1,0,0,0) for the block to be a rotation.
        fER2PSxSBA(Fin.SubMatrix(1, 3, 1, 3), 0, CalOut, SBA1, ret1, ret2, ev3)

        Dim newRot As MathNet.Numerics.LinearAlgebra.Double.DenseMatrix = SBA1.InsertRow(0, MathNet.Numerics.LinearAlgebra.Double.DenseVector.OfArray(New Double() {0, 0, 0})).InsertColumn(0, MathNet.Numerics.LinearAlgebra.Double.DenseVector.OfArray(New Double() {1, 0, 0, 0}))
        Dim newCalOut As MathNet.Numerics.LinearAlgebra.Double.DenseMatrix = CalOut.InsertRow(0, MathNet.Numerics.LinearAlgebra.Double.DenseVector.OfArray(New Double() {0, 0, 0})).InsertColumn(0, MathNet.Numerics.LinearAlgebra.Double.DenseVector.OfArray(New Double() {1, 0, 0, 0}))
        Dim CalIn As MathNet.Numerics.LinearAlgebra.Double.DenseMatrix = MathNet.Numerics.LinearAlgebra.Double.DenseMatrix.Create(3, 3, 0.0)
        Dim ret1rev As Double
        Dim ret2rev As Double
        Dim ev3rev As MathNet.Numerics.LinearAlgebra.Double.DenseVector = New MathNet.Numerics.LinearAlgebra.Double.DenseVector(3)
        ' Fout's block is split with invert = 1 as SBA2*CalIn, so the overall order becomes
        ' SBA2*CalIn*PP-part*CalOut*SBA1.
        fER2PSxSBA(Fout.SubMatrix(1, 3, 1, 3), 1, CalIn, SBA2, ret1rev, ret2rev, ev3rev)

        Dim newRotrev As MathNet.Numerics.LinearAlgebra.Double.DenseMatrix = SBA2.InsertRow(0, MathNet.Numerics.LinearAlgebra.Double.DenseVector.OfArray(New Double() {0, 0, 0})).InsertColumn(0, MathNet.Numerics.LinearAlgebra.Double.DenseVector.OfArray(New Double() {1, 0, 0, 0}))
        Dim newCalIn As MathNet.Numerics.LinearAlgebra.Double.DenseMatrix = CalIn.InsertRow(0, MathNet.Numerics.LinearAlgebra.Double.DenseVector.OfArray(New Double() {0, 0, 0})).InsertColumn(0, MathNet.Numerics.LinearAlgebra.Double.DenseVector.OfArray(New Double() {1, 0, 0, 0}))

        ' Both factors turn only about component 1, so their product is again such a turn, and its
        ' 3x3 block is returned as PS.
        Dim temp As MathNet.Numerics.LinearAlgebra.Double.DenseMatrix = newCalIn.Multiply(newCalOut)
        PS = temp.SubMatrix(1, 3, 1, 3)
        ' Sums the two angles and wraps the sum into [-π, π]. For example, 2.5 + 1.0 = 3.5 exceeds
        ' π, so it becomes 3.5 - 2π ≈ -2.783.
        retPS = ret1 + ret1rev

        If retPS > Math.PI Then
            retPS = retPS - 2 * Math.PI
        ElseIf retPS < -Math.PI Then
            retPS = retPS + 2 * Math.PI
        End If

        ' PP multiplied by the combined middle rotation, returned as PPPS.
        PPPS = PP.Multiply(temp)

    End Sub
    '###############################################


    Public Shared Sub DGD_Evaluate(ByVal mMuellerArr As List(Of MathNet.Numerics.LinearAlgebra.Double.DenseMatrix), _
                                   ByVal FreqSpan As Double, _
                                   ByRef mDGD As Double, _
                                   ByRef mPSP As MathNet.Numerics.LinearAlgebra.Double.DenseVector, _
                                   ByRef mPMD_Vector As MathNet.Numerics.LinearAlgebra.Double.DenseVector, _
                                   ByRef mhigher_order_PMD As Double, ByRef Phase_Debug As Double)

        'this sub evaluates DGD and PSP
        Dim returnDGD As Double = 0.0
        ' Splits every matrix with fMSplit and keeps the 3x3 product SBA2*PS*SBA1. It stacks these
        ' blocks side by side, finds the axis about which their columns vary least (eigenvector 0
        ' of a scatter matrix), and measures how each column turns about that axis. A weighted
        ' line fit through the turning angles, divided by 2π*FreqSpan, gives mDGD. Needs at least
        ' two matrices for the line fit.
        Dim imax As Integer = mMuellerArr.Count
        Dim m0 As Double = 0.0

        ' Arrays and Matrices
        Dim PPPS As MathNet.Numerics.LinearAlgebra.Double.DenseMatrix = MathNet.Numerics.LinearAlgebra.Double.DenseMatrix.Create(4, 4, 0.0)
        Dim PS As MathNet.Numerics.LinearAlgebra.Double.DenseMatrix = MathNet.Numerics.LinearAlgebra.Double.DenseMatrix.Create(3, 3, 0.0)
        Dim SBA1 As MathNet.Numerics.LinearAlgebra.Double.DenseMatrix = MathNet.Numerics.LinearAlgebra.Double.DenseMatrix.Create(3, 3, 0.0)
        Dim SBA2 As MathNet.Numerics.LinearAlgebra.Double.DenseMatrix = MathNet.Numerics.LinearAlgebra.Double.DenseMatrix.Create(3, 3, 0.0)
        Dim PP As MathNet.Numerics.LinearAlgebra.Double.DenseMatrix = MathNet.Numerics.LinearAlgebra.Double.DenseMatrix.Create(4, 4, 0.0)

        Dim mMarray As MathNet.Numerics.LinearAlgebra.Double.DenseMatrix = New MathNet.Numerics.LinearAlgebra.Double.DenseMatrix(3, 3 * imax)

        Dim vz As Integer = 0
        For Each currentM As MathNet.Numerics.LinearAlgebra.Double.DenseMatrix In mMuellerArr
            ' m0 and PPPS receive outputs that are overwritten on every pass. Only PS, SBA1 and
            ' SBA2 feed Ferror.
            fMSplit(currentM, m0, PPPS, PS, SBA1, SBA2, PP)

            Dim Ferror As MathNet.Numerics.LinearAlgebra.Double.DenseMatrix = MathNet.Numerics.LinearAlgebra.Double.DenseMatrix.Create(3, 3, 0.0)

            ' Recombines the rotation factors without PP, so Ferror holds only the rotation part
            ' of each matrix.
            Ferror = SBA2.Multiply(PS.Multiply(SBA1))

            ' mMarray recieves the Mueller-Matrix for each \Omega
            For i As Integer = 0 To 2
                For j As Integer = 0 To 2
                    ' Sample vz occupies columns 3*vz..3*vz+2, so column c of sample vz sits at
                    ' index 3*vz+c.
                    mMarray.Item(i, 3 * vz + j) = Ferror.Item(i, j)
                Next
            Next

            vz = vz + 1

        Next

        Dim mMarray2 As MathNet.Numerics.LinearAlgebra.Double.DenseMatrix = New MathNet.Numerics.LinearAlgebra.Double.DenseMatrix(3, mMarray.ColumnCount)
        ' The copy receives the centered values, while mMarray stays uncentered for the projection
        ' further below.
        mMarray.CopyTo(mMarray2)


        'Subtract the mean from the rotations
        For i As Integer = 1 To 3

            'finds the mean of m11, m12, m13
            Dim Summe As MathNet.Numerics.LinearAlgebra.Double.DenseVector = New MathNet.Numerics.LinearAlgebra.Double.DenseVector(3)
            For Winkel As Integer = 1 To imax
                ' Adds up column i-1 of every sample block, giving the mean of that column
                ' position over all samples.
                Summe = Summe + mMarray.Column((Winkel - 1) * 3 + i - 1)
            Next
            Dim mean As MathNet.Numerics.LinearAlgebra.Double.DenseVector
            mean = Summe / imax

            'subtracting the mean
            For Winkel As Integer = 1 To imax
                'change column 1 2 and 3
                For line As Integer = 0 To 2
                    ' Centers only the copy, so each of the three column positions has zero mean
                    ' over the samples.
                    mMarray2.Item(line, (Winkel - 1) * 3 + i - 1) = mMarray.Item(line, (Winkel - 1) * 3 + i - 1) - mean(line)
                Next line
            Next

        Next

        'Calculate the transition probabilities: m11^2 + m12^2 + m13^2 + m21^2 ...
        Dim Pm11 As MathNet.Numerics.LinearAlgebra.Double.DenseMatrix = New MathNet.Numerics.LinearAlgebra.Double.DenseMatrix(3, imax)
        Dim Pm12 As MathNet.Numerics.LinearAlgebra.Double.DenseMatrix = New MathNet.Numerics.LinearAlgebra.Double.DenseMatrix(3, imax)
        Dim Pm13 As MathNet.Numerics.LinearAlgebra.Double.DenseMatrix = New MathNet.Numerics.LinearAlgebra.Double.DenseMatrix(3, imax)
        For i As Integer = 0 To imax - 1 ' Columns 
            For j As Integer = 0 To 2 ' Rows
                ' Gathers one column position from every sample into a 3 x imax matrix, ready for
                ' the scatter products below.
                Pm11.Item(j, i) = mMarray2.Item(j, i * 3)
                Pm12.Item(j, i) = mMarray2.Item(j, i * 3 + 1)
                Pm13.Item(j, i) = mMarray2.Item(j, i * 3 + 2)
            Next
        Next

        'actual multiplication of the matrices

        Dim M33 As MathNet.Numerics.LinearAlgebra.Double.DenseMatrix = New MathNet.Numerics.LinearAlgebra.Double.DenseMatrix(3, 3)
        ' Sum of the three scatter matrices. A rotation about a fixed axis leaves each column's
        ' component along that axis constant, so that direction shows the least scatter.
        M33 = Pm11.Multiply(Pm11.Transpose())
        M33 = M33 + Pm12.Multiply(Pm12.Transpose())
        M33 = M33 + Pm13.Multiply(Pm13.Transpose())


        ' eigenvalue decomposition
        Dim evD As MathNet.Numerics.LinearAlgebra.Double.DenseMatrix = New MathNet.Numerics.LinearAlgebra.Double.DenseMatrix(3, 3)
        ' Eigenvector column 0 is used as the axis. Columns 1 and 2 span the plane in which the
        ' angles are measured.
        evD = M33.Evd.EigenVectors
        ' Negating column 2 when the determinant is negative makes the eigenbasis right-handed, so
        ' angle signs keep a consistent orientation.
        If evD.Determinant() < 0.0 Then
            For i As Integer = 0 To 2
                evD.Item(i, 2) = evD.Item(i, 2) * -1.0
            Next
        End If
        Dim evV As MathNet.Numerics.LinearAlgebra.Complex.DenseVector = New MathNet.Numerics.LinearAlgebra.Complex.DenseVector(3)
        evV = M33.Evd.EigenValues

        'Transformation of the m 's into the eigenbasis of the transition probability 
        Dim mR_N_og As MathNet.Numerics.LinearAlgebra.Double.DenseMatrix = New MathNet.Numerics.LinearAlgebra.Double.DenseMatrix(3, 3 * imax)
        ' Uses the uncentered blocks. Rows 1 and 2 of the result are each column's coordinates in
        ' the plane perpendicular to the axis.
        mR_N_og = evD.Transpose().Multiply(mMarray)

        Dim varm0 As MathNet.Numerics.LinearAlgebra.Double.DenseVector = New MathNet.Numerics.LinearAlgebra.Double.DenseVector(3)

        For sp As Integer = 0 To 2
            Dim var1 As Single = 0.0
            For Winkel As Integer = 0 To imax - 1
                Dim var2 As Integer = Winkel * 3 + sp
                For CoeffInd As Integer = 1 To 2
                    ' The weight for column position sp is its summed squared distance from the
                    ' axis over all samples. Columns that barely move around the axis count less
                    ' in the angle sum. Values are accumulated as Single.
                    var1 = var1 + CType(Math.Pow(mR_N_og.Item(CoeffInd, var2), 2.0), Single)
                Next CoeffInd

            Next Winkel
            varm0(sp) = var1

        Next sp


        'Calculate the angles
        Dim varangles As MathNet.Numerics.LinearAlgebra.Double.DenseMatrix = New MathNet.Numerics.LinearAlgebra.Double.DenseMatrix(3, imax)
        For i As Integer = 0 To 2
            For j As Integer = 0 To imax - 1
                ' Angle of each column's projection in the plane, in (-π, π], later unwrapped
                ' along the samples.
                varangles.Item(i, j) = CType(Math.Atan2(mR_N_og.Item(2, j * 3 + i), mR_N_og.Item(1, j * 3 + i)), Single)
            Next
        Next i

        'unwrap the angles
        For i As Integer = 0 To 2
            ' When two neighbours differ by more than π, 2π is added to or removed from this
            ' sample and every later one. For example, 3.0 followed by -3.1 differs by -6.1, so
            ' -3.1 becomes about 3.183.
            Dim lastvalue As Double = varangles.Item(i, 0)
            For j As Integer = 1 To imax - 1
                If varangles.Item(i, j) - lastvalue > Math.PI Then
                    For k As Integer = j To imax - 1
                        varangles.Item(i, k) = CType(varangles.Item(i, k) - 2 * Math.PI, Single)
                    Next
                End If
                If varangles.Item(i, j) - lastvalue < -Math.PI Then
                    For k As Integer = j To imax - 1
                        varangles.Item(i, k) = CType(varangles.Item(i, k) + 2 * Math.PI, Single)
                    Next
                End If
                lastvalue = varangles.Item(i, j)
            Next
        Next

        Dim vecDiff_opo As MathNet.Numerics.LinearAlgebra.Double.DenseVector = New MathNet.Numerics.LinearAlgebra.Double.DenseVector(imax)

        For i As Integer = 0 To imax - 1
            vecDiff_opo(i) = 0
            For coef As Integer = 0 To 2
                ' Weighted sum of the three unwrapped angles for sample i, using the weights from
                ' varm0.
                vecDiff_opo(i) = vecDiff_opo(i) + varm0(coef) * varangles.Item(coef, i)
            Next
        Next

        ' Raw difference between the last and the first weighted angle, returned for inspection
        ' without any fitting.
        Phase_Debug = vecDiff_opo.Item(imax - 1) - vecDiff_opo.Item(0)
        ' Dividing by the total weight turns the weighted angle change back into an average angle,
        ' and 2π*FreqSpan converts it to a rate.
        Dim norm_opo = 2 * Math.PI * FreqSpan * varm0.Sum()

        'least squares regression of vecDiff_opo
        Dim LinX(imax - 1) As Double
        Dim LinY(imax - 1) As Double

        For i As Integer = 0 To imax - 1
            LinX(i) = i
            LinY(i) = vecDiff_opo.Item(i)
        Next

        ' Least-squares line through (sample index, weighted angle). p(0) is the intercept and
        ' p(1) the slope.
        Dim p As Double() = MathNet.Numerics.Fit.Polynomial(LinX, LinY, 1)

        Dim regressionY As Double = MathNet.Numerics.Polynomial.Evaluate(imax - 1, p)
        Dim regressionY0 As Double = MathNet.Numerics.Polynomial.Evaluate(0.0, p)
        Dim signed_Opo As Double = regressionY - regressionY0

        ' The fitted change from the first to the last sample, divided by the norm. For example,
        ' columns that each turn 0.5 rad over the span with total weight W give
        ' 0.5W/(2π*FreqSpan*W) = 0.5/(2π*FreqSpan).
        returnDGD = signed_Opo / norm_opo


        'for each angle we now have a Vector v3
        'the principle polarization state is the direction (Ein) of v3
        Dim vector_v3 As MathNet.Numerics.LinearAlgebra.Double.DenseVector = New MathNet.Numerics.LinearAlgebra.Double.DenseVector(3)

        ' Eigenvector 0 is the axis found above and is returned as mPSP.
        vector_v3.Item(0) = evD.Item(0, 0)
        vector_v3.Item(1) = evD.Item(1, 0)
        vector_v3.Item(2) = evD.Item(2, 0)

        ' Keeps mDGD non-negative by flipping the axis instead, so the product DGD*axis in the PMD
        ' vector is unchanged.
        If returnDGD < 0 Then
            returnDGD = -returnDGD
            vector_v3(0) = -vector_v3(0)
            vector_v3(1) = -vector_v3(1)
            vector_v3(2) = -vector_v3(2)
        End If
        ' asin(sqrt(2λ0/(λ1+λ2))) is 0 when the axis shows no scatter and π/2 when λ0 equals the
        ' mean of the other two. A ratio above 1 gives NaN.
        Dim Aneigenvalues As Single = Math.Asin(Math.Sqrt(evV(0).Real * 2.0 / (evV(1).Real + evV(2).Real)))


        'Calculate the PMD vector
        Dim PMD_vector As MathNet.Numerics.LinearAlgebra.Double.DenseVector = New MathNet.Numerics.LinearAlgebra.Double.DenseVector(3)
        PMD_vector(0) = vector_v3(0) * returnDGD
        PMD_vector(1) = vector_v3(1) * returnDGD
        PMD_vector(2) = vector_v3(2) * returnDGD

        mDGD = returnDGD
        mPSP = vector_v3
        mPMD_Vector = PMD_vector
        mhigher_order_PMD = Aneigenvalues
    End Sub
#Region "KalibSub"
    ''' <summary>
    ''' True if any entry is NaN. Infinite entries do not set the flag.
    ''' </summary>
    Private Shared Function ContainsNaN(ByRef M As MathNet.Numerics.LinearAlgebra.Double.DenseMatrix) As Boolean
        Dim result As Boolean = False
        For i As Integer = 0 To M.RowCount - 1
            For j As Integer = 0 To M.ColumnCount - 1
                If Double.IsNaN(M(i, j)) Then result = True
            Next
        Next
        Return result
    End Function


#Region "GUI Sub"
    ''' <summary>
    ''' Normalizes entries FirstIndex..Lastindex in place, so the caller's arrays change. Returns
    ''' the largest angular rate, never below 0.
    ''' </summary>
    Public Shared Function GetVelocity(ByRef Velocity As Single(), _
                                       ByVal FirstIndex As Integer, _
                                       ByRef Data2 As Single(), _
                                       ByRef Data3 As Single(), _
                                       ByRef Data4 As Single(), _
                                       ByVal Lastindex As Integer, _
                                       ByVal Stepsize As Integer, _
                                       ByVal ATE As Integer) As Single

        ' Rates are measured on unit vectors, so the first loop normalizes each (Data2, Data3,
        ' Data4) triple. A zero triple becomes NaN.
        Dim retVel As Single = 0.0
        Dim L As Double = 0.0
        For i As Integer = FirstIndex To Lastindex
            ' Length is computed in Double, then each component is divided and stored back as
            ' Single.
            L = Math.Sqrt(Math.Pow(CType(Data2(i), Double), 2.0) + Math.Pow(CType(Data3(i), Double), 2.0) + Math.Pow(CType(Data4(i), Double), 2.0))
            Data2(i) = CType(Data2(i) / L, Single)
            Data3(i) = CType(Data3(i) / L, Single)
            Data4(i) = CType(Data4(i) / L, Single)
        Next

        For i As Integer = FirstIndex To Lastindex - 1
            ' The window reaches floor(Stepsize/2) samples back and at least one sample forward,
            ' clamped to the range. For example, Stepsize = 4 at i = FirstIndex gives left = i and
            ' right = i+2. Stepsize = 1 gives left = i and right = i+1.
            Dim left As Integer = CType(Math.Max(FirstIndex, i - Math.Floor(CType(Stepsize / 2, Double))), Integer)
            Dim right As Integer = CType(Math.Min(Lastindex, i + Math.Max(1, Math.Floor(CType(Stepsize / 2, Double)))), Integer)

            Dim qTemp() As Double = New Double(2) {}
            qTemp(0) = Data2(left) - Data2(right)
            qTemp(1) = Data3(left) - Data3(right)
            qTemp(2) = Data4(left) - Data4(right)

            Dim l2 As Double = Math.Sqrt(Math.Pow(qTemp(0), 2.0) + Math.Pow(qTemp(1), 2.0) + Math.Pow(qTemp(2), 2.0))
            ' Converts the chord between two unit vectors into the angle between them. For
            ' example, orthogonal vectors have chord √2, and 2*asin(√2/2) = π/2.
            Dim theta As Double = 2.0 * Math.Asin(l2 / 2.0)

            ' Angle over a time span of 1e-8*2^ATE*Stepsize. For example, ATE = 3 and Stepsize = 4
            ' give a divisor of 3.2e-7.
            Velocity(i) = CType(theta / ((10 ^ -8) * (2 ^ ATE) * Stepsize), Single)
            If Velocity(i) > retVel Then retVel = Velocity(i)
        Next

        ' The loop stops one before Lastindex, so the last slot copies its neighbour. Lastindex
        ' must be at least 1.
        Velocity(Lastindex) = Velocity(Lastindex - 1)
        Return retVel
    End Function
#End Region
    ''' <summary>
    ''' Calibrates from one set of vectors. gen_MMinv runs 80 passes from the identity, the trace is
    ''' scaled to 4, and a depolarizing factor is split off and normalized to unit determinant. The
    ''' remaining factor goes through fMSplit, and its PP core is rebuilt between input-side
    ''' rotations. Returns 0 after a message if the fit contains NaN, otherwise 1. The two ByRef
    ''' outputs are set only on success.
    ''' </summary>
    Public Shared Function PDL0korr_measure_eval_n72_vect(ByRef Sout0 As List(Of MathNet.Numerics.LinearAlgebra.Double.DenseVector), _
                                           ByRef PDLDkopp_ext As MathNet.Numerics.LinearAlgebra.Double.DenseMatrix, _
                                           ByRef DEPkopp_ext As MathNet.Numerics.LinearAlgebra.Double.DenseMatrix) As Integer

        Dim imax As Integer = Sout0.Count
        ' Number of gen_MMinv passes.
        Dim jmax As Integer = 80

        Dim Farbloesung As List(Of MathNet.Numerics.LinearAlgebra.Double.DenseVector) = New List(Of MathNet.Numerics.LinearAlgebra.Double.DenseVector)
        Dim Idg_aus As MathNet.Numerics.LinearAlgebra.Double.DenseMatrix = MathNet.Numerics.LinearAlgebra.Double.DenseMatrix.OfArray(New Double(3, 3) {{1.0, 0.0, 0.0, 0.0}, {0.0, 1.0, 0.0, 0.0}, {0.0, 0.0, 1.0, 0.0}, {0.0, 0.0, 0.0, 1.0}})
        Dim MMkor_aus_neu As MathNet.Numerics.LinearAlgebra.Double.DenseMatrix

        MMkor_aus_neu = gen_MMinv(Sout0, Idg_aus, jmax, imax)
        ' A degenerate vector set makes gen_MMinv's inverses non-finite, so the method stops here
        ' before the results are used.
        If ContainsNaN(MMkor_aus_neu) Then
            MsgBox("Matrix contains NaN")
            Return 0
        End If

        'Normierung Minv: Tr(Minv*$dgp)=4.0
        Dim SpurM As Double = MMkor_aus_neu.Item(0, 0) + MMkor_aus_neu.Item(1, 1) + MMkor_aus_neu.Item(2, 2) + MMkor_aus_neu.Item(3, 3)
        ' Scaling by 4/trace makes the trace exactly 4, which is the trace of the identity. For
        ' example, a trace of 2 doubles every entry.
        MMkor_aus_neu = MMkor_aus_neu.Multiply(4.0).Divide(SpurM)

        ' Nullabsorptionsmatrix berechnen
        Dim Dnull As MathNet.Numerics.LinearAlgebra.Double.DenseMatrix = MMkor_aus_neu

        ' Each pass divides out the non-depolarizing approximation of the inverse, pushing Dnull
        ' toward the depolarizing factor. The count of 20 is fixed, and nothing tests for
        ' convergence.
        For absrang As Integer = 1 To 20
            Dnull = NichtDepolarisierend(Dnull.Inverse()).Multiply(Dnull)
        Next 'absrang

        ' Nullabsorption: Determinantenkorrektur zur Berechnung der nicht-
        ' depolarisierenden Jones-Matrix
        Dim drdet As Double = (NichtDepolarisierend(Dnull)).Determinant()
        ' NichtDepolarisierend scales linearly with a positive factor, and a 4x4 determinant
        ' scales with its fourth power. det^(-1/4) therefore gives the non-depolarizing part of
        ' Dnull a determinant of 1. For example, det 16 gives a factor of 0.5. A negative
        ' determinant gives NaN.
        Dnull = Dnull.Multiply(drdet ^ (-0.25))
        Dim Dinvfak As MathNet.Numerics.LinearAlgebra.Double.DenseMatrix = Dnull

        ' Nicht-depolarisierende Jones-Matrix bestimmen:
        Dim e1 As MathNet.Numerics.LinearAlgebra.Double.DenseMatrix = MMkor_aus_neu * Dnull.Inverse()

        Dim dPSP As Double = 0.0
        Dim PDrest As MathNet.Numerics.LinearAlgebra.Double.DenseMatrix = MathNet.Numerics.LinearAlgebra.Double.DenseMatrix.Create(4, 4, 0.0)
        Dim S2 As MathNet.Numerics.LinearAlgebra.Double.DenseMatrix = MathNet.Numerics.LinearAlgebra.Double.DenseMatrix.Create(3, 3, 0.0)
        Dim Fink As MathNet.Numerics.LinearAlgebra.Double.DenseMatrix = MathNet.Numerics.LinearAlgebra.Double.DenseMatrix.Create(3, 3, 0.0)
        Dim Foutk As MathNet.Numerics.LinearAlgebra.Double.DenseMatrix = MathNet.Numerics.LinearAlgebra.Double.DenseMatrix.Create(3, 3, 0.0)
        Dim D As MathNet.Numerics.LinearAlgebra.Double.DenseMatrix = MathNet.Numerics.LinearAlgebra.Double.DenseMatrix.Create(4, 4, 0.0)

        ' ByRef order: S2 receives PS, Fink receives SBA1, Foutk receives SBA2, and D receives PP.
        fMSplit(e1, dPSP, PDrest, S2, Fink, Foutk, D)

        Dim RotIn As MathNet.Numerics.LinearAlgebra.Double.DenseMatrix = rotation2Mueller(Fink)
        ' Rebuilds PP between the input-side rotation and its transpose, leaving out the middle
        ' and output rotations.
        Dim PDLDkopp As MathNet.Numerics.LinearAlgebra.Double.DenseMatrix = rotation2Mueller(Fink.Transpose()).Multiply(D).Multiply(RotIn)
        ' Rescales to unit determinant, as was done for the depolarizing part.
        PDLDkopp *= PDLDkopp.Determinant() ^ (-0.25)
        Dnull = Dinvfak

        PDLDkopp_ext = PDLDkopp
        ' Dinvfak refers to the same normalized depolarizing matrix as Dnull.
        DEPkopp_ext = Dnull

        Return 1
    End Function

    ''' <summary>
    ''' Calibrates once per column index of the input matrices. For each column w it collects column
    ''' w of every matrix as the vector set and runs the same fit-and-split pipeline as the _vect
    ''' version. It then averages the resulting matrices entry by entry. Only one progress report is
    ''' sent, at 0. There is no NaN check, so non-finite values carry into the averages.
    ''' </summary>
    Public Shared Function PDL0korr_measure_eval_n72(ByRef BGW As System.ComponentModel.BackgroundWorker, _
                                           ByRef Sout0 As List(Of MathNet.Numerics.LinearAlgebra.Double.DenseMatrix), _
                                           ByRef PDLDkopp_ext As MathNet.Numerics.LinearAlgebra.Double.DenseMatrix, _
                                           ByRef DEPkopp_ext As MathNet.Numerics.LinearAlgebra.Double.DenseMatrix) As Integer
        ' All matrices must have at least as many columns as the first one and four rows.
        Dim wmax As Integer = Sout0.Item(0).ColumnCount
        Dim imax As Integer = Sout0.Count
        Dim jmax As Integer = 80

        Dim Aktion As String = "Generating Calibration Matrices..."
        BGW.ReportProgress(0, Aktion) 'update aktion

        Dim CuS22 As Integer
        Dim korrigiertS As List(Of MathNet.Numerics.LinearAlgebra.Double.DenseVector) = New List(Of MathNet.Numerics.LinearAlgebra.Double.DenseVector)

        Dim Idg_aus As MathNet.Numerics.LinearAlgebra.Double.DenseMatrix = MathNet.Numerics.LinearAlgebra.Double.DenseMatrix.OfArray(New Double(3, 3) {{1.0, 0.0, 0.0, 0.0}, {0.0, 1.0, 0.0, 0.0}, {0.0, 0.0, 1.0, 0.0}, {0.0, 0.0, 0.0, 1.0}})
        Dim MMkor_aus_neu As MathNet.Numerics.LinearAlgebra.Double.DenseMatrix
        Dim Dnull As MathNet.Numerics.LinearAlgebra.Double.DenseMatrix
        Dim TOKoMean As MathNet.Numerics.LinearAlgebra.Double.DenseMatrix
        Dim MMk As List(Of MathNet.Numerics.LinearAlgebra.Double.DenseMatrix) = New List(Of MathNet.Numerics.LinearAlgebra.Double.DenseMatrix)
        MMk.Clear()
        Dim TOKo As List(Of MathNet.Numerics.LinearAlgebra.Double.DenseMatrix) = New List(Of MathNet.Numerics.LinearAlgebra.Double.DenseMatrix)
        TOKo.Clear()

        For CuS22 = 0 To wmax - 1
            korrigiertS.Clear()
            For iSout As Integer = 0 To imax - 1
                ' One vector per input matrix, so the fit uses imax vectors for this column index.
                Dim temporary As MathNet.Numerics.LinearAlgebra.Double.DenseVector = MathNet.Numerics.LinearAlgebra.Double.DenseVector.OfArray(New Double(3) {Sout0.Item(iSout).Item(0, CuS22), Sout0.Item(iSout).Item(1, CuS22), Sout0.Item(iSout).Item(2, CuS22), Sout0.Item(iSout).Item(3, CuS22)})
                korrigiertS.Add(temporary)
            Next

            ' Here imax vectors are fitted, so ximax equals the number of matrices.
            MMkor_aus_neu = gen_MMinv(korrigiertS, Idg_aus, jmax, imax)

            'Normierung Minv: Tr(Minv*$dgp)=4.0
            Dim SpurM As Double = MMkor_aus_neu.Item(0, 0) + MMkor_aus_neu.Item(1, 1) + MMkor_aus_neu.Item(2, 2) + MMkor_aus_neu.Item(3, 3)
            MMkor_aus_neu = MMkor_aus_neu.Multiply(4.0).Divide(SpurM)

            ' Nullabsorptionsmatrix berechnen
            Dnull = MMkor_aus_neu

            For absrang As Integer = 1 To 20
                Dnull = NichtDepolarisierend(Dnull.Inverse()).Multiply(Dnull)
            Next 'absrang

            ' Nullabsorption: Determinantenkorrektur zur Berechnung der nicht-
            ' depolarisierenden Jones-Matrix
            Dim drdet As Double = (NichtDepolarisierend(Dnull)).Determinant()
            Dnull = Dnull.Multiply(drdet ^ (-0.25))
            ' The depolarizing factor for this column index is stored for the average below.
            MMk.Add(Dnull)

            ' Nicht-depolarisierende Jones-Matrix bestimmen:
            Dim e1 As MathNet.Numerics.LinearAlgebra.Double.DenseMatrix = MMkor_aus_neu * Dnull.Inverse()

            Dim dPSP1 As Double = 0.0
            Dim PDrest As MathNet.Numerics.LinearAlgebra.Double.DenseMatrix = MathNet.Numerics.LinearAlgebra.Double.DenseMatrix.Create(4, 4, 0.0)
            Dim S2 As MathNet.Numerics.LinearAlgebra.Double.DenseMatrix = MathNet.Numerics.LinearAlgebra.Double.DenseMatrix.Create(3, 3, 0.0)
            Dim Fink As MathNet.Numerics.LinearAlgebra.Double.DenseMatrix = MathNet.Numerics.LinearAlgebra.Double.DenseMatrix.Create(3, 3, 0.0)
            Dim Foutk As MathNet.Numerics.LinearAlgebra.Double.DenseMatrix = MathNet.Numerics.LinearAlgebra.Double.DenseMatrix.Create(3, 3, 0.0)
            Dim D As MathNet.Numerics.LinearAlgebra.Double.DenseMatrix = MathNet.Numerics.LinearAlgebra.Double.DenseMatrix.Create(4, 4, 0.0)

            fMSplit(e1, dPSP1, PDrest, S2, Fink, Foutk, D)

            ' Generating additional Matrices
            Dim RotIn As MathNet.Numerics.LinearAlgebra.Double.DenseMatrix = rotation2Mueller(Fink)
            Dim RotOut As MathNet.Numerics.LinearAlgebra.Double.DenseMatrix = rotation2Mueller(Fink.Transpose())
            ' Stores the same rotation-sandwiched PP as in the _vect version for this column
            ' index.
            TOKo.Add(RotOut.Multiply(D).Multiply(RotIn))
        Next CuS22

        ' Selbstgebastelte Mittelwertbildung in der Mueller-
        'Darstellung
        TOKoMean = TOKo(0)
        ' The entry-wise mean of matrices is not itself normalized, so its determinant is rescaled
        ' to 1 afterwards. For example, a mean with determinant 0.0625 is multiplied by 2.
        For CuS22 = 1 To wmax - 1
            TOKoMean += TOKo(CuS22)
        Next
        TOKoMean = TOKoMean.Divide(wmax)
        TOKoMean *= TOKoMean.Determinant() ^ (-0.25)

        Dnull = MMk(0)
        For CuS22 = 1 To wmax - 1
            Dnull += MMk(CuS22)
        Next
        ' The depolarizing factors are averaged without a determinant rescale.
        Dnull = Dnull.Divide(wmax)

        PDLDkopp_ext = TOKoMean
        DEPkopp_ext = Dnull

        Return 1

    End Function


    ''' <summary>
    ''' Fits one depolarization correction per input matrix, using its columns as the vector set,
    ''' and averages them. It applies the average to every matrix and derives reference states from
    ''' the first corrected matrix. It then refines two diattenuation-type matrices PDL1 and PDL2
    ''' over 10 sweeps through all matrices with small steps. Returns PDL1 and the averaged
    ''' correction, with result 1.
    ''' </summary>
    Public Shared Function PDL0korr_measure_eval_n69(ByRef BGW As System.ComponentModel.BackgroundWorker, _
                                          ByRef Sout0 As List(Of MathNet.Numerics.LinearAlgebra.Double.DenseMatrix), _
                                          ByRef PDLDkorr_ext As MathNet.Numerics.LinearAlgebra.Double.DenseMatrix, _
                                          ByRef DEPkorr_ext As MathNet.Numerics.LinearAlgebra.Double.DenseMatrix) As Integer
        Dim wmax As Integer = Sout0.Item(0).ColumnCount
        Dim imax As Integer = Sout0.Count

        Dim Aktion As String = "Generating Calibration Matrices..."
        BGW.ReportProgress(0, Aktion) 'update aktion

        Dim jmax As Integer = 80
        Dim i As Integer = 0
        Dim S_kalibrationskorrektur As MathNet.Numerics.LinearAlgebra.Double.DenseMatrix
        Dim korrigiertS As List(Of MathNet.Numerics.LinearAlgebra.Double.DenseVector) = New List(Of MathNet.Numerics.LinearAlgebra.Double.DenseVector)

        Dim Idg_aus_LC As MathNet.Numerics.LinearAlgebra.Double.DenseMatrix = MathNet.Numerics.LinearAlgebra.Double.DenseMatrix.OfArray(New Double(3, 3) {{1.0, 0.0, 0.0, 0.0}, {0.0, 1.0, 0.0, 0.0}, {0.0, 0.0, 1.0, 0.0}, {0.0, 0.0, 0.0, 1.0}})
        Dim MM2kor_aus_neu As MathNet.Numerics.LinearAlgebra.Double.DenseMatrix
        Dim Deppp As List(Of MathNet.Numerics.LinearAlgebra.Double.DenseMatrix) = New List(Of MathNet.Numerics.LinearAlgebra.Double.DenseMatrix)
        Deppp.Clear()

        For i = 0 To imax - 1
            ' VB's / is floating division, so the progress is i/imax scaled to percent. For
            ' example, i = 1 and imax = 3 give 33.
            BGW.ReportProgress(CType(((i) / imax) * 100, Integer), Aktion)
            korrigiertS.Clear()
            For j As Integer = 0 To wmax - 1
                Dim temporary As MathNet.Numerics.LinearAlgebra.Double.DenseVector = MathNet.Numerics.LinearAlgebra.Double.DenseVector.OfArray(New Double(3) {Sout0.Item(i).Item(0, j), Sout0.Item(i).Item(1, j), Sout0.Item(i).Item(2, j), Sout0.Item(i).Item(3, j)})
                korrigiertS.Add(temporary)
            Next

            ' Here the columns of a single matrix form the vector set, so wmax is the sample
            ' count.
            MM2kor_aus_neu = gen_MMinv(korrigiertS, Idg_aus_LC, jmax, wmax)

            'Normierung Minv: Tr(Minv*$dgp)=4.0
            Dim SpurM As Double = MM2kor_aus_neu.Item(0, 0) + MM2kor_aus_neu.Item(1, 1) + MM2kor_aus_neu.Item(2, 2) + MM2kor_aus_neu.Item(3, 3)
            MM2kor_aus_neu = MM2kor_aus_neu.Multiply(4.0).Divide(SpurM)
            S_kalibrationskorrektur = MM2kor_aus_neu

            For absrang As Integer = 1 To 20
                S_kalibrationskorrektur = NichtDepolarisierend(S_kalibrationskorrektur.Inverse()).Multiply(S_kalibrationskorrektur)

            Next

            ' Nullabsorption: Determinantenkorrektur zur Berechnung der nicht-
            ' depolarisierenden Jones-Matrix
            Dim drdet As Double = (NichtDepolarisierend(S_kalibrationskorrektur)).Determinant()
            S_kalibrationskorrektur = S_kalibrationskorrektur.Multiply(drdet ^ (-0.25))

            Deppp.Add(S_kalibrationskorrektur)
        Next i

        'aufsummieren aller Deppps
        S_kalibrationskorrektur = Deppp(0)

        For i = 1 To imax - 1
            S_kalibrationskorrektur += Deppp(i)
        Next

        ' The entry-wise mean of the per-matrix corrections is the depolarization output.
        S_kalibrationskorrektur = S_kalibrationskorrektur.Divide(imax)

        Dim MM2k As List(Of MathNet.Numerics.LinearAlgebra.Double.DenseMatrix) = New List(Of MathNet.Numerics.LinearAlgebra.Double.DenseMatrix)
        MM2k.Clear()
        For i = 0 To imax - 1
            ' Applies the common correction to each raw 4 x wmax matrix.
            MM2k.Add(S_kalibrationskorrektur.Multiply(Sout0(i)))
        Next

        Dim PDL1 As MathNet.Numerics.LinearAlgebra.Double.DenseMatrix = MathNet.Numerics.LinearAlgebra.Double.DenseMatrix.OfArray(New Double(3, 3) {{1.0, 0.0, 0.0, 0.0}, {0.0, 1.0, 0.0, 0.0}, {0.0, 0.0, 1.0, 0.0}, {0.0, 0.0, 0.0, 1.0}})
        Dim PDL2 As MathNet.Numerics.LinearAlgebra.Double.DenseMatrix = MathNet.Numerics.LinearAlgebra.Double.DenseMatrix.OfArray(New Double(3, 3) {{1.0, 0.0, 0.0, 0.0}, {0.0, 1.0, 0.0, 0.0}, {0.0, 0.0, 1.0, 0.0}, {0.0, 0.0, 0.0, 1.0}})
        Dim delta1 As MathNet.Numerics.LinearAlgebra.Double.DenseVector = New Double(2) {}
        Dim delta2 As MathNet.Numerics.LinearAlgebra.Double.DenseVector = New Double(2) {}
        ' Step factor. Each update below adds 0.5*palf = 0.05 times the measured vector.
        Dim palf As Double = 0.1

        i = 0
        Dim vec As MathNet.Numerics.LinearAlgebra.Double.DenseVector = New MathNet.Numerics.LinearAlgebra.Double.DenseVector(wmax)
        For j As Integer = 0 To wmax - 1
            vec(j) = 1.0
        Next
        ' Least-squares solution of MM2k(0)ᵀ*v3 ≈ 1, found through a thin QR, so v3 has a dot
        ' product near 1 with every column. It needs wmax ≥ 4 independent columns.
        Dim v3 As MathNet.Numerics.LinearAlgebra.Vector(Of Double) = MM2k(i).Transpose().QR(MathNet.Numerics.LinearAlgebra.Factorization.QRMethod.Thin).Solve(vec)

        Dim ev3 As MathNet.Numerics.LinearAlgebra.Double.DenseVector = New MathNet.Numerics.LinearAlgebra.Double.DenseVector(3)
        For iBild As Integer = 0 To 2
            ' Dividing by v3(0) expresses the solution relative to its intensity weight. A zero
            ' v3(0) gives non-finite values.
            ev3(iBild) = v3(iBild + 1) / v3(0)
        Next
        ' Radiusvektor als Hyperspherenradius in Ortsdarstellung:
        Dim r1 As Double = ev3.Norm(2.0)

        Dim ATAN21_r1 As Double = MatrixAlgorithms.ATanh(r1)

        ' Aims muellerPDL along ev3 with gamma = atanh(|ev3|) and applies it to the first
        ' corrected matrix. |ev3| must be below 1 and must not be 0.
        Dim m3 As MathNet.Numerics.LinearAlgebra.Double.DenseMatrix = muellerPDL(ev3.Divide(r1), ATAN21_r1, 1.0, 0.0).Multiply(MM2k(i))

        For jBild As Integer = 0 To wmax - 1
            ' Each column becomes (1, unit direction), so m3 holds fully polarized reference
            ' states.
            m3.Item(0, jBild) = 1.0
            Dim h1B As Double = Math.Sqrt(Math.Pow(m3.Item(1, jBild), 2.0) + _
                                          Math.Pow(m3.Item(2, jBild), 2.0) + _
                                          Math.Pow(m3.Item(3, jBild), 2.0))
            m3.Item(1, jBild) = m3.Item(1, jBild) / h1B
            m3.Item(2, jBild) = m3.Item(2, jBild) / h1B
            m3.Item(3, jBild) = m3.Item(3, jBild) / h1B
        Next

        Dim iterations As Integer = 10
        ' Ten sweeps, each visiting every matrix once. Progress reports 10, 20, …, 100.
        For r10 As Integer = 1 To iterations
            BGW.ReportProgress(CType((r10 / iterations) * 100, Integer), Aktion)

            For i = 0 To imax - 1
                ' Mproj*(m3*m3ᵀ)⁻¹ is the least-squares X with X*m3 ≈ MM2k(i), so varcompD is the
                ' non-depolarizing matrix that best maps the references onto this matrix.
                Dim Mproj As MathNet.Numerics.LinearAlgebra.Double.DenseMatrix = MM2k(i).Multiply(m3.Transpose())
                Dim m3inv As MathNet.Numerics.LinearAlgebra.Double.DenseMatrix = m3.Multiply(m3.Transpose()).Inverse()
                Dim varcompD As MathNet.Numerics.LinearAlgebra.Double.DenseMatrix = NichtDepolarisierend(Mproj.Multiply(m3inv))
                Dim varcompDPDL As MathNet.Numerics.LinearAlgebra.Double.DenseMatrix = PDL1.Multiply(varcompD).Multiply(PDL2)

                Dim varcompPD As Double = 0.0
                Dim varcomppdlpps As MathNet.Numerics.LinearAlgebra.Double.DenseMatrix = MathNet.Numerics.LinearAlgebra.Double.DenseMatrix.Create(4, 4, 0.0)
                Dim varRSa As MathNet.Numerics.LinearAlgebra.Double.DenseMatrix = MathNet.Numerics.LinearAlgebra.Double.DenseMatrix.Create(3, 3, 0.0)
                Dim varRPa As MathNet.Numerics.LinearAlgebra.Double.DenseMatrix = MathNet.Numerics.LinearAlgebra.Double.DenseMatrix.Create(3, 3, 0.0)
                Dim varRPIa As MathNet.Numerics.LinearAlgebra.Double.DenseMatrix = MathNet.Numerics.LinearAlgebra.Double.DenseMatrix.Create(3, 3, 0.0)
                Dim varRN As MathNet.Numerics.LinearAlgebra.Double.DenseMatrix = MathNet.Numerics.LinearAlgebra.Double.DenseMatrix.Create(4, 4, 0.0)

                fMSplit(varcompDPDL, varcompPD, varcomppdlpps, varRSa, varRPa, varRPIa, varRN)

                ' Output rotation times PP from the split of the current sandwich. Its column 0 is
                ' the response to an input of (1,0,0,0).
                Dim varcompdpdlEinfg As MathNet.Numerics.LinearAlgebra.Matrix(Of Double) = rotation2Mueller(varRPIa).Multiply(varRN)

                ' Negated polarized part of that response, relative to its intensity, used as the
                ' correction direction for this step.
                ev3(0) = -varcompdpdlEinfg(1, 0) / varcompdpdlEinfg(0, 0)
                ev3(1) = -varcompdpdlEinfg(2, 0) / varcompdpdlEinfg(0, 0)
                ev3(2) = -varcompdpdlEinfg(3, 0) / varcompdpdlEinfg(0, 0)
                r1 = ev3.Norm(2.0)
                ATAN21_r1 = MatrixAlgorithms.ATanh(r1)

                ' Full rotation SBA2*PS*SBA1, used to carry ev3 to the other side of the sandwich.
                Dim varRot As MathNet.Numerics.LinearAlgebra.Double.DenseMatrix = varRPIa.Multiply(varRSa).Multiply(varRPa)

                ' Adds 0.05*ev3 to delta1 and rebuilds PDL1 from its direction and atanh of its
                ' length. For example, ten steps of ev3 = (0.2,0,0) give delta1 = (0.1,0,0) and
                ' gamma ≈ 0.1003. A zero delta1 length divides by zero.
                delta1(0) += 0.5 * palf * ev3(0)
                delta1(1) += 0.5 * palf * ev3(1)
                delta1(2) += 0.5 * palf * ev3(2)
                Dim r1n As Double = delta1.Norm(2.0)
                Dim ATAN21_r1n As Double = MatrixAlgorithms.ATanh(r1n)
                PDL1 = muellerPDL(delta1.Divide(r1n), ATAN21_r1n, 1.0, 0.0)

                ' The correction is rotated through varRotᵀ before it updates delta2, so PDL2
                ' moves in the frame of the other side.
                Dim dum3 As MathNet.Numerics.LinearAlgebra.Double.DenseVector = varRot.Transpose().Multiply(ev3)
                delta2(0) += 0.5 * palf * dum3(0)
                delta2(1) += 0.5 * palf * dum3(1)
                delta2(2) += 0.5 * palf * dum3(2)
                Dim r2n As Double = delta2.Norm(2.0)
                Dim ATAN21_r2n As Double = MatrixAlgorithms.ATanh(r2n)
                PDL2 = muellerPDL(delta2.Divide(r2n), ATAN21_r2n, 1.0, 0.0)
            Next
        Next r10

        ' Exports the refined PDL1 together with the averaged depolarization correction.
        PDLDkorr_ext = PDL1
        DEPkorr_ext = S_kalibrationskorrektur

        Return 1
    End Function
#End Region
End Class
