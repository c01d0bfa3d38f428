''' <summary>
''' Keeps the NetworkAddress text and its numeric parts NetworkA to NetworkE in step. Setting
''' NetworkAddress splits the text on colons and copies each numeric piece to the part at the same
''' position. For example, "3:12:x:7" sets parts 1, 2 and 4 to 3, 12 and 7 and leaves part 3 alone.
''' Part numbers outside 1 to 5 are ignored when set and read back as 0.
''' </summary>
Public Class ProjectDbVsdDeviceConnection
	Inherits ProjectDbVsdDeviceConnectionGeneratedBase

	Public Overloads ReadOnly Property NetworkAddress(intPart As Integer) As Integer
		Get
			Select Case intPart
				Case 1 : Return (MyBase.NetworkA)
				Case 2 : Return (MyBase.NetworkB)
				Case 3 : Return (MyBase.NetworkC)
				Case 4 : Return (MyBase.NetworkD)
				Case 5 : Return (MyBase.NetworkE)
			End Select
		End Get
	End Property

	Public Sub SetNetworkAddressPart(intPart As Integer, intValue As Integer)
		Select Case intPart
			Case 1 : MyBase.NetworkA = intValue
			Case 2 : MyBase.NetworkB = intValue
			Case 3 : MyBase.NetworkC = intValue
			Case 4 : MyBase.NetworkD = intValue
			Case 5 : MyBase.NetworkE = intValue
		End Select
	End Sub

	Public Overloads Overrides Property NetworkAddress() As String
		Get
			Return MyBase.NetworkAddress
		End Get
		Set(Value As String)
			Dim strParts As String()
			Dim intIndex As Integer

			MyBase.NetworkAddress = Value
			strParts = Value.Split(":"c)
			For intIndex = 1 To strParts.Length
				If IsNumeric(strParts(intIndex - 1)) Then SetNetworkAddressPart(intIndex, CInt(strParts(intIndex - 1)))
			Next
		End Set
	End Property

End Class
