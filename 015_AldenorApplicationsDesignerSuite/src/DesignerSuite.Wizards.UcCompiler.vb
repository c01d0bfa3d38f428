' Turns the controller shape classes the user checks in a list box into database rows and Visio
' stencil masters. The list is filled on load from the controller dictionary, and each action
' handler walks the checked entries, using each item's text as the shape class key. One path
' writes part/item-code rows and per-point rows to a SQL database whose connection string comes
' from an INI file. The other path builds a controller shape for each class on a fresh Visio
' instance and drops it into the class's stencil as a named master. Errors travel as message
' strings, where empty means success, and each handler ends by showing one in a message box.
Imports Aldenor.IO
Imports Aldenor.Data
Imports Aldenor.Types


Public Class DsUcCompilerForm
    ''' <summary>
    ''' Form-wide Visio instance. btnStartVisio_Click and each pass of btnCreateShapes2_Click
    ''' replace it. FindCurrentShape reads it, and CreateStencilMaster opens the stencil in it, so
    ''' it must be the instance that owns the page being built.
    ''' </summary>
    Private VisApp As Microsoft.Office.Interop.Visio.Application = Nothing

    Private Sub DsUcCompilerForm_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' Each shape class becomes one list item. Later handlers pass the item text unchanged to
        ' GetController and into SQL.
        For Each strClass As String In DsUcControllerDictionary.GetShapeClassList
            lbxControllerParts.Items.Add(strClass)
        Next
    End Sub

    Private Sub btnSelectAll_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnSelectAll.Click
        Aldenor.Windows.Forms.SwCheckedListBox.SetAllCheckState(lbxControllerParts, CheckState.Checked)
    End Sub

    Private Sub btnUnselectAll_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnUnselectAll.Click
        Aldenor.Windows.Forms.SwCheckedListBox.SetAllCheckState(lbxControllerParts, CheckState.Unchecked)
    End Sub

    Private Sub btnStartVisio_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnStartVisio.Click
        Dim strError As String = String.Empty

        ' Every click starts a new Visio process, and the field now refers to that one.
        VisApp = New Microsoft.Office.Interop.Visio.ApplicationClass
        Aldenor.Office.SwVisioApplication.OpenStencil(VisApp, "Controllers.vss", strError)
        ' The second stencil opens only if the first one raised no error, so the message shown is
        ' always the first failure.
        If strError = String.Empty Then
            Aldenor.Office.SwVisioApplication.OpenStencil(VisApp, "C:\Aldenor\TfsSource\Designer Suite\Designer Suite\Resources\Universal Controller\UCStencil.vss", strError)
        End If


        If strError <> String.Empty Then
            MessageBox.Show(strError)
        End If

    End Sub

    ''' <summary>
    ''' Attaches to the active Visio through GetObject when any process named VISIO exists;
    ''' otherwise it starts one with CreateObject.
    ''' </summary>
    Function GetRunningVisio() As Microsoft.Office.Interop.Visio.Application
        Dim visioApp As Microsoft.Office.Interop.Visio.Application = Nothing
        Dim visioProcess As Process() = Process.GetProcessesByName("VISIO")
        If visioProcess.Length > 0 Then
            visioApp = CType(GetObject(, "visio.application"), Microsoft.Office.Interop.Visio.Application)
        Else
            visioApp = CType(CreateObject("visio.application", ""), Microsoft.Office.Interop.Visio.Application)
        End If
        Return visioApp
    End Function

    ''' <summary>
    ''' Checks in order for no Visio instance, no active window, an empty selection and more than
    ''' one selected shape. Each case returns Nothing and puts its reason in strError.
    ''' </summary>
    Private Function FindCurrentShape(ByRef strError As String) As Microsoft.Office.Interop.Visio.Shape
        If VisApp Is Nothing Then
            strError = "Visio is not running"
            Return Nothing
        End If

        If VisApp.ActiveWindow Is Nothing Then
            strError = "Can't find Active Page"
            Return Nothing
        End If
        Dim visSelect As Microsoft.Office.Interop.Visio.Selection = VisApp.ActiveWindow.Selection
        If visSelect Is Nothing OrElse visSelect.Count = 0 Then
            strError = "There is no shape selected"
            Return Nothing
        End If

        If visSelect.Count > 1 Then
            strError = "There is more than one shape selected"
            Return Nothing
        End If

        ' Visio collections are 1-based, so Item(1) is the only selected shape.
        Return visSelect.Item(1)

    End Function

    ''' <summary>
    ''' The outer loop runs over the checked classes. For each class it inserts one PartItemCodes
    ''' row per matching part number, then one ItemCodePoints row per point in every I/O table of
    ''' that controller. Any error jumps to Exit_Sub and ends the whole run.
    ''' </summary>
    Private Sub btnCreateDataTables_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCreateDataTables.Click
        Dim strError As String = String.Empty
        Dim strSql As String = String.Empty

        If lbxControllerParts.CheckedItems.Count = 0 Then
            strError = "There are no controller parts selected"
            GoTo Exit_Sub
        End If

        ' The connection string comes from the PzConnection key in the Pz section of an INI file
        ' in the Windows directory. An empty value counts as missing and stops the run.
        Dim strIniFile As String = SwFile.WindowsDirectory & "\Designer Suite 2005.ini"
        Dim iniFile As New SwIniFile(strIniFile)
        Dim strConnection As String = iniFile.ReadEntry("Pz", "PzConnection", "", False)
        If strConnection = String.Empty Then
            strError = "Unable to find Pz Connection string in DS INI file"
            GoTo Exit_Sub
        End If
        Dim db As New SwDbConnection(SwDbNetProvider.Sql, strConnection)

        ' Deletes only rows with TempCode 'DsUc', the tag this method writes on each of its
        ' inserts, so other rows in both tables are kept.
        If chkClearExistingRecords.Checked Then
            strSql = "DELETE FROM [Pz_PartsEng_PartItemCodes] WHERE TempCode = 'DsUc'"
            db.ExecuteNonQuery(strSql, strError)
            If strError <> String.Empty Then GoTo Exit_Sub
            strSql = "DELETE FROM [Pz_PartsEng_ItemCodePoints] WHERE TempCode = 'DsUc'"
            db.ExecuteNonQuery(strSql, strError)
            If strError <> String.Empty Then GoTo Exit_Sub
        End If

        Dim strShapeClass As String
        ' The outer bar counts checked classes. It is incremented before the class is processed.
        Aldenor.Windows.Forms.SwProgressBar.Reset(pbStatusDt1, lbxControllerParts.CheckedItems.Count)
        For Each strShapeClass In lbxControllerParts.CheckedItems
            Dim strEngItemCode As String = strShapeClass
            Aldenor.Windows.Forms.SwProgressBar.IncrementValue(pbStatusDt1)

            ' If the lookup fails, GetController fills strError and every remaining class is
            ' skipped.
            Dim CTLR As DsUcController = DsUcControllerDictionary.GetController(strShapeClass, strError)
            If CTLR Is Nothing Then GoTo Exit_Sub

            ' Part numbers come from parts whose DsFields lookup code equals the shape class. An
            ' empty list inserts no PartItemCodes rows, but the point rows are still written.
            strSql = "SELECT PartNumber FROM Pz_Parts_DsFields LEFT JOIN Pz_Parts on Pz_Parts_DsFields.PartUID = Pz_Parts.PartUID WHERE Pz_Parts_DsFields.DsPartLookupCode = " & SwString.StrSql(strShapeClass)
            Dim PartList As List(Of String) = db.ExecuteStringList(strSql, strError)
            ' A Nothing result, not an empty list, means the query failed.
            If PartList Is Nothing Then GoTo Exit_Sub
            For Each strPartNumber As String In PartList
                ' PartUID is inserted as NULL. The row links the part number to the shape class as
                ' its engineering item code, with IsController 1 and IsFieldDevice 0.
                strSql = "INSERT INTO Pz_PartsEng_PartItemCodes " & _
                        "(PartUID, DatabaseName, MfgID, PartNumber, " & _
                        "EngineeringItemCode, EngineeringPartType, " & _
                        "IsController, IsFieldDevice, TempCode) " & _
                        "VALUES (NULL," & _
                        SwString.StrSqlParam("IXVOTO", False) & _
                        SwString.StrSqlParam("INVEN-AUT", False) & _
                        SwString.StrSqlParam(strPartNumber, False) & _
                        SwString.StrSqlParam(strShapeClass, False) & _
                        SwString.StrSqlParam("", False) & _
                        SwString.StrSqlParam(1, False) & _
                        SwString.StrSqlParam(0, False) & _
                        SwString.StrSqlParam("DsUc", True) & _
                        ")"
                db.ExecuteNonQuery(strSql, strError)
                If strError <> String.Empty Then
                    ' Replaces the raw error with a message that StrSqlErrorMsg builds from the
                    ' text, the error and the failing statement.
                    strError = SwString.StrSqlErrorMsg("Unable to Insert record", strError, strSql)
                    GoTo Exit_Sub
                End If
            Next

            Dim tables As DsUcTabPageIoPointTableList = CTLR.GetAllIoPointTables
            ' The second bar is reset for each class to that controller's table count.
            Aldenor.Windows.Forms.SwProgressBar.Reset(pbStatusDt2, tables.Count)
            For Each CTLRtab As DsUcTabPageIoPointTable In tables

                Aldenor.Windows.Forms.SwProgressBar.IncrementValue(pbStatusDt2)
                For Each pointRow As DsUcPoint In CTLRtab.TabPageRowPoints

                    ' Cell names are built from PointID. For example, PointID "AI1" gives
                    ' PointNameCell "User.TagID_AI1" and SoftwareNameCell "User.SoftwareTag_AI1".
                    ' A point listed in two tables is inserted twice.
                    strSql = "INSERT INTO Pz_PartsEng_ItemCodePoints " & _
                            "(DatabaseName, EngineeringItemCode, PointName, " & _
                            "PointNameCell, SoftwareNameCell, " & _
                            "DefaultWirePartNumber, TempCode) " & _
                            "VALUES (" & _
                            SwString.StrSqlParam("IXVOTO", False) & _
                            SwString.StrSqlParam(strShapeClass, False) & _
                            SwString.StrSqlParam(pointRow.PointID, False) & _
                            SwString.StrSqlParam("User.TagID_" & pointRow.PointID, False) & _
                            SwString.StrSqlParam("User.SoftwareTag_" & pointRow.PointID, False) & _
                            SwString.StrSqlParam(String.Empty, False) & _
                            SwString.StrSqlParam("DsUc", True) & _
                            ")"
                    db.ExecuteNonQuery(strSql, strError)
                    If strError <> String.Empty Then
                        strError = SwString.StrSqlErrorMsg("Unable to Insert record", strError, strSql)
                        GoTo Exit_Sub
                    End If
                Next
            Next
        Next
        ' Reached only when every class finished, because each error path jumps past this line.
        MessageBox.Show("Done")
Exit_Sub:
        If strError <> String.Empty Then MessageBox.Show(strError)
    End Sub

    Private Sub btnCreateShapes2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCreateShapes2.Click
        Dim strError As String = String.Empty
        If lbxControllerParts.CheckedItems.Count = 0 Then
            strError = "There are no controller parts selected"
            GoTo Exit_Sub
        End If

        'unlike the open load boolean, any controller that has sub parts
        'will create both a main Shape and a sub Shape (first). The sub Shape
        'will always be the first one so we need to reverse order.

        Dim listShapeClasses As New List(Of String)
        For Each strShapeClass As String In lbxControllerParts.CheckedItems
            listShapeClasses.Add(strShapeClass)
        Next

        ' After reversal, the last checked class is built first.
        listShapeClasses.Reverse()


        Dim boolCreateDevicePanel As Boolean = chkCreatePanelDevices.Checked

        'This is a list (Of String) of Stencil FullPaths that have been previously 
        'cleared of master shapes on this run
        Dim listStencilsCleared As List(Of String) = Nothing
        ' When this is Nothing, masters are never cleared. When it is a list, each stencil is
        ' emptied the first time this run touches it.
        If chkClearExistingMasters.Checked Then listStencilsCleared = New List(Of String)

        For Each strShapeClass As String In listShapeClasses
            ' Each class gets its own Visio instance with one blank document and page. These are
            ' closed at Close_Visio before the next class, so no drawing state carries over.
            VisApp = New Microsoft.Office.Interop.Visio.ApplicationClass
            Dim visDoc As Microsoft.Office.Interop.Visio.Document = VisApp.Documents.Add("")
            Dim visPage As Microsoft.Office.Interop.Visio.Page = visDoc.Pages.Add

            Dim CTLR As DsUcController = DsUcControllerDictionary.GetController(strShapeClass, strError)
            ' Failures jump to Close_Visio instead of Exit_Sub, so this class's Visio instance is
            ' still closed and quit.
            If CTLR Is Nothing Then GoTo Close_Visio
            Dim strStencilName As String = CTLR.StencilFileName
            If strStencilName = String.Empty Then
                strError = "StencilFileName is not specified (or implied) for ShapeClass '" & strShapeClass & "'"
                GoTo Close_Visio
            End If

            Dim strStencilNameNoExt As String = SwFile.FileSpecWithoutExt(strStencilName)
            ' The full stencil path is a fixed folder plus the controller's file name. The name
            ' without its extension is passed on as the stencil name.
            Dim strStencilPath As String = "C:\Program Files\Designer Suite 2005\Stencils\" & strStencilName

            If boolCreateDevicePanel Then
                System.Diagnostics.Debugger.Break()
            Else
                strError = CreateStencilMaster(visPage, strShapeClass, strStencilPath, strStencilNameNoExt, listStencilsCleared)
            End If

Close_Visio:
            ' Marking the scratch drawing as saved stops Close from asking to save it.
            visDoc.Saved = True
            visDoc.Close()
            VisApp.Quit()
            ' The first error stops all later classes, but only after this class's Visio has quit.
            If strError <> String.Empty Then GoTo Exit_Sub

        Next

Exit_Sub:
        If strError <> String.Empty Then
            MessageBox.Show(strError)
        Else
            MessageBox.Show("Shapes Compiled Successfully.")
        End If
    End Sub

    ''' <summary>
    ''' Builds the shape for one class on visPage with DsUcShapeBuilder and writes its device point
    ''' list cells. It then opens the stencil in VisApp, drops the shape in as a master named after
    ''' the class, deletes the page copy, and saves and closes the stencil. Returns an error
    ''' message, or empty on success.
    ''' </summary>
    Private Function CreateStencilMaster(ByVal visPage As Microsoft.Office.Interop.Visio.Page, _
                    ByVal strShapeClass As String, _
                    ByVal strStencilFullPath As String, _
                    ByVal strStencilName As String, _
                    ByVal listStencilsCleared As List(Of String)) As String

        Dim strError As String = String.Empty
        Dim builder As New DsUcShapeBuilder
        Dim list As New List(Of String)
        list.Add(strShapeClass)
        builder.StartShapeBuildProcess(visPage, list, Nothing, False, False, True)
        Dim shpMaster As Microsoft.Office.Interop.Visio.Shape = builder.ControllerShape
        Dim CTLR As DsUcController = DsUcControllerDictionary.GetController(strShapeClass, strError)

        'This corrects problem that 'Devices = DevicesOther.A1.CellsSRC(visSectionLabelLower,visRowLabelLower,visLabelLowerX)
        'to 'Devices = DevicesOther.CellsSRC(visSectionLabelLower,visRowLabelLower,visLabelLowerX)
        'This can happen  if "DeviceList.Shape.ValueWithFormat = DevicesOther.A1.CellsSRC(...)"
        CreateDevicePointListCells(shpMaster, CTLR)

        Try
            Dim visDoc As Microsoft.Office.Interop.Visio.Document = VisApp.Documents.OpenEx(strStencilFullPath, 32)

            'The default behavior is add this master to the stencil. This is
            'fine when compiling one controller. However when compiling EVERY
            'controller (in Standard Stencil) we need to clean up master shapes
            'that have been compiled in the past (even for the first time).
            If Not listStencilsCleared Is Nothing AndAlso Not listStencilsCleared.Contains(strStencilFullPath) Then
                ' Always deletes Item(1) until the count is zero, because the collection
                ' re-indexes after each deletion.
                Do While visDoc.Masters.Count > 0
                    visDoc.Masters.Item(1).Delete()
                Loop
                ' Recording the path stops later classes that share this stencil from deleting
                ' masters added earlier in the same run.
                listStencilsCleared.Add(strStencilFullPath)
            End If

            ' Dropping a shape onto a stencil document creates a master from it. Naming the master
            ' after the class lets it be found by shape class.
            Dim visMaster As Microsoft.Office.Interop.Visio.Master = visDoc.Drop(shpMaster, 0, 0)
            visMaster.Name = strShapeClass

            shpMaster.Delete()
            visDoc.Save()
            visDoc.Close()
        Catch ex As Exception
            ' Any exception from the stencil steps becomes the returned message, and later steps
            ' in the Try are skipped.
            strError = ex.Message
        End Try
        Return strError
    End Function

    ''' <summary>
    ''' Duplicates the source shape and turns the copy into a panel device with BuildPanelShape. It
    ''' stores the copy in the given stencil as a master named the class plus " Panel", deletes the
    ''' copy, then reselects the source shape in its window.
    ''' </summary>
    Private Function CreateStencilMasterPanelDevice(ByVal strShapeClass As String, ByVal visStencil As Microsoft.Office.Interop.Visio.Document, _
                    ByVal shpSource As Microsoft.Office.Interop.Visio.Shape, _
                    ByVal strStencilName As String) As String

        Dim strError As String = String.Empty

        ' The window is captured before any change, so the same window can be reactivated and left
        ' with only shpSource selected.
        Dim visAppWindow As Microsoft.Office.Interop.Visio.Window = shpSource.Application.ActiveWindow
        Dim shpMaster As Microsoft.Office.Interop.Visio.Shape = shpSource.Duplicate()
        BuildPanelShape(shpMaster, strShapeClass, strStencilName)

        Dim visMaster As Microsoft.Office.Interop.Visio.Master = visStencil.Drop(shpMaster, 0, 0)
        visMaster.Name = strShapeClass & " Panel"

        shpMaster.Delete()

        visAppWindow.Activate()
        visAppWindow.DeselectAll()
        visAppWindow.Select(shpSource, Microsoft.Office.Interop.Visio.VisSelectArgs.visSelect)

        Return strError

    End Function

    ''' <summary>
    ''' Reads the parts database name from the Parts key in the database section of the INI file. It
    ''' loads the part by manufacturer part number and copies six fields into shape cells. If no
    ''' part is found, every cell is left unchanged.
    ''' </summary>
    Private Sub PopulatePartDatabaseCells(ByVal shpController As DsShape, ByVal strMfgPartNumber As String)
        Dim strIniFile As String = SwFile.WindowsDirectory & "\Designer Suite 2005.ini"
        Dim iniFile As New SwIniFile(strIniFile)
        Dim strPartDb As String = iniFile.ReadEntry("database", "Parts", "", False)

        Dim partdb As New PartsDb(strPartDb)
        Dim part As PartsDbPart = partdb.LoadPart(strMfgPartNumber, "", "")
        If part Is Nothing Then Exit Sub

        shpController.SetCellStringValue("Prop.P10", part.Description)
        shpController.SetCellStringValue("User.MfgID", part.MfgID)
        shpController.SetCellStringValue("Prop.P46", part.MfgName)
        shpController.SetCellStringValue("Prop.P36", part.VendorName)
        shpController.SetCellStringValue("User.PDF", part.PDF)
        shpController.SetCellStringValue("User.AccessoryClass", part.AccessoryClass)
    End Sub

    ''' <summary>
    ''' Builds comma lists of tag and terminal pairs for each I/O type. Index 0 of both arrays is
    ''' unused, so index 1 to 4 lines up with AI, AO, DI and DO. Points missing either terminal, or
    ''' with any other type, are skipped.
    ''' </summary>
    Private Sub CreateDevicePointListCells(ByVal shp As Microsoft.Office.Interop.Visio.Shape, ByVal controller As DsUcController)
        Dim dataStrings(4) As String
        Dim types() As String = {"", "AI", "AO", "DI", "DO"}
        For Each CTLRtab As DsUcTabPageIoPointTable In controller.GetAllIoPointTables
            For Each pointRow As DsUcPoint In CTLRtab.TabPageRowPoints

                Dim strDeviceTagDataList As String
                Dim termB As DsUcTerminalBase = pointRow.TerminalA
                Dim termE As DsUcTerminalBase = pointRow.TerminalB
                If Not termB Is Nothing AndAlso Not termE Is Nothing Then
                    ' The tag is the point text, or terminal A's text when that is empty. For
                    ' example, an AI point with no text and terminals "T1" and "T2" appends
                    ' "T1,T2," to the AI list.
                    Dim strTagB As String = pointRow.PointText
                    If strTagB = String.Empty Then
                        strTagB = termB.TerminalText
                    End If

                    strDeviceTagDataList = strTagB & "," & termE.TerminalText & ","
                    Select Case pointRow.PointType
                        Case "AI"
                            dataStrings(1) += strDeviceTagDataList
                        Case "AO"
                            dataStrings(2) += strDeviceTagDataList
                        Case "DI"
                            dataStrings(3) += strDeviceTagDataList
                        Case "DO"
                            dataStrings(4) += strDeviceTagDataList
                        ' Universal points go into both lists. A UI point with text "Temp" and
                        ' terminal B "3" appends "Temp,3," to both the AI and DI lists.
                        Case "UI"
                            dataStrings(1) += strDeviceTagDataList
                            dataStrings(3) += strDeviceTagDataList
                        Case "UO"
                            dataStrings(2) += strDeviceTagDataList
                            dataStrings(4) += strDeviceTagDataList

                    End Select
                End If

            Next
        Next

        ' Writes User.AIDATA, User.AODATA, User.DIDATA and User.DODATA, each ending with a
        ' trailing comma. A type with no points leaves its cell untouched.
        For i As Integer = 1 To 4
            If dataStrings(i) <> String.Empty Then
                Aldenor.Office.SwVisioShape.SetCellStringValue(shp, "User." & types(i) & "DATA", dataStrings(i))
            End If
        Next

    End Sub

    ''' <summary>
    ''' Sets User.HasGroundMsg to show whether a ConnectGroundMessage sub-shape exists. If it
    ''' exists, the sub-shape is shown only while the parent's HideGroundMsg is false, and its pin
    ''' follows a new control row on the parent.
    ''' </summary>
    Private Sub LinkGroundMessageShape(ByVal shp As Microsoft.Office.Interop.Visio.Shape, ByVal CTLR As DsUcController)
        Dim shpGroundMsg As Microsoft.Office.Interop.Visio.Shape
        shpGroundMsg = Aldenor.Office.SwVisioShape.FindSubShapeByName(shp, "ConnectGroundMessage")
        If shpGroundMsg Is Nothing Then
            Aldenor.Office.SwVisioShape.SetCellBooleanValue(shp, "User.HasGroundMsg", False)
            Exit Sub
        End If

        Aldenor.Office.SwVisioShape.SetCellBooleanValue(shp, "User.HasGroundMsg", True)
        Aldenor.Office.SwVisioShape.SetCellBooleanValue(shp, "User.HideGroundMsg", False)
        Aldenor.Office.SwVisioShape.SetCellFormula(shpGroundMsg, "User.Show", "NOT(" & shp.NameID & "!User.HideGroundMsg)")
        Dim strPinX As String = Aldenor.Office.SwVisioShape.GetCellFormula(shpGroundMsg, "PinX")
        ' Keeps the text after the last "!" so that the sub-shape's pin formula no longer names a
        ' sheet before it seeds the parent's control row.
        strPinX = Aldenor.Types.SwString.StrRightAfterLastString(strPinX, "!", strPinX)
        Dim strPinY As String = Aldenor.Office.SwVisioShape.GetCellFormula(shpGroundMsg, "PinY")
        strPinY = Aldenor.Types.SwString.StrRightAfterLastString(strPinY, "!", strPinY)

        ' The control's X and Y start from the sub-shape's pin formulas. The last argument makes
        ' the control's tip depend on HideGroundMsg.
        Dim iControlRow As Integer = Aldenor.Office.SwVisioShape.CreateControlRow(shp, strPinX, strPinY, String.Empty, String.Empty, "0", "IF(User.HideGroundMsg=0,0,5)")
        ' The row name uses iControlRow + 1; for example, a returned 0 gives Controls.Row_1 for X
        ' and Controls.Row_1.Y for Y. GUARD keeps these pin formulas from being replaced when the
        ' sub-shape is moved.
        Aldenor.Office.SwVisioShape.SetCellFormula(shpGroundMsg, "PinX", "GUARD(" & shp.NameID & "!Controls.Row_" & (iControlRow + 1).ToString & ")")
        Aldenor.Office.SwVisioShape.SetCellFormula(shpGroundMsg, "PinY", "GUARD(" & shp.NameID & "!Controls.Row_" & (iControlRow + 1).ToString & ".Y)")

    End Sub

    ''' <summary>
    ''' Moves the lower-label control points X2/X3 and Y2/Y3, and the upper-label points X1/X4/X5
    ''' and Y1/Y4/Y5, by the controller's deltas. For example, a LabelLowerDeltaX of 0.25 moves
    ''' Controls.X2 from 1.0 to 1.25. A delta of zero skips its cells.
    ''' </summary>
    Private Sub AdjustLabelPositions(ByVal shp As Microsoft.Office.Interop.Visio.Shape, ByVal CTLR As DsUcController)
        Dim shps As New DsShape(shp)

        If Not CTLR.LabelLowerDeltaX = 0 Then
            shps.SetCellDoubleValue("Controls.X2", shps.GetCellDoubleValue("Controls.X2") + CTLR.LabelLowerDeltaX)
            shps.SetCellDoubleValue("Controls.X3", shps.GetCellDoubleValue("Controls.X3") + CTLR.LabelLowerDeltaX)
        End If

        If Not CTLR.LabelLowerDeltaY = 0 Then
            shps.SetCellDoubleValue("Controls.Y2", shps.GetCellDoubleValue("Controls.Y2") + CTLR.LabelLowerDeltaY)
            shps.SetCellDoubleValue("Controls.Y3", shps.GetCellDoubleValue("Controls.Y3") + CTLR.LabelLowerDeltaY)
        End If

        If Not CTLR.LabelUpperDeltaX = 0 Then
            shps.SetCellDoubleValue("Controls.X1", shps.GetCellDoubleValue("Controls.X1") + CTLR.LabelUpperDeltaX)
            shps.SetCellDoubleValue("Controls.X4", shps.GetCellDoubleValue("Controls.X4") + CTLR.LabelUpperDeltaX)
            shps.SetCellDoubleValue("Controls.X5", shps.GetCellDoubleValue("Controls.X5") + CTLR.LabelUpperDeltaX)
        End If

        If Not CTLR.LabelUpperDeltaY = 0 Then
            shps.SetCellDoubleValue("Controls.Y1", shps.GetCellDoubleValue("Controls.Y1") + CTLR.LabelUpperDeltaY)
            shps.SetCellDoubleValue("Controls.Y4", shps.GetCellDoubleValue("Controls.Y4") + CTLR.LabelUpperDeltaY)
            shps.SetCellDoubleValue("Controls.Y5", shps.GetCellDoubleValue("Controls.Y5") + CTLR.LabelUpperDeltaY)
        End If

    End Sub

    ''' <summary>
    ''' Sets the dimension cells to one fifth of the controller's physical size; for example,
    ''' PhysWidth 10 gives User.D2 = 2. Object handles are hidden, both fills are made fully
    ''' transparent, and class name, version and type cells are set. A failed controller lookup
    ''' returns its error before any cell is touched.
    ''' </summary>
    Private Function BuildPanelShape(ByVal shp As Microsoft.Office.Interop.Visio.Shape, ByVal strShapeClassName As String, ByVal strStencilName As String) As String
        Dim strError As String = String.Empty
        Dim CTLR As DsUcController = DsUcControllerDictionary.GetController(strShapeClassName, strError)
        If CTLR Is Nothing Then Return strError

        Dim shps As New DsShape(shp)
        shps.SetCellDoubleValue("User.D1", CTLR.PhysDepth / 5)
        shps.SetCellDoubleValue("User.D2", CTLR.PhysWidth / 5)
        shps.SetCellDoubleValue("User.D3", CTLR.PhysHeight / 5)

        shps.SetCellBooleanValue("NoObjHandles", True)
        shps.SetCellBooleanValue("NoCtlHandles", False)
        shps.SetCellBooleanValue("NoAlignBox", False)
        shps.SetCellIntegerValue("SelectMode", 0)
        shps.SetCellIntegerValue("FillPattern", 0)
        shps.SetCellDoubleValue("FillForegndTrans", 100)
        shps.SetCellDoubleValue("FillBkgndTrans", 100)

        shps.SetCellStringValue("Prop.DsShapeClassName", "Ds.Shape.PanelDevice." & strShapeClassName)
        shps.SetCellIntegerValue("Prop.DsShapeVersion", 1)
        shps.SetCellStringValue("User.Type", strShapeClassName)

        Dim strPartNumberField As String = CTLR.PanelDevicePartNumber
        ' The displayed part number falls back to the shape class name when the controller has no
        ' panel part number.
        If strPartNumberField = String.Empty Then strPartNumberField = strShapeClassName
        shps.SetCellStringValue("User.PartNumberDisplay", strPartNumberField)

        shps.SetCellFormula("EventDblClick", "CALLTHIS(""runStencil"",""DS2000"",""PanelDevice"",""" & strStencilName & """)")

        ' Deletes row 0 until the Actions section is empty, so the shape ends up with only the
        ' "Select Controller..." action. That action uses the same CALLTHIS call as the
        ' double-click event.
        Do While shp.RowCount((Microsoft.Office.Interop.Visio.VisSectionIndices.visSectionAction)) > 0
            shp.DeleteRow((Microsoft.Office.Interop.Visio.VisSectionIndices.visSectionAction), 0)
        Loop
        Aldenor.Office.SwVisioShape.CreateActionRow(shp, "Select Controller...", "CALLTHIS(""runStencil"",""DS2000"",""PanelDevice"",""" & strStencilName & """)")

        Return strError
    End Function

End Class
