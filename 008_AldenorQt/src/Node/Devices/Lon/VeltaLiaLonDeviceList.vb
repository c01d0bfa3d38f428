' Typed list for holding LON device nodes, adding no members.
Namespace Node.Devices.Lon
	Public Class VeltaLiaLonDeviceList
		Inherits Generic.List(Of VeltaLiaLonDeviceNode)

	End Class
End Namespace
