' Converts text to a Guid and returns Guid.Empty for blank, malformed or Nothing input instead of
' throwing.
Namespace Aldenor.Types
  Public Class SwGuid
    Public Shared Function Parse(strGuid As String) As Guid
      Try
        If strGuid.Trim = String.Empty Then
          Return System.Guid.Empty
        End If
        Return New Guid(strGuid)
      Catch ex As Exception
        Return System.Guid.Empty
      End Try
    End Function
  End Class
End Namespace
