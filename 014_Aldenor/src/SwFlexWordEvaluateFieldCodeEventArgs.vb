''' <summary>
''' Carries a field code to a handler, which fills Result and HadError.
''' </summary>
Public Class SwFlexWordEvaluateFieldCodeEventArgs
  Inherits EventArgs

  Public FieldCode As String = String.Empty
  Public HadError As Boolean = False
  Public Result As String = String.Empty

  Public Sub New(strFieldCode As String)
    MyBase.New()
    FieldCode = strFieldCode
  End Sub

End Class
