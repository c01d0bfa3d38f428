' Turns a drawing shape's cell values into bill-of-materials part records and related device,
' point and wire-tag records, and supplies the part collection and table types that hold and store
' them. ScanShapeForAllParts is the entry point. It builds the main part, or failing that an I/O
' point record, then appends accessories, components and software packages to one collection, each
' tagged with a DsShapeSubTypes value and a slot index. ScanShapeForDevice and
' ScanShapeForWireTags take a part that already carries its database ids and write device
' connections, device points and wire tags through a supplied command. Two shared caches, the I/O
' types lookup table and the part point query view, are loaded from the part properties database
' on first use and reused by every later call. Property setters normalize values as they are
' assigned: System splits at the first dot, and BomTag is split into a prefix and an index.
Imports Aldenor.Types.SwString

''' <summary>
''' Part record read from one shape slot. It overrides System, DescriptionShort and BomTag of the
''' generated base so that assignments are normalized, and adds shared scan functions that build
''' parts from a DsShape.
''' </summary>
Public Class ProjectDbVsdPart
    Inherits ProjectDbVsdPartGeneratedBase

#Region " ProjectDbVsdPart Special Declarations "
    '-------------------------------------------------------------------------------------------------------------------------------------------------------
    'This section contains any special declarations for the ProjectDbVsdPart class.

    '*-----------------------------------------------------------------------------------------------------------------------------------------------------
    'Enumeration used for the DsShapeSubType field.
    Enum DsShapeSubTypes
        ''' <summary>
        ''' None is the value ScanShapeForIoPoint tests to decide whether the base record (shape ID,
        ''' tag, system) still has to be filled. The other members record which scan produced the
        ''' part. DsShapeSubIndex goes with them: it is 0 for the main shape, I/O point, software
        ''' base and extended packages, and the 1-based slot number for accessories, components and
        ''' software options.
        ''' </summary>
        None
        Shape
        Accessory
        Component
        SoftwareBase
        SoftwareExtendedPackage
        SoftwareOptions
        IoPoint
    End Enum

#End Region

#Region " ProjectDbVsdPart Private Member Variables "
    '-------------------------------------------------------------------------------------------------------------------------------------------------------
    'This section contains the private member variables. The actual public property routines are located in the
    'Public Properties Section of this Class.

    '*-----------------------------------------------------------------------------------------------------------------------------------------------------
    'Constants

    '*-----------------------------------------------------------------------------------------------------------------------------------------------------

    Public Const ComponentPartValueDelimiter As String = "`"

#End Region

#Region " ProjectDbVsdPart Public Properties "
    '-------------------------------------------------------------------------------------------------------------------------------------------------------
    'This section contains the public properties for the ProjectDbVsdPart class.

    Public Overrides Property System() As String
        '*-----------------------------------------------------------------------------------------------------------------------------------------------------
        Get
            Return MyBase.System
        End Get
        Set(ByVal Value As String)
            Dim intDotPosition As Integer

            ' Splits at the first dot only, so "HVAC.AHU.1" gives System "HVAC" and SubSystem
            ' "AHU.1". A value without a dot sets System alone and leaves any SubSystem assigned
            ' earlier untouched.
            intDotPosition = InStr(Value, ".")
            If intDotPosition = 0 Then
                MyBase.System = Value
            Else
                MyBase.System = Left(Value, intDotPosition - 1)
                MyBase.SubSystem = Mid(Value, intDotPosition + 1)
            End If
        End Set
    End Property

    ''' <summary>
    ''' When no short description is stored, the getter falls back to the first 30 characters of
    ''' Description, so readers get text even when only Description was set. The setter stores the
    ''' value exactly as given.
    ''' </summary>
    Public Overrides Property DescriptionShort() As String
        '-----------------------------------------------------------------------------------------------------------------------------------------------------
        Get
            Return IIf(MyBase.DescriptionShort = String.Empty, Left(MyBase.Description, 30), MyBase.DescriptionShort)
        End Get
        Set(ByVal Value As String)
            MyBase.DescriptionShort = Value
        End Set
    End Property

    Public Overrides Property BomTag() As String
        '-----------------------------------------------------------------------------------------------------------------------------------------------------
        Get
            Return MyBase.BomTag
        End Get
        Set(ByVal Value As String)
            MyBase.BomTag = Value

            ' Every assignment re-derives BomTagPrefix and BomTagIndex from the new tag, so values
            ' set directly on those two are replaced the next time BomTag is assigned.
            BomTagParse()
        End Set
    End Property

    ''' <summary>
    ''' Splits BomTag into a prefix and its trailing run of digits. For "AHU12" the last character
    ''' is a digit, so the loop walks back past '2' and '1' and stops at 'U' in position 3, giving
    ''' prefix "AHU" and index "12". An empty tag, or one not ending in a digit such as "AHU", keeps
    ''' the whole tag as prefix with an empty index. An all-digit tag such as "123" never finds a
    ''' non-digit, so it also ends as prefix "123" with an empty index.
    ''' </summary>
    Public Sub BomTagParse()
        Dim intPosition As Integer
        Dim str As String

        str = Me.BomTag

        If str = "" OrElse Char.IsDigit(Right(str, 1)) = False Then
            Me.BomTagPrefix = str
            Me.BomTagIndex = ""
            Exit Sub
        End If
        For intPosition = str.Length To 1 Step -1
            If Char.IsDigit(Mid(str, intPosition, 1)) = False Then
                Me.BomTagPrefix = Left(str, intPosition)
                Me.BomTagIndex = Mid(str, intPosition + 1)
                Exit Sub
            End If
        Next
        Me.BomTagPrefix = str
        Me.BomTagIndex = ""
    End Sub

#End Region

#Region " ProjectDbVsdPart Public Class Properties "
    '-------------------------------------------------------------------------------------------------------------------------------------------------------
    'This sections contains public class properties for the ProjectDbVsdPart class.

    Private Shared mltIoTypesTable As Aldenor.Data.SwLookupTable
    ''' <summary>
    ''' Loads tblIOTypes from the part properties database once per process, ordered by intIOType,
    ''' and keeps it in the shared field; later calls return the cached table without touching the
    ''' database. If opening the connection or running the query fails, the field stays Nothing,
    ''' strError carries the message, and the next call tries again.
    ''' </summary>
    Public Shared Function IoTypesTable(Optional ByRef strError As String = "") As Aldenor.Data.SwLookupTable
        Dim dt As DataTable
        Dim strSQL As String
        Dim cmd As Aldenor.Data.SwDbCommand
        Dim conn As Aldenor.Data.SwDbConnection

        If mltIoTypesTable Is Nothing Then
            'get the IO Types Table
            conn = New Aldenor.Data.SwDbConnection(Aldenor.Applications.DesignerSuite.DsGlobals.GetPartPropsDbFileName())
            cmd = conn.Open(strError)
            If cmd Is Nothing Then Return Nothing
            strSQL = "SELECT * FROM tblIOTypes ORDER BY intIOType"
            dt = cmd.ExecuteDataTable(strSQL, "IOTypes", strError)
            ' Only a table that actually loaded is cached, and once the open has succeeded the
            ' connection is closed whether or not the query returned data.
            If dt IsNot Nothing Then mltIoTypesTable = New Aldenor.Data.SwLookupTable(dt)

            'Close connections
            conn.Close()
        End If

        Return mltIoTypesTable
    End Function

    Private Shared mdtQryInfo As DataTable
    Private Shared mdvQryInfo As DataView
    ''' <summary>
    ''' Loads the whole qryPartPointInfo result once into a shared DataView, then narrows it to one
    ''' part by setting RowFilter on each call. Every part number gets the same view object back, so
    ''' a view obtained earlier shows the rows of whichever part was asked for last. Enumerate it
    ''' before calling again.
    ''' </summary>
    Public Shared Function QryInfo(ByVal strPartNumber As String, Optional ByRef strError As String = "") As DataView
        Dim dt As DataTable
        Dim strSQL As String
        Dim cmd As Aldenor.Data.SwDbCommand
        Dim conn As Aldenor.Data.SwDbConnection

        If mdvQryInfo Is Nothing Then
            'get the part point info
            conn = New Aldenor.Data.SwDbConnection(Aldenor.Applications.DesignerSuite.DsGlobals.GetPartPropsDbFileName())
            cmd = conn.Open(strError)
            If cmd Is Nothing Then Return Nothing
            strSQL = "SELECT strPart, strItemCode, strPointName, strPointNameCell, strSoftwareNameCell FROM qryPartPointInfo" &
                     " ORDER BY strPart, strPointName"
            dt = cmd.ExecuteDataTable(strSQL, "qryInfo", strError)
            ' The rows of all parts are cached in one view sorted by part and point name, so the
            ' rows left after filtering come out in point-name order.
            If dt IsNot Nothing Then mdvQryInfo = New DataView(dt)

            'Close connections
            conn.Close()
        End If

        ' Single quotes are doubled so the part number stays inside the filter's string literal:
        ' AB'C becomes strPart = 'AB''C'. The filter is applied only when the view was loaded.
        If mdvQryInfo IsNot Nothing Then mdvQryInfo.RowFilter = "strPart = '" & Replace(strPartNumber, "'", "''") & "'"
        Return mdvQryInfo
    End Function

#End Region

#Region " ProjectDbVsdPart Constructor and Destructor "
    '-------------------------------------------------------------------------------------------------------------------------------------------------------
    'This section contains the Constructor and Destructor for the ProjectDbVsdPart class.

    '*-----------------------------------------------------------------------------------------------------------------------------------------------------

    Public Sub New()
        MyBase.New()

    End Sub

#End Region

#Region " ProjectDbVsdPart Public Methods "
    '-------------------------------------------------------------------------------------------------------------------------------------------------------
    'This section contains the public methods of the ProjectDbVsdPart class.

    Public Shared Function ScanShapeForAllParts(ByVal dshp As DsShape, ByVal pdb As ProjectDb) As ProjectDbVsdPartCollection
        '-----------------------------------------------------------------------------------------------------------------------------------------------------
        Dim collParts As New ProjectDbVsdPartCollection()
        ' Collects every BOM record a shape yields, in this order: main part, its accessories, its
        ' components, then software packages. When the shape has no main part, a lone I/O point
        ' record may take the main part's place, and software is scanned in either case.
        Dim partMain As ProjectDbVsdPart

        'Scan for the main part in the shape
        partMain = ProjectDbVsdPart.ScanShapeForMainPart(dshp, pdb)
        If partMain IsNot Nothing Then
            ' Wire tag shapes keep their main part in the collection, but ShowOnBom is forced off
            ' after the scans, overriding the User.U55 value read by ScanShapeForMainPart.
            collParts.Add(partMain)

            'Scan for all accessories in the shape
            ProjectDbVsdPart.ScanShapeForAccessories(dshp, collParts)

            'Scan for all components in the shape
            ProjectDbVsdPart.ScanShapeForComponents(dshp, collParts)

            'handle wire tags differently - don't show on BOM
            If dshp.IsWireTagShape = True Then partMain.ShowOnBom = False
        Else
            'Scan for IO point in the shape
            partMain = New ProjectDbVsdPart
            ' A fresh part goes to ScanShapeForIoPoint, which fills the base record only when the
            ' subtype reads None. The part is added only when the shape has both the I/O type cell
            ' (P19) and the tag prefix cell (P11).
            If ProjectDbVsdPart.ScanShapeForIoPoint(dshp, partMain, pdb) = True Then collParts.Add(partMain)
        End If

        'Scan shape for software
        ProjectDbVsdPart.ScanShapeForSoftware(dshp, collParts)

        Return collParts
    End Function

    ''' <summary>
    ''' Fills one part from the shape's fixed property cells, or returns Nothing for a shape not
    ''' enabled for DS. Assignment order matters: BomTag triggers BomTagParse, System may split into
    ''' System and SubSystem, and PartNumber is set before the point scan because that scan's
    ''' parts-database fallback looks the part up by PartNumber.
    ''' </summary>
    Public Shared Function ScanShapeForMainPart(ByVal dshp As DsShape, ByVal pdb As ProjectDb) As ProjectDbVsdPart
        '-----------------------------------------------------------------------------------------------------------------------------------------------------
        'This function scans for any main part information in a shape and returns the part.
        'If the shape is not enabled for DS, this function returns a null pointer.

        Dim vsdPart As ProjectDbVsdPart

        If dshp.IsDsShape = False Then Return Nothing

        vsdPart = New ProjectDbVsdPart
        vsdPart.VisioShapeID = dshp.Shape.ID
        vsdPart.DsShapeSubType = ProjectDbVsdPart.DsShapeSubTypes.Shape
        vsdPart.DsShapeSubIndex = 0

        vsdPart.BomTag = dshp.GetCellStringValue("Prop.P11") 'Tag Prefix (P11)
        vsdPart.Quantity = dshp.GetCellDoubleValue("Prop.P13") 'Qty (P13)
        vsdPart.IsNotTypical = dshp.GetCellBooleanValue("User.Unique") 'Unique?

        vsdPart.PartNumber = dshp.GetCellStringValue("Prop.P12") 'Part No (P12)
        vsdPart.Description = dshp.GetCellStringValue("Prop.P10") 'Description (P10)
        ' Truncated to 30 characters, the same length the DescriptionShort getter uses for its
        ' fallback.
        vsdPart.DescriptionShort = Left(vsdPart.Description, 30)

        vsdPart.Trade = dshp.GetCellStringValue("Prop.P20") 'Trade (P20)
        vsdPart.System = dshp.GetCellStringValue("Prop.P14") 'System (P14)

        ' Any nonzero U55 value shows the part on the BOM; 0 hides it.
        vsdPart.ShowOnBom = dshp.GetCellDoubleValue("User.U55") <> 0 'Show on BoM

        vsdPart.MfgName = dshp.GetCellStringValue("Prop.P46")  'Mfg (P46)
        vsdPart.VendorName = dshp.GetCellStringValue("Prop.P36") 'Vendor (P36)

        vsdPart.Pdf = dshp.GetCellStringValue("User.PDF") 'PDF

        'These added to check for Points here:
        ProjectDbVsdPart.ScanShapeForIoPoint(dshp, vsdPart, pdb)

        ' The subtype was already set to Shape before the point scan above, so that scan only adds
        ' point fields. Its result is ignored, so a shape lacking P19 or P11 still returns a plain
        ' part.
        Return vsdPart
    End Function

    ''' <summary>
    ''' Returns False and changes nothing when the shape lacks the P19 or P11 cell. Otherwise it
    ''' always marks the part as a point, fills its point fields and returns True. For a part whose
    ''' subtype is None it first writes a base record with subtype IoPoint, quantity 0 and ShowOnBom
    ''' False.
    ''' </summary>
    Public Shared Function ScanShapeForIoPoint(ByVal dshp As DsShape, ByVal part As ProjectDbVsdPart, ByVal pdb As ProjectDb) As Boolean
        '-----------------------------------------------------------------------------------------------------------------------------------------------------
        'This function scans for any point information in the shape.
        '- - This function always fills in the point properties in the passed in ProjectDbVsdPart object.

        Dim strError As String
        Dim tlk As Aldenor.Data.SwLookupTable
        Dim dr, oDataRow As DataRow

        'Return False if the shape does not have the minimum properties
        If dshp.CellExists("Prop.P19") = False OrElse
           dshp.CellExists("Prop.P11") = False Then Return False

        'The base record (Tag Prefix, side & ID) may not be filled in yet.
        If part.DsShapeSubType = DsShapeSubTypes.None Then
            part.VisioShapeID = dshp.Shape.ID
            part.DsShapeSubType = DsShapeSubTypes.IoPoint
            part.DsShapeSubIndex = 0

            part.BomTag = dshp.GetCellStringValue("Prop.P11") 'Tag Prefix (P11)
            part.Quantity = 0
            part.IsNotTypical = False

            part.System = dshp.GetCellStringValue("Prop.P14") 'System (P14)
            part.ShowOnBom = False 'Part never gets shown in the bom
        End If

        'Fill in the point information
        part.IsPoint = True
        ' P19 holds the I/O type as text; the numeric PointTypeCode used for the description
        ' lookup below comes from a different source.
        part.PointIoType = dshp.GetCellStringValue("Prop.P19") 'I/O Type (P19)
        part.PointControllerBomTag = dshp.GetCellStringValue("Prop.P15") 'Two-Sided Point (P15)
        part.PointConnection1 = dshp.GetCellStringValue("Prop.P17") 'Point 1 Terminal (P17)
        part.PointConnection2 = dshp.GetCellStringValue("Prop.P18") 'Point 2 Terminal (P18)
        part.PointSoftwareTag = dshp.GetCellStringValue("Prop.P16") 'P16 Soft Tag/Address

        'If we don't have a part point type code try to get it from the database
        If dshp.CellExists("User.PointType") Then
            'the new way using the PartsDatabaseCode - yes!
            part.PointTypeCode = dshp.GetCellIntegerValue("User.PointType")
        Else
            'Otherwise Try to get from database - this should never happen starting with v1.3 of the stencil
            strError = String.Empty
            ' Fallback lookup by the part's PartNumber and MfgID. A missing row leaves
            ' PointTypeCode as it was, and any lookup error in strError is discarded.
            oDataRow = pdb.FindPartInPartsDatabase(part.PartNumber, part.MfgID, strError)
            If oDataRow IsNot Nothing Then part.PointTypeCode = Aldenor.Data.SwDataRow.GetIntegerValue(oDataRow, "SoccIOType", 0, 0)
        End If
        ' Only a positive code gets a description. Code 3, for example, finds the tblIOTypes row
        ' whose intIOType is 3 and copies its strDescription. strError is reset before each call
        ' and never returned, so a failed lookup just leaves PointTypeDescription unchanged.
        If part.PointTypeCode > 0 Then
            'Get this code's "Description"
            strError = String.Empty
            tlk = IoTypesTable(strError)
            If tlk IsNot Nothing Then
                strError = String.Empty
                dr = tlk.FindRow("intIOType", part.PointTypeCode, strError)
                If dr IsNot Nothing Then
                    part.PointTypeDescription = Aldenor.Data.SwDataRow.GetStringValue(dr, "strDescription", "", "")
                End If
            End If
        End If

        Return True
    End Function

    ''' <summary>
    ''' Reads up to four fixed accessory slots and appends them to the given collection, or to a new
    ''' one, which is then returned. A slot yields a part only when its part-number cell exists and
    ''' its quantity is above zero. Slot i becomes DsShapeSubIndex i, so skipped slots leave gaps in
    ''' the indexes.
    ''' </summary>
    Public Shared Function ScanShapeForAccessories(ByVal dshp As DsShape, Optional ByVal collParts As ProjectDbVsdPartCollection = Nothing) As ProjectDbVsdPartCollection
        '-----------------------------------------------------------------------------------------------------------------------------------------------------
        Const MaxAccessories As Integer = 4
        Dim i As Integer
        Dim dblQuantity As Double
        Dim vsdPart As ProjectDbVsdPart

        If collParts Is Nothing Then collParts = New ProjectDbVsdPartCollection

        For i = 1 To MaxAccessories
            If dshp.CellExists(DsCellNames.Accessory.PartNumber(i)) Then
                ' A zero or negative quantity in the slot's quantity cell skips the slot even when
                ' a part number is present.
                dblQuantity = dshp.GetCellDoubleValue(DsCellNames.Accessory.Quantity(i))
                If dblQuantity <= 0 Then Continue For

                vsdPart = New ProjectDbVsdPart
                vsdPart.VisioShapeID = dshp.Shape.ID
                vsdPart.DsShapeSubType = ProjectDbVsdPart.DsShapeSubTypes.Accessory
                vsdPart.DsShapeSubIndex = i
                vsdPart.BomTag = "A" & i & "_" & dshp.GetCellStringValue("Prop.P11") 'Tag Prefix (P11)
                ' The tag is the shape's tag prefix with the slot number appended: P11 "AHU" and
                ' slot 2 give "AHU_2", which BomTagParse splits into prefix "AHU_" and index "2".
                vsdPart.BomTag = dshp.GetCellStringValue("Prop.P11") & "_" & i.ToString 'Tag Prefix (P11)
                vsdPart.Quantity = dblQuantity 'Qty (P111,211)
                vsdPart.IsNotTypical = dshp.GetCellBooleanValue("User.Unique") 'Unique?
                vsdPart.PartNumber = dshp.GetCellStringValue(DsCellNames.Accessory.PartNumber(i)) 'Part No (P112,212)
                vsdPart.Description = dshp.GetCellStringValue(DsCellNames.Accessory.Description(i)) 'Description (P110,210)
                vsdPart.DescriptionShort = Left(vsdPart.Description, 30)
                vsdPart.Trade = dshp.GetCellStringValue("Prop.P20") 'Trade (P20)
                vsdPart.System = dshp.GetCellStringValue("Prop.P14") 'System (P14)
                ' Each accessory slot has its own show-on-BOM cell; any nonzero value shows that
                ' accessory.
                vsdPart.ShowOnBom = dshp.GetCellDoubleValue(DsCellNames.Accessory.ShowOnBom(i)) <> 0 'Show on BoM (R111,211)
                vsdPart.MfgName = dshp.GetCellStringValue(DsCellNames.Accessory.Mfg(i)) 'Mfg (P113,213)
                vsdPart.VendorName = dshp.GetCellStringValue(DsCellNames.Accessory.Vendor(i)) 'Vendor (P159,259)

                collParts.Add(vsdPart)
            End If
        Next i

        Return collParts
    End Function

    ''' <summary>
    ''' Reads User.ComponentCount slots. Each ComponentPart cell holds one record whose fields are
    ''' separated by ComponentPartValueDelimiter. Cells that are empty after trimming are skipped;
    ''' every other slot appends one Component part whose DsShapeSubIndex is the slot number.
    ''' </summary>
    Public Shared Function ScanShapeForComponents(ByVal dshp As DsShape, Optional ByVal collParts As ProjectDbVsdPartCollection = Nothing) As ProjectDbVsdPartCollection
        '-----------------------------------------------------------------------------------------------------------------------------------------------------
        Dim intComponentCount As Integer
        Dim i As Integer
        Dim strComponentPart As String
        Dim vsdPart As ProjectDbVsdPart

        If collParts Is Nothing Then collParts = New ProjectDbVsdPartCollection

        ' The loop runs from 1 to this count, so a count of 0 adds no components.
        intComponentCount = dshp.GetCellIntegerValue("User.ComponentCount")

        For i = 1 To intComponentCount
            strComponentPart = dshp.GetCellStringValue(DsCellNames.PartComponent.ComponentPart(i)).Trim
            If strComponentPart <> String.Empty Then

                vsdPart = New ProjectDbVsdPart
                vsdPart.VisioShapeID = dshp.Shape.ID
                vsdPart.DsShapeSubType = ProjectDbVsdPart.DsShapeSubTypes.Component
                vsdPart.DsShapeSubIndex = i

                ' These calls read the record's fields in this order: tag, part number,
                ' description, quantity, vendor, mfg, system, trade, show-on-BOM. Any change to
                ' the cell's field layout has to be matched by this sequence.
                vsdPart.BomTag = StrStripValue(strComponentPart, ComponentPartValueDelimiter) 'Tag Prefix (P11)
                vsdPart.PartNumber = StrStripValue(strComponentPart, ComponentPartValueDelimiter) 'Part No (P112,212)
                vsdPart.Description = StrStripValue(strComponentPart, ComponentPartValueDelimiter) 'Description (P110,210)
                vsdPart.DescriptionShort = Left(vsdPart.Description, 30)
                ' Val reads the leading number, so "2.5" gives 2.5 and a non-numeric field gives
                ' 0. A zero quantity still produces a part here.
                vsdPart.Quantity = Val(StrStripValue(strComponentPart, ComponentPartValueDelimiter)) 'Quantity
                vsdPart.IsNotTypical = dshp.GetCellBooleanValue("User.Unique") 'Unique?
                vsdPart.VendorName = StrStripValue(strComponentPart, ComponentPartValueDelimiter) 'Vendor
                vsdPart.MfgName = StrStripValue(strComponentPart, ComponentPartValueDelimiter) 'Mfg
                vsdPart.System = StrStripValue(strComponentPart, ComponentPartValueDelimiter) 'System
                vsdPart.Trade = StrStripValue(strComponentPart, ComponentPartValueDelimiter) 'Trade
                ' Any nonzero number in the last field shows the component on the BOM.
                vsdPart.ShowOnBom = Val(StrStripValue(strComponentPart, ComponentPartValueDelimiter)) <> 0 'Show On Bom
                ' The shape's P14 value is assigned after the record's system field, so P14 is
                ' what System ends up holding.
                vsdPart.System = dshp.GetCellStringValue("Prop.P14") 'System (P14)

                collParts.Add(vsdPart)
            End If
        Next i

        Return collParts
    End Function

    ''' <summary>
    ''' Chooses an option package's quantity from the software system name. The caller passes S99
    ''' with " Software" appended, so S99 "Laptop" arrives as "Laptop Software" and copies the base
    ''' quantity (base 5 gives 5). "Niagara Software" reads the option's own quantity cell, and any
    ''' other system gets 1.
    ''' </summary>
    Private Shared Function SoftwareOptionsQuantity(ByVal dshp As DsShape, ByVal strSystem As String, ByVal intOption As Integer, ByVal dblBaseQuantity As Double) As Double
        '-----------------------------------------------------------------------------------------------------------------------------------------------------
        Select Case strSystem

            'Cases where we want the option quantity to match the base quantity.
            Case "Laptop", "Lon Configuration", "Laptop Software", "Lon Configuration Software"
                Return dblBaseQuantity

            'Cases where we want to use the option quantity
            Case "Niagara", "Niagara Software"
                Return dshp.GetCellDoubleValue(DsCellNames.Software.OptionsQuantity(intOption))

        End Select

        'Default is to always have the option quantity be 1
        Return 1
    End Function

    ''' <summary>
    ''' Appends software BOM parts for a software shape: a base package (S1, S2, S76), an extended
    ''' package (S4, S5, S77) and up to 31 option slots. All of them share trade S100, mfg S6,
    ''' vendor S7, ShowOnBom True and the system name S99 plus " Software". A non-software shape
    ''' gets its collection back unchanged.
    ''' </summary>
    Public Shared Function ScanShapeForSoftware(ByVal dshp As DsShape, Optional ByVal collParts As ProjectDbVsdPartCollection = Nothing) As ProjectDbVsdPartCollection
        '-----------------------------------------------------------------------------------------------------------------------------------------------------
        Dim blnShowOnBom As Boolean
        Dim dblBaseQuantity As Double
        Dim strTrade As String
        Dim strSystem As String
        Dim strMfg As String
        Dim strVendor As String
        Dim vsdPartBase As ProjectDbVsdPart
        Dim vsdPartExtended As ProjectDbVsdPart
        Dim vsdPartOptions As ProjectDbVsdPart
        Dim i As Integer
        Dim dblOptionQuantity As Double
        Dim strOptionPartNo As String

        If collParts Is Nothing Then collParts = New ProjectDbVsdPartCollection

        'Return immediately if the shape is not software type
        If dshp.IsSoftware = False Then Return collParts

        'We will stanardize a few fields for all software parts
        strTrade = dshp.GetCellStringValue("Prop.S100")
        ' The System setter later splits this at a dot, so S99 "HVAC.Main" becomes System "HVAC"
        ' and SubSystem "Main Software".
        strSystem = dshp.GetCellStringValue("Prop.S99") & " Software"
        blnShowOnBom = True
        strMfg = dshp.GetCellStringValue("Prop.S6")
        strVendor = dshp.GetCellStringValue("Prop.S7")

        ' S2 is the base quantity that the Laptop and Lon Configuration options copy; it is read
        ' even when no base package part is added.
        dblBaseQuantity = dshp.GetCellDoubleValue("Prop.S2")

        'Base Software Package
        If dshp.CellExists("Prop.S1") Then
            vsdPartBase = New ProjectDbVsdPart
            vsdPartBase.VisioShapeID = dshp.Shape.ID
            vsdPartBase.DsShapeSubType = ProjectDbVsdPart.DsShapeSubTypes.SoftwareBase
            vsdPartBase.DsShapeSubIndex = 0
            vsdPartBase.PartNumber = dshp.GetCellStringValue("Prop.S1")
            ' A present but empty S1 cell adds no base part.
            If vsdPartBase.PartNumber <> "" Then
                vsdPartBase.BomTag = dshp.GetCellStringValue("Prop.S1")
                vsdPartBase.Quantity = dshp.GetCellDoubleValue("Prop.S2")
                vsdPartBase.IsNotTypical = dshp.GetCellBooleanValue("User.Unique") 'Unique?
                vsdPartBase.Description = dshp.GetCellStringValue("Prop.S76")
                vsdPartBase.DescriptionShort = Left(vsdPartBase.Description, 30)
                vsdPartBase.Trade = strTrade
                vsdPartBase.System = strSystem
                vsdPartBase.ShowOnBom = blnShowOnBom
                vsdPartBase.MfgName = strMfg
                vsdPartBase.VendorName = strVendor


                collParts.Add(vsdPartBase)
            End If
        End If

        'Extended Package
        If dshp.CellExists("Prop.S4") AndAlso
           dshp.CellExists("Prop.S5") Then
            vsdPartExtended = New ProjectDbVsdPart
            vsdPartExtended.VisioShapeID = dshp.Shape.ID
            vsdPartExtended.DsShapeSubType = ProjectDbVsdPart.DsShapeSubTypes.SoftwareExtendedPackage
            vsdPartExtended.DsShapeSubIndex = 0
            vsdPartExtended.PartNumber = dshp.GetCellStringValue("Prop.S4")
            ' The extended package needs both the S4 and S5 cells to exist and a non-empty part
            ' number in S4.
            If vsdPartExtended.PartNumber <> "" Then
                vsdPartExtended.BomTag = dshp.GetCellStringValue("Prop.S4")
                vsdPartExtended.Quantity = dshp.GetCellDoubleValue("Prop.S5")
                vsdPartExtended.IsNotTypical = dshp.GetCellBooleanValue("User.Unique") 'Unique?
                vsdPartExtended.Description = dshp.GetCellStringValue("Prop.S77")
                vsdPartExtended.DescriptionShort = Left(vsdPartExtended.Description, 30)
                vsdPartExtended.Trade = strTrade
                vsdPartExtended.System = strSystem
                vsdPartExtended.ShowOnBom = blnShowOnBom
                vsdPartExtended.MfgName = strMfg
                vsdPartExtended.VendorName = strVendor

                collParts.Add(vsdPartExtended)
            End If
        End If

        'Options Packages
        For i = 1 To 31
            ' Slot i is added only when its part-number cell exists, the number is non-empty, and
            ' the quantity from SoftwareOptionsQuantity is above zero. For systems that default to
            ' a quantity of 1, only the part number decides.
            If dshp.CellExists(DsCellNames.Software.OptionsPartNumber(i)) = True Then

                dblOptionQuantity = SoftwareOptionsQuantity(dshp, strSystem, i, dblBaseQuantity)
                strOptionPartNo = dshp.GetCellStringValue(DsCellNames.Software.OptionsPartNumber(i))

                If strOptionPartNo <> String.Empty AndAlso dblOptionQuantity > 0 Then
                    vsdPartOptions = New ProjectDbVsdPart
                    vsdPartOptions.VisioShapeID = dshp.Shape.ID
                    vsdPartOptions.DsShapeSubType = ProjectDbVsdPart.DsShapeSubTypes.SoftwareOptions
                    vsdPartOptions.DsShapeSubIndex = i
                    vsdPartOptions.BomTag = dshp.GetCellStringValue(DsCellNames.Software.OptionsPartNumber(i))
                    vsdPartOptions.Quantity = dblOptionQuantity
                    vsdPartOptions.IsNotTypical = dshp.GetCellBooleanValue("User.Unique") 'Unique?
                    vsdPartOptions.PartNumber = strOptionPartNo
                    vsdPartOptions.Description = dshp.GetCellStringValue(DsCellNames.Software.OptionsDescription(i))
                    vsdPartOptions.DescriptionShort = Left(vsdPartOptions.Description, 30)
                    ' An option whose system cell reads "P" is booked under the shape's own system
                    ' and trade (P14, P20). Any other value, including empty, keeps the software
                    ' system and trade.
                    If dshp.GetCellStringValue(DsCellNames.Software.OptionsSystem(i)) = "P" Then
                        vsdPartOptions.System = dshp.GetCellStringValue("Prop.P14") 'System (P14)
                        vsdPartOptions.Trade = dshp.GetCellStringValue("Prop.P20") 'Trade (P20)
                    Else
                        vsdPartOptions.System = strSystem
                        vsdPartOptions.Trade = strTrade
                    End If
                    vsdPartOptions.ShowOnBom = blnShowOnBom
                    vsdPartOptions.MfgName = strMfg
                    vsdPartOptions.VendorName = strVendor

                    collParts.Add(vsdPartOptions)
                End If
            End If
        Next i

        Return collParts
    End Function

    ''' <summary>
    ''' Writes the shape's device connections to VsdDeviceConnections, then its device points to
    ''' VsdDevicePoints, through the given project command. The first failing insert stops the scan
    ''' and its message is returned; an empty string means every record was written. The records
    ''' carry whatever ids vsdPart already holds.
    ''' </summary>
    Public Shared Function ScanShapeForDevice(ByVal dshp As DsShape, ByVal vsdPart As ProjectDbVsdPart, ByVal swCmdProjectDb As Aldenor.Data.SwDbCommand) As String
        '-----------------------------------------------------------------------------------------------------------------------------------------------------
        'returns a null string if successful
        'If error return a string containing the error message.

        Dim colConnections As ProjectDbVsdDeviceConnectionCollection
        Dim objDeviceConnection As ProjectDbVsdDeviceConnection
        Dim colPoints As ProjectDbVsdDevicePointCollection
        Dim objDevicePoint As ProjectDbVsdDevicePoint
        Dim strError As String = String.Empty

        'Scan for Device Connectivity
        colConnections = ScanShapeForDeviceConnections(dshp, vsdPart)
        For Each objDeviceConnection In colConnections
            strError = objDeviceConnection.InsertIntoDatabase(swCmdProjectDb, "VsdDeviceConnections")
            If strError <> "" Then GoTo lblExit
        Next

        'Scan for Device Points
        colPoints = ScanShapeForDevicePoints(dshp, vsdPart, strError)
        ' When the point query reports an error, no points are written and that message is
        ' returned, while the connections inserted above stay in the database.
        If strError <> "" Then
            'lets see the qry fail - this error would never fail when inserting device connections bwcause it would still find its stencil master
            'whereas a string here from qryInfo should not be used to cause the population of the devic points to fail
        Else
            For Each objDevicePoint In colPoints
                strError = objDevicePoint.InsertIntoDatabase(swCmdProjectDb, "VsdDevicePoints")
                If strError <> "" Then GoTo lblExit
            Next
        End If

lblExit:
        Return strError
    End Function

    ''' <summary>
    ''' Builds one connection for each bus type in DsCellNames.PartDevice.ConnectionBusTypes whose
    ''' from or to device cell is non-empty. Each copies the part's ids plus the network address
    ''' (P1A) and software file (User.SName). When no bus has a device, a single record with only
    ''' the ids, address and file is added, so the result always holds at least one entry.
    ''' </summary>
    Public Shared Function ScanShapeForDeviceConnections(ByVal dshp As DsShape, ByVal vsdPart As ProjectDbVsdPart) As ProjectDbVsdDeviceConnectionCollection
        '-----------------------------------------------------------------------------------------------------------------------------------------------------
        Dim colConnections As New ProjectDbVsdDeviceConnectionCollection
        Dim i As Integer
        Dim strFromDevice As String
        Dim strToDevice As String
        Dim objDeviceConnection As ProjectDbVsdDeviceConnection

        For i = 0 To DsCellNames.PartDevice.ConnectionBusTypes.Length - 1
            strFromDevice = dshp.GetCellStringValue(DsCellNames.PartDevice.FromDevice(i))
            strToDevice = dshp.GetCellStringValue(DsCellNames.PartDevice.ToDevice(i))

            ' A bus with only one side filled still counts, for example a from-device with an
            ' empty to-device.
            If strFromDevice <> String.Empty Or strToDevice <> String.Empty Then
                objDeviceConnection = New ProjectDbVsdDeviceConnection

                objDeviceConnection.VsdPartID = vsdPart.VsdPartID
                objDeviceConnection.VsdFileID = vsdPart.VsdFileID
                objDeviceConnection.VisioPageID = vsdPart.VisioPageID
                objDeviceConnection.VisioShapeID = vsdPart.VisioShapeID

                objDeviceConnection.NetworkAddress = dshp.GetCellStringValue("Prop.P1A")
                objDeviceConnection.SoftwareFile = dshp.GetCellStringValue("User.SName")
                objDeviceConnection.BusType = DsCellNames.PartDevice.ConnectionBusTypes(i)
                objDeviceConnection.FromDevice = strFromDevice
                objDeviceConnection.ToDevice = strToDevice

                colConnections.Add(objDeviceConnection)
            End If
        Next

        If colConnections.Count = 0 Then
            objDeviceConnection = New ProjectDbVsdDeviceConnection

            objDeviceConnection.VsdPartID = vsdPart.VsdPartID
            objDeviceConnection.VsdFileID = vsdPart.VsdFileID
            objDeviceConnection.VisioPageID = vsdPart.VisioPageID
            objDeviceConnection.VisioShapeID = vsdPart.VisioShapeID

            objDeviceConnection.NetworkAddress = dshp.GetCellStringValue("Prop.P1A")
            objDeviceConnection.SoftwareFile = dshp.GetCellStringValue("User.SName")
            colConnections.Add(objDeviceConnection)
        End If

        'Return
        Return colConnections
    End Function

    ''' <summary>
    ''' Returns one point for each qryPartPointInfo row of the part's number. If the view could not
    ''' be loaded or strError is non-empty, an empty collection is returned and strError holds the
    ''' message. strError has to be empty on entry, because any text in it is read as a failure.
    ''' </summary>
    Public Shared Function ScanShapeForDevicePoints(ByVal dshp As DsShape, ByVal vsdPart As ProjectDbVsdPart, ByRef strError As String) As ProjectDbVsdDevicePointCollection
        '-----------------------------------------------------------------------------------------------------------------------------------------------------
        Dim colPoints As New ProjectDbVsdDevicePointCollection
        Dim oView As DataView
        Dim oRowView As DataRowView
        Dim dp As ProjectDbVsdDevicePoint

        'Get the point information for this part from the partPoints database
        oView = QryInfo(vsdPart.PartNumber, strError)
        If oView Is Nothing OrElse strError <> "" Then GoTo lblExit

        'Add all device points
        For Each oRowView In oView
            ' QryInfo hands out one shared filtered view, so this loop has to finish before
            ' QryInfo is called again.
            dp = New ProjectDbVsdDevicePoint
            dp.VsdPartID = vsdPart.VsdPartID
            dp.VsdFileID = vsdPart.VsdFileID
            dp.VisioPageID = vsdPart.VisioPageID
            dp.VisioShapeID = vsdPart.VisioShapeID
            dp.PointName = Aldenor.Data.SwDataRow.GetStringValue(oRowView.Row, "strPointName", "", "")
            ' strPointNameCell and strSoftwareNameCell hold cell names, not values: the point's
            ' BOM tag and software tag are read from those cells of this shape.
            dp.PointBomTag = dshp.GetCellStringValue(Aldenor.Data.SwDataRow.GetStringValue(oRowView.Row, "strPointNameCell", "", ""))
            dp.PointSoftwareTag = dshp.GetCellStringValue(Aldenor.Data.SwDataRow.GetStringValue(oRowView.Row, "strSoftwareNameCell", "", ""))
            colPoints.Add(dp)
        Next

lblExit:
        Return colPoints
    End Function

    ''' <summary>
    ''' Writes one VsdWireTags record per component slot, pairing the slot's ComponentPart record
    ''' with its WireTagComponent record. The component record supplies part number and quantity,
    ''' the wire record supplies point, wire tag, type and color, and system and ids come from
    ''' vsdPart. Insert results are not read, and the returned string is always empty.
    ''' </summary>
    Public Shared Function ScanShapeForWireTags(ByVal dshp As DsShape, ByVal vsdPart As ProjectDbVsdPart, ByVal swCmdProjectDb As Aldenor.Data.SwDbCommand) As String
        '-----------------------------------------------------------------------------------------------------------------------------------------------------
        'returns a null string

        Dim strError As String = String.Empty
        Dim intCount As Integer
        Dim strPart As String
        Dim strPartNo As String
        Dim strQuantity As String
        Dim strDescription As String
        Dim strSystemOrVendor As String
        Dim strTrade As String
        Dim strSystem As String
        Dim strController As String
        Dim strFunction As String
        Dim strPoint As String

        Dim strWire As String
        Dim strWireTag As String
        Dim strWireType As String
        Dim strWireColor As String
        Dim vsdWireTag As ProjectDbVsdWireTag

        Dim intCnt As Integer = dshp.GetCellIntegerValue("User.ComponentCount")

        ' Unlike ScanShapeForComponents, blank slots are not skipped: every index from 1 to the
        ' count yields a record.
        For intCount = 1 To intCnt
            strPart = dshp.GetCellStringValue(DsCellNames.PartComponent.ComponentPart(intCount))
            ' Fields are taken in the order function, part number, description, quantity,
            ' system-or-vendor, trade. The first field is read here as a function, whereas
            ' ScanShapeForComponents reads the same position as the BOM tag.
            strFunction = StrStripValue(strPart, ComponentPartValueDelimiter)
            strPartNo = StrStripValue(strPart, ComponentPartValueDelimiter)
            strDescription = StrStripValue(strPart, ComponentPartValueDelimiter)
            strQuantity = StrStripValue(strPart, ComponentPartValueDelimiter)
            strSystemOrVendor = StrStripValue(strPart, ComponentPartValueDelimiter)
            strTrade = StrStripValue(strPart, ComponentPartValueDelimiter)
            strSystem = vsdPart.System

            strWire = dshp.GetCellStringValue(DsCellNames.WireTag.WireTagComponent(intCount))
            strController = dshp.GetCellStringValue("User.Controller")
            ' The wire record's fields come in the order point, wire tag, wire type, wire color.
            strPoint = StrStripValue(strWire, ComponentPartValueDelimiter)
            strWireTag = StrStripValue(strWire, ComponentPartValueDelimiter)
            strWireType = StrStripValue(strWire, ComponentPartValueDelimiter)
            strWireColor = StrStripValue(strWire, ComponentPartValueDelimiter)

            vsdWireTag = New ProjectDbVsdWireTag
            vsdWireTag.VsdFileID = vsdPart.VsdFileID
            vsdWireTag.VisioPageID = vsdPart.VisioPageID
            vsdWireTag.VisioShapeID = vsdPart.VisioShapeID
            vsdWireTag.VsdPartID = vsdPart.VsdPartID
            vsdWireTag.VsdSystemID = vsdPart.VsdSystemID
            vsdWireTag.Controller = strController

            ' the Point field is a lookup (combobox) field that is populated AFTER the controller field was populated.
            ' If we set both the controller and point value to the same string value, then we get an extra comma in the databoundform
            If strController <> "Custom" Then vsdWireTag.Point = strPoint

            vsdWireTag.WireTag = strWireTag
            vsdWireTag.WireType = strWireType
            vsdWireTag.WireColor = strWireColor
            vsdWireTag.PartNumber = strPartNo
            ' Val turns the quantity text into a number, and non-numeric text gives 0.
            vsdWireTag.Quantity = Val(strQuantity)
            vsdWireTag.System = strSystem

            vsdWireTag.InsertIntoDatabase(swCmdProjectDb, "VsdWireTags")
        Next intCount

        Return strError
    End Function

#End Region

End Class

#Region " ProjectDbVsdPartCollection Class "
''' <summary>
''' Adds no members to its generated base; the scan functions above append to and return instances
''' of it.
''' </summary>
Public Class ProjectDbVsdPartCollection
    Inherits ProjectDbVsdPartCollectionGeneratedBase

End Class
#End Region

#Region " ProjectDbVsdPartTable Class "
''' <summary>
''' Table wrapper over the generated base. It remembers the project database file it was opened on,
''' plus a ProjectDb reference that no constructor sets, so callers assign it.
''' </summary>
Public Class ProjectDbVsdPartTable
    Inherits ProjectDbVsdPartTableGeneratedBase

#Region " ProjectDbVsdPartTable Private Member Variables "
    '-------------------------------------------------------------------------------------------------------------------------------------------------------
    'This section contains the private member variables. The actual public property routines are located in the
    'Public Properties Section of this Class.

    '*-----------------------------------------------------------------------------------------------------------------------------------------------------

    Private mvarProjectDb As ProjectDb
    Private mvarProjectDbFileName As String
    Private mvarProjectRootPath As String

#End Region

#Region " ProjectDbVsdPartTable Public Properties "
    '-------------------------------------------------------------------------------------------------------------------------------------------------------
    'This section contains the public properties for the ProjectDbVsdPartTable class.

    Public Property ProjectDb() As ProjectDb
        '-----------------------------------------------------------------------------------------------------------------------------------------------------
        Get
            Return mvarProjectDb
        End Get
        Set(ByVal Value As ProjectDb)
            mvarProjectDb = Value
        End Set
    End Property

    Public Property ProjectDbFileName() As String
        '-----------------------------------------------------------------------------------------------------------------------------------------------------
        Get
            Return mvarProjectDbFileName
        End Get
        Set(ByVal Value As String)
            mvarProjectDbFileName = Value
        End Set
    End Property

#End Region

#Region " ProjectDbVsdPartTable Constructor and Destructor "
    '-------------------------------------------------------------------------------------------------------------------------------------------------------
    'This section contains the Constructor and Destructor for the ProjectDbVsdPartTable class.

    '*-----------------------------------------------------------------------------------------------------------------------------------------------------

    Public Sub New(dsGlobals As DsGlobals)
        ' Delegates to the file-name constructor with the project's full database path, so
        ' ProjectDbFileName is filled the same way.
        MyClass.New(dsGlobals.Project.ProjectDbFullPath())

    End Sub

    Public Sub New(swProjectDbConnection As Data.SwDbConnection)
        MyBase.New(swProjectDbConnection)

        ' The file name is taken from the connection, so ProjectDbFileName is filled whichever
        ' constructor is used.
        Me.ProjectDbFileName = swProjectDbConnection.FileName
    End Sub

    Public Sub New(ByVal strProjectDbFileName As String)
        MyBase.New(strProjectDbFileName)

        Me.ProjectDbFileName = strProjectDbFileName
    End Sub

#End Region

End Class
#End Region
