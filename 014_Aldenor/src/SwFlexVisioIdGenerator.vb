''' <summary>
''' Hands out increasing integer IDs, starting at 1 for each instance.
''' </summary>
Public Class SwFlexVisioIdGenerator
  Private Property CurrentId As Integer = 0
  Public Function NextId() As Integer
    CurrentId += 1
    Return CurrentId
  End Function
End Class
