' Stand-in for the maker's native PmLib (of which Module1.cs is the managed start-up).
' The native library is not to be had: this stand-in reports its own version only.
Public Class PmLib

    Public Shared Function pm_getVersion() As String
        Return "PmLib stand-in 1.0"
    End Function

    Public Shared Function pm_getVersionMatrixWrapper() As String
        Return "MatrixWrapper stand-in 1.0"
    End Function

End Class
