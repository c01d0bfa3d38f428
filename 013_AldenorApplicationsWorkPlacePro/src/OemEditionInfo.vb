''' <summary>
''' Edition-specific settings held as plain values, with no validation or defaults.
''' </summary>
Public Class OemEditionInfo
  Public Property ApplicationTitle() As String ' Title for the program
  Public Property OemEdition() As OemEditions  ' Enumerated type for the edition
  Public Property Include13Utilities() As Boolean
  Public Property Include20Utilities() As Boolean
  Public Property DefaultEmailFromDomain() As String ' The default domain name to use for email
End Class
