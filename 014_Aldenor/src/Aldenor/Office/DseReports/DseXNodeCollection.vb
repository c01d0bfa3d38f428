' Concrete node collection whose behaviour comes entirely from its base class.
Namespace Aldenor.Office.DseReports
	Public Class DseXNodeCollection
		Inherits DseXNodeCollectionGeneratedBase
	End Class
End Namespace
