' Reads signal-project data (projects, sites, gateways, panels and points) from a database and
' wraps panel and point rows in typed accessors. The outer class owns the connection and builds
' each query as an SQL string, adding WHERE clauses only for the filters that are given. Two kinds
' of in-memory lookup are kept: one lazily built panel table keyed by "site:gateway:panel", and a
' list of point tables searched in order by descriptor. A point is resolved first, then its panel
' is found through the outer class, and the panel's address columns are parsed into numbers or
' prefixed to the point's physical name. Failures are reported through ByRef error strings and
' Nothing or -1 results, not through exceptions.
Imports System.Data.OleDb

Imports Aldenor.Types
Imports Aldenor.Data
Imports Aldenor.Win32

Namespace Node.Devices.Signal

    ''' <summary>
    ''' Entry point for project-tree queries; all queries go through the single DatabaseConnection
    ''' created in the constructor.
    ''' </summary>
    Public Class VeltaLiaSignalProjectTree
        Public SignalSystemManager As VeltaLiaSignalSystemManager
        Public SignalDatabaseFullPath As String = String.Empty
        Public DatabaseConnection As SwDbConnection
        ''' <summary>
        ''' Point tables are searched in insertion order by FindPointByDescriptor, so the table
        ''' added first wins when a descriptor appears in more than one.
        ''' </summary>
        Public PointLookupTables As New List(Of SwLookupTable)
        ''' <summary>
        ''' Backing field for PanelLookupTable; stays Nothing until first read and again after any
        ''' failed load.
        ''' </summary>
        Dim mvarPanelLookupTable As SwLookupTable
        Public CustomUnitsSuffix As New List(Of String)

        ''' <summary>
        ''' The connection is created here from the path and is never replaced, so every later query
        ''' uses this one database.
        ''' </summary>
        Sub New(ByVal sigManager As VeltaLiaSignalSystemManager, ByVal strSignalDatabaseFullPath As String)
            SignalSystemManager = sigManager
            SignalDatabaseFullPath = strSignalDatabaseFullPath
            DatabaseConnection = New SwDbConnection(SignalDatabaseFullPath)
        End Sub

        ''' <summary>
        ''' Loads the "Point" table only when no point table exists yet, so repeated calls are cheap
        ''' once loading has succeeded.
        ''' </summary>
        Public Function EnsureLoadedForCompiler() As String
            Dim strError As String = String.Empty
            ' If the load fails, AddPointLookupTable adds nothing, the list stays empty and the
            ' next call tries again; the error from that attempt is returned.
            If PointLookupTables.Count = 0 Then
                AddPointLookupTable(DatabaseConnection, "Point", strError)
                Return strError
            End If
            Return String.Empty
        End Function

        Public ReadOnly Property PanelLookupTable() As SwLookupTable
            Get
                ' Built on first access from every panel row (no site or gateway filter), so
                ' FindPanel can match any panel by its combined key.
                If mvarPanelLookupTable Is Nothing Then
                    ' The load error is discarded here; a failed load leaves the field Nothing, so
                    ' FindPanel reports "not available" and the next read retries.
                    Dim dt As System.Data.DataTable = LoadPanelTable(String.Empty, String.Empty, String.Empty)
                    If Not dt Is Nothing Then
                        mvarPanelLookupTable = New SwLookupTable(dt)
                    End If
                End If
                Return mvarPanelLookupTable
            End Get
        End Property

        Public Function LoadProjectTable(ByRef strError As String) As System.Data.DataTable
            Dim strSql As String = "SELECT * FROM Project ORDER BY ProjectName"
            Return DatabaseConnection.ExecuteDataTable(strSql, "Project", strError)
        End Function

        ''' <summary>
        ''' An empty project ID drops the WHERE clause and returns every site, ordered by name.
        ''' </summary>
        Public Function LoadSiteTable(ByVal strProjectID As String, ByRef strError As String) As System.Data.DataTable
            Dim strSql As String
            If Not strProjectID = String.Empty Then
                strSql = "SELECT * FROM Site WHERE ProjectID = " & SwString.StrSql(strProjectID) & " ORDER BY SiteName"
            Else
                strSql = "SELECT * FROM Site ORDER BY SiteName"
            End If
            Return DatabaseConnection.ExecuteDataTable(strSql, "Site", strError)
        End Function

        ''' <summary>
        ''' Same pattern as LoadSiteTable: an empty site ID returns all gateways, otherwise only
        ''' those of that site.
        ''' </summary>
        Public Function LoadGatewayTable(ByVal strSiteID As String, ByRef strError As String) As System.Data.DataTable
            Dim strSql As String
            If Not strSiteID = String.Empty Then
                strSql = "SELECT * FROM Gateway WHERE SiteID = " & SwString.StrSql(strSiteID) & " ORDER BY GatewayName"
            Else
                strSql = "SELECT * FROM Gateway ORDER BY GatewayName"
            End If
            Return DatabaseConnection.ExecuteDataTable(strSql, "Site", strError)
        End Function


        ''' <summary>
        ''' Either filter may be empty; each non-empty one adds a condition joined by AND, and the
        ''' result is always ordered by PanelVerboseName.
        ''' </summary>
        Public Function LoadPanelTable(ByVal strSiteID As String, ByVal strGatewayID As String, ByRef strError As String) As System.Data.DataTable
            ' The computed SiteGatewayPanel column is the key that PanelLookupTable and FindPanel
            ' rely on, so its format must match the string FindPanel builds.
            Dim strSql As String = "SELECT *, SiteID + ':' + GatewayID + ':' + PanelID AS SiteGatewayPanel FROM Panel"
            Dim strWhere As String = String.Empty
            ' Example: site "S1" and gateway "G2" give "WHERE SiteID = ... AND GatewayID = ...";
            ' only gateway "G2" gives "WHERE GatewayID = ..." with no leading AND.
            If Not strSiteID = String.Empty Then
                strWhere &= "SiteID = " & SwString.StrSql(strSiteID)
            End If
            If Not strGatewayID = String.Empty Then
                ' The AND is added only when a site condition is already present, which keeps the
                ' clause valid when the site filter is empty.
                If strWhere.Length > 0 Then
                    strWhere &= " AND "
                End If
                strWhere &= "GatewayID = " & SwString.StrSql(strGatewayID)
            End If
            If strWhere.Length > 0 Then
                strSql &= " WHERE " & strWhere
            End If
            strSql &= " ORDER BY PanelVerboseName"
            Return DatabaseConnection.ExecuteDataTable(strSql, "Panel", strError)
        End Function

        ''' <summary>
        ''' Resolves a point's panel through the cached panel lookup table rather than a new query;
        ''' returns Nothing and sets strError when no row matches.
        ''' </summary>
        Public Function FindPanel(ByVal ptInfo As PointInfo, ByRef strError As String) As System.Data.DataRow
            Dim dr As System.Data.DataRow = Nothing
            ' Key format is site:gateway:panel, e.g. "S1:G2:P3", matching the SiteGatewayPanel
            ' column built in LoadPanelTable.
            Dim strSiteGatewayPanel As String = ptInfo.SiteID & ":" & ptInfo.GatewayID & ":" & ptInfo.PanelID
            Dim lut As SwLookupTable = PanelLookupTable
            If lut Is Nothing Then
                strError = "Panel Lookup Table not available"
            Else
                dr = lut.FindRow("SiteGatewayPanel", strSiteGatewayPanel, strError)
            End If
            ' Covers both a missing lookup table and a failed search, prefixing the key so the
            ' message shows which panel was sought.
            If dr Is Nothing Then
                strError = "Unable to find panel '" & strSiteGatewayPanel & "': " & strError
            End If
            Return dr
        End Function
        ''' <summary>
        ''' Wraps FindPanel's row in a PanelInfo; Nothing means no panel was found and strError
        ''' holds the reason.
        ''' </summary>
        Public Function FindPanelInfo(ByVal ptInfo As PointInfo, ByRef strError As String) As PanelInfo
            Dim dr As System.Data.DataRow = FindPanel(ptInfo, strError)
            If dr Is Nothing Then
                Return Nothing
            End If
            Return New PanelInfo(dr)
        End Function


        ' Points
        Public Function LoadPointTable(ByVal strSiteID As String, ByVal strGatewayID As String, ByVal strPanelID As String, ByRef strError As String) As System.Data.DataTable
            ' Builds its WHERE clause the same way as LoadPanelTable, with up to three conditions
            ' (site, gateway, panel), each added only when its argument is non-empty.
            Dim strSql As String = "SELECT * FROM Point"
            Dim strWhere As String = String.Empty
            ' With all three IDs empty, the query returns every point ordered by PointVerboseName.
            If Not strSiteID = String.Empty Then
                strWhere &= "SiteID = " & SwString.StrSql(strSiteID)
            End If
            If Not strGatewayID = String.Empty Then
                If strWhere.Length > 0 Then
                    strWhere &= " AND "
                End If
                strWhere &= "GatewayID = " & SwString.StrSql(strGatewayID)
            End If
            ' The AND check is repeated for each filter so any mix of empty and non-empty IDs
            ' gives a valid clause.
            If Not strPanelID = String.Empty Then
                If strWhere.Length > 0 Then
                    strWhere &= " AND "
                End If
                strWhere &= "PanelID = " & SwString.StrSql(strPanelID)
            End If
            If strWhere.Length > 0 Then
                strSql &= " WHERE " & strWhere
            End If
            strSql &= " ORDER BY PointVerboseName"
            Return DatabaseConnection.ExecuteDataTable(strSql, "Panel", strError)
        End Function


        ' Point Lookup Tables
        Public Function AddPointLookupTable(ByVal conn As SwDbConnection, ByVal strTableName As String, ByRef strError As String) As SwLookupTable
            ' Queries the named table through the given connection (not necessarily
            ' DatabaseConnection), adds a computed PointSGTNA key, and appends the result to
            ' PointLookupTables.
            Dim lut As SwLookupTable = Nothing
            Dim strSql As String
            ' PointSGTNA joins site, gateway, type, physical name and attribute with colons, e.g.
            ' "S1:G2:AI:T1:PV"; rows are ordered by PointDescriptor.
            strSql = "SELECT *, [SiteID] & ':' & [GatewayID] & ':' & [PointType] & ':' & [PointPhysicalName] & ':' & [PointAttribute] AS PointSGTNA FROM " & strTableName & " ORDER BY PointDescriptor"
            Dim dt As System.Data.DataTable
            dt = conn.ExecuteDataTable(strSql, "Point", strError)
            If Not dt Is Nothing Then
                lut = New SwLookupTable(dt)
                ' IgnoreErrors is set on point tables but not on the panel table built in
                ' PanelLookupTable.
                lut.IgnoreErrors = True
                ' Only a successful load is added, so a failed call leaves the list unchanged and
                ' returns Nothing.
                PointLookupTables.Add(lut)
            End If
            Return lut
        End Function


        ''' <summary>
        ''' Returns the first row whose PointDescriptor matches, searching tables in the order they
        ''' were added; returns Nothing when no table matches or the list is empty.
        ''' </summary>
        Public Function FindPointByDescriptor(ByVal strPointDescriptor As String, ByRef strError As String) As System.Data.DataRow
            Dim drFirst As System.Data.DataRow = Nothing
            For Each lut As SwLookupTable In PointLookupTables
                Dim dr As System.Data.DataRow
                dr = lut.FindRow("PointDescriptor", strPointDescriptor, strError)
                ' Stops at the first hit, so later tables are not searched once a match is found.
                If Not dr Is Nothing Then
                    drFirst = dr
                    Exit For
                End If
            Next
            Return drFirst
        End Function

        ''' <summary>
        ''' Wraps FindPointByDescriptor's row in a PointInfo; Nothing when no point matches.
        ''' </summary>
        Public Function FindPointInfoByDescriptor(ByVal strPointDescriptor As String, ByRef strError As String) As PointInfo
            Dim dr As System.Data.DataRow = Nothing
            dr = FindPointByDescriptor(strPointDescriptor, strError)
            If dr Is Nothing Then
                Return Nothing
            End If
            Return New PointInfo(dr)
        End Function

        ''' <summary>
        ''' Two-step lookup: point by descriptor, then its panel by the point's site, gateway and
        ''' panel IDs.
        ''' </summary>
        Public Function FindPanelInfoByDescriptor(ByVal strPointDescriptor As String, ByRef strError As String) As PanelInfo
            Dim pt As PointInfo = FindPointInfoByDescriptor(strPointDescriptor, strError)
            If pt Is Nothing Then
                Return Nothing
            End If
            ' Goes through GetPanelInfo, so the panel result, found or not, is cached on this
            ' PointInfo.
            Return pt.GetPanelInfo(Me)
        End Function


        ''' <summary>
        ''' Read-only view of one point row; every property reads the row on each call, and only the
        ''' panel lookup result is cached.
        ''' </summary>
        Public Class PointInfo
            Dim DataRow As System.Data.DataRow
            Dim mvarPanelInfo As PanelInfo
            ''' <summary>
            ''' Records a failed panel lookup so GetPanelInfo does not repeat the search; without
            ''' it, Nothing in mvarPanelInfo could not tell "not tried" from "not found".
            ''' </summary>
            Dim mvarPanelInfoNotFound As Boolean = False
            ''' <summary>
            ''' Returns -1 both when the point has no panel and when the panel's LCM cannot be
            ''' parsed; strError is set only in the second case.
            ''' </summary>
            Public Function PanelLcmNumber(ByVal sigProjectTree As VeltaLiaSignalProjectTree, ByRef strError As String) As Integer
                Dim panelInfo As PanelInfo = GetPanelInfo(sigProjectTree)
                If panelInfo Is Nothing Then
                    Return -1
                End If
                Return panelInfo.PanelAddressLcmNumber(strError)
            End Function

            Public ErrorMessage As String = String.Empty

            Public Sub New(ByVal dr As System.Data.DataRow)
                DataRow = dr
            End Sub

            ''' <summary>
            ''' The Block properties return the same values as PointType, PointPhysicalName and
            ''' PointAttribute, so the two sets of names cannot differ.
            ''' </summary>
            Public ReadOnly Property BlockType() As String
                Get
                    Return PointType
                End Get
            End Property

            Public ReadOnly Property BlockName() As String
                Get
                    Return PointPhysicalName
                End Get
            End Property

            Public ReadOnly Property BlockAttribute() As String
                Get
                    Return PointAttribute
                End Get
            End Property


            ''' <summary>
            ''' Each getter reads a named column through SwDataRow.GetStringValue, passing the same
            ''' empty-string arguments throughout.
            ''' </summary>
            Public ReadOnly Property PointDescriptor() As String
                Get
                    Return SwDataRow.GetStringValue(DataRow, "PointDescriptor", "", "")
                End Get
            End Property
            Public ReadOnly Property PointVerboseName() As String
                Get
                    Return SwDataRow.GetStringValue(DataRow, "PointVerboseName", "", "")
                End Get
            End Property
            Public ReadOnly Property PointPhysicalName() As String
                Get
                    Return SwDataRow.GetStringValue(DataRow, "PointPhysicalName", "", "")
                End Get
            End Property
            Public ReadOnly Property SiteID() As String
                Get
                    Return SwDataRow.GetStringValue(DataRow, "SiteID", "", "")
                End Get
            End Property
            Public ReadOnly Property GatewayID() As String
                Get
                    Dim strReturn As String = SwDataRow.GetStringValue(DataRow, "GatewayID", "", "")
                    Return strReturn
                End Get
            End Property
            Public ReadOnly Property PanelID() As String
                Get
                    Return SwDataRow.GetStringValue(DataRow, "PanelID", "", "")
                End Get
            End Property
            Public ReadOnly Property PointType() As String
                Get
                    ' Truncated to its first five characters by StrLeft; PointSGTNA in
                    ' AddPointLookupTable is built from the full column value.
                    Return SwString.StrLeft(SwDataRow.GetStringValue(DataRow, "PointType", "", ""), 5)
                End Get
            End Property
            Public ReadOnly Property PointAttribute() As String
                Get
                    ' Also cut to five characters, like PointType.
                    Return SwString.StrLeft(SwDataRow.GetStringValue(DataRow, "PointAttribute", "", ""), 5)
                End Get
            End Property
            Public ReadOnly Property PointEnglishUnits() As String
                Get
                    Return SwDataRow.GetStringValue(DataRow, "PointEnglishUnits", "", "")
                End Get
            End Property
            Public ReadOnly Property PointPrecision() As Integer
                Get
                    ' Read as an integer, with 0 passed for both fallback arguments.
                    Return SwDataRow.GetIntegerValue(DataRow, "PointPrecision", 0, 0)
                End Get
            End Property
            Public ReadOnly Property PointDigitalOn() As String
                Get
                    Return SwDataRow.GetStringValue(DataRow, "PointDigitalOn", "", "")
                End Get
            End Property
            Public ReadOnly Property PointDigitalOff() As String
                Get
                    Return SwDataRow.GetStringValue(DataRow, "PointDigitalOff", "", "")
                End Get
            End Property
            Public ReadOnly Property PointHistory() As String
                Get
                    Return SwDataRow.GetStringValue(DataRow, "PointHistory", "", "")
                End Get
            End Property
            Public ReadOnly Property PointHelp() As String
                Get
                    Return SwDataRow.GetStringValue(DataRow, "PointHelp", "", "")
                End Get
            End Property
            Public ReadOnly Property PointEngTable() As String
                Get
                    Return SwDataRow.GetStringValue(DataRow, "PointEngTable", "", "")
                End Get
            End Property

            ''' <summary>
            ''' Looks up the panel once per PointInfo and caches the outcome, whether a panel was
            ''' found or not.
            ''' </summary>
            Public Function GetPanelInfo(ByVal sigProjectTree As VeltaLiaSignalProjectTree) As PanelInfo
                If Not mvarPanelInfo Is Nothing Then
                    Return mvarPanelInfo
                End If
                ' A earlier failed lookup returns Nothing at once without querying the lookup
                ' table again.
                If mvarPanelInfoNotFound Then
                    Return Nothing
                End If
                ' String.Empty is passed to a ByRef parameter, so the error message from
                ' FindPanelInfo is not kept.
                mvarPanelInfo = sigProjectTree.FindPanelInfo(Me, String.Empty)
                If mvarPanelInfo Is Nothing Then
                    mvarPanelInfoNotFound = True
                End If
                Return mvarPanelInfo
            End Function

            ''' <summary>
            ''' Joins type, physical name and attribute with colons, e.g. "AI:T1:PV", using the
            ''' five-character-truncated type and attribute.
            ''' </summary>
            Public Function PointPhysicalFullName() As String
                Return PointType & ":" & PointPhysicalName & ":" & PointAttribute
            End Function

            ''' <summary>
            ''' Prefixes the physical full name with the panel's device: the LCM address as stored,
            ''' or a "GCM" tag when the LCM is LOCAL; without a panel the name is returned
            ''' unprefixed.
            ''' </summary>
            Public Function PointPhysicalFullNameWithDevice(ByVal sigProjectTree As VeltaLiaSignalProjectTree) As String
                Dim L As String = PointType & ":" & PointPhysicalName & ":" & PointAttribute
                Dim Panel As PanelInfo = GetPanelInfo(sigProjectTree)
                If Panel Is Nothing Then

                Else
                    ' Example: LCM "L03" gives "L03_AI:T1:PV"; LCM "LOCAL" with GCM "GCM2" gives
                    ' "GCM" plus the number padded by StrPadZero to two places, e.g.
                    ' "GCM02_AI:T1:PV".
                    If Panel.PanelAddressLcm = "LOCAL" Then
                        ' PanelAddressGcmNumber returns -1 on a bad GCM address, and that value is
                        ' padded and used as it stands.
                        L = "GCM" & SwString.StrPadZero(Panel.PanelAddressGcmNumber(String.Empty), 2) & "_" & L
                    Else
                        L = Panel.PanelAddressLcm & "_" & L
                    End If
                End If
                Return L
            End Function

        End Class

        ''' <summary>
        ''' Read-only view of one panel row, with parsers that turn the NET, GCM and LCM address
        ''' columns into numbers.
        ''' </summary>
        Public Class PanelInfo
            Dim DataRow As System.Data.DataRow
            Public Sub New(ByVal dr As System.Data.DataRow)
                DataRow = dr
            End Sub

            Public ReadOnly Property PanelVerboseName() As String
                Get
                    Return SwDataRow.GetStringValue(DataRow, "PanelVerboseName", "", "")
                End Get
            End Property
            Public ReadOnly Property PanelName() As String
                Get
                    Return SwDataRow.GetStringValue(DataRow, "PanelName", "", "")
                End Get
            End Property
            Public ReadOnly Property PanelID() As String
                Get
                    Return SwDataRow.GetStringValue(DataRow, "PanelID", "", "")
                End Get
            End Property
            Public ReadOnly Property SiteID() As String
                Get
                    Return SwDataRow.GetStringValue(DataRow, "SiteID", "", "")
                End Get
            End Property
            Public ReadOnly Property GatewayID() As String
                Get
                    Return SwDataRow.GetStringValue(DataRow, "GatewayID", "", "")
                End Get
            End Property
            Public ReadOnly Property PanelLocation() As String
                Get
                    Return SwDataRow.GetStringValue(DataRow, "PanelLocation", "", "")
                End Get
            End Property
            Public ReadOnly Property PanelComment() As String
                Get
                    Return SwDataRow.GetStringValue(DataRow, "PanelComment", "", "")
                End Get
            End Property
            ''' <summary>
            ''' PanelAddress is used only in the error texts below; the numbers themselves are
            ''' parsed from PanelAddressNet, PanelAddressGcm and PanelAddressLcm.
            ''' </summary>
            Public ReadOnly Property PanelAddress() As String
                Get
                    Return SwDataRow.GetStringValue(DataRow, "PanelAddress", "", "")
                End Get
            End Property
            Public ReadOnly Property PanelAccessID() As String
                Get
                    Return SwDataRow.GetStringValue(DataRow, "PanelAccessID", "", "")
                End Get
            End Property
            Public ReadOnly Property PanelPassID() As String
                Get
                    Return SwDataRow.GetStringValue(DataRow, "PanelPassID", "", "")
                End Get
            End Property
            Public ReadOnly Property PanelAddressNet() As String
                Get
                    Return SwDataRow.GetStringValue(DataRow, "PanelAddressNet", "", "")
                End Get
            End Property
            Public ReadOnly Property PanelAddressGcm() As String
                Get
                    Return SwDataRow.GetStringValue(DataRow, "PanelAddressGcm", "", "")
                End Get
            End Property
            Public ReadOnly Property PanelAddressLcm() As String
                Get
                    Return SwDataRow.GetStringValue(DataRow, "PanelAddressLcm", "", "")
                End Get
            End Property
            ''' <summary>
            ''' Returns the number after a NET, NW, N or G prefix, or -1 on failure; strError is
            ''' written only on failure and is not cleared on success.
            ''' </summary>
            Public Function PanelAddressNetNumber(Optional ByRef strError As String = "") As Integer
                Dim Number As Integer = -1
                ' The letter O is changed to the digit zero before parsing, so an address typed as
                ' "NETO3" reads as "NET03" and yields 3.
                Dim strAdr As String = PanelAddressNet.Replace("O", "0")
                ' "NET" and "NW" are checked before "N", since every such address also starts with
                ' "N"; checking "N" first would leave "ET03" or "W03" to parse and fail.
                If strAdr.StartsWith("NET") Then
                    ' SwInteger.Parse is given -1 as its fallback, so a value that really parses
                    ' to -1 cannot be told from a failed parse.
                    Number = SwInteger.Parse(SwString.StrRightAfterString(strAdr, "NET"), -1, "")
                    If Number = -1 Then
                        strError = "Unable to find NET for panel '" & PanelName & "': PanelAddress (" & PanelAddress & ") does not specify a valid NET Number"
                    Else
                    End If
                ElseIf strAdr.StartsWith("NW") Then
                    Number = SwInteger.Parse(SwString.StrRightAfterString(strAdr, "NW"), -1, "")
                    If Number = -1 Then
                        strError = "Unable to find NET for panel '" & PanelName & "': PanelAddress (" & PanelAddress & ") does not specify a valid NET Number"
                    Else
                    End If
                ElseIf strAdr.StartsWith("N") Then
                    ' Bare "N" prefix, e.g. "N5" gives 5.
                    Number = SwInteger.Parse(SwString.StrRightAfterString(strAdr, "N"), -1, "")
                    If Number = -1 Then
                        strError = "Unable to find NET for panel '" & PanelName & "': PanelAddress (" & PanelAddress & ") does not specify a valid NET Number"
                    Else
                    End If
                ElseIf strAdr.StartsWith("G") Then
                    ' A "G" prefix is also accepted for the network number, with the same error
                    ' text as the other branches.
                    Number = SwInteger.Parse(SwString.StrRightAfterString(strAdr, "G"), -1, "")
                    If Number = -1 Then
                        strError = "Unable to find NET for panel '" & PanelName & "': PanelAddress (" & PanelAddress & ") does not specify a valid NET Number"
                    Else
                    End If
                Else
                    ' No recognised prefix: Number stays -1 and the message says no NET is
                    ' specified, rather than an invalid one.
                    strError = "Unable to find NET for panel '" & PanelName & "': PanelAddress (" & PanelAddress & ") does not specify a NET"
                End If
                ' -1 marks every failure case; callers must check for it before using the number.
                Return Number
            End Function

            ''' <summary>
            ''' Same scheme as PanelAddressNetNumber for the GCM column: "GCM" is tried before "G",
            ''' and -1 marks failure.
            ''' </summary>
            Public Function PanelAddressGcmNumber(Optional ByRef strError As String = "") As Integer
                Dim Number As Integer = -1
                ' O-to-zero replacement as in PanelAddressNetNumber; "GCM" itself contains no O,
                ' so the prefix test is unaffected.
                Dim strAdr As String = PanelAddressGcm.Replace("O", "0")
                If strAdr.StartsWith("GCM") Then
                    Number = SwInteger.Parse(SwString.StrRightAfterString(strAdr, "GCM"), -1, "")
                    If Number = -1 Then
                        strError = "Unable to find GCM for panel '" & PanelName & "': PanelAddress (" & PanelAddress & ") does not specify a valid GCM Number"
                    Else
                    End If
                ElseIf strAdr.StartsWith("G") Then
                    Number = SwInteger.Parse(SwString.StrRightAfterString(strAdr, "G"), -1, "")
                    If Number = -1 Then
                        strError = "Unable to find GCM for panel '" & PanelName & "': PanelAddress (" & PanelAddress & ") does not specify a valid GCM Number"
                    Else
                    End If
                Else
                    strError = "Unable to find GCM for panel '" & PanelName & "': PanelAddress (" & PanelAddress & ") does not specify a GCM"
                End If
                Return Number
            End Function

            ''' <summary>
            ''' Returns -1 without any error for a LOCAL LCM, so callers cannot tell LOCAL from a
            ''' failure by the number alone; use PanelAddressLcm to check.
            ''' </summary>
            Public Function PanelAddressLcmNumber(Optional ByRef strError As String = "") As Integer
                Dim Number As Integer = -1
                ' LOCAL is tested before the O-to-zero replacement; replacing first would give
                ' "L0CAL", which matches the "L" prefix and fails to parse.
                If PanelAddressLcm = "LOCAL" Then
                    ' Leave out local stuff
                Else
                    ' Example: "LCMO7" becomes "LCM07", which matches the "LCM" prefix and parses
                    ' to 7.
                    Dim strAdr As String = PanelAddressLcm.Replace("O", "0")
                    ' "LCM" must be tested before "L" because every LCM address also starts with
                    ' "L".
                    If strAdr.StartsWith("LCM") Then
                        Number = SwInteger.Parse(SwString.StrRightAfterString(strAdr, "LCM"), -1, "")
                        If Number = -1 Then
                            strError = "Unable to find LCM for panel '" & PanelName & "': PanelAddress (" & PanelAddress & ") does not specify a valid LCM Number"
                        Else
                        End If
                    ElseIf strAdr.StartsWith("L") Then
                        ' Bare "L" prefix, e.g. "L12" gives 12.
                        Number = SwInteger.Parse(SwString.StrRightAfterString(strAdr, "L"), -1, "")
                        If Number = -1 Then
                            strError = "Unable to find LCM for panel '" & PanelName & "': PanelAddress (" & PanelAddress & ") does not specify a valid LCM Number"
                        Else
                        End If
                    Else
                        ' No recognised prefix: Number stays -1 and strError says no LCM is
                        ' specified.
                        strError = "Unable to find LCM for panel '" & PanelName & "': PanelAddress (" & PanelAddress & ") does not specify an LCM"
                    End If
                End If
                ' -1 here covers LOCAL, an unparsable number and a missing prefix.
                Return Number
            End Function

        End Class


    End Class


End Namespace
