' Draws one Visio group shape for each part name. It attaches to or starts Visio, then places
' shapes left to right on 17 by 11 inch pages, wrapping to a new row and then to a new page. For
' each part it looks up the controller, opens the stencil and draws a rounded rectangle, which it
' groups. It then fills the part property form, either automatically or through a dialog, and has
' the controller draw. CTLR, ParentShape, VisPage, AppVisio and UseAutoValues are shared between
' the methods. GetController must run before the layout and form steps, because those read
' mvarCTLR.
Imports Aldenor.IO
Imports Aldenor.Office

Public Class DsUcUniversalControllerMethods
    Property AppVisio As Microsoft.Office.Interop.Visio.Application
    Property UseAutoValues As Boolean = False

    Private mvarCTLR As DsUcController
    Public Property CTLR() As DsUcController
        Get
            CTLR = mvarCTLR
        End Get
        Set(ByVal Value As DsUcController)
            mvarCTLR = Value
        End Set
    End Property

    Property DrawDynamicOnly As Boolean = False

    Private PartInfoForm As New frmDsPartPropertiesController()
    Property ParentShape As Microsoft.Office.Interop.Visio.Shape
    Property VisPage As Microsoft.Office.Interop.Visio.Page

    ''' <summary>
    ''' Screen updating is turned off for the whole batch. On return, strShapeName holds the last
    ''' part processed, and UseAutoValues is reset to False, so callers must set it again before
    ''' every batch.
    ''' </summary>
    Public Sub StartShapeBuildProcess(ByVal PartsList As List(Of String), ByRef WatchIt As DsUcWatchIt, ByRef strShapeName As String,
                                      Optional ByVal DisplayShapeClass As Boolean = False)

        DrawDynamicOnly = False

        AppVisio = StartVisio()

        AppVisio.ScreenUpdating = 0
        With AppVisio.ActiveWindow.Selection
            .DeselectAll()
        End With

        ' The starting values make the first shape land at X1 = 3, Y1 = 2.
        Dim X1 As Double = 3
        Dim X2 As Double = 0
        Dim Y1 As Double = 2
        Dim Y2 As Double = 0
        Dim strShapeID As String

        For i As Integer = 0 To PartsList.Count - 1
            strShapeName = PartsList(i).ToString
            If Not WatchIt Is Nothing Then WatchIt.StartTimer(strShapeName)
            Dim strError As String = ""
            GetController(strShapeName, strError)
            ' The layout needs the controller just fetched, because width and height come from it.
            UpdatePageLayoutCoordinates(X1, X2, Y1, Y2)
            ' The stencil is opened on every pass; HiJackParentShape later finds it by the name
            ' UCStencil.vss.
            AppVisio.Documents.OpenEx(SwFile.ApplicationPathWithTrailingSlash() + "Resources\Universal Controller\UCStencil.vss", 6)

            VisPage = AppVisio.ActivePage

            ParentShape = VisPage.DrawRectangle(X1, Y1, X2, Y2)
            ParentShape.Name = strShapeName
            SwVisioShape.SetCellFormula(ParentShape, "Rounding", "0.0625 in")
            ' After this, ParentShape refers to the new group, not the rectangle, and the text and
            ' SelectMode are set on the group.
            ParentShape = ParentShape.Group
            If DisplayShapeClass Then ParentShape.Text = PartsList(i).ToString
            SwVisioShape.SetCellIntegerValue(ParentShape, "SelectMode", 0)

            ' visGetOrMakeGUID gives the group a persistent GUID if it does not have one yet.
            strShapeID = ParentShape.UniqueID(Microsoft.Office.Interop.Visio.VisUniqueIDArgs.visGetOrMakeGUID)
            ActivatePartPropertyForm(strShapeName, WatchIt, True)

            ' Cleared so the next part cannot reuse this group.
            ParentShape = Nothing
            If Not WatchIt Is Nothing Then WatchIt.StopTimer(strShapeName)
        Next

        UseAutoValues = False

        AppVisio.ScreenUpdating = 1
        AppVisio = Nothing
    End Sub

    ''' <summary>
    ''' Drops the stencil's Cable master into the ParentShape group at X, Y, then labels and rotates
    ''' it. The stencil must already be open.
    ''' </summary>
    Private Sub HiJackParentShape(ByVal X As Double, ByVal Y As Double)
        Dim stencilDoc As Microsoft.Office.Interop.Visio.Document = ParentShape.ContainingPage.Application.Documents("UCStencil.vss")
        Dim cableMaster As Microsoft.Office.Interop.Visio.Master = stencilDoc.Masters("Cable")
        Dim shpCable As Microsoft.Office.Interop.Visio.Shape = ParentShape.Drop(cableMaster, X, Y)
        shpCable.Name = "Test"
        shpCable.Text = "OUT1"
        shpCable.Rotate90()
    End Sub

    Public Sub ActivatePartPropertyForm(ByVal strShapeName As String, ByVal WatchIt As DsUcWatchIt, ByVal DoDrawShape As Boolean)
        Dim GLBL As DsGlobals
        Dim strAppPath As String
        Dim xmlError As String = String.Empty
        ' A fresh form per call, filled with the tab pages of the current CTLR.
        PartInfoForm = New frmDsPartPropertiesController()
        AddTabPages(PartInfoForm)

        strAppPath = SwFile.ApplicationPath(2)
        GLBL = New DsGlobals(True)
        GLBL.Project.Ds2FileFullPath = "C:\Aldenor\TfsSource\Designer Suite\Universal Controller Testbench\Universal Controller Testbench"
        GLBL.Project.IsProjectOpen = True
        ' Re-applies the path that was read before DsGlobals was constructed.
        SwFile.ApplicationPathSet(strAppPath)
        PartInfoForm.Initialize(ParentShape, GLBL, UseAutoValues)
        LoadFormValues(ParentShape)
        ' Controls.Find searches nested controls; indexing (0) throws if no txtBOMTag control
        ' exists.
        CType(PartInfoForm.Controls.Find("txtBOMTag", True)(0), System.Windows.Forms.TextBox).Text = strShapeName
        If Not WatchIt Is Nothing Then WatchIt.UpdateTimer(strShapeName, "Activate Part Property Form")
        ' In auto mode the form is saved without being shown. Otherwise the values are saved only
        ' on OK, but drawing still follows when DoDrawShape is set.
        If UseAutoValues Then
            PartInfoForm.SavePartPropertiesToShape()
            SaveFormValues(ParentShape, UseAutoValues)
        Else
            PartInfoForm.ShowDialog()
            If PartInfoForm.DialogResult = System.Windows.Forms.DialogResult.OK Then
                SaveFormValues(ParentShape, UseAutoValues)
            End If
        End If
        If DoDrawShape Then
            DrawShape(WatchIt)
        End If

        PartInfoForm.Dispose()
    End Sub

    Public Sub GetController(ByVal strShapeClass As String, ByRef strError As String)
        CTLR = DsUcControllerDictionary.GetController(strShapeClass, strError)
    End Sub

    ''' <summary>
    ''' Sets VisPage as a side effect. GetObject with no path attaches to a running Visio instance
    ''' when a VISIO process exists; otherwise a new instance is created.
    ''' </summary>
    Public Function StartVisio() As Microsoft.Office.Interop.Visio.Application
        Dim AppVisio As Microsoft.Office.Interop.Visio.Application = Nothing
        Dim VisioProcess As Process() = Process.GetProcessesByName("VISIO")
        If VisioProcess.Length > 0 Then
            AppVisio = DirectCast(GetObject(, "visio.application"), Microsoft.Office.Interop.Visio.Application)
        Else
            AppVisio = DirectCast(CreateObject("visio.application"), Microsoft.Office.Interop.Visio.Application)
        End If
        ' Make sure Visio has an open document.
        If AppVisio.Documents.Count <= 0 Then
            AppVisio.Documents.Add("")
        End If

        VisPage = AppVisio.ActivePage
        With VisPage
            .PageSheet.Cells("PageWidth").Formula = "17 in"
            .PageSheet.Cells("PageHeight").Formula = "11 in"
            .PageSheet.Cells("PaperKind").Formula = 17
        End With
        Return AppVisio
    End Function

    Private Function DrawShape(ByVal WatchIt As DsUcWatchIt) As Microsoft.Office.Interop.Visio.Shape

        DrawShape = CTLR.DrawShape(ParentShape)

    End Function

    ''' <summary>
    ''' Places the next shape 3 inches to the right of the previous one, and wraps when the width
    ''' plus a 4 inch margin would pass 17. Example with width 4 and height 3: the first shape spans
    ''' X 3–7 and Y 2–5, and the second spans X 10–14. The third wraps (14+4+4=22) to X 3–7 with Y
    ''' 7–10. The fifth gives Y1=12, and 15 &gt; 11, so a new page starts at Y 2–5. X is not reset
    ''' on a new page. The wrap uses the Y2 of the most recent shape, not the tallest in the row.
    ''' </summary>
    Private Sub UpdatePageLayoutCoordinates(ByRef X1 As Double, ByRef X2 As Double, ByRef Y1 As Double, ByRef Y2 As Double)

        If (X2 + mvarCTLR.Width) + 4 > 17 Then
            X1 = 3
            Y1 = Y2 + 2
        Else
            X1 = X2 + 3
        End If
        X2 = X1 + mvarCTLR.Width

        If (Y1 + mvarCTLR.Height) > 11 Then
            ' We need to start a new page
            AppVisio.ActiveDocument.Pages.Add()
            With AppVisio.ActivePage
                .PageSheet.Cells("PageWidth").Formula = "17 in"
                .PageSheet.Cells("PageHeight").Formula = "11 in"
                .PageSheet.Cells("PaperKind").Formula = 17
            End With
            Y1 = 2
        End If
        Y2 = (Y1 + mvarCTLR.Height)

    End Sub

    ''' <summary>
    ''' Throws if no controller has been fetched yet.
    ''' </summary>
    Public Sub AddTabPages(ByVal frmPartInfo As frmDsPartPropertiesController)
        mvarCTLR.AddTabPages(frmPartInfo, False)
    End Sub

    Private Sub LoadFormValues(ByVal shp As Microsoft.Office.Interop.Visio.Shape)
        DsUcControllerDictionary.LoadFormValuesFromShape(shp, PartInfoForm, False)
    End Sub

    Private Sub SaveFormValues(ByVal shp As Microsoft.Office.Interop.Visio.Shape,
                               Optional ByVal boolUseAutoValues As Boolean = False)
        DsUcControllerDictionary.SaveFormValuesToShape(shp, PartInfoForm, boolUseAutoValues)
    End Sub
End Class
