' Holds the application-wide settings for the Dalvirix program and keeps each change in one of two
' stores chosen by Locale. The Windows build uses the INI file, and the web build uses the Users
' table row for UserAcctNumber. Callers reach the instance through the shared Current property,
' which falls back to a copy kept in the web session. The constructor assigns Locale before
' anything else, because the setters for region, language, units, discounts and customer fields
' branch on it to decide where to write. Discount multipliers and the user row load lazily and are
' cached in fields. Web writes update both the database and that cached row, while folder, PDF and
' proxy settings read the INI on each access.
Imports Aldenor.Types
Imports Aldenor.IO
Imports Aldenor.Data

Public Class DalvirixGlobals
    Inherits SwApplicationGlobals

    Public Const VERSION_NUMBER As String = "1.0.149"

    ''' <summary>
    ''' Selects the storage used by the persisting setters: Windows writes to the INI, Web writes to
    ''' the Users row.
    ''' </summary>
    Public Enum ApplicationLocale
        Windows = 1
        Web = 2
    End Enum

    Private Shared mvarCurrent As DalvirixGlobals
    ''' <summary>
    ''' The field is Shared, so a value assigned through the setter wins over the session copy for
    ''' every caller in the process.
    ''' </summary>
    Public Shared Property Current() As DalvirixGlobals
        Get
            If mvarCurrent IsNot Nothing Then Return mvarCurrent
            ' Otherwise it uses the copy kept in the session under "DalvirixGlobals". The
            ' result is Nothing outside a web request or when that key is unset.
            If System.Web.HttpContext.Current IsNot Nothing Then Return CType(System.Web.HttpContext.Current.Session("DalvirixGlobals"), DalvirixGlobals)
            Return Nothing
        End Get

        Set(value As DalvirixGlobals)
            mvarCurrent = value
        End Set
    End Property

    ''' <summary>
    ''' Not cached: the INI is read on every access, in both locales, and an absent entry gives
    ''' False.
    ''' </summary>
    Public ReadOnly Property DeveloperMode() As Boolean
        Get
            Return IniFile.ReadBoolean("Application", "DeveloperMode", False)
        End Get
    End Property

    ''' <summary>
    ''' Locale is assigned first because the Region, Language and unit setters called below check it
    ''' to choose between the INI and the Users table.
    ''' </summary>
    Public Sub New(ByVal intLocale As ApplicationLocale, ByVal boolSetAppPath As Boolean, ByVal strIniFileName As String, ByVal connDalvirix As SwDbConnection)
        MyBase.New(boolSetAppPath, strIniFileName)

        Me.Locale = intLocale
        Me.VersionNumber = VERSION_NUMBER
        Me.ApplicationTitle = "Dalvirix SelectPro"
        Me.DalvirixConnection = connDalvirix

        ' On Windows each setter below writes the parsed value straight back to the INI, so after
        ' construction the file holds an entry for every locale setting, whatever was parsed.
        If Me.Locale = ApplicationLocale.Windows Then
            Me.DalvirixConnection.Password = "<DB_PASSWORD>"

            ' Region is read before the units so that the unit fallbacks below can depend on it;
            ' Unknown is the fallback passed in for an empty or unparseable entry.
            Me.Region = SwEnum.Parse(Of DalvirixRegion)(Me.IniFile.ReadEntry("Locale", "Region", "", False), DalvirixRegion.Unknown)
            Me.Language = SwEnum.Parse(Of DalvirixLanguage)(Me.IniFile.ReadEntry("Locale", "Language", "", False), DalvirixLanguage.Unknown)
            Me.FlowUnits = SwEnum.Parse(Of DalvirixFlowUnit)(Me.IniFile.ReadEntry("Locale", "FlowUnits", "", False), DalvirixFlowUnit.Unknown)
            ' Example: Region AM with no FlowUnits entry gives GPM, while any other region,
            ' Unknown included, gives m3h; pressure below follows the same rule with psi and kPa.
            If Me.FlowUnits = DalvirixFlowUnit.Unknown Then
                If Me.Region = DalvirixRegion.AM Then
                    Me.FlowUnits = DalvirixFlowUnit.GPM
                Else
                    Me.FlowUnits = DalvirixFlowUnit.m3h
                End If
            End If
            Me.PressureUnits = SwEnum.Parse(Of DalvirixPressureUnit)(Me.IniFile.ReadEntry("Locale", "PressureUnits", "", False), DalvirixPressureUnit.Unknown)
            If Me.PressureUnits = DalvirixPressureUnit.Unknown Then
                If Me.Region = DalvirixRegion.AM Then
                    Me.PressureUnits = DalvirixPressureUnit.psi
                Else
                    Me.PressureUnits = DalvirixPressureUnit.kPa
                End If
            End If
            ' Exceptions are trapped unless the INI explicitly turns this off.
            Me.TrapExceptions = Me.IniFile.ReadBoolean("Application", "TrapExceptions", True)
        Else
            ' UserAcctNumber is still 0 here, so the Region lookup returns an empty string and the
            ' region becomes AM. The setter's database write also returns early for account 0.
            ' Language and units keep their field defaults of EN, GPM and psi.
            Me.Region = SwEnum.Parse(Of DalvirixRegion)(Me.CustomerInformationField("Region"), DalvirixRegion.AM)
        End If

    End Sub

    '---------------<  D E C L A R A T I O N S  >---------------

    Private mvarLocale As ApplicationLocale
    Public Property Locale() As ApplicationLocale
        Get
            Return mvarLocale
        End Get

        Set(ByVal value As ApplicationLocale)
            mvarLocale = value
        End Set
    End Property

    ''' <summary>
    ''' AM is only the field initial value, since both constructor branches assign Region.
    ''' </summary>
    Private mvarRegion As DalvirixRegion = DalvirixRegion.AM  ' Default
    Public Property Region() As DalvirixRegion
        Get
            Return mvarRegion
        End Get

        Set(ByVal value As DalvirixRegion)
            ' The field is updated before persisting, so the getter reflects the new value even
            ' when the web write is skipped for account 0.
            mvarRegion = value
            If Locale = ApplicationLocale.Windows Then
                Me.IniFile.WriteEntry("Locale", "Region", mvarRegion.ToString())
            Else
                SetWebUserAccountDatabaseField("Region", mvarRegion.ToString())
            End If
        End Set
    End Property

    Private mvarLanguage As DalvirixLanguage = DalvirixLanguage.EN  ' Default
    Public Property Language() As DalvirixLanguage
        Get
            Return mvarLanguage
        End Get

        Set(ByVal value As DalvirixLanguage)
            mvarLanguage = value
            If Locale = ApplicationLocale.Windows Then
                Me.IniFile.WriteEntry("Locale", "Language", mvarLanguage.ToString())
            Else
                SetWebUserAccountDatabaseField("Language", mvarLanguage.ToString())
            End If
        End Set
    End Property

    ''' <summary>
    ''' Example: Region AM and Language EN give "AM-EN".
    ''' </summary>
    Public Function RegionAndLanguage() As String
        Return Me.Region.ToString() & "-" & Me.Language.ToString()
    End Function

    Private mvarFlowUnits As DalvirixFlowUnit = DalvirixFlowUnit.GPM    ' Default
    Public Property FlowUnits() As DalvirixFlowUnit
        Get
            Return mvarFlowUnits
        End Get

        Set(ByVal value As DalvirixFlowUnit)
            mvarFlowUnits = value
            If Locale = ApplicationLocale.Windows Then
                Me.IniFile.WriteEntry("Locale", "FlowUnits", mvarFlowUnits.ToString())
            Else
                SetWebUserAccountDatabaseField("FlowUnits", mvarFlowUnits.ToString())
            End If
        End Set
    End Property

    ''' <summary>
    ''' A unit with no case here, Unknown included, yields an empty label; the pressure label below
    ''' does the same.
    ''' </summary>
    Public ReadOnly Property FlowUnitsText() As String
        Get
            Select Case FlowUnits
                Case DalvirixFlowUnit.GPM
                    Return "GPM"
                Case DalvirixFlowUnit.m3h
                    Return "m3/h"
                Case DalvirixFlowUnit.ls
                    Return "l/s"
                Case Else
                    Return String.Empty
            End Select
        End Get
    End Property

    Private mvarPressureUnits As DalvirixPressureUnit = DalvirixPressureUnit.psi    ' Default
    Public Property PressureUnits() As DalvirixPressureUnit
        Get
            Return mvarPressureUnits
        End Get

        Set(ByVal value As DalvirixPressureUnit)
            mvarPressureUnits = value
            If Locale = ApplicationLocale.Windows Then
                Me.IniFile.WriteEntry("Locale", "PressureUnits", mvarPressureUnits.ToString())
            Else
                SetWebUserAccountDatabaseField("PressureUnits", mvarPressureUnits.ToString())
            End If
        End Set
    End Property

    Public ReadOnly Property PressureUnitsText() As String
        Get
            Select Case PressureUnits
                Case DalvirixPressureUnit.psi
                    Return "psi"
                Case DalvirixPressureUnit.bar
                    Return "bar"
                Case DalvirixPressureUnit.kPa
                    Return "kPa"
                Case Else
                    Return String.Empty
            End Select
        End Get
    End Property

    ''' <summary>
    ''' The label follows the region, not the unit settings: AM gives Cv, and every other region,
    ''' Unknown included, gives Kv.
    ''' </summary>
    Public ReadOnly Property CvKvsUnitsText() As String
        Get
            Return If(Region = DalvirixRegion.AM, "Cv", "Kv")
        End Get
    End Property

    ''' <summary>
    ''' Kept in memory only; unlike the locale settings, it is never written to the INI or the
    ''' database.
    ''' </summary>
    Private mvarProjectIsDirty As Boolean
    Public Property ProjectIsDirty() As Boolean
        Get
            Return mvarProjectIsDirty
        End Get

        Set(ByVal value As Boolean)
            mvarProjectIsDirty = value
        End Set
    End Property

    Private mvarCurrentSaveAsFileName As String = String.Empty
    ''' <summary>
    ''' An empty string means the project has not been saved to a file, which makes
    ''' CurrentSchedulesFolder fall back to the Schedules folder.
    ''' </summary>
    Public Property SaveAsFullPath() As String
        Get
            Return mvarCurrentSaveAsFileName
        End Get

        Set(ByVal value As String)
            mvarCurrentSaveAsFileName = value
        End Set
    End Property

    Private mvarDalvirixConnection As SwDbConnection
    Public Property DalvirixConnection() As SwDbConnection
        Get
            Return mvarDalvirixConnection
        End Get

        Set(ByVal value As SwDbConnection)
            mvarDalvirixConnection = value
        End Set
    End Property

    Private mvarDalvirixUsersConnection As SwDbConnection
    Public Property DalvirixUsersConnection() As SwDbConnection
        Get
            Return mvarDalvirixUsersConnection
        End Get

        Set(ByVal value As SwDbConnection)
            mvarDalvirixUsersConnection = value
        End Set
    End Property

    Private mvarResourcesFolder As String = String.Empty
    ''' <summary>
    ''' The value -1 marks the multiplier as not yet loaded. The getter replaces it on first read
    ''' from the INI (Windows) or the Users row (Web), defaulting to 1 when neither holds a value.
    ''' </summary>
    Private mvarAirDiscountMultiplier As Double = -1    ' >1 means need to normalize
    Public Property AirDiscountMultiplier() As Double
        Get
            If mvarAirDiscountMultiplier = -1 Then
                If Locale = ApplicationLocale.Windows Then
                    mvarAirDiscountMultiplier = IniFile.ReadDouble("CustomerData", "DiscountAir", 1)
                Else
                    mvarAirDiscountMultiplier = GetWebUserAccountDatabaseFieldDouble("DiscountAir", 1)
                End If
            End If
            Return mvarAirDiscountMultiplier
        End Get

        Set(ByVal value As Double)
            ' Values above 1 are treated as percentages: 45 becomes 0.45, while 0.45 and 1 are
            ' stored unchanged. The normalized value, not the raw input, is what reaches the
            ' store.
            If value > 1 Then value /= 100
            mvarAirDiscountMultiplier = value
            If Locale = ApplicationLocale.Windows Then
                Me.IniFile.WriteEntry("CustomerData", "DiscountAir", value.ToString())
            Else
                SetWebUserAccountDatabaseField("DiscountAir", value)
            End If
        End Set
    End Property


    Private mvarWaterDiscountMultiplier As Double = -1    ' >1 means need to normalize
    Public Property WaterDiscountMultiplier() As Double
        Get
            ' Lazy load, using the same sources and default of 1 as the air multiplier.
            If mvarWaterDiscountMultiplier = -1 Then
                If Locale = ApplicationLocale.Windows Then
                    mvarWaterDiscountMultiplier = IniFile.ReadDouble("CustomerData", "DiscountWater", 1)
                Else
                    mvarWaterDiscountMultiplier = GetWebUserAccountDatabaseFieldDouble("DiscountWater", 1)
                End If
            End If
            Return mvarWaterDiscountMultiplier
        End Get

        Set(ByVal value As Double)
            ' Same percentage rule as the air multiplier: 30 is stored as 0.3.
            If value > 1 Then value /= 100
            mvarWaterDiscountMultiplier = value
            If Locale = ApplicationLocale.Windows Then
                Me.IniFile.WriteEntry("CustomerData", "DiscountWater", value.ToString())
            Else
                SetWebUserAccountDatabaseField("DiscountWater", value)
            End If
        End Set
    End Property

    ''' <summary>
    ''' The mode argument is not consulted, so every application mode returns the water multiplier.
    ''' </summary>
    Default Public ReadOnly Property DiscountMultiplier(ByVal intApplication As ValveApplicationMode) As Double
        Get
            Return WaterDiscountMultiplier
        End Get
    End Property

    Private mvarPdfFileList As PdfFileList
    Public Property PdfFileList() As PdfFileList
        Get
            Return mvarPdfFileList
        End Get

        Set(ByVal value As PdfFileList)
            mvarPdfFileList = value
        End Set
    End Property

    ''' <summary>
    ''' Zero means no account, which makes every web read return its default and every web write do
    ''' nothing.
    ''' </summary>
    Private mvarUserAcctNumber As Integer
    Public Property UserAcctNumber() As Integer
        Get
            Return mvarUserAcctNumber
        End Get

        Set(ByVal value As Integer)
            mvarUserAcctNumber = value
        End Set
    End Property

    Private mvarUserDataRow As DataRow
    Public Property UserDataRow() As DataRow
        Get
            If mvarUserDataRow Is Nothing Then
                ' Queried only for a positive account number. If no row comes back, the field
                ' stays Nothing and the next read queries again; the error text is discarded.
                If UserAcctNumber > 0 Then
                    Dim strError As String = String.Empty
                    Dim strSQL As String = "SELECT * FROM Users WHERE UserAcctNumber = " & UserAcctNumber
                    mvarUserDataRow = Me.DalvirixUsersConnection.ExecuteDataRow(strSQL, "Users", strError)
                End If
            End If
            Return mvarUserDataRow
        End Get

        Set(ByVal value As DataRow)
            mvarUserDataRow = value
        End Set
    End Property

    ''' <summary>
    ''' After a save, the result is the folder one level up from the project file; before any save,
    ''' it is the Schedules folder under the application path.
    ''' </summary>
    Public Function CurrentSchedulesFolder(ByVal boolIncludeTrailingSlash As Boolean) As String
        If SaveAsFullPath <> String.Empty Then
            Return SwFile.FileSpecGetParent(SaveAsFullPath, 1, boolIncludeTrailingSlash)
        Else
            Return SwFile.FileSpecWithTrailingSlash(SwFile.ApplicationPathWithTrailingSlash & "Schedules", boolIncludeTrailingSlash)
        End If
    End Function

    Public Function ExportFolder(ByVal boolIncludeTrailingSlash As Boolean) As String
        Return SwFile.FileSpecWithTrailingSlash(SwFile.ApplicationPathWithTrailingSlash & "Export", boolIncludeTrailingSlash)
    End Function

    Public Function ResourcesFolder(ByVal boolIncludeTrailingSlash As Boolean) As String
        ' A non-empty mvarResourcesFolder overrides the default Resources folder under the
        ' application path.
        If mvarResourcesFolder <> String.Empty Then Return SwFile.FileSpecWithTrailingSlash(mvarResourcesFolder, boolIncludeTrailingSlash)
        Return SwFile.FileSpecWithTrailingSlash(SwFile.ApplicationPathWithTrailingSlash & "Resources", boolIncludeTrailingSlash)

    End Function

    Public Property PdfFilesFolder() As String
        Get
            ' Read from the INI on every access, even for the Web locale; a blank entry gives the
            ' PDF folder under the application path.
            Dim strResult As String = Me.IniFile.ReadEntry("Paths", "PdfFiles", "", False)
            If strResult = String.Empty Then
                strResult = SwFile.FileSpecWithTrailingSlash(SwFile.ApplicationPathWithTrailingSlash & "PDF")
            End If
            Return strResult
        End Get

        Set(ByVal value As String)
            Me.IniFile.WriteEntry("Paths", "PdfFiles", value)
        End Set
    End Property

    ''' <summary>
    ''' Account 0 means no user, so nothing is written and an empty error is returned. The column
    ''' name is bracket-quoted with any ] doubled, and the value passes through SwString.StrSql.
    ''' </summary>
    Private Function SetWebUserAccountDatabaseField(ByVal strFieldName As String, ByVal strValue As String) As String

        Dim strError As String = String.Empty
        Dim strSQL As String

        If Me.UserAcctNumber = 0 Then Return strError
        strSQL = "UPDATE Users SET [" & strFieldName.Replace("]", "]]") & "] = " & SwString.StrSql(strValue) & " WHERE UserAcctNumber = " & Me.UserAcctNumber
        Me.DalvirixUsersConnection.ExecuteNonQuery(strSQL, strError)
        ' The cached row is updated as well, so later getters see the new value without
        ' re-querying. Reading UserDataRow here may itself run the lazy SELECT.
        If Me.UserDataRow IsNot Nothing Then Me.UserDataRow(strFieldName) = strValue

        Return strError

    End Function

    ''' <summary>
    ''' Same flow as the string overload, with the number formatted separately.
    ''' </summary>
    Private Function SetWebUserAccountDatabaseField(ByVal strFieldName As String, ByVal dblValue As Double) As String

        Dim strError As String = String.Empty
        Dim strSQL As String

        If Me.UserAcctNumber = 0 Then Return strError
        ' Invariant culture keeps the decimal separator a period, so 0.45 is sent as 0.45 even
        ' where the system culture writes 0,45.
        strSQL = "UPDATE Users SET [" & strFieldName.Replace("]", "]]") & "] = " & dblValue.ToString(System.Globalization.CultureInfo.InvariantCulture) & " WHERE UserAcctNumber = " & Me.UserAcctNumber
        Me.DalvirixUsersConnection.ExecuteNonQuery(strSQL, strError)
        If Me.UserDataRow IsNot Nothing Then Me.UserDataRow(strFieldName) = dblValue

        Return strError

    End Function

    ''' <summary>
    ''' Both readers return the caller's default for account 0 or when no Users row was found,
    ''' before looking at any column.
    ''' </summary>
    Private Function GetWebUserAccountDatabaseFieldString(ByVal strFieldName As String, ByVal strDefault As String) As String
        If Me.UserAcctNumber = 0 Then Return strDefault
        If UserDataRow Is Nothing Then Return strDefault
        Return SwDataRow.GetStringValue(UserDataRow, strFieldName, strDefault, "")
    End Function
    Private Function GetWebUserAccountDatabaseFieldDouble(ByVal strFieldName As String, ByVal dblDefault As Double) As Double
        If Me.UserAcctNumber = 0 Then Return dblDefault
        If Me.UserDataRow Is Nothing Then Return dblDefault
        Return SwDataRow.GetDoubleValue(UserDataRow, strFieldName, dblDefault, 0)
    End Function


    ''' <summary>
    ''' Calculated names are tried first. Other names go to the CustomerData section of the INI on
    ''' Windows, or to the Users column of the same name on the Web. The setter stores every name
    ''' the same way.
    ''' </summary>
    Public Property CustomerInformationField(strFieldName As String) As String
        Get
            Dim strResult As String = GetCalculatedCustomerInformationField(strFieldName)
            If strResult <> String.Empty Then Return strResult
            If Me.Locale = ApplicationLocale.Windows Then
                Return Me.IniFile.ReadEntry("CustomerData", strFieldName, "", False)
            Else
                Return GetWebUserAccountDatabaseFieldString(strFieldName, String.Empty)
            End If
        End Get
        Set(value As String)
            If Me.Locale = ApplicationLocale.Windows Then
                Me.IniFile.WriteEntry("CustomerData", strFieldName, value)
            Else
                SetWebUserAccountDatabaseField(strFieldName, value)
            End If
        End Set
    End Property


    ''' <summary>
    ''' Each part is fetched through CustomerInformationField, which calls back here once, gets an
    ''' empty string from Case Else, and then reads storage. The region comes from Current rather
    ''' than Me.
    ''' </summary>
    Private Function GetCalculatedCustomerInformationField(ByVal strFieldName As String) As String

        Select Case strFieldName
            Case "CustomerAddress3"
                ' Example: for AM, city Austin, state TX and zip 78701 give "Austin, TX  78701",
                ' while other regions join the parts with single spaces. With every part empty the
                ' separators remain, so the Address3 names never return an empty string.
                If Current.Region = DalvirixRegion.AM Then
                    Return Me.CustomerInformationField("CustomerCity") & ", " & Me.CustomerInformationField("CustomerState") & "  " & Me.CustomerInformationField("CustomerZip")
                Else
                    Return Me.CustomerInformationField("CustomerCity") & " " & Me.CustomerInformationField("CustomerState") & " " & Me.CustomerInformationField("CustomerZip")
                End If
            Case "CustomerAddress4"
                Return Me.CustomerInformationField("CustomerCountry")
            Case "DalvirixAddress3"
                If Current.Region = DalvirixRegion.AM Then
                    Return Me.CustomerInformationField("DalvirixCity") & ", " & Me.CustomerInformationField("DalvirixState") & "  " & Me.CustomerInformationField("DalvirixZip")
                Else
                    Return Me.CustomerInformationField("DalvirixCity") & " " & Me.CustomerInformationField("DalvirixState") & " " & Me.CustomerInformationField("DalvirixZip")
                End If
            Case "DalvirixAddress4"
                Return Me.CustomerInformationField("DalvirixCountry")
            Case Else
                Return String.Empty
        End Select

    End Function

    '------------------
    '    PDF files
    '------------------
    Public Function GetPdfFileLocalPath(ByVal strPdfFileName As String) As String
        '------------------------------------------------------------------------------
        '   First make sure we are working with the latest version on disk
        '------------------------------------------------------------------------------
        If Me.PdfFileList IsNot Nothing Then
            ' A file that is in the list is resolved by its entry, and the folder check below is
            ' skipped.
            Dim pdfFileListEntry As PdfFileListEntry = Me.PdfFileList.FindByPdfFileName(strPdfFileName)
            If pdfFileListEntry IsNot Nothing Then Return pdfFileListEntry.EnsureLatestAndGetFullPath()
        End If
        '------------------------------------------------------------------------------
        '   Make sure file is there
        '------------------------------------------------------------------------------
        Dim strPdfFullName As String = SwFile.FileSpecWithTrailingSlash(Me.PdfFilesFolder) & strPdfFileName
        If SwFile.FileExists(strPdfFullName) = True Then Return strPdfFullName
        Return String.Empty
    End Function

    ''' <summary>
    ''' Shows the not-found box when no path is returned; otherwise it shows a box only if
    ''' SwFile.ShowPdfFile reports an error. strError stays empty on the not-found path, so at most
    ''' one box appears.
    ''' </summary>
    Public Function ShowPdfFile(ByVal strPdfFileName As String) As Boolean
        Dim strError As String = String.Empty
        Dim strPdfFullName As String = Me.GetPdfFileLocalPath(strPdfFileName)
        If strPdfFullName = String.Empty Then
            System.Windows.Forms.MessageBox.Show("Unable to find or download '" & strPdfFileName & "'", Current.ApplicationTitle, System.Windows.Forms.MessageBoxButtons.OK, System.Windows.Forms.MessageBoxIcon.Error)
        Else
            strError = SwFile.ShowPdfFile(strPdfFullName)
        End If

        If strError <> String.Empty Then System.Windows.Forms.MessageBox.Show("Unable to find or download '" & strPdfFileName & "': " & strError, Current.ApplicationTitle, System.Windows.Forms.MessageBoxButtons.OK, System.Windows.Forms.MessageBoxIcon.Error)
    End Function

    ''' <summary>
    ''' Shows nothing itself. It returns the not-found text when no path is found, and an empty
    ''' string once printing has been started.
    ''' </summary>
    Public Function PrintPdf(ByVal strPdfFileName As String) As String
        Dim strError As String = String.Empty
        Dim strPdfFullName As String = Me.GetPdfFileLocalPath(strPdfFileName)
        If strPdfFullName = String.Empty Then
            strError = "Unable to find or download '" & strPdfFileName & "'"
        Else
            SwFile.PrintPdfFile(strPdfFullName)
        End If
        Return strError
    End Function

    ''' <summary>
    ''' The proxy settings live in the INI's WebProxy section in both locales and are read on every
    ''' access.
    ''' </summary>
    Public Property ProxyEnabled() As Boolean
        Get
            Return IniFile.ReadBoolean("WebProxy", "ProxyEnabled", False)
        End Get

        Set(ByVal value As Boolean)
            IniFile.WriteEntry("WebProxy", "ProxyEnabled", value.ToString)
        End Set
    End Property

    Public Property ProxyHost() As String
        Get
            Return IniFile.ReadEntry("WebProxy", "ProxyHost", "", False)
        End Get

        Set(ByVal value As String)
            IniFile.WriteEntry("WebProxy", "ProxyHost", value)
        End Set
    End Property

    Public Property ProxyPort() As Integer
        Get
            Return IniFile.ReadInteger("WebProxy", "ProxyPort", 80)
        End Get

        Set(ByVal value As Integer)
            IniFile.WriteEntry("WebProxy", "ProxyPort", value.ToString)
        End Set
    End Property

    ''' <summary>
    ''' Nothing means no proxy and is returned when the proxy is disabled or the host is blank. A
    ''' host with no ProxyPort entry uses port 80. The process's default credentials are attached so
    ''' that an authenticating proxy receives the current Windows login.
    ''' </summary>
    Public Function GetProxy() As System.Net.IWebProxy
        If ProxyEnabled = False Then Return Nothing
        Dim strHost As String = Me.ProxyHost
        If strHost = String.Empty Then Return Nothing
        Dim intPort As Integer = Me.ProxyPort
        Dim objProxy As New System.Net.WebProxy(strHost, intPort)
        objProxy.Credentials = System.Net.CredentialCache.DefaultCredentials
        Return objProxy
    End Function

End Class
