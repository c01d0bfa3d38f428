Imports Aldenor.Qt.Dx

Namespace Node.Calendars
	''' <summary>
	''' Wraps the VeltaLiaCalendarType enum so it can serve as a node property value.
	''' </summary>
	Public Class VeltaLiaDxCalendarType
		Inherits VeltaLiaDxEnum(Of VeltaLiaCalendarType)

	End Class 'VeltaLiaDxCalendarType
End Namespace 'Calendars
