' Lays out every master of each open Visio stencil on new ledger-landscape pages of the open
' drawing, and can fill each dropped controller shape with placeholder tag values. It also checks
' a spreadsheet of controller point types against the controller definitions and, once the check
' is clean, replaces the 'DsUc' rows of a SQL table with the spreadsheet's points. ValidateData
' must run before the data-table button is enabled, because it loads ExcelPoints and splits it
' into one entry per IO type. Abort is shared between the cancel button and the shape layout loop.
Imports Aldenor.Qt
Imports Aldenor.Qt.UI.Application
Imports Aldenor.Windows.Forms
Imports Aldenor.Types
Imports Aldenor.Data
Imports Aldenor.Office
Imports Aldenor.Office.VisioExt
Imports System.ComponentModel
Public Class frmControllerUtilities
    Public Const INTERSHAPE_X As Double = 0.5
    Public Const INTERSHAPE_Y As Double = 1.0
    ''' <summary>
    ''' Cleared at the start of each shape run and set by the cancel button; CreateControllerShapes
    ''' checks it once per master.
    ''' </summary>
    Public Abort As Boolean
    ''' <summary>
    ''' Null after a failed load. Otherwise it holds one entry per point name, and after
    ''' ValidateData one entry per point name and IO type.
    ''' </summary>
    Private ExcelPoints As List(Of PointTypeTableEntry)
    ''' <summary>
    ''' Keyed by shape class, each value holding every IO point from all of that controller's IO
    ''' point tables.
    ''' </summary>
    Private ControllerPointLists As Dictionary(Of String, DsUcPointList)
    Sub New()
        ' This call is required by the designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.

    End Sub
    Private Sub btnCreateShapes_Click(sender As Object, e As EventArgs) Handles btnCreateShapes.Click
        Dim [error] As String = String.Empty
        Dim visApp As Microsoft.Office.Interop.Visio.Application = Nothing
        Try
            ' GetObject with no path attaches to an already running Visio instance; the exception
            ' is swallowed so that a null visApp means Visio is not running.
            visApp = GetObject(, "visio.application")
        Catch ex As Exception
        End Try
        If visApp Is Nothing Then
            [error] = "There is no Visio drawing open"
            GoTo CleanUp
        End If
        ' add stencils
        visApp.Visible = False
        Dim visDrawing As Microsoft.Office.Interop.Visio.Document = Nothing
        Dim visStencils As New List(Of Microsoft.Office.Interop.Visio.Document)
        For Each Document As Microsoft.Office.Interop.Visio.Document In visApp.Documents
            ' Documents ending in "vss" count as stencils; any other document becomes the drawing,
            ' so with several drawings open the last one enumerated wins.
            If Document.Name.EndsWith("vss") Then
                visStencils.Add(Document)
            Else
                visDrawing = Document
            End If
        Next
        If visDrawing Is Nothing Then
            [error] = "There is no Visio drawing open"
            GoTo CleanUp
        End If
        ' The progress bar's maximum is the total master count across all stencils, matching the
        ' one increment per master in CreateControllerShapes.
        Dim Count As Integer = 0
        For Each visStencil In visStencils
            Count += visStencil.Masters.Count
        Next
        Abort = False
        SwProgressBar.Reset(pbStatus, Count)
        Try
            For Each visStencil In visStencils
                ' Each stencil gets its own pages, and the first non-empty error, including
                ' "Canceled", stops the remaining stencils.
                [error] = CreateControllerShapes(visDrawing, visStencil)
                If [error] <> String.Empty Then
                    Exit For
                End If
            Next
        Catch ex As Exception
            [error] = ex.Message
        End Try
CleanUp:
        If visApp IsNot Nothing Then
            visApp.Visible = True
        End If
        VeltaLiaMessageBox.ShowError([error], "", False, "")
    End Sub
    Private Sub btnCancel_Click(sender As Object, e As EventArgs) Handles btnCancel.Click
        Abort = True
    End Sub
    ''' <summary>
    ''' Places shapes left to right in rows on a 17-wide page, starting at x 1 and y 10 in Visio
    ''' page units, and returns an empty string or "Canceled". Each master is dropped first and then
    ''' moved by setting its pin, which is the shape's centre.
    ''' </summary>
    Public Function CreateControllerShapes(visDrawing As Microsoft.Office.Interop.Visio.Document, visStencil As Microsoft.Office.Interop.Visio.Document) As String
        Dim [error] As String = String.Empty
        Dim xPos As Double = 1.0
        Dim yPos As Double = 10
        ' yHighest tracks the top of the next row: the lowest bottom edge in the current row, less
        ' a gap of 1.
        Dim yHighest As Double = 10
        Dim visPage As Microsoft.Office.Interop.Visio.Page = visDrawing.Pages.Add
        SwVisioPage.SetToLedgerLandscape(visPage)
        For Each visMaster As Microsoft.Office.Interop.Visio.Master In visStencil.Masters
            SwProgressBar.IncrementValue(pbStatus, 1)
            If Abort Then
                [error] = "Canceled"
                GoTo CleanUp
            End If
            ' The drop gives the shape its real size; its position is corrected below.
            Dim visShape As Microsoft.Office.Interop.Visio.Shape = visPage.Drop(visMaster, xPos, yPos)
            Dim dsShp As New DsShape(visShape)
            Dim shpWidth As Double = dsShp.Width
            Dim shpHeight As Double = dsShp.Height
            ' Wrap to a new row when the shape would pass x 17. For example, xPos 14.5 with width
            ' 3 gives 17.5, so the shape starts the next row at yHighest.
            If xPos + shpWidth > 17 Then
                yPos = yHighest
                xPos = 1.0
            End If
            ' When the row leaves no room above y 0, the shape is cut and pasted onto a new page,
            ' and layout restarts at (1, 10).
            If yPos - shpHeight < 0 Then
                visPage.Application.ActiveWindow.Select(visShape, Microsoft.Office.Interop.Visio.VisSelectArgs.visSelect)
                visShape.Cut()
                visPage = visDrawing.Pages.Add
                SwVisioPage.SetToLedgerLandscape(visPage)
                visPage.Paste()
                ' The pasted shape is taken to be the last one in the new page's Shapes
                ' collection.
                visShape = visPage.Shapes.Item(visPage.Shapes.Count)
                dsShp = New DsShape(visShape)
                xPos = 1.0
                yPos = 10.0
                yHighest = 10.0
            End If
            ' Worked example: a 4 by 2 shape at (1, 10) gets pin (3, 9), the next xPos becomes 5.5
            ' (a 0.5 gap), and yHighest becomes min(10, 7) = 7.
            dsShp.PinX = xPos + (shpWidth / 2)
            dsShp.PinY = yPos - (shpHeight / 2)
            xPos += shpWidth + 0.5
            yHighest = Math.Min(yHighest, yPos - (shpHeight + 1))
            If chkFillInValues.Checked Then
                FillInShapeValues(dsShp)
            End If
        Next
CleanUp:
        Return [error]
    End Function
    ''' <summary>
    ''' Looks up the controller for the shape and, for each IO point, marks
    ''' User.Active_&lt;PointID&gt; true and sets the tag cells to &lt;PointID&gt;_TAG and
    ''' &lt;PointID&gt;_SOFT. Each device address cell gets that address's name.
    ''' </summary>
    Private Sub FillInShapeValues(ByVal dsShp As DsShape)
        Dim [ERROR] As String = String.Empty
        Dim dsCtrlr As DsUcController = DsUcControllerDictionary.GetController(dsShp, [ERROR])
        If [ERROR] <> String.Empty Then
            Stop
            Exit Sub
        End If
        For Each dsTable In dsCtrlr.GetAllIoPointTables
            For Each point In dsTable.TabPageRowPoints
                dsShp.SetCellBooleanValue("User.Active_" & point.PointID, True)
                dsShp.SetCellStringValue("User.TagID_" & point.PointID, point.PointID & "_TAG")
                dsShp.SetCellStringValue("User.SoftwareTag_" & point.PointID, point.PointID & "_SOFT")
            Next
        Next
        For Each deviceAddr In dsCtrlr.DeviceAddresses
            dsShp.SetCellStringValue(deviceAddr.CellID, deviceAddr.Name)
        Next
    End Sub
    ''' <summary>
    ''' Reads the "Controller Points by Name" sheet from the controller point types workbook in the
    ''' controller data path. On failure ExcelPoints is left null, which ValidateData checks.
    ''' </summary>
    Private Sub LoadExcel()
        Dim [error] As String = String.Empty
        Dim db As New SwDbConnection(VeltaLiaGlobals.Current.ControllerDataPath(True) & "Controller Point Types.xls")
        Dim sql As String = "SELECT * FROM [Controller Points by Name$]"
        Dim dt As DataTable = db.ExecuteDataTable(sql, [error])
        If dt Is Nothing Then
            Stop
            ExcelPoints = Nothing
            Exit Sub
        End If
        ExcelPoints = New List(Of PointTypeTableEntry)
        For Each dr As DataRow In dt.Rows
            ' Rows whose Ignore column parses as true are skipped.
            If SwBoolean.Parse(SwDataRow.GetStringValue(dr, "Ignore", "", "")) Then
                Continue For
            End If
            Dim excelPoint As New PointTypeTableEntry(dr)
            ' A row listing "A,B" in PointNames becomes two entries; spaces after commas stay part
            ' of the name.
            ExcelPoints.AddRange(excelPoint.UnrollPointNames)
        Next
    End Sub
    ''' <summary>
    ''' Builds ControllerPointLists with one key per shape class, so each code that passes the
    ''' shape-class check in ValidateData has an entry.
    ''' </summary>
    Private Sub LoadXml()
        Dim [error] As String = String.Empty
        ControllerPointLists = New Dictionary(Of String, DsUcPointList)
        Dim shpClassList As List(Of String) = DsUcControllerDictionary.GetShapeClassList
        For Each shpClass In shpClassList
            Dim dsCtrlr As DsUcController = DsUcControllerDictionary.GetController(shpClass, [ERROR])
            If [ERROR] <> String.Empty Then
                Stop
            End If
            Dim dsPointList As New DsUcPointList
            For Each dsTable In dsCtrlr.GetAllIoPointTables
                For Each point In dsTable.TabPageRowPoints
                    dsPointList.Add(point)
                Next
            Next
            ControllerPointLists.Add(shpClass, dsPointList)
        Next
    End Sub

    Private Sub btnValidate_Click(sender As Object, e As EventArgs) Handles btnValidate.Click
        ValidateData()
    End Sub
    ''' <summary>
    ''' Reloads both sources on every run, so repeated validation starts from fresh data rather than
    ''' from an already split list.
    ''' </summary>
    Private Sub ValidateData()
        btnCreateDataTable.Enabled = False

        LoadExcel()
        If ExcelPoints Is Nothing Then
            Exit Sub
        End If
        LoadXml()
        If ControllerPointLists Is Nothing Then
            Exit Sub
        End If

        Dim missingControllers As New List(Of String)
        Dim missingPoints As New List(Of String)

        For Each excelPoint In ExcelPoints
            ' Codes missing from the shape class list are reported once each. Missing points are
            ' reported per entry, using exact, case-sensitive matching on PointID.
            If Not DsUcControllerDictionary.GetShapeClassList.Contains(excelPoint.EngineeringItemCode) Then
                If Not missingControllers.Contains(excelPoint.EngineeringItemCode) Then
                    missingControllers.Add(excelPoint.EngineeringItemCode)
                End If
            Else
                Dim xmlDsPointList As DsUcPointList = ControllerPointLists.Item(excelPoint.EngineeringItemCode)
                If xmlDsPointList Is Nothing Then
                    missingPoints.Add(excelPoint.EngineeringItemCode & " " & excelPoint.PointName)
                Else
                    Dim pointNames As New List(Of String)
                    For Each xmlDsPoint In xmlDsPointList
                        pointNames.Add(xmlDsPoint.PointID)
                    Next
                    If Not pointNames.Contains(excelPoint.PointName) Then
                        missingPoints.Add(excelPoint.EngineeringItemCode & " " & excelPoint.PointName)
                    End If
                End If
            End If
        Next

        Dim resultText As String = String.Empty
        If missingControllers.Count > 0 Then
            resultText &= "Controllers not found: (Count = " & missingControllers.Count & ")" & vbCrLf
            For Each missingController In missingControllers
                resultText &= missingController & vbCrLf
            Next
            resultText &= vbCrLf
        End If
        If missingPoints.Count > 0 Then
            resultText &= "Points not found: (Count = " & missingPoints.Count & ")" & vbCrLf
            For Each missingPoint In missingPoints
                resultText &= missingPoint & vbCrLf
            Next
        End If
        txtValidation.Text = resultText

        ' The data table can only be created after a run with no missing controllers or points.
        If missingControllers.Count + missingPoints.Count = 0 Then
            btnCreateDataTable.Enabled = True
        End If

        ' Create new list with One IO per entry
        Dim newList As New List(Of PointTypeTableEntry)
        ' A row with code X, PointNames "A,B" and IoTypes "1,2" yields two entries after LoadExcel
        ' and four here.
        For Each entry In ExcelPoints
            newList.AddRange(entry.UnrollIoTypes)
        Next
        ' The list is refilled in place, so the bulk copy sees one IO type per row.
        ExcelPoints.RemoveRange(0, ExcelPoints.Count)
        ExcelPoints.AddRange(newList)
    End Sub
    ''' <summary>
    ''' One spreadsheet row, split by the Unroll functions into single point-name or single IO-type
    ''' copies.
    ''' </summary>
    Private Class PointTypeTableEntry
        Public Property EngineeringItemCode As String
        Public Property PointName As String
        Public Property IoTypes As String
        Sub New(dr As DataRow)
            EngineeringItemCode = SwDataRow.GetStringValue(dr, "EngineeringItemCode", "", "")
            PointName = SwDataRow.GetStringValue(dr, "PointNames", "", "")
            IoTypes = SwDataRow.GetStringValue(dr, "IoTypes", "", "")
        End Sub
        ''' <summary>
        ''' Used only by the Unroll functions to build copies that differ in one field.
        ''' </summary>
        Private Sub New(strEngineeringItemCode As String, strPointName As String, strIoTypes As String)
            EngineeringItemCode = strEngineeringItemCode
            PointName = strPointName
            IoTypes = strIoTypes
        End Sub

        Function UnrollPointNames() As List(Of PointTypeTableEntry)
            ' With no comma the entry returns itself, so no copy is made.
            If Not PointName.Contains(",") Then
                Dim lst As New List(Of PointTypeTableEntry)
                lst.Add(Me)
                Return lst
            End If
            Dim UnrolledPointTypes As New List(Of PointTypeTableEntry)
            Dim ar As String() = PointName.Split(","c)
            For Each text As String In ar
                UnrolledPointTypes.Add(New PointTypeTableEntry(EngineeringItemCode, text, IoTypes))
            Next
            Return UnrolledPointTypes
        End Function

        ''' <summary>
        ''' Same splitting as UnrollPointNames, applied to IoTypes while keeping the point name.
        ''' </summary>
        Function UnrollIoTypes() As List(Of PointTypeTableEntry)
            If Not IoTypes.Contains(",") Then
                Dim lst As New List(Of PointTypeTableEntry)
                lst.Add(Me)
                Return lst
            End If
            Dim UnrolledPointTypes As New List(Of PointTypeTableEntry)
            Dim ar As String() = IoTypes.Split(","c)
            For Each text As String In ar
                UnrolledPointTypes.Add(New PointTypeTableEntry(EngineeringItemCode, PointName, text))
            Next
            Return UnrolledPointTypes
        End Function
    End Class

    ''' <summary>
    ''' Reads the connection string from the Developer section's PzConnection entry. It deletes the
    ''' rows tagged 'DsUc' so that each run replaces the previous upload, then bulk copies
    ''' ExcelPoints.
    ''' </summary>
    Private Sub btnCreateDataTable_Click(sender As Object, e As EventArgs) Handles btnCreateDataTable.Click
        Dim [error] As String = String.Empty
        Dim sql As String = String.Empty
        Dim connectionString As String = VeltaLiaGlobals.Current.IniFile.ReadEntry("Developer", "PzConnection", "", False)
        If connectionString = String.Empty Then
            [error] = "Unable to find Pz Connection string in Aldenor Studio.ini file"
            GoTo CleanUp
        End If
        Dim db As New SwDbConnection(SwDbNetProvider.Sql, connectionString)

        sql = "DELETE FROM [Pz_PartsEng_ItemCodePointTypes] WHERE TempCode = 'DsUc'"
        db.ExecuteNonQuery(sql, [error])
        If [error] <> String.Empty Then
            GoTo CleanUp
        End If
        ' Each column spec is "name:type", split on ":". IoTypes is written into the
        ' IoPointTypeIndex column, and every row is tagged 'DsUc' so the next run's delete finds
        ' it.
        Dim dt As DataTable = SwDataTable.CreateDataTable({"DatabaseName:String", "EngineeringItemCode:String", "PointName:String", "IoPointTypeIndex:String", "TempCode:String"}, ":")
        For Each pt In ExcelPoints
            dt.Rows.Add("IXVOTO", pt.EngineeringItemCode, pt.PointName, pt.IoTypes, "DsUc")
        Next
        [error] = SwSqlBulkCopy.PerformBulkCopy(dt, db, "Pz_PartsEng_ItemCodePointTypes", Nothing, System.Data.SqlClient.SqlBulkCopyOptions.Default, -1)
        If [error] <> String.Empty Then
            GoTo CleanUp
        End If
        MessageBox.Show("Done")
CleanUp:
        If [error] <> String.Empty Then
            MessageBox.Show([error])
        End If
    End Sub

End Class
