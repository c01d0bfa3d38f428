' Provides the properties dialog for a controller shape by extending the base part-properties
' form. InitializeDerivedForm looks up a DsUcController from the shape's class name, adds its tab
' pages and sizes the dialog. Load and save first hand the generic tab values to
' DsUcControllerDictionary, then handle the panel, location and ground-message cells, whose User
' cells hold hide flags, so each checkbox is the inverse of its cell. On OK, a changed BOM tag
' must be unique within its system across the document, and the rename dialog must not be
' cancelled.
Imports System.Windows.Forms
Imports Aldenor.Office
Imports Aldenor.Types
Imports System.Data.SqlClient
Imports Microsoft.Office.Interop

Public Class frmDsPartPropertiesController
    Inherits frmDsPartProperties

    ''' <summary>
    ''' Set by InitializeDerivedForm and left Nothing when the lookup fails; the auto-insert dialog
    ''' receives it.
    ''' </summary>
    Public Controller As DsUcController = Nothing
    ''' <summary>
    ''' Passed with SetToDefaultValues to SaveFormValuesToShape; this class never changes either
    ''' flag.
    ''' </summary>
    Public SetToDiagnosticValues As Boolean = False
    Public SetToDefaultValues As Boolean = False
    ''' <summary>
    ''' Each entry is asked to update from the shape after a database part is chosen.
    ''' </summary>
    Public XPoundComboboxes As New List(Of DsUcTabPageComboBox)

#Region " Base Class Overrides "
    ''' <summary>
    ''' This function should be overridden by derived classes that contain extra
    ''' tabs or sub-forms that must get initialized after the form has loaded.
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Overrides Function InitializeDerivedForm() As String
        Dim strShapeClassName As String
        Dim strErrorMsg As String = String.Empty

        ' Keeps the text after the last "."; for example "A.B.Ctl" becomes "Ctl", which is the
        ' dictionary key.
        strShapeClassName = SwString.StrRightAfterLastString(Me.Shape.GetShapeClassName, ".", "")
        Controller = DsUcControllerDictionary.GetController(strShapeClassName, strErrorMsg)
        ' Controller is null if an error occured.
        If Controller Is Nothing Then Return strErrorMsg

        ' Initialize the forms and tabs.
        Me.Shape.SetCellIntegerValue("Prop.DsPartFilterType", DsPartFilterTypeE.FindPartsOfClass)
        ' Auto insert only makes sense for a controller with IO points, so the button is hidden
        ' otherwise.
        If Not Controller.HasAnyIoPoints() Then Me.btnAutoInsert.Visible = False
        ' Max BOM tag length is the same as that used by DICalc.
        txtBomTag.MaxLength = 16
        ' False keeps the users tab off this dialog.
        Controller.AddTabPages(Me, False) ' False - do not add users tab

        ' set form size
        If Controller.DialogWidth > 0 Then Me.Width = Controller.DialogWidth
        If Controller.DialogHeight > 0 Then Me.Height = Controller.DialogHeight

        ' Returns whatever message GetController left in strErrorMsg.
        Return strErrorMsg
    End Function

    Public Overrides Function LoadCustomPartPropertiesFromShape(ByVal shp As DsShape, Optional ByVal boolUseDiagnosticValues As Boolean = False) As String
        Dim bln As Boolean

        ' Generic tab values load before the fixed fields below.
        DsUcControllerDictionary.LoadFormValuesFromShape(shp.Shape, Me, boolUseDiagnosticValues)

        txtPanel.Text = shp.GetCellStringValue("Prop.P66")
        ' The User cell stores "hide", so a True cell leaves the box unchecked.
        chkShowPanel.Checked = Not shp.GetCellBooleanValue("User.U66")
        txtLocation.Text = shp.GetCellStringValue("Prop.P67")
        chkShowLocation.Checked = Not shp.GetCellBooleanValue("User.U67")
        bln = shp.GetCellBooleanValue("User.HasGroundMsg")
        ' The ground-message checkbox appears only on shapes flagged with HasGroundMsg.
        chkShowGroundMsg.Visible = bln
        chkShowGroundMsg.Checked = Not shp.GetCellBooleanValue("User.HideGroundMsg")

        ' Called explicitly because assigning Checked an unchanged value raises no CheckedChanged,
        ' so the text boxes could otherwise keep a stale enabled state.
        EnableDisableControls()

        Return String.Empty
    End Function

    Public Overrides Function SaveCustomPartPropertiesToShape(ByVal shp As DsShape) As String
        Dim bln As Boolean
        Dim strErrorMsg As String = String.Empty

        ' Mirrors the load order: generic tab values first, then the fixed cells.
        DsUcControllerDictionary.SaveFormValuesToShape(shp.Shape, Me, Me.SetToDiagnosticValues, Me.SetToDefaultValues)

        shp.SetCellStringValue("Prop.P66", Me.txtPanel.Text.Trim)
        shp.SetCellBooleanValue("User.U66", Not Me.chkShowPanel.Checked)
        shp.SetCellStringValue("Prop.P67", Me.txtLocation.Text.Trim)
        shp.SetCellBooleanValue("User.U67", Not Me.chkShowLocation.Checked)
        ' HideGroundMsg is written only when the shape has a ground message.
        bln = Me.Shape.GetCellBooleanValue("User.HasGroundMsg")
        If bln Then
            shp.SetCellBooleanValue("User.HideGroundMsg", Not Me.chkShowGroundMsg.Checked)
        End If

        Return String.Empty
    End Function

    Public Overrides Function CreatePartFindForm(ByVal strShapeClassName As String) As Applications.DesignerSuite.frmDsPartFind
        Dim form As frmDsPartFindSmartClone
        Dim strErrorMsg As String = String.Empty
        Dim controller As DsUcController
        Dim strPartNumberFilter As String
        Dim strAlternate As String

        form = New frmDsPartFindSmartClone

        ' Unlike the call in InitializeDerivedForm, the full name is passed as the third argument.
        strShapeClassName = SwString.StrRightAfterLastString(strShapeClassName, ".", strShapeClassName)
        controller = DsUcControllerDictionary.GetController(strShapeClassName, strErrorMsg)
        If Not controller Is Nothing Then
            strPartNumberFilter = String.Empty
            ' Precedence: a LIKE pattern from PartNumberFilter, else the default part number OR-ed
            ' with each alternate, else the shape class as a part number; single quotes are
            ' doubled in every case.
            If controller.PartNumberFilter <> String.Empty Then
                strPartNumberFilter = "(MfgPartNumber LIKE '" & Replace(controller.PartNumberFilter, "'", "''") & "')"
            ElseIf controller.DefaultPartNumber <> String.Empty Then
                strPartNumberFilter = "(MfgPartNumber = '" & Replace(controller.DefaultPartNumber, "'", "''") & "')"
                For Each strAlternate In controller.AlternatePartNumbers
                    strPartNumberFilter &= " OR (MfgPartNumber = '" & Replace(strAlternate, "'", "''") & "')"
                Next
            Else
                strPartNumberFilter = "(MfgPartNumber = '" & Replace(controller.ShapeClass, "'", "''") & "')"
            End If
            ' The outer parentheses group the OR chain; default "AB-1" with alternate "AB-2" gives
            ' "((MfgPartNumber = 'AB-1') OR (MfgPartNumber = 'AB-2'))".
            strPartNumberFilter = "(" & strPartNumberFilter & ")"
            form.SetPartFilterParameters(DsPartFilterTypeE.AdvancedFilter, "", "", "", "", "", strPartNumberFilter)
        Else
            ' Without a controller the find form falls back to listing parts of the shape class.
            form.SetPartFilterParameters(DsPartFilterTypeE.FindPartsOfClass, "", "", "", strShapeClassName, "", "")
        End If

        ' Initialize runs after the filter parameters are set.
        form.Initialize(DsGlobals)
        form.OkButtonVisible = True
        form.EnableOkButton = True

        Return form
    End Function

    Public Overrides Sub PopulateCustomFieldsFromDatabasePart(ByVal part As PartsDbPart)
        ' The part number is written to the shape before each combobox updates from that same
        ' shape.
        Office.SwVisioShape.SetCellStringValue(Me.Shape.Shape, "Prop.InFormPartNumber", part.MfgPartNumber)
        For Each c As DsUcTabPageComboBox In XPoundComboboxes
            c.UpdateForXPounds(Me.Shape.Shape)
        Next
    End Sub

    Public Overrides Function OnOkButtonClick() As Boolean
        Dim strErrorMsg As String
        Dim strCurrentBomTag As String = Me.Shape.GetCellStringValue("Prop.P11")
        Dim strNewBomTag As String = Me.txtBomTag.Text.Trim

        ' if the user didn't change the value of the BOM Tag then don't bother with 
        ' comparing it to other BOM tags. Just OK the dialog.
        If strCurrentBomTag.ToLower = strNewBomTag.ToLower Then Return True

        ' Make sure that the bom tag is unique.
        strErrorMsg = CheckForUniqueName(Me.Shape.Shape, strNewBomTag, Me.cbxSystem.Text)
        ' A clash keeps the dialog open so the user can pick another tag.
        If strErrorMsg <> String.Empty Then
            MessageBox.Show(strErrorMsg, "Designer Suite", MessageBoxButtons.OK)
            Return False
        End If

        ' Rename the controller and it's IO points.
        Dim dlg As New DsUcRenameControllerForm
        dlg.Initialize(Me.Shape.Shape, strCurrentBomTag, strNewBomTag)
        ' Only Cancel blocks the OK; any other result accepts it.
        If dlg.ShowDialog = System.Windows.Forms.DialogResult.Cancel Then Return False

        Return True
    End Function

#End Region

    Private Function CheckForUniqueName(ByVal shpController As Visio.Shape, ByVal strNewBomTag As String, ByVal strSystem As String) As String
        Dim shpCurrent As Visio.Shape
        Dim smShp As SwVisioShape
        Dim strCurrentBomTag As String
        ' Scans every page's Shapes collection, skipping shapes that lack Prop.P11 or Prop.P99; a
        ' clash needs an exactly equal tag and a Prop.P14 equal to the system, and the first one
        ' found is reported.
        For Each objPage As Visio.Page In shpController.Document.Pages
            For Each shpCurrent In objPage.Shapes
                smShp = New SwVisioShape(shpCurrent)
                If Not smShp.CellExists("Prop.P11") Then Continue For
                If Not smShp.CellExists("Prop.P99") Then Continue For
                strCurrentBomTag = smShp.GetCellStringValue("Prop.P11")
                If strCurrentBomTag <> strNewBomTag Then Continue For
                If smShp.GetCellStringValue("Prop.P14") <> strSystem Then Continue For
                Return "There is already a controller named '" & strNewBomTag & "' in System '" & strSystem & "'."
            Next
        Next

        ' no name clashes
        Return String.Empty
    End Function

    Private Sub btnAutoInsert_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnAutoInsert.Click
        Dim dlg As DsUcAutoInsertForm

        dlg = New DsUcAutoInsertForm
        ' Passes the tag currently in the text box, which may not yet be saved to the shape.
        dlg.Initialize(Me.Shape.Shape, Me.Controller, Me, Me.txtBomTag.Text)
        dlg.ShowDialog()
    End Sub

    Private Sub frmDsPartPropertiesController_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.DoubleClick
        ' Writes the form size to debug output.
        Debug.WriteLine("frmDsPartPropertiesController Size=(" & Me.Size.ToString & ")")
    End Sub

    ''' <summary>
    ''' Each text box is editable only while its show checkbox is checked.
    ''' </summary>
    Private Sub EnableDisableControls()
        txtLocation.Enabled = chkShowLocation.Checked
        txtPanel.Enabled = chkShowPanel.Checked
    End Sub

    Private Sub chkShowLocation_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkShowLocation.CheckedChanged
        EnableDisableControls()
    End Sub

    Private Sub chkShowPanel_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkShowPanel.CheckedChanged
        EnableDisableControls()
    End Sub

End Class
