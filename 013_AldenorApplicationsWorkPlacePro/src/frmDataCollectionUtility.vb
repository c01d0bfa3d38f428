' Runs a data-collection configuration: it builds a tree of station logs and containers from a
' station backup XML, lets the user pick a local database, a collection source, retention options
' and an e-mail report, and then copies log data into local tables. The settings and tree are
' saved to and loaded from a .wpc XML file, which is validated against WpcFile.xsd on load. A
' StationTree object wraps the tv tree view and holds the lists of nodes left unresolved by a
' synchronization. The File, Data, Log, Container and Synch menu handlers all read the same shared
' form state: DbConnection, the CollectFrom radio buttons and IsDirty. Initialize must run before
' anything else because it creates the StationTree. IsDirty records unsaved edits, and
' PromptToSaveWpcIfDirty checks it before New, Open, Exit and Closing.
Imports Aldenor.Types
Imports Aldenor.Data
Imports Aldenor.Xml
Imports system.xml
Imports system.reflection
Imports system.diagnostics.debug
Imports Aldenor.Windows.Forms
Imports Aldenor.IO

''' <summary>
''' Implements IStationTreeForm through its IsDirty property; StationTree receives a back reference
''' to this form in Initialize.
''' </summary>
Public Class frmDataCollectionUtility
    Inherits System.Windows.Forms.Form
    Implements IStationTreeForm

#Region "Global Variables"
    ''' <summary>
    ''' Stays Nothing until Initialize creates it; IsSynching, the synch menus and the save code
    ''' dereference StationTree, so any of them would fail if called before Initialize.
    ''' </summary>
    Private mvarStationTree As StationTree
    Private mvarWpcFileName As String
    Private mvarNiagaraFileName As String
    Private mvarDbConnection As SwDbConnection
    ''' <summary>
    ''' Built from the string array passed to Initialize; PopulateStationListbox lists only the
    ''' entries whose Url is non-empty.
    ''' </summary>
    Private mvarStationAddressList() As StationAddressInfo
    Private mvarStatusForm As frmDataCollectionStatus

    ''' <summary>
    ''' Retention mode written to the .wpc options element; ResetUtility and LoadWpcFile both fall
    ''' back to "FOREVER".
    ''' </summary>
    Private mvarRetainFor As String
    ''' <summary>
    ''' Default is 7 both after ResetUtility and when the retainndays attribute is missing from a
    ''' loaded file.
    ''' </summary>
    Private mvarRetainNDays As Double
    ''' <summary>
    ''' Default is 100 both after ResetUtility and when the retainnrecords attribute is missing from
    ''' a loaded file.
    ''' </summary>
    Private mvarRetainNRecords As Integer
    Private mvarCommandLogsToArchive As Boolean
    Private mvarArchiveDatabaseName As String
    Private mvarLowercaseXmlTags As Boolean = False

    ''' <summary>
    ''' Set by almost every control change handler; cleared only after a successful save, a reset, a
    ''' successful tree load, or at the end of Initialize.
    ''' </summary>
    Private mvarIsDirty As Boolean
    Private mvarIsSelectingLogs As Boolean
    Private mvarIsCollectingData As Boolean
    Private mvarLookedForLocalTables As Boolean
    ''' <summary>
    ''' Alias edit state: txtAlias_Enter sets the flag and records the starting text, and
    ''' txtAlias_Validating uses both to decide whether an alias change must be applied.
    ''' </summary>
    Private mvarIsEditingAlias As Boolean
    Private mvarAliasTextBefore As String
    Private mvarAliasTextDuringEdit As String
    ''' <summary>
    ''' Holds the backup document only while CollectData runs in XML mode; it is set back to Nothing
    ''' when collection finishes.
    ''' </summary>
    Private mvarNiagaraXmlDocument As XmlDocument

    Private mvarEmailWebServiceUrl As String
    ''' <summary>
    ''' Default mail host, kept whenever Initialize passes an empty SmtpServer, because the property
    ''' setter ignores empty values.
    ''' </summary>
    Private mvarSmtpServer As String = "smtp.mailhost.example"
    Private mvarClaptonAccountNumber As Integer
    Private mvarClaptonMachineCode As String

#End Region

#Region "Windows Form Designer generated code"
    Public Sub New()
        MyBase.New()

        InitializeComponent()

    End Sub

#End Region

#Region "Properties"

    Public Property StationTree As StationTree
        Get
            Return mvarStationTree
        End Get
        Set(ByVal Value As StationTree)
            mvarStationTree = Value
        End Set
    End Property

    ''' <summary>
    ''' True as soon as the tree view has any node; File &gt; Synch uses it to stay disabled until a
    ''' tree has been loaded.
    ''' </summary>
    Public ReadOnly Property TreeExists As Boolean
        Get
            Return (tv.Nodes.Count > 0)
        End Get
    End Property
    Public Property WpcFileName As String
        Get
            Return mvarWpcFileName
        End Get
        Set(ByVal Value As String)
            mvarWpcFileName = Value
        End Set
    End Property
    Public Property NiagaraFileName As String
        Get
            ' In Visual Basic a Nothing string compares equal to "", so an unset field also
            ' returns the "config.xml" default used to seed the open dialogs.
            If mvarNiagaraFileName = "" Then
                Return "config.xml"
            End If
            Return mvarNiagaraFileName
        End Get
        Set(ByVal Value As String)
            mvarNiagaraFileName = Value
        End Set
    End Property

    Public Property IsDirty As Boolean Implements IStationTreeForm.IsDirty
        Get
            Return mvarIsDirty
        End Get
        Set(ByVal Value As Boolean)
            mvarIsDirty = Value
        End Set
    End Property

    Public Property IsSelectingLogs As Boolean
        Get
            Return mvarIsSelectingLogs
        End Get
        Set(ByVal Value As Boolean)
            mvarIsSelectingLogs = Value
        End Set
    End Property

    Public Property IsCollectingData As Boolean
        Get
            Return mvarIsCollectingData
        End Get
        Set(ByVal Value As Boolean)
            mvarIsCollectingData = Value
            ' Setting this also enables or disables the menus and panels, so assigning True locks
            ' the form for the length of a collection run.
            DisableDuringCollection(Value)
        End Set
    End Property

    Public Function IsSynching() As Boolean
        ' Delegates to StationTree, so it needs Initialize to have run; menus use it to show or
        ' hide synchronization commands.
        Return StationTree.IsSynching()
    End Function

    Public Property IsEditingAlias As Boolean
        Get
            Return mvarIsEditingAlias
        End Get
        Set(ByVal Value As Boolean)
            mvarIsEditingAlias = Value
        End Set
    End Property

    Public Property AliasTextBefore As String
        Get
            Return mvarAliasTextBefore
        End Get
        Set(ByVal Value As String)
            mvarAliasTextBefore = Value
        End Set
    End Property

    Public Property AliasTextDuringEdit As String
        Get
            Return mvarAliasTextDuringEdit
        End Get
        Set(ByVal Value As String)
            mvarAliasTextDuringEdit = Value
        End Set
    End Property

    Public Property DbConnection As SwDbConnection
        Get
            Return mvarDbConnection
        End Get
        Set(ByVal Value As SwDbConnection)
            mvarDbConnection = Value
            ' Only a non-null connection gets the SQL syntax flags; assigning Nothing, as
            ' ResetUtility does, simply clears the connection.
            If Not value Is Nothing Then
                mvarDbConnection.SqlSyntaxFlags = (SqlSyntaxFlags.IncludeSqlNumericFormat Or _
                                                    SqlSyntaxFlags.IncludeNames)
            End If

        End Set

    End Property

    Public Property StationAddressList As StationAddressInfo()
        Get
            Return mvarStationAddressList
        End Get
        Set(ByVal Value As StationAddressInfo())
            mvarStationAddressList = Value
        End Set
    End Property

    Public Property LookedForLocalTables As Boolean
        Get
            Return mvarLookedForLocalTables
        End Get
        Set(ByVal Value As Boolean)
            mvarLookedForLocalTables = Value
        End Set
    End Property

    Public Property RetainFor As String
        Get
            Return mvarRetainFor
        End Get
        Set(ByVal Value As String)
            mvarRetainFor = Value
        End Set
    End Property
    Public Property RetainNDays As Double
        Get
            Return mvarRetainNDays
        End Get
        Set(ByVal Value As Double)
            mvarRetainNDays = Value
        End Set
    End Property
    Public Property RetainNRecords As Integer
        Get
            Return mvarRetainNRecords
        End Get
        Set(ByVal Value As Integer)
            mvarRetainNRecords = Value
        End Set
    End Property
    Public Property CommandLogsToArchive As Boolean
        Get
            Return mvarCommandLogsToArchive
        End Get
        Set(ByVal Value As Boolean)
            mvarCommandLogsToArchive = Value
        End Set
    End Property
    Public Property ArchiveDatabaseName As String
        Get
            ' Empty or unset names (Nothing compares equal to String.Empty in VB) read back as
            ' "ARCHIVE", so save, table-name display and UpdateNotificationTables always get a
            ' name.
            If mvarArchiveDatabaseName = String.Empty Then
                Return "ARCHIVE"
            Else
                Return mvarArchiveDatabaseName
            End If
        End Get
        Set(ByVal Value As String)
            mvarArchiveDatabaseName = Value
        End Set
    End Property
    Public Property LowercaseXmlTags As Boolean
        Get
            Return mvarLowercaseXmlTags
        End Get
        Set(ByVal Value As Boolean)
            mvarLowercaseXmlTags = Value
        End Set
    End Property

    Public Property StatusForm As frmDataCollectionStatus
        Get
            Return mvarStatusForm
        End Get
        Set(ByVal Value As frmDataCollectionStatus)
            mvarStatusForm = Value
        End Set
    End Property

    Public Property NiagaraXmlDocument As XmlDocument
        Get
            Return mvarNiagaraXmlDocument
        End Get
        Set(ByVal Value As XmlDocument)
            mvarNiagaraXmlDocument = Value
        End Set
    End Property

    Public Property EmailWebServiceUrl As String
        Get
            Return mvarEmailWebServiceUrl
        End Get
        Set(ByVal Value As String)
            mvarEmailWebServiceUrl = Value
        End Set
    End Property

    Public Property SmtpServer As String
        Get
            Return mvarSmtpServer
        End Get
        Set(ByVal value As String)
            ' Empty strings are ignored rather than stored, so the default host survives an empty
            ' value from Initialize.
            If value <> String.Empty Then
                mvarSmtpServer = value
            End If
        End Set
    End Property

    Public Property ClaptonAccountNumber As Integer
        Get
            Return mvarClaptonAccountNumber
        End Get
        Set(ByVal Value As Integer)
            mvarClaptonAccountNumber = Value
        End Set
    End Property

    Public Property ClaptonMachineCode As String
        Get
            Return mvarClaptonMachineCode
        End Get
        Set(ByVal Value As String)
            mvarClaptonMachineCode = Value
        End Set
    End Property

#End Region

#Region "Initialization"

    ''' <summary>
    ''' Intentionally empty; all setup happens in Initialize, which the caller invokes after
    ''' construction.
    ''' </summary>
    Private Sub frmDataCollectionUtility_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
    End Sub

    Private Sub frmDataCollectionUtility_Closing(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles MyBase.Closing
        ' Closing is cancelled when the user picks Cancel, or picks Yes but the save is cancelled
        ' or fails.
        If PromptToSaveWpcIfDirty() Then e.Cancel = True

    End Sub

#End Region

#Region "Tree"

    ''' <summary>
    ''' Prepares the form and optionally opens a .wpc file and runs collection unattended. Returns
    ''' the load error text, or Nothing when no file name was given. With boolAutoRun, load errors
    ''' are not shown and the method goes on to the collection attempt; otherwise an error is shown
    ''' and the method returns at once.
    ''' </summary>
    Public Function Initialize(ByVal strStationAddressList() As String, ByVal strWpcFileName As String, _
                            ByVal boolAutoRun As Boolean, ByVal strEmailWebServiceUrl As String, _
                            ByVal strSmtpServer As String, ByVal intClaptonAccountNumber As Integer, _
                            ByVal strClaptonMachineCode As String, ByVal strApplicationTitle As String) As String

        Dim strError As String

        ' The global title is read later by the open/save dialog titles, filters and error boxes.
        gOemEdition.ApplicationTitle = strApplicationTitle
        Me.Text = strApplicationTitle & " - Data Collection Utility"
        Me.EmailWebServiceUrl = strEmailWebServiceUrl
        Me.SmtpServer = strSmtpServer
        Me.ClaptonAccountNumber = intClaptonAccountNumber
        Me.ClaptonMachineCode = strClaptonMachineCode

        ' The tree wrapper needs both the tv control and a back reference to this form before
        ' ConfigureTree is called.
        mvarStationTree = New StationTree(tv)
        mvarStationTree.Form = Me
        mvarStationTree.ConfigureTree()
        panNodeProperties.BackColor = Me.BackColor
        panOther.BackColor = Me.BackColor
        ' The list box must be filled before OpenWpcFile runs, because LoadWpcFile selects the
        ' saved station by matching its URL against the list box items.
        StationAddressList = StationAddressInfo.FromStringArray(strStationAddressList)
        PopulateStationListbox()
        If strWpcFileName <> "" Then
            strError = OpenWpcFile(strWpcFileName)
            ' On an interactive start a load error stops initialization here, so IsDirty is left
            ' as loading set it; in auto-run mode the error is only returned at the end.
            If strError <> "" AndAlso Not boolAutoRun Then
                MessageBox.Show(strError, "Unable to Load File", _
                                MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                Return strError
            End If
        End If

        ' Loading fills text boxes and radio buttons whose change handlers set IsDirty, so the
        ' flag is reset once loading is done.
        IsDirty = False
        If boolAutoRun Then
            ' Runs the Data menu popup logic to work out the Enabled state: collection needs both
            ' a tree and a database. Calling the click handler with sender Nothing makes
            ' CollectData run in auto mode, which disposes the status window afterwards.
            mnuData_Popup(Nothing, Nothing)
            If mnuDataCollectData.Enabled Then
                mnuDataCollectData_Click(Nothing, Nothing)
            End If
        End If
        Return strError
    End Function

    ''' <summary>
    ''' Rebuilds the list box from StationAddressList; a Nothing list leaves it empty, and entries
    ''' with a blank Url are skipped.
    ''' </summary>
    Private Sub PopulateStationListbox()
        lbxStation.Items.Clear()
        If (StationAddressList Is Nothing) Then Return
        For Each addressInfo As StationAddressInfo In StationAddressList
            If addressInfo.Url <> "" Then lbxStation.Items.Add(addressInfo)
        Next
    End Sub

    ''' <summary>
    ''' Returns the form to a blank configuration. IsDirty is cleared last because the earlier steps
    ''' change controls whose handlers set it.
    ''' </summary>
    Private Sub ResetUtility()
        ResetTree()
        SetIsSelectingLogs(False)
        DbConnection = Nothing
        txtLocalDatabase.Text = ""

        ' Setting Checked raises CheckedChanged only when the value actually changes, so
        ' EnableCollectFromControls is also called directly a few lines below.
        optCollectFromStation.Checked = True
        lbxStation.SelectedIndex = -1
        txtNiagaraXmlFileName.Text = ""
        EnableCollectFromControls()

        txtEmailTo.Text = ""
        txtEmailFrom.Text = ""
        txtEmailSubject.Text = ""

        RetainFor = "FOREVER"
        RetainNDays = 7
        RetainNRecords = 100
        ArchiveDatabaseName = "ARCHIVE"
        LowercaseXmlTags = False

        ' The synch collections are cleared before ShowHideSynchMenu, so IsSynching reports no
        ' pending work and the Synch menu is hidden.
        StationTree.SyncNodesAdded = Nothing
        StationTree.SyncNodesNotFound = Nothing
        ShowHideSynchMenu()

        ClearNodeProperties()

        IsDirty = False
    End Sub

    Private Sub ResetTree()
        tv.Nodes.Clear()
    End Sub

#End Region

#Region "File Menu"

    ''' <summary>
    ''' Called from the IsCollectingData setter; with True it disables every menu and panel, and
    ''' with False it re-enables them all.
    ''' </summary>
    Private Sub DisableDuringCollection(ByVal boolDisable As Boolean)
        mnuFile.Enabled = Not boolDisable
        mnuData.Enabled = Not boolDisable
        mnuLog.Enabled = Not boolDisable
        mnuContainer.Enabled = Not boolDisable
        mnuSynch.Enabled = Not boolDisable
        panTree.Enabled = Not boolDisable
        panNodeProperties.Enabled = Not boolDisable
        panOther.Enabled = Not boolDisable
    End Sub

    ''' <summary>
    ''' Maps the two radio buttons to "STATION" or "XML", and returns "STATION" if neither is
    ''' checked. The value is saved as the collectfrom attribute and read by CollectData and the Log
    ''' menu.
    ''' </summary>
    Public Property CollectFrom As String
        Get
            If optCollectFromStation.Checked Then
                Return "STATION"
            ElseIf optCollectFromNiagaraXml.Checked Then
                Return "XML"
            Else
                Return "STATION"
            End If
        End Get
        Set(ByVal Value As String)
            ' Matching ignores case, and any other value, including the "" default LoadWpcFile
            ' uses for a missing attribute, selects the station source; Value must not be Nothing
            ' because ToUpper is called on it.
            Select Case value.ToUpper
                Case "STATION" : optCollectFromStation.Checked = True
                Case "XML" : optCollectFromNiagaraXml.Checked = True
                Case Else : optCollectFromStation.Checked = True
            End Select
        End Set
    End Property

    ''' <summary>
    ''' Enables only the inputs of the chosen source; if neither button is checked the controls keep
    ''' their current state.
    ''' </summary>
    Private Sub EnableCollectFromControls()
        If optCollectFromStation.Checked Then
            lbxStation.Enabled = True
            txtNiagaraXmlFileName.Enabled = False
            btnNiagaraXmlBrowse.Enabled = False
        ElseIf optCollectFromNiagaraXml.Checked Then
            lbxStation.Enabled = False
            txtNiagaraXmlFileName.Enabled = True
            btnNiagaraXmlBrowse.Enabled = True
        End If

    End Sub

    Private Sub optCollectFromStation_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles optCollectFromStation.CheckedChanged
        EnableCollectFromControls()
        IsDirty = True
    End Sub

    Private Sub optCollectFromNiagaraXml_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles optCollectFromNiagaraXml.CheckedChanged
        EnableCollectFromControls()
        IsDirty = True
    End Sub

    Private Sub lbxStation_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lbxStation.SelectedIndexChanged
        IsDirty = True
    End Sub

    Private Sub txtNiagaraXmlFileName_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtNiagaraXmlFileName.TextChanged
        IsDirty = True
    End Sub

    ''' <summary>
    ''' Starts the dialog at the current file name; the text box changes, and the form is marked
    ''' dirty, only when the user confirms.
    ''' </summary>
    Private Sub btnNiagaraXmlBrowse_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnNiagaraXmlBrowse.Click
        Dim dlg As New OpenFileDialog
        dlg.FileName = txtNiagaraXmlFileName.Text
        dlg.Filter = "Niagara Xml Backup File (*.xml)|*.xml"

        If dlg.ShowDialog = DialogResult.OK Then
            txtNiagaraXmlFileName.Text = dlg.FileName
            IsDirty = True
        End If

        dlg.Dispose()
    End Sub

    ''' <summary>
    ''' Writes the .wpc file by hand as XML text, using the element and attribute names that
    ''' LoadWpcFile reads back. Returns an error message only when the file cannot be created; on
    ''' success the return value is left unset, which VB callers see as Nothing and compare equal to
    ''' "".
    ''' </summary>
    Public Function SaveWpcFile(ByVal strWpcFileName As String) As String
        Dim writer As System.IO.TextWriter
        Try
            ' CreateText overwrites an existing file of the same name.
            writer = System.IO.File.CreateText(strWpcFileName)
        Catch e As Exception
            Return "Unable to save to '" & strWpcFileName & ": " & e.Message
        End Try

        Try
            ' The namespace declared here names the same WpcFile.xsd schema that LoadWpcFile
            ' validates against, so the names below must stay in step with that schema.
            writer.WriteLine("<?xml version=""1.0""?>")
            writer.WriteLine("<wputilities version=""2.0"" xmlns=""WpcFile.xsd"" >")
            writer.WriteLine("    <moduledata module=""datacollection"" version=""2.0"">")

            If Not DbConnection Is Nothing Then
                ' The localdatabase element is written only when a connection is set; on load its
                ' absence leaves DbConnection unchanged.
                writer.WriteLine("        " & DbConnection.SaveToXmlString("localdatabase"))
            End If

            writer.Write("        <station ")
            ' collectfrom and filename are always written; url is added only when a station is
            ' selected in the list box.
            SwXml.EmitAttribute(writer, "collectfrom", CollectFrom, False)
            If Not (lbxStation.SelectedItem Is Nothing) Then
                SwXml.EmitAttribute(writer, "url", SwString.StrXml(CType(lbxStation.SelectedItem, StationAddressInfo).Url), False)
            End If
            SwXml.EmitAttribute(writer, "filename", txtNiagaraXmlFileName.Text, False)
            writer.WriteLine(" />")

            ' These attribute names and types match the GetAttribute* calls in LoadWpcFile, which
            ' supply the defaults when an attribute is missing.
            writer.Write("        <options ")
            SwXml.EmitAttribute(writer, "retainfor", RetainFor, False)
            SwXml.EmitAttributeDouble(writer, "retainndays", RetainNDays)
            SwXml.EmitAttributeInteger(writer, "retainnrecords", RetainNRecords)
            SwXml.EmitAttributeBoolean(writer, "commandlogs", CommandLogsToArchive)
            SwXml.EmitAttribute(writer, "archivedatabasename", ArchiveDatabaseName, False)
            SwXml.EmitAttributeBoolean(writer, "lowercasexmltags", LowercaseXmlTags)
            writer.WriteLine(" />")

            writer.Write("        <emailreport ")
            SwXml.EmitAttribute(writer, "to", txtEmailTo.Text, False)
            SwXml.EmitAttribute(writer, "from", txtEmailFrom.Text, False)
            SwXml.EmitAttribute(writer, "subject", SwString.StrXml(txtEmailSubject.Text), False)
            writer.WriteLine(" />")

            ' Only the first root node is passed to SaveToWpuXml, and nothing is written when the
            ' tree is empty, so the nodes element is optional on load.
            If tv.Nodes.Count > 0 Then
                writer.WriteLine("        <nodes>")
                Dim snode As StationNode = CType(mvarStationTree.TreeView.Nodes(0), StationNode)
                snode.SaveToWpuXml(writer, 3)
                writer.WriteLine("        </nodes>")
            End If
            writer.WriteLine("    </moduledata>")
            writer.WriteLine("</wputilities>")
        Finally
            ' The writer is closed even when a write throws; the exception still reaches the
            ' caller and IsDirty stays set.
            writer.Close()
        End Try

        ' Reached only when every write succeeded.
        IsDirty = False

    End Function

    ''' <summary>
    ''' Reads a .wpc file into the controls and the tree. Schema validation failure returns at once.
    ''' Later problems (database load error, unknown station URL, tree error) are recorded in
    ''' strError while loading continues, and a later problem replaces an earlier message.
    ''' </summary>
    Public Function LoadWpcFile(ByVal strWpcFileName As String) As String

        ' WriteLine here resolves to Debug.WriteLine through the Imports, so these timing traces
        ' appear only in debug output.
        WriteLine(Now() & vbTab & "LoadWpcFile: Start")

        Dim xmlLoader As New SwXmlReader
        Dim strError As String
        Dim xmlDoc As XmlDocument = xmlLoader.LoadAndValidate(strWpcFileName, "WpcFile.xsd", Assembly.GetCallingAssembly, strError)
        If Not strError = "" Then
            Return "Unable to load '" & strWpcFileName & "': " & strError
        End If

        WriteLine(Now() & vbTab & "LoadWpcFile: Xml Load complete; getting tree")

        ' Every later section is looked up as a child of moduledata; a missing section is simply
        ' skipped.
        Dim xmlElementModuleData As XmlElement = SwXml.FindChildElementByName(xmlDoc.DocumentElement, "moduledata", False)

        Dim xmlElementLocalDatabase As XmlElement = SwXml.FindChildElementByName(xmlElementModuleData, "localdatabase", False)
        If Not xmlElementLocalDatabase Is Nothing Then
            ' A failed connection load leaves its message in strError; txtLocalDatabase is filled
            ' only when a connection comes back.
            DbConnection = SwDbConnection.LoadXml(xmlElementLocalDatabase, strError)
            If Not DbConnection Is Nothing Then
                txtLocalDatabase.Text = DbConnection.ToString
            End If
        End If

        Dim stationFound As Boolean
        Dim xmlElementStation As XmlElement = SwXml.FindChildElementByName(xmlElementModuleData, "station", False)

        If Not xmlElementStation Is Nothing Then
            CollectFrom = SwXml.GetAttributeValue(xmlElementStation, "collectfrom", "")
            ' The saved URL is lowercased and compared with each list box entry's lowercased Url,
            ' so matching ignores case; for example a saved value in capitals still selects an
            ' entry stored in lower case.
            Dim strStationUrl As String = SwXml.GetAttributeValue(xmlElementStation, "url", "").ToLower
            If strStationUrl <> "" Then
                Dim i As Integer
                For i = 0 To lbxStation.Items.Count - 1
                    If CType(lbxStation.Items(i), StationAddressInfo).Url.ToLower = strStationUrl Then
                        lbxStation.SelectedIndex = i
                        stationFound = True
                        Exit For
                    End If
                Next
                If Not stationFound Then
                    ' An unknown URL leaves no station selected and reports the problem, but the
                    ' rest of the file still loads.
                    strError = "The specified station address '" & strStationUrl & " is not in the Address List.  Please Update the Station Address List."
                    lbxStation.SelectedIndex = -1
                End If
            End If
            txtNiagaraXmlFileName.Text = SwXml.GetAttributeValue(xmlElementStation, "filename", "")
        End If
        ' Called after CollectFrom is set, so the station list and file name controls match the
        ' loaded source even when no station element was present.
        EnableCollectFromControls()

        Dim xmlElementOptions As XmlElement = SwXml.FindChildElementByName(xmlElementModuleData, "options", False)
        If Not xmlElementOptions Is Nothing Then
            ' The fallback values are the same defaults ResetUtility assigns, so an options
            ' element with attributes missing behaves like a new configuration.
            RetainFor = SwXml.GetAttributeValue(xmlElementOptions, "retainfor", "FOREVER")
            RetainNDays = SwXml.GetAttributeDouble(xmlElementOptions, "retainndays", 7)
            RetainNRecords = SwXml.GetAttributeInteger(xmlElementOptions, "retainnrecords", 100)
            CommandLogsToArchive = SwXml.GetAttributeBoolean(xmlElementOptions, "commandlogs", False)
            ArchiveDatabaseName = SwXml.GetAttributeString(xmlElementOptions, "archivedatabasename", "ARCHIVE")
            LowercaseXmlTags = SwXml.GetAttributeBoolean(xmlElementOptions, "lowercasexmltags", False)
        End If

        Dim xmlElementEmailReport As XmlElement = SwXml.FindChildElementByName(xmlElementModuleData, "emailreport", False)
        If Not xmlElementEmailReport Is Nothing Then
            txtEmailTo.Text = SwXml.GetAttributeValue(xmlElementEmailReport, "to", "")
            txtEmailFrom.Text = SwXml.GetAttributeValue(xmlElementEmailReport, "from", "")
            txtEmailSubject.Text = SwXml.GetAttributeValue(xmlElementEmailReport, "subject", "")
        End If

        WriteLine(Now() & vbTab & "LoadWpcFile: tree gotten; building tree control")

        Dim xmlElementNodes As XmlElement = SwXml.FindChildElementByName(xmlElementModuleData, "nodes", False)
        If Not xmlElementNodes Is Nothing Then
            ' Checkboxes are on only while LoadTreeFromWpuXml builds the tree and are switched off
            ' afterwards; SetIsSelectingLogs turns them on again for log selection.
            tv.CheckBoxes = True
            Cursor = Cursors.WaitCursor
            Dim strTreeError As String = mvarStationTree.LoadTreeFromWpuXml(xmlElementNodes)
            Cursor = Cursors.Default
            ' A tree error replaces any earlier message, so only one error is returned.
            If strTreeError <> "" Then strError = strTreeError
            If strTreeError = "" Then
                WriteLine(Now() & vbTab & "LoadWpcFile: starting UpdateTreeAfterLoad()")
                mvarStationTree.UpdateTreeAfterLoad()
                ' IsDirty is cleared only after a clean tree load; after a tree error the dirty
                ' state set by the control changes above remains.
                IsDirty = False
            End If
            tv.CheckBoxes = False
        End If

        WriteLine(Now() & vbTab & "LoadWpcFile: Done")

        Return strError
    End Function

#End Region

#Region "File Menu"

    ''' <summary>
    ''' Runs alias validation with no sender and no event args, so a pending alias edit is applied
    ''' before any menu opens; with e Nothing a cancel inside that validation cannot stop the popup.
    ''' </summary>
    Private Sub OnAnyMenuPopup()
        txtAlias_Validating(Nothing, Nothing)
    End Sub

    Private Sub mnuFile_Popup(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnuFile.Popup
        OnAnyMenuPopup()
        ' Synchronizing needs an existing tree and is blocked while earlier differences are still
        ' unresolved.
        mnuFileSynchNiagara.Enabled = Not (IsSynching() OrElse Not TreeExists)
    End Sub
    Private Sub mnuFileNew_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuFileNew.Click
        If PromptToSaveWpcIfDirty() Then Return
        ResetUtility()
    End Sub

    ''' <summary>
    ''' Loads the file and, when both a database and a tree exist, checks the database for existing
    ''' tables; the boolean result is not used here. WpcFileName is updated only after a successful
    ''' load, to the value produced by SwFile.FileSpecFileName.
    ''' </summary>
    Private Function OpenWpcFile(ByVal strWpcFileName As String) As String
        Dim strError As String = LoadWpcFile(strWpcFileName)

        If strError <> "" Then Return strError

        If Not (DbConnection Is Nothing) AndAlso _
            tv.Nodes.Count > 0 Then
            Dim boolFound As Boolean = DetermineExistingTables(Me, False)
        End If
        WpcFileName = SwFile.FileSpecFileName(strWpcFileName)

        Return strError
    End Function

    Private Sub mnuFileOpenWpc_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuFileOpenWpc.Click
        Dim strError As String
        Dim dlg As New OpenFileDialog

        If PromptToSaveWpcIfDirty() Then Return
        ' The form is reset before the dialog opens, so cancelling the dialog leaves a blank
        ' configuration.
        ResetUtility()
        dlg.FileName = WpcFileName
        dlg.Title = "Open " & gOemEdition.ApplicationTitle & " File"
        dlg.Filter = gOemEdition.ApplicationTitle & " File (*.wpc)|*.wpc"
        If dlg.ShowDialog = System.Windows.Forms.DialogResult.OK Then
            strError = OpenWpcFile(dlg.FileName)
        End If
        ' strError stays Nothing when the dialog is cancelled, and Nothing <> "" is False in VB,
        ' so no message is shown.
        If strError <> "" Then MessageBox.Show(strError, "Unable to Load File", _
           MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
    End Sub

    ''' <summary>
    ''' Returns True when the caller should abort: the user chose Cancel, or chose Yes but the save
    ''' was cancelled or failed. Returns False when nothing is dirty or the user chose No.
    ''' </summary>
    Private Function PromptToSaveWpcIfDirty() As Boolean
        If Not IsDirty Then Return False
        Select Case MessageBox.Show("Do you want to save your changes?", "Save Changes?", _
                                    MessageBoxButtons.YesNoCancel, MessageBoxIcon.Question)
            Case DialogResult.Yes
                ' The save handler reports cancellation back only through this args type; a real
                ' menu click passes plain EventArgs, which has no such flag.
                Dim e As New FileSaveWpcEventArgs()
                mnuFileSaveWpc_Click(Me, e)
                Return e.WasCancelled
            Case DialogResult.No : Return False
            Case DialogResult.Cancel : Return True
        End Select
        Return False
    End Function

    ''' <summary>
    ''' Carries the WasCancelled result out of mnuFileSaveWpc_Click when PromptToSaveWpcIfDirty
    ''' calls it directly.
    ''' </summary>
    Private Class FileSaveWpcEventArgs
        Inherits EventArgs
        Public WasCancelled As Boolean
    End Class

    ''' <summary>
    ''' Before saving, unresolved synchronization results must be settled: added nodes first, then
    ''' missing ones. Yes runs the matching include/keep-all handler, No runs the remove-all
    ''' handler, and Cancel stops the save and marks WasCancelled.
    ''' </summary>
    Private Sub mnuFileSaveWpc_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuFileSaveWpc.Click
        Dim strError As String
        Dim wpcDialog As New SaveFileDialog

        If IsSynching() Then
            Dim intCountAdded As Integer = StationTree.SyncNodesAddedCount
            If intCountAdded > 0 Then
                ' The wording adapts to the count through the SwString helpers, so one message
                ' serves both a single node and several.
                Dim strQuestion As String = "There " & SwString.StrIsAre(intCountAdded) & " still " & intCountAdded.ToString & " node" & _
                        SwString.StrPlural(intCountAdded) & " that " & SwString.StrWasWere(intCountAdded) & _
                        " added from the updated station that " & SwString.StrHasHave(intCountAdded) & _
                        " not been resolved. Do you want to include " & SwString.StrItThem(intCountAdded) & _
                        " in the tree?  If you select NO, " & SwString.StrItThey(intCountAdded) & " will be removed."
                Select Case MessageBox.Show(strQuestion, "Resolve Synchronization Differences", _
                        MessageBoxButtons.YesNoCancel, MessageBoxIcon.Exclamation)
                    Case DialogResult.Yes
                        ' Passing sender Nothing makes these handlers skip their own confirmation
                        ' box, since the user has just answered this question.
                        mnuSynchAddedIncludeAll_Click(Nothing, Nothing)
                    Case DialogResult.No
                        mnuSynchAddedRemoveAll_Click(Nothing, Nothing)
                    Case DialogResult.Cancel
                        If e.GetType Is GetType(FileSaveWpcEventArgs) Then CType(e, FileSaveWpcEventArgs).WasCancelled = True
                        Return
                End Select
            End If

            ' Checked only after the added-node question has been answered without Cancel.
            Dim intCountMissing As Integer = StationTree.SyncNodesNotFoundCount
            If intCountMissing > 0 Then
                Dim strQuestion As String = "There " & SwString.StrIsAre(intCountMissing) & " still " & intCountMissing.ToString & " existing node" & _
                        SwString.StrPlural(intCountMissing) & " that " & SwString.StrWasWere(intCountMissing) & _
                        " not found in the updated station that " & SwString.StrHasHave(intCountMissing) & _
                        " not been resolved. Do you want to keep " & SwString.StrItThem(intCountMissing) & _
                        " in the tree?  If you select NO, " & SwString.StrItThey(intCountMissing) & " will be removed."
                Select Case MessageBox.Show(strQuestion, "Resolve Synchronization Differences", _
                        MessageBoxButtons.YesNoCancel, MessageBoxIcon.Exclamation)
                    Case DialogResult.Yes
                        mnuSynchMissingKeepAll_Click(Nothing, Nothing)
                    Case DialogResult.No
                        mnuSynchMissingRemoveAll_Click(Nothing, Nothing)
                    Case DialogResult.Cancel
                        If e.GetType Is GetType(FileSaveWpcEventArgs) Then CType(e, FileSaveWpcEventArgs).WasCancelled = True
                        Return
                End Select
            End If
        End If

        wpcDialog.Filter = gOemEdition.ApplicationTitle & " File (*.wpc)|*.wpc"
        wpcDialog.Title = "Save " & gOemEdition.ApplicationTitle & " File"
        ' The dialog starts from the last file name used, so a repeat save can just be confirmed.
        wpcDialog.FileName = WpcFileName

        If wpcDialog.ShowDialog = System.Windows.Forms.DialogResult.OK Then
            strError = SaveWpcFile(wpcDialog.FileName)
            ' On a write error WpcFileName keeps its old value and control jumps to the error
            ' report below.
            If strError <> "" Then GoTo NotSaved
            WpcFileName = wpcDialog.FileName
        Else
            ' A cancelled save dialog counts as a cancellation for PromptToSaveWpcIfDirty, so New,
            ' Open, Exit or Close are abandoned.
            If e.GetType Is GetType(FileSaveWpcEventArgs) Then
                CType(e, FileSaveWpcEventArgs).WasCancelled = True
            End If
        End If

NotSaved:
        ' A failed save is shown and also reported as cancelled, so a pending close or reset does
        ' not discard the unsaved changes.
        If strError <> "" Then
            MessageBox.Show(strError, "Unable to Save File", _
                        MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            If e.GetType Is GetType(FileSaveWpcEventArgs) Then
                CType(e, FileSaveWpcEventArgs).WasCancelled = True
            End If
        End If
    End Sub

    ''' <summary>
    ''' Builds the tree from a station backup XML. The save prompt appears only when a tree already
    ''' exists. After a successful load the tree is post-processed, checked against the database
    ''' when one is set, and marked dirty because it has not yet been saved as .wpc.
    ''' </summary>
    Private Sub mnuFileOpenNiagara_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuFileOpenNiagara.Click
        Dim strError As String
        Dim boolFound As Boolean
        Dim dlg As New OpenFileDialog

        If Me.tv.Nodes.Count > 0 Then
            If PromptToSaveWpcIfDirty() Then Return
        End If
        dlg.FileName = Me.NiagaraFileName
        dlg.Filter = "Station Backup File (*.xml)|*.xml"

        If dlg.ShowDialog = System.Windows.Forms.DialogResult.OK Then
            ' The hourglass covers only the load; a load error is shown and leaves the form
            ' otherwise unchanged.
            SwForm.HourglassOn(Me)
            strError = mvarStationTree.LoadTreeFromNiagaraXml(dlg.FileName)
            SwForm.HourglassOff(Me)
            If strError <> String.Empty Then
                MessageBox.Show(strError, gOemEdition.ApplicationTitle, MessageBoxButtons.OK, MessageBoxIcon.Error)
                Return
            End If

            Me.mvarStationTree.UpdateTreeAfterLoad()
            If Not (DbConnection Is Nothing) AndAlso _
                Me.tv.Nodes.Count > 0 Then
                boolFound = DetermineExistingTables(Me, False)
            End If
            IsDirty = True


        End If
    End Sub

    ''' <summary>
    ''' Compares the current tree with a newer station backup. The user may choose to overwrite node
    ''' descriptions from it. Afterwards a summary of the added and missing counts is shown and the
    ''' Synch menu is revealed.
    ''' </summary>
    Private Sub mnuFileSynchNiagara_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuFileSynchNiagara.Click
        Dim strError As String, strMessage As String
        Dim dlg As New OpenFileDialog
        dlg.FileName = Me.NiagaraFileName
        dlg.Filter = "Station Backup File (*.xml)|*.xml"

        If dlg.ShowDialog = System.Windows.Forms.DialogResult.OK Then
            Dim boolReimport As Boolean = False
            If MessageBox.Show("Do you want to reimport the descriptions for all the nodes from the XML file (this will overwrite any modifications that have been made to the description fields)?", _
                                "Reimport Descriptions", MessageBoxButtons.YesNo, MessageBoxIcon.Question) = DialogResult.Yes Then
                boolReimport = True
            End If
            ' An error aborts before IsDirty is set, so a failed synchronization does not mark the
            ' configuration dirty.
            strError = mvarStationTree.SynchToNiagaraXml(dlg.FileName, boolReimport)
            If strError <> "" Then
                MessageBox.Show(strError, "Unable to Synchronize Station", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                Return
            End If
            ' IsSynching is read after the synchronization, so True means differences are waiting
            ' to be resolved.
            If IsSynching() Then
                IsDirty = True
                Dim intCountAdded As Integer = StationTree.SyncNodesAddedCount
                If intCountAdded > 0 Then
                    strMessage = intCountAdded.ToString & " new node" & SwString.StrPlural(intCountAdded) & _
                        " " & SwString.StrWasWere(intCountAdded) & " found in the new version of the station."
                End If
                Dim intCountMissing As Integer = StationTree.SyncNodesNotFoundCount
                If intCountMissing > 0 Then
                    If strMessage <> "" Then strMessage &= vbNewLine
                    strMessage &= intCountMissing.ToString & " existing node" & SwString.StrPlural(intCountMissing) & _
                        " " & SwString.StrWasWere(intCountMissing) & " not found in the new version of the station." & vbNewLine
                End If
                ' Keeps one line break before the closing sentence: the missing-count line already
                ' ends with vbNewLine, so one is added only when that line is absent. With 2 added
                ' and 0 missing the text is the added line, a break, then "To resolve the
                ' differences...".
                If intCountMissing = 0 Then strMessage &= vbNewLine
                strMessage &= "To resolve the differences, use the SYNCH menu or right-click on each node."
            Else
                strMessage = "There were no differences between the two files"
            End If
            MessageBox.Show(strMessage, "Synchronization Results", MessageBoxButtons.OK, MessageBoxIcon.Information)
            ShowHideSynchMenu()
        End If
    End Sub

    Private Sub mnuFileExit_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuFileExit.Click
        If PromptToSaveWpcIfDirty() Then Return
        ' Clearing the flag stops the Closing handler from asking a second time after the user
        ' chose No or a save succeeded.
        IsDirty = False
        Me.Close()
    End Sub

#End Region

#Region "Data Menu"

    ''' <summary>
    ''' Also called from Initialize with Nothing arguments to compute whether unattended collection
    ''' can start; collection and table checks need both a tree and a database.
    ''' </summary>
    Private Sub mnuData_Popup(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnuData.Popup
        Dim boolTree As Boolean
        Dim boolDatabase As Boolean
        OnAnyMenuPopup()

        boolTree = tv.Nodes.Count > 0
        boolDatabase = Not (DbConnection Is Nothing)
        mnuDataSelectLogs.Enabled = boolTree
        mnuDataCheckForTables.Enabled = boolTree AndAlso boolDatabase
        mnuDataCollectData.Enabled = boolTree AndAlso boolDatabase

    End Sub

    Private Sub mnuDataSelectDatabase_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuDataSelectDatabase.Click
        ' Starts the selection dialog from the current connection; Nothing means the user
        ' cancelled, so nothing changes.
        Dim connection As SwDbConnection = SwDbConnection.ShowSelectDialog(DbConnection)
        If connection Is Nothing Then Return
        DbConnection = connection
        txtLocalDatabase.Text = connection.ToString
        Dim boolFound As Boolean
        IsDirty = True
        ' With a tree loaded, the new database is searched at once for the tables of its logs.
        If tv.Nodes.Count > 0 Then boolFound = DetermineExistingTables(Me, False)
    End Sub

    Private Sub btnLocalDatabaseSelect_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnLocalDatabaseSelect.Click
        ' The button reuses the menu handler, so both paths behave the same.
        mnuDataSelectDatabase_Click(sender, e)
    End Sub

    Private Sub mnuDataCheckForTables_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuDataCheckForTables.Click
        Dim boolFound As Boolean
        ' This explicit command passes True, while the automatic checks after loading or changing
        ' the database pass False.
        boolFound = DetermineExistingTables(Me, True)
    End Sub

    ''' <summary>
    ''' Switches log-selection mode; turning it on shows checkboxes and initializes them from each
    ''' node's save flag, while turning it off only hides them.
    ''' </summary>
    Private Sub SetIsSelectingLogs(ByVal boolIsSelectingLogs As Boolean)
        IsSelectingLogs = boolIsSelectingLogs
        mnuDataSelectLogs.Checked = boolIsSelectingLogs
        tv.CheckBoxes = boolIsSelectingLogs
        If boolIsSelectingLogs Then StationTree.SetCheckBoxesFromSaveFlag()
    End Sub

    Private Sub mnuDataSelectLogs_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuDataSelectLogs.Click
        SetIsSelectingLogs(Not IsSelectingLogs)

    End Sub

    ''' <summary>
    ''' Edits a copy of the options in a dialog and copies the values back only on OK. After OK the
    ''' notification tables are updated, with a flag that is True when the archive name contains
    ''' "dbo" in any case: "Arch.DBO" gives True, "ARCHIVE" gives False.
    ''' </summary>
    Private Sub mnuDataEditOptions_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuDataEditOptions.Click
        Dim dialogOptions As New frmDataCollectionOptions
        dialogOptions.RetainFor = RetainFor
        dialogOptions.RetainNDays = RetainNDays
        dialogOptions.RetainNRecords = RetainNRecords
        dialogOptions.CommandLogsToArchive = CommandLogsToArchive
        dialogOptions.ArchiveDatabaseName = ArchiveDatabaseName
        dialogOptions.LowercaseXmlTags = LowercaseXmlTags

        If dialogOptions.ShowDialog = System.Windows.Forms.DialogResult.OK Then
            RetainFor = dialogOptions.RetainFor
            RetainNDays = dialogOptions.RetainNDays
            RetainNRecords = dialogOptions.RetainNRecords
            CommandLogsToArchive = dialogOptions.CommandLogsToArchive
            ArchiveDatabaseName = dialogOptions.ArchiveDatabaseName
            LowercaseXmlTags = dialogOptions.LowercaseXmlTags
            StationTree.UpdateNotificationTables((ArchiveDatabaseName.ToLower.Contains("dbo")), ArchiveDatabaseName)
            IsDirty = True
        End If

        dialogOptions.Dispose()
    End Sub

    Private Sub mnuDataCollectData_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuDataCollectData.Click
        ' A Nothing sender marks an unattended run from Initialize, which CollectData treats as
        ' auto mode.
        CollectData(StationTree.GetNodesSelectedForCollection(), (sender Is Nothing))
    End Sub

    ''' <summary>
    ''' Runs one collection pass over the given nodes and reports progress in a new status window.
    ''' Every path, including no database, no logs, a failed XML load and a user abort, ends at
    ''' CollectionDone, where the e-mail report is sent and the form state is restored.
    ''' </summary>
    Private Sub CollectData(ByVal collStationNodes As Collection, ByVal boolAutoMode As Boolean)
        ' Locks the menus and panels through the property setter; they are unlocked at the end of
        ' this method.
        IsCollectingData = True
        Dim frmStatus As New frmDataCollectionStatus
        StatusForm = frmStatus
        frmStatus.AppendMessage(New SwMessage("Data Collection Started.", SwMessageType.Info, 0))
        ' The status window is modeless; the DoEvents calls below keep it painted and let its
        ' Abort control take effect.
        frmStatus.Show()

        Dim swDb As SwDbConnection = DbConnection
        Dim strError As String, intOldSize As Integer, intNewSize As Integer
        If swDb Is Nothing Then
            frmStatus.AppendMessage(New SwMessage("There is no local database selected.", SwMessageType.Fatal, 0))
        ElseIf collStationNodes.Count = 0 Then
            frmStatus.AppendMessage(New SwMessage("There are no logs selected for collection.", SwMessageType.Warning, 0))
        Else
            frmStatus.AppendMessage(New SwMessage("There " & SwString.StrIsArePlural(collStationNodes.Count, "log") & _
                                                   " selected for collection.", SwMessageType.Info, 0))
            frmStatus.EnableAbort = True

            ' In XML mode the backup file is loaded once, before the loop, and kept on the form
            ' while the nodes are processed.
            If CollectFrom = "XML" Then
                frmStatus.AppendMessage(New SwMessage("Loading '" & txtNiagaraXmlFileName.Text & "'...", SwMessageType.Info, 0))
                Application.DoEvents()
                NiagaraXmlDocument = SwXml.Load(txtNiagaraXmlFileName.Text, strError)
                If NiagaraXmlDocument Is Nothing Then
                    frmStatus.AppendMessage(New SwMessage("Unable to load '" & txtNiagaraXmlFileName.Text & "': " & strError, SwMessageType.Fatal, 0))
                    ' A load failure skips node collection and compaction but still finishes the
                    ' run and sends the report.
                    GoTo CollectionDone
                End If
            End If

            For Each snode As StationNode In collStationNodes
                frmStatus.AppendMessage(New SwMessage("* Collecting data from " & snode.FullPathSwid("") & "...", SwMessageType.Info, 0))
                Dim messageCollection As SwMessageCollection = GetLogDataFromStation(Me, snode, 1)
                frmStatus.AppendMessageList(messageCollection)
                Application.DoEvents()
                ' Abort is checked only between nodes, so the node being collected always finishes
                ' first.
                If frmStatus.Abort Then
                    frmStatus.AppendMessage(New SwMessage("Data Collection aborted by User.", SwMessageType.Warning, 0))
                    Exit For
                End If
            Next

            ' Only Access OLE DB databases are compacted; the byte counts use the "#,##0" format,
            ' so 1234567 appears as "1,234,567".
            If swDb.NetProvider = SwDbNetProvider.AccessOleDb Then
                frmStatus.AppendMessage(New SwMessage("Compacting database...", SwMessageType.Info, 0))
                strError = swDb.Compact(intOldSize, intNewSize)
                If strError <> "" Then
                    frmStatus.AppendMessage(New SwMessage("Unable to compact database: " & strError, SwMessageType.Fatal, 0))
                Else
                    frmStatus.AppendMessage(New SwMessage("Database compacted from " & SwString.StrFormatVB6(intOldSize, "#,##0") & _
                                " to " & SwString.StrFormatVB6(intNewSize, "#,##0") & " bytes", SwMessageType.Info, 0))
                End If
            End If
        End If
CollectionDone:
        frmStatus.EnableAbort = False
        frmStatus.AppendMessage(New SwMessage("Data Collection Finished.", SwMessageType.Info, 0))

        'check for email
        Dim strEmail As String = txtEmailTo.Text.Trim
        ' The report is sent whenever a recipient is entered, whatever the outcome, and the body
        ' is the whole status message log.
        If strEmail <> "" Then
            frmStatus.AppendMessage(New SwMessage("Sending Report as E-Mail to " & strEmail, SwMessageType.Info, 0))
            Dim emailDetails As EmailInfo = New EmailInfo
            emailDetails.To = strEmail
            emailDetails.From = txtEmailFrom.Text
            ' A blank From box falls back to a fixed sender so the message always has one.
            If emailDetails.From = "" Then
                emailDetails.From = "DataCollector@reports.example"
            End If
            emailDetails.Subject = txtEmailSubject.Text
            emailDetails.WebServiceUrl = EmailWebServiceUrl
            emailDetails.SmtpServer = SmtpServer
            emailDetails.ClaptonAccountNumber = ClaptonAccountNumber
            emailDetails.ClaptonMachineCode = ClaptonMachineCode
            emailDetails.Body = frmStatus.MessageList.GetMessageLog(True, vbCrLf)
            Dim wpu As New WpuInterface
            strError = wpu.SendEmail(emailDetails)
            If strError <> "" Then frmStatus.AppendMessage(New SwMessage("Unable to send E-Mail: " & strError, SwMessageType.Fatal, 0))
        End If

        ' In auto mode the status window is disposed so nothing stays open; interactive runs leave
        ' it open for the user to read.
        If boolAutoMode Then frmStatus.Dispose()
        StatusForm = Nothing
        ' Clearing this re-enables the menus and panels that were disabled at the start.
        IsCollectingData = False
        NiagaraXmlDocument = Nothing
    End Sub

#End Region

#Region "Log Menu"

    ''' <summary>
    ''' Disables every Log menu item, then enables only those valid for the selected log. Table
    ''' actions need a database; clear, delete, view and get need an existing table, while create
    ''' needs a missing one. Get Data also needs a selected station or a backup file name, depending
    ''' on the source.
    ''' </summary>
    Private Sub mnuLog_Popup(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuLog.Popup
        OnAnyMenuPopup()
        For Each item As MenuItem In mnuLog.MenuItems
            item.Enabled = False
        Next

        Dim snode As StationNode
        snode = CType(tv.SelectedNode, StationNode)
        If snode Is Nothing Then Exit Sub
        If Not snode.IsLog Then Exit Sub

        If Not DbConnection Is Nothing Then
            If snode.LocalTableExists Then
                mnuLogDeleteTable.Enabled = True
                mnuLogClearTable.Enabled = True
                mnuLogViewData.Enabled = True
                Select Case CollectFrom
                    Case "STATION"
                        If Not lbxStation.SelectedItem Is Nothing Then
                            mnuLogGetData.Enabled = True
                        End If
                    Case "XML"
                        If txtNiagaraXmlFileName.Text <> "" Then
                            mnuLogGetData.Enabled = True
                        End If
                End Select
            Else
                mnuLogCreateTable.Enabled = True
            End If
        End If

        ' Synch items appear only for a log with a partial match. As mnuLogSynchRemoveNode shows,
        ' SwidOnly nodes sit in the added list (include or remove) and NameOnly nodes in the
        ' not-found list (keep or remove); NameAndClassOnly changes no item.
        If IsSynching() AndAlso (snode.MatchType <> StationNodeMatchType.Full) Then
            mnuLogUpdateFromSynchSep.Visible = True
            mnuLogUpdateFromSynchSep.Enabled = True
            mnuLogUpdateFromSynch.Visible = True
            mnuLogUpdateFromSynch.Enabled = True
            Select Case snode.MatchType
                Case StationNodeMatchType.SwidOnly
                    mnuLogSynchIncludeNode.Visible = True
                    mnuLogSynchKeepNode.Visible = False
                    mnuLogSynchRemoveNode.Visible = True
                Case StationNodeMatchType.NameOnly
                    mnuLogSynchIncludeNode.Visible = False
                    mnuLogSynchKeepNode.Visible = True
                    mnuLogSynchRemoveNode.Visible = True
                Case StationNodeMatchType.NameAndClassOnly
            End Select
        Else
            mnuLogUpdateFromSynchSep.Visible = False
            mnuLogUpdateFromSynch.Visible = False
        End If

    End Sub


    ''' <summary>
    ''' Creates the local table for the selected log; on success the node is flagged so the Log menu
    ''' then offers clear, delete, view and get instead of create.
    ''' </summary>
    Private Sub mnuLogCreateTable_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuLogCreateTable.Click
        Dim snode As StationNode = CType(tv.SelectedNode, StationNode)
        If snode Is Nothing Then Exit Sub

        Cursor = System.Windows.Forms.Cursors.WaitCursor

        Dim strError As String = CreateLogDataTable(snode, DbConnection)

        Cursor = System.Windows.Forms.Cursors.Default

        If Not strError = "" Then
            MessageBox.Show(strError, "Unable to Create Local Table", _
                            MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            Exit Sub
        End If
        ' Set only after CreateLogDataTable returns no error.
        snode.LocalTableExists = True
        MessageBox.Show("Table '" & snode.TableNameLocal() & "' created.", "Table Created")
    End Sub

    Private Sub mnuLogClearTable_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuLogClearTable.Click
        Dim snode As StationNode = CType(tv.SelectedNode, StationNode)
        If snode Is Nothing Then Exit Sub
        ' Clearing needs confirmation; the LocalTableExists flag is left alone because the table
        ' remains.
        If MessageBox.Show("Are you sure you want to delete all the records in the local table?", _
                        "Clear All Records?", MessageBoxButtons.OKCancel, MessageBoxIcon.Question) = _
                        DialogResult.Cancel Then Exit Sub
        Cursor = System.Windows.Forms.Cursors.WaitCursor

        Dim strError As String = ClearLogDataTable(snode, DbConnection)

        Cursor = System.Windows.Forms.Cursors.Default

        If Not strError = "" Then
            MessageBox.Show(strError, "Unable to Create Local Table", _
                            MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
        Else
            MessageBox.Show("Table '" & snode.TableNameLocal() & "' cleared.")
        End If
    End Sub

    Private Sub mnuLogDeleteTable_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuLogDeleteTable.Click
        Dim snode As StationNode = CType(tv.SelectedNode, StationNode)
        If snode Is Nothing Then Exit Sub
        ' Deletion needs confirmation, and the flag is cleared only after the table is really
        ' dropped.
        If MessageBox.Show("Are you sure you want to delete the local table?", _
                "Delete Table?", MessageBoxButtons.OKCancel, MessageBoxIcon.Question) = _
                DialogResult.Cancel Then Exit Sub
        Cursor = System.Windows.Forms.Cursors.WaitCursor

        Dim strError As String = DeleteLogDataTable(snode, DbConnection)

        Cursor = System.Windows.Forms.Cursors.Default

        If Not strError = "" Then
            MessageBox.Show(strError, "Unable to Delete Local Table", _
                            MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
        Else
            snode.LocalTableExists = False
            MessageBox.Show("Table '" & snode.TableNameLocal() & "' deleted.")
        End If
    End Sub

    ''' <summary>
    ''' Collects just the selected log through CollectData in interactive mode, so the status window
    ''' stays open afterwards.
    ''' </summary>
    Private Sub mnuLogGetDataFromArchive_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuLogGetData.Click
        Dim snode As StationNode = CType(tv.SelectedNode, StationNode)
        If snode Is Nothing Then Exit Sub

        Dim collStationNodes As New Collection
        collStationNodes.Add(snode)
        CollectData(collStationNodes, False)
    End Sub

    Private Sub mnuLogViewData_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuLogViewData.Click
        Dim snode As StationNode = CType(tv.SelectedNode, StationNode)
        If snode Is Nothing Then Exit Sub

        ' Opens a modeless viewer loaded from the log's local table.
        Dim logview As New frmLogView
        logview.LoadLocalData(snode, DbConnection)
        logview.Show()
    End Sub

#End Region

#Region "Container Menu"

    ''' <summary>
    ''' Shows container synch commands. With no selection or nothing to synchronize, the whole menu
    ''' is hidden. Otherwise every item is hidden and then SwidOnly containers get
    ''' include/include-all/remove-all, and NameOnly containers get keep/keep-all/remove-all.
    ''' ShowHideSynchMenu also calls this to refresh the menu after each resolution.
    ''' </summary>
    Private Sub mnuContainer_Popup(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuContainer.Popup
        OnAnyMenuPopup()
        Dim snode As StationNode = CType(tv.SelectedNode, StationNode)
        If snode Is Nothing OrElse Not IsSynching() Then
            mnuContainer.Visible = False
            Return
        End If

        For Each item As MenuItem In mnuContainer.MenuItems
            item.Visible = False
        Next
        If IsSynching() AndAlso (snode.MatchType <> StationNodeMatchType.Full) Then
            mnuContainerSep1.Visible = True
            Select Case snode.MatchType
                Case StationNodeMatchType.SwidOnly
                    mnuContainerInclude.Visible = True
                    mnuContainerIncludeAll.Visible = True
                    mnuContainerRemoveAll.Visible = True
                Case StationNodeMatchType.NameOnly
                    mnuContainerKeep.Visible = True
                    mnuContainerKeepAll.Visible = True
                    mnuContainerRemoveAll.Visible = True
                Case StationNodeMatchType.NameAndClassOnly
            End Select

        End If

    End Sub

    Private Sub mnuContainerInclude_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuContainerInclude.Click
        Dim snode As StationNode = CType(tv.SelectedNode, StationNode)

        ' Only this container is marked resolved and taken out of the added list; its descendants
        ' keep their match types.
        snode.MatchType = StationNodeMatchType.Full
        StationTree.RemoveStationNodeFromCollection(StationTree.SyncNodesAdded, snode)
        ShowHideSynchMenu()
    End Sub
    Private Sub mnuContainerIncludeAll_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuContainerIncludeAll.Click
        If MessageBox.Show("Are you sure you want to include this container and all logs within it", _
                "Include New Container and All Logs?", MessageBoxButtons.OKCancel) = DialogResult.Cancel Then Return

        Dim snode As StationNode = CType(tv.SelectedNode, StationNode)
        StationTree.BeginUpdate()
        ' The True argument makes SetMatchType apply to the container's contents as well, inside a
        ' BeginUpdate/EndUpdate pair.
        StationTree.SetMatchType(snode, StationNodeMatchType.Full, True)
        StationTree.EndUpdate(False)
        ShowHideSynchMenu()
    End Sub
    Private Sub mnuContainerKeep_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuContainerKeep.Click
        Dim snode As StationNode = CType(tv.SelectedNode, StationNode)

        ' Resolves just this container and takes it out of the not-found list.
        snode.MatchType = StationNodeMatchType.Full
        StationTree.RemoveStationNodeFromCollection(StationTree.SyncNodesNotFound, snode)
        ShowHideSynchMenu()

    End Sub

    Private Sub mnuContainerKeepAll_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuContainerKeepAll.Click
        If MessageBox.Show("Are you sure you want to keep this container and all logs within it", _
                "Keep Missing Container and All Logs?", MessageBoxButtons.OKCancel) = DialogResult.Cancel Then Return
        Dim snode As StationNode = CType(tv.SelectedNode, StationNode)
        StationTree.BeginUpdate()
        StationTree.SetMatchType(snode, StationNodeMatchType.Full, True)
        StationTree.EndUpdate(False)
        ShowHideSynchMenu()

    End Sub

    Private Sub mnuContainerRemoveAll_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuContainerRemoveAll.Click
        If MessageBox.Show("Are you sure you want to remove this container and all logs within it", _
                "Keep Missing Container and All Logs?", MessageBoxButtons.OKCancel) = DialogResult.Cancel Then Return

        Dim snode As StationNode = CType(tv.SelectedNode, StationNode)
        StationTree.BeginUpdate()
        ' The subtree is marked Full before it is removed from the tree.
        StationTree.SetMatchType(snode, StationNodeMatchType.Full, True)
        snode.Remove()
        StationTree.EndUpdate(False)
        ShowHideSynchMenu()

    End Sub

#End Region

#Region "Synch Menu"

    ''' <summary>
    ''' The Synch menu is visible only while differences remain; the container menu is refreshed so
    ''' its items match the new state.
    ''' </summary>
    Private Sub ShowHideSynchMenu()
        mnuSynch.Visible = IsSynching()
        mnuContainer_Popup(Nothing, Nothing)
    End Sub

    Private Sub mnuSynch_Popup(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnuSynch.Popup
        OnAnyMenuPopup()
        ' A list set to Nothing after an all-at-once resolution counts the same as an empty one.
        mnuSynchAdded.Enabled = (Not StationTree.SyncNodesAdded Is Nothing) AndAlso (StationTree.SyncNodesAdded.Count > 0)
        mnuSynchMissing.Enabled = (Not StationTree.SyncNodesNotFound Is Nothing) AndAlso (StationTree.SyncNodesNotFound.Count > 0)
    End Sub

    Private Sub mnuSynchAddedShowAll_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuSynchAddedShowAll.Click
        StationTree.BeginUpdate()
        ' Expands the tree as needed to bring every added node into view.
        For Each snode As StationNode In StationTree.SyncNodesAdded
            snode.EnsureVisible()
        Next
        StationTree.EndUpdate(False)
        ShowHideSynchMenu()
    End Sub

    Private Sub mnuSynchAddedIncludeAll_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuSynchAddedIncludeAll.Click
        ' A Nothing sender, as when called from the save flow, skips the confirmation box.
        If Not sender Is Nothing AndAlso _
            MessageBox.Show("Are you sure you want to include all new logs found in the updated station?", _
                            "Include All New Logs?", MessageBoxButtons.OKCancel) = DialogResult.Cancel Then Return

        StationTree.BeginUpdate()
        For Each snode As StationNode In StationTree.SyncNodesAdded
            snode.MatchType = StationNodeMatchType.Full
        Next
        ' The whole list is dropped at once, after every node in it has been marked Full.
        StationTree.SyncNodesAdded = Nothing
        StationTree.EndUpdate(False)
        ShowHideSynchMenu()
    End Sub

    Private Sub mnuSynchAddedRemoveAll_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuSynchAddedRemoveAll.Click
        If Not sender Is Nothing AndAlso _
            MessageBox.Show("Are you sure you want to remove all new logs found in the updated station?", _
                            "Remove All New Logs?", MessageBoxButtons.OKCancel) = DialogResult.Cancel Then Return

        StationTree.BeginUpdate()
        For Each snode As StationNode In StationTree.SyncNodesAdded
            Try
                snode.Remove()
            Catch ex As Exception
                'ignore exceptions (probably from nodes that already have been removed automatically
            End Try
        Next
        ' Dropped after the loop, so every listed node gets one removal attempt.
        StationTree.SyncNodesAdded = Nothing
        StationTree.EndUpdate(False)
        ShowHideSynchMenu()
    End Sub

    Private Sub mnuSynchMissingShowAll_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuSynchMissingShowAll.Click
        StationTree.BeginUpdate()
        ' Brings every node that was missing from the new station into view.
        For Each snode As StationNode In StationTree.SyncNodesNotFound
            snode.EnsureVisible()
        Next
        StationTree.EndUpdate(False)
        ShowHideSynchMenu()
    End Sub
    Private Sub mnuSynchMissingKeepAll_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuSynchMissingKeepAll.Click
        If Not sender Is Nothing AndAlso _
            MessageBox.Show("Are you sure you want to keep all original logs, even though they were not found in the updated station?", _
                            "Keep All Missing Logs?", MessageBoxButtons.OKCancel) = DialogResult.Cancel Then Return

        StationTree.BeginUpdate()
        ' Every missing node is kept and marked Full before the list is dropped.
        For Each snode As StationNode In StationTree.SyncNodesNotFound
            snode.MatchType = StationNodeMatchType.Full
        Next
        StationTree.SyncNodesNotFound = Nothing
        StationTree.EndUpdate(False)
        ShowHideSynchMenu()
    End Sub

    Private Sub mnuSynchMissingRemoveAll_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuSynchMissingRemoveAll.Click
        If Not sender Is Nothing AndAlso _
            MessageBox.Show("Are you sure you want to remove all the logs that were not found in the updated station?", _
                            "Remove All Missing Logs?", MessageBoxButtons.OKCancel) = DialogResult.Cancel Then Return

        StationTree.BeginUpdate()
        For Each snode As StationNode In StationTree.SyncNodesNotFound
            Try
                snode.Remove()
            Catch ex As Exception
                'ignore exceptions (probably from nodes that already have been removed automatically
            End Try
        Next
        ' The not-found list is dropped once every node in it has had a removal attempt.
        StationTree.SyncNodesNotFound = Nothing
        StationTree.EndUpdate(False)
        ShowHideSynchMenu()
    End Sub

#End Region

#Region "Log Synch Menu"

    Private Sub mnuLogSynchIncludeNode_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuLogSynchIncludeNode.Click
        Dim snode As StationNode = CType(tv.SelectedNode, StationNode)

        ' Marks the selected log resolved and removes it from the added list only.
        snode.MatchType = StationNodeMatchType.Full
        StationTree.RemoveStationNodeFromCollection(StationTree.SyncNodesAdded, snode)
        ShowHideSynchMenu()
    End Sub

    Private Sub mnuLogSynchKeepNode_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuLogSynchKeepNode.Click
        Dim snode As StationNode = CType(tv.SelectedNode, StationNode)

        ' Marks the selected log resolved and removes it from the not-found list only.
        snode.MatchType = StationNodeMatchType.Full
        StationTree.RemoveStationNodeFromCollection(StationTree.SyncNodesNotFound, snode)
        ShowHideSynchMenu()
    End Sub

    Private Sub mnuLogSynchRemoveNode_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuLogSynchRemoveNode.Click
        Dim snode As StationNode = CType(tv.SelectedNode, StationNode)

        ' The node is taken out of the list that holds its match type before it leaves the tree; a
        ' NameAndClassOnly node is only removed from the tree.
        Select Case snode.MatchType
            Case StationNodeMatchType.SwidOnly
                StationTree.RemoveStationNodeFromCollection(StationTree.SyncNodesAdded, snode)
            Case StationNodeMatchType.NameOnly
                StationTree.RemoveStationNodeFromCollection(StationTree.SyncNodesNotFound, snode)
            Case StationNodeMatchType.NameAndClassOnly
        End Select

        snode.Remove()
        ShowHideSynchMenu()

    End Sub

#End Region

#Region "Tree"

    ''' <summary>
    ''' Applies a pending alias edit before selection moves; if the user cancels that edit, the
    ''' selection change is cancelled and focus returns to the alias box. The description is then
    ''' saved to the node that is still selected.
    ''' </summary>
    Private Sub tv_BeforeSelect(ByVal sender As Object, ByVal e As System.Windows.Forms.TreeViewCancelEventArgs) Handles tv.BeforeSelect
        Dim cancelArgs As New System.ComponentModel.CancelEventArgs(False)
        txtAlias_Validating(Nothing, cancelArgs)
        If cancelArgs.Cancel Then
            e.Cancel = True
            txtAlias.Focus()
        End If

        txtNodeDescription_Validating(Nothing, cancelArgs)
    End Sub

    Private Sub tv_AfterSelect(ByVal sender As Object, ByVal e As System.Windows.Forms.TreeViewEventArgs) Handles tv.AfterSelect
        ' Fills the properties panel from the node. The alias box becomes editable, and table
        ' names appear only for logs, with the archive name based on ArchiveDatabaseName. Alias
        ' validation also calls this to refresh derived names after an alias change.
        Dim snode As StationNode = CType(e.Node, StationNode)

        txtNodeName.Text = snode.NodeName
        txtNodeClass.Text = snode.NodeClass
        txtSwid.Text = snode.FullPathSwid("/")
        txtAlias.Text = snode.NodeAlias
        txtAlias.ReadOnly = False
        txtAliasSwid.Text = snode.FullPathAlias("/")
        txtNodeDescription.Text = snode.NodeDescription
        If snode.IsLog Then
            txtTableNameArchive.Text = snode.TableNameArchive(ArchiveDatabaseName)
            txtTableNameLocal.Text = snode.TableNameLocal()
        Else
            txtTableNameArchive.Text = ""
            txtTableNameLocal.Text = ""
        End If

        mnuLog.Visible = snode.IsLog
        ' The Container menu shows only for containers still awaiting synch resolution.
        mnuContainer.Visible = snode.IsContainer AndAlso IsSynching() AndAlso (snode.MatchType <> StationNodeMatchType.Full)


    End Sub

    Private Sub tv_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles tv.MouseDown
        If e.Button = MouseButtons.Right Then
            ' GetNodeAt returns Nothing over empty space; otherwise the node is selected first,
            ' which fires the Before/AfterSelect handlers, before the menu opens.
            Dim snode As StationNode = CType(tv.GetNodeAt(e.X, e.Y), StationNode)
            If snode Is Nothing Then Exit Sub
            snode.TreeView.SelectedNode = snode
            ShowTreeNodeContextMenu(snode, e.X, e.Y)
        End If
    End Sub

    ''' <summary>
    ''' Builds the context menu from clones of the Log or Container menu items after running the
    ''' matching popup handler, so enabled and visible states match the main menu. Nothing is shown
    ''' when that main menu is hidden.
    ''' </summary>
    Private Sub ShowTreeNodeContextMenu(ByVal snode As StationNode, ByVal x As Integer, ByVal y As Integer)
        If snode.IsLog Then
            If Not mnuLog.Visible Then Exit Sub
            mnuLog_Popup(Nothing, Nothing)
            mnuTreeNodeContext.MenuItems.Clear()
            For Each item As MenuItem In mnuLog.MenuItems
                mnuTreeNodeContext.MenuItems.Add(item.CloneMenu)
            Next
            mnuTreeNodeContext.Show(tv, New System.Drawing.Point(x, y))
        ElseIf snode.IsContainer Then
            If Not mnuContainer.Visible Then Exit Sub
            mnuContainer_Popup(Nothing, Nothing)
            mnuTreeNodeContext.MenuItems.Clear()
            For Each item As MenuItem In mnuContainer.MenuItems
                mnuTreeNodeContext.MenuItems.Add(item.CloneMenu)
            Next
            mnuTreeNodeContext.Show(tv, New System.Drawing.Point(x, y))
        End If

    End Sub

#End Region

#Region "Other Property Changes"

    ''' <summary>
    ''' E-mail fields are saved in the .wpc, so editing any of them marks the configuration dirty.
    ''' </summary>
    Private Sub txtEmailTo_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtEmailTo.TextChanged
        IsDirty = True
    End Sub

    Private Sub txtEmailFrom_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtEmailFrom.TextChanged
        IsDirty = True
    End Sub

    Private Sub txtEmailSubject_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtEmailSubject.TextChanged
        IsDirty = True
    End Sub

#End Region

#Region "Node Properties Panel"

    Private Sub ClearNodeProperties()
        txtNodeName.Text = ""
        txtNodeClass.Text = ""
        txtSwid.Text = ""
        txtAlias.Text = ""
        ' The alias box stays read-only until a node is selected again.
        txtAlias.ReadOnly = True
        txtAliasSwid.Text = ""
        txtTableNameArchive.Text = ""
        txtTableNameLocal.Text = ""
        txtNodeDescription.Text = ""
        mnuLog.Visible = False
    End Sub

    ''' <summary>
    ''' Copies the description into the selected node and refreshes the node's displayed text;
    ''' tv_BeforeSelect also calls this with Nothing arguments before the selection moves.
    ''' </summary>
    Private Sub txtNodeDescription_Validating(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles txtNodeDescription.Validating
        Dim snode As StationNode = CType(tv.SelectedNode, StationNode)
        If snode Is Nothing Then Exit Sub

        snode.NodeDescription = txtNodeDescription.Text
        snode.UpdateNodeText()
    End Sub

    ''' <summary>
    ''' Records the text at the start of an edit so validation can tell whether the alias really
    ''' changed.
    ''' </summary>
    Private Sub txtAlias_Enter(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtAlias.Enter
        IsEditingAlias = True
        AliasTextBefore = txtAlias.Text
        AliasTextDuringEdit = txtAlias.Text
    End Sub

    ''' <summary>
    ''' Applies an alias change to the selected node and handles the local table names that depend
    ''' on it. Both the real Validating event and programmatic calls with sender Nothing run it.
    ''' When a programmatic call is cancelled, boolSkipValidation makes the next call return once
    ''' without prompting again. Every Cancel path returns early, so IsEditingAlias stays True and
    ''' the edit continues.
    ''' </summary>
    Private Sub txtAlias_Validating(ByVal sender As System.Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles txtAlias.Validating
        Static boolSkipValidation As Boolean
        If boolSkipValidation Then
            boolSkipValidation = False
            Return
        End If

        ' Does nothing unless an edit began through txtAlias_Enter.
        If Not mvarIsEditingAlias Then Return
        ' Unchanged text just ends the edit.
        If AliasTextBefore = txtAlias.Text Then GoTo Finish
        Dim snode As StationNode = CType(tv.SelectedNode, StationNode)
        If snode Is Nothing Then Return

        ' For a log with an existing table the user chooses: Yes renames the table and keeps
        ' editing if the rename fails; No clears the node's table flag so the old table is no
        ' longer tracked; Cancel keeps editing.
        If snode.IsLog Then
            If snode.LocalTableExists Then
                Select Case MessageBox.Show("Changing the Alias for this log will cause the local database table name to change.  There is already an existing table in the local database.  Do you want to rename it?", _
                        "Rename Local Database Table?", MessageBoxButtons.YesNoCancel, MessageBoxIcon.Question)
                    Case DialogResult.Yes
                        Dim strError As String = RenameLogDataTable(snode, txtAlias.Text, DbConnection)
                        If strError <> "" Then
                            MessageBox.Show("Unable to rename database table: " & strError, "Unable to Rename Table", _
                                    MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                            ' e is Nothing when called from OnAnyMenuPopup, so there the cancel
                            ' can only return focus to the box.
                            If Not e Is Nothing Then e.Cancel = True
                            If sender Is Nothing Then boolSkipValidation = True
                            txtAlias.Focus()
                            Return
                        End If
                    Case DialogResult.No
                        snode.LocalTableExists = False
                    Case DialogResult.Cancel
                        If Not e Is Nothing Then e.Cancel = True
                        If sender Is Nothing Then boolSkipValidation = True
                        txtAlias.Focus()
                        Return
                End Select
            End If
            snode.NodeAlias = txtAlias.Text
            ' The panel is refreshed so the alias path and table names show the new alias.
            tv_AfterSelect(sender, New System.Windows.Forms.TreeViewEventArgs(snode, TreeViewAction.Unknown))
        End If

        If snode.IsContainer Then
            ' Changing a container's alias changes the table names of all logs under it, so logs
            ' that already have tables are counted for the warning.
            Dim collTrigger As Collection = StationTree.GetLogsWithExistingTable(snode)
            Dim intCount As Integer = collTrigger.Count
            If intCount > 0 Then
                Dim strMessage As String = "There " & SwString.StrIsAre(intCount) & " " & intCount.ToString & _
                     " log" & SwString.StrPlural(intCount) & _
                     " within this container with an existing table in the local database.  Changing the Alias of this container will change the name of the local database table into which data will be collected.  The existing table" & _
                     SwString.StrPlural(intCount) & " will not be renamed in the database."
                If MessageBox.Show(strMessage, "Table Name Being Changed", MessageBoxButtons.OKCancel, MessageBoxIcon.Exclamation) = _
                    DialogResult.Cancel Then
                    If Not e Is Nothing Then e.Cancel = True
                    If sender Is Nothing Then boolSkipValidation = True
                    txtAlias.Focus()
                    Return
                End If
            End If
            ' After the user accepts, all table flags under the container are cleared, because
            ' those existing tables are not renamed.
            StationTree.ClearLocalTableExistsFlags(snode)
            snode.NodeAlias = txtAlias.Text
            tv_AfterSelect(sender, New System.Windows.Forms.TreeViewEventArgs(snode, TreeViewAction.Unknown))
        End If

Finish:
        ' Reached for unchanged text and after a successful apply; cancel paths return before this
        ' line.
        IsEditingAlias = False

    End Sub

    Private Sub txtAlias_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtAlias.TextChanged
        ' Follows the box on every keystroke while an edit is in progress.
        AliasTextDuringEdit = txtAlias.Text
    End Sub

    Private Sub txtAlias_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txtAlias.KeyPress
        ' Escape puts back the alias stored on the node, discarding the typed text, so the next
        ' validation normally sees no change.
        If e.KeyChar = ChrW(Keys.Escape) Then
            Dim snode As StationNode = CType(tv.SelectedNode, StationNode)
            If snode Is Nothing Then Exit Sub
            txtAlias.Text = snode.NodeAlias
        End If
    End Sub

#End Region

End Class
