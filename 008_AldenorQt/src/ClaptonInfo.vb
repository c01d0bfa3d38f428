''' <summary>
''' Plain data holding license flags, an overall licensed flag, and the last error code and message.
''' </summary>
Public Structure ClaptonInfo
    Public LicenseBits() As Boolean
    Public LastErrorCode As Integer
    Public LastErrorMessage As String
    Public IsLicensed As Boolean
End Structure
