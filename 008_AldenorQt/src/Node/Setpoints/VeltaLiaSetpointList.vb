' Loads setpoint nodes from an Excel worksheet, looks them up by name, GCM block, device or page
' root block, and writes them out as error messages or an Excel report. Loading runs through three
' overloads in turn: a file name opens a connection, the connection queries one worksheet, and the
' resulting table yields one node per row. Finders walk the list in order and return either the
' first match or a new list of matches. The combined finders join the single-type results in a
' fixed order. The report can drive a WinForms progress bar, which is what the Forms import is
' for.
Imports System.Windows.Forms

Namespace Node.Setpoints

Public Class VeltaLiaSetpointList : Inherits List(Of VeltaLiaSetpointNode)

    Public Sub New()
        MyBase.New()
    End Sub

    ''' <summary>
    ''' Opens a connection on the workbook file and hands it to the connection overload, returning
    ''' whatever error text that overload returns.
    ''' </summary>
    Public Function LoadFromDatabase(ByVal strXlsFileName As String, ByVal strXlsWorksheetName As String, ByVal pmcParams As Aldenor.Qt.Compiler.VeltaLiaCompilerParameters) As String
        Dim strError As String = String.Empty
        Dim conn As New Aldenor.Data.SwDbConnection(strXlsFileName)
        strError = Me.LoadFromDatabase(conn, strXlsWorksheetName, pmcParams)
        Return strError
    End Function

    Public Function LoadFromDatabase(ByVal conn As Aldenor.Data.SwDbConnection, ByVal strXlsWorksheetName As String, ByVal pmcParams As Aldenor.Qt.Compiler.VeltaLiaCompilerParameters) As String
        Dim strError As String = String.Empty
        ' Builds a query of the form "SELECT * FROM [Sheet$]". Any ']' is removed from the name so
        ' it cannot close the bracket early; for example "Set]points" becomes "[Setpoints$]".
        Dim strCmd As String = "SELECT * FROM [" & Replace(strXlsWorksheetName, "]", "") & "$]"
        Dim dt As DataTable = conn.ExecuteDataTable(strCmd, "Setpoints", strError)
        ' A Nothing table ends the load with the error text filled in by ExecuteDataTable, and the
        ' list is left untouched.
        If dt Is Nothing Then
            Return strError
        End If
        strError = Me.LoadFromDatabase(dt, pmcParams)
        Return strError
    End Function

    ''' <summary>
    ''' Appends to the current contents without clearing them, so loading twice gives duplicate
    ''' nodes. strError is never assigned here, so this overload always returns an empty string.
    ''' </summary>
    Public Function LoadFromDatabase(ByVal dt As DataTable, ByVal pmcParams As Aldenor.Qt.Compiler.VeltaLiaCompilerParameters) As String
        Dim strError As String = String.Empty
        For Each datRow As DataRow In dt.Rows
            Dim qtSP As New VeltaLiaSetpointNode(datRow, pmcParams)
            ' Rows whose type resolves to Unknown are dropped silently, so they never show up in
            ' lookups, reports or error messages.
            If qtSP.SetpointType.Value <> VeltaLiaSetpointType.Unknown Then
                Me.Add(qtSP)
            End If
        Next
        Return strError
    End Function

    ''' <summary>
    ''' Case-insensitive, because both sides are lowered. Returns the first match in list order, or
    ''' Nothing if there is none. A Nothing argument throws at ToLower.
    ''' </summary>
    Public Overloads Function FindBySetpointName(ByVal strSetpointName As String) As VeltaLiaSetpointNode
        Dim myColl As VeltaLiaSetpointList = Me
        strSetpointName = strSetpointName.ToLower
        For Each qtSP As VeltaLiaSetpointNode In myColl
            If qtSP.SetpointName.ToLower = strSetpointName Then
                Return qtSP
            End If
        Next
        Return Nothing
    End Function

    ''' <summary>
    ''' Only the four GCM setpoint types are examined, and all comparisons are case-insensitive. An
    ''' input override matches on GCM name, block type and block name, and strAttributeName is
    ''' ignored. Parameter, table and VSX overrides must also match the attribute name, so leaving
    ''' the default "" finds only nodes whose attribute name is empty. For example,
    ''' ("G1","PID","P1") finds an input override on G1/PID/P1 but not a parameter on that block
    ''' with attribute "Gain".
    ''' </summary>
    Public Overloads Function FindByGcmBlock(ByVal strGcmName As String, ByVal strBlockType As String, ByVal strBlockName As String, Optional ByVal strAttributeName As String = "") As VeltaLiaSetpointNode
        Dim myColl As VeltaLiaSetpointList = Me
        For Each qtSP As VeltaLiaSetpointNode In myColl
            Select Case qtSP.SetpointType.Value
                Case VeltaLiaSetpointType.GcmInputOverride
                    If qtSP.GcmName.ToLower = strGcmName.ToLower AndAlso _
                       qtSP.GcmBlockType.Value.ToLower = strBlockType.ToLower AndAlso _
                       qtSP.GcmBlockName.Value.ToLower = strBlockName.ToLower Then
                        Return qtSP
                    End If
                Case VeltaLiaSetpointType.GcmParameter, VeltaLiaSetpointType.GcmTableOverride, VeltaLiaSetpointType.GcmVsxOverride
                    If qtSP.GcmName.ToLower = strGcmName.ToLower AndAlso _
                       qtSP.GcmBlockType.Value.ToLower = strBlockType.ToLower AndAlso _
                       qtSP.GcmBlockName.Value.ToLower = strBlockName.ToLower AndAlso _
                       qtSP.GcmAttributeName.Value.ToLower = strAttributeName.ToLower Then
                        Return qtSP
                    End If
            End Select
        Next
        Return Nothing
    End Function

    ''' <summary>
    ''' Collects input overrides for one block. Unlike FindByGcmBlock, these block finders compare
    ''' with plain = and no ToLower. The result is a new list, which is empty when nothing matches.
    ''' </summary>
    Public Function FindGcmInputAttributeSetpoints(ByVal strGcmName As String, ByVal block As Devices.Asd.AsdBlocks.VeltaLiaAsdBlockNode) As VeltaLiaSetpointList
        Dim myColl As VeltaLiaSetpointList = Me
        Dim qtSPColl As New VeltaLiaSetpointList
        For Each qtSP As VeltaLiaSetpointNode In myColl
            If qtSP.SetpointType.Value = VeltaLiaSetpointType.GcmInputOverride AndAlso _
               qtSP.GcmName = strGcmName AndAlso _
               qtSP.GcmBlockType.Value = block.BlockType.Value AndAlso _
               qtSP.GcmBlockName.Value = block.BlockName.Value Then
                qtSPColl.Add(qtSP)
            End If
        Next
        Return qtSPColl
    End Function

    ''' <summary>
    ''' Same matching as the input finder, but it selects GcmParameter setpoints.
    ''' </summary>
    Public Function FindGcmParameterSetpoints(ByVal strGcmName As String, ByVal block As Devices.Asd.AsdBlocks.VeltaLiaAsdBlockNode) As VeltaLiaSetpointList
        Dim myColl As VeltaLiaSetpointList = Me
        Dim qtSPColl As New VeltaLiaSetpointList
        For Each qtSP As VeltaLiaSetpointNode In myColl
            If qtSP.SetpointType.Value = VeltaLiaSetpointType.GcmParameter AndAlso _
               qtSP.GcmName = strGcmName AndAlso _
               qtSP.GcmBlockType.Value = block.BlockType.Value AndAlso _
               qtSP.GcmBlockName.Value = block.BlockName.Value Then
                qtSPColl.Add(qtSP)
            End If
        Next
        Return qtSPColl
    End Function

    ''' <summary>
    ''' Same matching as the input finder, but it selects GcmOutputOverride setpoints.
    ''' </summary>
    Public Function FindGcmOutputAttributeSetpoints(ByVal strGcmName As String, ByVal block As Devices.Asd.AsdBlocks.VeltaLiaAsdBlockNode) As VeltaLiaSetpointList
        Dim myColl As VeltaLiaSetpointList = Me
        Dim qtSPColl As New VeltaLiaSetpointList
        For Each qtSP As VeltaLiaSetpointNode In myColl
            If qtSP.SetpointType.Value = VeltaLiaSetpointType.GcmOutputOverride AndAlso _
               qtSP.GcmName = strGcmName AndAlso _
               qtSP.GcmBlockType.Value = block.BlockType.Value AndAlso _
               qtSP.GcmBlockName.Value = block.BlockName.Value Then
                qtSPColl.Add(qtSP)
            End If
        Next
        Return qtSPColl
    End Function

    ''' <summary>
    ''' Input overrides come first, then parameters. Each node has one type, so no node can appear
    ''' twice.
    ''' </summary>
    Public Function FindGcmInputAttributeAndParameterSetpoints(ByVal strGcmName As String, ByVal block As Devices.Asd.AsdBlocks.VeltaLiaAsdBlockNode) As VeltaLiaSetpointList
        Dim qtSPColl As New VeltaLiaSetpointList
        qtSPColl.AddRange(Me.FindGcmInputAttributeSetpoints(strGcmName, block))
        qtSPColl.AddRange(Me.FindGcmParameterSetpoints(strGcmName, block))
        Return qtSPColl
    End Function

    ''' <summary>
    ''' The order is inputs, then parameters, then outputs, matching the three calls below.
    ''' </summary>
    Public Function FindGcmInputOutputAndParameterSetpoints(ByVal strGcmName As String, ByVal block As Devices.Asd.AsdBlocks.VeltaLiaAsdBlockNode) As VeltaLiaSetpointList
        Dim qtSPColl As New VeltaLiaSetpointList
        qtSPColl.AddRange(Me.FindGcmInputAttributeSetpoints(strGcmName, block))
        qtSPColl.AddRange(Me.FindGcmParameterSetpoints(strGcmName, block))
        qtSPColl.AddRange(Me.FindGcmOutputAttributeSetpoints(strGcmName, block))
        Return qtSPColl
    End Function

    ''' <summary>
    ''' Matches only AsdDeviceSetpoint nodes, comparing device names case-insensitively.
    ''' </summary>
    Public Function FindAsdDeviceSetpoints(ByVal strDeviceName As String) As VeltaLiaSetpointList
        Dim myColl As VeltaLiaSetpointList = Me
        Dim qtSPColl As New VeltaLiaSetpointList
        strDeviceName = strDeviceName.ToLower
        For Each qtSP As VeltaLiaSetpointNode In myColl
            If qtSP.SetpointType.Value = VeltaLiaSetpointType.AsdDeviceSetpoint AndAlso _
               qtSP.DeviceName.Value.ToLower = strDeviceName Then
                qtSPColl.Add(qtSP)
            End If
        Next
        Return qtSPColl
    End Function

    ''' <summary>
    ''' Returns every UncLogicSetpoint node in list order, with no further filter.
    ''' </summary>
    Public Function FindUncLogicSetpoints() As VeltaLiaSetpointList
        Dim myColl As VeltaLiaSetpointList = Me
        Dim qtSPColl As New VeltaLiaSetpointList
        For Each qtSP As VeltaLiaSetpointNode In myColl
            If qtSP.SetpointType.Value = VeltaLiaSetpointType.UncLogicSetpoint Then
                qtSPColl.Add(qtSP)
            End If
        Next
        Return qtSPColl
    End Function

#Region " Setpoint Page Root Block Methods "

    ''' <summary>
    ''' Setpoints of every type are considered. Each node's GCM block type and name are resolved
    ''' through the GCM's block list, and that block's graph page root is then compared with the
    ''' arguments using plain =. A node is skipped when its block is not found or the block has no
    ''' page root.
    ''' </summary>
    Public Function FindByGcmPageRootBlock(ByVal gcm As Aldenor.Qt.Node.Devices.Gcm.VeltaLiaGcmDeviceNode, ByVal strPageRootBlockType As String, ByVal strPageRootBlockName As String, Optional ByVal strAttributeName As String = "") As VeltaLiaSetpointList
        Dim myColl As VeltaLiaSetpointList = Me
        Dim qtSPColl As New VeltaLiaSetpointList
        For Each qtSP As VeltaLiaSetpointNode In myColl
            Dim qtBlock As Aldenor.Qt.Node.Devices.Asd.AsdBlocks.VeltaLiaAsdBlockNode = gcm.AsdBlockList.FindByBlockTypeAndName(qtSP.GcmBlockType.Value, qtSP.GcmBlockName.Value)
            If qtBlock IsNot Nothing Then
                Dim qtPageRootBlock As Aldenor.Qt.Node.Devices.Asd.AsdBlocks.VeltaLiaAsdBlockNode = qtBlock.GraphPageRootBlock
                If qtPageRootBlock IsNot Nothing Then
                    If qtPageRootBlock.BlockType.Value = strPageRootBlockType AndAlso _
                       qtPageRootBlock.BlockName.Value = strPageRootBlockName Then
                        qtSPColl.Add(qtSP)
                    End If
                End If
            End If
        Next
        Return qtSPColl
    End Function

#End Region

#Region " Reports "

    ''' <summary>
    ''' Adds one Error-type message for each node with a non-empty ErrorMessage, in the form "Error
    ''' in Setpoint 'X': text".
    ''' </summary>
    Public Function GetSetpointErrorMessages() As Aldenor.Types.SwMessageCollection
        Dim myColl As VeltaLiaSetpointList = Me
        Dim msgColl As New Aldenor.Types.SwMessageCollection
        For Each qtSP As VeltaLiaSetpointNode In myColl
            If qtSP.ErrorMessage <> String.Empty Then
                msgColl.AddMessage("Error in Setpoint '" & qtSP.SetpointName & "': " & qtSP.ErrorMessage, Aldenor.Types.SwMessageType.Error, 0, 0)
            End If
        Next
        Return msgColl
    End Function

    ''' <summary>
    ''' Writes one row per setpoint whose report code reaches the minimum into a new Excel workbook.
    ''' It returns an empty string on success, otherwise the error text from workbook creation or
    ''' from saving.
    ''' </summary>
    Public Function GenerateSetpointReport(ByVal boolMakeVisible As Boolean, ByVal strSaveAsExcelFileName As String, _
                                           ByVal intMinimumSetpointReportCode As Integer, ByVal pbStatus As ProgressBar) As String
        Dim strError As String = String.Empty
        Dim excelApp As Microsoft.Office.Interop.Excel.Application = Nothing
        ' When no worksheet comes back, the report stops and returns the error text from
        ' NewWorkbook.
        Dim wksht As Microsoft.Office.Interop.Excel.Worksheet = Aldenor.Office.SwExcel.Application.NewWorkbook(strError, excelApp)
        If wksht Is Nothing Then
            Return strError
        End If

        ' The maximum is the full Count because the bar is advanced before the report-code filter,
        ' so skipped nodes still move it. DoEvents lets the form repaint during a long run.
        If pbStatus IsNot Nothing Then
            pbStatus.Value = 0
            pbStatus.Maximum = Me.Count
            Application.DoEvents()
        End If

        Dim arrHeadings As String() = New String() {"Setpoint Name", "Setpoint Type", "Current Value", "Default Value", "Min Override", "Max Override", "Exception", "Code", "Note"}
        Aldenor.Office.SwExcel.ManualReports.SetHeadings(wksht, 1, 1, arrHeadings, True)

        ' Row 1 holds the headings. intRow advances only for rows actually written, so filtered
        ' nodes leave no blank rows.
        Dim intRow As Integer = 2
        Dim strSetpointName As String = String.Empty
        Dim strSPType As String = String.Empty
        For Each qtSP As VeltaLiaSetpointNode In Me
            If pbStatus IsNot Nothing Then
                pbStatus.Value += 1
                Application.DoEvents()
            End If
            ' For example, with a minimum of 2, nodes with codes 0 and 1 are skipped.
            If CInt(qtSP.PmGenSetpointReportCode) < intMinimumSetpointReportCode Then
                Continue For
            End If
            Aldenor.Office.SwExcel.Cell.SetCellValue(wksht, intRow, 1, qtSP.SetpointName)
            Aldenor.Office.SwExcel.Cell.SetCellValue(wksht, intRow, 2, qtSP.SetpointType.ToString)
            ' An empty current value is shown as "<EMPTY>" rather than as a blank cell.
            Aldenor.Office.SwExcel.Cell.SetCellValue(wksht, intRow, 3, Aldenor.Types.SwString.IIf(qtSP.CurrentValueIsEmpty.Value, "<EMPTY>", qtSP.CurrentValueString))
            Aldenor.Office.SwExcel.Cell.SetCellValue(wksht, intRow, 4, qtSP.DefaultValueString)
            ' The min and max override columns are filled only for Analog points and left blank
            ' for every other data type.
            Aldenor.Office.SwExcel.Cell.SetCellValue(wksht, intRow, 5, Aldenor.Types.SwString.IIf(qtSP.DataType.Value = Aldenor.Qt.Types.VeltaLiaEngineeringPointDataType.Analog, qtSP.MinOverrideValue.ToString, String.Empty))
            Aldenor.Office.SwExcel.Cell.SetCellValue(wksht, intRow, 6, Aldenor.Types.SwString.IIf(qtSP.DataType.Value = Aldenor.Qt.Types.VeltaLiaEngineeringPointDataType.Analog, qtSP.MaxOverrideValue.ToString, String.Empty))
            Aldenor.Office.SwExcel.Cell.SetCellValue(wksht, intRow, 7, Aldenor.Types.SwString.IIf(qtSP.PmGenSetpointHasException(), "***", ""))
            Aldenor.Office.SwExcel.Cell.SetCellValue(wksht, intRow, 8, CInt(qtSP.PmGenSetpointReportCode), False)
            Aldenor.Office.SwExcel.Cell.SetCellValue(wksht, intRow, 9, qtSP.PmGenSetpointReportNote)
            intRow += 1
        Next

        ' Nine widths and nine alignments, one for each heading column in order.
        Dim arrColWidths As Double() = New Double() {23, 23, 22, 13, 10, 10, 10, 8, 80}
        Dim arrHAligns As String() = New String() {"L", "C", "C", "C", "C", "C", "C", "C", "L"}
        Aldenor.Office.SwExcel.ManualReports.SetColumnFormats(wksht, 1, arrColWidths, arrHAligns)
        ' Runs after the fixed widths have been applied, so it can change the widths of the
        ' columns in its range.
        Aldenor.Office.SwExcel.Range.AutoFitColumns(wksht, 1, 7, -1)

        Aldenor.Office.SwExcel.ManualReports.SetPageSetup(wksht, Microsoft.Office.Interop.Excel.XlPageOrientation.xlLandscape)
        If boolMakeVisible Then
            wksht.Application.Visible = True
        End If

        ' The workbook is saved only when a file name is given.
        If strSaveAsExcelFileName <> String.Empty Then
            Dim wkbk As Microsoft.Office.Interop.Excel.Workbook = Aldenor.Office.SwExcel.Worksheet.GetWorksheetParent(wksht)
            Try
                ' With alerts off, SaveAs over an existing file does not stop to ask about
                ' overwriting.
                wkbk.Application.DisplayAlerts = False
                wkbk.SaveAs(strSaveAsExcelFileName)
            Catch excp As Exception
                ' A failed save returns at once. A hidden report is closed and Excel shut down
                ' first; a visible one is left open.
                strError = excp.Message
                If Not boolMakeVisible Then
                    Dim xlsFailApp As Microsoft.Office.Interop.Excel.Application = wkbk.Application
                    wkbk.Close(False)
                    Aldenor.Office.SwExcel.Application.ShutdownApplication(xlsFailApp)
                End If
                Return strError
            End Try
            ' After a successful save, a hidden report is closed and Excel shut down, while a
            ' visible one stays open for the user.
            If Not boolMakeVisible Then
                wkbk.Application.DisplayAlerts = False
                Dim xlsApp As Microsoft.Office.Interop.Excel.Application = wkbk.Application
                wkbk.Close()
                Aldenor.Office.SwExcel.Application.ShutdownApplication(xlsApp)
            End If
        End If

        Return strError
    End Function

#End Region

End Class

End Namespace
