' Prompts, after a controller shape's BOM tag changes, whether to rewrite references to the old
' tag held in other shapes' cells. Initialize stores the shape and both tags in fields that the
' button handlers read, so it must run before the dialog is used. Yes rewrites matching cells on
' every page of the shape's document or only on its own page, depending on optAllPages. No and
' Cancel close without touching any shape, and each of the three buttons leaves its own
' DialogResult for the caller.
#Region "Imports"
Imports Aldenor.Utility
Imports Aldenor.Office
Imports Visio = Microsoft.Office.Interop.Visio
#End Region

Public Class DsUcRenameControllerForm
    Dim ControllerShape As Visio.Shape
    Dim OldBomTag As String = String.Empty
    Dim NewBomTag As String = String.Empty

    Public Sub New()
        ' This call is required by the designer.
        InitializeComponent()
        ' Add any initialization after the InitializeComponent() call.
    End Sub

    ''' <summary>
    ''' btnYes_Click reads ControllerShape's document and page, so this must be called before the
    ''' user can press Yes.
    ''' </summary>
    Public Sub Initialize(ByVal shpController As Visio.Shape, ByVal strOldBomTag As String, ByVal strNewBomTag As String)
        ControllerShape = shpController
        OldBomTag = strOldBomTag
        NewBomTag = strNewBomTag
    End Sub
    Private Sub btnCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) _
    Handles btnCancel.Click
        DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.Close()
    End Sub

    Private Sub btnYes_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnYes.Click
        If optAllPages.Checked Then
            ' Visio page indexes start at 1, so 1 to Pages.Count covers every page in the
            ' document.
            UpdateDevices(ControllerShape, OldBomTag, NewBomTag, 1, ControllerShape.Document.Pages.Count)
        Else
            Dim pageNumber As Integer = ControllerShape.ContainingPage.Index
            ' Passing the same index as both bounds makes the loop run once; a shape on page 3
            ' gives bounds 3 to 3.
            UpdateDevices(ControllerShape, OldBomTag, NewBomTag, pageNumber, pageNumber)
        End If
        DialogResult = System.Windows.Forms.DialogResult.Yes
        Me.Close()
    End Sub

    Private Sub btnNo_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnNo.Click
        DialogResult = System.Windows.Forms.DialogResult.No
        Me.Close()
    End Sub

    ''' <summary>
    ''' Only shapes with both Prop.P11 and Prop.P99 cells are compared, by P11 against the new tag
    ''' and P14 against the system. A match is reported only through the warning and a Cancel
    ''' DialogResult, since the function returns False either way.
    ''' </summary>
    Private Function CheckForUniqueName(ByVal shpController As Visio.Shape, ByVal strNewBomTag As String, ByVal strSystem As String, ByVal intLowerPageBound As Integer, ByVal intUpperPageBound As Integer) As Boolean
        For pageIndex As Integer = intLowerPageBound To intUpperPageBound
            Dim pag As Visio.Page = shpController.Document.Pages(pageIndex)

            For Each shp As Visio.Shape In pag.Shapes
                Dim shpSw As New SwVisioShape(shp)
                'skip shape if it isn't a device
                If Not shpSw.CellExists("Prop.P11") Then Continue For
                If Not shpSw.CellExists("Prop.P99") Then Continue For

                If shpSw.GetCellStringValue("Prop.P11") = _
                strNewBomTag AndAlso shpSw.GetCellStringValue("Prop.P14") = strSystem Then
                    MessageBox.Show("There is already a controller named '" & strNewBomTag _
                        & "' in System '" & strSystem & "'. ", "BOM Tag Is Not Unique", _
                        MessageBoxButtons.OK, MessageBoxIcon.Warning)
                    Me.DialogResult = System.Windows.Forms.DialogResult.Cancel
                    Me.Close()
                End If

            Next

        Next
        Return False
    End Function

    'Update all devices that use the old controller name to now use the new controller name
    Public Sub UpdateDevices(ByVal shpController As Visio.Shape, ByVal strOldBomTag As String, ByVal strNewBomTag As String, ByVal intLowerPageBound As Integer, ByVal intUpperPageBound As Integer)
        ' Each shape on the pages in range is checked in all four of these cells, and any cell
        ' holding the old tag is rewritten.
        Dim shapeCells() As String = New String() {"Prop.P15", DsCellNames.PartDevice.FromDevice(0), DsCellNames.PartDevice.ToDevice(0), "Prop.MasterDevice"}
        'walk all pages in the drawing using the pagerange
        For pageIndex As Integer = intLowerPageBound To intUpperPageBound
            Dim pag As Visio.Page = shpController.Document.Pages(pageIndex)

            'iterate through all shapes
            For Each shp As Visio.Shape In pag.Shapes
                Dim shpSw As New SwVisioShape(shp)
                For Each shapeCellName As String In shapeCells
                    If shpSw.CellExists(shapeCellName) Then
                        ' Only an exact match is replaced, so renaming "C1" leaves a cell holding
                        ' "C1-A" unchanged.
                        If shpSw.GetCellStringValue(shapeCellName) = strOldBomTag Then
                            shpSw.SetCellStringValue(shapeCellName, strNewBomTag)
                        End If
                    End If
                Next
            Next

        Next
    End Sub

End Class
