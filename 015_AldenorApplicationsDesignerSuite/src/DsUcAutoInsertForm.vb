Imports Aldenor.Windows.Forms
Imports Aldenor.Office
Imports Microsoft.Office.Interop
Imports Microsoft.Office.Interop.Visio

Public Class DsUcAutoInsertForm
#Region " Class Variables "
    Private Shape As Visio.Shape
    Dim LowerPageIndex As Integer = 0
    Dim UpperPageIndex As Integer = 0
    Dim CTLR As DsUcController
    Dim PartPropertiesForm As frmDsPartPropertiesController
    Dim ControllerBomTag As String = String.Empty
#End Region

#Region " Initialize "
    ''' <summary>
    ''' Must be called before the form is shown. btnRun_Click and the fill-in code use Shape, CTLR
    ''' and PartPropertiesForm without checking for Nothing.
    ''' </summary>
    Public Sub Initialize(ByVal shp As Microsoft.Office.Interop.Visio.Shape, ByVal CTLR As DsUcController, _
            ByVal frmProps As frmDsPartPropertiesController, ByVal strControllerBomTag As String)

        Me.Shape = shp
        Me.CTLR = CTLR
        Me.PartPropertiesForm = frmProps
        Me.ControllerBomTag = strControllerBomTag

    End Sub
#End Region

#Region " Cancel "
    Private Sub btnCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCancel.Click
        Me.Close()
    End Sub
#End Region

#Region " Start Auto Insert "
    Private Sub btnRun_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnRun.Click
        ' Set the search parameters
        Dim CurrentPage As Visio.Page = Me.Shape.ContainingPage

        ' Determine if we are searching the current page, or all visio pages
        If Me.optThisPageOnly.Checked Then
            ' With equal bounds, the page loop in FindAndFillInPoints runs exactly once.
            Me.LowerPageIndex = CurrentPage.Index
            Me.UpperPageIndex = CurrentPage.Index
        ElseIf Me.optAllPages.Checked Then
            ' Visio page indices start at 1. With 3 pages this searches pages 1 to 3.
            Me.LowerPageIndex = 1
            Me.UpperPageIndex = CurrentPage.Document.Pages.Count
        End If

        ' Check for errors
        CheckForErrors()

        ' Remove I/O if necessary
        If Me.optRemoveIO.Checked Then
            ' Clearing must run before FindAndFillInPoints, or it would wipe the values just
            ' filled in.
            RemoveIO()
        ElseIf Me.optRemoveIoAndJumpers.Checked Then
            RemoveJumpers()
            RemoveIO()
        End If

        ' Parse the entire page looking for controller terminations that match 
        ' the selected controller bom tag for each I/O point on each controller tab.
        FindAndFillInPoints(Me.ControllerBomTag)

        ' Results live only in the properties form's controls; nothing is returned to the caller.
        Me.Close()
    End Sub
#End Region

#Region " Check for errors "
    Private Sub CheckForErrors()
    End Sub
#End Region

#Region " GetTabControlTabPage "
    Private Function GetTabControlTabPage(ByVal tp As DsUcTabPage) As TabPage
        ' Loop through the tab page collection of the properties form and find 
        ' a matching tab page
        For Each TabPage As TabPage In PartPropertiesForm.TabControl1.TabPages
            ' The first tab whose text equals the tab name is returned.
            If TabPage.Text = tp.TabName Then Return TabPage
        Next
        ' no match, return nothing
        Return Nothing
    End Function
#End Region

#Region " Remove I/O "
    Private Sub RemoveIO()
        ' Remove IO from all I/O Tabs
        For Each IoTable As DsUcTabPageIoPointTable In Me.CTLR.GetAllIoPointTables
            Dim ActiveCheckBox As CheckBox
            Dim SoftwareTagTextBox As TextBox
            Dim TagIdTextBox As TextBox
            ' Controls are found by name: "Active_", "TagID_" or "SoftwareTag_" plus the PointID.
            ' A point with no such control is skipped silently.
            For Each Point As DsUcPoint In IoTable.TabPageRowPoints
                ' Uncheck the Active checkbox
                ActiveCheckBox = SwForm.FindControlByName(PartPropertiesForm.TabControl1, "Active_" & Point.PointID, True)
                If Not ActiveCheckBox Is Nothing Then ActiveCheckBox.Checked = False
                ' Clear the tagid textbox
                TagIdTextBox = SwForm.FindControlByName(PartPropertiesForm.TabControl1, "TagID_" & Point.PointID, True)
                If Not TagIdTextBox Is Nothing Then TagIdTextBox.Text = String.Empty
                ' Clear the softwaretag textbox
                SoftwareTagTextBox = SwForm.FindControlByName(PartPropertiesForm.TabControl1, "SoftwareTag_" & Point.PointID, True)
                If Not SoftwareTagTextBox Is Nothing Then SoftwareTagTextBox.Text = String.Empty
            Next
        Next
    End Sub
#End Region

#Region " Remove I/O and Jumpers "
    Private Sub RemoveJumpers()
    End Sub
#End Region

#Region " Find And Fill In Points "
    Private Sub FindAndFillInPoints(ByVal strControllerBomTag As String)
        ' Loop through visio pages
        For PageIndex As Integer = Me.LowerPageIndex To Me.UpperPageIndex
            ' Loop through every shape
            Dim PropsShape As Visio.Shape
            ' Pages are read from Me.Shape's document, which is the same document whose page count
            ' set the upper bound.
            Dim VisPage As Visio.Page = Me.Shape.Document.Pages(PageIndex)
            ' Visio collections are 1-based, so the loop runs from 1 to Count inclusive.
            For Index As Integer = 1 To VisPage.Shapes.Count
                PropsShape = VisPage.Shapes(Index)
                ' Find a shape that has cell Props.P15 and Props.P16
                If Office.SwVisioShape.CellExists(PropsShape, "Prop.P15", False) And _
                        Office.SwVisioShape.CellExists(PropsShape, "Prop.P16", False) Then
                    ' See if that shape matches the controller BOM tag that was passed in
                    If Office.SwVisioShape.GetCellStringValue(PropsShape, "Prop.P15") = strControllerBomTag Then
                        Dim TerminationString As String = Office.SwVisioShape.GetCellStringValue(PropsShape, "Prop.P17")
                        Dim TagIDString As String = Office.SwVisioShape.GetCellStringValue(PropsShape, "Prop.P11")
                        Dim SoftwareTagString As String = Office.SwVisioShape.GetCellStringValue(PropsShape, "Prop.P16")

                        ' Look for a point with this string to match its terminaton
                        Dim IoPointStr As String = TerminationString
                        Dim IoPoint As DsUcPoint = Me.CTLR.FindIoPointByTerminalText(TerminationString)
                        ' When no point's terminal text matches, the raw termination string
                        ' becomes the name suffix. A termination that already equals a PointID
                        ' still fills in; any other value finds no controls and changes nothing.
                        If Not IoPoint Is Nothing Then IoPointStr = IoPoint.PointID

                        ' The shape is on a loop term and is assigned to a terminal
                        Dim ActiveCheckBox As CheckBox
                        Dim ActiveCheckBoxName As String = "Active_" & IoPointStr
                        ' Each later matching shape overwrites the same point's controls, so the
                        ' last match in page and shape order wins.
                        ActiveCheckBox = SwForm.FindControlByName(PartPropertiesForm.TabControl1, ActiveCheckBoxName, True)
                        ' Check device's active checkbox
                        If Not ActiveCheckBox Is Nothing Then ActiveCheckBox.Checked = True

                        Dim TagIDTextBox As TextBox
                        Dim TagIDTextBoxName As String = "TagID_" & IoPointStr
                        TagIDTextBox = SwForm.FindControlByName(PartPropertiesForm.TabControl1, TagIDTextBoxName, True)
                        ' Fill in the TagID
                        If Not TagIDTextBox Is Nothing Then TagIDTextBox.Text = TagIDString

                        Dim SoftwareTagTextBox As TextBox
                        Dim SoftwareTagTextBoxName As String = "SoftwareTag_" & IoPointStr
                        SoftwareTagTextBox = SwForm.FindControlByName(PartPropertiesForm.TabControl1, SoftwareTagTextBoxName, True)
                        ' Fill in the SoftwareTag
                        If Not SoftwareTagTextBox Is Nothing Then SoftwareTagTextBox.Text = SoftwareTagString

                    End If

                End If
            Next
        Next

    End Sub
#End Region

End Class
