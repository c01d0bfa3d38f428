' Loads the program's settings from an ini file in the Windows directory and keeps the resulting
' folder paths, database paths and flags as public fields for the rest of the program.
' LoadFromIniFile must run before the other members are used. It creates IniFile and sets
' ApplicationPath, and every default path, the temp path and the template paths are built from
' ApplicationPath. Setting PartsDatabasePath also builds a new PartsDb for that file. Template
' names come first from the ini's templates section and otherwise from a built-in table.
Imports System
Imports Aldenor.Data
Imports Aldenor.IO

Public Class DsApplicationGlobals
    Public Const DsVersionString As String = "3.8.176"

    Public IniFile As SwIniFile
    Public ApplicationTitle As String = "Designer Suite 2005"
    Public ApplicationPath As String
    Public DefaultProjectsPath As String
    Public DsreReportPath As String
    Public LibraryPath As String


    Public DbManagerPath As String
    Public PdfPath As String


    Public ProfileDatabasePath As String
    ''' <summary>
    ''' Public backing field for PartsDatabasePath; assigning it directly changes the path without
    ''' rebuilding PartsDb.
    ''' </summary>
    Public mvarPartsDatabasePath As String
    Public PartPropsDatabasePath As String

    Public UserDatabasePath As String
    ''' <summary>
    ''' True when the ini file did not exist at the moment LoadFromIniFile checked for it.
    ''' </summary>
    Public IsFirstTimeLaunch As Boolean

    Public TrapExceptions As Boolean

    ''' <summary>
    ''' Filled by the DsGlobals constructor, and only when that constructor runs as the Designer
    ''' Suite application.
    ''' </summary>
    Public LicenseInfo As ClaptonInfo

    Public PartsDb As PartsDb

    Public SpawnedByAldenorStudo As Boolean = False
    Public ProjectExplorerForm As Aldenor.Applications.DesignerSuite.IProjectExplorerForm

    ''' <summary>
    ''' Every assignment replaces PartsDb with one built on the new path, so the path and the
    ''' PartsDb stay paired.
    ''' </summary>
    Public Property PartsDatabasePath() As String
        Get
            Return mvarPartsDatabasePath
        End Get
        Set(ByVal Value As String)
            mvarPartsDatabasePath = Value
            PartsDb = New PartsDb(Value)
        End Set
    End Property

    Public Sub LoadFromIniFile()

        Const DsIniFileName As String = "Designer Suite 2005.ini"

        Dim strIniFileSpec As String = SwFile.WindowsDirectory() & "\" & DsIniFileName
        IniFile = New SwIniFile(strIniFileSpec)
        ' The check reads the file on disk, so a missing ini file marks the first launch.
        IsFirstTimeLaunch = Not SwFile.FileExists(strIniFileSpec)

        ' InstallPath defaults to the running program's folder. Both are forced to end in a slash
        ' so each default below can be formed by appending a sub-folder, e.g. "C:\Ds\" &
        ' "Library".
        Dim strTempApplicationPath As String = SwFile.FileSpecWithTrailingSlash(IniFile.ReadEntry("application", "InstallPath", SwFile.FileSpecWithTrailingSlash(SwFile.ApplicationPath()), True))

        ApplicationPath = strTempApplicationPath
        SwFile.ApplicationPathSet(strTempApplicationPath)
        DefaultProjectsPath = SwFile.FileSpecWithTrailingSlash(IniFile.ReadEntry("application", "ProjectPath", strTempApplicationPath, True))
        DsreReportPath = SwFile.FileSpecWithTrailingSlash(IniFile.ReadEntry("application", "DsreReportPath", strTempApplicationPath & "Reports\Dsre", True))
        LibraryPath = SwFile.FileSpecWithTrailingSlash(IniFile.ReadEntry("application", "LibraryPath", strTempApplicationPath & "Library", True))
        DbManagerPath = SwFile.FileSpecWithTrailingSlash(IniFile.ReadEntry("application", "DbManagerPath", strTempApplicationPath & "DbManager", True))

        ' Seeds the Pdf section's LocalPath1 only when it is missing; the PdfPath read next comes
        ' from the application section with its own default.
        IniFile.WriteEntryIfNotFound("Pdf", "LocalPath1", strTempApplicationPath & "Pdf")
        PdfPath = SwFile.FileSpecWithTrailingSlash(IniFile.ReadEntry("application", "PdfPath", strTempApplicationPath & "Pdf", True))

        ProfileDatabasePath = IniFile.ReadEntry("database", "Profile", strTempApplicationPath & "Db\Explorer Profile.mdb", True)
        ' Goes through the property, so PartsDb is created here.
        PartsDatabasePath = IniFile.ReadEntry("database", "Parts", strTempApplicationPath & "Db\Parts.mdb", True)
        PartPropsDatabasePath = IniFile.ReadEntry("database", "PartProps", strTempApplicationPath & "Db\DS2005.mdb", True)
        UserDatabasePath = IniFile.ReadEntry("database", "User", strTempApplicationPath & "Db\DS2005 User.mdb", True)

        ' Only seeds the Explorer entry; no field in this class reads it.
        IniFile.WriteEntryIfNotFound("database", "Explorer", strTempApplicationPath & "Db\Explorer.mdb")

        TrapExceptions = IniFile.ReadBoolean("Application", "TrapExceptions", True)

        ' A missing user database is created by copying the template kept under the install
        ' folder's Templates\Databases.
        If Not SwFile.FileExists(UserDatabasePath) Then
            SwFile.FileCopy(ApplicationPath & "Templates\Databases\DS2005 User Template.mdb", UserDatabasePath, False)
        End If

        'Default settings for user properties

        IniFile.WriteEntryIfNotFound("misc", "mrucount", "4")
        IniFile.WriteEntryIfNotFound("misc", "TopParts", "0")
        IniFile.WriteEntryIfNotFound("misc", "TestedParts", "1")
        IniFile.WriteEntryIfNotFound("misc", "AutoUpdate", "True")
        IniFile.WriteEntryIfNotFound("misc", "IgnoreCache", "False")
        IniFile.WriteEntryIfNotFound("misc", "AutoScanVisioDrawings", "OnSave")
        IniFile.WriteEntryIfNotFound("misc", "AutoScanVisioDrawingsPrompt", "False")

    End Sub

    ''' <summary>
    ''' Returns the ini's templates entry for strDocName unless boolGetDefault is True or the entry
    ''' is empty; otherwise it falls back to the built-in table, and unknown names give "". Only
    ''' built-in values that begin with a backslash are joined to the install folder, so with
    ''' ApplicationPath "C:\Ds\" the name "toc" gives
    ''' "C:\Ds\Templates\Visio\DS2005_Table_Of_Contents.vsd". Ini values are returned unchanged.
    ''' </summary>
    Public Function GetTemplateFileName(ByRef strDocName As String, Optional ByRef boolGetDefault As Boolean = False) As String

        Dim strFileName As String = ""

        If Not boolGetDefault Then
            strFileName = IniFile.ReadEntry("templates", strDocName, "", False)
        End If

        If strFileName = "" Then

            ' Matching goes through LCase, so "TOC" and "toc" pick the same entry.
            Select Case LCase(strDocName)
                Case "blankdrawing"
                    strFileName = "\Templates\Blanks\BlankDS2000.vsd"
                Case "blankforupdate"
                    strFileName = "\Templates\Blanks\BlankDS2000.vsd"

                Case "toc"
                    strFileName = "\Templates\Visio\DS2005_Table_Of_Contents.vsd"
                Case "systembom"
                    strFileName = "\Templates\Visio\DS2000_System_BOM.vsd"
                Case "totalbom"
                    strFileName = "\Templates\Visio\DS2000_Total_BOM.vsd"
                Case "excelbom"
                    strFileName = "\Templates\Spreadsheets\BOM.xls"
                Case "valvedetails"
                    strFileName = "\Templates\Visio\BlankVlvDetail.vsd"

                Case "valvewizard"
                    strFileName = "\Templates\Spreadsheets\Valve Schedule.xls"
                Case "airflow"
                    strFileName = "\Templates\Spreadsheets\Air Flow Schedule.xls"
                Case "dampers"
                    strFileName = "\Templates\Spreadsheets\Damper Schedule.xls"

                ' These two entries hold font sizes rather than paths; because they have no
                ' leading backslash they are returned as plain text.
                Case "bomfontsizeheading"
                    strFileName = "12"
                Case "bomfontsizedetail"
                    strFileName = "8"

                Case "pdfreport"
                    strFileName = "\Templates\Spreadsheets\PdfReport.xls"
                Case "pdfreportonpartsdatabase"
                    strFileName = "\Templates\Spreadsheets\PdfReportOnPartsDatabase.xls"

                Case Else
                    strFileName = ""
            End Select

            ' Removing the install folder's trailing slash avoids a doubled separator when the
            ' relative name, which starts with one, is appended.
            If strFileName <> "" AndAlso Left(strFileName, 1) = "\" Then
                strFileName = SwFile.FileSpecNoTrailingSlash(ApplicationPath) & strFileName
            End If
        End If

        Return strFileName
    End Function

    ''' <summary>
    ''' Stores the name under the templates section, where GetTemplateFileName looks first; the
    ''' return value is always an empty string.
    ''' </summary>
    Public Function SetTemplateFileName(ByRef strDocName As String, ByRef strFileName As String) As String
        IniFile.WriteEntry("templates", strDocName, strFileName)
        Return ""
    End Function

    ''' <summary>
    ''' Relies on ApplicationPath already ending in a slash, which LoadFromIniFile ensures.
    ''' </summary>
    Public Function TempFilePath() As String
        Return ApplicationPath & "Temp\"
    End Function

    Public Function PreferredPartsTextFile() As String
        Return ApplicationPath & "Db\Preferred Parts.txt"
    End Function


End Class
