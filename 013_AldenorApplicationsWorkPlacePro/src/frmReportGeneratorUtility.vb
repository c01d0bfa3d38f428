' Builds Excel reports from database data through a DseReport template and keeps the form's
' settings in XML files with the .wpr extension. There are two query modes. The SQL query mode
' feeds one query's DataTable into the template. The report set mode joins several log tables on
' TStamp for each defined report, renders each one through its own widened copy of the template,
' and gathers the resulting sheets into one workbook. GenerateReport then saves that workbook,
' optionally prints it, and optionally e-mails it zipped, before showing Excel to the user or
' quitting it. A host calls Initialize first to pass in its configuration and, optionally, a file
' to load and auto-run. IsDirty is set by the change handlers and cleared after a reset, load or
' save, and it drives the save prompt before New, Open, Exit and closing.
Option Strict On
Option Explicit On 

Imports Aldenor.Data
Imports Aldenor.IO
Imports Aldenor.Office
Imports Aldenor.Office.DseReports
Imports Aldenor.Types
Imports Aldenor.Xml
Imports System.IO
Imports System.Reflection
Imports System.Xml
Imports Excel = Microsoft.Office.Interop.Excel

Public Class frmReportGeneratorUtility

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()
    End Sub

#Region "Constants and Enumerations"
    ''' <summary>
    ''' Each value indexes the six-slot SampleColumns array, so TStamp is slot 0 and the five value
    ''' kinds are slots 1 to 5. CreateCustomTemplate loops over slots 1 to 5 only, so adding or
    ''' reordering members changes which columns get cleared.
    ''' </summary>
    Private Enum SampleColumnType
        TStamp
        [Integer]
        Analog
        [String]
        Binary
        MultiState
    End Enum

#End Region

#Region "Member Variables"
    ' IMPORTANT!
    ' Any new variables added to this form MUST be
    ' saved & loaded to WPX file, & ResetUtility() function must be updated
    Private mvarWpxFileName As String
    ''' <summary>
    ''' Set to True by every control-change handler and cleared after a reset, load or save.
    ''' PromptToSaveWpxIfDirty reads it to decide whether to ask about saving.
    ''' </summary>
    Private mvarIsDirty As Boolean
    ''' <summary>
    ''' Stays Nothing until the user picks a database or a loaded file supplies one. mnuRun_Popup
    ''' will not enable generation while it is Nothing.
    ''' </summary>
    Private mvarDbConnection As SwDbConnection
    ''' <summary>
    ''' A Collection of ReportSetReport objects, each holding its own Collection of ReportSetTable.
    ''' Like all VB Collections, these are indexed from 1.
    ''' </summary>
    Private mvarReportSet As Collection
    ''' <summary>
    ''' Created on first use by btnDefineReportSets_Click, reused for later edits, and disposed in
    ''' Form_Closing.
    ''' </summary>
    Private mfrmReportSets As frmReportSets
    ''' <summary>
    ''' Incremented once per custom template so that each duplicated sheet gets a distinct name.
    ''' ResetUtility does not touch it, so numbering keeps rising across runs in the same form
    ''' instance.
    ''' </summary>
    Private mintCustomTemplateID As Long
    Private mvarTempDirectory As String    ' Path is initialized by client app
    Private mvarEmailWebServiceUrl As String    ' Path is initialized by client app
    ''' <summary>
    ''' Default relay that applies when the host passes an empty server; the SmtpServer setter
    ''' ignores empty values, so this initial value survives.
    ''' </summary>
    Private mvarSmtpServer As String = "smtp.mailrelay.example"
    Private mvarClaptonAccountNumber As Integer
    Private mvarClaptonMachineCode As String

#End Region

#Region "Properties"
    ''' <summary>
    ''' Holds the last file name loaded or saved. The Open and Save dialogs use it as their starting
    ''' file name.
    ''' </summary>
    Public Property WpxFileName() As String
        Get
            Return mvarWpxFileName
        End Get
        Set(ByVal Value As String)
            mvarWpxFileName = Value
        End Set
    End Property

    Public Property IsDirty() As Boolean
        Get
            Return mvarIsDirty
        End Get
        Set(ByVal Value As Boolean)
            mvarIsDirty = Value
        End Set
    End Property

    Public Property TempDirectory() As String
        Get
            Return mvarTempDirectory
        End Get
        Set(ByVal Value As String)
            mvarTempDirectory = Value
        End Set
    End Property

    ''' <summary>
    ''' Assigning Nothing is allowed and skips the syntax flag. ResetUtility relies on this to clear
    ''' the connection.
    ''' </summary>
    Public Property DbConnection() As SwDbConnection
        Get
            Return mvarDbConnection
        End Get
        Set(ByVal Value As SwDbConnection)
            mvarDbConnection = Value
            If Not Value Is Nothing Then mvarDbConnection.SqlSyntaxFlags = SqlSyntaxFlags.NoAsKeyword     ' Oracle doesn't like "AS" syntax, which is the default
        End Set
    End Property

    ''' <summary>
    ''' The getter falls back to "SQLQUERY" when neither option is checked. The setter is
    ''' case-insensitive, so "reportset" selects the report set option and any unrecognised text
    ''' selects SQL query. Either way it then refreshes which group box is enabled.
    ''' </summary>
    Public Property QueryType() As String
        Get
            If optLogReportSet.Checked Then
                Return "REPORTSET"
            ElseIf optSqlQuery.Checked Then
                Return "SQLQUERY"
            Else
                Return "SQLQUERY"
            End If

        End Get
        Set(ByVal Value As String)
            Select Case Value.ToUpper
                Case "REPORTSET"
                    optLogReportSet.Checked = True

                Case "SQLQUERY"
                    optSqlQuery.Checked = True

                Case Else
                    optSqlQuery.Checked = True

            End Select
            EnableQueryTypeControls()
        End Set
    End Property

    ''' <summary>
    ''' The setter refreshes the summary text box. Nothing shows "(no reports defined)", and
    ''' otherwise the box shows the report count.
    ''' </summary>
    Public Property ReportSet() As Collection
        Get
            Return mvarReportSet
        End Get
        Set(ByVal Value As Collection)
            mvarReportSet = Value
            UpdateReportSetTextbox()
        End Set
    End Property

    ''' <summary>
    ''' Behaves like QueryType. The getter only ever returns "ABSOLUTE" or "NDAYS", and an unknown
    ''' value given to the setter selects the N-days option.
    ''' </summary>
    Public Property DateRangeType() As String
        Get
            If optReportSetDatesAbsolute.Checked Then
                Return "ABSOLUTE"
            ElseIf optReportSetDatesNDays.Checked Then
                Return "NDAYS"
            Else
                Return "NDAYS"
            End If
        End Get
        Set(ByVal Value As String)
            Select Case Value.ToUpper
                Case "ABSOLUTE"
                    optReportSetDatesAbsolute.Checked = True

                Case "NDAYS"
                    optReportSetDatesNDays.Checked = True

                Case Else
                    optReportSetDatesNDays.Checked = True
            End Select
            EnableQueryTypeControls()
        End Set
    End Property

    Public Property CustomTemplateID() As Long
        Get
            Return Me.mintCustomTemplateID
        End Get
        Set(ByVal Value As Long)
            Me.mintCustomTemplateID = Value
        End Set
    End Property

    Public Property EmailWebServiceUrl() As String
        Get
            Return mvarEmailWebServiceUrl
        End Get
        Set(ByVal Value As String)
            mvarEmailWebServiceUrl = Value
        End Set
    End Property

    ''' <summary>
    ''' Empty input is ignored. Under VB string comparison Nothing also equals String.Empty, so
    ''' passing Nothing keeps the current server as well.
    ''' </summary>
    Public Property SmtpServer() As String
        Get
            Return mvarSmtpServer
        End Get
        Set(ByVal Value As String)
            If Value <> System.String.Empty Then mvarSmtpServer = Value
        End Set
    End Property

    Public Property ClaptonAccountNumber() As Integer
        Get
            Return mvarClaptonAccountNumber
        End Get
        Set(ByVal Value As Integer)
            mvarClaptonAccountNumber = Value
        End Set
    End Property

    Public Property ClaptonMachineCode() As String
        Get
            Return mvarClaptonMachineCode
        End Get
        Set(ByVal Value As String)
            mvarClaptonMachineCode = Value
        End Set
    End Property

#End Region

#Region " Initialization and Shutdown "

    ''' <summary>
    ''' If the user cancels the save prompt, or cancels or fails the save it leads to, the close is
    ''' aborted and the dialog is kept.
    ''' </summary>
    Private Sub Form_Closing(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles MyBase.Closing
        If PromptToSaveWpxIfDirty() Then
            e.Cancel = True
        Else
            ' The report-set dialog is kept between uses, so it is disposed here together with the
            ' main form.
            If Not mfrmReportSets Is Nothing Then mfrmReportSets.Dispose()
        End If
    End Sub

    ''' <summary>
    ''' Order matters here. Configuration is stored first, then the form is reset and the controls
    ''' are enabled, and only then is the file loaded, so fields missing from the file keep their
    ''' reset defaults. A load error is shown and returned only in interactive mode. In auto-run
    ''' mode the code carries on and still generates the report if the loaded parameters pass the
    ''' run-menu check. In that mode nothing is shown, and Excel is quit afterwards.
    ''' </summary>
    Public Function Initialize(ByVal strWpxFileName As String, ByVal boolAutoRun As Boolean, ByVal strEmailWebServiceUrl As String, ByVal strSmtpServer As String, ByVal intClaptonAccountNumber As Integer, ByVal strClaptonMachineCode As String, ByVal strTempDirectory As String, ByVal strApplicationTitle As String) As String
        ' ---------------------------------------------------------------------------------
        ' DESCRIPTION:
        '   Initializes the form for display.  Opens the file if file is passed in;
        '   starts the run if in auto-run mode.
        ' ASSUMES:
        '   !- If file is passed in, it is guaranteed to exist -!
        ' ARGS:
        '   strWpxFileName  - IN/REQUIRED:  WPX Saved Settings File
        '   boolAutoRun     - IN/REQUIRED:  TRUE if in auto-run mode; FALSE if not
        ' RETURNS:
        '   Error text; "" returns on success
        ' ---------------------------------------------------------------------------------
        Dim strError As String

        ' The title is stored globally before any dialog is built, because the Open and Save
        ' dialogs read it for their titles and filters.
        gOemEdition.ApplicationTitle = strApplicationTitle
        Text = strApplicationTitle & " - Report Generator Utility"

        EmailWebServiceUrl = strEmailWebServiceUrl
        SmtpServer = strSmtpServer
        ClaptonAccountNumber = intClaptonAccountNumber
        ClaptonMachineCode = strClaptonMachineCode
        TempDirectory = strTempDirectory

        ResetUtility()
        EnableQueryTypeControls()

        If strWpxFileName <> "" Then
            strError = OpenWpxFile(strWpxFileName)
            If strError <> "" AndAlso Not boolAutoRun Then
                MessageBox.Show(strError, "Unable to Load File", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                Return strError
            End If
        End If

        ' Loading writes to controls whose change handlers set IsDirty. Clearing it here means a
        ' freshly opened file does not trigger a save prompt.
        IsDirty = False

        If boolAutoRun Then
            ' The run-menu popup handler is called directly so that auto-run uses the same
            ' minimum-parameter check that enables the Generate Report menu item.
            mnuRun_Popup(Nothing, Nothing)
            If mnuRunGenerateReport.Enabled Then
                Dim ml As SwMessageCollection
                ml = GenerateReport(False)
            End If
        End If

        Return strError
    End Function

#End Region

#Region " File Open/Save "

    ''' <summary>
    ''' Restores every setting to its default. The date pickers are set to run from midnight one day
    ''' back until one minute before the end of today. Every text write fires the change handler and
    ''' sets IsDirty again, which is why callers clear IsDirty after calling this.
    ''' </summary>
    Private Sub ResetUtility()
        IsDirty = False

        DbConnection = Nothing
        txtLocalDatabase.Text = ""

        txtSqlQuery.Text = "SELECT * FROM "
        txtTemplateFilename.Text = ""
        txtOutputFilename.Text = ""

        txtEmailTo.Text = ""
        txtEmailFrom.Text = ""
        txtEmailSubject.Text = ""
        txtEmailAttachmentFilename.Text = ""

        txtLogReportSet.Text = ""
        ' Going through the property overwrites the text box that was just cleared with "(no
        ' reports defined)".
        ReportSet = Nothing
        QueryType = "SQLQUERY"

        cbxJoinType.Text = "LEFT"
        txtReportSetDatesNDays.Text = "2"
        dtpFrom.Value = Now.Date.AddDays(-1)
        dtpTo.Value = Now.Date.AddDays(1).AddMinutes(-1)

        chkAutoPrintReport.Checked = False
    End Sub

    ''' <summary>
    ''' Writes the settings as hand-built XML: wputilities, then moduledata, then an optional
    ''' localdatabase element, reportparameters, emailreport and an optional reportset. LoadWpxFile
    ''' reads back these same element and attribute names, so they must change together. Only a
    ''' failure to create the file produces error text here.
    ''' </summary>
    Public Function SaveWpxFile(ByVal strWpxFileName As String) As String
        ' ---------------------------------------------------------------------------------
        ' DESCRIPTION:
        '   Saves the current settings to the passed-in WPX file
        ' ARGS:
        '   strWpxFileName  - IN    - WPX File to save to
        ' RETURNS:
        '   Error text; "" returns on success
        ' ---------------------------------------------------------------------------------
        Dim fOut As TextWriter
        Try
            ' File.CreateText creates the file or overwrites an existing one, so an earlier save
            ' to the same name is replaced.
            fOut = File.CreateText(strWpxFileName)
        Catch ex As Exception
            Return "Unable to save to '" & strWpxFileName & ": " & ex.Message
        End Try

        fOut.WriteLine("<?xml version=""1.0""?>")
        fOut.WriteLine("<wputilities version=""2.0"" xmlns=""WprFile.xsd"" >")
        fOut.WriteLine("    <moduledata module=""reportgenerator"" version=""2.0"">")

        If Not DbConnection Is Nothing Then
            fOut.WriteLine("        " & DbConnection.SaveToXmlString("localdatabase"))
        End If

        fOut.Write("        <reportparameters ")
        SwXml.EmitAttribute(fOut, "querytype", Me.QueryType, False)
        ' The query text and the e-mail subject are passed through StrXml before being emitted.
        ' The file names and addresses are emitted as typed.
        SwXml.EmitAttribute(fOut, "sqlquery", SwString.StrXml(txtSqlQuery.Text), False)
        SwXml.EmitAttribute(fOut, "templatefilename", txtTemplateFilename.Text, False)
        SwXml.EmitAttribute(fOut, "outputfilename", txtOutputFilename.Text, False)
        SwXml.EmitAttributeBoolean(fOut, "autoprint", chkAutoPrintReport.Checked)
        fOut.WriteLine(" />")

        fOut.Write("        <emailreport ")
        SwXml.EmitAttribute(fOut, "to", txtEmailTo.Text, False)
        SwXml.EmitAttribute(fOut, "from", txtEmailFrom.Text, False)
        SwXml.EmitAttribute(fOut, "subject", SwString.StrXml(txtEmailSubject.Text), False)
        SwXml.EmitAttribute(fOut, "attachment", txtEmailAttachmentFilename.Text, False)
        fOut.WriteLine(" />")

        ' The reportset element is written only when at least one report exists. When it is
        ' absent, LoadWpxFile leaves ReportSet as the caller's reset left it.
        If Not ReportSet Is Nothing AndAlso ReportSet.Count > 0 Then
            fOut.Write("        <reportset")
            SwXml.EmitAttribute(fOut, "jointype", cbxJoinType.Text, False)
            ' The dates are written with Date.ToString, which uses the current culture's default
            ' format. LoadWpxFile reads them back with GetAttributeDate.
            SwXml.EmitAttribute(fOut, "to", dtpTo.Value.ToString, False)
            SwXml.EmitAttribute(fOut, "from", dtpFrom.Value.ToString, False)
            SwXml.EmitAttribute(fOut, "daterangetype", DateRangeType, False)
            SwXml.EmitAttribute(fOut, "ndays", SwDouble.Parse(txtReportSetDatesNDays.Text, 1).ToString, False)
            ' The join tolerance is written as a double, but GenerateReportSet reads the text box
            ' with SwInteger.Parse when it builds the query.
            SwXml.EmitAttribute(fOut, "nseconds", SwDouble.Parse(txtReportSetJoinNSeconds.Text, 1).ToString, False)
            fOut.WriteLine(" >")

            Dim rep As ReportSetReport
            Dim tbl As ReportSetTable
            ' Each report becomes a report element carrying its title, with one table element per
            ' table. The log type is written as its enum member name, which LoadWpxFile turns back
            ' into a value with Enum.Parse.
            For Each rep In ReportSet
                fOut.Write("            <report ")
                Aldenor.Xml.SwXml.EmitAttribute(fOut, "title", Aldenor.Types.SwString.StrXml(rep.ReportTitle), False)
                fOut.WriteLine(" >")

                If Not rep.Tables Is Nothing AndAlso rep.Tables.Count > 0 Then
                    For Each tbl In rep.Tables
                        fOut.Write("                <table ")
                        Aldenor.Xml.SwXml.EmitAttribute(fOut, "name", Aldenor.Types.SwString.StrXml(tbl.TableName), False)
                        Aldenor.Xml.SwXml.EmitAttribute(fOut, "heading", Aldenor.Types.SwString.StrXml(tbl.ColumnHeading), False)
                        Aldenor.Xml.SwXml.EmitAttribute(fOut, "logtype", Aldenor.Types.SwString.StrXml(tbl.LogType.ToString), False)
                        fOut.WriteLine(" />")
                    Next
                End If

                fOut.WriteLine("            </report>")
            Next

            fOut.WriteLine("        </reportset>")
        End If

        fOut.WriteLine("    </moduledata>")
        fOut.WriteLine("</wputilities>")

        ' Closing the writer flushes the XML to disk. Only after that is the form marked clean.
        fOut.Close()
        IsDirty = False

    End Function

    ''' <summary>
    ''' Validates the file against WprFile.xsd before reading it. Each section that is present
    ''' overwrites the matching controls, and missing sections leave the controls unchanged, so
    ''' callers reset the form first. Any error text from loading the database connection is
    ''' returned at the end, even though the rest of the file is still applied.
    ''' </summary>
    Public Function LoadWpxFile(ByVal strWpxFileName As String) As String
        ' ---------------------------------------------------------------------------------
        ' DESCRIPTION:
        '   Loads settings from the passed-in WPX file
        ' ARGS:
        '   strWpxFileName  - IN/REQUIRED:  WPX file to read settings from
        ' RETURNS:
        '   Error text; "" returns on success
        ' ---------------------------------------------------------------------------------

        Dim docWpx As XmlDocument, elemModule As XmlElement
        Dim xr As New SwXmlReader
        Dim strError As String

        ' The schema is resolved against the calling assembly. If validation fails, the method
        ' returns at once and neither the controls nor WpxFileName change.
        docWpx = xr.LoadAndValidate(strWpxFileName, "WprFile.xsd", System.Reflection.Assembly.GetCallingAssembly, strError)
        If strError <> "" Then
            Return "Unable to load '" & strWpxFileName & "': " & strError
        End If

        elemModule = SwXml.FindChildElementByName(docWpx.DocumentElement, "moduledata", False)


        Dim elem As XmlElement
        elem = SwXml.FindChildElementByName(elemModule, "localdatabase", False)
        If Not elem Is Nothing Then
            ' LoadXml may put its error text into strError. The controls below are still filled,
            ' and that text becomes this method's return value.
            DbConnection = SwDbConnection.LoadXml(elem, strError)
            If Not DbConnection Is Nothing Then txtLocalDatabase.Text = DbConnection.ToString
        End If

        elem = SwXml.FindChildElementByName(elemModule, "reportparameters", False)
        If Not elem Is Nothing Then
            ' QueryType is set before the other values so the correct group box is enabled while
            ' they load.
            QueryType = SwXml.GetAttributeValue(elem, "querytype", "")
            txtSqlQuery.Text = SwXml.GetAttributeValue(elem, "sqlquery", "")
            txtTemplateFilename.Text = SwXml.GetAttributeValue(elem, "templatefilename", "")
            txtOutputFilename.Text = SwXml.GetAttributeValue(elem, "outputfilename", "")
            chkAutoPrintReport.Checked = SwXml.GetAttributeBoolean(elem, "autoprint", False)
        End If

        elem = SwXml.FindChildElementByName(elemModule, "emailreport", False)
        If Not elem Is Nothing Then
            txtEmailTo.Text = SwXml.GetAttributeValue(elem, "to", "")
            txtEmailFrom.Text = SwXml.GetAttributeValue(elem, "from", "")
            txtEmailSubject.Text = SwXml.GetAttributeValue(elem, "subject", "")
            txtEmailAttachmentFilename.Text = SwXml.GetAttributeValue(elem, "attachment", "")
        End If

        Dim elemReportSet As XmlElement
        elemReportSet = SwXml.FindChildElementByName(elemModule, "reportset", False)
        If Not elemReportSet Is Nothing Then
            cbxJoinType.Text = SwXml.GetAttributeValue(elemReportSet, "jointype", "")
            ' The value goes through GetAttributeDouble with 1 as its second argument before being
            ' turned back into text.
            txtReportSetJoinNSeconds.Text = SwXml.GetAttributeDouble(elemReportSet, "nseconds", 1).ToString

            DateRangeType = SwXml.GetAttributeValue(elemReportSet, "daterangetype", "")
            ' This reads the property back, and the property is normalised. For example,
            ' daterangetype="" makes the setter select N days, the getter then returns "NDAYS",
            ' and ndays is loaded with 2 as its fallback.
            Select Case DateRangeType
                Case "ABSOLUTE"
                    Dim datTo As Date, datFrom As Date
                    datTo = SwXml.GetAttributeDate(elemReportSet, "to", SwDate.EmptyDate)
                    ' SwDate.EmptyDate acts as a sentinel for a missing or unreadable attribute,
                    ' and in that case the picker keeps its current value.
                    If Not datTo = SwDate.EmptyDate Then dtpTo.Value = datTo
                    datFrom = SwXml.GetAttributeDate(elemReportSet, "from", SwDate.EmptyDate)
                    If Not datFrom = SwDate.EmptyDate Then dtpFrom.Value = datFrom

                Case "NDAYS"
                    txtReportSetDatesNDays.Text = SwXml.GetAttributeDouble(elemReportSet, "ndays", 2).ToString

            End Select

            ' A fresh collection is built. Every child element of reportset is taken as a report,
            ' and every child of a report is taken as a table, without checking element names.
            Dim c As New Collection
            For Each elemReport As XmlElement In SwXml.GetChildElements(elemReportSet)
                Dim r As New ReportSetReport
                r.ReportTitle = Aldenor.Xml.SwXml.GetAttributeValue(elemReport, "title", "")
                r.Tables = New Collection
                c.Add(r)

                For Each elemTable As XmlElement In SwXml.GetChildElements(elemReport)
                    Dim t As New ReportSetTable
                    t.TableName = Aldenor.Xml.SwXml.GetAttributeValue(elemTable, "name", "")
                    t.ColumnHeading = Aldenor.Xml.SwXml.GetAttributeValue(elemTable, "heading", "")
                    ' A missing or unknown logtype makes Enum.Parse throw. The empty Catch then
                    ' leaves t.LogType as the new ReportSetTable holds it, and loading continues.
                    Try
                        t.LogType = CType([Enum].Parse(GetType(LogType), Aldenor.Xml.SwXml.GetAttributeValue(elemTable, "logtype", "")), LogType)
                    Catch
                    End Try
                    r.Tables.Add(t)
                Next
            Next

            ' Assigning through the property also refreshes the report-count text box.
            ReportSet = c
        End If

        WpxFileName = strWpxFileName
        Return strError
    End Function


    Private Sub mnuFile_Popup(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnuFile.Popup
        ' Nothing to do here... keeping it here temporarily as a hook
    End Sub


    ''' <summary>
    ''' If the user cancels the save prompt, the current settings stay on screen. Otherwise the form
    ''' is reset, and IsDirty is cleared again because the reset's control writes set it.
    ''' </summary>
    Private Sub mnuFileNew_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuFileNew.Click
        If PromptToSaveWpxIfDirty() Then Exit Sub
        ResetUtility()
        IsDirty = False
    End Sub

    ''' <summary>
    ''' A thin wrapper around LoadWpxFile. On failure, whatever was loaded before the error stays in
    ''' the controls for the user to correct.
    ''' </summary>
    Private Function OpenWpxFile(ByVal strWpxFileName As String) As String
        ' ---------------------------------------------------------------------------------
        ' DESCRIPTION:
        '   Loads the passed-in WPX file into the form
        ' ARGS:
        '   strWpxFileName  - IN    - WPX File to open
        ' RETURNS:
        '   Error text; "" returns on success
        ' ---------------------------------------------------------------------------------

        Dim strError As String
        strError = LoadWpxFile(strWpxFileName)

        If strError = "" Then
            ' Nothing to do here; just sit around & wait for the user to tell us
            ' to eXit or start a Section
        Else
            ' Leave it to the user what to do from here; (s)he can fix it here
            ' if (s)he wants
        End If

        Return strError
    End Function

    ''' <summary>
    ''' The form is reset before the dialog opens, so cancelling the dialog leaves default settings
    ''' on screen. IsDirty is cleared at the end whatever the outcome.
    ''' </summary>
    Private Sub mnuFileOpenWpx_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuFileOpenWpx.Click
        Dim ofd As New OpenFileDialog
        If PromptToSaveWpxIfDirty() Then Exit Sub
        ResetUtility()

        ofd.FileName = WpxFileName
        ofd.Title = "Open " & gOemEdition.ApplicationTitle & " File"
        ofd.Filter = gOemEdition.ApplicationTitle & " File (*.wpr)|*.wpr"
        If ofd.ShowDialog = System.Windows.Forms.DialogResult.OK Then
            Dim strError As String
            strError = OpenWpxFile(ofd.FileName)

            If strError <> "" Then
                MessageBox.Show(strError, "Unable to Load File", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            End If
        End If
        IsDirty = False

    End Sub

    ''' <summary>
    ''' Returns True only when the caller should abort: the user chose Cancel, or chose Yes and then
    ''' cancelled or failed the save. With No, or when nothing has changed, it returns False and
    ''' changes may be discarded.
    ''' </summary>
    Private Function PromptToSaveWpxIfDirty() As Boolean
        ' ---------------------------------------------------------------------------------
        ' DESCRIPTION:
        '   This is a helper function; it returns TRUE if the user clicks Cancel
        ' RETURNS:
        '   TRUE if user clicked Cancel; FALSE otherwise
        ' ---------------------------------------------------------------------------------

        If IsDirty Then
            Dim dlgr As DialogResult
            dlgr = MessageBox.Show("Do you want to save your changes?", "Save Changes?", MessageBoxButtons.YesNoCancel, MessageBoxIcon.Question)

            Select Case dlgr
                Case DialogResult.Yes
                    ' Raise special low-key event to save without popping a FileSaveAs dialog
                    Dim ea As New FileSaveWpxEventArgs
                    ' The save handler is called directly with a FileSaveWpxEventArgs, so it can
                    ' report back through WasCancelled. It still shows the Save dialog.
                    mnuFileSaveWpx_Click(Me, ea)
                    Return ea.WasCancelled
                Case DialogResult.No
                    Return False
                Case DialogResult.Cancel
                    Return True
                Case Else
            End Select
        End If

        Return False
    End Function

    ''' <summary>
    ''' The same handler serves the Save menu item, which passes a plain EventArgs, and
    ''' PromptToSaveWpxIfDirty, which passes a FileSaveWpxEventArgs. The type check decides whether
    ''' a cancel or a failure is reported back. WpxFileName is updated only after a successful save.
    ''' </summary>
    Private Sub mnuFileSaveWpx_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuFileSaveWpx.Click
        Dim strError As String, sfd As New SaveFileDialog
        sfd.Filter = gOemEdition.ApplicationTitle & " File (*.wpr)|*.wpr"
        sfd.Title = "Save " & gOemEdition.ApplicationTitle & " File"
        sfd.FileName = WpxFileName
        If sfd.ShowDialog = System.Windows.Forms.DialogResult.OK Then
            strError = SaveWpxFile(sfd.FileName)
            ' The jump skips the file-name update, so a failed save keeps the previous name.
            If Not strError = "" Then GoTo CleanUp

            WpxFileName = sfd.FileName
        Else
            ' User clicked Cancel; see if this was on FileSave event or FileSaveAs event
            If e.GetType Is GetType(FileSaveWpxEventArgs) Then
                CType(e, FileSaveWpxEventArgs).WasCancelled = True
                Exit Sub
            End If
        End If

' Reached both on success, when strError is empty and nothing is shown, and on failure. A failure
' is shown to the user and, for the prompt path, also reported as a cancel.
CleanUp:
        If Not strError = "" Then
            MessageBox.Show(strError, "Unable to Save File", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)

            ' Don't eat the Cancel status if there is an error
            If e.GetType Is GetType(FileSaveWpxEventArgs) Then CType(e, FileSaveWpxEventArgs).WasCancelled = True
        End If

    End Sub

    ''' <summary>
    ''' IsDirty is cleared before Close so that Form_Closing does not ask about saving a second
    ''' time.
    ''' </summary>
    Private Sub mnuFileExit_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuFileExit.Click
        If PromptToSaveWpxIfDirty() Then Exit Sub
        IsDirty = False
        Close()
    End Sub

#End Region

#Region " Run "

    ''' <summary>
    ''' Gates generation on a connection and a template file. SQL query mode also needs query text.
    ''' Report set mode also needs a non-empty ReportSet, and AndAlso keeps ReportSet.Count from
    ''' being read when ReportSet is Nothing. For example, with a connection and a template, report
    ''' set mode and ReportSet Nothing, the item stays disabled.
    ''' </summary>
    Private Sub mnuRun_Popup(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnuRun.Popup
        ' Enable "Generate Report" button only if at least the absolute minimum
        ' parameters are filled in 
        Dim boolEnabled As Boolean
        boolEnabled = (Not DbConnection Is Nothing) And (txtTemplateFilename.Text <> "")
        If QueryType = "SQLQUERY" Then
            boolEnabled = boolEnabled And (txtSqlQuery.Text <> "")
        Else
            boolEnabled = (boolEnabled And Not ReportSet Is Nothing) AndAlso ReportSet.Count > 0
        End If

        mnuRunGenerateReport.Enabled = boolEnabled
    End Sub

    ''' <summary>
    ''' Only the first error is shown. Success messages and any further errors stay in the
    ''' collection.
    ''' </summary>
    Private Sub mnuRunGenerateReport_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuRunGenerateReport.Click
        Dim ml As SwMessageCollection
        ml = GenerateReport(True)

        If ml.ErrorCount > 0 Then
            MessageBox.Show("Unable to generate report: " & ml.GetFirstError.Message, "Unable to Generate Report", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
        End If
    End Sub

    ''' <summary>
    ''' Builds the workbook for the current query type, then runs the output steps on it in order:
    ''' save a copy, print, e-mail, and finally either show Excel or quit it. Every outcome is added
    ''' to the message collection that is returned. A Nothing workbook, which means generation
    ''' failed, skips all output steps.
    ''' </summary>
    Private Function GenerateReport(ByVal boolInteractive As Boolean) As SwMessageCollection
        ' "boolInteractive" is whether the report should be shown to & saved/printed/e-mailed
        ' by the user; when multiple reports are getting done by batch, we want to auto-create
        ' all the reports & then shut down the instance without user interaction

        Dim strRc As String, ml As New SwMessageCollection
        Dim xlWb As Excel.Workbook
        Dim boolExcelVisible As Boolean

        Select Case QueryType
            Case "SQLQUERY"
                xlWb = GenerateSimpleReport(boolInteractive, ml)

            Case "REPORTSET"
                xlWb = GenerateReportSet(boolInteractive, ml)

            Case Else
                ml.Add(New SwMessage("Unknown Report Type '" & QueryType & "'.", SwMessageType.Error, 0))
                Return ml
        End Select

        If Not xlWb Is Nothing Then
            ' Ensure that after all this processing, the file NAME is preserved;
            ' doesn't delete a file if the user inadvertently chooses not to
            ' overwrite it
            xlWb.Application.DisplayAlerts = False

            ' Always save the output, no matter what... huh?
            Dim strOutputFilename As String
            ' SaveCopyAs writes a copy and leaves the open workbook as it was, so the later e-mail
            ' copy and the display still work on the same workbook.
            strOutputFilename = txtOutputFilename.Text.Trim
            If strOutputFilename <> "" Then
                Try
                    xlWb.SaveCopyAs(strOutputFilename)
                Catch ex As Exception
                    strRc = ex.Message
                End Try
                If strRc <> "" Then
                    ml.Add(New SwMessage("Unable to save report to '" & strOutputFilename & "': " & strRc, SwMessageType.Error, 0))
                    ' strRc is cleared after the failure is logged. Because the print test below
                    ' checks strRc, a failed save does not stop printing.
                    strRc = ""
                Else
                    ml.Add(New SwMessage("Report saved to '" & strOutputFilename & "'.", SwMessageType.SuccessMessage, 0))
                End If
            End If

            ' Print the report if Auto-Print was requested
            If strRc = String.Empty AndAlso chkAutoPrintReport.Checked Then
                Try
                    xlWb.PrintOut()
                    ml.Add(New SwMessage("Report Printed.", SwMessageType.SuccessMessage, 0))
                Catch ex As Exception
                    ml.Add(New SwMessage("Unable to print report: " & ex.Message, SwMessageType.Error, 0))
                End Try
            End If

            ' E-mail the report
            Dim strEmailTo As String
            strEmailTo = txtEmailTo.Text.Trim
            If strEmailTo <> "" Then
                ' First, we have to save a report to send... sigh...
                Dim strTempFilename As String
                ' The workbook is saved to a temporary .xls file with an "RG-" prefix in the
                ' host's temp directory, and it is zipped from there.
                strTempFilename = SwFile.TempFileGetName(TempDirectory, "RG-") & ".xls"
                Try
                    xlWb.SaveCopyAs(strTempFilename)
                Catch ex As Exception
                    strRc = ex.Message
                End Try
                If strRc <> "" Then
                    ml.Add(New SwMessage("Unable to E-Mail Report; couldn't save to temporary file '" & strTempFilename & "': " & strRc, SwMessageType.Error, 0))
                    strRc = ""
                    GoTo EmailDone
                End If

                ' Compress the temp file into a temporary .ZIP file...
                Dim strTempFilenameZip As String
                ' The archive and its entry both take their names from the attachment text box.
                ' For example, "Daily" gives TempDirectory\Daily.zip containing Daily.xls.
                strTempFilenameZip = TempDirectory & "\" & txtEmailAttachmentFilename.Text & ".zip"
                Dim zf As New SwZipFile
                strRc = zf.ZipSingleFile(strTempFilenameZip, strTempFilename, txtEmailAttachmentFilename.Text & ".xls")
                If strRc <> "" Then
                    ml.Add(New SwMessage("Unable to E-Mail Report; couldn't compress report file: " & strRc, SwMessageType.Error, 0))
                    strRc = ""
                    GoTo EmailDone
                End If

                Dim strEmailFrom As String
                strEmailFrom = txtEmailFrom.Text.Trim
                ' This is the fallback sender used when the From box is blank.
                If strEmailFrom = "" Then strEmailFrom = "Reports@reportmailer.example"

                Dim ei As New EmailInfo
                ei.To = strEmailTo
                ei.From = strEmailFrom
                ei.Subject = txtEmailSubject.Text
                ei.AttachmentFileName = strTempFilenameZip
                ei.WebServiceUrl = EmailWebServiceUrl
                ei.SmtpServer = SmtpServer
                ei.ClaptonMachineCode = ClaptonMachineCode
                ei.ClaptonAccountNumber = ClaptonAccountNumber

                ' If an earlier step, such as saving the output file, has already logged an error,
                ' the e-mail body carries the full message log instead of the fixed line.
                If ml.ErrorCount > 0 Then
                    ei.Body = ml.GetMessageLog(True, vbCrLf)
                Else
                    ei.Body = "Your report is attached"
                End If

                Dim wpu As New WpuInterface
                strRc = wpu.SendEmail(ei)
                If strRc <> "" Then
                    ml.Add(New SwMessage("Unable to E-Mail Report: " & strRc, SwMessageType.Error, 0))
                    strRc = ""
                Else
                    ml.Add(New SwMessage("Report E-Mailed to " & strEmailTo, SwMessageType.SuccessMessage, 0))
                End If

                ' After the send attempt, whether it worked or not, both temporary files are
                ' removed.
                SwFile.FileDelete(strTempFilename)
                SwFile.FileDelete(strTempFilenameZip)
            End If
EmailDone:


            ' Make Excel visible... that's our job here
            If boolInteractive Then
                xlWb.Application.Visible = True
                boolExcelVisible = True
            End If
        End If

        ' Excel is shut down whenever it was not shown, including in auto-run. Alerts are turned
        ' off first so that Quit does not stop at a save prompt, and any error from Quit is
        ' ignored.
        If Not boolExcelVisible Then
            If Not xlWb Is Nothing Then
                Try
                    xlWb.Application.DisplayAlerts = False
                    xlWb.Application.Quit()
                Catch
                End Try
            End If
        End If


        Return ml

    End Function

    ''' <summary>
    ''' Opens the connection, which hands back a command, runs the query text into a DataTable named
    ''' "Recordset", and passes the template file and that table to DseReport.RunReport. Any error
    ''' is added to ml, and the connection is closed on the way out.
    ''' </summary>
    Private Function GenerateSimpleReport(ByVal boolInteractive As Boolean, ByVal ml As SwMessageCollection) As Excel.Workbook
        Me.Cursor = Cursors.WaitCursor

        Dim xlWb As Excel.Workbook
        Dim strRc As String

        If DbConnection Is Nothing Then Exit Function

        Dim d As DseReport
        Dim execcmd As SwDbCommand = DbConnection.Open(strRc)
        ' A failure to open the connection jumps to the shared exit, which logs strRc and returns
        ' Nothing.
        If strRc <> "" Then GoTo Cleanup2

        Dim strSql As String
        strSql = txtSqlQuery.Text
        Dim dta As DataTable = execcmd.ExecuteDataTable(strSql, "Recordset", strRc)
        If strRc <> "" Then GoTo CleanUp2

        d = New DseReport
        d.TemplateFileName = txtTemplateFilename.Text
        d.DataTable = dta
        xlWb = d.RunReport(DseReportFlags.None)

Cleanup2:
        If strRc <> "" Then ml.Add(New SwMessage(strRc, SwMessageType.Error, 0))
        Me.Cursor = Cursors.Default

        If Not DbConnection Is Nothing Then DbConnection.Close()
        Return xlWb

    End Function

    ''' <summary>
    ''' Starts its own Excel instance with alerts off, loads the template and finds the column for
    ''' each sample field in its data section "D". For each report that has tables, it builds a
    ''' widened copy of the template and a TStamp join query, runs the report, and appends the
    ''' result's first sheet to a new workbook. On success it closes the template workbook, deletes
    ''' the default "Sheet…" sheets and returns the workbook. On failure it quits Excel, cleans up
    ''' leftover instances and returns Nothing.
    ''' </summary>
    Private Function GenerateReportSet(ByVal boolInteractive As Boolean, ByVal ml As SwMessageCollection) As Excel.Workbook
        ' *             - GenerateLogReportSet
        ' *             - Create Query
        ' *             - DataTable
        ' *             - Create DseReport;
        ' *               run Template
        ' *             - Copy OutputWS to FINAL ReportSet 
        ' *               workbook
        ' *         - Close template workbook
        ' *       - Close FINAL ReportSet workbook
        ' *       - Make FINAL WB Visible
        '

        Me.Cursor = Cursors.WaitCursor

        Dim xlApp As Excel.Application = Nothing, xlWb As Excel.Workbook
        Dim strRc As String
        Dim boolSuccess As Boolean

        ' Tee up an Excel object that we'll need later
        Try
            xlApp = New Excel.Application
            xlApp.DisplayAlerts = False
        Catch
            ' If we can't create an Excel object, pretty POINTLESS to run this
            ' report!
            xlApp = Nothing
            strRc = "Unable to start Excel: " & strRc
            GoTo CleanUp3
        End Try

        ' Prepare a template so that it's accommodating of the # of tables we need
        ' Step 1:  Correlate what we've got
        Dim dsTemplate As DseReport, vwsTemplate As Excel.Worksheet, dsData As DseSection
        Dim dateTo As Date, dateFrom As Date, dateRangeDays As Double, intNSeconds As Integer

        ' In N-days mode the window ends now. For example, "2" means from 48 hours ago until now,
        ' and "0.5" means the last 12 hours.
        Select Case DateRangeType
            Case "ABSOLUTE"
                dateTo = dtpTo.Value
                dateFrom = dtpFrom.Value
            Case "NDAYS"
                dateRangeDays = SwDouble.Parse(txtReportSetDatesNDays.Text, 2)
                dateFrom = Now.AddDays(-dateRangeDays)
                dateTo = Now
            Case Else
                dateFrom = Now.AddDays(-1)
                dateTo = Now
        End Select
        ' A tolerance of 1 or less later selects the plain join. Anything larger selects the date
        ' join with this number of seconds.
        intNSeconds = SwInteger.Parse(txtReportSetJoinNSeconds.Text, 1, "")

        dsTemplate = New DseReport
        dsTemplate.TemplateFileName = txtTemplateFilename.Text
        If Not dsTemplate.LoadTemplate(xlApp) Then
            strRc = "Report Template is Invalid"
            GoTo CleanUp3
        End If

        vwsTemplate = dsTemplate.xlTemplate
        ' The "D" section is required, because both the column scan below and CreateCustomTemplate
        ' depend on its fields and rows.
        dsData = CType(dsTemplate.GetSection("D"), DseSection)
        If dsData Is Nothing Then
            strRc = "The Report Template does not contain a <D>ata section"
            GoTo CleanUp3
        End If

        ' Store the columns that we're interested in in the Data section
        Dim SampleColumns(5) As Integer
        Dim i As Integer
        Dim dse As DseField
        ' FieldStart and FieldEnd are shifted down by one when indexing Fields. Field codes are
        ' matched in lower case, so "TStamp" and "tstamp" both count. If a code appears twice, the
        ' later column wins.
        For i = dsData.FieldStart - 1 To dsData.FieldEnd - 1
            dse = CType(dsTemplate.Fields.Item(i), DseField)
            Select Case dse.FieldCode.ToLower
                Case "tstamp"
                    SampleColumns(SampleColumnType.TStamp) = dse.Col
                Case "integervalue"
                    SampleColumns(SampleColumnType.Integer) = dse.Col
                Case "analogvalue"
                    SampleColumns(SampleColumnType.Analog) = dse.Col
                Case "stringvalue"
                    SampleColumns(SampleColumnType.String) = dse.Col
                Case "binaryvalue"
                    SampleColumns(SampleColumnType.Binary) = dse.Col
                Case "multistatevalue"
                    SampleColumns(SampleColumnType.MultiState) = dse.Col
            End Select
        Next
        If SampleColumns(SampleColumnType.TStamp) = 0 Then
            strRc = "The Report Template does not contain a <TStamp> column in the <D>ata section"
            GoTo CleanUp3
        End If

        ' Step 2:  Make a workbook to receive multiple reports!!!
        Dim wbReportSet As Excel.Workbook, vwsTemp As Excel.Worksheet
        ' The new workbook starts with Excel's default sheets. They stay as padding until the loop
        ' after the reports deletes every sheet whose name starts with "Sheet".
        wbReportSet = xlApp.Workbooks.Add
        If DbConnection Is Nothing Then Exit Function
        Dim execcmd As SwDbCommand = DbConnection.Open(strRc)
        If strRc <> "" Then GoTo CleanUp3

        ' Generate a report for each set of Log values read
        Dim rep As ReportSetReport, sql As String
        ' Reports with no tables are skipped silently and produce no sheet.
        For Each rep In ReportSet
            If Not rep.Tables Is Nothing AndAlso rep.Tables.Count > 0 Then
                ' Establish our template...
                Dim vwsCustomTemplate As Excel.Worksheet = CreateCustomTemplate(dsTemplate, rep, SampleColumns)

                ' Create SQL statement to get recordset
                ' --> SELECT <ReportTitle> AS ReportTitle, T1.TStamp AS TStamp, T1.Value AS Value,
                '     T2.Value AS Value2, ...T<n>.Value AS Value<n> FROM 
                '     <T1> AS T1 LEFT OUTER JOIN <T2> AS T2 ON 
                '     (T1.TStamp = T2.TStamp OR (T2.TStamp > T1.TStamp AND T2.TStamp < T1.TStamp + (1/86400))) LEFT OUTER JOIN <T3> 
                '     AS T3 ON (T2.TStamp = T3.TStamp OR
                '     (T3.TStamp > T2.TStamp AND T3.TStamp < T2.TStamp + (1/86400)))
                '     LEFT OUTER JOIN <T4> AS T4 ON
                '     (T3.TStamp = T4.TStamp OR
                '     (T4.TStamp > T3.TStamp AND T4.TStamp < T3.TStamp + (1/86400))) WHERE TStamp BETWEEN <from> AND <to>

                ' Create DataTable from SQL statement; internally invokes ExecuteDataTable()
                ' Create DseReport object with custom template & our DataTable.
                ' Invoke RunReport()
                ' Copy all sheets from Tmp ReportSet WB to Final ReportSet WB (open as read-only)
                ' Close Tmp ReportSet
                ' Repeat for next report...

                Dim tableNames(rep.Tables.Count - 1) As String, fields(rep.Tables.Count - 1) As String
                ' Table names are copied from the 1-based collection into a 0-based array. Every
                ' join key is "TStamp".
                For i = 1 To rep.Tables.Count
                    tableNames(i - 1) = CType(rep.Tables(i), ReportSetTable).TableName
                    fields(i - 1) = "TStamp"
                Next

                ' Ensure that no table is repeated in the same query
                Dim strDuplicate As String = String.Empty
                ' Table names are used directly as column qualifiers in the SQL below, so a
                ' repeated table would make them ambiguous. One duplicate aborts the whole report
                ' set.
                If SwArray.AnyDuplicateStrings(tableNames, True, strDuplicate) Then
                    strRc = "Unable to generate report '" & rep.ReportTitle & _
                        "': Table '" & strDuplicate & "' appears more than once in the same report."
                    GoTo CleanUp3
                End If

                ' For a report "A" with tables T1 and T2, this builds SELECT <quoted A> AS
                ' ReportTitle, T1.TStamp, T1.Value AS Value1, T2.Value AS Value2. The names Value1
                ' to ValueN match the <ValueN> markers that CreateCustomTemplate writes.
                sql = "SELECT " & SwString.StrSql(rep.ReportTitle) & " AS ReportTitle, " & tableNames(0) & ".TStamp"
                For i = 0 To rep.Tables.Count - 1
                    sql &= ", " & tableNames(i) & ".Value AS Value" & (i + 1).ToString
                Next

                Dim strJoinType As String
                strJoinType = cbxJoinType.Text
                If strJoinType = "" Then strJoinType = "LEFT"

                If intNSeconds <= 1 Then
                    sql &= " FROM " & SwDataSql.CreateJoinClause(tableNames, fields, strJoinType)
                Else
                    sql &= " FROM " & SwDataSql.CreateDateJoinClause(tableNames, fields, strJoinType, intNSeconds)
                End If

                ' Include WHERE clause for specific tables
                sql &= " WHERE " & tableNames(0) & ".TStamp " & _
                    " >= " & SwString.StrSqlDate(dateFrom, DbConnection.NetProvider = SwDbNetProvider.AccessOleDb) & _
                    " AND " & tableNames(0) & ".TStamp <= " & SwString.StrSqlDate(dateTo, DbConnection.NetProvider = SwDbNetProvider.AccessOleDb)

                Dim datStart As Date
                datStart = Now
                ' The query time is written only to the Debug output, to help judge how long wide
                ' joins take.
                Debug.WriteLine(CStr(datStart) & vbTab & "Starting Query joining " & rep.Tables.Count.ToString & " points")

                Dim dta As DataTable = execcmd.ExecuteDataTable(sql, "Recordset", strRc)

                Debug.WriteLine(CStr(Now) & vbTab & "Completed in " & SwString.StrFormatVB6(Now.Subtract(datStart).TotalSeconds, "0") & " seconds")

                ' A failed query for one report aborts the whole set. The sheets already moved are
                ' discarded along with the workbook during cleanup.
                If dta Is Nothing OrElse strRc <> "" Then
                    strRc = "Unable to generate report '" & rep.ReportTitle & "': " & strRc
                    GoTo CleanUp3
                End If

                Dim d As DseReport
                d = New DseReport
                d.xlTemplate = vwsCustomTemplate
                d.DataTable = dta
                ' The report is run against the custom template sheet rather than the template
                ' file. Its first worksheet is then renamed with the report title and appended
                ' after the last sheet, so the sheets follow report order.
                xlWb = d.RunReport(DseReportFlags.None)

                ' Paste contents of sheet 1 of WB to end of WB Report
                vwsTemp = CType(xlWb.Worksheets.Item(1), Excel.Worksheet)
                ' SetWorksheetName will prevent long names so overwrite with
                ' the full name
                Aldenor.Office.SwExcel.Worksheet.SetWorksheetName(vwsTemp, rep.ReportTitle)
                vwsTemp.Move(, wbReportSet.Worksheets(wbReportSet.Worksheets.Count))

                d = Nothing
                ' Dropping the report and forcing a collection lets the runtime release the Excel
                ' objects it held before the next report is built.
                GC.Collect()
            End If
        Next

        ' Close everything
        SwExcel.Worksheet.GetWorksheetParent(vwsTemplate).Close()

        Dim intSheetIndex As Integer
        ' The loop walks backwards so that deleting a sheet does not shift the indexes still to be
        ' visited. A failed Delete, for example when Excel refuses to remove the last remaining
        ' sheet, is ignored.
        For intSheetIndex = wbReportSet.Sheets.Count To 1 Step -1
            Dim sheet As Excel.Worksheet
            sheet = CType(wbReportSet.Sheets.Item(intSheetIndex), Excel.Worksheet)

            If sheet.Name.StartsWith("Sheet") Then
                Try
                    sheet.Delete()
                Catch
                End Try
            End If
        Next

        ' Alerts are turned back on only on success, before the workbook goes back to
        ' GenerateReport.
        xlApp.DisplayAlerts = True
        boolSuccess = True

Cleanup3:
        ' On failure the Excel instance is quit and wbReportSet is cleared, so the caller gets
        ' Nothing and skips saving, printing and e-mailing.
        If Not boolSuccess Then
            If Not xlApp Is Nothing Then
                Try
                    xlApp.DisplayAlerts = False
                    xlApp.Quit()
                Catch ex2 As Exception
                    ' Vehemently suppress any error on this line.  Excel can be finicky.
                End Try
            End If

            wbReportSet = Nothing

            SwExcel.Application.KillAllDeadInstances()
        End If

        If strRc <> "" Then ml.Add(New SwMessage(strRc, SwMessageType.Error, 0))
        Me.Cursor = Cursors.Default

        ' Reached on both success and failure, so the connection opened for the loop is closed
        ' either way.
        If Not DbConnection Is Nothing Then DbConnection.Close()

        Return wbReportSet
    End Function

    ' Create new worksheet as copy of Template DSE sheet
    '  Add <n> columns and mark them as <vn> where <n> is incremented integer
    '  Clear those sample data columns
    '  Copy header
    Private Function CreateCustomTemplate(ByVal dsTemplate As DseReport, ByVal rep As ReportSetReport, ByVal intSampleColumns() As Integer) As Excel.Worksheet
        Dim wbTemplate As Excel.Workbook = SwExcel.Worksheet.GetWorksheetParent(dsTemplate.xlTemplate)
        ' The counter is incremented before use, so the first sheet is named "Custom Template 1".
        CustomTemplateID = CustomTemplateID + 1

        Dim vws As Excel.Worksheet = SwExcel.Worksheet.DuplicateWorksheet(dsTemplate.xlTemplate, _
            "Custom Template " & CustomTemplateID, False)

        Dim dseData As DseSection = dsTemplate.GetSection("D")
        Dim intLastFillRow As Integer, intFirstFillRow As Integer
        If Not dseData Is Nothing Then
            ' The fill range starts one row above the data section, where the heading goes, and
            ' ends at the footer's last row, or at the data section's last row if there is no "F"
            ' section.
            intFirstFillRow = dseData.RowStart - 1

            Dim dseFooter As DseSection = dsTemplate.GetSection("F")
            If Not dseFooter Is Nothing Then
                intLastFillRow = dseFooter.RowEnd
            Else
                intLastFillRow = dseData.RowEnd
            End If
        Else
            ' With no data section both rows are 0, and the header and format step below is
            ' skipped.
            intFirstFillRow = 0
            intLastFillRow = 0
        End If

        Dim i As Integer

        For i = 1 To rep.Tables.Count
            ' The easiest way to add columns to a sheet in order is to Insert in reverse
            ' order.  But, here, we're adding out of order so we actually have to keep track
            ' of how many columns we have added in the loop.
            CType(vws.Columns(intSampleColumns(SampleColumnType.TStamp) + 1), Excel.Range).Insert(SwExcel.Constants.xlToRight)
        Next

        ' Copy the formatting for the last column (only if any value column (not TStamp)
        ' already have values)
        ' Add header to first column
        Dim rng As Excel.Range, rngFormat As Excel.Range
        Dim intNewFilledColValue As Integer, tbl As ReportSetTable, intNewFilledColNew As Integer
        For i = 1 To rep.Tables.Count
            tbl = CType(rep.Tables.Item(i), ReportSetTable)

            intNewFilledColValue = intSampleColumns(SampleColumnType.TStamp) + i

            ' The table's log type chooses which template sample column supplies the formatting.
            ' An unmatched type, or a kind the template lacks, leaves 0, which skips the format
            ' copy but still writes the headers.
            Select Case tbl.LogType
                Case LogType.Integer
                    intNewFilledColNew = intSampleColumns(SampleColumnType.Integer)

                Case LogType.Analog
                    intNewFilledColNew = intSampleColumns(SampleColumnType.Analog)

                Case LogType.String
                    intNewFilledColNew = intSampleColumns(SampleColumnType.String)

                Case LogType.Binary
                    intNewFilledColNew = intSampleColumns(SampleColumnType.Binary)

                Case LogType.MultiState
                    intNewFilledColNew = intSampleColumns(SampleColumnType.MultiState)

                Case Else
                    intNewFilledColNew = 0

            End Select

            If intFirstFillRow > 0 Then
                ' If this data (e.g. Integer) is not collected in our template,
                ' don't copy formatting
                If intNewFilledColNew > 0 Then
                    ' Accommodate our new column, copying formatting from the last
                    ' column (used to check for intNewFilledColNew > 0)
                    intNewFilledColNew = intNewFilledColNew + rep.Tables.Count
                    rngFormat = SwExcel.Range.GetRange(vws, intFirstFillRow, intNewFilledColNew, intLastFillRow, intNewFilledColNew)
                    rng = SwExcel.Range.GetRange(vws, intFirstFillRow, intNewFilledColValue, intLastFillRow, intNewFilledColValue)
                    rngFormat.Copy(rng)
                    CType(vws.Columns(intNewFilledColValue), Excel.Range).ColumnWidth = CType(vws.Columns(intNewFilledColNew), Excel.Range).ColumnWidth
                End If

                ' Add headers for this column
                SwExcel.Cell.SetCellValue(vws, intFirstFillRow, intNewFilledColValue, tbl.ColumnHeading)
                ' This marker makes RunReport fill the column from the DataTable field ValueN that
                ' the query produced.
                SwExcel.Cell.SetCellValue(vws, intFirstFillRow + 1, intNewFilledColValue, "<Value" & i.ToString & ">")
            End If
        Next


        ' Now clear the contents of the original sample data columns
        Dim rngDataKill As Excel.Range
        ' Slots 1 to 5 are cleared so that the template's original sample columns print empty.
        ' Slot 0 is skipped, so the TStamp column keeps its marker.
        For i = 1 To 5
            If intSampleColumns(i) > 0 Then
                intNewFilledColValue = intSampleColumns(i) + rep.Tables.Count
                rngDataKill = SwExcel.Range.GetRange(vws, intFirstFillRow, intNewFilledColValue, intLastFillRow, intNewFilledColValue)
                rngDataKill.ClearContents()
            End If
        Next
        Return vws
    End Function

#End Region

#Region " SQL Query "
    ''' <summary>
    ''' The current connection is passed in so the dialog can start from it. Cancelling returns
    ''' Nothing, which leaves the connection unchanged. Assigning through DbConnection applies the
    ''' SQL syntax flag.
    ''' </summary>
    Private Sub btnLocalDatabaseSelect_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnLocalDatabaseSelect.Click
        ' ---------------------------------------------------------------------------------
        ' DESCRIPTION:
        '   This is the "dbDiagnostic" example.  dbDiagnostic creates a connection in this
        '   manner, and then uses the resultant SwDbConnection object in the rest of its
        '   code.
        ' ---------------------------------------------------------------------------------
        Dim dbc As SwDbConnection = SwDbConnection.ShowSelectDialog(DbConnection)
        If dbc Is Nothing Then Exit Sub
        DbConnection = dbc
        txtLocalDatabase.Text = dbc.ToString
        IsDirty = True
    End Sub

#End Region

#Region " File Browse buttons "
    Private Sub btnTemplateFileBrowse_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnTemplateFileBrowse.Click
        Dim ofd As New OpenFileDialog
        ofd.FileName = txtTemplateFilename.Text
        ofd.Filter = "Report Template File (*.xls)|*.xls"
        If ofd.ShowDialog = System.Windows.Forms.DialogResult.OK Then
            txtTemplateFilename.Text = ofd.FileName
            IsDirty = True
        End If
        ofd.Dispose()
    End Sub

    Private Sub btnOutputFileBrowse_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnOutputFileBrowse.Click
        Dim sfd As New SaveFileDialog
        sfd.FileName = txtOutputFilename.Text
        sfd.Filter = "Microsoft Excel File (*.xls)|*.xls"
        If sfd.ShowDialog = System.Windows.Forms.DialogResult.OK Then
            txtOutputFilename.Text = sfd.FileName
            IsDirty = True
        End If
        sfd.Dispose()
    End Sub

#End Region

    ''' <summary>
    ''' One handler marks the form dirty for every editable control. It also fires during loads and
    ''' resets, which is why those paths clear IsDirty afterwards.
    ''' </summary>
    Private Sub txtSqlQuery_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtSqlQuery.TextChanged, _
        txtTemplateFilename.TextChanged, txtOutputFilename.TextChanged, txtEmailSubject.TextChanged, txtEmailFrom.TextChanged, _
        txtEmailAttachmentFilename.TextChanged, txtEmailTo.TextChanged, chkAutoPrintReport.CheckedChanged, cbxJoinType.TextChanged, _
        dtpFrom.ValueChanged, dtpTo.ValueChanged, txtReportSetDatesNDays.TextChanged, txtReportSetJoinNSeconds.TextChanged
        IsDirty = True
    End Sub

#Region " Report Set "
    ''' <summary>
    ''' Called by the ReportSet setter. The count text takes its plural suffix from StrPlural.
    ''' </summary>
    Private Sub UpdateReportSetTextbox()
        If ReportSet Is Nothing Then
            txtLogReportSet.Text = "(no reports defined)"
        Else
            txtLogReportSet.Text = CStr(ReportSet.Count) & " Report" & SwString.StrPlural(ReportSet.Count) & " Defined"
        End If
    End Sub

    ''' <summary>
    ''' The dialog edits a clone, so Cancel leaves the current report set untouched. OK replaces the
    ''' set through the property, which refreshes the summary box.
    ''' </summary>
    Private Sub btnDefineReportSets_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnDefineReportSets.Click
        If mfrmReportSets Is Nothing Then
            mfrmReportSets = New frmReportSets
        End If
        mfrmReportSets.ReportSet = mfrmReportSets.CloneReportSet(ReportSet)
        If mfrmReportSets.ShowDialog() = System.Windows.Forms.DialogResult.OK Then
            ReportSet = mfrmReportSets.ReportSet
        End If
    End Sub

    ''' <summary>
    ''' Enables only the group box for the active query type. In report set mode it then enables
    ''' either the N-days box or the two date pickers.
    ''' </summary>
    Private Sub EnableQueryTypeControls()
        Select Case QueryType
            Case "REPORTSET"
                grpReportSet.Enabled = True
                grpSqlQuery.Enabled = False
                Select Case DateRangeType
                    Case "ABSOLUTE"
                        txtReportSetDatesNDays.Enabled = False
                        dtpTo.Enabled = True
                        dtpFrom.Enabled = True
                    Case "NDAYS"
                        txtReportSetDatesNDays.Enabled = True
                        dtpTo.Enabled = False
                        dtpFrom.Enabled = False
                End Select

            Case "SQLQUERY"
                grpReportSet.Enabled = False
                grpSqlQuery.Enabled = True

        End Select
    End Sub


    ''' <summary>
    ''' A radio button raises CheckedChanged both when it is checked and when it is unchecked, so
    ''' one switch runs this refresh twice and marks the form dirty.
    ''' </summary>
    Private Sub optLogReportSet_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles optLogReportSet.CheckedChanged
        EnableQueryTypeControls()
        IsDirty = True
    End Sub

    Private Sub optSqlQuery_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles optSqlQuery.CheckedChanged
        EnableQueryTypeControls()
        IsDirty = True
    End Sub

    Private Sub optReportSetDateAbsolute_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles optReportSetDatesAbsolute.CheckedChanged
        EnableQueryTypeControls()
        IsDirty = True
    End Sub

    Private Sub optReportSetDatesNDays_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles optReportSetDatesNDays.CheckedChanged
        EnableQueryTypeControls()
        IsDirty = True
    End Sub

#End Region

    ''' <summary>
    ''' Lets the save handler pass a cancel or a failure back to PromptToSaveWpxIfDirty through the
    ''' same EventArgs instance.
    ''' </summary>
    Private Class FileSaveWpxEventArgs
        Inherits EventArgs
        ''' <summary>
        ''' Set by the save handler when the Save dialog is cancelled or the save fails, and
        ''' returned by PromptToSaveWpxIfDirty so the caller aborts.
        ''' </summary>
        Public WasCancelled As Boolean
    End Class


End Class
