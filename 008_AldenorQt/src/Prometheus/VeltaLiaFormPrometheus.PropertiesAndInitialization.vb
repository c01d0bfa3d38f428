' Holds the form's file locations, loaded data lists and display flags as properties, and runs its
' start-up and shutdown. Initialize stores the system id, node and save path, subscribes to two
' studio project events, and then reads ini settings, controller, S-Link and graphic-command data
' and builds the question form. Each step returns an error string, and the first non-empty one
' jumps to Cleanup and is passed back to the caller. Closing the form saves the work and removes
' those event handlers. The sequence tab renders a document tree that is cached as XML beside its
' Word source, and part-list edit mode switches which controls accept input.
Option Explicit On
Imports System.ComponentModel
Imports Aldenor.Math
Imports Aldenor.Windows.Forms.Controls
Imports Aldenor.IO
Imports Aldenor.Office
Imports Aldenor.Qt.Gui.Drawing
Imports Aldenor.Qt.Gui.Drawing.Containers
Imports Aldenor.Qt.Node
Imports Aldenor.Qt.Node.Engineering
Imports Aldenor.Qt.UI
Imports Aldenor.Qt.UI.Controls
Imports Aldenor.Windows.Forms

Namespace Prometheus
Partial Public Class VeltaLiaFormPrometheus
    Inherits System.Windows.Forms.Form

    Public Property SystemID As String
        Get
            Return mvarSystemID
        End Get
        Set(value As String)
            mvarSystemID = value
        End Set
    End Property

    Public Property SystemNode As VeltaLiaSystemNode
        Get
            Return mvarSystem
        End Get
        Set(value As VeltaLiaSystemNode)
            mvarSystem = value
        End Set
    End Property

    Public Property ResourcesPath As String
        Get
            Return mvarResourcesPath
        End Get
        Set(value As String)
            ' Normalised with a trailing slash so that later concatenations such as ResourcesPath
            ' & "Graphics" or ResourcesPath & "Parts.mdb" need no separator of their own.
            mvarResourcesPath = SwFile.FileSpecWithTrailingSlash(value)
        End Set
    End Property

    Public Property TempFilePath As String
        Get
            Return mvarTempFilePath
        End Get
        Set(value As String)
            mvarTempFilePath = SwFile.FileSpecWithTrailingSlash(value)
        End Set
    End Property

    Public Property SaveFileFullPath As String
        Get
            Return mvarSaveFileFullPath
        End Get
        Set(value As String)
            mvarSaveFileFullPath = value
        End Set
    End Property

    Public Property PdfPath As String
        Get
            Return mvarPdfPath
        End Get
        Set(value As String)
            mvarPdfPath = SwFile.FileSpecWithTrailingSlash(value)
        End Set
    End Property

    Public Property SystemDataXlsFile As String
        Get
            Return mvarSystemDataXlsFile
        End Get
        Set(value As String)
            mvarSystemDataXlsFile = value
        End Set
    End Property

    Public Property CommonDataXlsFile As String
        Get
            Return mvarCommonDataXlsFile
        End Get
        Set(value As String)
            mvarCommonDataXlsFile = value
        End Set
    End Property

    Public Property PartsDatabaseFile As String
        Get
            ' Falls back to a default under the resources folder whenever no file has been set. In
            ' VB, Nothing compares equal to String.Empty, so an unassigned field also takes this
            ' branch. For example, with ResourcesPath "C:\App\Resources\" this returns
            ' "C:\App\Resources\Parts.mdb".
            If mvarPartsDatabaseFile = String.Empty Then Return ResourcesPath & "Parts.mdb"
            Return mvarPartsDatabaseFile
        End Get
        Set(value As String)
            mvarPartsDatabaseFile = value
        End Set
    End Property

    Public Property IniFile As SwIniFile
        Get
            Return mvarIniFile
        End Get
        Set(value As SwIniFile)
            mvarIniFile = value
        End Set
    End Property

    Public Overloads Property QuestionGroupSet As QuestionGroupSet
        Get
            Return mvarQuestionGroupSet
        End Get
        Set(value As QuestionGroupSet)
            mvarQuestionGroupSet = value
        End Set
    End Property

    Public Overloads Property Controllers As VeltaLiaPrometheusControllerInfoList
        Get
            Return mvarControllers
        End Get
        Set(value As VeltaLiaPrometheusControllerInfoList)
            mvarControllers = value
        End Set
    End Property

    Public Overloads Property SLinks As VeltaLiaPrometheusSLinkInfoList
        Get
            Return mvarSLinks
        End Get
        Set(value As VeltaLiaPrometheusSLinkInfoList)
            mvarSLinks = value
        End Set
    End Property

    Public Overloads Property Configurations As ConfigurationInfoList
        Get
            Return mvarConfigurations
        End Get
        Set(value As ConfigurationInfoList)
            mvarConfigurations = value
        End Set
    End Property

    Public Overloads Property Points As LogicalPointInfoList
        Get
            Return mvarPoints
        End Get
        Set(value As LogicalPointInfoList)
            mvarPoints = value
        End Set
    End Property

    Public Overloads Property GraphicImageCommands As GraphicImageCommandList
        Get
            Return mvarGraphicImageCommands
        End Get
        Set(value As GraphicImageCommandList)
            mvarGraphicImageCommands = value
        End Set
    End Property

    Public Property EnableRecalc As Boolean
        Get
            Return mvarEnableRecalc
        End Get
        Set(value As Boolean)
            ' The label is updated inside the setter, so every change of the flag is shown.
            ' DoEvents lets the label repaint straight away even when the caller goes on with long
            ' work on the UI thread.
            mvarEnableRecalc = value
            If value Then
                lblRecalc.Text = "RECALC ON"
                lblRecalc.BackColor = Color.LightGreen
            Else
                lblRecalc.Text = "RECALC OFF"
                lblRecalc.BackColor = Color.Red
            End If
            System.Windows.Forms.Application.DoEvents()
        End Set
    End Property

    Public Property StatusText As String
        Get
            Return lblStatus.Text
        End Get
        Set(value As String)
            ' DoEvents makes the new status visible before the caller's next blocking step, such
            ' as the ones between checkpoints in Initialize.
            lblStatus.Text = value
            System.Windows.Forms.Application.DoEvents()
        End Set
    End Property

    Public Overloads Property CurrentConfiguration As ConfigurationInfo
        Get
            Return mvarCurrentConfiguration
        End Get
        Set(value As ConfigurationInfo)
            mvarCurrentConfiguration = value
        End Set
    End Property

    ''' <summary>
    ''' The order matters. The grid and the part container are brought up to date before SaveFile
    ''' writes them, and the file manager list is refreshed only after the save. The handlers that
    ''' Initialize added are removed so the studio form stops calling into this closed form.
    ''' </summary>
    Private Sub frmMain_FormClosed(sender As Object, e As FormClosedEventArgs) Handles Me.FormClosed
        UpdatePartListDataGridView()
        CopyPartsToSystemContainer()
        SaveFile(True)
        SystemNode.FileManager.RefreshList()
        SwExcel.Application.KillAllDeadInstances()
        RemoveHandler VeltaLiaGlobals.Current.IStudioForm.ProjectClosing, AddressOf StudioForm_ProjectClosing
        RemoveHandler VeltaLiaGlobals.Current.IStudioForm.ProjectClosed, AddressOf StudioForm_ProjectClosed
    End Sub

    ''' <summary>
    ''' Returns String.Empty on success or the first error message. The steps depend on each other:
    ''' the ini values must set ResourcesPath before the graphics folder is built from it, and the
    ''' question form is built only after the controller and S-Link data are read.
    ''' </summary>
    Public Function Initialize(strSystemID As String, qtSystemContainer As VeltaLiaSystemNode, strSaveFileFullPath As String) As String
        Dim strError As String = String.Empty
        Dim dt As DateTime = Now()
        Dim strGraphicsFolder As String

        ' dt is passed ByRef and reset at every checkpoint, so each printed duration covers only
        ' the step just finished.
        DebugPrintTimeCheck(dt, "Starting Initialization of " & strSystemID)
        SystemID = strSystemID
        SystemNode = qtSystemContainer
        SaveFileFullPath = strSaveFileFullPath

        Me.Text = "Prometheus - " & qtSystemContainer.Name.Value & " - " & strSystemID
        Me.Icon = VeltaLiaGlobals.Current.StudioForm.Icon

        ' A closing project closes this form through StudioForm_ProjectClosing, which in turn runs
        ' frmMain_FormClosed and saves.
        AddHandler VeltaLiaGlobals.Current.IStudioForm.ProjectClosing, AddressOf StudioForm_ProjectClosing
        AddHandler VeltaLiaGlobals.Current.IStudioForm.ProjectClosed, AddressOf StudioForm_ProjectClosed

        StatusText = "Initializing..."
        lblRecalcCount.Text = "0"
        lblPointCountNeeded.Text = String.Empty

        ' This variant does not assign ResourcesPath, so SystemDataXlsFile and the graphics folder
        ' are built from whatever value ResourcesPath already has.
        strError = LoadIniFileValuesFromStudio()
        If strError <> String.Empty Then GoTo Cleanup

        'Must be done AFTER UserLogonName and UserDirectoryPath are set
        Me.WindowState = FormWindowState.Maximized

        DebugPrintTimeCheck(dt, "Reading Controller Information")
        strError = ReadControllerInfo()
        If strError <> String.Empty Then GoTo Cleanup

        DebugPrintTimeCheck(dt, "Reading S-Link Information")
        strError = ReadSLinkInfo()
        If strError <> String.Empty Then GoTo Cleanup

        ' No separator is added because the ResourcesPath setter already ends the path with a
        ' slash.
        strGraphicsFolder = ResourcesPath & "Graphics"

        DebugPrintTimeCheck(dt, "Loading the Graphic Image Commands")
        strError = ReadGraphicImageCommands(strGraphicsFolder)
        If strError <> String.Empty Then GoTo Cleanup

        DebugPrintTimeCheck(dt, "Building Question Form")
        ' When this branch is taken, strError is still empty, so the caller receives success. The
        ' command buttons stay disabled and the setpoint table is not initialised.
        If strSystemID = String.Empty Then GoTo Cleanup 'If a ResourcesPath was not selected, then we have bombed out in InitializeNewProject (which will show its own error message) and can skip all the additional initialization steps
        strError = BuildQuestionForm(strSystemID)
        If strError <> "" Then GoTo Cleanup

        PreformatSatellitePointControls()

        ' These buttons are reached only when every earlier step returned no error.
        btnCreatePointList.Enabled = True
        btnCreateSchematic.Enabled = True
        btnCreateSequenceDoc.Enabled = True

        DebugPrintTimeCheck(dt, "Initializing Setpoint Table")
        InitalizeSetpointTable()

        ' The size is captured after the window has been maximised and the question form built.
        PbxOriginalWidth = pbxPage1.Width
        PbxOriginalHeight = pbxPage1.Height

' Reached on success and on every early exit, so the status label is always cleared.
Cleanup:
        DebugPrintTimeCheck(dt, "Initialization Complete")

        StatusText = String.Empty

        Return strError

    End Function

    Private Sub StudioForm_ProjectClosing(sender As Object, e As FormClosingEventArgs)
        Me.Close()
    End Sub

    Private Sub StudioForm_ProjectClosed(sender As Object, e As FormClosedEventArgs)
    End Sub

    ''' <summary>
    ''' Each setting follows the same pattern: a built-in default is passed to the ini reader, and
    ''' the ini entry overrides it when present. As written, strError is never assigned, so the
    ''' function returns an empty string.
    ''' </summary>
    Private Function LoadIniFileValues() As String
        ''------------------ Load Values from the INI File -------------------------
        Dim strError As String = String.Empty
        Dim strDs2005IniFileFullPath As String
        Dim iniDs2005 As SwIniFile

        IniFile = New SwIniFile(SwFile.ApplicationPathWithTrailingSlash & "Prometheus.ini")
        DiscountMultiplier = IniFile.ReadSingle("Main", "DiscountMultiplier", 0)
        ' A missing entry reads as 0 and is treated as unset. For example, an absent
        ' DiscountMultiplier key gives 0, which becomes 1.0.
        If DiscountMultiplier = 0 Then DiscountMultiplier = 1.0

        ' An existing ResourcesPath is kept, and only an empty one is loaded from the ini file.
        If ResourcesPath = String.Empty Then
            ResourcesPath = SwFile.ApplicationPathWithTrailingSlash() & "Resources\"
            ResourcesPath = SwFile.FileSpecWithTrailingSlash(IniFile.ReadEntry("Main", "ResourcesPath", ResourcesPath, False))
        End If
        SystemDataXlsFile = ResourcesPath & "System Data.xls"

        TempFilePath = SwFile.ApplicationPathWithTrailingSlash() & "Temp\"
        TempFilePath = SwFile.FileSpecWithTrailingSlash(IniFile.ReadEntry("Main", "TempFilePath", TempFilePath, False))

        PartsDatabaseFile = ResourcesPath & "Parts.mdb"
        PartsDatabaseFile = IniFile.ReadEntry("Main", "PartsDatabaseFile", PartsDatabaseFile, False)
        PdfPath = IniFile.ReadEntry("Main", "PdfPath", "", False)


        ' This branch replaces the parts database and PDF path read above. If the "parts" entry is
        ' missing, its "" default empties PartsDatabaseFile, and the getter then falls back to
        ' ResourcesPath & "Parts.mdb".
        If IniFile.ReadEntry("Main", "SettingsFrom", "", False) = "DS2005" Then
            strDs2005IniFileFullPath = SwFile.WindowsDirectory & "\" & "Designer Suite 2005.ini"
            If SwFile.FileExists(strDs2005IniFileFullPath) Then
                iniDs2005 = New SwIniFile(strDs2005IniFileFullPath)
                PartsDatabaseFile = iniDs2005.ReadEntry("database", "parts", "", False)
                PdfPath = iniDs2005.ReadEntry("pdf", "LocalPath1", "", False)
            End If
        End If

        Return strError

    End Function

    ''' <summary>
    ''' Unlike LoadIniFileValues, this version reads no DiscountMultiplier, does not let the ini
    ''' file override TempFilePath, and consults the Designer Suite ini whenever that file exists.
    ''' Without that file, PartsDatabaseFile and PdfPath keep their earlier values.
    ''' </summary>
    Private Function LoadIniFileValuesFromStudio() As String
        Dim strError As String = String.Empty
        Dim strDs2005IniFileFullPath As String
        Dim iniDs2005 As SwIniFile

        IniFile = New SwIniFile(SwFile.ApplicationPathWithTrailingSlash & "Prometheus.ini")

        'The ResourcesPath was set when we loaded the Ini values back in InitializeNewProject, before calling the Studio LoadBegin event
        SystemDataXlsFile = ResourcesPath & "System Data.xls"
        TempFilePath = SwFile.ApplicationPathWithTrailingSlash() & "Temp\"
        'In Prometheus 10 we won't keep the MDB file in /Resources
        strDs2005IniFileFullPath = SwFile.WindowsDirectory & "\" & "Designer Suite 2005.ini"
        If SwFile.FileExists(strDs2005IniFileFullPath) Then
            iniDs2005 = New SwIniFile(strDs2005IniFileFullPath)
            PartsDatabaseFile = iniDs2005.ReadEntry("database", "parts", "", False)
            PdfPath = iniDs2005.ReadEntry("pdf", "LocalPath1", "", False)
        End If

        Return strError

    End Function

    ''' <summary>
    ''' Prints the current time, the milliseconds since dt and the message, then moves dt forward.
    ''' For example, dt 10:00:00.000 and a call at 10:00:01.250 prints 1250.
    ''' </summary>
    Public Shared Sub DebugPrintTimeCheck(ByRef dt As DateTime, strMsg As String)
        Dim tsp As TimeSpan = Now.Subtract(dt)
        Debug.Write(Now & vbTab & CInt(tsp.TotalMilliseconds) & vbTab & strMsg & vbCrLf)
        dt = Now
    End Sub

    ''' <summary>
    ''' Selecting fires before the tab changes. Yes and No reuse the OK and Cancel button handlers
    ''' with Nothing arguments, and Cancel keeps the current tab.
    ''' </summary>
    Private Sub TabControl1_Selecting(sender As Object, e As TabControlCancelEventArgs) Handles TabControl1.Selecting
        If PartListEditMode Then
            Dim result As DialogResult
            result = MessageBox.Show("You are currently editing a part.  Do you want to save your changes?", VeltaLiaGlobals.Current.ApplicationTitle, MessageBoxButtons.YesNoCancel)
            Select Case result
                Case DialogResult.Yes
                    btnPartListDetailsOK_Click(Nothing, Nothing)
                Case DialogResult.No
                    btnPartListDetailsCancel_Click(Nothing, Nothing)
                Case DialogResult.Cancel
                    e.Cancel = True
            End Select
        End If
    End Sub

    ''' <summary>
    ''' The previews are refreshed only when their tab is shown, not on every data change.
    ''' </summary>
    Private Sub TabControl1_SelectedIndexChanged(sender As Object, e As EventArgs) Handles TabControl1.SelectedIndexChanged
        If TabControl1.SelectedTab Is tbpSequence Then
            UpdateSoePreview()
        ElseIf TabControl1.SelectedTab Is tbpPartList Then
            UpdatePartListDataGridView()
        End If
    End Sub

    ''' <summary>
    ''' Rebuilds the tree from the Word document only when the cached XML is missing or older. On
    ''' any error it returns before assigning SequenceOfOperationsDocumentTree, so the next preview
    ''' attempt tries again.
    ''' </summary>
    Private Function LoadSoeDocumentTree() As String
        Dim strError As String = String.Empty
        Dim strSoeWordDocumentFullPath As String
        Dim blnHasChanged As Boolean
        Dim sopDocTree As VeltaLiaPrometheusDocumentTree

        strSoeWordDocumentFullPath = ResourcesPath & "Sequence of Operations.doc"

        blnHasChanged = True

        If SwFile.FileExists(strSoeWordDocumentFullPath & ".xml") Then
            ' Equal timestamps count as up to date. For example, a document saved at 09:00 with
            ' XML written at 09:05 loads from XML, while editing the document at 10:00 forces a
            ' reparse.
            If SwFile.FileGetLastWriteTime(strSoeWordDocumentFullPath & ".xml") >= SwFile.FileGetLastWriteTime(strSoeWordDocumentFullPath) Then
                blnHasChanged = False
            End If
        End If
        If blnHasChanged Then
            sopDocTree = VeltaLiaPrometheusDocumentTree.LoadFromWordDocument(strSoeWordDocumentFullPath, Nothing, strError)
            If strError <> String.Empty Then Return strError
            ' The document is closed without saving and Word is quit so that no Word instance
            ' stays open. Errors during this cleanup are ignored so the parsed tree is still
            ' cached.
            If Not sopDocTree.WordDocument Is Nothing Then
                Try
                    Dim appWord As Microsoft.Office.Interop.Word.Application = sopDocTree.WordDocument.Application
                    sopDocTree.WordDocument.Close(SaveChanges:=False)
                    appWord.Quit()
                Catch ex As Exception

                End Try
            End If
            ' Writing the XML here lets the next load take the faster FromXml path.
            sopDocTree.ToXml(strSoeWordDocumentFullPath & ".xml", strError)
            If strError <> String.Empty Then Return strError
        Else
            sopDocTree = VeltaLiaPrometheusDocumentTree.FromXml(strSoeWordDocumentFullPath & ".xml", strError)
            If strError <> String.Empty Then Return strError
        End If

        SequenceOfOperationsDocumentTree = sopDocTree

        Return strError

    End Function

    ''' <summary>
    ''' The tree is loaded at most once per form, but it is evaluated again on every call with fresh
    ''' symbol values. The HTML goes to a temporary file that the browser control opens.
    ''' </summary>
    Private Sub UpdateSoePreview()
        Dim strError As String = String.Empty
        Dim evalParams As Aldenor.Data.Expressions.SwExpressionEvaluateParameters
        Dim strHtml As String
        Dim strTempFileFullPath As String


        lblSequenceLoading.Visible = True
        SwForm.HourglassOn(Me)

        If SequenceOfOperationsDocumentTree Is Nothing Then
            strError = LoadSoeDocumentTree()
            If strError <> String.Empty Then GoTo Cleanup
        End If

        evalParams = New Aldenor.Data.Expressions.SwExpressionEvaluateParameters
        ' Symbol values are gathered on every call, so the preview reflects the form's state at
        ' the moment the tab is shown.
        evalParams.SymbolTableVariantCollection = GetSymbolValues()

        strHtml = SequenceOfOperationsDocumentTree.EvaluateAsHtml(Me, evalParams, strError)
        If strError <> String.Empty Then GoTo Cleanup

        strTempFileFullPath = VeltaLiaGlobals.Current.TempFileGetName("Soe") & ".html"

        strError = SwFile.FileWriteAll(strTempFileFullPath, strHtml)
        If strError <> String.Empty Then GoTo Cleanup

        brwSequence.Navigate(strTempFileFullPath)

        ' Blocks this method until the page has loaded while DoEvents keeps the window responsive.
        ' The 250 ms sleep limits the polling to about four checks a second.
        While brwSequence.IsBusy
            System.Windows.Forms.Application.DoEvents()
            System.Threading.Thread.Sleep(250)
        End While
' Reached on both success and failure, so the loading label and the hourglass are always reset,
' and any error is shown once as a warning.
Cleanup:
        lblSequenceLoading.Visible = False
        SwForm.HourglassOff(Me)
        If strError <> String.Empty Then MessageBox.Show(strError, VeltaLiaGlobals.Current.ApplicationTitle, MessageBoxButtons.OK, MessageBoxIcon.Warning)
    End Sub

    ''' <summary>
    ''' Edit mode and browse mode are exclusive: the details group accepts input only while the grid
    ''' and its buttons are disabled, and the other way round.
    ''' </summary>
    Public Property PartListEditMode As Boolean
        Get
            Return mvarPartListEditMode
        End Get
        Set(value As Boolean)
            mvarPartListEditMode = value
            grpPartListPartDetails.Enabled = value
            dgvPartList.Enabled = Not value
            btnPartListAddCustomPart.Enabled = Not value
            btnPartListEditPart.Enabled = Not value
            btnPartListDeletePart.Enabled = Not value
            btnPartListViewPdf.Enabled = Not value
            If value Then
                grpPartListPartDetails.ForeColor = Color.Blue
            Else
                ' Assigning Nothing gives Color.Empty, which returns the group box to its ambient
                ' colour.
                grpPartListPartDetails.ForeColor = Nothing
            End If
            ' Re-runs the selection handler with Nothing arguments so that its logic applies to
            ' the new mode.
            dgvPartList_SelectionChanged(Nothing, Nothing)
        End Set
    End Property


End Class
End Namespace
