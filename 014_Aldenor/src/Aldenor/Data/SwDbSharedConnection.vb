' Lets nested callers share one open connection and command. DbOpen opens the connection only when
' it is not already open with a cached command. DbClose closes it only for the caller that
' actually opened it.
Imports System.Data

Namespace Aldenor.Data
Public Class SwDbSharedConnection
	Private mvarDbConnection As SwDbConnection
	Private mvarDbCommand As SwDbCommand

	Public Sub New(ByVal strDatabaseFileName As String)
	End Sub

	Public Sub New(ByVal swConn As SwDbConnection)
		mvarDbConnection = swConn.Clone
	End Sub

	Public Overridable Function DbOpen(ByRef boolWasAlreadyOpen As Boolean, ByRef strError As String) As SwDbCommand
		Select Case True
			Case (mvarDbConnection Is Nothing)
				strError = "Connection not specified"
				boolWasAlreadyOpen = False
				Return Nothing
			Case (mvarDbConnection.State = ConnectionState.Open) AndAlso mvarDbCommand IsNot Nothing
				boolWasAlreadyOpen = True
				Return mvarDbCommand
			Case Else
				boolWasAlreadyOpen = False
				Dim cmd = mvarDbConnection.Open(strError)
				If strError <> "" Then Return Nothing
				mvarDbCommand = cmd
				Return cmd
		End Select
	End Function

	''' <summary>
	''' Pass the flag DbOpen gave back: an outer DbOpen gets False and an inner one True, so the
	''' inner DbClose does nothing and the outer one clears the command and closes.
	''' </summary>
	Public Overridable Sub DbClose(ByVal boolWasAlreadyOpen As Boolean)
		If boolWasAlreadyOpen OrElse mvarDbConnection Is Nothing Then Exit Sub
		mvarDbCommand = Nothing
		mvarDbConnection.Close()
	End Sub
End Class
End Namespace
