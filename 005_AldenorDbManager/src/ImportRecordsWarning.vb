''' <summary>
''' Field warning whose constructor always creates an empty bad-value collection.
''' </summary>
Public Class ImportRecordsWarning
	Inherits ImportRecordsWarningGeneratedBase

  Public Sub New()
    Me.BadValueWarnings = New ImportRecordsBadValueWarningCollection
  End Sub

End Class
