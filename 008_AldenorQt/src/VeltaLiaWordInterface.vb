''' <summary>
''' Declares a public class with no members; its Open/Close region holds no code.
''' </summary>
Public Class VeltaLiaWordInterface

#Region "Open/Close"

#End Region


End Class
