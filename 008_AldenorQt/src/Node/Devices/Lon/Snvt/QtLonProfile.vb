' Describes a LON device profile (a manufacturer, a model name and its list of NVs) and a list of
' such profiles. NVs come from database rows, a CSV file or a DynamicDevice XML element, and each
' loader ends by calling LinkSnvts. LinkSnvts resolves each NV's SnvtTypeIndex against the SNVT
' list of VeltaLiaLonProfileDatabase.GlobalDatabase, so that database's SNVTs must be loaded
' first. Problems are returned as message collections rather than thrown; ToCsvString and
' GetNvListAsMessageCollection render the NVs back out as CSV text or aligned text rows.
Namespace Node.Devices.Lon.Snvt
Public Class VeltaLiaLonProfile
    'This contains all the information about one device "Profile"
    'A Profile is an intelligent way of specifying a device, in the future the idea is to enable
    'devices communicating on one or more LAN busses to perform maintenance requests on themselves,
    'and to go through a discovery process
    'Ofcourse there is a lot of info missing, but approval for consept was acquired, so I have put in
    'the minimal required info to design the device into qtNode
    Public ProfileManufacturer As String = String.Empty 'name of the device manufacturer
    Public ProfileName As String = String.Empty         'device model name and version
    Public ProfileNvs As New VeltaLiaLonNvList

    Public Sub New()
    End Sub
    Public Sub New(ByVal drProfile As DataRow)
        ' Only the two identity columns are read here; NVs are attached later by
        ' VeltaLiaLonProfileList.LoadNvsFromDataTable, which matches rows on this manufacturer and
        ' name pair.
        Me.ProfileManufacturer = Data.SwDataRow.GetStringValue(drProfile, "ProfileManufacturer", "", "")
        Me.ProfileName = Data.SwDataRow.GetStringValue(drProfile, "ProfileName", "", "")
    End Sub
    'in the SwData SwNvList there are objects and methods for loading niagara "config" files,
    'here we will build a similar mechanism that allows us to load niagara DCs to initialize the
    'database with "Profile" "objects" 
    'NOTE: as you can see, the same list class is used both by the database and the device

    Public Function LinkSnvts() As Aldenor.Types.SwMessageCollection
        Dim strErr As String = String.Empty
        LinkSnvts = New Aldenor.Types.SwMessageCollection
        'Before design of devices, all Profile NVs should link up to their respective SNVTs
        Dim Snvts As VeltaLiaLonSnvtList = VeltaLiaLonProfileDatabase.GlobalDatabase.Snvts
        For Each Nv As VeltaLiaLonNv In Me.ProfileNvs
            Dim Snvt As VeltaLiaLonSnvt = Snvts.FindBySnvtTypeIndex(Nv.SnvtTypeIndex)
            If Snvt Is Nothing Then
                strErr = "Unable to find SNVT # " & Nv.SnvtTypeIndex & " for NV '" & Nv.NvName & "' in Profile '" & Me.ProfileName & "'"
                ' An unmatched NV is reported as a warning, not an error, and its existing Snvt
                ' value is left as it was, so loading continues and the database's error count is
                ' unaffected.
                LinkSnvts.AddMessage(strErr, Global.Aldenor.Types.SwMessageType.WarningType, 0, 0)
            Else
                Nv.Snvt = Snvt
            End If
        Next
    End Function
    Public Function LoadFromNiagaraDynamicDevice(ByVal xmlDynamicDevice As System.Xml.XmlElement) As Global.Aldenor.Types.SwMessageCollection
        Dim strErr As String = String.Empty
        LoadFromNiagaraDynamicDevice = New Global.Aldenor.Types.SwMessageCollection
        ' A missing schema element adds nothing to ProfileNvs and skips LinkSnvts; only the single
        ' error message is returned.
        Dim xmlSchema As System.Xml.XmlElement = Xml.SwXml.FindChildElementByName(xmlDynamicDevice, "schema", False)
        If xmlSchema Is Nothing Then
            strErr = "Unable to find <schema> in DynamicDevice node"
        Else
            For Each xmlProperty As System.Xml.XmlElement In Xml.SwXml.FindChildElementsByName(xmlSchema, "property")
                Dim strTypeAttrib As String = Xml.SwXml.GetChildNodeText(xmlProperty, "type", "")
                ' Only NV and NC property entries describe network variables; every other property
                ' type is ignored without a message.
                If strTypeAttrib <> "NvPropsType" AndAlso strTypeAttrib <> "NcPropsType" Then
                    'skip it
                Else
                    Dim strNvName As String = Xml.SwXml.GetChildNodeText(xmlProperty, "name", "")
                    If Not strNvName.EndsWith("Props") Then
                        'skip it
                    Else
                        ' Strips the five-character "Props" suffix to get the NV name, e.g.
                        ' "nviSetpointProps" (16 chars) keeps its left 11 chars, "nviSetpoint".
                        strNvName = Global.Aldenor.Types.SwString.StrLeft(strNvName, strNvName.Length - 5)
                        Dim xmlDefaultValue As System.Xml.XmlElement = Xml.SwXml.FindChildElementByName(xmlProperty, "defaultValue", False)
                        If xmlDefaultValue Is Nothing Then
                            'skip it
                        Else
                            ' The NV index and SNVT type number sit under defaultValue as index
                            ' and nvType, with 0 passed as the fallback when they cannot be read.
                            Dim intNvIndex As Integer = Xml.SwXml.GetChildNodeTextAsInteger(xmlDefaultValue, "index", 0)
                            Dim intNvType As Integer = Xml.SwXml.GetChildNodeTextAsInteger(xmlDefaultValue, "nvType", 0)
                            Dim Nv As New VeltaLiaLonNv(strNvName, intNvIndex, intNvType, False)
                            Me.ProfileNvs.Add(Nv)
                        End If
                    End If
                End If
            Next
            ' Linking runs over all of ProfileNvs, so NVs added earlier by any loader are linked
            ' again and any that stay unresolved are warned about again.
            LoadFromNiagaraDynamicDevice.AddList(Me.LinkSnvts(), 0)
        End If
        If strErr <> String.Empty Then
            LoadFromNiagaraDynamicDevice.AddMessage(strErr, Global.Aldenor.Types.SwMessageType.ErrorType, 0, 0)
        End If
    End Function
    Public Function LoadFromFile(ByVal strFileNameFullPath As String) As Global.Aldenor.Types.SwMessageCollection
        Dim strErr As String = String.Empty
        LoadFromFile = New Global.Aldenor.Types.SwMessageCollection
        ' The extension is lowercased, so ".CSV" and ".csv" are both accepted; any other extension
        ' only yields an error message.
        Dim ext As String = IO.SwFile.FileSpecFileExt(strFileNameFullPath).ToLower
        If ext = "csv" Then
            Return LoadFromCsvFile(strFileNameFullPath)
        Else
            If ext = "xif" Then
                strErr = "Cannot yet read profile from XIF file."
            Else
                strErr = "Profile must be .CSV or .XIF file"
            End If
            If strErr <> String.Empty Then LoadFromFile.AddMessage(strErr, Global.Aldenor.Types.SwMessageType.ErrorType, 0, 0)
        End If
    End Function
    Public Function LoadFromCsvFile(ByVal strFileNameFullPath As String) As Global.Aldenor.Types.SwMessageCollection
        Dim strErr As String = String.Empty
        LoadFromCsvFile = New Global.Aldenor.Types.SwMessageCollection
        Dim astrFileLines() As String = IO.SwFile.FileReadAllLines(strFileNameFullPath, strErr)
        ' An empty file with no read error is reported as a missing header, because the first line
        ' must hold the column titles.
        If Not astrFileLines Is Nothing AndAlso astrFileLines.Length = 0 AndAlso strErr = String.Empty Then strErr = "Cannot find header row"
        If Not astrFileLines Is Nothing AndAlso astrFileLines.Length > 0 Then
            Dim ColTitles() As String = astrFileLines(0).Split(","c)
            Dim i As Integer
            For i = 0 To ColTitles.Length - 1
                ' Titles are trimmed and lowercased so headers like " NvIndex" or "NVNAME" still
                ' match, which also lets the "NvName, NvIndex, ..." header written by ToCsvString
                ' be read back.
                ColTitles(i) = ColTitles(i).Trim.ToLower
            Next i

            Dim intNvIndexCol As Integer = Array.IndexOf(ColTitles, "nvname")
            If intNvIndexCol = -1 Then
                strErr = "Cannot find column named 'NvName'"
            Else
                Dim intNvIndexCol2 As Integer = Array.IndexOf(ColTitles, "nvindex")
                If intNvIndexCol2 = -1 Then
                    strErr = "Cannot find column named 'NvIndex'"
                Else
                    Dim intSnvtTypeIndexCol As Integer = Array.IndexOf(ColTitles, "snvttypeindex")
                    If intSnvtTypeIndexCol = -1 Then
                        strErr = "Cannot find column named 'SnvtTypeIndex'"
                    Else
                        ' The highest required column index sets the minimum field count per
                        ' record; e.g. with columns at 0, 1 and 2, a record "a,1" has 2 fields, 2
                        ' <= 2, and fails.
                        Dim intMaxColIndex As Integer = Math.Max(intNvIndexCol, Math.Max(intNvIndexCol2, intSnvtTypeIndexCol))
                        For i = 1 To astrFileLines.Length - 1
                            Dim Params() As String = astrFileLines(i).Split(","c)
                            If Params.Length <= intMaxColIndex Then
                                strErr = "Record #" & i & " has too few data fields."
                                ' Jumping out leaves the NVs from records before the short one in
                                ' ProfileNvs and skips LinkSnvts.
                                GoTo ReportErrors
                            End If
                            ' Fields are split on bare commas with no quote handling, so a name
                            ' containing a comma would shift the following columns.
                            Dim Nv As New VeltaLiaLonNv(Params(intNvIndexCol), Global.Aldenor.Types.SwInteger.Parse(Params(intNvIndexCol2), 0, ""), Global.Aldenor.Types.SwInteger.Parse(Params(intSnvtTypeIndexCol), 0, ""), False)
                            Me.ProfileNvs.Add(Nv)
                        Next i
                        LoadFromCsvFile.AddList(Me.LinkSnvts(), 0)
                    End If
                End If
            End If
        End If
ReportErrors:
        If strErr <> String.Empty Then
            LoadFromCsvFile.AddMessage(strErr, Global.Aldenor.Types.SwMessageType.ErrorType, 0, 0)
        End If
    End Function
    Public Function ToCsvString() As String
        Dim sb As New System.Text.StringBuilder
        ' The fourth column holds the linked SNVT's name only for display; LoadFromCsvFile looks
        ' up just the three named columns and ignores it.
        sb.AppendLine("NvName, NvIndex, SnvtTypeIndex, SnvtName")
        For Each Nv As VeltaLiaLonNv In Me.ProfileNvs
            sb.Append(Nv.NvName & "," & Nv.NvIndex & "," & Nv.SnvtTypeIndex & ",")
            ' An unlinked NV still gets the trailing comma, leaving an empty SnvtName field so
            ' every row has four fields.
            If Not Nv.Snvt Is Nothing Then
                sb.Append(Nv.Snvt.SnvtName)
            End If
            sb.AppendLine()
        Next
        Return sb.ToString()
    End Function
    Public Function GetNvListAsMessageCollection() As Global.Aldenor.Types.SwMessageCollection
        Dim NvName As New Global.Aldenor.Types.SwMessageCollection
        ' The name column is sized to the longest NV name plus 3, e.g. a longest name of 10 chars
        ' gives a 13-char column, so later columns line up on every row.
        Dim intMaxLen As Integer = 0
        For Each Nv As VeltaLiaLonNv In Me.ProfileNvs
            intMaxLen = Math.Max(intMaxLen, Nv.NvName.Length)
        Next
        ' The header's fixed titles are spaced to sit over the index, SNVT type index, SNVT name
        ' and base type columns produced below.
        NvName.AddMessage( _
          Global.Aldenor.Types.SwString.StrPad("Nv Name", intMaxLen + 3, "", False) & _
          "Index  SnvtTypeIndex  SnvtTypeName        Base Type", Global.Aldenor.Types.SwMessageType.InfoType, 0, 0)
        For Each Nv As VeltaLiaLonNv In Me.ProfileNvs
            Dim strRow As String = Global.Aldenor.Types.SwString.StrPad(Nv.NvName, intMaxLen + 3, "", False) & _
              Global.Aldenor.Types.SwString.StrPad(Nv.NvIndex.ToString, 7, "", False) & _
              Global.Aldenor.Types.SwString.StrPadCenter(Nv.SnvtTypeIndex.ToString, 13, " ")
            ' The SNVT name and base type are appended only for linked NVs, so unlinked rows end
            ' after the centred type index.
            If Not Nv.Snvt Is Nothing Then
                strRow &= "  " & Global.Aldenor.Types.SwString.StrPad(Nv.Snvt.SnvtName, 21, "", False) & Nv.Snvt.SnvtDataType.ToString
            End If
            NvName.AddMessage(strRow, Global.Aldenor.Types.SwMessageType.InfoType, 0, 0)
        Next
        Return NvName
    End Function
End Class

Public Class VeltaLiaLonProfileList
    Inherits List(Of VeltaLiaLonProfile)

    ''' <summary>
    ''' An empty manufacturer matches any manufacturer, and the first profile in list order with the
    ''' given name is returned; Nothing if none matches.
    ''' </summary>
    Public Function FindByProfileName(ByVal strProfileName As String, Optional ByVal strProfileManufacturer As String = "") As VeltaLiaLonProfile
        For Each Profile As VeltaLiaLonProfile In Me
            If (strProfileManufacturer = String.Empty OrElse Profile.ProfileManufacturer = strProfileManufacturer) AndAlso Profile.ProfileName = strProfileName Then
                Return Profile
            End If
        Next
        Return Nothing
    End Function
    Public Function LoadProfilesFromDataTable(ByVal dtProfiles As DataTable) As String
        Dim strErr As String = String.Empty
        ' Each row becomes a new profile appended to the list without a duplicate check, and the
        ' returned error text is never set here.
        For Each drProfile As DataRow In dtProfiles.Rows
            Dim Profile As New VeltaLiaLonProfile(drProfile)
            Me.Add(Profile)
        Next
        Return strErr
    End Function
    Public Function LoadNvsFromDataTable(ByVal dtNvs As DataTable) As String
        Dim Profile As VeltaLiaLonProfile = Nothing
        Dim strErr As String = String.Empty
        For Each drNv As DataRow In dtNvs.Rows
            Dim strProfileManufacturer As String = Data.SwDataRow.GetStringValue(drNv, "ProfileManufacturer", "", "")
            Dim strProfileName As String = Data.SwDataRow.GetStringValue(drNv, "ProfileName", "", "")
            'rows are sorted by profile, so only look up the profile when it changes
            If Profile Is Nothing OrElse Profile.ProfileManufacturer <> strProfileManufacturer OrElse Profile.ProfileName <> strProfileName Then
                Profile = FindByProfileName(strProfileName, strProfileManufacturer)
            End If
            If Profile Is Nothing Then
                strErr = "Unable to find Profile '" & strProfileManufacturer & "." & strProfileName & "' to add NV '" & Data.SwDataRow.GetStringValue(drNv, "NvName", "", "") & "'"
                ' Processing stops at the first NV whose profile cannot be found; NVs from earlier
                ' rows remain attached to their profiles.
                Exit For
            End If
            Dim Nv As New VeltaLiaLonNv(drNv)
            ' Records the owning profile on each NV loaded from the database.
            Nv.ParentProfile = Profile
            Profile.ProfileNvs.Add(Nv)
        Next
        Return strErr
    End Function
    Public Function LinkSnvts() As Global.Aldenor.Types.SwMessageCollection
        LinkSnvts = New Global.Aldenor.Types.SwMessageCollection
        ' Collects every profile's link warnings into one collection, in list order.
        For Each Profile As VeltaLiaLonProfile In Me
            LinkSnvts.AddList(Profile.LinkSnvts(), 0)
        Next
    End Function
End Class
End Namespace
