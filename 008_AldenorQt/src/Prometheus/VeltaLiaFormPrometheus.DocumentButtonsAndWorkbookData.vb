' Each button handler here builds one output document through a VeltaLiaPrometheus generator
' class: it shows a wait cursor, resets an error string that the generator fills, saves the result
' where one is returned, then restores the cursor and shows any error. The loading functions fill
' form state from Excel tables. Controller and SLink lists come from the common data workbook;
' image commands, points, configurations and the system list come from the system data workbook.
' ReadPointAndConfigurationInfo resolves each configuration's controllers against Me.Controllers,
' so ReadControllerInfo has to run first. An empty error string means success throughout.
Imports Aldenor.Data
Imports Aldenor.DataCs
Imports Aldenor.NumberUtils
Imports Aldenor.Network
Imports Aldenor.Net
Imports Aldenor.OleServices
Imports Aldenor.Office
Imports Aldenor.QtClasses
Imports Aldenor.QtControls
Imports Aldenor.Qt.Node.Engineering
Imports Aldenor.Types
Imports Aldenor.Utilities
Imports Aldenor.Windows.Forms

Namespace Prometheus
Partial Public Class VeltaLiaFormPrometheus
  Inherits System.Windows.Forms.Form

#Region " Form Control Methods "

  ''' <summary>
  ''' Builds the sequence document from the Word template, then saves it as a node-managed file; a
  ''' document is saved only when no error came back.
  ''' </summary>
  Private Sub btnCreateSequenceDoc_Click(
      ByVal sender As System.Object,
      ByVal e As EventArgs) _
  Handles btnCreateSequenceDoc.Click
    Dim strDocError As String
    Dim strTemplateFile As String
    Dim docSeq As Microsoft.Office.Interop.Word.Document
    Dim strFileName As String
    Dim excepError As Exception

    Me.Cursor = Cursors.WaitCursor

    strDocError = String.Empty
    ' Plain concatenation, so ResourcesPath must already end with a path separator.
    strTemplateFile = Me.ResourcesPath & "Sequence.Template.doc"

    ' strDocError is reset just before this call, so any text in it afterwards came from
    ' generating this document.
    docSeq = VeltaLiaPrometheusDocument.GenerateSequenceDocument(Me, strTemplateFile, "<SequenceOfOperations>", True, strDocError)

    ' The empty branch skips saving when generation reported an error, even if a document was
    ' returned.
    If strDocError <> String.Empty Then

    ElseIf Not docSeq Is Nothing Then
      strFileName = Me.SystemNode.FileManager.GetNodeManagedFile("Sequence of Operations.doc", True)

      ' A failed save is caught and turned into the error text, so the cursor is still restored
      ' and the message shown. The fifth positional SaveAs argument is Word's AddToRecentFiles.
      Try
        docSeq.SaveAs(strFileName, , , , False)
      Catch excepError
        strDocError = excepError.Message
      End Try
    End If

    ' The cursor is reset before the message box so the dialog does not appear under a wait
    ' cursor.
    Me.Cursor = Cursors.Default

    If strDocError <> String.Empty Then
      MessageBox.Show(strDocError, VeltaLiaGlobals.Current.ApplicationTitle, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
    End If
  End Sub

  ''' <summary>
  ''' Generates the schematic through the Visio helper and saves it as a node-managed file when no
  ''' error was reported.
  ''' </summary>
  Private Sub btnCreateSchematic_Click(
      ByVal sender As System.Object,
      ByVal e As EventArgs) _
  Handles btnCreateSchematic.Click

    Dim strDrawingError As String
    Dim docSchematic As Microsoft.Office.Interop.Visio.Document
    Dim strFileName As String

    Me.Cursor = Cursors.WaitCursor

    strDrawingError = String.Empty
    docSchematic = VeltaLiaPrometheusDrawing.GenerateSchematicDrawing(Me, False, True, strDrawingError)

    If strDrawingError <> String.Empty Then

    ElseIf Not docSchematic Is Nothing Then
      strFileName = Me.SystemNode.FileManager.GetNodeManagedFile("Schematic.vsd", True)

      SwVisioDocument.SaveAs(docSchematic, strFileName, 0)
    End If

    Me.Cursor = Cursors.Default

    If strDrawingError <> String.Empty Then
      MessageBox.Show(strDrawingError, VeltaLiaGlobals.Current.ApplicationTitle, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
    End If
  End Sub

  ''' <summary>
  ''' Builds the part list report from the rows currently bound to the part list grid.
  ''' </summary>
  Private Sub btnCreatePartList_Click(
      ByVal sender As System.Object,
      ByVal e As EventArgs) _
  Handles btnCreatePartList.Click

    Dim strError As String
    Dim dtbl As DataTable

    strError = String.Empty

    Me.Cursor = Cursors.WaitCursor
    ' The grid is refreshed first so that the DataSource read next reflects current data; that
    ' DataSource must be a DataTable or Nothing, or CType throws.
    UpdatePartListDataGridView()

    dtbl = CType(dgvPartList.DataSource, DataTable)

    VeltaLiaPrometheusPartList.GeneratePartListReport(Me, dtbl, True)

    Me.Cursor = Cursors.Default

    If strError <> String.Empty Then
      MessageBox.Show(strError, VeltaLiaGlobals.Current.ApplicationTitle, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
    End If
  End Sub

  ''' <summary>
  ''' Generates the labor list spreadsheet and reports any error text it set.
  ''' </summary>
  Private Sub btnCreateLaborList_Click(
      ByVal sender As System.Object,
      ByVal e As EventArgs) _
  Handles btnCreateLaborList.Click
    Dim strLaborError As String
    Dim wksLabor As Microsoft.Office.Interop.Excel.Worksheet

    Me.Cursor = Cursors.WaitCursor

    strLaborError = String.Empty
    wksLabor = VeltaLiaPrometheusSpreadsheet.GenerateLaborListSpreadsheet(Me, strLaborError)

    If strLaborError <> String.Empty Then

    Else

    End If

    Me.Cursor = Cursors.Default
    ' Runs whether or not generation failed, after the cursor has already been reset.
    SwExcel.Application.KillAllDeadInstances()

    If strLaborError <> String.Empty Then
      MessageBox.Show(strLaborError, VeltaLiaGlobals.Current.ApplicationTitle, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
    End If
  End Sub

  ''' <summary>
  ''' Generates the DsDrawing Visio document and reports any error text the generator set.
  ''' </summary>
  Private Sub btnCreateDsDrawing_Click(
      ByVal sender As System.Object,
      ByVal e As EventArgs) _
  Handles btnCreateDsDrawing.Click
    Dim strDrawingError As String
    Dim docDown As Microsoft.Office.Interop.Visio.Document

    strDrawingError = String.Empty
    Me.Cursor = Cursors.WaitCursor

    docDown = VeltaLiaPrometheusDrawing.GenerateDsDrawingDocument(Me, False, strDrawingError)

    If strDrawingError <> String.Empty Then

    Else

    End If

    Me.Cursor = Cursors.Default
    ' As in the labor handler, this runs on both the success and the failure path.
    SwExcel.Application.KillAllDeadInstances()

    If strDrawingError <> String.Empty Then
      MessageBox.Show(strDrawingError, VeltaLiaGlobals.Current.ApplicationTitle, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
    End If
  End Sub

#End Region

#Region " Workbook Data Loading Methods "

    ''' <summary>
    ''' Me.Controllers is replaced even when loading fails, so callers must check the returned text
    ''' rather than the list. A non-empty result is prefixed to name the table.
    ''' </summary>
    Public Function ReadControllerInfo() As String
        Dim listControllers As VeltaLiaPrometheusControllerInfoList
        Dim strError As String

        listControllers = New VeltaLiaPrometheusControllerInfoList
        strError = listControllers.LoadFromSpreadsheet(Me.CommonDataXlsFile, "Controller Info")
        Me.Controllers = listControllers

        If strError <> String.Empty Then
            strError = "Unable to load Controller Info table: " & strError
        End If

        Return strError
    End Function

    ''' <summary>
    ''' Same pattern as ReadControllerInfo: Me.SLinks is always replaced, and the error gets a
    ''' table-specific prefix.
    ''' </summary>
    Public Function ReadSLinkInfo() As String
        Dim listSLink As VeltaLiaPrometheusSLinkInfoList
        Dim strError As String

        listSLink = New VeltaLiaPrometheusSLinkInfoList
        strError = listSLink.LoadFromSpreadsheet(Me.CommonDataXlsFile, "SLink Info")
        Me.SLinks = listSLink

        If strError <> String.Empty Then
            strError = "Unable to load S-Link Info table: " & strError
        End If

        Return strError
    End Function

    ''' <summary>
    ''' strGraphicsPath is passed through to the list loader together with the Image Commands sheet
    ''' of the system workbook.
    ''' </summary>
    Public Function ReadGraphicImageCommands(ByVal strGraphicsPath As String) As String
        Dim listImages As GraphicImageCommandList
        Dim strError As String

        listImages = New GraphicImageCommandList
        strError = listImages.LoadFromSpreadsheet(Me.SystemDataXlsFile, "Image Commands", strGraphicsPath)
        Me.GraphicImageCommands = listImages

        If strError <> String.Empty Then
            strError = "Unable to load Graphics image tabe: " & strError
        End If

        Return strError
    End Function

    ''' <summary>
    ''' Loads every point from Point List, then builds one configuration per configuration column of
    ''' Configurations. For each one it resolves controllers, satellite points, total and internal
    ''' counts, and per-point allocation rules. Every failure sets strError and jumps to
    ''' CloseWorkbook, so the workbook is always closed.
    ''' </summary>
    Public Function ReadPointAndConfigurationInfo() As String
        Dim strError As String
        Dim wkbk As Microsoft.Office.Interop.Excel.Workbook
        Dim wksConfigs As Microsoft.Office.Interop.Excel.Worksheet
        Dim wksPoints As Microsoft.Office.Interop.Excel.Worksheet
        Dim paramsConfig As VeltaLiaPrometheusSpreadsheet.SpreadsheetParameters
        Dim paramsPoint As VeltaLiaPrometheusSpreadsheet.SpreadsheetParameters
        Dim lngPoint As Integer
        Dim ptNew As LogicalPointInfo
        Dim lngCondition As Integer
        Dim strCondition As String
        Dim configInfo As ConfigurationInfo
        Dim intColumn As Integer
        Dim lngColCP As Integer
        Dim lngColumnConfigPropName As Integer
        Dim lngColumnPoint As Integer
        Dim lngRowSatellite As Integer
        Dim strControllerList As String
        Dim strConfigName As String
        Dim controllerInfo As VeltaLiaPrometheusControllerInfo
        Dim strPointName As String
        Dim strPropertyName As String
        Dim paramList As SwParameterCollection
        Dim pointConfig As ConfigurationPhysicalPointInfo
        Dim paramPhysicalCo As SwParameter
        Dim strParameterName As String
        Dim pointLogicalConfig As ConfigurationLogicalPointInfo
        Dim pointLogical As LogicalPointInfo
        Dim strRuleList As String

        strError = String.Empty
        ' If the open fails, wkbk is Nothing, and strError keeps whatever OpenWorkbook put there
        ' when it falls through to CloseWorkbook.
        wkbk = SwExcel.Application.OpenWorkbook(Me.SystemDataXlsFile, True, strError)

        If wkbk Is Nothing Then

        Else
            wksPoints = SwExcel.Workbook.GetWorksheetByName(wkbk, "Point List")

            If wksPoints Is Nothing Then

            Else
                paramsPoint = New VeltaLiaPrometheusSpreadsheet.SpreadsheetParameters
                paramsPoint = VeltaLiaPrometheusSpreadsheet.PreProcessSpreadsheet(wksPoints, strError)

                If strError <> String.Empty Then

                Else
                    ' Points are rebuilt from scratch on each call.
                    Me.Points = New LogicalPointInfoList

                    ' PointRowTop of 0 means preprocessing found no point rows, and the list stays
                    ' empty. Otherwise both bounds are inclusive: rows 5 to 7 give three points.
                    If paramsPoint.PointRowTop > 0 Then
                        For lngPoint = paramsPoint.PointRowTop To paramsPoint.PointRowBottom
                            ptNew = New LogicalPointInfo
                            ' The row is kept so the configuration rule column can later be read
                            ' from the same row of this sheet.
                            ptNew.RowNumber = lngPoint
                            ptNew.PointName = paramsPoint.ReadCellValue(wksPoints, lngPoint, "PointName")
                            ptNew.PointDescription = paramsPoint.ReadCellValue(wksPoints, lngPoint, "PointDescription")
                            ptNew.PointType = paramsPoint.ReadCellValue(wksPoints, lngPoint, "PointType")

                            ' Only non-blank condition cells are kept, trimmed, so points can have
                            ' different numbers of conditions.
                            For Each lngCondition In paramsPoint.ConditionColumns
                                strCondition = SwExcel.Cell.GetCellStringValue(wksPoints, lngPoint, lngCondition).Trim()

                                If strCondition <> String.Empty Then
                                    ptNew.Conditions.Add(strCondition)
                                End If
                            Next

                            Me.Points.Add(ptNew)
                        Next
                    End If

                    wksConfigs = SwExcel.Workbook.GetWorksheetByName(wkbk, "Configurations")

                    If wksConfigs Is Nothing Then
                        ' A missing Configurations sheet is an error, but points already loaded
                        ' remain in Me.Points.
                        strError = "Unable to Load Configuration Table"

                    Else
                        paramsConfig = New VeltaLiaPrometheusSpreadsheet.SpreadsheetParameters
                        paramsConfig = VeltaLiaPrometheusSpreadsheet.PreProcessSpreadsheet(wksConfigs, strError)

                        If strError <> String.Empty Then

                        Else
                            Me.Configurations = New ConfigurationInfoList

                            ' Each configuration column yields one ConfigurationInfo; an
                            ' unparsable SLinkCount falls back to 0.
                            For Each intColumn In paramsConfig.ConfigurationColumns
                                configInfo = New ConfigurationInfo
                                configInfo.ConfigurationName = paramsConfig.ReadConfigurationProperty(wksConfigs, intColumn, "ConfigurationName")
                                configInfo.ConfigurationDescription = paramsConfig.ReadConfigurationProperty(wksConfigs, intColumn, "ConfigurationDescription")
                                configInfo.SLinkCount = SwInteger.Parse(paramsConfig.ReadConfigurationProperty(wksConfigs, intColumn, "SLinkCount"), 0, "")
                                strControllerList = paramsConfig.ReadConfigurationProperty(wksConfigs, intColumn, "ControllerList")

                                ' Entries are separated by semicolons, and any blank entry aborts.
                                ' "A;B" gives two controllers, while "A;;B", "A;" or a blank cell
                                ' fail, since splitting an empty string still gives one empty
                                ' entry.
                                For Each strConfigName In strControllerList.Split(CChar(";"))
                                    strConfigName = strConfigName.Trim()

                                    If strConfigName = String.Empty Then
                                        strError = "No controllers specified for configuration '" & configInfo.ConfigurationName & "'"
                                        GoTo CloseWorkbook
                                    End If

                                    controllerInfo = Nothing
                                    ' Controllers are added in the order listed; that count is
                                    ' later passed to the rule parser for every point.
                                    controllerInfo = Me.Controllers.FindByControllerName(strConfigName)

                                    If Not controllerInfo Is Nothing Then
                                        configInfo.Controllers.Add(controllerInfo)
                                    Else
                                        strError = "Unable to find information for controller '" & strConfigName & "' in configuration '" & configInfo.ConfigurationName & "'"
                                        GoTo CloseWorkbook
                                    End If
                                Next

                                ' The property-name and Point columns are looked up by header key;
                                ' a missing key leaves the variable at 0.
                                paramsConfig.Columns.TryGetValue("ConfigurationPropertyName", lngColumnConfigPropName)
                                paramsConfig.Columns.TryGetValue("Point", lngColumnPoint)
                                lngRowSatellite = paramsConfig.FindConfigurationPropertyRow(wksConfigs, "SatellitePoints")

                                ' Satellite rows are read from the first row labelled
                                ' SatellitePoints until the first row with another label, so these
                                ' rows must be contiguous. Labels in rows 20 to 22 followed by
                                ' anything else in row 23 give three rows.
                                While SwExcel.Cell.GetCellStringValue(wksConfigs, lngRowSatellite, lngColumnConfigPropName) = "SatellitePoints"
                                    strPointName = SwExcel.Cell.GetCellStringValue(wksConfigs, lngRowSatellite, lngColumnPoint).Trim()

                                    ' A row contributes only when its Point cell and this
                                    ' configuration's own cell are both non-blank.
                                    If strPointName <> String.Empty Then
                                        strPropertyName = SwExcel.Cell.GetCellStringValue(wksConfigs, lngRowSatellite, intColumn).Trim()

                                        If strPropertyName <> String.Empty Then
                                            pointConfig = New ConfigurationPhysicalPointInfo
                                            pointConfig.PhysicalPointName = PointName.FromString(strPointName)
                                            ' The point is added before its properties are parsed,
                                            ' so an entry with no AI, AO, DI or DO key stays in
                                            ' the list without this code setting
                                            ' SatellitePointValid.
                                            configInfo.SatellitePointInfo.Add(pointConfig)
                                            ' The cell holds name=value pairs split on ";". For
                                            ' "AI=x;DO=y" the AI and DO rules are set and the
                                            ' point is marked valid. Names are trimmed before
                                            ' comparing; values are stored as returned.
                                            paramList = SwParameterCollection.FromString(strPropertyName, ";", "=")

                                            For Each paramPhysicalCo In paramList
                                                strParameterName = paramPhysicalCo.ParameterName.Trim()

                                                If strParameterName = "AI" Then
                                                    pointConfig.SatelliteAITypeRule = paramPhysicalCo.ParameterValue
                                                    pointConfig.SatellitePointValid = True

                                                ElseIf strParameterName = "AO" Then
                                                    pointConfig.SatelliteAOTypeRule = paramPhysicalCo.ParameterValue
                                                    pointConfig.SatellitePointValid = True

                                                ElseIf strParameterName = "DI" Then
                                                    pointConfig.SatelliteDITypeRule = paramPhysicalCo.ParameterValue
                                                    pointConfig.SatellitePointValid = True

                                                ElseIf strParameterName = "DO" Then
                                                    pointConfig.SatelliteDOTypeRule = paramPhysicalCo.ParameterValue
                                                    pointConfig.SatellitePointValid = True
                                                End If
                                            Next
                                        End If

                                    End If

                                    lngRowSatellite = lngRowSatellite + 1
                                End While


                                ' Totals are computed only after the controllers and satellite
                                ' points above are in place.
                                strError = configInfo.CalculateTotalPointCounts(Me.Controllers)

                                If strError <> String.Empty Then
                                    GoTo CloseWorkbook
                                End If

                                Dim strInternalAssignmentList As String

                                strInternalAssignmentList = paramsConfig.ReadConfigurationProperty(wksConfigs, intColumn, "InternalAssignments")
                                ' strError is empty here because the check above passed; the
                                ' parser only writes it on failure. Its detailed message is
                                ' replaced by a generic one.
                                configInfo.InternalAssignments = Me.ParseInternalAssignmentList(strInternalAssignmentList, strError)

                                If strError <> String.Empty Then
                                    strError = "Invalid Internal Assignment List for configuration '" & configInfo.ConfigurationName & "'"
                                    GoTo CloseWorkbook
                                End If

                                ' Reached only when parsing succeeded, so the list passed in is
                                ' never Nothing.
                                configInfo.InternalPointCounts = Me.CalculateInternalPointCounts(configInfo.InternalAssignments)

                                Dim lngColumnFound As Integer

                                lngColumnFound = 0

                                ' Finds the Point List column whose ConfigurationName header
                                ' matches this configuration; the first match wins, and 0 means
                                ' none.
                                For Each lngColCP In paramsPoint.ConfigurationColumns
                                    If paramsPoint.ReadConfigurationProperty(wksPoints, lngColCP, "ConfigurationName") = configInfo.ConfigurationName Then
                                        lngColumnFound = lngColCP
                                        Exit For
                                    End If
                                Next

                                If lngColumnFound = 0 Then
                                    strError = "Unable to find configuration column for '" & configInfo.ConfigurationName & "' in .Point List worksheet"
                                    GoTo CloseWorkbook
                                End If


                                ' Read the point information and allocation rules for each point
                                '   for this configuration.
                                For Each pointLogical In Me.Points
                                    ' Each point's rule text comes from the matching configuration
                                    ' column on the row recorded while loading points.
                                    strRuleList = SwExcel.Cell.GetCellStringValue(wksPoints, pointLogical.RowNumber, lngColumnFound)

                                    pointLogicalConfig = New ConfigurationLogicalPointInfo
                                    pointLogicalConfig.LogicalPointInfo = pointLogical
                                    ' Parsing depends on how many controllers this configuration
                                    ' has; validation then checks the parsed rules against the
                                    ' whole configuration.
                                    pointLogicalConfig.AllocationRules = ConfigurationPointAllocationRuleList.FromString(strRuleList, configInfo.Controllers.Count, strError)

                                    If strError <> String.Empty Then
                                        strError = "Invalid rule list for (config, pt) = (" & configInfo.ConfigurationName & ", " & pointLogical.PointName & "): " & strRuleList & ": " & strError
                                        GoTo CloseWorkbook
                                    End If

                                    strError = pointLogicalConfig.AllocationRules.ValidateForConfiguration(configInfo)

                                    If strError <> String.Empty Then
                                        strError = "Invalid rule for (config, pt) = (" & configInfo.ConfigurationName & ", " & pointLogical.PointName & "): " & strRuleList & ": " & strError
                                        GoTo CloseWorkbook
                                    End If

                                    configInfo.ConfigurationLogicalPoints.Add(pointLogicalConfig)
                                Next

                                ' The grid is rebound after each configuration. If a later
                                ' configuration fails, the earlier ones stay in Me.Configurations
                                ' and on screen.
                                Me.Configurations.Add(configInfo)
                                Me.dgvConfigurations.DataSource = Me.Configurations.ToDataTable()
                                SwDataGridView.DisableColumnSorting(Me.dgvConfigurations)
                            Next  'intColumn
                        End If
                    End If
                End If
            End If
        End If

' Every exit path, normal or GoTo, ends here. DisplayAlerts is turned off first so Close does not
' stop for a prompt.
CloseWorkbook:
        If Not wkbk Is Nothing Then
            wkbk.Application.DisplayAlerts = False
            wkbk.Close()
        End If

        SwExcel.Application.KillAllDeadInstances()

        Return strError
    End Function

    ''' <summary>
    ''' Turns "a=b;c=d" into the flat list a, b, c, d, where each assignment adds two consecutive
    ''' entries. Blank entries are skipped, so an empty string gives an empty list. Any entry that
    ''' does not split into exactly two parts, such as "a=b=c", sets strError and returns Nothing.
    ''' Either side may fail PointName.FromString, with the same result. strError is never cleared
    ''' on success, so callers must pass it in empty. The two sides are passed to FromString
    ''' untrimmed.
    ''' </summary>
    Private Function ParseInternalAssignmentList(
            ByVal strAssignmentList As String,
            ByRef strError As String) _
            As List(Of PointName)
        Dim listAssignments As List(Of PointName)
        Dim strAssignment As String
        Dim arrPoint() As String
        Dim pointFirst As PointName
        Dim pointSecond As PointName

        listAssignments = New List(Of PointName)

        For Each strAssignment In strAssignmentList.Split(CChar(";"))
            strAssignment = strAssignment.Trim()

            If strAssignment <> String.Empty Then
                arrPoint = strAssignment.Split(CChar("="))

                If arrPoint.Length <> 2 Then
                    strError = "Invalid Assignment Format at '" & strAssignment & "'"
                    Return Nothing
                End If

                pointFirst = PointName.FromString(arrPoint(0))

                If pointFirst Is Nothing Then
                    strError = "Invalid Point Format at '" & arrPoint(0)
                    Return Nothing
                End If

                pointSecond = PointName.FromString(arrPoint(1))

                If pointSecond Is Nothing Then
                    strError = "Invalid Point Format at '" & arrPoint(1)
                    Return Nothing
                End If

                listAssignments.Add(pointFirst)
                listAssignments.Add(pointSecond)
            End If
        Next

        Return listAssignments
    End Function

    ''' <summary>
    ''' Counts each assigned point once by its point type. The running total comes from the return
    ''' value of Add, so one assignment "a=b" adds two points to the counts.
    ''' </summary>
    Private Function CalculateInternalPointCounts(listInternalAssignments As System.Collections.Generic.List(Of PointName)) As PointCounts
        Dim countsInternal As PointCounts

        countsInternal = New PointCounts

        For Each pointAssigned As PointName In listInternalAssignments
            countsInternal = countsInternal.Add(pointAssigned.PointType, 1)
        Next

        Return countsInternal
    End Function

    ''' <summary>
    ''' Returns the names of sheets shaped "Name.Properties". It returns Nothing when the workbook
    ''' cannot be opened, and otherwise a list that may be empty.
    ''' </summary>
    Public Function GetSystemList(ByRef strError As String) As List(Of String)
        Dim wkbk As Microsoft.Office.Interop.Excel.Workbook
        Dim intIndex As Integer
        Dim wksSheet As Microsoft.Office.Interop.Excel.Worksheet
        Dim strSheetName As String
        Dim strSystemName As String
        Dim strExt As String
        Dim listSystems As List(Of String)

        listSystems = Nothing
        wkbk = SwExcel.Application.OpenWorkbook(Me.SystemDataXlsFile, True, strError)

        If wkbk Is Nothing Then

        Else
            listSystems = New List(Of String)

            For Each wksSheet In wkbk.Worksheets
                strSheetName = wksSheet.Name
                ' InStr is 1-based and finds the first dot. For "AHU1.Properties" it gives 5, so
                ' StrLeft takes "AHU1" and Mid from position 6 gives "Properties".
                intIndex = InStr(strSheetName, ".")

                If intIndex > 0 Then
                    strSystemName = SwString.StrLeft(strSheetName, intIndex - 1)
                    strExt = Mid(strSheetName, intIndex + 1)

                    ' With more than one dot, as in "A.B.Properties", the extension becomes
                    ' "B.Properties" and the sheet is skipped.
                    If strExt = "Properties" Then
                        listSystems.Add(strSystemName)
                    End If
                End If
            Next

            wkbk.Application.DisplayAlerts = False
            ' This quits the Excel application rather than just closing the workbook, and it only
            ' runs when the open succeeded.
            wkbk.Application.Quit()
            SwExcel.Application.KillAllDeadInstances()
        End If

        ' The prefix is added to any non-empty text, including text set by OpenWorkbook.
        If strError <> String.Empty Then
            strError = "Unable to get system list from worksheet: " & strError
        End If

        Return listSystems
    End Function

#End Region


End Class
End Namespace
