' Reads a nullable Boolean and treats a missing value as False.
Namespace Aldenor.Types
  Public Module BooleanNullableExtensions
    Public Function GetValueOrFalse(this As Boolean?) As Boolean
      If this Is Nothing Then Return False
      Return this.Value
    End Function
  End Module
End Namespace
