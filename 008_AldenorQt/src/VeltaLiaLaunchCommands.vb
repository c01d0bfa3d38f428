' Holds the options for one start of the program and moves them to and from an ini file, one key
' per property. SaveToFile rewrites the file from scratch. LoadFromFile reads every key back, with
' a default for any key that is absent, so a file saved by one process can be loaded by another.
' After that, GetCheckoutValue can set Checkout by asking the user, and GetQtProject turns
' ProjectId or ProjectName into a project object.
Imports Aldenor.IO
Imports Aldenor.Qt.Node.Projects

''' <summary>
''' What a Studio start is asked to do: open a project (and a node or file in it), upload an
''' email, back up the database, or run a cloud function. Kept in a .stcmd file (ini format,
''' section [Launch]) whose path is the program's argument; shortcuts use the same file.
''' </summary>
Public Class VeltaLiaLaunchCommands

    Private Const SECTION As String = "Launch"

    ''' <summary>
    ''' Undefined is the default value, and it is what GetCheckoutValue sets when the user cancels.
    ''' </summary>
    Public Enum CheckoutEnum
        Undefined = 0
        AskUser = 1
        CheckoutAlways = 2
        DoNotCheckout = 3
    End Enum

    Public Enum CloudFunctionType
        None = 0
        AddNewStudioFile = 1
        ProcessFileChangeInCloud = 2
        ProcessFileChangeInStudio = 3
        GetNewStudioFile = 4
    End Enum

    Public Property AccountNumber As Integer
    Public Property AccountName As String = String.Empty
    Public Property ProjectId As Integer
    Public Property ProjectName As String = String.Empty
    Public Property NodeId As Integer
    Public Property NodeAlias As String = String.Empty
    Public Property FileId As Integer
    Public Property FileName As String = String.Empty
    Public Property SelectFileOnly As Boolean
    Public Property Checkout As CheckoutEnum = CheckoutEnum.Undefined
    Public Property EmailFilePath As String = String.Empty
    Public Property LaunchSqlBackup As Boolean
    Public Property LaunchDebugger As Boolean
    Public Property LaunchedByService As Boolean
    Public Property CloudFunction As CloudFunctionType = CloudFunctionType.None
    Public Property FileTempLocation As String = String.Empty
    Public Property UserId As Integer
    ''' <summary>
    ''' Typed as Object, so the ConnectionString access in SaveToFile is late bound; LoadFromFile
    ''' only ever fills it with a VeltaLiaCompanyConnectionInfo.
    ''' </summary>
    Public Property CompanyConnectionInfo As Object
    Public Property TempProjectTitleText As String = String.Empty

    ''' <summary>
    ''' The file the commands were loaded from; empty when they were not loaded.
    ''' </summary>
    Public Property LaunchFileName As String = String.Empty

    ''' <summary>
    ''' Returns the same text it puts in strError: empty on success, otherwise a message with the
    ''' path and the exception text, because exceptions in the Try block are caught here.
    ''' </summary>
    Public Function SaveToFile(ByVal strFileName As String, Optional ByRef strError As String = "") As String
        strError = String.Empty
        Try
            ' The old file is deleted first so that keys not written this time, such as
            ' ConnectionString when CompanyConnectionInfo is Nothing, are not left over from an
            ' earlier save.
            SwFile.FileDelete(strFileName, False)
            Dim ini As New SwIniFile(strFileName)
            ini.WriteEntry(SECTION, "AccountNumber", Me.AccountNumber.ToString)
            ini.WriteEntry(SECTION, "AccountName", Me.AccountName)
            ini.WriteEntry(SECTION, "ProjectId", Me.ProjectId.ToString)
            ini.WriteEntry(SECTION, "ProjectName", Me.ProjectName)
            ini.WriteEntry(SECTION, "NodeId", Me.NodeId.ToString)
            ini.WriteEntry(SECTION, "NodeAlias", Me.NodeAlias)
            ini.WriteEntry(SECTION, "FileId", Me.FileId.ToString)
            ini.WriteEntry(SECTION, "FileName", Me.FileName)
            ini.WriteEntry(SECTION, "SelectFileOnly", Me.SelectFileOnly.ToString)
            ' Enums are written by name, for example Checkout=CheckoutAlways, and ParseEnum reads
            ' them back ignoring case.
            ini.WriteEntry(SECTION, "Checkout", Me.Checkout.ToString)
            ini.WriteEntry(SECTION, "EmailFilePath", Me.EmailFilePath)
            ini.WriteEntry(SECTION, "LaunchSqlBackup", Me.LaunchSqlBackup.ToString)
            ini.WriteEntry(SECTION, "LaunchDebugger", Me.LaunchDebugger.ToString)
            ini.WriteEntry(SECTION, "LaunchedByService", Me.LaunchedByService.ToString)
            ini.WriteEntry(SECTION, "CloudFunction", Me.CloudFunction.ToString)
            ini.WriteEntry(SECTION, "FileTempLocation", Me.FileTempLocation)
            ini.WriteEntry(SECTION, "UserId", Me.UserId.ToString)
            ini.WriteEntry(SECTION, "TempProjectTitleText", Me.TempProjectTitleText)
            If Me.CompanyConnectionInfo IsNot Nothing Then ini.WriteEntry(SECTION, "ConnectionString", Me.CompanyConnectionInfo.ConnectionString)
        Catch ex As Exception
            strError = "Unable to save the launch commands to '" & strFileName & "': " & ex.Message
        End Try
        Return strError
    End Function

    ''' <summary>
    ''' A missing file returns an error and leaves every property untouched, including
    ''' LaunchFileName. An absent key takes the default given on its line: 0, empty, False,
    ''' Undefined or None.
    ''' </summary>
    Public Function LoadFromFile(ByVal strFileName As String, Optional ByRef strError As String = "") As String
        strError = String.Empty
        If Not SwFile.FileExists(strFileName) Then
            strError = "The launch command file '" & strFileName & "' does not exist."
            Return strError
        End If
        Dim ini As New SwIniFile(strFileName)
        Me.AccountNumber = ini.ReadInteger(SECTION, "AccountNumber", 0)
        Me.AccountName = ini.ReadEntry(SECTION, "AccountName", "", False)
        Me.ProjectId = ini.ReadInteger(SECTION, "ProjectId", 0)
        Me.ProjectName = ini.ReadEntry(SECTION, "ProjectName", "", False)
        Me.NodeId = ini.ReadInteger(SECTION, "NodeId", 0)
        Me.NodeAlias = ini.ReadEntry(SECTION, "NodeAlias", "", False)
        Me.FileId = ini.ReadInteger(SECTION, "FileId", 0)
        Me.FileName = ini.ReadEntry(SECTION, "FileName", "", False)
        Me.SelectFileOnly = ini.ReadBoolean(SECTION, "SelectFileOnly", False)
        ' An absent key or a name that is not a member of the enum gives Undefined.
        Me.Checkout = ParseEnum(ini.ReadEntry(SECTION, "Checkout", "", False), CheckoutEnum.Undefined)
        Me.EmailFilePath = ini.ReadEntry(SECTION, "EmailFilePath", "", False)
        Me.LaunchSqlBackup = ini.ReadBoolean(SECTION, "LaunchSqlBackup", False)
        Me.LaunchDebugger = ini.ReadBoolean(SECTION, "LaunchDebugger", False)
        Me.LaunchedByService = ini.ReadBoolean(SECTION, "LaunchedByService", False)
        Me.CloudFunction = ParseEnum(ini.ReadEntry(SECTION, "CloudFunction", "", False), CloudFunctionType.None)
        Me.FileTempLocation = ini.ReadEntry(SECTION, "FileTempLocation", "", False)
        Me.UserId = ini.ReadInteger(SECTION, "UserId", 0)
        Me.TempProjectTitleText = ini.ReadEntry(SECTION, "TempProjectTitleText", "", False)
        Dim strConnectionString As String = ini.ReadEntry(SECTION, "ConnectionString", "", False)
        ' AccountNumber must already be loaded at this point, because it is copied into the new
        ' connection info. With no ConnectionString key, CompanyConnectionInfo keeps whatever
        ' value it had before the load.
        If strConnectionString <> String.Empty Then Me.CompanyConnectionInfo = New VeltaLiaCompanyConnectionInfo With {.CustomerAccountNumber = Me.AccountNumber, .ConnectionString = strConnectionString}
        Me.LaunchFileName = strFileName
        Return strError
    End Function

    ''' <summary>
    ''' Enum.TryParse matches names ignoring case and also accepts numeric text, so "2" read for
    ''' Checkout gives CheckoutAlways. Any text it rejects yields valDefault. The Structure
    ''' constraint is what Enum.TryParse requires of T.
    ''' </summary>
    Private Shared Function ParseEnum(Of T As Structure)(ByVal strValue As String, ByVal valDefault As T) As T
        Dim val As T
        If [Enum].TryParse(strValue, True, val) Then Return val
        Return valDefault
    End Function

    ''' <summary>
    ''' Asks whether opening the project should check it out; Cancel leaves Undefined.
    ''' </summary>
    Public Sub GetCheckoutValue()
        ' Closing the box counts as Cancel. Whatever the answer, the result overwrites any
        ' Checkout value loaded from the file.
        Select Case MessageBox.Show("Check out the project '" & Me.ProjectName & "' when it is opened?", "Checkout", MessageBoxButtons.YesNoCancel, MessageBoxIcon.Question)
            Case DialogResult.Yes : Me.Checkout = CheckoutEnum.CheckoutAlways
            Case DialogResult.No : Me.Checkout = CheckoutEnum.DoNotCheckout
            Case Else : Me.Checkout = CheckoutEnum.Undefined
        End Select
    End Sub

    ''' <summary>
    ''' The server project with ProjectId when it is positive, else the local-only project named
    ''' ProjectName. Nothing, with strError set, when there is none.
    ''' </summary>
    Public Function GetQtProject(ByRef strError As String) As VeltaLiaProject
        Dim project As VeltaLiaProject = Nothing
        ' A positive ProjectId selects the server lookup, and ProjectName is then not used for
        ' matching. A zero or negative ProjectId falls back to the local-only list.
        If Me.ProjectId > 0 Then
            Dim list As VeltaLiaProjectList = VeltaLiaProjectList.GetServerProjectList(strError)
            ' A failed fetch of the server list returns at once with that list's error, without
            ' the not-found message below.
            If strError <> String.Empty Then Return Nothing
            project = list.FindProjectById(Me.ProjectId)
        Else
            For Each p As VeltaLiaProject In VeltaLiaProjectList.GetLocalProjectList(VeltaLiaProjectLocale.LocalOnly)
                ' Names match ignoring case, and the first match wins.
                If String.Compare(p.ProjectName, Me.ProjectName, True) = 0 Then project = p : Exit For
            Next
        End If
        ' The message names ProjectName even when the search was by ProjectId.
        If project Is Nothing Then strError = "Unable to find the project '" & Me.ProjectName & "'."
        Return project
    End Function

End Class
