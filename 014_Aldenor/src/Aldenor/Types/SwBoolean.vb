' Converts nullable, string and arbitrary object values to Boolean and Boolean to Integer, falling
' back to False or a caller-given default instead of throwing.
Namespace Aldenor.Types
  Public Class SwBoolean
    Public Shared Function ToInteger(bool As Boolean) As Integer
      '  Convert a Vbscript value to a true Integer.
      If bool Then
        ' Returns 1 for True, unlike VB's CInt(True), which gives -1.
        Return 1
      End If
      Return 0
    End Function

    Public Shared Function Parse(strBoolValue As String) As Boolean
      Return SwString.StrToBoolean(strBoolValue, "")
    End Function

    Public Shared Function ToBoolean(obj As Object) As Boolean
      ' DBNull and any value that CBool cannot convert, such as non-Boolean text, give False.
      If IsDBNull(obj) Then Return False
      Try
        Return CBool(obj)
      Catch ex As Exception
        Return False
      End Try
    End Function

    Public Shared Function GetValueFromNullable(b As Boolean?) As Boolean
      If b Is Nothing Then Return False
      Return b.Value
    End Function

    Public Shared Function SafeCast(value As Object, Optional boolDefault As Boolean = False) As Boolean
      ' Aldenor.Types.SwBoolean.SafeCast(ObjectExpression, [nDefault])
      ' nDefault If casting fails, the expression will return nDefault.
      Try
        ' Nothing is checked first because CBool(Nothing) would give False even when boolDefault
        ' is True.
        If value Is Nothing Then Return boolDefault
        If IsDBNull(value) Then Return boolDefault
        Return CBool(value)
      Catch ex As Exception
        Return boolDefault
      End Try
    End Function
  End Class
End Namespace
