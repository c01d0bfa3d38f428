' Manages valve schedules kept in Excel workbooks. It adds valve commands to the tools and context
' menus and routes every menu command through OnScheduleMenuEvent. Part lookups try the cached
' ValveBodies table first and then ValveAssemblies. A convert button becomes enabled when a file
' name is chosen and is disabled once a schedule opens. The conversion strips the workbook's macro
' code, copies in a properties sheet, tags the file's custom properties and reopens the file as a
' schedule. While a part row is being populated, the handler at the end fills quantity, flow rate
' and actuator columns from the part-find dialog's current settings.
Imports System.Windows.Forms
Imports Aldenor.Office
Imports Aldenor.Types
Imports Microsoft.Office.Interop
Imports Aldenor.IO
Imports Aldenor.Data

Public Class frmDsScheduleManagerValves
    Inherits frmDsScheduleManager

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call

    End Sub

    ''' <summary>
    ''' Builds a new dialog on every call, with images loaded from the images folder under the
    ''' application path. The trailing-slash path lets the folder name be appended directly.
    ''' </summary>
    Public Overloads Overrides Function GetPartFindForm() As frmDsPartFind
        Dim frmPartFind As New frmDsPartFindValveSchedule
        frmPartFind.ShowImages = True
        frmPartFind.ImagePath = SwFile.ApplicationPathWithTrailingSlash & "images\"
        Return frmPartFind
    End Function

    ''' <summary>
    ''' Overloads the base property with the valve dialog type so the populate handler can reach
    ''' nudFlowGpm, optLbsHr and DataGridContains. Both get and set pass straight through to the
    ''' base storage.
    ''' </summary>
    Public Overloads Property PartFindForm() As frmDsPartFindValve
        Get
            Return MyBase.PartFindForm
        End Get
        Set(ByVal Value As frmDsPartFindValve)
            MyBase.PartFindForm = Value
        End Set
    End Property

    ''' <summary>
    ''' The valve items are added before the base class adds its own items. Insert Project
    ''' Properties is offered only while a project is open.
    ''' </summary>
    Public Overloads Overrides Sub SetupToolsMenu()
        AddToolsMenuItem("&Select Valve Part", "ShowValveWizard", "Select Valve Body/Assemly from Valve Wizard", False)
        If DsGlobals.Project.IsProjectOpen Then AddToolsMenuItem("&Insert Project Properties", "InsertProjectProperties", "Insert Project Properties into Schedule", False)
        AddToolsMenuItem("&Options", "ShowOptions", "Valve Schedule Options", True)
        MyBase.SetupToolsMenu()
    End Sub

    Public Overloads Overrides Sub SetupContextMenu()
        ' Rows at or below the schedule's first data row get the wizard command, and header rows
        ' above it get Insert Project Properties. For example, with DataFirstRowNumber 5, row 5
        ' offers the wizard and row 4 offers the insert.
        If TargetRange.Row >= ScheduleProperties.DataFirstRowNumber Then
            AddContextMenuItem("&Select Valve From Wizard", "ShowValveWizard", "Select Valve Body/Assemly from Valve Wizard", True)
        ElseIf TargetRange.Row < ScheduleProperties.DataFirstRowNumber Then
            If DsGlobals.Project.IsProjectOpen Then AddContextMenuItem("&Insert Project Properties", "InsertProjectProperties", "Insert Project Properties into Schedule", True)
        End If
        MyBase.SetupContextMenu()
    End Sub

    Private Sub frmDsScheduleManagerValves_Disposed(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Disposed
    End Sub

    ''' <summary>
    ''' Picks the valve help file and shows this window once initialization completes.
    ''' </summary>
    Private Sub frmDsScheduleManagerValves_InitializationComplete(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.InitializationComplete
        HelpFileResourceName = "HelpValveSchedule.rtf"
        ShowScheduleManagerForm = True
    End Sub

    ''' <summary>
    ''' Any command name not listed here is ignored.
    ''' </summary>
    Public Overloads Overrides Sub OnScheduleMenuEvent(ByVal strEventName As String)
        Select Case strEventName
            Case "InsertProjectProperties"
                InsertProjectProperties()
            Case "ShowValveWizard"
                ShowPartFindDialog()
            ' The options are on this window, so the command shows it and brings it to the front.
            Case "ShowOptions"
                Me.Show()
                Me.Activate()
            Case "ShowHelp"
                ShowHelp()
        End Select
    End Sub

    ''' <summary>
    ''' Searches valve bodies first and consults assemblies only when no body matched. It returns
    ''' Nothing when neither table is cached or neither contains the part number. The same
    ''' strKeyValue variable is passed to both FindRow calls.
    ''' </summary>
    Public Overloads Overrides Function GetPartDataRow(ByVal strMfgPartNumber As System.String) As System.Data.DataRow
        Dim drPart As DataRow = Nothing
        Dim ltValveBodies As SwLookupTable
        Dim ltValveAssemblies As SwLookupTable
        Dim strKeyValue As String = String.Empty

        ltValveBodies = DsGlobals.Application.PartsDb.GetLookupTableFromCache("ValveBodies")
        '
        ' The parts data may not be cached, so bail if needed
        '
        If Not ltValveBodies Is Nothing Then
            ltValveBodies.IgnoreErrors = True
            ' IgnoreErrors is set on the table just before the lookup.
            drPart = ltValveBodies.FindRow("MfgPartNumber", strMfgPartNumber, strKeyValue)
        End If

        If drPart Is Nothing Then
            ltValveAssemblies = DsGlobals.Application.PartsDb.GetLookupTableFromCache("ValveAssemblies")
            '
            ' The parts data may not be cached, so bail if needed
            '
            If Not ltValveAssemblies Is Nothing Then
                ltValveAssemblies.IgnoreErrors = True
                drPart = ltValveAssemblies.FindRow("MfgPartNumber", strMfgPartNumber, strKeyValue)
            End If
        End If

        Return drPart
    End Function

    ''' <summary>
    ''' Conversion is possible only after a file is picked, and opening a schedule turns the button
    ''' off again.
    ''' </summary>
    Private Sub fnbFileName_FileNameChanged(ByVal sender As Object, ByVal e As EventArgs) Handles fnbFileName.FileNameChanged
        btnConvertValveSchedule.Enabled = True
    End Sub

    Private Sub frmDsScheduleManagerValves_AfterScheduleOpened(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.AfterScheduleOpened
        btnConvertValveSchedule.Enabled = False
    End Sub

    ''' <summary>
    ''' CreateScheduleInfo is filled in as a local value and returned.
    ''' </summary>
    Public Overloads Overrides Function GetCreateScheduleInfo() As CreateScheduleInfo
        Dim valueReturned As frmDsScheduleManager.CreateScheduleInfo

        With valueReturned
            .DefaultFileName = "Valve Schedule.xls"
            .DialogTitle = "Save Valve Schedule As..."
            .TemplateFullPath = DsGlobals.Application.GetTemplateFileName("ValveWizard", False)
        End With

        Return valueReturned
    End Function

    ''' <summary>
    ''' Every failure stores a message in strError and jumps to a label. CloseExcel always closes
    ''' both workbooks and quits Excel. The file's custom properties are written only after Excel
    ''' has let go of the file and no error has occurred. ExitRoutine reports any message.
    ''' </summary>
    Private Sub btnConvertValveSchedule_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnConvertValveSchedule.Click
        Dim strError As String = String.Empty
        Dim strMacroText As String
        Dim assemblyName As String
        Dim conversionFile As String
        Dim appExcel As Excel.Application
        Dim objWorkbookTarget As Excel.Workbook = Nothing
        Dim objWorkbookSource As Excel.Workbook = Nothing
        Dim objWorksheet As Excel.Worksheet

        ' If Excel fails to start, the routine goes straight to ExitRoutine, because there is no
        ' Excel instance to clean up.
        appExcel = SwExcel.Application.StartApplication(strError)
        If strError <> "" Then
            GoTo ExitRoutine
        End If

        objWorkbookTarget = SwExcel.Application.OpenWorkbook(appExcel, fnbFileName.FileName, False, strError)
        If strError <> "" Then
            GoTo CloseExcel
        End If

        ' Any exception inside this block becomes strError and falls through to the CloseExcel
        ' cleanup.
        Try
        strMacroText = SwVbe.GetProcedureCode(objWorkbookTarget, "Sheet3", "DSReference")
        ' A workbook qualifies only if the text of the DSReference procedure on Sheet3 contains
        ' the VLVWIZ: marker.
        If InStr(strMacroText, "DSReference = ""VLVWIZ:") = 0 Then
            strError = "The Excel file '" & fnbFileName.FileName & "' is not a Designer Suite 2002 Valve Schedule."
            GoTo CloseExcel
        End If

        ' Choosing Cancel is treated as an error so that Excel still gets closed and the user sees
        ' a message.
        If MessageBox.Show("Are you sure you want to convert this Designer Suite 2002 Valve Schedule?  " & _
                "No data will be changed, but you will no longer be able to use it with the Designer Suite 2002 Valve Wizard.", _
                "Designer Suite 2005", MessageBoxButtons.OKCancel, MessageBoxIcon.Question) = DialogResult.Cancel Then
            strError = "Conversion Canceled"
            GoTo CloseExcel
        End If

        conversionFile = DsGlobals.Application.ApplicationPath & "\Templates\Spreadsheets\Valve Wizard 2002 Conversion.xls"
        objWorkbookSource = SwExcel.Application.OpenWorkbook(appExcel, conversionFile, True, strError)
        If strError <> "" Then
            strError = "Unable to load Valve Wizard spreadsheet conversion information: " & strError
            GoTo CloseExcel
        End If

        ' Removes the old sheet code, form, modules and DLL reference before the properties sheet
        ' is added.
        SwVbe.RemoveModuleCode(objWorkbookTarget, "Sheet1")
        SwVbe.RemoveModuleCode(objWorkbookTarget, "Sheet3")
        SwVbe.RemoveModule(objWorkbookTarget, "frmOptions")
        SwVbe.RemoveModule(objWorkbookTarget, "modMisc")
        SwVbe.RemoveModule(objWorkbookTarget, "modValveWizard")
        SwVbe.RemoveReference(objWorkbookTarget, "DSValve.dll")

        objWorksheet = Aldenor.Office.SwExcel.Workbook.GetWorksheetByName(objWorkbookSource, "DsScheduleProperties")

        If objWorksheet Is Nothing Then
            strError = "Unable to find Properties tab in conversion worksheet"
            GoTo CloseExcel
        End If

        ' Copies the DsScheduleProperties sheet so that it becomes the last tab of the target
        ' workbook.
        objWorksheet.Copy(After:=objWorkbookTarget.Worksheets(objWorkbookTarget.Worksheets.Count))

        ' Alerts are turned off so that Save runs without prompting the user.
        objWorkbookTarget.Application.DisplayAlerts = False
        objWorkbookTarget.Save()
        Catch ex As Exception
            strError = ex.Message
        End Try

CloseExcel:
        ' Both workbooks close without saving, because the target was already saved inside the Try
        ' block.
        If Not objWorkbookTarget Is Nothing Then objWorkbookTarget.Close(False)
        If Not objWorkbookSource Is Nothing Then objWorkbookSource.Close(False)
        appExcel.Quit()
        SwExcel.Application.KillAllDeadInstances()

        If strError <> "" Then
            GoTo ExitRoutine
        End If

        ' These properties tag the file with the ValveSchedule class and description. Then
        ' OpenSchedule("") reopens it.
        SwOleFileProperties.SetCustomPropertyValue(fnbFileName.FileName, "DsScheduleClassName", "Ds.Schedule.ValveSchedule")
        SwOleFileProperties.SetCustomPropertyValue(fnbFileName.FileName, "DsDocumentDescription", "Valve Schedule")
        assemblyName = OpenSchedule("")

ExitRoutine:
        If strError <> "" Then MessageBox.Show("Unable to Convert Valve Schedule: " & strError, "Designer Suite 2005", MessageBoxButtons.OK, MessageBoxIcon.Error)
    End Sub

    ''' <summary>
    ''' Reentrancy flag for the populate handler below.
    ''' </summary>
    Dim mbValveWizUpdate As Boolean

    Private Sub ScheduleManagerValues_PopulatingRowWithPartFields(ByVal sender As Object, ByVal e As PopulatingRowEventArgs) Handles Me.PopulatingRowWithPartFields
        Dim intColumn As Integer
        Dim dblFlowRate As Double
        Dim dblWeightRate As Double

        ' While the flag is set, a nested raise of this event returns immediately.
        If mbValveWizUpdate Then Exit Sub

        mbValveWizUpdate = True

        ' GetFieldColumnNumber returns a positive column only for fields present in the schedule,
        ' so each write is skipped when its column is missing. Quantity is set to 1.
        intColumn = ScheduleProperties.Fields.GetFieldColumnNumber("Quantity")
        If intColumn > 0 Then Office.SwExcel.Cell.SetCellValue(DataWorksheet, e.RowNumber, intColumn, 1, False)

        intColumn = ScheduleProperties.Fields.GetFieldColumnNumber("ValveFlowGpm")
        ' A rate is written only when it is positive and its option button is selected. For
        ' example, 12.5 with optFlowGpm checked is written, while 0 is skipped.
        dblFlowRate = PartFindForm.nudFlowGpm.Value
        If intColumn > 0 AndAlso dblFlowRate > 0 AndAlso PartFindForm.optFlowGpm.Checked Then
            Office.SwExcel.Cell.SetCellValue(DataWorksheet, e.RowNumber, intColumn, dblFlowRate, False)
        End If

        intColumn = ScheduleProperties.Fields.GetFieldColumnNumber("ValvePoundsPerHour")
        dblWeightRate = PartFindForm.nudLbsHr.Value
        If intColumn > 0 AndAlso dblWeightRate > 0 AndAlso PartFindForm.optLbsHr.Checked Then
            Office.SwExcel.Cell.SetCellValue(DataWorksheet, e.RowNumber, intColumn, dblWeightRate, False)
        End If

        ' For bodies, only the positioner cell is cleared. For assemblies, the MfgPartNumber cell
        ' becomes "Actuator Only", and the assembly's own part number goes into ValvePartActuator.
        Select Case PartFindForm.DataGridContains
            Case frmDsPartFindValve.DataGridContainsType.ValveBodies
                intColumn = ScheduleProperties.Fields.GetFieldColumnNumber("ActuatorHasPositioner")
                If intColumn > 0 Then Office.SwExcel.Cell.SetCellValue(DataWorksheet, e.RowNumber, intColumn, String.Empty)


            Case frmDsPartFindValve.DataGridContainsType.ValveBodyAndActuatorAssemblies
                Dim strActuatorAssemblyPartNumber As String
                Dim strSignalRange As String
                Dim strHasPosition As String

                intColumn = ScheduleProperties.Fields.GetFieldColumnNumber("MfgPartNumber")
                If intColumn > 0 Then Office.SwExcel.Cell.SetCellValue(DataWorksheet, e.RowNumber, intColumn, "Actuator Only")

                intColumn = ScheduleProperties.Fields.GetFieldColumnNumber("ValvePartActuator")
                If intColumn > 0 Then
                    strActuatorAssemblyPartNumber = SwDataRow.GetStringValue(e.DataRow, "MfgPartNumber", "", "")
                    Office.SwExcel.Cell.SetCellValue(DataWorksheet, e.RowNumber, intColumn, strActuatorAssemblyPartNumber)
                End If

                intColumn = ScheduleProperties.Fields.GetFieldColumnNumber("ValveAssemblySignalRange")
                If intColumn > 0 Then
                    ' A missing signal range is written as an empty string.
                    strSignalRange = SwDataRow.GetStringValue(e.DataRow, "ActuatorSignalRange", "", "")
                    Office.SwExcel.Cell.SetCellValue(DataWorksheet, e.RowNumber, intColumn, strSignalRange)
                End If

                intColumn = ScheduleProperties.Fields.GetFieldColumnNumber("ActuatorHasPositioner")
                If intColumn > 0 Then
                    ' The boolean field is shown as Y or N.
                    strHasPosition = SwString.IIf(SwDataRow.GetBooleanValue(e.DataRow, "ActuatorHasPositioner"), "Y", "N")
                    Office.SwExcel.Cell.SetCellValue(DataWorksheet, e.RowNumber, intColumn, strHasPosition)
                End If

                intColumn = ScheduleProperties.Fields.GetFieldColumnNumber("VendorPrice")
                If intColumn > 0 Then
                    ' A missing price defaults to 0 and is written as text through ToString.
                    Dim dblVendorPrice As Double = SwDataRow.GetDoubleValue(e.DataRow, "VendorPrice", 0, 0)
                    Office.SwExcel.Cell.SetCellValue(DataWorksheet, e.RowNumber, intColumn, dblVendorPrice.ToString())
                End If
        End Select

        ' Clears the flag so the next row can be populated.
        mbValveWizUpdate = False
    End Sub

End Class
