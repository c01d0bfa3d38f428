''' <summary>
''' Millisecond counts for common spans; MAX_WAIT_TIME, 24 days or 2,073,600,000, still fits in an
''' Integer.
''' </summary>
Public Class SwTimeConstants

    Public Const MILLISEC_PER_SEC As Integer = 1000
    Public Const MILLISEC_PER_MIN As Integer = 1000 * 60
    Public Const MILLISEC_PER_HOUR As Integer = 1000 * 60 * 60
    Public Const MILLISEC_PER_DAY As Integer = 1000 * 60 * 60 * 24
    Public Const MAX_WAIT_TIME As Integer = (1000 * 60 * 60 * 24) * 24

End Class
