''' <summary>
''' Concrete wire tag record, with all its fields and persistence inherited.
''' </summary>
Public Class ProjectDbVsdWireTag
    Inherits ProjectDbVsdWireTagGeneratedBase

End Class
