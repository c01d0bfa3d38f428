Imports Aldenor.Data
Imports Aldenor.Types

''' <summary>
''' One device connection record. LoadFromDatabase builds it from a DataRow, and
''' InsertIntoDatabase writes it to whichever table name it is given.
''' </summary>
Public Class ProjectDbVsdDeviceConnectionGeneratedBase
	'' private member variable declarations
	Private mvarVsdDeviceConnectionID As Integer
	Private mvarVsdFileID As Integer
	Private mvarVisioPageID As Integer
	Private mvarVisioShapeID As Integer
	Private mvarVsdPartID As Integer
	''' <summary>
	''' The text form of the address, kept alongside the integer parts NetworkA to NetworkE. The
	''' derived class's setter fills those parts from this text.
	''' </summary>
	Private mvarNetworkAddress As String
	Private mvarNetworkA As Integer
	Private mvarNetworkB As Integer
	Private mvarNetworkC As Integer
	Private mvarNetworkD As Integer
	Private mvarNetworkE As Integer
	Private mvarBusType As String
	Private mvarToDevice As String
	Private mvarFromDevice As String
	Private mvarSoftwareFile As String
	''' <summary>
	''' Set only by LoadFromDatabase, to the row the object was read from. InsertIntoDatabase
	''' does not read it.
	''' </summary>
	Private mvarDataRow As DataRow

	''
	'' PrimaryKeyValue property
	Public Overridable Property PrimaryKeyValue() As Integer
		Get
			' PrimaryKeyValue is another name for VsdDeviceConnectionID. Collections key items
			' by its string form.
			Return VsdDeviceConnectionID
		End Get
		Set(Value As Integer)
			VsdDeviceConnectionID = Value
		End Set
	End Property

	''
	'' reference to DataRow (optional)
	Public Overridable Property DataRow() As DataRow
		Get
			Return mvarDataRow
		End Get
		Set(Value As DataRow)
			mvarDataRow = Value
		End Set
	End Property

	''
	'' VsdDeviceConnectionID property
	Public Overridable Property VsdDeviceConnectionID() As Integer
		Get
			Return mvarVsdDeviceConnectionID
		End Get
		Set(Value As Integer)
			mvarVsdDeviceConnectionID = Value
		End Set
	End Property

	''
	'' VsdFileID property
	Public Overridable Property VsdFileID() As Integer
		Get
			Return mvarVsdFileID
		End Get
		Set(Value As Integer)
			mvarVsdFileID = Value
		End Set
	End Property

	''
	'' VisioPageID property
	Public Overridable Property VisioPageID() As Integer
		Get
			Return mvarVisioPageID
		End Get
		Set(Value As Integer)
			mvarVisioPageID = Value
		End Set
	End Property

	''
	'' VisioShapeID property
	Public Overridable Property VisioShapeID() As Integer
		Get
			Return mvarVisioShapeID
		End Get
		Set(Value As Integer)
			mvarVisioShapeID = Value
		End Set
	End Property

	''
	'' VsdPartID property
	Public Overridable Property VsdPartID() As Integer
		Get
			Return mvarVsdPartID
		End Get
		Set(Value As Integer)
			mvarVsdPartID = Value
		End Set
	End Property

	''
	'' NetworkAddress property
	Public Overridable Property NetworkAddress() As String
		Get
			Return mvarNetworkAddress
		End Get
		Set(Value As String)
			mvarNetworkAddress = Value
		End Set
	End Property

	''
	'' NetworkA property
	Public Overridable Property NetworkA() As Integer
		Get
			Return mvarNetworkA
		End Get
		Set(Value As Integer)
			mvarNetworkA = Value
		End Set
	End Property

	''
	'' NetworkB property
	Public Overridable Property NetworkB() As Integer
		Get
			Return mvarNetworkB
		End Get
		Set(Value As Integer)
			mvarNetworkB = Value
		End Set
	End Property

	''
	'' NetworkC property
	Public Overridable Property NetworkC() As Integer
		Get
			Return mvarNetworkC
		End Get
		Set(Value As Integer)
			mvarNetworkC = Value
		End Set
	End Property

	''
	'' NetworkD property
	Public Overridable Property NetworkD() As Integer
		Get
			Return mvarNetworkD
		End Get
		Set(Value As Integer)
			mvarNetworkD = Value
		End Set
	End Property

	''
	'' NetworkE property
	Public Overridable Property NetworkE() As Integer
		Get
			Return mvarNetworkE
		End Get
		Set(Value As Integer)
			mvarNetworkE = Value
		End Set
	End Property

	''
	'' BusType property
	Public Overridable Property BusType() As String
		Get
			Return mvarBusType
		End Get
		Set(Value As String)
			mvarBusType = Value
		End Set
	End Property

	''
	'' ToDevice property
	Public Overridable Property ToDevice() As String
		Get
			Return mvarToDevice
		End Get
		Set(Value As String)
			mvarToDevice = Value
		End Set
	End Property

	''
	'' FromDevice property
	Public Overridable Property FromDevice() As String
		Get
			Return mvarFromDevice
		End Get
		Set(Value As String)
			mvarFromDevice = Value
		End Set
	End Property

	''
	'' SoftwareFile property
	Public Overridable Property SoftwareFile() As String
		Get
			Return mvarSoftwareFile
		End Get
		Set(Value As String)
			mvarSoftwareFile = Value
		End Set
	End Property

	''
	'' Create instance of this class and populate data from dr
	'' (dr can come from any table, but must contain all necessary fields)
	Public Shared Function LoadFromDatabase(dr As DataRow) As ProjectDbVsdDeviceConnection

		' This builds the derived type, so its NetworkAddress setter runs during the load
		' below.
		Dim obj As New ProjectDbVsdDeviceConnection

		obj.VsdDeviceConnectionID = SwDataRow.GetIntegerValue(dr, "VsdDeviceConnectionID", 0, 0)
		obj.VsdFileID = SwDataRow.GetIntegerValue(dr, "VsdFileID", 0, 0)
		obj.VisioPageID = SwDataRow.GetIntegerValue(dr, "VisioPageID", 0, 0)
		obj.VisioShapeID = SwDataRow.GetIntegerValue(dr, "VisioShapeID", 0, 0)
		obj.VsdPartID = SwDataRow.GetIntegerValue(dr, "VsdPartID", 0, 0)
		' Going through the derived setter also splits this text into NetworkA to NetworkE.
		obj.NetworkAddress = SwDataRow.GetStringValue(dr, "NetworkAddress", "", "")
		obj.NetworkA = SwDataRow.GetIntegerValue(dr, "NetworkA", 0, 0)
		obj.NetworkB = SwDataRow.GetIntegerValue(dr, "NetworkB", 0, 0)
		obj.NetworkC = SwDataRow.GetIntegerValue(dr, "NetworkC", 0, 0)
		obj.NetworkD = SwDataRow.GetIntegerValue(dr, "NetworkD", 0, 0)
		obj.NetworkE = SwDataRow.GetIntegerValue(dr, "NetworkE", 0, 0)
		obj.BusType = SwDataRow.GetStringValue(dr, "BusType", "", "")
		obj.ToDevice = SwDataRow.GetStringValue(dr, "ToDevice", "", "")
		obj.FromDevice = SwDataRow.GetStringValue(dr, "FromDevice", "", "")
		obj.SoftwareFile = SwDataRow.GetStringValue(dr, "SoftwareFile", "", "")

		obj.DataRow = dr

		Return obj

	End Function

	''
	'' saves all settable properties to the database
	''
	'' if insert was successful and primary key is a single integer field, then
	'' it will update the primary key property and return an empty string.
	'' Otherwise it will build an error message and return it to the caller.
	''
	'' insert fields into table strTableName
	'' This allows many-to-one classes to use same insert program
	Public Function InsertIntoDatabase(swCmd As SwDbCommand, strTableName As String) As String

		Dim intInsertedId As Integer
		Dim strSQL As String
		Dim strError As String = String.Empty

		' VsdDeviceConnectionID is left out of the column list, so the table supplies the new
		' ID. The value list must stay in the same order as the column list. Only the last
		' StrSqlParam gets True. The numeric argument differs per string column, so keep it
		' with its column if columns are moved.
		strSQL = "INSERT INTO " & strTableName & " " &
			"([VsdFileID], [VisioPageID], [VisioShapeID], [VsdPartID], [NetworkAddress], [NetworkA], [NetworkB], [NetworkC], [NetworkD], [NetworkE], [BusType], [ToDevice], [FromDevice], [SoftwareFile]) " &
			"VALUES (" & StrSqlParam(VsdFileID, False) &
			StrSqlParam(VisioPageID, False) &
			StrSqlParam(VisioShapeID, False) &
			StrSqlParam(VsdPartID, False) &
			StrSqlParam(NetworkAddress, 32, False) &
			StrSqlParam(NetworkA, False) &
			StrSqlParam(NetworkB, False) &
			StrSqlParam(NetworkC, False) &
			StrSqlParam(NetworkD, False) &
			StrSqlParam(NetworkE, False) &
			StrSqlParam(BusType, 10, False) &
			StrSqlParam(ToDevice, 20, False) &
			StrSqlParam(FromDevice, 20, False) &
			StrSqlParam(SoftwareFile, 30, True) &
			")"

		swCmd.ExecuteNonQuery(strSQL, strError)
		' If the insert fails, its error is returned and the ID property keeps its previous
		' value.
		If strError <> "" Then Return strError

		'' If I get here, then the insert worked
		'' But is it really there???
		'' I'm going to retrieve it using @@IDENTITY
		strSQL = "SELECT @@IDENTITY AS MaxID"

		' Takes the autonumber of this connection's last insert as the new row's ID. A result of
		' 0 or less leaves VsdDeviceConnectionID unchanged.
		intInsertedId = CInt(swCmd.ExecuteScalar(strSQL, strError))
		If intInsertedId > 0 Then
			VsdDeviceConnectionID = intInsertedId
		End If


		' An empty string means both the insert and the ID lookup reported no error.
		Return strError

	End Function

End Class
