' Two routines on the main form fill fields of a shared WorkParameters value, and neither calls
' the other. GetNewG reads nine signed fixed-point registers from the device in param.DevPM,
' scales them into the 3x3 Gmat with its first row negated, and then sets NewG_Finished. SelectSin
' builds a family of 4-row candidate matrices whose columns all have the form [1, x, y, z]. It
' stores one of them in DevTest.mSin_soll, chosen so that its column count equals
' DevTest.NumStatesInTable. Any other count falls back to a single column built from
' PM_SOPTrigger_SOPReference.
Imports MathNet.Numerics.LinearAlgebra
Imports MathNet.Numerics.LinearAlgebra.Double


Partial Public Class Form1
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Fills param.Gmat from registers 688 to 696. Because it is passed ByRef, the caller's
    ''' variable sees the new entries and flag even if WorkParameters is a structure. Gmat is
    ''' written in place by index and is not created here, so it must already be at least 3x3.
    ''' </summary>
    Public Sub GetNewG(ByRef param As WorkParameters)
        ' Raw 16-bit register words. Slot order differs from register order, as the grouped reads
        ' below show.
        Dim read(8) As UInt16
        ' The same nine words reinterpreted as signed two's-complement values.
        Dim serial_GMat(8) As Int16

        ' Registers 688-690 are read into slots 3-5, which become Gmat row 1.
        Comm.ReadRegister(param.DevPM, 688, read(3))
        Comm.ReadRegister(param.DevPM, 689, read(4))
        Comm.ReadRegister(param.DevPM, 690, read(5))

        ' Registers 691-693 are read into slots 0-2, which become Gmat row 0 with the sign
        ' flipped.
        Comm.ReadRegister(param.DevPM, 691, read(0))
        Comm.ReadRegister(param.DevPM, 692, read(1))
        Comm.ReadRegister(param.DevPM, 693, read(2))

        ' Registers 694-696 are read into slots 6-8, which become Gmat row 2.
        Comm.ReadRegister(param.DevPM, 694, read(6))
        Comm.ReadRegister(param.DevPM, 695, read(7))
        Comm.ReadRegister(param.DevPM, 696, read(8))

        ' Two's-complement conversion: a word at or above 32768 has 65536 subtracted, so 65535
        ' becomes -1 and 32768 becomes -32768. Words from 0 to 32767 pass through unchanged. The
        ' arithmetic is done in Double, and the result always fits Int16 exactly.
        For i As Integer = 0 To 8
            If read(i) >= 2 ^ 15 Then
                serial_GMat(i) = read(i) - 2 ^ 16
            Else
                serial_GMat(i) = read(i)
            End If
        Next
        ' Each entry is fixed point with 14 fractional bits. Dividing by 16384 maps 16384 to 1.0
        ' and -8192 to -0.5, and it maps the full Int16 range to [-2, 2) in steps of about 6.1e-5.
        param.Gmat(1, 0) = serial_GMat(3) / 2 ^ 14
        param.Gmat(1, 1) = serial_GMat(4) / 2 ^ 14
        param.Gmat(1, 2) = serial_GMat(5) / 2 ^ 14
        ' Row 0 takes the opposite sign of its registers. For example, a word of 16384 at register
        ' 691 gives Gmat(0,0) = -1.0, and 49152 (signed -16384) gives +1.0.
        param.Gmat(0, 0) = -(serial_GMat(0) / 2 ^ 14)
        param.Gmat(0, 1) = -(serial_GMat(1) / 2 ^ 14)
        param.Gmat(0, 2) = -(serial_GMat(2) / 2 ^ 14)

        param.Gmat(2, 0) = serial_GMat(6) / 2 ^ 14
        param.Gmat(2, 1) = serial_GMat(7) / 2 ^ 14
        param.Gmat(2, 2) = serial_GMat(8) / 2 ^ 14

        ' Set only after all nine entries have been written.
        param.NewG_Finished = True

    End Sub

    ''' <summary>
    ''' Builds every candidate target set and assigns the one matching DevTest.NumStatesInTable to
    ''' DevTest.mSin_soll. Each candidate is 4 rows by N columns, with row 0 all ones and rows 1-3
    ''' holding a 3-vector, and the Select Case relies on N equalling its case value. All candidates
    ''' are rebuilt on every call, although only one is kept.
    ''' </summary>
    Private Sub SelectSin(ByRef Param As WorkParameters)
        Dim m4 As DenseMatrix
        Dim mPrismen As DenseMatrix
        Dim mPrismen_FF As DenseMatrix
        Dim mPrismen_soll_FF As DenseMatrix
        Dim mPrismen_fein_Octahedron As DenseMatrix

        Dim mPrismen_Tetra_Kleber_Oct As DenseMatrix
        Dim mPrismen_Tetra_Kleber_FF As DenseMatrix
        Dim mPrismen_Tetra_Kleber_Icos As DenseMatrix
        Dim mPrismen_Tetra_Kleber_soll_ICOS_FF As DenseMatrix

        ' After the transpose m4 is 3x4, and its columns are (1,1,1), (1,-1,-1), (-1,1,-1) and
        ' (-1,-1,1).
        m4 = CType(DenseMatrix.OfArray(New Double(,) {
                {1, 1, 1},
                {1, -1, -1},
                {-1, 1, -1},
                {-1, -1, 1}
            }), DenseMatrix).Transpose()

        ' Prepends a row of ones to m4 scaled by 1/sqrt(3), giving a 4x4 matrix with columns such
        ' as [1, 0.577, 0.577, 0.577], so each spatial part has length 1. The square root is
        ' rounded to Single before the division, so the entries carry single-precision rounding.
        mPrismen = DenseMatrix.OfRows({DenseVector.Create(4, 1),
                      m4.Row(0).Divide(CType(Math.Sqrt(3), Single)),
                      m4.Row(1).Divide(CType(Math.Sqrt(3), Single)),
                      m4.Row(2).Divide(CType(Math.Sqrt(3), Single))})


        ' The same four columns with the spatial rows negated and the ones row kept positive, for
        ' example [1, -0.577, -0.577, -0.577]. Negate is applied per row so that row 0 is not
        ' flipped.
        mPrismen_FF = DenseMatrix.OfRows({DenseVector.Create(4, 1),
                      m4.Row(0).Divide(CType(Math.Sqrt(3), Single)).Negate(),
                      m4.Row(1).Divide(CType(Math.Sqrt(3), Single)).Negate(),
                      m4.Row(2).Divide(CType(Math.Sqrt(3), Single)).Negate()})
        ' A 4x3 matrix after the transpose, with columns [1,1,0,0], [1,0,1,0] and [1,0,0,1].
        mPrismen_soll_FF = CType(DenseMatrix.OfArray(New Double(,) {
                {1, 1, 0, 0 },
                {1, 0, 1, 0 },
                {1, 0, 0, 1 }
                }), DenseMatrix).Transpose()


        ' A single column [1, r0, r1, r2] taken from the first three entries of
        ' PM_SOPTrigger_SOPReference, which must therefore hold at least three values. This matrix
        ' is used for any state count that is not listed.
        mPrismen_fein_Octahedron = CType(DenseMatrix.OfArray(New Double(,) {
                {1, Param.PM_SOPTrigger_SOPReference(0), Param.PM_SOPTrigger_SOPReference(1), Param.PM_SOPTrigger_SOPReference(2) }
                }), DenseMatrix).Transpose()

        '# TETRA_KLEBER twists
        mPrismen_Tetra_Kleber_Oct = CType(DenseMatrix.OfArray(New Double(,) {
                {1, 0, 0.20177, 0.97943 },
                {1, 0, 0.20177, -0.97943 },
                {1, 0, -0.20177, 0.97943 },
                {1, 0, -0.20177, -0.97943 },
                {1, 0.20177, 0.97943, 0 },
                {1, 0.20177, -0.97943, 0 },
                {1, -0.20177, 0.97943, 0 },
                {1, -0.20177, -0.97943, 0 },
                {1, 0.97943, 0, 0.20177 },
                {1, 0.97943, 0, -0.20177 },
                {1, -0.97943, 0, 0.20177 },
                {1, -0.97943, 0, -0.20177 },
                {1, 0.40355, 0.85473, 0.32648 },
                {1, 0.40355, 0.85473, -0.32648 },
                {1, 0.40355, -0.85473, 0.32648 },
                {1, 0.40355, -0.85473, -0.32648 },
                {1, -0.40355, 0.85473, 0.32648 },
                {1, -0.40355, 0.85473, -0.32648 },
                {1, -0.40355, -0.85473, 0.32648 },
                {1, -0.40355, -0.85473, -0.32648 },
                {1, 0.85473, 0.32648, 0.40355 },
                {1, 0.85473, 0.32648, -0.40355 },
                {1, 0.85473, -0.32648, 0.40355 },
                {1, 0.85473, -0.32648, -0.40355 },
                {1, -0.85473, 0.32648, 0.40355 },
                {1, -0.85473, 0.32648, -0.40355 },
                {1, -0.85473, -0.32648, 0.40355 },
                {1, -0.85473, -0.32648, -0.40355 },
                {1, 0.32648, 0.40355, 0.85473 },
                {1, 0.32648, 0.40355, -0.85473 },
                {1, 0.32648, -0.40355, 0.85473 },
                {1, 0.32648, -0.40355, -0.85473 },
                {1, -0.32648, 0.40355, 0.85473 },
                {1, -0.32648, 0.40355, -0.85473 },
                {1, -0.32648, -0.40355, 0.85473 },
                {1, -0.32648, -0.40355, -0.85473 },
                {1, 0.20177, 0.73003, 0.65295 },
                {1, 0.20177, 0.73003, -0.65295 },
                {1, 0.20177, -0.73003, 0.65295 },
                {1, 0.20177, -0.73003, -0.65295 },
                {1, -0.20177, 0.73003, 0.65295 },
                {1, -0.20177, 0.73003, -0.65295 },
                {1, -0.20177, -0.73003, 0.65295 },
                {1, -0.20177, -0.73003, -0.65295 },
                {1, 0.73003, 0.65295, 0.20177 },
                {1, 0.73003, 0.65295, -0.20177 },
                {1, 0.73003, -0.65295, 0.20177 },
                {1, 0.73003, -0.65295, -0.20177 },
                {1, -0.73003, 0.65295, 0.20177 },
                {1, -0.73003, 0.65295, -0.20177 },
                {1, -0.73003, -0.65295, 0.20177 },
                {1, -0.73003, -0.65295, -0.20177 },
                {1, 0.65295, 0.20177, 0.73003 },
                {1, 0.65295, 0.20177, -0.73003 },
                {1, 0.65295, -0.20177, 0.73003 },
                {1, 0.65295, -0.20177, -0.73003 },
                {1, -0.65295, 0.20177, 0.73003 },
                {1, -0.65295, 0.20177, -0.73003 },
                {1, -0.65295, -0.20177, 0.73003 },
                {1, -0.65295, -0.20177, -0.73003 },
                {1, 0.35682, 0, 0.93417 },
                {1, -0.35682, 0, 0.93417 },
                {1, 0.35682, 0, -0.93417 },
                {1, -0.35682, 0, -0.93417 },
                {1, 0, 0.93417, 0.35682 },
                {1, 0, 0.93417, -0.35682 },
                {1, 0, -0.93417, 0.35682 },
                {1, 0, -0.93417, -0.35682 },
                {1, 0.93417, 0.35682, 0 },
                {1, 0.93417, -0.35682, 0 },
                {1, -0.93417, 0.35682, 0 },
                {1, -0.93417, -0.35682, 0 },
                {1, 0.57735, 0.57735, 0.57735 },
                {1, 0.57735, 0.57735, -0.57735 },
                {1, 0.57735, -0.57735, 0.57735 },
                {1, 0.57735, -0.57735, -0.57735 },
                {1, -0.57735, 0.57735, 0.57735 },
                {1, -0.57735, 0.57735, -0.57735 },
                {1, -0.57735, -0.57735, 0.57735 },
                {1, -0.57735, -0.57735, -0.57735 },
                {1, 0, 0.52573, 0.85065 },
                {1, 0, 0.52573, -0.85065 },
                {1, 0, -0.52573, 0.85065 },
                {1, 0, -0.52573, -0.85065 },
                {1, 0.52573, 0.85065, 0 },
                {1, 0.52573, -0.85065, 0 },
                {1, -0.52573, 0.85065, 0 },
                {1, -0.52573, -0.85065, 0 },
                {1, 0.85065, 0, 0.52573 },
                {1, 0.85065, 0, -0.52573 },
                {1, -0.85065, 0, 0.52573 },
                {1, -0.85065, 0, -0.52573 }
                }), DenseMatrix).Transpose()


        ' 60 columns, identical to the first 60 columns of mPrismen_Tetra_Kleber_Oct.
        mPrismen_Tetra_Kleber_FF = CType(DenseMatrix.OfArray(New Double(,) {
                {1, 0, 0.20177, 0.97943 },
                {1, 0, 0.20177, -0.97943 },
                {1, 0, -0.20177, 0.97943 },
                {1, 0, -0.20177, -0.97943 },
                {1, 0.20177, 0.97943, 0 },
                {1, 0.20177, -0.97943, 0 },
                {1, -0.20177, 0.97943, 0 },
                {1, -0.20177, -0.97943, 0 },
                {1, 0.97943, 0, 0.20177 },
                {1, 0.97943, 0, -0.20177 },
                {1, -0.97943, 0, 0.20177 },
                {1, -0.97943, 0, -0.20177 },
                {1, 0.40355, 0.85473, 0.32648 },
                {1, 0.40355, 0.85473, -0.32648 },
                {1, 0.40355, -0.85473, 0.32648 },
                {1, 0.40355, -0.85473, -0.32648 },
                {1, -0.40355, 0.85473, 0.32648 },
                {1, -0.40355, 0.85473, -0.32648 },
                {1, -0.40355, -0.85473, 0.32648 },
                {1, -0.40355, -0.85473, -0.32648 },
                {1, 0.85473, 0.32648, 0.40355 },
                {1, 0.85473, 0.32648, -0.40355 },
                {1, 0.85473, -0.32648, 0.40355 },
                {1, 0.85473, -0.32648, -0.40355 },
                {1, -0.85473, 0.32648, 0.40355 },
                {1, -0.85473, 0.32648, -0.40355 },
                {1, -0.85473, -0.32648, 0.40355 },
                {1, -0.85473, -0.32648, -0.40355 },
                {1, 0.32648, 0.40355, 0.85473 },
                {1, 0.32648, 0.40355, -0.85473 },
                {1, 0.32648, -0.40355, 0.85473 },
                {1, 0.32648, -0.40355, -0.85473 },
                {1, -0.32648, 0.40355, 0.85473 },
                {1, -0.32648, 0.40355, -0.85473 },
                {1, -0.32648, -0.40355, 0.85473 },
                {1, -0.32648, -0.40355, -0.85473 },
                {1, 0.20177, 0.73003, 0.65295 },
                {1, 0.20177, 0.73003, -0.65295 },
                {1, 0.20177, -0.73003, 0.65295 },
                {1, 0.20177, -0.73003, -0.65295 },
                {1, -0.20177, 0.73003, 0.65295 },
                {1, -0.20177, 0.73003, -0.65295 },
                {1, -0.20177, -0.73003, 0.65295 },
                {1, -0.20177, -0.73003, -0.65295 },
                {1, 0.73003, 0.65295, 0.20177 },
                {1, 0.73003, 0.65295, -0.20177 },
                {1, 0.73003, -0.65295, 0.20177 },
                {1, 0.73003, -0.65295, -0.20177 },
                {1, -0.73003, 0.65295, 0.20177 },
                {1, -0.73003, 0.65295, -0.20177 },
                {1, -0.73003, -0.65295, 0.20177 },
                {1, -0.73003, -0.65295, -0.20177 },
                {1, 0.65295, 0.20177, 0.73003 },
                {1, 0.65295, 0.20177, -0.73003 },
                {1, 0.65295, -0.20177, 0.73003 },
                {1, 0.65295, -0.20177, -0.73003 },
                {1, -0.65295, 0.20177, 0.73003 },
                {1, -0.65295, 0.20177, -0.73003 },
                {1, -0.65295, -0.20177, 0.73003 },
                {1, -0.65295, -0.20177, -0.73003 }
                }), DenseMatrix).Transpose()

        ' 32 columns, identical to the last 32 columns of mPrismen_Tetra_Kleber_Oct. That matrix
        ' is therefore mPrismen_Tetra_Kleber_FF with these columns appended (60 + 32 = 92).
        mPrismen_Tetra_Kleber_Icos = CType(DenseMatrix.OfArray(New Double(,) {
                {1, 0.35682, 0, 0.93417 },
                {1, -0.35682, 0, 0.93417 },
                {1, 0.35682, 0, -0.93417 },
                {1, -0.35682, 0, -0.93417 },
                {1, 0, 0.93417, 0.35682 },
                {1, 0, 0.93417, -0.35682 },
                {1, 0, -0.93417, 0.35682 },
                {1, 0, -0.93417, -0.35682 },
                {1, 0.93417, 0.35682, 0 },
                {1, 0.93417, -0.35682, 0 },
                {1, -0.93417, 0.35682, 0 },
                {1, -0.93417, -0.35682, 0 },
                {1, 0.57735, 0.57735, 0.57735 },
                {1, 0.57735, 0.57735, -0.57735 },
                {1, 0.57735, -0.57735, 0.57735 },
                {1, 0.57735, -0.57735, -0.57735 },
                {1, -0.57735, 0.57735, 0.57735 },
                {1, -0.57735, 0.57735, -0.57735 },
                {1, -0.57735, -0.57735, 0.57735 },
                {1, -0.57735, -0.57735, -0.57735 },
                {1, 0, 0.52573, 0.85065 },
                {1, 0, 0.52573, -0.85065 },
                {1, 0, -0.52573, 0.85065 },
                {1, 0, -0.52573, -0.85065 },
                {1, 0.52573, 0.85065, 0 },
                {1, 0.52573, -0.85065, 0 },
                {1, -0.52573, 0.85065, 0 },
                {1, -0.52573, -0.85065, 0 },
                {1, 0.85065, 0, 0.52573 },
                {1, 0.85065, 0, -0.52573 },
                {1, -0.85065, 0, 0.52573 },
                {1, -0.85065, 0, -0.52573 }
                }), DenseMatrix).Transpose()

        ' 20 columns listed one by one. The * 1 factors leave every value unchanged.
        mPrismen_Tetra_Kleber_soll_ICOS_FF = CType(DenseMatrix.OfArray(New Double(,) {
               {1, 0.5774 * 1, 0.5774 * 1, 0.5774 * 1},
               {1, 0.3568 * 1, 0 * 1, 0.9342 * 1},
               {1, -0.9342 * 1, -0.3568 * 1, 0 * 1},
               {1, 0.9342 * 1, 0.3568 * 1, 0 * 1},
               {1, -0.5774 * 1, 0.5774 * 1, -0.5774 * 1},
               {1, 0 * 1, -0.9342 * 1, -0.3568 * 1},
               {1, -0.9342 * 1, 0.3568 * 1, 0 * 1},
               {1, 0.5774 * 1, -0.5774 * 1, 0.5774 * 1},
               {1, -0.5774 * 1, 0.5774 * 1, 0.5774 * 1},
               {1, -0.5774 * 1, -0.5774 * 1, 0.5774 * 1},
               {1, 0.5774 * 1, -0.5774 * 1, -0.5774 * 1},
               {1, 0.3568 * 1, 0 * 1, -0.9342 * 1},
               {1, -0.5774 * 1, -0.5774 * 1, -0.5774 * 1},
               {1, 0 * 1, -0.9342 * 1, 0.3568 * 1},
               {1, 0 * 1, 0.9342 * 1, -0.3568 * 1},
               {1, -0.3568 * 1, 0 * 1, 0.9342 * 1},
               {1, 0.9342 * 1, -0.3568 * 1, 0 * 1},
               {1, -0.3568 * 1, 0 * 1, -0.9342 * 1},
               {1, 0.5774 * 1, 0.5774 * 1, -0.5774 * 1},
               {1, 0 * 1, 0.9342 * 1, 0.3568 * 1}
            }), DenseMatrix).Transpose()

        ' Eight columns: the four of mPrismen followed by their negated counterparts from
        ' mPrismen_FF.
        Dim TestMatrix_Tetra_Octal As DenseMatrix

        ' Both sources are 4x4, so this matrix is 4x8. Columns i and i+4 share the leading 1 but
        ' have opposite spatial parts.
        TestMatrix_Tetra_Octal = DenseMatrix.Create(mPrismen.RowCount, mPrismen.ColumnCount * 2, 0)
        For i As Integer = 0 To mPrismen.ColumnCount - 1
            TestMatrix_Tetra_Octal.SetColumn(i, mPrismen.Column(i))
            TestMatrix_Tetra_Octal.SetColumn(i + mPrismen.ColumnCount, mPrismen_FF.Column(i))
        Next

        '######### Atrix aus mY31 vorgaben
        Dim SinMat(6) As DenseMatrix

        ' The identity matrix, which the transpose leaves unchanged.
        SinMat(0) = DenseMatrix.OfArray(New Double(,) {
        {1, 0, 0},
        {0, 1, 0},
        {0, 0, 1}
        }).Transpose()


        ' Adding the ones row makes SinMat(0) 4x3 with columns [1,1,0,0], [1,0,1,0] and [1,0,0,1],
        ' the same values as mPrismen_soll_FF.
        SinMat(0) = DenseMatrix.OfRows({DenseVector.Create(3, 1), SinMat(0).Row(0), SinMat(0).Row(1), SinMat(0).Row(2)})

        ' The negated identity, with columns such as (-1,0,0).
        SinMat(1) = DenseMatrix.OfArray(New Double(,) {
        {1, 0, 0},
        {0, 1, 0},
        {0, 0, 1}
        }).Transpose.Negate()


        ' The ones row is added after the negation, so it stays +1. The first column is
        ' [1,-1,0,0].
        SinMat(1) = DenseMatrix.OfRows({DenseVector.Create(3, 1), SinMat(1).Row(0), SinMat(1).Row(1), SinMat(1).Row(2)})

        ' A 4x6 matrix: the three columns of SinMat(0) followed by the three of SinMat(1).
        SinMat(2) = DenseMatrix.Create(SinMat(0).RowCount, 2 * SinMat(0).ColumnCount, 0)
        For i As Integer = 0 To SinMat(0).ColumnCount - 1
            SinMat(2).SetColumn(i, SinMat(0).Column(i))
            SinMat(2).SetColumn(i + SinMat(0).ColumnCount, SinMat(1).Column(i))
        Next

        ' A 4x14 matrix: the eight columns of TestMatrix_Tetra_Octal followed by the six of
        ' SinMat(2). Both sources have four rows, which SetColumn needs to match the target's row
        ' count.
        SinMat(3) = DenseMatrix.Create(TestMatrix_Tetra_Octal.RowCount, TestMatrix_Tetra_Octal.ColumnCount + SinMat(2).ColumnCount, 0)
        For i As Integer = 0 To TestMatrix_Tetra_Octal.ColumnCount - 1
            SinMat(3).SetColumn(i, TestMatrix_Tetra_Octal.Column(i))
        Next

        ' The offset of 8 places the SinMat(2) columns at positions 8 to 13, after the copied
        ' block.
        For i As Integer = 0 To SinMat(2).ColumnCount - 1
            SinMat(3).SetColumn(TestMatrix_Tetra_Octal.ColumnCount + i, SinMat(2).Column(i))
        Next

        ' Each case picks the candidate whose column count equals the state count: 92, 60, 32, 20,
        ' 14, 8, 6, 4 or 3. DenseMatrix.OfMatrix stores a new matrix built from the chosen local,
        ' not the local itself.
        Select Case Param.DevTest.NumStatesInTable
                Case 92 ' Prismen und Pyramiden
                    Param.DevTest.mSin_soll = DenseMatrix.OfMatrix(mPrismen_Tetra_Kleber_Oct)
                Case 60 ' Tetra_Kleber
                    Param.DevTest.mSin_soll = DenseMatrix.OfMatrix(mPrismen_Tetra_Kleber_FF)
                Case 32 '# octa_kleber
                    Param.DevTest.mSin_soll = DenseMatrix.OfMatrix(mPrismen_Tetra_Kleber_Icos)
                Case 20
                    Param.DevTest.mSin_soll = DenseMatrix.OfMatrix(mPrismen_Tetra_Kleber_soll_ICOS_FF)
                Case 14 ' Icos + FF + 14 FF fest
                    Param.DevTest.mSin_soll = DenseMatrix.OfMatrix(SinMat(3))
                Case 8 '# octa
                    Param.DevTest.mSin_soll = DenseMatrix.OfMatrix(TestMatrix_Tetra_Octal)
                Case 6 'Tetra 0 oder oct
                    Param.DevTest.mSin_soll = DenseMatrix.OfMatrix(SinMat(2))
                Case 4
                    Param.DevTest.mSin_soll = DenseMatrix.OfMatrix(mPrismen)
                Case 3
                    Param.DevTest.mSin_soll = DenseMatrix.OfMatrix(mPrismen_soll_FF)

                ' Any other count, including 0 or a negative value, yields the single-column
                ' matrix built from the reference vector.
                Case Else
                    Param.DevTest.mSin_soll = DenseMatrix.OfMatrix(mPrismen_fein_Octahedron)

            End Select

    End Sub




End Class
