' Holds the process-wide LON database: the SNVT list, SNVT enum values and all device profiles,
' plus a message log of the loading. Initialize swaps in a fresh shared instance, loads the SNVT
' workbook into it, then loads every "*Profiles.xls" workbook from the same resource folder. SNVTs
' must come first, because profile loading links each NV to a SNVT through GlobalDatabase. All
' loading results collect in MessageList, and Initialize reports success only when it holds no
' error messages.
Namespace Node.Devices.Lon.Snvt
Public Class VeltaLiaLonProfileDatabase

#Region " Class Members "
    Public Profiles As New VeltaLiaLonProfileList
    Public Snvts As New VeltaLiaLonSnvtList
    Public SnvtEnumValues As New VeltaLiaLonSnvtEnumValueList
    Public MessageList As New Global.Aldenor.Types.SwMessageCollection
    Public IsLoaded As Boolean
    ''' <summary>
    ''' Starts as an empty instance, so GlobalDatabase returns an object with empty lists even
    ''' before Initialize runs.
    ''' </summary>
    Private Shared mvarGlobalDatabase As New VeltaLiaLonProfileDatabase
#End Region

    Public Function HasErrors() As Boolean
        Return (MessageList.ErrorCount > 0)
    End Function
    Public Shared Function Initialize(ByVal strResourcePath As String) As Boolean
        Dim strErr As String = String.Empty
        Dim dtStartTime As DateTime = Now
        ' The new instance becomes global before anything is loaded, because profile linking reads
        ' GlobalDatabase.Snvts and must see the SNVTs being loaded here.
        mvarGlobalDatabase = New VeltaLiaLonProfileDatabase()
        Dim Messages As Global.Aldenor.Types.SwMessageCollection = mvarGlobalDatabase.MessageList

        strErr = mvarGlobalDatabase.LoadSnvtsFromWorkbook( _
          IO.SwFile.FileSpecWithTrailingSlash(strResourcePath) & "Lon Snvts.xls")
        If strErr <> String.Empty Then
            Messages.AddMessage("Error Loading SNVTs: " & strErr, Global.Aldenor.Types.SwMessageType.ErrorType, 0, 0)
            ' A SNVT failure stops before any profiles are read and leaves IsLoaded False.
            Return False
        End If

        Messages.AddMessage("Loaded " & mvarGlobalDatabase.Snvts.Count.ToString & " Snvts", Global.Aldenor.Types.SwMessageType.InfoType, 0, 0)
        Messages.AddBlankMessage()

        ' Every profile workbook appends to the same Profiles list, so a profile name repeated in
        ' a later file is added again, and FindByProfileName resolves NVs to the first match.
        Dim astrProfileFiles() As String = IO.SwDirectory.DirectoryGetFiles(strResourcePath, "*Profiles.xls")
        If Not astrProfileFiles Is Nothing Then
            For Each strProfileFile As String In astrProfileFiles
                Dim msgProfilesLoaded As Global.Aldenor.Types.SwMessageCollection = mvarGlobalDatabase.LoadProfilesFromWorkbook(strProfileFile)
                Messages.AddMessage("Loading Profiles from " & strProfileFile, Global.Aldenor.Types.SwMessageType.InfoType, 0, 0)
                Messages.AddList(msgProfilesLoaded, 1)
                Messages.AddBlankMessage()
            Next strProfileFile
        End If
        Messages.AddMessage("Loaded " & mvarGlobalDatabase.Profiles.Count.ToString & " Total Profiles", Global.Aldenor.Types.SwMessageType.InfoType, 0, 0)
        Messages.AddMessage("Total Load Time: " & Global.Aldenor.Types.SwTimeSpan.FormatHms(Now - dtStartTime), Global.Aldenor.Types.SwMessageType.InfoType, 0, 0)
        mvarGlobalDatabase.IsLoaded = True
        ' Only error-type messages count, so SNVT link warnings still allow a True result, while a
        ' failed profile workbook makes it False.
        Return mvarGlobalDatabase.MessageList.ErrorCount = 0
    End Function
    Public Shared ReadOnly Property GlobalDatabase() As VeltaLiaLonProfileDatabase
        Get
            Return mvarGlobalDatabase
        End Get
    End Property
    Public Function LoadSnvtsFromWorkbook(ByVal strXlsFileName As String) As String
        Dim strErr As String = String.Empty
        ' The existence check comes before opening the connection so a missing file gives a plain
        ' message instead of a connection error.
        If Not IO.SwFile.FileExists(strXlsFileName) Then
            strErr = "The file does not exist"
            Return strErr
        End If
        Dim dbXlsLonSnvts As New Data.SwDbConnection(strXlsFileName)
        Dim strSql As String
        ' Rows with SnvtTypeIndex 0 (such as blank sheet rows) are excluded, and the SNVTs are
        ' loaded before their elements, which are added to those same SNVT entries.
        strSql = "SELECT * FROM [Snvts$] WHERE SnvtTypeIndex <> 0 ORDER BY SnvtTypeIndex"
        Dim dtSnvts As DataTable = dbXlsLonSnvts.ExecuteDataTable(strSql, "Snvts", strErr)
        If dtSnvts Is Nothing Then Return strErr
        strErr = Snvts.LoadSnvtsFromDataTable(dtSnvts)
        If strErr <> String.Empty Then Return strErr
        'NOTE: You could place a check here to make sure there is only 1 row for NvTypeIndex (not needed)
        strSql = "SELECT * FROM [SnvtElements$] WHERE SnvtTypeIndex <> 0 ORDER BY SnvtTypeIndex, ElementIndex"
        Dim dtSnvtElements As DataTable = dbXlsLonSnvts.ExecuteDataTable(strSql, "SnvtElements", strErr)
        If dtSnvtElements Is Nothing Then Return strErr
        strErr = Snvts.LoadElementsFromDataTable(dtSnvtElements)
        If strErr <> String.Empty Then Return strErr
        ' Enum values go into a separate list keyed by EnumIndex, sorted by index then integer
        ' value.
        strSql = "SELECT * FROM [SnvtEnumValues$] WHERE EnumIndex <> 0 ORDER BY EnumIndex, ValueInteger"
        Dim dtSnvtEnumValues As DataTable = dbXlsLonSnvts.ExecuteDataTable(strSql, "SnvtEnumValues", strErr)
        If dtSnvtEnumValues Is Nothing Then Return strErr
        strErr = Me.SnvtEnumValues.LoadEnumValuesFromDataTable(dtSnvtEnumValues)
        If strErr <> String.Empty Then Return strErr
        Return strErr
    End Function
    Public Function LoadProfilesFromWorkbook(ByVal strXlsFileName As String) As Global.Aldenor.Types.SwMessageCollection
        Dim strErr As String = String.Empty
        LoadProfilesFromWorkbook = New Global.Aldenor.Types.SwMessageCollection
        Dim dbXlsLonProfiles As New Data.SwDbConnection(strXlsFileName)
        Dim strSql As String
        ' Blank rows are skipped by requiring a ProfileName; profiles must be loaded before their
        ' NVs so each NV row can find its parent.
        strSql = "SELECT * FROM [Profiles$] WHERE ProfileName <> '' ORDER BY ProfileManufacturer, ProfileName "
        Dim dtProfiles As DataTable = dbXlsLonProfiles.ExecuteDataTable(strSql, "Profiles", strErr)
        If Not dtProfiles Is Nothing Then
            strErr = Me.Profiles.LoadProfilesFromDataTable(dtProfiles)
            If strErr = String.Empty Then
                strSql = "SELECT * FROM [ProfileNvs$] WHERE ProfileName <> '' AND NvName <> '' ORDER BY ProfileName, NvIndex"

                Dim dtNvs As DataTable = dbXlsLonProfiles.ExecuteDataTable(strSql, "ProfileNvs", strErr)
                If Not dtNvs Is Nothing Then
                    strErr = Me.Profiles.LoadNvsFromDataTable(dtNvs)
                    If strErr = String.Empty Then
                        ' Linking runs over every profile loaded so far, not only this workbook's,
                        ' so warnings for earlier workbooks can appear again here.
                        Dim msgSnvtProblems As Global.Aldenor.Types.SwMessageCollection = Profiles.LinkSnvts()
                        If msgSnvtProblems.Count > 0 Then
                            LoadProfilesFromWorkbook.AddMessage("The following problems were found with the NV Snvt references:", Global.Aldenor.Types.SwMessageType.InfoType, 0, 0)
                            LoadProfilesFromWorkbook.AddList(msgSnvtProblems, 1)
                        End If
                    End If
                End If
            End If
        End If
        ' Any failing step leaves the steps after it unrun and is reported as one error, while
        ' profiles already added stay in the list.
        If strErr <> String.Empty Then
            LoadProfilesFromWorkbook.AddMessage("Unable to Load Profiles from Workbook: " & strErr, Global.Aldenor.Types.SwMessageType.ErrorType, 0, 0)
        End If
    End Function
End Class
End Namespace
