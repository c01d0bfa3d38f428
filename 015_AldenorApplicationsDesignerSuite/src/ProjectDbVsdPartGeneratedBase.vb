' Holds one part's column values in private fields behind Overridable properties, and moves them
' between a database row and the object. LoadFromDatabase copies a DataRow into a new
' ProjectDbVsdPart through its property setters. InsertIntoDatabase reads the same properties
' back, joins them into an INSERT statement, runs it on the caller's command and then stores the
' identity the database assigned in VsdPartID. Both methods go through the properties rather than
' the fields, so an override in a derived class changes what is loaded and what is written. The sw
' alias names the Aldenor namespace, and every row read, value formatting call and command call
' here goes through it.
Imports sw = Aldenor

''' <summary>
''' One field per part column. LoadFromDatabase reads these columns and InsertIntoDatabase writes
''' them, so a new column has to be added to the field, the property, the reader and both lists of
''' the insert.
''' </summary>
Public Class ProjectDbVsdPartGeneratedBase

#Region " Fields "

    ''' <summary>
    ''' Outside direct assignment through the property, only LoadFromDatabase and a successful
    ''' insert read-back set this. For a part built with New it stays 0 until one of those happens.
    ''' </summary>
    Private mvarVsdPartID As Integer
    Private mvarIsTemp As Boolean
    Private mvarVsdFileID As Integer
    Private mvarVisioPageID As Integer
    Private mvarVisioShapeID As Integer
    ''' <summary>
    ''' Declared as the enum nested in the derived ProjectDbVsdPart, so this base class depends on
    ''' its own subclass. Like any enum field it starts at the value 0, whether or not a member has
    ''' that value.
    ''' </summary>
    Private mvarDsShapeSubType As ProjectDbVsdPart.DsShapeSubTypes
    Private mvarDsShapeSubIndex As Integer
    ''' <summary>
    ''' The string fields stay Nothing for a part built with New until a property sets them. Only
    ''' LoadFromDatabase fills them all at once.
    ''' </summary>
    Private mvarBomTag As String
    Private mvarBomTagPrefix As String
    Private mvarBomTagIndex As String
    ''' <summary>
    ''' Quantity and VendorPrice are the only Double fields. Both are read with GetDoubleValue and
    ''' written with a single False flag, without the extra number that the string columns pass.
    ''' </summary>
    Private mvarQuantity As Double
    Private mvarIsNotTypical As Boolean
    Private mvarPartNumber As String
    Private mvarDescription As String
    Private mvarDescriptionShort As String
    Private mvarTrade As String
    Private mvarSystem As String
    Private mvarSubSystem As String
    ''' <summary>
    ''' Kept separately from the System and SubSystem text, and nothing in this class keeps the id
    ''' and the names in step.
    ''' </summary>
    Private mvarVsdSystemID As Integer
    Private mvarShowOnBom As Boolean
    Private mvarMfgName As String
    Private mvarVendorName As String
    Private mvarPdf As String
    Private mvarPdfSubmittal As String
    Private mvarPdfInstall As String
    Private mvarPdfOther As String
    Private mvarDatabaseName As String
    ''' <summary>
    ''' VendorID and MfgID are strings, unlike the Integer ID fields, and they are read and written
    ''' as text columns.
    ''' </summary>
    Private mvarVendorID As String
    Private mvarMfgID As String
    Private mvarVendorPrice As Double
    ''' <summary>
    ''' Loaded and inserted like any other column; neither method here sets it from the result of a
    ''' lookup.
    ''' </summary>
    Private mvarWasFoundInDatabase As Boolean
    Private mvarIsTopPart As Boolean
    ''' <summary>
    ''' IsPoint and IsDevice are independent flags, and nothing here ties them to each other or to
    ''' the Point fields. Those fields are loaded and inserted whatever IsPoint holds.
    ''' </summary>
    Private mvarIsPoint As Boolean
    Private mvarPointControllerBomTag As String
    Private mvarPointIoType As String
    ''' <summary>
    ''' An Integer stored beside the free-text PointTypeDescription, and nothing in this class keeps
    ''' the code and its description in step.
    ''' </summary>
    Private mvarPointTypeCode As Integer
    Private mvarPointTypeDescription As String
    Private mvarPointConnection1 As String
    Private mvarPointConnection2 As String
    Private mvarPointSoftwareTag As String
    Private mvarIsDevice As Boolean
    Private mvarValvePipingDetail As String
    ''' <summary>
    ''' Holds the row the object was read from. It is Nothing for a part built in code.
    ''' </summary>
    Private mvarDataRow As DataRow

#End Region

#Region " Properties "

    ''' <summary>
    ''' Another name for VsdPartID. GetCollection-style keyed lookups use it as the key.
    ''' </summary>
    Public Overridable Property PrimaryKeyValue() As Integer
        Get
            ' Goes through the VsdPartID property, not the field, so an override of VsdPartID in a
            ' derived class also governs this key.
            Return VsdPartID
        End Get
        Set(ByVal Value As Integer)
            ' Writing the key writes VsdPartID. A later successful InsertIntoDatabase replaces
            ' that value whenever its read-back gives a positive id.
            VsdPartID = Value
        End Set
    End Property

    ''' <summary>
    ''' Only LoadFromDatabase sets this here. InsertIntoDatabase neither reads nor updates it, so
    ''' after an insert it still holds the row, or Nothing, that it held before.
    ''' </summary>
    Public Overridable Property DataRow() As DataRow
        Get
            Return mvarDataRow
        End Get
        Set(ByVal Value As DataRow)
            mvarDataRow = Value
        End Set
    End Property

    ''' <summary>
    ''' Filled from the row by LoadFromDatabase and from the identity read-back by
    ''' InsertIntoDatabase, yet it is never part of the INSERT column list.
    ''' </summary>
    Public Overridable Property VsdPartID() As Integer
        Get
            Return mvarVsdPartID
        End Get
        Set(ByVal Value As Integer)
            mvarVsdPartID = Value
        End Set
    End Property

    Public Overridable Property IsTemp() As Boolean
        Get
            Return mvarIsTemp
        End Get
        Set(ByVal Value As Boolean)
            mvarIsTemp = Value
        End Set
    End Property

    Public Overridable Property VsdFileID() As Integer
        Get
            Return mvarVsdFileID
        End Get
        Set(ByVal Value As Integer)
            mvarVsdFileID = Value
        End Set
    End Property

    Public Overridable Property VisioPageID() As Integer
        Get
            Return mvarVisioPageID
        End Get
        Set(ByVal Value As Integer)
            mvarVisioPageID = Value
        End Set
    End Property

    Public Overridable Property VisioShapeID() As Integer
        Get
            Return mvarVisioShapeID
        End Get
        Set(ByVal Value As Integer)
            mvarVisioShapeID = Value
        End Set
    End Property

    ''' <summary>
    ''' Stored in the database as an integer and converted on read and on insert.
    ''' </summary>
    Public Overridable Property DsShapeSubType() As ProjectDbVsdPart.DsShapeSubTypes
        Get
            Return mvarDsShapeSubType
        End Get
        Set(ByVal Value As ProjectDbVsdPart.DsShapeSubTypes)
            mvarDsShapeSubType = Value
        End Set
    End Property

    Public Overridable Property DsShapeSubIndex() As Integer
        Get
            Return mvarDsShapeSubIndex
        End Get
        Set(ByVal Value As Integer)
            mvarDsShapeSubIndex = Value
        End Set
    End Property

    Public Overridable Property BomTag() As String
        Get
            Return mvarBomTag
        End Get
        Set(ByVal Value As String)
            mvarBomTag = Value
        End Set
    End Property

    Public Overridable Property BomTagPrefix() As String
        Get
            Return mvarBomTagPrefix
        End Get
        Set(ByVal Value As String)
            mvarBomTagPrefix = Value
        End Set
    End Property

    Public Overridable Property BomTagIndex() As String
        Get
            Return mvarBomTagIndex
        End Get
        Set(ByVal Value As String)
            mvarBomTagIndex = Value
        End Set
    End Property

    Public Overridable Property Quantity() As Double
        Get
            Return mvarQuantity
        End Get
        Set(ByVal Value As Double)
            mvarQuantity = Value
        End Set
    End Property

    Public Overridable Property IsNotTypical() As Boolean
        Get
            Return mvarIsNotTypical
        End Get
        Set(ByVal Value As Boolean)
            mvarIsNotTypical = Value
        End Set
    End Property

    Public Overridable Property PartNumber() As String
        Get
            Return mvarPartNumber
        End Get
        Set(ByVal Value As String)
            mvarPartNumber = Value
        End Set
    End Property

    Public Overridable Property Description() As String
        Get
            Return mvarDescription
        End Get
        Set(ByVal Value As String)
            mvarDescription = Value
        End Set
    End Property

    Public Overridable Property DescriptionShort() As String
        Get
            Return mvarDescriptionShort
        End Get
        Set(ByVal Value As String)
            mvarDescriptionShort = Value
        End Set
    End Property

    Public Overridable Property Trade() As String
        Get
            Return mvarTrade
        End Get
        Set(ByVal Value As String)
            mvarTrade = Value
        End Set
    End Property

    ''' <summary>
    ''' Inside this class, the name System refers to this property, not to the System namespace.
    ''' That is why the insert writes Me.System.
    ''' </summary>
    Public Overridable Property System() As String
        Get
            Return mvarSystem
        End Get
        Set(ByVal Value As String)
            mvarSystem = Value
        End Set
    End Property

    Public Overridable Property SubSystem() As String
        Get
            Return mvarSubSystem
        End Get
        Set(ByVal Value As String)
            mvarSubSystem = Value
        End Set
    End Property

    Public Overridable Property VsdSystemID() As Integer
        Get
            Return mvarVsdSystemID
        End Get
        Set(ByVal Value As Integer)
            mvarVsdSystemID = Value
        End Set
    End Property

    Public Overridable Property ShowOnBom() As Boolean
        Get
            Return mvarShowOnBom
        End Get
        Set(ByVal Value As Boolean)
            mvarShowOnBom = Value
        End Set
    End Property

    Public Overridable Property MfgName() As String
        Get
            Return mvarMfgName
        End Get
        Set(ByVal Value As String)
            mvarMfgName = Value
        End Set
    End Property

    Public Overridable Property VendorName() As String
        Get
            Return mvarVendorName
        End Get
        Set(ByVal Value As String)
            mvarVendorName = Value
        End Set
    End Property

    Public Overridable Property Pdf() As String
        Get
            Return mvarPdf
        End Get
        Set(ByVal Value As String)
            mvarPdf = Value
        End Set
    End Property

    Public Overridable Property PdfSubmittal() As String
        Get
            Return mvarPdfSubmittal
        End Get
        Set(ByVal Value As String)
            mvarPdfSubmittal = Value
        End Set
    End Property

    Public Overridable Property PdfInstall() As String
        Get
            Return mvarPdfInstall
        End Get
        Set(ByVal Value As String)
            mvarPdfInstall = Value
        End Set
    End Property

    Public Overridable Property PdfOther() As String
        Get
            Return mvarPdfOther
        End Get
        Set(ByVal Value As String)
            mvarPdfOther = Value
        End Set
    End Property

    Public Overridable Property DatabaseName() As String
        Get
            Return mvarDatabaseName
        End Get
        Set(ByVal Value As String)
            mvarDatabaseName = Value
        End Set
    End Property

    Public Overridable Property VendorID() As String
        Get
            Return mvarVendorID
        End Get
        Set(ByVal Value As String)
            mvarVendorID = Value
        End Set
    End Property

    Public Overridable Property MfgID() As String
        Get
            Return mvarMfgID
        End Get
        Set(ByVal Value As String)
            mvarMfgID = Value
        End Set
    End Property

    Public Overridable Property VendorPrice() As Double
        Get
            Return mvarVendorPrice
        End Get
        Set(ByVal Value As Double)
            mvarVendorPrice = Value
        End Set
    End Property

    Public Overridable Property WasFoundInDatabase() As Boolean
        Get
            Return mvarWasFoundInDatabase
        End Get
        Set(ByVal Value As Boolean)
            mvarWasFoundInDatabase = Value
        End Set
    End Property

    Public Overridable Property IsTopPart() As Boolean
        Get
            Return mvarIsTopPart
        End Get
        Set(ByVal Value As Boolean)
            mvarIsTopPart = Value
        End Set
    End Property

    Public Overridable Property IsPoint() As Boolean
        Get
            Return mvarIsPoint
        End Get
        Set(ByVal Value As Boolean)
            mvarIsPoint = Value
        End Set
    End Property

    Public Overridable Property PointControllerBomTag() As String
        Get
            Return mvarPointControllerBomTag
        End Get
        Set(ByVal Value As String)
            mvarPointControllerBomTag = Value
        End Set
    End Property

    Public Overridable Property PointIoType() As String
        Get
            Return mvarPointIoType
        End Get
        Set(ByVal Value As String)
            mvarPointIoType = Value
        End Set
    End Property

    Public Overridable Property PointTypeCode() As Integer
        Get
            Return mvarPointTypeCode
        End Get
        Set(ByVal Value As Integer)
            mvarPointTypeCode = Value
        End Set
    End Property

    Public Overridable Property PointTypeDescription() As String
        Get
            Return mvarPointTypeDescription
        End Get
        Set(ByVal Value As String)
            mvarPointTypeDescription = Value
        End Set
    End Property

    Public Overridable Property PointConnection1() As String
        Get
            Return mvarPointConnection1
        End Get
        Set(ByVal Value As String)
            mvarPointConnection1 = Value
        End Set
    End Property

    Public Overridable Property PointConnection2() As String
        Get
            Return mvarPointConnection2
        End Get
        Set(ByVal Value As String)
            mvarPointConnection2 = Value
        End Set
    End Property

    Public Overridable Property PointSoftwareTag() As String
        Get
            Return mvarPointSoftwareTag
        End Get
        Set(ByVal Value As String)
            mvarPointSoftwareTag = Value
        End Set
    End Property

    Public Overridable Property IsDevice() As Boolean
        Get
            Return mvarIsDevice
        End Get
        Set(ByVal Value As Boolean)
            mvarIsDevice = Value
        End Set
    End Property

    Public Overridable Property ValvePipingDetail() As String
        Get
            Return mvarValvePipingDetail
        End Get
        Set(ByVal Value As String)
            mvarValvePipingDetail = Value
        End Set
    End Property

#End Region

#Region " LoadFromDatabase "

    ''' <summary>
    ''' Builds the derived ProjectDbVsdPart, not this base type, so ProjectDbVsdPart needs a
    ''' parameterless constructor. Every column written by the insert is read back here, and
    ''' VsdPartID is read as well.
    ''' </summary>
    Public Shared Function LoadFromDatabase(ByVal dr As DataRow) As ProjectDbVsdPart
        ' The derived type's parameterless constructor runs first, and every value it gives to a
        ' column read below is then overwritten by that read.
        Dim objItem As New ProjectDbVsdPart
        ' VsdPartID is the only column read here that the insert never writes; its value comes
        ' from the database's own numbering.
        objItem.VsdPartID = sw.Data.SwDataRow.GetIntegerValue(dr, "VsdPartID", 0, 0)
        ' Boolean columns are read with just the row and the column name, while each integer,
        ' double and string read passes two more arguments.
        objItem.IsTemp = sw.Data.SwDataRow.GetBooleanValue(dr, "IsTemp")
        objItem.VsdFileID = sw.Data.SwDataRow.GetIntegerValue(dr, "VsdFileID", 0, 0)
        objItem.VisioPageID = sw.Data.SwDataRow.GetIntegerValue(dr, "VisioPageID", 0, 0)
        objItem.VisioShapeID = sw.Data.SwDataRow.GetIntegerValue(dr, "VisioShapeID", 0, 0)
        ' CType to an enum does not check the value. A stored integer with no matching member
        ' still converts and is kept as that number.
        objItem.DsShapeSubType = CType(sw.Data.SwDataRow.GetIntegerValue(dr, "DsShapeSubType", 0, 0), ProjectDbVsdPart.DsShapeSubTypes)
        objItem.DsShapeSubIndex = sw.Data.SwDataRow.GetIntegerValue(dr, "DsShapeSubIndex", 0, 0)
        ' BomTag, BomTagPrefix and BomTagIndex are read as three separate columns. Nothing here
        ' builds one from the others or checks that they agree.
        objItem.BomTag = sw.Data.SwDataRow.GetStringValue(dr, "BomTag", "", "")
        objItem.BomTagPrefix = sw.Data.SwDataRow.GetStringValue(dr, "BomTagPrefix", "", "")
        objItem.BomTagIndex = sw.Data.SwDataRow.GetStringValue(dr, "BomTagIndex", "", "")
        objItem.Quantity = sw.Data.SwDataRow.GetDoubleValue(dr, "Quantity", 0.0, 0.0)
        objItem.IsNotTypical = sw.Data.SwDataRow.GetBooleanValue(dr, "IsNotTypical")
        objItem.PartNumber = sw.Data.SwDataRow.GetStringValue(dr, "PartNumber", "", "")
        objItem.Description = sw.Data.SwDataRow.GetStringValue(dr, "Description", "", "")
        objItem.DescriptionShort = sw.Data.SwDataRow.GetStringValue(dr, "DescriptionShort", "", "")
        objItem.Trade = sw.Data.SwDataRow.GetStringValue(dr, "Trade", "", "")
        ' Qualified by objItem, so this is plainly the property and the clash with the System
        ' namespace does not come up here.
        objItem.System = sw.Data.SwDataRow.GetStringValue(dr, "System", "", "")
        objItem.SubSystem = sw.Data.SwDataRow.GetStringValue(dr, "SubSystem", "", "")
        objItem.VsdSystemID = sw.Data.SwDataRow.GetIntegerValue(dr, "VsdSystemID", 0, 0)
        objItem.ShowOnBom = sw.Data.SwDataRow.GetBooleanValue(dr, "ShowOnBom")
        objItem.MfgName = sw.Data.SwDataRow.GetStringValue(dr, "MfgName", "", "")
        objItem.VendorName = sw.Data.SwDataRow.GetStringValue(dr, "VendorName", "", "")
        objItem.Pdf = sw.Data.SwDataRow.GetStringValue(dr, "Pdf", "", "")
        objItem.PdfSubmittal = sw.Data.SwDataRow.GetStringValue(dr, "PdfSubmittal", "", "")
        objItem.PdfInstall = sw.Data.SwDataRow.GetStringValue(dr, "PdfInstall", "", "")
        objItem.PdfOther = sw.Data.SwDataRow.GetStringValue(dr, "PdfOther", "", "")
        objItem.DatabaseName = sw.Data.SwDataRow.GetStringValue(dr, "DatabaseName", "", "")
        objItem.VendorID = sw.Data.SwDataRow.GetStringValue(dr, "VendorID", "", "")
        objItem.MfgID = sw.Data.SwDataRow.GetStringValue(dr, "MfgID", "", "")
        objItem.VendorPrice = sw.Data.SwDataRow.GetDoubleValue(dr, "VendorPrice", 0.0, 0.0)
        objItem.WasFoundInDatabase = sw.Data.SwDataRow.GetBooleanValue(dr, "WasFoundInDatabase")
        objItem.IsTopPart = sw.Data.SwDataRow.GetBooleanValue(dr, "IsTopPart")
        objItem.IsPoint = sw.Data.SwDataRow.GetBooleanValue(dr, "IsPoint")
        objItem.PointControllerBomTag = sw.Data.SwDataRow.GetStringValue(dr, "PointControllerBomTag", "", "")
        objItem.PointIoType = sw.Data.SwDataRow.GetStringValue(dr, "PointIoType", "", "")
        objItem.PointTypeCode = sw.Data.SwDataRow.GetIntegerValue(dr, "PointTypeCode", 0, 0)
        objItem.PointTypeDescription = sw.Data.SwDataRow.GetStringValue(dr, "PointTypeDescription", "", "")
        objItem.PointConnection1 = sw.Data.SwDataRow.GetStringValue(dr, "PointConnection1", "", "")
        objItem.PointConnection2 = sw.Data.SwDataRow.GetStringValue(dr, "PointConnection2", "", "")
        objItem.PointSoftwareTag = sw.Data.SwDataRow.GetStringValue(dr, "PointSoftwareTag", "", "")
        objItem.IsDevice = sw.Data.SwDataRow.GetBooleanValue(dr, "IsDevice")
        ' Reads are matched by column name, so their order here is free, unlike the positional
        ' value list in InsertIntoDatabase.
        objItem.ValvePipingDetail = sw.Data.SwDataRow.GetStringValue(dr, "ValvePipingDetail", "", "")
        ' Keeps a reference to the source row, not a copy of it.
        objItem.DataRow = dr
        ' Typed as the derived ProjectDbVsdPart, so callers get the subclass without a cast, with
        ' DataRow pointing at the row it came from.
        Return objItem
    End Function

#End Region

#Region " InsertIntoDatabase "

    ''' <summary>
    ''' Returns an empty string on success, otherwise the error text. strTableName is joined into
    ''' the SQL as it stands, so it must be a plain table name.
    ''' </summary>
    Public Function InsertIntoDatabase(ByVal swCmd As sw.Data.SwDbCommand, ByVal strTableName As String) As String
        ' Holds the identity read back after the insert, and it is compared with 0 before it may
        ' replace VsdPartID.
        Dim intMaxID As Integer
        ' Holds the INSERT text first and is then reused for the identity query. The INSERT is one
        ' concatenation in which each StrSqlParam call adds the text for one value. Boolean calls
        ' pass False and True, Integer, Double and enum calls pass only False, and each string
        ' call passes a per-column number before its flag. A new column should follow the call
        ' pattern of an existing column of the same type.
        Dim strCmd As String
        ' Starts empty and is passed to both command calls. The code treats a non-empty value
        ' after a call as that call's failure, and whatever it holds at the end is the method's
        ' result.
        Dim strError As String = String.Empty

        ' VsdPartID is not written. The database gives the new row its id, and the id is read back
        ' below. The values must follow the column list one for one and in the same order. Only
        ' the last value passes True where the others pass False, so a column appended at the end
        ' has to take over that True.
        strCmd = "INSERT INTO " & strTableName & _
            " ([IsTemp], [VsdFileID], [VisioPageID], [VisioShapeID], [DsShapeSubType], [DsShapeSubIndex], [BomTag], [BomTagPrefix], [BomTagIndex], [Quantity], [IsNotTypical], [PartNumber], [Description], [DescriptionShort], [Trade], [System], [SubSystem], [VsdSystemID], [ShowOnBom], [MfgName], [VendorName], [Pdf], [PdfSubmittal], [PdfInstall], [PdfOther], [DatabaseName], [VendorID], [MfgID], [VendorPrice], [WasFoundInDatabase], [IsTopPart], [IsPoint], [PointControllerBomTag], [PointIoType], [PointTypeCode], [PointTypeDescription], [PointConnection1], [PointConnection2], [PointSoftwareTag], [IsDevice], [ValvePipingDetail]) VALUES (" & _
            sw.Types.SwString.StrSqlParam(IsTemp, False, True) & _
            sw.Types.SwString.StrSqlParam(VsdFileID, False) & _
            sw.Types.SwString.StrSqlParam(VisioPageID, False) & _
            sw.Types.SwString.StrSqlParam(VisioShapeID, False) & _
            sw.Types.SwString.StrSqlParam(CInt(DsShapeSubType), False) & _
            sw.Types.SwString.StrSqlParam(DsShapeSubIndex, False) & _
            sw.Types.SwString.StrSqlParam(BomTag, 30, False) & _
            sw.Types.SwString.StrSqlParam(BomTagPrefix, 30, False) & _
            sw.Types.SwString.StrSqlParam(BomTagIndex, 10, False) & _
            sw.Types.SwString.StrSqlParam(Quantity, False) & _
            sw.Types.SwString.StrSqlParam(IsNotTypical, False, True) & _
            sw.Types.SwString.StrSqlParam(PartNumber, 40, False) & _
            sw.Types.SwString.StrSqlParam(Description, 128, False) & _
            sw.Types.SwString.StrSqlParam(DescriptionShort, 30, False) & _
            sw.Types.SwString.StrSqlParam(Trade, 25, False) & _
            sw.Types.SwString.StrSqlParam(Me.System, 30, False) & _
            sw.Types.SwString.StrSqlParam(SubSystem, 30, False) & _
            sw.Types.SwString.StrSqlParam(VsdSystemID, False) & _
            sw.Types.SwString.StrSqlParam(ShowOnBom, False, True) & _
            sw.Types.SwString.StrSqlParam(MfgName, 50, False) & _
            sw.Types.SwString.StrSqlParam(VendorName, 50, False) & _
            sw.Types.SwString.StrSqlParam(Pdf, 60, False) & _
            sw.Types.SwString.StrSqlParam(PdfSubmittal, 60, False) & _
            sw.Types.SwString.StrSqlParam(PdfInstall, 60, False) & _
            sw.Types.SwString.StrSqlParam(PdfOther, 60, False) & _
            sw.Types.SwString.StrSqlParam(DatabaseName, 12, False) & _
            sw.Types.SwString.StrSqlParam(VendorID, 12, False) & _
            sw.Types.SwString.StrSqlParam(MfgID, 12, False) & _
            sw.Types.SwString.StrSqlParam(VendorPrice, False) & _
            sw.Types.SwString.StrSqlParam(WasFoundInDatabase, False, True) & _
            sw.Types.SwString.StrSqlParam(IsTopPart, False, True) & _
            sw.Types.SwString.StrSqlParam(IsPoint, False, True) & _
            sw.Types.SwString.StrSqlParam(PointControllerBomTag, 30, False) & _
            sw.Types.SwString.StrSqlParam(PointIoType, 2, False) & _
            sw.Types.SwString.StrSqlParam(PointTypeCode, False) & _
            sw.Types.SwString.StrSqlParam(PointTypeDescription, 50, False) & _
            sw.Types.SwString.StrSqlParam(PointConnection1, 12, False) & _
            sw.Types.SwString.StrSqlParam(PointConnection2, 12, False) & _
            sw.Types.SwString.StrSqlParam(PointSoftwareTag, 32, False) & _
            sw.Types.SwString.StrSqlParam(IsDevice, False, True) & _
            sw.Types.SwString.StrSqlParam(ValvePipingDetail, 20, True) & _
            ")"
        ' If the insert fails, VsdPartID keeps its previous value.
        swCmd.ExecuteNonQuery(strCmd, strError)
        ' Returning here skips the identity query. A failed insert therefore reports its own error
        ' and never reads an id left by an earlier insert on the same connection.
        If strError <> "" Then Return strError

        ' Reads the autonumber of this connection's last insert, which is the new row's id.
        strCmd = "SELECT @@IDENTITY AS MaxID"
        ' If the scalar comes back as Nothing, CInt gives 0 and the guard below leaves VsdPartID
        ' unchanged.
        intMaxID = CInt(swCmd.ExecuteScalar(strCmd, strError))
        ' For example, if the read-back gives 57, VsdPartID, and with it PrimaryKeyValue, becomes
        ' 57. A result of 0 or below leaves the old value, so a part that held 12 keeps 12.
        If intMaxID > 0 Then VsdPartID = intMaxID
        ' An error here comes from the read-back, and the row has already been inserted.
        Return strError
    End Function

#End Region

End Class
