''' <summary>
''' Base for push clients that holds the server address and port and leaves Open and Close to
''' subclasses. IsConnected can be set only by derived classes, either through its setter or through
''' the protected mvarIsConnected field.
''' </summary>
Public MustInherit Class SwPushClientBase

	Public Property ServerAddress As String = String.Empty
	Public Property ServerPort As Integer = 0

	'------------------------------------------------------------------------------------------------------------
	Protected mvarIsConnected As Boolean = False
	Public Property IsConnected As Boolean
		Get
			Return mvarIsConnected
		End Get
		Protected Set(value As Boolean)
			mvarIsConnected = value
		End Set
	End Property

	'------------------------------------------------------------------------------------------------------------
	Protected MustOverride Function Open() As Boolean
	Protected MustOverride Sub Close()

End Class
