''' <summary>
''' Declares an empty class with no members and no base type other than Object.
''' </summary>
Public Class XVeltaLiaAsdBlockAttributeNode

End Class
