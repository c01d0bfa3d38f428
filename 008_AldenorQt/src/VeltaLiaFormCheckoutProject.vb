''' <summary>
''' Checkout dialog whose layout and single label come from its designer part.
''' </summary>
Public Class VeltaLiaFormCheckoutProject

End Class
