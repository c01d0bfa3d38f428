' Runs an action once after a delay; each instance keeps one Forms timer, so another call replaces
' the pending action and restarts the wait.
Namespace Aldenor

	Public Class SwTimer
		Public Sub DoThisAfterTime(ByVal intMilliseconds As Integer, ByVal act As Action)
			Static Timer As New System.Windows.Forms.Timer
			Static Done As EventHandler
			RemoveHandler Timer.Tick, Done
			Done = Sub()
					   Timer.Stop()
					   act()
				   End Sub
			AddHandler Timer.Tick, Done
			Timer.Stop()
			Timer.Interval = intMilliseconds
			Timer.Start()
		End Sub
	End Class

End Namespace
