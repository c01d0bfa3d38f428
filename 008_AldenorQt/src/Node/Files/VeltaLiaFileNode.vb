' Represents one file in a project tree as a node whose name, description and file-tracking values
' are held in Dx value objects and persisted through the property definitions below. Renaming is
' validated and carried out on disk inside the Name changing event, and the file list is saved
' through the FileManager once the change succeeds. A few typed properties are mirrored both ways
' with keys in ExtendedProperties, and any property change sets PropertiesChanged. Sync state is
' derived by comparing stored local and server timestamps with the file's current write time, and
' most disk and network work is handed to the FileManager.
Imports Aldenor.IO
Imports Aldenor.Types
Imports Aldenor.Qt.Dx
Imports Aldenor.Qt.Node.Base
Imports Aldenor.Qt.Node.ServerFiles
Imports Aldenor.Qt.Node.Projects
Imports Aldenor.Qt.Server

Namespace Node.Files

Partial Public Class VeltaLiaFileNode
    Inherits VeltaLiaNode

    ''' <summary>
    ''' Keys used in the ExtendedProperties parameter bag; GetFileType reads FileType, and the
    ''' SoftwareFileStatus, WptVersion and IgnoreConflicts keys are kept in step with the typed
    ''' properties of the same purpose.
    ''' </summary>
    Public Class ExtendedPropertyNames
        Public Const FileType As String = "FileType"
        Public Const TimeStampOfFileFromLastScan As String = "TimeStampOfFileFromLastScan"
        Public Const SoftwareFileStatus As String = "SoftwareFileStatus"
        Public Const WptVersion As String = "WptVersion"
        Public Const IgnoreConflits As String = "IgnoreConflicts"
    End Class

    Private mvarSpecificFileType As VeltaLiaDxString
    Private mvarFileFullPath As VeltaLiaDxString

    ''' <summary>
    ''' The handlers connect the two directions of mirroring: a Description or ExtendedProperties
    ''' change re-reads the mirrored values from the bag, while a change to a mirrored typed value
    ''' writes it back into the bag. Both directions set PropertiesChanged.
    ''' </summary>
    Public Sub New()
        ' Name_Changing can cancel the assignment, so a rename reaches Name_Changed only after the
        ' file has been moved on disk.
        AddHandler Name.ValueChanging, AddressOf Name_Changing
        AddHandler Name.ValueChanged, AddressOf Name_Changed
        AddHandler Description.ValueChanged, AddressOf Properties_Changed
        AddHandler ExtendedProperties.ValueChanged, AddressOf Properties_Changed

        AddHandler SoftwareFileStatus.ValueChanged, AddressOf SoftwareFileStatus_Changed
        AddHandler WptVersion.ValueChanged, AddressOf WptVersion_Changed
        AddHandler IgnoreConflicts.ValueChanged, AddressOf IgnoreConflicts_Changed

    End Sub

    ''' <summary>
    ''' Name is appended with no separator added, so the folder path from GetNodeFolderPath must
    ''' already end with one. Without a FileManager the result is the bare file name, which is a
    ''' relative path.
    ''' </summary>
    Public ReadOnly Property FileFullPath As String
        Get
            If mvarFileManager IsNot Nothing Then
                Return mvarFileManager.GetNodeFolderPath(False, True, "") & Name.Value
            Else
                Return Name.Value
            End If
        End Get
    End Property

    ''' <summary>
    ''' Each Dx-backed property below creates its value object on first access, so the getter never
    ''' returns Nothing. The constructor relies on this, because it attaches handlers to
    ''' SoftwareFileStatus, WptVersion and IgnoreConflicts before anything else touches them.
    ''' </summary>
    Private mvarVersionNumber As VeltaLiaDxInteger
    Public ReadOnly Property VersionNumber() As VeltaLiaDxInteger
        Get
            If mvarVersionNumber Is Nothing Then
                mvarVersionNumber = New VeltaLiaDxInteger
            End If
            Return mvarVersionNumber
        End Get
    End Property

    Private mvarFileId As VeltaLiaDxInteger
    Public ReadOnly Property FileId() As VeltaLiaDxInteger
        Get
            If mvarFileId Is Nothing Then
                mvarFileId = New VeltaLiaDxInteger
            End If
            Return mvarFileId
        End Get
    End Property

    Private mvarPropertiesChanged As VeltaLiaDxBoolean
    Public ReadOnly Property PropertiesChanged() As VeltaLiaDxBoolean
        Get
            If mvarPropertiesChanged Is Nothing Then
                mvarPropertiesChanged = New VeltaLiaDxBoolean
            End If
            Return mvarPropertiesChanged
        End Get
    End Property

    ''' <summary>
    ''' Compared with the file's current write time in FileHasChangedSinceLastSync, and with
    ''' LastUploadedLT for NewOrphaned files.
    ''' </summary>
    Private mvarOriginalModifiedLT As VeltaLiaDxDate
    Public ReadOnly Property OriginalModifiedLT() As VeltaLiaDxDate
        Get
            If mvarOriginalModifiedLT Is Nothing Then
                mvarOriginalModifiedLT = New VeltaLiaDxDate
            End If
            Return mvarOriginalModifiedLT
        End Get
    End Property

    Private mvarLastUploadedLT As VeltaLiaDxDate
    Public ReadOnly Property LastUploadedLT() As VeltaLiaDxDate
        Get
            If mvarLastUploadedLT Is Nothing Then
                mvarLastUploadedLT = New VeltaLiaDxDate
            End If
            Return mvarLastUploadedLT
        End Get
    End Property

    Private mvarLastDownloadedLT As VeltaLiaDxDate
    Public ReadOnly Property LastDownloadedLT() As VeltaLiaDxDate
        Get
            If mvarLastDownloadedLT Is Nothing Then
                mvarLastDownloadedLT = New VeltaLiaDxDate
            End If
            Return mvarLastDownloadedLT
        End Get
    End Property

    ''' <summary>
    ''' ServerFileChanged compares LocalFileST with ServerFileST; a difference of one second or
    ''' more, after rounding, means the server copy has moved on.
    ''' </summary>
    Private mvarLocalFileST As VeltaLiaDxDate
    Public ReadOnly Property LocalFileST() As VeltaLiaDxDate
        Get
            If mvarLocalFileST Is Nothing Then
                mvarLocalFileST = New VeltaLiaDxDate
            End If
            Return mvarLocalFileST
        End Get
    End Property

    Private mvarServerFileST As VeltaLiaDxDate
    Public ReadOnly Property ServerFileST() As VeltaLiaDxDate
        Get
            If mvarServerFileST Is Nothing Then
                mvarServerFileST = New VeltaLiaDxDate
            End If
            Return mvarServerFileST
        End Get
    End Property

    ''' <summary>
    ''' GetFilePropertyChangeStatus pairs LocalPropertiesST with ServerPropertiesST in the same way
    ''' to detect server-side property changes.
    ''' </summary>
    Private mvarLocalPropertiesST As VeltaLiaDxDate
    Public ReadOnly Property LocalPropertiesST() As VeltaLiaDxDate
        Get
            If mvarLocalPropertiesST Is Nothing Then
                mvarLocalPropertiesST = New VeltaLiaDxDate
            End If
            Return mvarLocalPropertiesST
        End Get
    End Property

    Private mvarServerPropertiesST As VeltaLiaDxDate
    Public ReadOnly Property ServerPropertiesST() As VeltaLiaDxDate
        Get
            If mvarServerPropertiesST Is Nothing Then
                mvarServerPropertiesST = New VeltaLiaDxDate
            End If
            Return mvarServerPropertiesST
        End Get
    End Property

    Private mvarIsVersioned As VeltaLiaDxBoolean
    Public ReadOnly Property IsVersioned() As VeltaLiaDxBoolean
        Get
            If mvarIsVersioned Is Nothing Then
                mvarIsVersioned = New VeltaLiaDxBoolean
            End If
            Return mvarIsVersioned
        End Get
    End Property

    ''' <summary>
    ''' Selects the branch in the sync and size/date methods; a Shadowed file is answered from the
    ''' stored Shadow values instead of from disk.
    ''' </summary>
    Private mvarFileStatus As VeltaLiaDxEnum(Of VeltaLiaFileStatus)
    Public ReadOnly Property FileStatus() As VeltaLiaDxEnum(Of VeltaLiaFileStatus)
        Get
            If mvarFileStatus Is Nothing Then
                mvarFileStatus = New VeltaLiaDxEnum(Of VeltaLiaFileStatus)
            End If
            Return mvarFileStatus
        End Get
    End Property

    ''' <summary>
    ''' Callers must set this before using PopulateAutoGenerateTab, GetPropertyTabPages, Duplicate,
    ''' Delete, EnsureLatestVersion, GetFileSynchStatus or SaveAutoGeneratedProperties, since those
    ''' dereference it without a check.
    ''' </summary>
    Private mvarFileManager As VeltaLiaFileManager
    Public Property FileManager() As VeltaLiaFileManager
        Get
            Return mvarFileManager
        End Get
        Set(ByVal value As VeltaLiaFileManager)
            mvarFileManager = value
        End Set
    End Property

    Private mvarExtendedProperties As VeltaLiaDxParameters
    Public ReadOnly Property ExtendedProperties() As VeltaLiaDxParameters
        Get
            If mvarExtendedProperties Is Nothing Then
                mvarExtendedProperties = New VeltaLiaDxParameters
            End If
            Return mvarExtendedProperties
        End Get
    End Property

    Private mvarShadowModifiedDate As VeltaLiaDxDate
    Public ReadOnly Property ShadowModifiedDate() As VeltaLiaDxDate
        Get
            If mvarShadowModifiedDate Is Nothing Then
                mvarShadowModifiedDate = New VeltaLiaDxDate
            End If
            Return mvarShadowModifiedDate
        End Get
    End Property

    Private mvarShadowFileSize As VeltaLiaDxInteger
    Public ReadOnly Property ShadowFileSize() As VeltaLiaDxInteger
        Get
            If mvarShadowFileSize Is Nothing Then
                mvarShadowFileSize = New VeltaLiaDxInteger
            End If
            Return mvarShadowFileSize
        End Get
    End Property

    ''' <summary>
    ''' Its definition below gives Unknown as the default value.
    ''' </summary>
    Private mvarServerFileChangeStatus As VeltaLiaDxEnum(Of VeltaLiaServerFileChangeStatus)
    Public ReadOnly Property ServerFileChangeStatus() As VeltaLiaDxEnum(Of VeltaLiaServerFileChangeStatus)
        Get
            If mvarServerFileChangeStatus Is Nothing Then
                mvarServerFileChangeStatus = New VeltaLiaDxEnum(Of VeltaLiaServerFileChangeStatus)
            End If
            Return mvarServerFileChangeStatus
        End Get
    End Property

    Private mvarSoftwareFileStatus As VeltaLiaDxFileSoftwareFileStatus
    Public ReadOnly Property SoftwareFileStatus() As VeltaLiaDxFileSoftwareFileStatus
        Get
            If mvarSoftwareFileStatus Is Nothing Then
                mvarSoftwareFileStatus = New VeltaLiaDxFileSoftwareFileStatus
            End If
            Return mvarSoftwareFileStatus
        End Get
    End Property

    Private mvarWptVersion As VeltaLiaDxString
    Public ReadOnly Property WptVersion() As VeltaLiaDxString
        Get
            If mvarWptVersion Is Nothing Then
                mvarWptVersion = New VeltaLiaDxString
            End If
            Return mvarWptVersion
        End Get
    End Property


    Private mvarIgnoreConflicts As VeltaLiaDxBoolean
    Public ReadOnly Property IgnoreConflicts() As VeltaLiaDxBoolean
        Get
            If mvarIgnoreConflicts Is Nothing Then
                mvarIgnoreConflicts = New VeltaLiaDxBoolean
            End If
            Return mvarIgnoreConflicts
        End Get
    End Property

#Region "Node Property Definition"

    ''' <summary>
    ''' Shared by every instance of this type, so the list is built only once, on the first access
    ''' from any node.
    ''' </summary>
    Private Shared mvarNodePropertyDefinitions As VeltaLiaNodePropertyDefinitionList

    Public Overrides ReadOnly Property NodePropertyDefinitions() As VeltaLiaNodePropertyDefinitionList
        Get
            If mvarNodePropertyDefinitions Is Nothing Then
                mvarNodePropertyDefinitions = New VeltaLiaNodePropertyDefinitionList()
                InitializePropertyDefinitions(mvarNodePropertyDefinitions)
            End If
            Return mvarNodePropertyDefinitions
        End Get
    End Property

    ''' <summary>
    ''' The base definitions are added first, so the Name and Description entries adjusted at the
    ''' end of this method already exist.
    ''' </summary>
    Public Overrides Sub InitializePropertyDefinitions(ByVal listDefinitions As VeltaLiaNodePropertyDefinitionList)
        MyBase.InitializePropertyDefinitions(listDefinitions)

        Dim def As VeltaLiaNodePropertyDefinition

        ' FileId, SoftwareFileStatus, WptVersion and IgnoreConflicts use no flags. The last three
        ' are still kept in the saved data through ExtendedProperties, which carries the InXml
        ' flag.
        listDefinitions.AddPropertyDefinition("FileId", "", VeltaLiaNodePropertyFlags.None, "", "", "")
        listDefinitions.AddPropertyDefinition("VersionNumber", "", VeltaLiaNodePropertyFlags.InXml + VeltaLiaNodePropertyFlags.Readonly + VeltaLiaNodePropertyFlags.Scannable, "", "", "")
        listDefinitions.AddPropertyDefinition("IsVersioned", "Retain Multiple Versions of File", VeltaLiaNodePropertyFlags.InXml, "", "", "")

        listDefinitions.AddPropertyDefinition("SoftwareFileStatus", "Is Device Software Application File", VeltaLiaNodePropertyFlags.None, "", "", "")
        listDefinitions.AddPropertyDefinition("WptVersion", "WorkPlace Tech Version", VeltaLiaNodePropertyFlags.None, "", "", "")
        listDefinitions.AddPropertyDefinition("IgnoreConflicts", "", VeltaLiaNodePropertyFlags.None, "", "", "")

        listDefinitions.AddPropertyDefinition("ExtendedProperties", "", VeltaLiaNodePropertyFlags.InXml, "", "", "")

        ' Each PreviousNames entry registers an alternate property name for the definition just
        ' added; def is reused to hold each returned definition.
        def = listDefinitions.AddPropertyDefinition("OriginalModifiedLT", "Original Modified Local Date", VeltaLiaNodePropertyFlags.InXml, "", "", "")
        def.PreviousNames.Add("OriginalModifiedLocalDate")
        def = listDefinitions.AddPropertyDefinition("LastUploadedLT", "Last Uploaded Local Date", VeltaLiaNodePropertyFlags.InXml, "", "", "")
        def.PreviousNames.Add("LastUploadedLocalDate")
        def = listDefinitions.AddPropertyDefinition("LastDownloadedLT", "Last Downloaded Local Date", VeltaLiaNodePropertyFlags.InXml, "", "", "")
        def.PreviousNames.Add("LastDownloadedLocalDate")
        def = listDefinitions.AddPropertyDefinition("ServerFileST", "", VeltaLiaNodePropertyFlags.InXml, "", "", "")
        def.PreviousNames.Add("CurrentServerDate")
        def = listDefinitions.AddPropertyDefinition("LocalFileST", "", VeltaLiaNodePropertyFlags.InXml, "", "", "")
        def.PreviousNames.Add("LastDownloadedServerDate")
        listDefinitions.AddPropertyDefinition("LocalPropertiesST", "", VeltaLiaNodePropertyFlags.InXml, "", "", "")
        listDefinitions.AddPropertyDefinition("ServerPropertiesST", "", VeltaLiaNodePropertyFlags.InXml, "", "", "")
        listDefinitions.AddPropertyDefinition("PropertiesChanged", "", VeltaLiaNodePropertyFlags.InXml, "", "", "")
        listDefinitions.AddPropertyDefinition("ShadowModifiedDate", "", VeltaLiaNodePropertyFlags.InXml, "", "", "")
        listDefinitions.AddPropertyDefinition("ShadowFileSize", "", VeltaLiaNodePropertyFlags.InXml, "", "", "")
        def = listDefinitions.AddPropertyDefinition("ServerFileChangeStatus", "", VeltaLiaNodePropertyFlags.InXml, "", "", "")
        def.DefaultValue = New VeltaLiaDxEnum(Of VeltaLiaServerFileChangeStatus)(VeltaLiaServerFileChangeStatus.Unknown)
        def = listDefinitions.AddPropertyDefinition("FileStatus", "File Status", VeltaLiaNodePropertyFlags.InXml, "", "", "")

        ' Adjusts definitions inherited from the base list, so the label and the XML handling of
        ' Description change only in this type's shared list.
        listDefinitions.FindByPropertyName("Name").PropertyLabel = "File Name"

        listDefinitions.FindByPropertyName("Description").LoadFromXml = True
        listDefinitions.FindByPropertyName("Description").SaveToXml = True

    End Sub

#End Region

#Region "Property Tabs"

    ''' <summary>
    ''' Details holds editable and user-facing values, and System holds sync bookkeeping.
    ''' SoftwareFileStatus is shown only for device nodes, and WptVersion only for files whose
    ''' extension matches "vsd" ignoring case, e.g. "Plan.VSD".
    ''' </summary>
    Public Overrides Sub PopulateAutoGenerateTab(ByVal tabAutoGenerate As Aldenor.Qt.UI.PropertyTabs.VeltaLiaPropertyTabPageAutoGenerated)
        tabAutoGenerate.AddProperty(NodeProperties("Name"), "Details")
        tabAutoGenerate.AddProperty(NodeProperties("Description"), "Details")

        If FileManager.QtNode.IsDeviceNode Then
            tabAutoGenerate.AddProperty(NodeProperties("SoftwareFileStatus"), "Details")
        End If

        If (SwFile.FileSpecFileExt(Name.Value).ToLower = "vsd") Then
            tabAutoGenerate.AddProperty(NodeProperties("WptVersion"), "Details")
        End If

        tabAutoGenerate.AddProperty(NodeProperties("IsVersioned"), "Details")
        tabAutoGenerate.AddProperty(NodeProperties("IgnoreConflicts"), "Details")
        tabAutoGenerate.AddProperty(NodeProperties("VersionNumber"), "Details")

        tabAutoGenerate.AddProperty(NodeProperties("FileId"), "System")
        tabAutoGenerate.AddProperty(NodeProperties("FileStatus"), "System")
        tabAutoGenerate.AddProperty(NodeProperties("OriginalModifiedLT"), "System")
        tabAutoGenerate.AddProperty(NodeProperties("LastUploadedLT"), "System")
        tabAutoGenerate.AddProperty(NodeProperties("LastDownloadedLT"), "System")
        tabAutoGenerate.AddProperty(NodeProperties("LocalFileST"), "System")
        tabAutoGenerate.AddProperty(NodeProperties("ServerFileST"), "System")
        tabAutoGenerate.AddProperty(NodeProperties("LocalPropertiesST"), "System")
        tabAutoGenerate.AddProperty(NodeProperties("ServerPropertiesST"), "System")
        tabAutoGenerate.AddProperty(NodeProperties("PropertiesChanged"), "System")
        tabAutoGenerate.AddProperty(NodeProperties("ShadowModifiedDate"), "System")
        tabAutoGenerate.AddProperty(NodeProperties("ShadowFileSize"), "System")
        tabAutoGenerate.AddProperty(NodeProperties("ServerFileChangeStatus"), "System")
        tabAutoGenerate.AddProperty(NodeProperties("ExtendedProperties"), "System")

    End Sub

    Public Overrides Function GetPropertyTabPages(ByVal mgr As UI.PropertyTabs.VeltaLiaPropertyTabManager) As UI.PropertyTabs.VeltaLiaPropertyTabPageList
        Dim lst As UI.PropertyTabs.VeltaLiaPropertyTabPageList = MyBase.GetPropertyTabPages(mgr)

        ' The Then branch is left empty on purpose, so the Previous Versions tab is added only
        ' when the network is available and the project is not LocalOnly.
        If Not VeltaLiaGlobals.Current.NetworkAvailable OrElse FileManager.QtNode.ParentProject.ProjectLocale _
                = VeltaLiaProjectLocale.LocalOnly Then

        Else
            ' The key is the type's full name plus ".PreviousVersions", which lets the tab
            ' manager's cache reuse one page for every file node.
            lst.AddUctTabPage(Me.GetType().FullName & ".PreviousVersions", mgr.TabPageCache, "Previous Versions", GetType(UI.Node.Files.VeltaLiaTabPageUctFileVersions), -1)
        End If

        Return lst
    End Function

#End Region

    Private mvarTag As Object
    ''' <summary>
    ''' Opaque slot for the caller; nothing in this type reads it.
    ''' </summary>
    Public Property Tag() As Object
        Get
            Return mvarTag
        End Get
        Set(ByVal value As Object)
            mvarTag = value
        End Set
    End Property

    Public Overrides Function ToString() As String
        Return Me.Name.Value
    End Function

    ''' <summary>
    ''' Precedence: an explicit FileType in ExtendedProperties, then special file names, then the
    ''' extension table, then the device software flag, then the optional system image list, and
    ''' finally a generic label. For example, "report.PDF" with no image list falls through to "PDF
    ''' File".
    ''' </summary>
    Public Function GetFileType(Optional ByVal fsil As Aldenor.IO.FileSystemImageList = Nothing) As String
        Dim strType As String
        Dim strFileExt As String
        Dim strFile As String

        strType = ExtendedProperties.GetParameterString(ExtendedPropertyNames.FileType, "")
        If (strType <> String.Empty) Then Return strType

        strFile = SwFile.FileSpecFileName(Name.Value).ToLower

        ' These comparisons use the lowercased file name only, so "Config.XML" in any folder is
        ' reported as a station backup before the extension table is checked.
        If (strFile = "config.xml" OrElse strFile = "config.sns" OrElse strFile = "config.db") Then
            Return "Niagara Station Backup"
        ElseIf (strFile = "sigback.zip") Then
            Return "SIGNAL Backup"
        End If

        strFileExt = SwFile.FileSpecFileExt(FileFullPath)
        Select Case strFileExt.ToLower
            Case "ds2" : Return "Designer Suite Project"
            Case "xls" : Return "Excel Workbook"
            Case "vsd" : Return "Visio Drawing"
            Case "doc" : Return "Word Document"
            Case "txt" : Return "Text File"
            Case "mdb" : Return "Access Database"
            Case "wtp" : Return "WorkPlace Tech Project"
            Case "kst" : Return "Concerto Suite Estimate"
            Case "mz2" : Return "Microzone Application"
            Case "pem" : Return "PEM Application"
            Case "xml" : Return "Xml File"
            Case "blk" : Return "NW8000 Block Database"
            Case "hex", "sts" : Return "WorkPlace Tech Compiler File"
            Case "001" : Return "Micronet Application"
            Case "prometheus" : Return "Prometheus System"
            Case Else
                ' This branch checks for a missing FileManager, unlike the tab methods.
                If FileManager IsNot Nothing AndAlso FileManager.QtNode.IsDeviceNode Then
                    If SoftwareFileStatus.Value = VeltaLiaFileSoftwareFileStatus.IsCurrentSoftwareFile Then
                        Return "Device Software File"
                    End If
                End If

                If fsil IsNot Nothing Then
                    strType = fsil.GetTheFileTypeName(strFileExt)
                    If strType <> "" Then Return strType

                End If

                Return strFileExt.ToUpper & " File"
        End Select

    End Function

    ''' <summary>
    ''' Name_Changing runs synchronously during the assignment and reads both flags. For a Shadowed
    ''' file every validation and disk step is skipped, so only the stored name changes; otherwise
    ''' the file is moved on disk without first fetching the latest version.
    ''' </summary>
    Public Sub RenameFile(ByVal strNewFileName As String)
        mvarIgnoreRename = (Me.FileStatus.Value = VeltaLiaFileStatus.Shadowed)

        mvarIgnoreLatest = True
        Name.Value = strNewFileName
        mvarIgnoreLatest = False

        mvarIgnoreRename = False
    End Sub

    ''' <summary>
    ''' Set only for the duration of RenameFile's assignment; a direct edit of Name runs the full
    ''' checks, including the download.
    ''' </summary>
    Private mvarIgnoreRename As Boolean = False
    Private mvarIgnoreLatest As Boolean = False
    ''' <summary>
    ''' Runs the checks in order and stops at the first failure: a FileManager exists, the new name
    ''' is not empty, it has only allowed characters, it is free on disk, the latest version
    ''' downloads, and the file is not in use. Then the file is moved. Any message cancels the
    ''' change and is returned to the caller through e.
    ''' </summary>
    Private Sub Name_Changing(ByVal sender As Object, ByVal e As VeltaLiaDxBase.VeltaLiaDxBaseEventArgs)
        Dim errmsg As String = String.Empty
        Dim strFilePath As String

        Dim strNewNameDX As VeltaLiaDxPrimative(Of String)
        Dim strOldNameDX As VeltaLiaDxString

        strOldNameDX = e.Original
        ' An empty original name means the node is receiving its first name, e.g. while loading,
        ' so there is no file on disk to validate or move yet.
        If strOldNameDX.Value = String.Empty Then Exit Sub
        If mvarIgnoreRename Then Exit Sub

        If FileManager Is Nothing Then
            errmsg = "The filemanager has not been set."

        Else
            strNewNameDX = e.NewValue

            If strNewNameDX.Value = String.Empty Then
                errmsg = "The name is empty"
            Else
                Dim illegalChars As String() = Nothing
                'If the file is an Excel file with brackets then exclude brackets from illegal characters
                If SwFile.FileSpecIsFileExt(strNewNameDX.Value, "xls") Then
                    Dim excelIllegalChars As String() = {"[", "]"}
                    illegalChars = excelIllegalChars
                End If

                If Not SwFile.FileSpecIsSafeFileName(strNewNameDX.Value, illegalChars) Then
                    errmsg = "The file name cannot container any of the following illegal characters: " & SwFile.IllegalCharacters
                    If illegalChars IsNot Nothing Then
                        For Each character As String In illegalChars
                            errmsg &= " " & character
                        Next
                    End If
                Else
                    strFilePath = FileManager.GetNodeFolderPath(False, True, "") & strNewNameDX.Value

                    ' The comparison ignores case so that a case-only rename such as "a.txt" to
                    ' "A.txt" is allowed, even though the target path already resolves to the same
                    ' existing file.
                    If strOldNameDX.Value.ToLower.Equals(strNewNameDX.Value.ToLower) = False AndAlso SwFile.FileExists(strFilePath) Then
                        errmsg = "The file name is already in use."

                    Else
                        If Not mvarIgnoreLatest Then
                            ' Brings the local copy up to date before it is moved, without
                            ' overwriting and without a progress callback; the transaction is
                            ' still logged.
                            EnsureLatestVersion(errmsg, False, Nothing, True)

                            If errmsg <> String.Empty Then
                                errmsg = "Unable to download file: " & errmsg
                            End If
                        End If

                        If errmsg = String.Empty Then
                            If Not SwFile.FileIsInUse(FileFullPath) Then
                                Dim dtmOriginalWrite As Date = SwFile.FileGetLastWriteTime(FileFullPath)
                                Dim blnWasReadOnly As Boolean = SwFile.FileIsReadOnly(FileFullPath)
                                ' The read-only flag is cleared so that the move is allowed. The
                                ' write time is set to now, so for a Normal file
                                ' FileHasChangedSinceLastSync will then see a write time that
                                ' differs from OriginalModifiedLT.
                                SwFile.FileSetReadOnly(FileFullPath, False)
                                SwFile.FileSetLastWriteTime(FileFullPath, Date.Now)

                                ' FileMove reports failure as message text, and an empty string is
                                ' treated as success.
                                errmsg = SwFile.FileMove(FileFullPath, strFilePath)

                                If errmsg <> String.Empty Then
                                    errmsg = "Error trying to rename the file: " & errmsg
                                    ' On failure, the original write time and read-only flag are
                                    ' put back so the untouched file keeps its old sync state.
                                    SwFile.FileSetLastWriteTime(FileFullPath, dtmOriginalWrite)
                                    SwFile.FileSetReadOnly(FileFullPath, blnWasReadOnly)
                                Else

                                End If
                            Else
                                errmsg = "The file is in use by another program. Please close the file before renaming."
                            End If
                        End If
                    End If
                End If
            End If
        End If

        If errmsg <> String.Empty Then
            e.ErrorMessage = errmsg
            e.Cancel = True
        End If
    End Sub

    ''' <summary>
    ''' Persists the file list once a real rename has completed; the first assignment of a name is
    ''' skipped for the same reason as in Name_Changing.
    ''' </summary>
    Private Sub Name_Changed(ByVal sender As Object, ByVal e As VeltaLiaDxBase.VeltaLiaDxBaseEventArgs)
        Dim strOldNameDX As VeltaLiaDxPrimative(Of String) = e.Original
        If strOldNameDX.Value = String.Empty Then Exit Sub

        If FileManager IsNot Nothing Then
            FileManager.SaveFiles()
        End If
    End Sub

    Private Sub Properties_Changed(ByVal sender As Object, ByVal e As Aldenor.Qt.Dx.VeltaLiaDxBase.VeltaLiaDxBaseEventArgs)
        PropertiesChanged.Value = True
        ' A missing or unparsable value becomes Unknown, and a missing IgnoreConflicts key becomes
        ' False.
        SoftwareFileStatus.Value = SwEnum.Parse(Of VeltaLiaFileSoftwareFileStatus)(ExtendedProperties.GetParameterString(ExtendedPropertyNames.SoftwareFileStatus, ""), VeltaLiaFileSoftwareFileStatus.Unknown)
        WptVersion.Value = ExtendedProperties.GetParameterString(ExtendedPropertyNames.WptVersion, "")
        IgnoreConflicts.Value = ExtendedProperties.GetParameterBoolean(ExtendedPropertyNames.IgnoreConflits, False)
    End Sub

    ''' <summary>
    ''' The enum is stored by its ToString text so that SwEnum.Parse in Properties_Changed can read
    ''' it back.
    ''' </summary>
    Private Sub SoftwareFileStatus_Changed(ByVal sender As Object, ByVal e As VeltaLiaDxBase.VeltaLiaDxBaseEventArgs)
        ExtendedProperties.SetParameterValue(ExtendedPropertyNames.SoftwareFileStatus, SoftwareFileStatus.Value.ToString)
        PropertiesChanged.Value = True
    End Sub

    Private Sub WptVersion_Changed(ByVal sender As Object, ByVal e As VeltaLiaDxBase.VeltaLiaDxBaseEventArgs)
        ExtendedProperties.SetParameterValue(ExtendedPropertyNames.WptVersion, WptVersion.Value.ToString)
        PropertiesChanged.Value = True
    End Sub
    Private Sub IgnoreConflicts_Changed(ByVal sender As Object, ByVal e As VeltaLiaDxBase.VeltaLiaDxBaseEventArgs)
        ExtendedProperties.SetParameterValue(ExtendedPropertyNames.IgnoreConflits, IgnoreConflicts.Value.ToString)
        PropertiesChanged.Value = True
    End Sub

    ''' <summary>
    ''' Returns Date.MinValue when a non-shadowed file is absent from disk, and that value then
    ''' takes part in the date comparisons of FileHasChangedSinceLastSync.
    ''' </summary>
    Public Function GetFileLastModifiedDate() As DateTime
        If Me.FileStatus.Value = VeltaLiaFileStatus.Shadowed Then
            Return Me.ShadowModifiedDate.Value
        Else
            If SwFile.FileExists(Me.FileFullPath) Then
                Return SwFile.FileGetLastWriteTime(FileFullPath)
            Else
                Return Date.MinValue
            End If
        End If
    End Function
    Public Function GetFileSize() As Int64
        If Me.FileStatus.Value = VeltaLiaFileStatus.Shadowed Then
            Return Me.ShadowFileSize.Value
        Else
            If SwFile.FileExists(Me.FileFullPath) Then
                Return SwFile.FileSize(Me.FileFullPath)
            Else
                ' Nothing converted to Int64 is 0, so a missing non-shadowed file reports a size
                ' of zero.
                Return Nothing
            End If
        End If
    End Function

    Public Function GetFileName() As String
        Return SwFile.FileSpecFileName(Me.FileFullPath)
    End Function

    ''' <summary>
    ''' Joins the owning node's QTNID and FileId with a backslash: a QTNID reading 42 and a FileId
    ''' rendering as 7 give "42\7". Without a FileManager the key is only the FileId text.
    ''' </summary>
    Public Function GetFileKey() As String
        Dim strKey As String = String.Empty

        If FileManager IsNot Nothing Then
            strKey &= FileManager.QtNode.QTNID.Value & "\"
        End If

        strKey &= Me.FileId.ToString

        Return strKey
    End Function

    Public Function GetVersionHistory(Optional ByRef strError As String = "") As VeltaLiaFileVersionList
        Dim lstHistory As New VeltaLiaFileVersionList
        Dim dtrNetwork As VeltaLiaNetworkDataTransfer = VeltaLiaGlobals.Current.GetDataTransfer

        ' The empty list created above is replaced by the network result; each entry is then
        ' pointed back at this node so that a version can reach its file.
        lstHistory = dtrNetwork.GetFileVersionHistory(FileId.Value, strError)

        For Each currentItem As VeltaLiaFileVersionNode In lstHistory
            currentItem.ParentFile = Me
        Next

        Return lstHistory
    End Function

    Public Function Duplicate(ByVal callback As SwFile.FileSaveCallback) As String
        Return FileManager.DuplicateFile(Me, callback)
    End Function
    Public Function Delete() As String
        Return FileManager.DeleteFile(Me, True)
    End Function

    Public Function EnsureLatestVersion(Optional ByRef strError As String = "", Optional ByVal boolOverwrite As Boolean = False, Optional ByVal callback As SwFile.FileSaveCallback = Nothing, Optional boolLogTransaction As Boolean = True) As Boolean
        Return FileManager.EnsureFileLatestVersion(Me, strError, boolOverwrite, callback, boolLogTransaction)
    End Function

    ''' <summary>
    ''' Any status not listed falls out of the Select, and the function then returns the Boolean
    ''' default, False.
    ''' </summary>
    Public Function FileHasChangedSinceLastSync() As Boolean
        Select Case Me.FileStatus.Value
            Case VeltaLiaFileStatus.DeletedFile
                Return True

            Case VeltaLiaFileStatus.Normal
                Dim dtmFile As Date
                Dim dtmNode As Date

                ' Both sides are converted to UTC so that the stored and the current write times
                ' are compared on the same basis.
                dtmFile = Me.OriginalModifiedLT.Value.ToUniversalTime
                dtmNode = Me.GetFileLastModifiedDate.ToUniversalTime

                Dim blnEqual As Boolean = SwDate.IsEffectivelyEqual(dtmNode, dtmFile)
                If VeltaLiaGlobals.Current.LocalDriveIsFat32 AndAlso Not blnEqual Then          'If the drive is FAT32 then it is possible that the only difference between these dates is the day light savings hour.
                    Dim span As TimeSpan = dtmFile.Subtract(dtmNode)
                    ' On FAT32 the offset must be within two seconds of one hour. Stored 10:00:00
                    ' and disk 11:00:01 give 3601 s, and |3601 - 3600| = 1, so the file is treated
                    ' as unchanged. A 30-minute gap gives 1800 s, and |1800 - 3600| = 1800, so it
                    ' counts as changed.
                    If Math.Abs((Math.Abs(span.TotalSeconds) - 3600)) <= 2 Then             '2 is a fudge factor
                        Return False
                    Else
                        Return True
                    End If
                Else
                    Return Not blnEqual
                End If

            Case VeltaLiaFileStatus.Shadowed
                Return False

            Case VeltaLiaFileStatus.NewOrphaned
                If FileManager.IsLocalOnlyFile(Me) Then
                    Return False
                Else
                    ' For a NewOrphaned file known to the server, it counts as changed when its
                    ' original modified time no longer matches the time of its last upload.
                    Return Not SwDate.IsEffectivelyEqual(Me.OriginalModifiedLT.Value, Me.LastUploadedLT.Value)
                End If
        End Select
    End Function

    ''' <summary>
    ''' The checks are taken in order, and the first match wins. Shadowed, then local-only (a
    ''' deleted local-only file is UpToDate, otherwise NewFile), then a server change, which is a
    ''' conflict if the local copy also changed unless IgnoreConflicts downgrades it to NeedsUpload,
    ''' and NeedsDownload otherwise. A local change alone is NeedsUpload; with neither change the
    ''' file is UpToDate.
    ''' </summary>
    Public Function GetFileSynchStatus() As VeltaLiaDxEnum(Of VeltaLiaFileSyncStatus)

        If Me.FileStatus.Value = VeltaLiaFileStatus.Shadowed Then
            Return New VeltaLiaDxEnum(Of VeltaLiaFileSyncStatus)(VeltaLiaFileSyncStatus.Shadowed)
        ElseIf FileManager.IsLocalOnlyFile(Me) Then
            If Me.FileStatus.Value = VeltaLiaFileStatus.DeletedFile Then
                Return New VeltaLiaDxEnum(Of VeltaLiaFileSyncStatus)(VeltaLiaFileSyncStatus.UpToDate)
            Else
                Return New VeltaLiaDxEnum(Of VeltaLiaFileSyncStatus)(VeltaLiaFileSyncStatus.NewFile)
            End If
        ElseIf ServerFileChanged() Then
            If FileHasChangedSinceLastSync() Then
                If Not Me.IgnoreConflicts.Value Then
                    Return New VeltaLiaDxEnum(Of VeltaLiaFileSyncStatus)(VeltaLiaFileSyncStatus.NeedsUploadConflict)
                Else
                    Return New VeltaLiaDxEnum(Of VeltaLiaFileSyncStatus)(VeltaLiaFileSyncStatus.NeedsUpload)
                End If
            Else
                Return New VeltaLiaDxEnum(Of VeltaLiaFileSyncStatus)(VeltaLiaFileSyncStatus.NeedsDownload)
            End If
        ElseIf FileHasChangedSinceLastSync() Then
            Return New VeltaLiaDxEnum(Of VeltaLiaFileSyncStatus)(VeltaLiaFileSyncStatus.NeedsUpload)
        Else
            Return New VeltaLiaDxEnum(Of VeltaLiaFileSyncStatus)(VeltaLiaFileSyncStatus.UpToDate)
        End If
    End Function

    Private Function ServerFileChanged() As Boolean
        ' Rounding to the nearest second ignores sub-second differences between the two stored
        ' times.
        Return Not SwDate.CompareRoundedToNearestSecond(LocalFileST.Value, ServerFileST.Value) = 0
    End Function

    ''' <summary>
    ''' The two flags give a two-by-two table: server timestamps differ and local edits exist gives
    ''' Conflict; differ only gives NeedsDownload; local edits only gives NeedsUpload; neither gives
    ''' UpToDate.
    ''' </summary>
    Public Function GetFilePropertyChangeStatus() As VeltaLiaFilePropertyChangeStatus
        If SwDate.CompareRoundedToNearestSecond(LocalPropertiesST.Value, ServerPropertiesST.Value) <> 0 Then
            If PropertiesChanged.Value Then
                Return VeltaLiaFilePropertyChangeStatus.Conflict
            Else
                Return VeltaLiaFilePropertyChangeStatus.NeedsDownload
            End If
        Else
            If PropertiesChanged.Value Then
                Return VeltaLiaFilePropertyChangeStatus.NeedsUpload
            Else
                Return VeltaLiaFilePropertyChangeStatus.UpToDate
            End If
        End If

    End Function

    ''' <summary>
    ''' Saves the whole file list through the FileManager rather than this node alone, and returns
    ''' its error text, which is empty on success.
    ''' </summary>
    Public Overrides Function SaveAutoGeneratedProperties() As String
        Dim strError As String = String.Empty

        strError = FileManager.SaveFiles

        Return strError
    End Function

End Class

End Namespace
