''' <summary>
''' Declares a public class with no members; its Open/Close region holds no code.
''' </summary>
Public Class VeltaLiaVisioInterface

#Region "Open/Close"

#End Region


End Class
