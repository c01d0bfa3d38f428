' Holds the name of one imported field and the collection of its bad values; BadValueWarnings
' stays Nothing unless assigned, which the ImportRecordsWarning constructor does.
Option Strict On
Option Explicit On

Public Class ImportRecordsWarningGeneratedBase
	Private mvarFieldName As String
	Private mvarBadValueWarnings As ImportRecordsBadValueWarningCollection
	Public Overridable Property FieldName() As String
		Get
			FieldName = mvarFieldName
		End Get
		Set(ByVal Value As String)
			mvarFieldName = Value
		End Set
	End Property
	Public Overridable Property BadValueWarnings() As ImportRecordsBadValueWarningCollection
		Get
			BadValueWarnings = mvarBadValueWarnings
		End Get
		Set(ByVal Value As ImportRecordsBadValueWarningCollection)
			mvarBadValueWarnings = Value
		End Set
	End Property
End Class
