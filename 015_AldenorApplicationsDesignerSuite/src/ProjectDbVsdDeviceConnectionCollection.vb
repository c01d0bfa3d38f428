''' <summary>
''' Named collection of device connections; all its behaviour comes from the generated base.
''' </summary>
Public Class ProjectDbVsdDeviceConnectionCollection
	Inherits ProjectDbVsdDeviceConnectionCollectionGeneratedBase

End Class
