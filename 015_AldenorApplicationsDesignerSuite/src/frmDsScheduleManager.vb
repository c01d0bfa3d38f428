' Runs a schedule workbook in Excel from a Windows form. The form can create a schedule by copying
' a template, open a schedule, read its property sheet, and keep the data sheet in step with a
' part-finder form. Public handlers shaped like Excel sheet events take ranges from the data and
' properties sheets. Typing a manufacturer part number, or picking a part in the finder, fills the
' row's lookup fields, raises PopulatingRowWithPartFields and redraws the borders and print area.
' Queued menu items are handed to workbook macros, and chosen menu events come back through a cell
' on the properties sheet. OpenSchedule sets Workbook, both worksheets and ScheduleProperties
' together, and CheckIfWorkbookClosed clears Workbook once Excel no longer answers for it.
#Region " Compile Options "
    Option Explicit On
    Option Strict On
#End Region

#Region " Imports "
    Imports Aldenor.IO.SwFile
    Imports Aldenor.Data.SwDataRow
    Imports Aldenor.Types.SwString
    Imports Aldenor.Types.SwDate
    Imports Aldenor.Office.SwExcel
    Imports System.Runtime.InteropServices.Marshal
    Imports System.Windows.Forms.Application
    Imports ExcelInterop = Microsoft.Office.Interop.Excel
#End Region

#Region " Design Suite - Schedule Manager "

    Partial Public Class frmDsScheduleManager

        ''' <summary>
        ''' Only builds the controls. Initialize must follow, because the close, create and help
        ''' paths read DsGlobals.
        ''' </summary>
        Public Sub New()
            MyBase.New()

            'This call is required by the Windows Form Designer.
            InitializeComponent()

            'Add any initialization after the InitializeComponent() call

        End Sub

#Region " Events "

        ''' <summary>
        ''' InitializationComplete is raised at the end of Initialize, and AfterScheduleOpened at
        ''' the end of a successful OpenSchedule.
        ''' </summary>
        Public Delegate Sub InitializationCompleteEventHandler(ByVal sender As Object, ByVal e As System.EventArgs)
        Public Delegate Sub AfterScheduleOpenedEventHandler(ByVal sender As Object, ByVal e As System.EventArgs)

        Public Event InitializationComplete As InitializationCompleteEventHandler
        Public Event AfterScheduleOpened As AfterScheduleOpenedEventHandler
        ''' <summary>
        ''' Raised after each row fill with the DataRow used and the row number. DataRow is Nothing
        ''' when the row's lookup fields were cleared.
        ''' </summary>
        Public Event PopulatingRowWithPartFields As PopulatingRowWithPartFieldsEventHandler

#End Region

#Region " Properties "

        ' Globals
        Private mvarDsGlobals As DsGlobals
        Public Property DsGlobals() As DsGlobals
            Get
                Return mvarDsGlobals
            End Get
            Set(ByVal Value As DsGlobals)
                mvarDsGlobals = Value
            End Set
        End Property
        ' FileName
        Public Property FileName() As String
            Get
                ' The value lives in the file-name browser control, so reading it gives whatever
                ' the user last picked there. OpenSchedule writes the opened path back.
                Return fnbFileName.FileName
            End Get
            Set(ByVal Value As String)
                fnbFileName.FileName = Value
            End Set
        End Property
        ' ScheduleOpened
        Private mvarScheduleOpened As Boolean
        ''' <summary>
        ''' Only a successful OpenSchedule sets this to True. Until then the Activated handler
        ''' returns at once.
        ''' </summary>
        Public Property ScheduleOpened() As Boolean
            Get
                Return mvarScheduleOpened
            End Get
            Set(ByVal Value As Boolean)
                mvarScheduleOpened = Value
            End Set
        End Property
        ' Workbook
        Private mvarWorkbook As ExcelInterop.Workbook
        Public Property Workbook() As ExcelInterop.Workbook
            Get
                Return mvarWorkbook
            End Get
            Set(ByVal Value As ExcelInterop.Workbook)
                mvarWorkbook = Value
            End Set
        End Property
        ' DataWorksheet
        Private mvarDataWorksheet As ExcelInterop.Worksheet
        Public Property DataWorksheet() As ExcelInterop.Worksheet
            Get
                Return mvarDataWorksheet
            End Get
            Set(ByVal Value As ExcelInterop.Worksheet)
                mvarDataWorksheet = Value
            End Set
        End Property
        ' PropertiesWorksheet
        Private mvarPropertiesWorksheet As ExcelInterop.Worksheet
        Public Property PropertiesWorksheet() As ExcelInterop.Worksheet
            Get
                Return mvarPropertiesWorksheet
            End Get
            Set(ByVal Value As ExcelInterop.Worksheet)
                mvarPropertiesWorksheet = Value
            End Set
        End Property
        ' TargetRange
        Private mvarTargetRange As ExcelInterop.Range
        Public Property TargetRange() As ExcelInterop.Range
            Get
                Return mvarTargetRange
            End Get
            Set(ByVal Value As ExcelInterop.Range)
                ' Assigning a range also moves TargetRowNumber to the range's first row. That row
                ' is where the part finder starts looking for a free row.
                mvarTargetRange = Value
                mvarTargetRowNumber = Value.Row
            End Set
        End Property
        ' TargetRowNumber
        Private mvarTargetRowNumber As Integer
        ''' <summary>
        ''' Can also be set on its own. After a part is added from the finder it moves to the row
        ''' below the new part.
        ''' </summary>
        Public Property TargetRowNumber() As Integer
            Get
                Return mvarTargetRowNumber
            End Get
            Set(ByVal Value As Integer)
                mvarTargetRowNumber = Value
            End Set
        End Property
        ' ScheduleProperties
        Private mvarScheduleProperties As DsScheduleProperties
        Public Property ScheduleProperties() As DsScheduleProperties
            Get
                Return mvarScheduleProperties
            End Get
            Set(ByVal Value As DsScheduleProperties)
                mvarScheduleProperties = Value
            End Set
        End Property
        ' PartFindForm
        Private mvarPartFindForm As frmDsPartFind = Nothing
        ''' <summary>
        ''' Overridable, so a subclass can supply its own finder. If it is assigned before
        ''' Initialize, GetPartFindForm is not called.
        ''' </summary>
        Public Overridable Property PartFindForm() As frmDsPartFind
            Get
                Return mvarPartFindForm
            End Get
            Set(ByVal Value As frmDsPartFind)
                mvarPartFindForm = Value
            End Set
        End Property
        ' DataWorksheetIgnoreChange
        Private mvarDataWorksheetIgnoreChange As Boolean
        ''' <summary>
        ''' While True, DataWorksheet_Change returns at once. The finder path sets it around writing
        ''' the part number so that write does not start a second lookup.
        ''' </summary>
        Public Property DataWorksheetIgnoreChange() As Boolean
            Get
                Return mvarDataWorksheetIgnoreChange
            End Get
            Set(ByVal Value As Boolean)
                mvarDataWorksheetIgnoreChange = Value
            End Set
        End Property
        ' LastBorderRowNumber
        Private mvarLastBorderRowNumber As Integer
        ''' <summary>
        ''' The last data row that UpdateBorders drew borders down to, starting at 0. UpdateBorders
        ''' uses it to skip work when the last row is unchanged and to know how far old borders
        ''' reach.
        ''' </summary>
        Public Property LastBorderRowNumber() As Integer
            Get
                Return mvarLastBorderRowNumber
            End Get
            Set(ByVal Value As Integer)
                mvarLastBorderRowNumber = Value
            End Set
        End Property
        ' HelpFileResourceName
        Private mvarHelpFileResourceName As String
        ''' <summary>
        ''' Name of the RTF resource that ShowHelp loads. An empty name shows a "not available"
        ''' message instead.
        ''' </summary>
        Public Property HelpFileResourceName() As String
            Get
                Return mvarHelpFileResourceName
            End Get
            Set(ByVal Value As String)
                mvarHelpFileResourceName = Value
            End Set
        End Property
        ' ShowScheduleManagerForm
        Private mvarShowScheduleManagerForm As Boolean = False
        ''' <summary>
        ''' When True, the finder's close is turned into a minimize (see PartFindForm_FormClosing),
        ''' and the Activated handler closes this form once the workbook is gone.
        ''' </summary>
        Public Property ShowScheduleManagerForm() As Boolean
            Get
                Return mvarShowScheduleManagerForm
            End Get
            Set(ByVal Value As Boolean)
                mvarShowScheduleManagerForm = Value

                ' Handle the PartFindForm including it's Closing Event
                Try
                    If Value Then
                        ' If PartFindForm is Nothing, AddHandler throws a NullReferenceException,
                        ' which the empty Catch swallows. The flag is still stored either way.
                        AddHandler PartFindForm.FormClosing, AddressOf PartFindForm_FormClosing
                    Else
                        RemoveHandler PartFindForm.FormClosing, AddressOf PartFindForm_FormClosing
                    End If
                Catch ex As Exception
                End Try
            End Set
        End Property
        ' SwitchToExcelWhenAddPart
        Private mvarSwitchToExcelWhenAddPart As Boolean = False
        ''' <summary>
        ''' When True, an added part brings Excel to the front and selects the new row's BomTag
        ''' cell.
        ''' </summary>
        Public Property SwitchToExcelWhenAddPart() As Boolean
            Get
                Return mvarSwitchToExcelWhenAddPart
            End Get
            Set(ByVal Value As Boolean)
                mvarSwitchToExcelWhenAddPart = Value
            End Set
        End Property

#End Region

#Region " Methods - Form: Initialize, Closing, Activated "

        ''' <summary>
        ''' Factory that Initialize uses only when no PartFindForm was assigned. The base returns
        ''' Nothing, so without an override the manager runs with no finder, and the finder wiring
        ''' below is skipped.
        ''' </summary>
        Public Overridable Function GetPartFindForm() As frmDsPartFind
            Return Nothing
        End Function

        Public Sub Initialize(ByVal dsGlobals As DsGlobals)

            Me.DsGlobals = dsGlobals

            Dim frmPartFind As frmDsPartFind

            ' If we've not specified a PartFindForm, instantiate one
            If PartFindForm Is Nothing Then
                frmPartFind = GetPartFindForm()
                PartFindForm = frmPartFind
                If Not frmPartFind Is Nothing Then
                    ' IsSubclassOf is true only for types derived from frmDsPartFindValve, not for
                    ' that class itself. Those types get the two-argument Initialize with False;
                    ' any other finder gets the one-argument form.
                    If frmPartFind.GetType.IsSubclassOf(GetType(frmDsPartFindValve)) Then
                        DirectCast(frmPartFind, frmDsPartFindValve).Initialize(dsGlobals, False)
                    Else
                        frmPartFind.Initialize(dsGlobals)
                    End If
                End If
            Else
                frmPartFind = PartFindForm
            End If

            If Not frmPartFind Is Nothing Then
                ' The handlers are attached whether the finder was created here or assigned
                ' earlier. The finder's Activated event runs this form's Activated handler, so
                ' switching to the finder also checks whether the workbook was closed.
                AddHandler frmPartFind.SelectButtonClicked, AddressOf PartFindForm_SelectButtonClicked
                AddHandler frmPartFind.Activated, AddressOf Me.frmDsScheduleManager_Activated
            End If

            ' If a project has been opened, default the directory in the fileName browser
            If dsGlobals.Project.IsProjectOpen Then
                ' With a project open, the browser starts in the project root, so schedules are
                ' picked from inside the project.
                fnbFileName.FolderName = dsGlobals.Project.ProjectRootPath
            End If
            ' Raised last, once DsGlobals and the finder are in place.
            RaiseEvent InitializationComplete(Me, New System.EventArgs)
        End Sub

        Private Sub PartFindForm_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs)
            ' Closes reported as UserClosing are cancelled and the finder is minimized instead, so
            ' it keeps its state and ShowPartFindDialog can restore it. Other close reasons, such
            ' as shutdown, pass through.
            If e.CloseReason = CloseReason.UserClosing Then
                e.Cancel = True
                PartFindForm.WindowState = FormWindowState.Minimized
            End If
        End Sub

        Public Sub ClosePartFindForm()

            If Not PartFindForm Is Nothing Then
                ' Form.Close called from code is also reported as UserClosing. The handler is
                ' therefore removed first, or this call would only minimize the finder.
                RemoveHandler PartFindForm.FormClosing, AddressOf PartFindForm_FormClosing
                PartFindForm.Close()
            End If

        End Sub

        Private Sub frmDsScheduleManager_Activated(ByVal sender As Object, ByVal e As System.EventArgs) _
                Handles MyBase.Activated
            ' Before any schedule is opened, Workbook is Nothing anyway, so there is nothing to
            ' check.
            If Not ScheduleOpened Then
                Exit Sub
            End If
            CheckIfWorkbookClosed()
            ' The manager closes itself only when the workbook is gone and ShowScheduleManagerForm
            ' is set.
            If Workbook Is Nothing AndAlso Me.ShowScheduleManagerForm Then
                Me.Close()
            End If
        End Sub

        Private Sub frmDsScheduleManager_Deactivate(ByVal sender As Object, ByVal e As System.EventArgs) _
                Handles MyBase.Deactivate
        End Sub

        ''' <summary>
        ''' There are three outcomes. With Workbook Nothing it returns without further work. With a
        ''' workbook that still reports a non-empty name it also returns. An empty name, or any
        ''' exception while reading the name, leads on to KillAllDeadInstances; an exception also
        ''' clears Workbook first.
        ''' </summary>
        Public Sub CheckIfWorkbookClosed()
            Try
                If Workbook Is Nothing Then
                    Exit Sub
                End If
                ' A workbook Excel has already closed usually throws when its Name is read. That
                ' sends control to the Catch rather than this test.
                If Workbook.Name <> String.Empty Then
                    Exit Sub
                End If
            Catch ex As Exception
                ' If any errors whatsoever, set Workbook = Nothing
                Workbook = Nothing
            End Try

            ' Determine if dead instances of excel which we've 'lost control' of, are hanging around.
            KillAllDeadInstances()
        End Sub

        Private Sub frmDsScheduleManager_Closing(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) _
                    Handles MyBase.Closing
            ' Make sure the Schedule Workbook isn't still open
            CheckIfWorkbookClosed()
            ' Runs after CheckIfWorkbookClosed, so a workbook that Excel has released no longer
            ' blocks closing.
            If Not Workbook Is Nothing Then
                MessageBox.Show("Please close the Schedule from Excel", _
                                DsGlobals.Application.ApplicationTitle, _
                                MessageBoxButtons.OK, MessageBoxIcon.None)
                If Not Workbook Is Nothing Then Aldenor.Office.SwExcel.Application.BringToFront(Workbook.Application)
                ' Cancelling keeps this form open while Excel still holds the schedule, so the
                ' manager is not lost while the user is editing.
                e.Cancel = True
            Else
                ' The finder and dead Excel instances are cleaned up only when the form really
                ' closes.
                ClosePartFindForm()

                ' Determine if dead instances of excel which we've 'lost control' of, are hanging around.
                KillAllDeadInstances()
            End If
        End Sub

        ''' <summary>
        ''' Does the same check as the Closing handler but with no cancel to set. Me.Close then runs
        ''' the Closing handler, which checks once more.
        ''' </summary>
        Private Sub btnClose_Click(ByVal sender As Object, ByVal e As System.EventArgs) _
                Handles btnClose.Click
            ' Make sure the Schedule Workbook isn't still open
            CheckIfWorkbookClosed()
            If Not Workbook Is Nothing Then
                MessageBox.Show("Please close the Schedule from Excel", _
                                DsGlobals.Application.ApplicationTitle, _
                                MessageBoxButtons.OK, MessageBoxIcon.None)
                If Not Workbook Is Nothing Then Aldenor.Office.SwExcel.Application.BringToFront(Workbook.Application)
            Else
                Me.Close()
            End If
        End Sub

#End Region

#Region " Methods - Create, Open, Save "

        ''' <summary>
        ''' Describes how a new schedule is made: the suggested file name, the save dialog title,
        ''' and the template file that is copied.
        ''' </summary>
        Public Structure CreateScheduleInfo
            Public DefaultFileName As String
            Public DialogTitle As String
            Public TemplateFullPath As String
        End Structure

        ''' <summary>
        ''' Overridable defaults. A subclass supplies its own template path and names here.
        ''' </summary>
        Public Overridable Function GetCreateScheduleInfo() As CreateScheduleInfo
            Dim result As CreateScheduleInfo

            result.DefaultFileName = "Schedule.xls"
            result.DialogTitle = "Save Schedule As..."
            result.TemplateFullPath = ""

            Return result

        End Function
        Public Sub btnCreateSchedule_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) _
                Handles btnCreateSchedule.Click

            ' Prompt user for destination file name
            Dim strError As String, strFileName As String = String.Empty, strWorkingDirectory As String
            Dim dlg As frmProjectTreeFileOpenSave
            Dim createScheduleInfo As CreateScheduleInfo = GetCreateScheduleInfo()

            ' With a project open, the file is chosen from the project tree dialog. Otherwise a
            ' standard save dialog opens in the current directory.
            If Me.DsGlobals.Project.IsProjectOpen Then
                dlg = New frmProjectTreeFileOpenSave
                dlg.Initialize(Me.DsGlobals.Application.ProjectExplorerForm.ProjectTreeView, _
                               frmProjectTreeFileOpenSave.OpenSaveMode.SaveAs, _
                               "Save Schedule As", _
                               createScheduleInfo.DefaultFileName, "Excel Files (*.xls)", "xls", _
                               String.Empty, Nothing)
                If dlg.ShowDialog() = DialogResult.Cancel Then
                    Exit Sub
                End If
                strFileName = dlg.FileName
            Else
                strWorkingDirectory = System.IO.Directory.GetCurrentDirectory()
                strFileName = GetFileSave(strWorkingDirectory, _
                                          createScheduleInfo.DefaultFileName, _
                                          createScheduleInfo.DialogTitle, _
                                          "Excel Files (*.xls)|*.xls", ".xls")
            End If
            ' Either path can end with no name, for example when the save dialog is dismissed, and
            ' then nothing is created.
            If strFileName = String.Empty Then Exit Sub

            ' Set up destination file for schedule
            If Not FileExists(createScheduleInfo.TemplateFullPath) Then
                strError = "Unable to find Schedule template file '" & createScheduleInfo.TemplateFullPath & "'"
            Else
                ' FileCopy returns an error message, which is empty on success. Only after a
                ' successful copy is the new file opened as the current schedule.
                strError = FileCopy(createScheduleInfo.TemplateFullPath, strFileName, True)
                If strError <> "" Then
                    strError = "Unable to create Schedule: " & strError
                Else
                    strError = OpenSchedule(strFileName)
                End If
            End If
            ' Failures to find the template, to copy it, or to open the copy all end in the one
            ' message box here.
            If strError <> "" Then
                MessageBox.Show(strError, DsGlobals.Application.ApplicationTitle, _
                                MessageBoxButtons.OK, MessageBoxIcon.Error)
            Else
                ' Nothing to do...Workbook and Worksheets are Set now
            End If

        End Sub

        ''' <summary>
        ''' Has the shape of Excel's BeforeSave event. It scans the workbook into the project
        ''' database through ProjectDb.ScanXlsFile, reports any error text, then sets Cancel so
        ''' Excel does not run its own save.
        ''' </summary>
        Private Sub Workbook_BeforeSave(ByVal SaveAsUI As Boolean, ByRef Cancel As Boolean)
            Static boolSuppressChangeEvents As Boolean
            Dim projectDb As ProjectDb
            Dim vsdFile As ProjectDbVsdFile = Nothing
            Dim strError As String

            If boolSuppressChangeEvents Then Exit Sub

            projectDb = New ProjectDb(Me.DsGlobals)
            strError = projectDb.ScanXlsFile(Workbook, Nothing, vsdFile)
            If strError <> "" Then
                MessageBox.Show(strError, DsGlobals.Application.ApplicationTitle, _
                                MessageBoxButtons.OK, MessageBoxIcon.Error)
            End If
            Cancel = True

        End Sub

#End Region

#Region " Methods - Tools Menu "

        ''' <summary>
        ''' One queued menu entry, used by both the tools menu and the context menu until it is
        ''' passed to a workbook macro.
        ''' </summary>
        Private Structure MenuItemInfo
            Public Caption As String
            Public EventName As String
            Public TooltipText As String
            Public BeginGroup As Boolean
        End Structure
        ''' <summary>
        ''' Created on the first AddToolsMenuItem call. While it is Nothing, SetupToolsMenu builds
        ''' no menu.
        ''' </summary>
        Private alToolsMenuItems As ArrayList
        Public Sub AddToolsMenuItem(ByVal strCaption As String, _
                                    ByVal strEventName As String, _
                                    ByVal strToolTipText As String, _
                                    ByVal boolBeginGroup As Boolean)

            Dim menuItemInfo As MenuItemInfo

            menuItemInfo.Caption = strCaption
            menuItemInfo.EventName = strEventName
            menuItemInfo.TooltipText = strToolTipText
            menuItemInfo.BeginGroup = boolBeginGroup

            If alToolsMenuItems Is Nothing Then
                alToolsMenuItems = New ArrayList
            End If
            alToolsMenuItems.Add(menuItemInfo)
        End Sub
        ''' <summary>
        ''' Reads Workbook.Application, so Workbook must already be set. OpenSchedule calls this
        ''' only after assigning it.
        ''' </summary>
        Public Overridable Sub SetupToolsMenu()
            If alToolsMenuItems Is Nothing Then Exit Sub

            Dim menuItemInfo As MenuItemInfo, strMenuItemInfo(,) As String, i As Integer
            Dim xlApp As ExcelInterop.Application = Workbook.Application

            ' The array is sized Count+1 by 6, so rows 1..Count and columns 1..5 are used and row
            ' 0 and column 0 stay empty. With two items it is 3 by 6, UBound gives 2, and the ids
            ' are "101" and "102".
            ReDim strMenuItemInfo(alToolsMenuItems.Count, 5)
            For i = 1 To alToolsMenuItems.Count
                menuItemInfo = CType(alToolsMenuItems.Item(i - 1), MenuItemInfo)
                AddToolsMenuItem(strMenuItemInfo, _
                                 i, _
                                 menuItemInfo.Caption, _
                                 menuItemInfo.EventName, _
                                 menuItemInfo.TooltipText, _
                                 menuItemInfo.BeginGroup)
            Next
            ' The workbook macro DsScheduleCreateToolsMenu receives the item count and the whole
            ' table in one call.
            xlApp.Run("DsScheduleCreateToolsMenu", UBound(strMenuItemInfo), strMenuItemInfo)
        End Sub
        ''' <summary>
        ''' Fills one table row: an id of 100 plus the index, then caption, event name, tooltip, and
        ''' the begin-group flag as "True" or "False".
        ''' </summary>
        Private Sub AddToolsMenuItem(ByVal strMenuItemInfo(,) As String, _
                                     ByVal intIndex As Integer, _
                                     ByVal strCaption As String, _
                                     ByVal strEventName As String, _
                                     ByVal strToolTipText As String, _
                                     ByVal boolBeginGroup As Boolean)
            strMenuItemInfo(intIndex, 1) = CStr(100 + intIndex)
            strMenuItemInfo(intIndex, 2) = strCaption
            strMenuItemInfo(intIndex, 3) = strEventName
            strMenuItemInfo(intIndex, 4) = strToolTipText
            strMenuItemInfo(intIndex, 5) = CStr(boolBeginGroup)
        End Sub

#End Region

#Region " Methods - Context Mnu "

        Public Sub DataWorksheet_SelectionChange(ByVal Target As ExcelInterop.Range)
            ' Keeps the current selection, so the next part added from the finder starts its
            ' search at the selected row.
            TargetRange = Target
        End Sub

        ''' <summary>
        ''' Emptied at every right click and refilled only by an overriding SetupContextMenu.
        ''' </summary>
        Private alContextMenuItems As ArrayList
        Public Sub AddContextMenuItem(ByVal strCaption As String, _
                                     ByVal strEventName As String, _
                                     ByVal strToolTipText As String, _
                                     ByVal boolBeginGroup As Boolean)
            Dim menuItemInfo As MenuItemInfo

            menuItemInfo.Caption = strCaption
            menuItemInfo.EventName = strEventName
            menuItemInfo.TooltipText = strToolTipText
            menuItemInfo.BeginGroup = boolBeginGroup
            If alContextMenuItems Is Nothing Then
                alContextMenuItems = New ArrayList
            End If
            alContextMenuItems.Add(menuItemInfo)
        End Sub
        ''' <summary>
        ''' Each item goes to DsScheduleAddContextMenuItem with its 1-based position. A BeginGroup
        ''' item also calls the separator macro with i-1, so for the third item that call gets 2.
        ''' </summary>
        Public Overridable Sub SetupContextMenu()
            If Not alContextMenuItems Is Nothing Then
                Dim i As Integer, menuItemInfo As MenuItemInfo

                For i = 1 To alContextMenuItems.Count
                    menuItemInfo = CType(alContextMenuItems.Item(i - 1), MenuItemInfo)
                    Workbook.Application.Run("DsScheduleAddContextMenuItem", i, menuItemInfo.Caption, menuItemInfo.EventName)

                    If menuItemInfo.BeginGroup Then Workbook.Application.Run("DsScheduleSetContextMenuSeparator", i - 1)
                Next
            End If
        End Sub

        ''' <summary>
        ''' Clears last time's custom items in Excel, records the clicked range, and empties the
        ''' list. The base SetupContextMenu only replays that now-empty list, so custom items appear
        ''' only when an override queues them with AddContextMenuItem.
        ''' </summary>
        Public Sub DataWorksheet_BeforeRightClick(ByVal Target As ExcelInterop.Range, ByRef Cancel As Boolean)
            ' Clear additional Context Menu Items
            Workbook.Application.Run("DsScheduleClearContextMenuItems")

            ' Be sure to set TargetRange Property
            TargetRange = Target

            ' The SetupContextMenu AddContextMenuItem(s) must be specified to add custom items
            alContextMenuItems = Nothing
            SetupContextMenu()
        End Sub

        ''' <summary>
        ''' Receives the event name of a chosen menu item, read from the properties sheet. The base
        ''' does nothing with it.
        ''' </summary>
        Public Overridable Sub OnScheduleMenuEvent(ByVal strEventName As String)
            ' Do Nothing...this is for overriding
        End Sub

        Public Sub PropertiesWorksheet_Change(ByVal Target As ExcelInterop.Range)
            Static boolPropertiesWorksheetIgnore As Boolean
            ' Only cell E1 (row 1, column 5) of the properties sheet carries menu event names.
            ' Changes to any other cell are ignored.
            If Target.Row = 1 AndAlso Target.Column = 5 Then
                ' The static flag makes changes to E1 alternate. The first is passed to
                ' OnScheduleMenuEvent, the second is skipped and clears the flag, the third is
                ' handled again, and so on.
                If boolPropertiesWorksheetIgnore Then
                    boolPropertiesWorksheetIgnore = False
                Else
                    Dim strEventName As String = GetCellStringValue(PropertiesWorksheet, 1, 5)
                    OnScheduleMenuEvent(strEventName)
                    boolPropertiesWorksheetIgnore = True
                End If
            End If
        End Sub

#End Region

#Region " Methods - ProjectProperties "

        Public Sub InsertProjectPropertyValue(ByVal strProjectPropertyName As String, _
                                              ByVal strProjectPropertyValue As String)
            Dim field As DsScheduleField
            ' A property with no matching schedule field is skipped, so a template may leave out
            ' any of these cells.
            field = ScheduleProperties.Fields.Item(strProjectPropertyName)
            If Not field Is Nothing Then
                SetCellValue(DataWorksheet, field.RowNumber, field.ColumnNumber, strProjectPropertyValue)
            End If
        End Sub
        ''' <summary>
        ''' Writes the project's details into whatever cells the schedule's property table maps them
        ''' to.
        ''' </summary>
        Public Sub InsertProjectProperties()
            Dim projectGlobals As DsProjectGlobals = Me.DsGlobals.Project
            InsertProjectPropertyValue("ProjectName", projectGlobals.ProjectName)
            InsertProjectPropertyValue("ProjectNumber", projectGlobals.ProjectNumber)
            InsertProjectPropertyValue("ProjectAddress1", projectGlobals.ProjectAddress1)
            InsertProjectPropertyValue("ProjectAddress2", projectGlobals.ProjectAddress2)
            InsertProjectPropertyValue("ProjectArchitect", projectGlobals.ProjectArchitect)
            InsertProjectPropertyValue("ProjectOwner", projectGlobals.ProjectOwner)
            InsertProjectPropertyValue("ProjectEngineer", projectGlobals.ProjectEngineer)
            InsertProjectPropertyValue("ProjectContractor", projectGlobals.ProjectContractor)
            InsertProjectPropertyValue("ProjectArchitect", projectGlobals.ProjectArchitect)
            InsertProjectPropertyValue("ProjectCreatedBy", projectGlobals.ProjectCreatedBy)
            ' The creation date is formatted through SwDate.Format before it is written, unlike
            ' the plain string values above.
            InsertProjectPropertyValue("ProjectCreatedOn", Aldenor.Types.SwDate.Format(projectGlobals.ProjectCreatedOn, "mm/dd/yyyy"))
        End Sub

#End Region

#Region " Methods - ShowPartFindDialog "

        Public Sub ShowPartFindDialog()
            ' Does nothing when there is no finder or it was disposed. Otherwise it makes the
            ' finder visible, restores it if PartFindForm_FormClosing left it minimized, and
            ' brings it to the front.
            If Not (PartFindForm Is Nothing OrElse PartFindForm.IsDisposed) Then
                PartFindForm.Visible = True
                If PartFindForm.WindowState = FormWindowState.Minimized Then
                    PartFindForm.WindowState = FormWindowState.Normal
                End If
                PartFindForm.Activate()
                PartFindForm.BringToFront()
            End If
        End Sub
        Private Sub btnShowFindPart_Click(ByVal sender As Object, ByVal e As System.EventArgs) _
                Handles btnShowFindPart.Click
            ShowPartFindDialog()
        End Sub
        ''' <summary>
        ''' Handler for the finder's SelectButtonClicked. It writes the selected part into the first
        ''' free data row.
        ''' </summary>
        Public Sub PartFindForm_SelectButtonClicked(ByVal sender As Object, _
                                                    ByVal e As System.ComponentModel.CancelEventArgs)
            ' Make sure the Schedule Workbook isn't still open
            CheckIfWorkbookClosed()

            ' Check for Excel Workbook closed
            If Workbook Is Nothing Then
                MessageBox.Show("The Schedule Workbook is not Open in Excel", String.Empty, _
                                MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                Exit Sub
            End If

            ' The wait cursor and DoEvents let the cursor repaint before the sheet is scanned.
            PartFindForm.Cursor = Cursors.WaitCursor
            System.Windows.Forms.Application.DoEvents()
            ' Find the first row with a blank MfgPartNumber
            Dim dr As DataRow, field As DsScheduleField, intRowIndex As Integer

            ' With no MfgPartNumber field, nothing is added and only the cursor is reset.
            field = ScheduleProperties.Fields.Item("MfgPartNumber")
            If Not field Is Nothing Then
                intRowIndex = TargetRowNumber
                ' The start row is clamped to the first data row. With DataFirstRowNumber 5 and
                ' TargetRowNumber 0, the search starts at 5. If rows 5 and 6 hold parts and row 7
                ' is blank, the part goes into row 7 and TargetRowNumber becomes 8.
                If intRowIndex < ScheduleProperties.DataFirstRowNumber Then
                    intRowIndex = ScheduleProperties.DataFirstRowNumber
                End If
                ' The search stops at the first blank part number or at row 2000. A start row
                ' of 2000 or more adds nothing.
                Do Until GetCellStringValue(DataWorksheet, intRowIndex, field.ColumnNumber).Trim = String.Empty _
                       OrElse intRowIndex >= 2000
                    intRowIndex = intRowIndex + 1
                Loop
                If intRowIndex < 2000 Then
                    dr = PartFindForm.SelectedDataRow
                    If Not dr Is Nothing Then
                        ' Add the Part data to the next available row
                        Me.DataWorksheetIgnoreChange = True
                        SetCellValue(DataWorksheet, intRowIndex, field.ColumnNumber, _
                                     GetStringValue(dr, "MfgPartNumber", "", ""))

                        Me.DataWorksheetIgnoreChange = False
                        PopulateRowWithPartFields(dr, intRowIndex)
                        TargetRowNumber = intRowIndex + 1
                        PartFindForm.Cursor = Cursors.Default
                        System.Windows.Forms.Application.DoEvents()
                        If SwitchToExcelWhenAddPart Then
                            Aldenor.Office.SwExcel.Application.BringToFront(Workbook.Application)
                            field = ScheduleProperties.Fields.Item("BomTag")
                            If Not field Is Nothing Then
                                GetCellAsRange(DataWorksheet, intRowIndex, field.ColumnNumber).Select()
                            End If
                        End If
                        ' Cancel is set only when a part was actually written. On every other path
                        ' it is left as received.
                        e.Cancel = True
                    End If
                End If
            End If
            ' Reached on every path past the workbook check, so the wait cursor never stays on.
            PartFindForm.Cursor = Cursors.Default
            System.Windows.Forms.Application.DoEvents()
        End Sub
        ''' <summary>
        ''' Looks up a part by its typed number. The base returns Nothing, so unless this is
        ''' overridden a typed number clears the row's lookup fields.
        ''' </summary>
        Public Overridable Function GetPartDataRow(ByVal strMfgPartNumber As String) As DataRow
            Return Nothing
        End Function

#End Region

#Region " Methods - DataWorksheet_Change "

        Public Sub DataWorksheet_Change(ByVal Target As ExcelInterop.Range)
            Dim strMfgPartNumber As String

            If Me.DataWorksheetIgnoreChange Then
                Exit Sub
            End If

            ' Only rows at or below the first data row, with auto lookup on and an MfgPartNumber
            ' field present, go any further.
            If Target.Row >= ScheduleProperties.DataFirstRowNumber Then
                If Not ScheduleProperties.DataAutoLookupPartDetail Then
                    Exit Sub
                End If
                Dim field As DsScheduleField
                field = ScheduleProperties.Fields.Item("MfgPartNumber")
                If field Is Nothing Then
                    Exit Sub
                End If


                ' Row and Column of a range give its top-left cell, so in a multi-cell change only
                ' that cell decides whether a lookup runs and which row is filled.
                If Target.Column = field.ColumnNumber Then


                    strMfgPartNumber = ""
                    Dim dr As DataRow

                    strMfgPartNumber = GetCellStringValue(DataWorksheet, Target.Row, Target.Column).Trim
                    ' Clearing a part number blanks the row's lookup fields. A non-blank number is
                    ' looked up and the result is written, even when that result is Nothing.
                    If strMfgPartNumber = String.Empty Then
                        PopulateRowWithPartFields(Nothing, Target.Row)
                    Else
                        dr = GetPartDataRow(strMfgPartNumber)
                        PopulateRowWithPartFields(dr, Target.Row)
                    End If
                End If


            End If
        End Sub
        ''' <summary>
        ''' Writes every field marked PopulateOnLookup into the given row from the DataRow. A
        ''' Nothing DataRow blanks those cells.
        ''' </summary>
        Private Sub PopulateRowWithPartFields(ByVal dr As DataRow, _
                                              ByVal intRowNumber As Integer)
            Dim strValue As String, field As DsScheduleField
            For Each field In ScheduleProperties.Fields
                If field.PopulateOnLookup Then
                    If dr Is Nothing Then
                        strValue = ""
                    Else
                        Select Case field.Format
                            Case "BooleanYN"
                                ' BooleanYN fields are written as "Y" or "N".
                                strValue = CStr(IIf(GetBooleanValue(dr, field.FieldName), "Y", "N"))
                            Case Else
                                ' Look for a property with the DisplayText (LookupTable Value)
                                strValue = GetStringValue(dr, field.FieldName & "DisplayText", "", "COLUMN_NOT_FOUND")
                                If strValue = "COLUMN_NOT_FOUND" Then
                                    strValue = GetStringValue(dr, field.FieldName, "", "")
                                End If
                        End Select
                    End If
                    SetCellValue(DataWorksheet, intRowNumber, field.ColumnNumber, strValue)
                End If
            Next
            ' Raise an Event
            RaiseEvent PopulatingRowWithPartFields(Me, New PopulatingRowEventArgs(dr, intRowNumber))

            ' Update the borders
            UpdateBorders()

        End Sub

#End Region

#Region " Methods - Update borders "

        ''' <summary>
        ''' Event data for PopulatingRowWithPartFields. DataRow is Nothing when the row was cleared.
        ''' </summary>
        Public Class PopulatingRowEventArgs
            Inherits EventArgs
            Public DataRow As DataRow
            Public RowNumber As Integer

            Public Sub New(ByVal dr As DataRow, ByVal intRowNumber As Integer)
                DataRow = dr
                RowNumber = intRowNumber
            End Sub

        End Class
        Public Delegate Sub PopulatingRowWithPartFieldsEventHandler(ByVal sender As Object, ByVal e As PopulatingRowEventArgs)

        Public Function UpdateBorders() As String

            Dim intLastRowWithData As Integer = LastRowWithData(DataWorksheet)
            ' When the last data row has not moved since the last call, the borders already match
            ' and nothing is redrawn.
            If LastBorderRowNumber = intLastRowWithData Then
                Return String.Empty
            End If

            Dim rngStart As ExcelInterop.Range, rngNew As ExcelInterop.Range

            ' Clear borders outside of schedule area
            ' Set columns on left border (column 1) and right border (last data column)
            rngStart = DataWorksheet.Range( _
                DataWorksheet.Cells(intLastRowWithData + 1, 1), _
                DataWorksheet.Cells(Math.Max(intLastRowWithData, LastBorderRowNumber) + 5, _
                                    ScheduleProperties.DataLastColumnNumber))
            SetBorders(rngStart, True)

            ' Set borders
            rngNew = DataWorksheet.Range( _
                DataWorksheet.Cells(ScheduleProperties.DataFirstRowNumber, 1), _
                DataWorksheet.Cells(intLastRowWithData, ScheduleProperties.DataLastColumnNumber))
            SetBorders(rngNew)

            ' Set the PrintArea
            DataWorksheet.PageSetup.PrintArea = _
                "$1:$" & CStr(intLastRowWithData)

            ' Take note of the last bordered row
            LastBorderRowNumber = intLastRowWithData
            Return String.Empty
        End Function
        ''' <summary>
        ''' Finds the last schedule row that has a part number, scanning only the MfgPartNumber
        ''' column.
        ''' </summary>
        Public Function LastRowWithData(ByVal xlSheet As ExcelInterop.Worksheet) As Integer

            ' Use the UsedRange, which is not always accurate
            ' Must at least look at the column with the MfgPartNumber
            ' Continue until 5 consecutive blank rows are found

            Dim field As DsScheduleField, intLastRowNumber As Integer, intStartRowNumber As Integer

            field = ScheduleProperties.Fields.Item("MfgPartNumber")
            ' Without an MfgPartNumber field this exits and returns 0, the Integer default.
            If field Is Nothing Then Exit Function

            ' Starts at the first data row, so when the field exists the result is never below
            ' DataFirstRowNumber, even on an empty sheet.
            intLastRowNumber = ScheduleProperties.DataFirstRowNumber
            With xlSheet.UsedRange
                For intStartRowNumber = ScheduleProperties.DataFirstRowNumber _
                                        To .Row + .Rows.Count - 1
                    If Not GetCellStringValue(xlSheet, intStartRowNumber, field.ColumnNumber).Trim() = String.Empty Then


                        intLastRowNumber = intStartRowNumber

                    End If
                    ' The test runs after the row is read. With the last part in row 10 and rows
                    ' 11 to 16 blank, the loop exits at row 16, so six blank rows in a row end the
                    ' scan.
                    If intStartRowNumber > intLastRowNumber + 5 Then Exit For
                Next
                Return intLastRowNumber
            End With
        End Function
        ''' <summary>
        ''' Gives a range's corner columns and rows through the ByRef arguments.
        ''' </summary>
        Public Sub GetRangeArea(ByVal rng As ExcelInterop.Range, _
                                ByRef intColLeft As Integer, ByRef intColRight As Integer, _
                                ByRef intRowTop As Integer, ByRef intRowBottom As Integer)

            Dim strRange As String, intColon As Integer, strCell As String

            ' The R1C1 address looks like R2C3 for one cell or R2C3:R10C8 for an area. Each side
            ' of the colon is parsed for its row and column.
            strRange = rng.Address(, , ExcelInterop.XlReferenceStyle.xlR1C1)
            intColon = InStr(strRange, ":")
            If intColon = 0 Then
                ParseR1C1(strRange, intRowTop, intColLeft)
                ' A single cell gives equal left and right columns and equal top and bottom rows.
                intColRight = intColLeft
                intRowBottom = intRowTop
            Else
                strCell = StrLeft(strRange, intColon - 1)
                ParseR1C1(strCell, intRowTop, intColLeft)
                strCell = Mid(strRange, intColon + 1)
                ParseR1C1(strCell, intRowBottom, intColRight)
            End If

        End Sub
        Public Sub SetBorders(ByVal rng As ExcelInterop.Range, Optional ByVal boolRemove As Boolean = False)

            ' On Error Resume Next means a border property that fails is skipped and the rest are
            ' still set.
            On Error Resume Next

            With rng
                ' Diagonal lines are removed whether borders are being drawn or cleared.
                .Borders(ExcelInterop.XlBordersIndex.xlDiagonalDown).LineStyle = ExcelInterop.XlLineStyle.xlLineStyleNone
                .Borders(ExcelInterop.XlBordersIndex.xlDiagonalUp).LineStyle = ExcelInterop.XlLineStyle.xlLineStyleNone
                If Not boolRemove Then
                    Dim i As ExcelInterop.XlBordersIndex
                    ' XlBordersIndex runs from xlEdgeLeft (7) through xlInsideHorizontal (12).
                    ' That loops over the left, top, bottom and right edges and both inside lines,
                    ' but the top edge is skipped and never changed.
                    For i = ExcelInterop.XlBordersIndex.xlEdgeLeft To ExcelInterop.XlBordersIndex.xlInsideHorizontal
                        If i <> ExcelInterop.XlBordersIndex.xlEdgeTop Then
                            With .Borders(i)
                                .LineStyle = ExcelInterop.XlLineStyle.xlContinuous
                                .Weight = ExcelInterop.XlBorderWeight.xlThin
                                'Setting the Automatic color for this application only
                                .ColorIndex = ExcelInterop.Constants.xlAutomatic
                            End With
                        End If
                    Next
                Else
                    Dim i As ExcelInterop.XlBordersIndex
                    For i = ExcelInterop.XlBordersIndex.xlEdgeLeft To ExcelInterop.XlBordersIndex.xlInsideHorizontal
                        If i <> ExcelInterop.XlBordersIndex.xlEdgeTop Then
                            .Borders(i).LineStyle = ExcelInterop.XlLineStyle.xlLineStyleNone
                        End If
                    Next
                End If

            End With
        End Sub
#End Region

#Region " Methods - Open Form "

        Private Sub fnbFileName_FileNameChanged(ByVal sender As Object, ByVal e As System.EventArgs) _
                Handles fnbFileName.FileNameChanged
            ' Once a file is picked, opening it is offered instead of creating a new one.
            btnCreateSchedule.Enabled = False
            btnOpenSchedule.Enabled = True
        End Sub
        ''' <summary>
        ''' Opens the schedule workbook in Excel (the file chosen in the file-name browser when
        ''' strFileName is empty) and reads its DsScheduleProperties sheet. Returns an error
        ''' message, or an empty string on success.
        ''' </summary>
        Public Function OpenSchedule(ByVal strFileName As String) As String
            Dim strError As String = String.Empty
            ' An empty argument, as passed by the Open button, means the file chosen in the
            ' browser.
            If strFileName = String.Empty Then strFileName = fnbFileName.FileName
            Dim xlBook As ExcelInterop.Workbook = Aldenor.Office.SwExcel.Application.OpenWorkbook(strFileName, False, strError)
            If strError <> String.Empty Then Return strError
            Dim props As New DsScheduleProperties
            strError = props.LoadPropertyTable(xlBook)
            ' Nothing is assigned until both the workbook and its property table load. A failure
            ' therefore leaves any earlier schedule state untouched.
            If strError <> String.Empty Then Return strError

            FileName = strFileName
            Workbook = xlBook
            ScheduleProperties = props
            ' The properties sheet is found by name, while the data sheet is always the workbook's
            ' first worksheet.
            PropertiesWorksheet = Aldenor.Office.SwExcel.Workbook.GetWorksheetByName(xlBook, "DsScheduleProperties")
            DataWorksheet = CType(xlBook.Worksheets(1), ExcelInterop.Worksheet)
            ' Must follow the Workbook assignment, since it reads Workbook.Application.
            SetupToolsMenu()
            ' With a schedule open the manager switches to it and its part selector, and takes its options.
            chkAutoLookupPartInfo.Checked = props.DataAutoLookupPartDetail
            grpSwitchTo.Enabled = True
            grpOptions.Enabled = True
            ' Set last, so the Activated handler starts watching the workbook only once everything
            ' is in place.
            ScheduleOpened = True
            RaiseEvent AfterScheduleOpened(Me, New System.EventArgs)
            Return String.Empty
        End Function
        Private Sub btnOpenSchedule_Click(ByVal sender As Object, ByVal e As System.EventArgs) _
                Handles btnOpenSchedule.Click
            Dim strError As String

            ' Open the specified Schedule
            strError = OpenSchedule("")
            If strError <> "" Then
                MessageBox.Show("Unable to Open Schedule: " & strError, _
                                DsGlobals.Application.ApplicationTitle, _
                                MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            End If
        End Sub
        Private Sub chkAutoLookupPartInfo_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) _
                Handles chkAutoLookupPartInfo.CheckedChanged
            ' Updates the in-memory flag that DataWorksheet_Change reads, and writes the same
            ' setting into the properties sheet.
            ScheduleProperties.DataAutoLookupPartDetail = chkAutoLookupPartInfo.Checked
            ScheduleProperties.SetPropertyValue(PropertiesWorksheet, "Data.AutoLookupPartDetail", chkAutoLookupPartInfo.Checked)
        End Sub
        Private Sub btnHelp_Click(ByVal sender As Object, ByVal e As System.EventArgs) _
                Handles btnHelp.Click
            ShowHelp()
        End Sub
        Public Sub ShowHelp()
            ' Display the HelpTopic specified in the Properties of this form
            Dim frmHelp As frmRtfFileWindow

            ' With no resource name, a message is shown instead of an empty help window.
            If HelpFileResourceName <> String.Empty Then
                frmHelp = New frmRtfFileWindow
                frmHelp.Text = Me.DsGlobals.Application.ApplicationTitle
                frmHelp.LoadFromResource(HelpFileResourceName)
                frmHelp.Show()
            Else
                MessageBox.Show("Help is not available on this topic", _
                                Me.DsGlobals.Application.ApplicationTitle, _
                                MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            End If
        End Sub
        Private Sub btnShowSchedule_Click( _
                ByVal sender As Object, ByVal e As System.EventArgs) _
                Handles btnShowSchedule.Click
            ' Make sure the Schedule Workbook isn't still open
            CheckIfWorkbookClosed()
            ' When the workbook has been closed in Excel, CheckIfWorkbookClosed clears it and
            ' nothing is brought forward.
            If Not Workbook Is Nothing Then Aldenor.Office.SwExcel.Application.BringToFront(Workbook.Application)
        End Sub

#End Region

    End Class

#End Region
