''' <summary>
''' Holds one bad value and its count; all members come from the base class.
''' </summary>
Public Class ImportRecordsBadValueWarning
	Inherits ImportRecordsBadValueWarningGeneratedBase
End Class
