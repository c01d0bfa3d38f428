' Holds one DsApplicationGlobals and one DsProjectGlobals and builds database connections and
' commands from their paths. The constructor creates both. When it runs as the Designer Suite
' application, it also loads the ini settings, copies ecsts.dll from the install folder's System
' directory into the Windows system directory if it is absent, and then reads the license info.
' Each Get...Connection call returns a new connection, and each Get...Command opens one and
' returns its command, reporting errors through strError.
Imports System
Imports Aldenor
Imports Aldenor.Data
Imports Aldenor.IO

Public Class DsGlobals
    ''' <summary>
    ''' Shared instance slot; nothing in this class assigns it.
    ''' </summary>
    Public Shared Current As DsGlobals = Nothing

    Private mvarApplication As DsApplicationGlobals
    Public Property Application() As DsApplicationGlobals
        Get
            Return mvarApplication
        End Get
        Set(ByVal Value As DsApplicationGlobals)
            mvarApplication = Value
        End Set
    End Property

    Private mvarProject As DsProjectGlobals
    Public Property Project() As DsProjectGlobals
        Get
            Return mvarProject
        End Get
        Set(ByVal Value As DsProjectGlobals)
            mvarProject = Value
        End Set
    End Property

    Public tblFolderTypeTable As DsFolderTypeTable

    ''' <summary>
    ''' Passing False skips the ini load and the license step, leaving IniFile, ApplicationPath and
    ''' LicenseInfo unset; the ini-based dialog methods below need them.
    ''' </summary>
    Public Sub New(Optional ByVal boolIsDesignerSuiteApp As Boolean = True)
        MyBase.New()

        Application = New DsApplicationGlobals()
        Project = New DsProjectGlobals()

        If boolIsDesignerSuiteApp Then

            Application.LoadFromIniFile()

            Dim strClaptonFilePath As String = SwFile.FileSpecWithTrailingSlash(SwFile.WindowsSystemDirectory()) & "ecsts.dll"
            ' The file is copied only when it is missing, so an existing copy in the system
            ' directory is left as it is.
            If Not SwFile.FileExists(strClaptonFilePath) Then
                Dim strClaptonCachedFilePath As String = Application.ApplicationPath & "System\ecsts.dll"
                SwFile.FileCopy(strClaptonCachedFilePath, strClaptonFilePath, False)
            End If
            Application.LicenseInfo = Clapton.GetLicenseInfo()

        End If

    End Sub

    ''' <summary>
    ''' This is the only connection that sets a provider explicitly, OleDb for Access; its path
    ''' comes from the open project's Ds2FileFullPath.
    ''' </summary>
    Public Function GetDs2Connection() As SwDbConnection
        Dim connDs2 As SwDbConnection = New SwDbConnection(Project.Ds2FileFullPath)
        connDs2.NetProvider = SwDbNetProvider.AccessOleDb
        Return connDs2
    End Function

    Public Function GetDs2Command(ByRef strError As String) As SwDbCommand
        Dim connDs2 As SwDbConnection = GetDs2Connection()
        Return connDs2.Open(strError)
    End Function


    ''' <summary>
    ''' The path follows Project.UseTemporaryProjectDatabase, so changing that flag points new
    ''' connections at the other file.
    ''' </summary>
    Public Function GetProjectDbConnection() As SwDbConnection
        Return New SwDbConnection(Project.ProjectDbFullPath())
    End Function

    Public Function GetProjectDbCommand(ByRef strError As String) As SwDbCommand
        Dim connProjectDb As SwDbConnection = GetProjectDbConnection()
        Return connProjectDb.Open(strError)
    End Function

    Public Function GetPartsDbConnection() As SwDbConnection
        Return New SwDbConnection(Application.PartsDatabasePath)
    End Function

    Public Function GetPartsDbCommand(ByRef strError As String) As SwDbCommand
        Dim connPartsDb As SwDbConnection = GetPartsDbConnection()
        Return connPartsDb.Open(strError)
    End Function

    ''' <summary>
    ''' Once set, this overrides the part-properties database file for the whole process; empty
    ''' means the default is used.
    ''' </summary>
    Private Shared mvarPartPropsDbFileName As String = String.Empty

    Public Shared Sub SetPartPropsDbFileName(ByVal strPartsPropDbFileName As String)
        mvarPartPropsDbFileName = strPartsPropDbFileName
    End Sub

    ''' <summary>
    ''' Falls back to Db\Ds2005.mdb under SwFile.ApplicationPath(2); the ini-based
    ''' Application.PartPropsDatabasePath is not consulted here.
    ''' </summary>
    Public Shared Function GetPartPropsDbFileName() As String
        If mvarPartPropsDbFileName <> String.Empty Then
            Return mvarPartPropsDbFileName
        Else
            Return SwFile.ApplicationPath(2) & "\Db\Ds2005.mdb"
        End If
    End Function

    ''' <summary>
    ''' Form sizes are stored in and read from the same ini file that LoadFromIniFile opened.
    ''' </summary>
    Public Function SaveDialogParametersToIni(ByVal frm As System.Windows.Forms.Form) As String

        'exec standard procedure to work with user defined dialog scale
        Return Aldenor.Windows.Forms.SwForm.SaveFormSizeToIniFile(frm, Application.IniFile)

    End Function

    Public Function LoadDialogParametersFromIni(ByVal frm As System.Windows.Forms.Form) As String

        'exec standard procedure to work with user defined dialog scale
        Return Aldenor.Windows.Forms.SwForm.LoadFormSizeFromIniFile(frm, Application.IniFile)

    End Function

End Class
