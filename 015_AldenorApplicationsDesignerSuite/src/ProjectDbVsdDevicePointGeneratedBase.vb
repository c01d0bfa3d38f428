Imports Aldenor.Data
Imports Aldenor.Types

''' <summary>
''' One device point record. LoadFromDatabase builds it from a DataRow, and InsertIntoDatabase
''' writes it to whichever table name it is given.
''' </summary>
Public Class ProjectDbVsdDevicePointGeneratedBase
	'' private member variable declarations
	Private mvarVsdDevicePointID As Integer
	Private mvarVsdFileID As Integer
	Private mvarVisioPageID As Integer
	Private mvarVisioShapeID As Integer
	Private mvarVsdPartID As Integer
	Private mvarIoType As String
	Private mvarPointName As String
	Private mvarPointBomTag As String
	Private mvarPointPartNumber As String
	Private mvarPointSoftwareTag As String
	''' <summary>
	''' PointType and PointTypeDescription are stored as given. Neither is derived from the
	''' other in this class.
	''' </summary>
	Private mvarPointType As Integer
	Private mvarPointTypeDescription As String
	''' <summary>
	''' Set only by LoadFromDatabase, to the row the object was read from. InsertIntoDatabase
	''' does not read it.
	''' </summary>
	Private mvarDataRow As DataRow

	''
	'' PrimaryKeyValue property
	Public Overridable Property PrimaryKeyValue() As Integer
		Get
			' PrimaryKeyValue is another name for VsdDevicePointID. Collections key items by
			' its string form.
			Return VsdDevicePointID
		End Get
		Set(Value As Integer)
			VsdDevicePointID = Value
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
	'' VsdDevicePointID property
	Public Overridable Property VsdDevicePointID() As Integer
		Get
			Return mvarVsdDevicePointID
		End Get
		Set(Value As Integer)
			mvarVsdDevicePointID = Value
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
	'' IoType property
	Public Overridable Property IoType() As String
		Get
			Return mvarIoType
		End Get
		Set(Value As String)
			mvarIoType = Value
		End Set
	End Property

	''
	'' PointName property
	Public Overridable Property PointName() As String
		Get
			Return mvarPointName
		End Get
		Set(Value As String)
			mvarPointName = Value
		End Set
	End Property

	''
	'' PointBomTag property
	Public Overridable Property PointBomTag() As String
		Get
			Return mvarPointBomTag
		End Get
		Set(Value As String)
			mvarPointBomTag = Value
		End Set
	End Property

	''
	'' PointPartNumber property
	Public Overridable Property PointPartNumber() As String
		Get
			Return mvarPointPartNumber
		End Get
		Set(Value As String)
			mvarPointPartNumber = Value
		End Set
	End Property

	''
	'' PointSoftwareTag property
	Public Overridable Property PointSoftwareTag() As String
		Get
			Return mvarPointSoftwareTag
		End Get
		Set(Value As String)
			mvarPointSoftwareTag = Value
		End Set
	End Property

	''
	'' PointType property
	Public Overridable Property PointType() As Integer
		Get
			Return mvarPointType
		End Get
		Set(Value As Integer)
			mvarPointType = Value
		End Set
	End Property

	''
	'' PointTypeDescription property
	Public Overridable Property PointTypeDescription() As String
		Get
			Return mvarPointTypeDescription
		End Get
		Set(Value As String)
			mvarPointTypeDescription = Value
		End Set
	End Property

	''
	'' Create instance of this class and populate data from dr
	'' (dr can come from any table, but must contain all necessary fields)
	Public Shared Function LoadFromDatabase(dr As DataRow) As ProjectDbVsdDevicePoint

		' This builds the derived type, so any property it overrides runs its own setter
		' during the load below.
		Dim obj As New ProjectDbVsdDevicePoint

		obj.VsdDevicePointID = SwDataRow.GetIntegerValue(dr, "VsdDevicePointID", 0, 0)
		obj.VsdFileID = SwDataRow.GetIntegerValue(dr, "VsdFileID", 0, 0)
		obj.VisioPageID = SwDataRow.GetIntegerValue(dr, "VisioPageID", 0, 0)
		obj.VisioShapeID = SwDataRow.GetIntegerValue(dr, "VisioShapeID", 0, 0)
		obj.VsdPartID = SwDataRow.GetIntegerValue(dr, "VsdPartID", 0, 0)
		obj.IoType = SwDataRow.GetStringValue(dr, "IoType", "", "")
		obj.PointName = SwDataRow.GetStringValue(dr, "PointName", "", "")
		obj.PointBomTag = SwDataRow.GetStringValue(dr, "PointBomTag", "", "")
		obj.PointPartNumber = SwDataRow.GetStringValue(dr, "PointPartNumber", "", "")
		obj.PointSoftwareTag = SwDataRow.GetStringValue(dr, "PointSoftwareTag", "", "")
		obj.PointType = SwDataRow.GetIntegerValue(dr, "PointType", 0, 0)
		' Every column is read by name. A row from another table must carry the same column
		' names.
		obj.PointTypeDescription = SwDataRow.GetStringValue(dr, "PointTypeDescription", "", "")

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

		' VsdDevicePointID is left out of the column list, so the table supplies the new ID.
		' The value list must stay in the same order as the column list. Only the last
		' StrSqlParam gets True. The numeric argument differs per string column, so keep it
		' with its column if columns are moved.
		strSQL = "INSERT INTO " & strTableName & " " &
			"([VsdFileID], [VisioPageID], [VisioShapeID], [VsdPartID], [IoType], [PointName], [PointBomTag], [PointPartNumber], [PointSoftwareTag], [PointType], [PointTypeDescription]) " &
			"VALUES (" & StrSqlParam(VsdFileID, False) &
			StrSqlParam(VisioPageID, False) &
			StrSqlParam(VisioShapeID, False) &
			StrSqlParam(VsdPartID, False) &
			StrSqlParam(IoType, 8, False) &
			StrSqlParam(PointName, 12, False) &
			StrSqlParam(PointBomTag, 12, False) &
			StrSqlParam(PointPartNumber, 32, False) &
			StrSqlParam(PointSoftwareTag, 32, False) &
			StrSqlParam(PointType, False) &
			StrSqlParam(PointTypeDescription, 50, True) &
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
		' 0 or less leaves VsdDevicePointID unchanged.
		intInsertedId = CInt(swCmd.ExecuteScalar(strSQL, strError))
		If intInsertedId > 0 Then
			VsdDevicePointID = intInsertedId
		End If


		' An empty string means both the insert and the ID lookup reported no error.
		Return strError

	End Function

End Class
