''' <summary>
''' Dialog form that hosts the part search control used by ShowPartFindAny.
''' </summary>
Public Class VeltaLiaFormDsPartFind

End Class
