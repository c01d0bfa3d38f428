''' <summary>
''' Keyed collection of bad-value warnings; all members come from the base class.
''' </summary>
Public Class ImportRecordsBadValueWarningCollection
	Inherits ImportRecordsBadValueWarningCollectionGeneratedBase
End Class
