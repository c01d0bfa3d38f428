''' <summary>
''' Typed list of reflection properties, filled by the exclusive node property lookup.
''' </summary>
Public Class VeltaLiaReflectionPropertyList
    Inherits Global.System.Collections.Generic.List(Of VeltaLiaReflectionProperty)

End Class
