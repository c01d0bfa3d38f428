' A list of password nodes with a case-insensitive lookup by user name that returns the first
' match or Nothing.
Option Explicit On
Option Strict On
Public Class VeltaLiaPasswordList
  Inherits List(Of VeltaLiaPasswordNode)

  Public Function FindByUserName(strUserName As String) As VeltaLiaPasswordNode
    Dim qtPassword As VeltaLiaPasswordNode

    For Each qtPassword In Me
      If qtPassword.Username.Value.ToLower = strUserName.ToLower Then
        Return qtPassword
      End If
    Next

    Return Nothing
  End Function
End Class
