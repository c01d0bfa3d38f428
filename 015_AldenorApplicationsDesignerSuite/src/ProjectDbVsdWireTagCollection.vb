''' <summary>
''' Concrete wire tag collection, with all behaviour inherited unchanged.
''' </summary>
Public Class ProjectDbVsdWireTagCollection
    Inherits ProjectDbVsdWireTagCollectionGeneratedBase

End Class
