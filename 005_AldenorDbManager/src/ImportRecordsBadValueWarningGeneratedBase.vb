' Holds one rejected value and how often it was seen; Count starts at 0 and the warning collection
' raises it on each repeat.
Option Strict On
Option Explicit On

Public Class ImportRecordsBadValueWarningGeneratedBase
	Private mvarBadValue As String
	Private mvarCount As Integer
	Public Overridable Property BadValue() As String
		Get
			BadValue = mvarBadValue
		End Get
		Set(ByVal Value As String)
			mvarBadValue = Value
		End Set
	End Property
	Public Overridable Property Count() As Integer
		Get
			Count = mvarCount
		End Get
		Set(ByVal Value As Integer)
			mvarCount = Value
		End Set
	End Property
End Class
