Namespace Node.Screens.Elements

    ''' <summary>
    ''' Nodelist for the elements of a screen
    ''' </summary>
    ''' <remarks></remarks>
    Public Class VeltaLiaScreenElementList : Inherits List(Of VeltaLiaScreenElementNode)
        Implements Base.IVeltaLiaNodeList

    End Class


End Namespace
