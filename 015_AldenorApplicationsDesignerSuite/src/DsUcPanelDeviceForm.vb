' Dialog for choosing a BOM tag for a Visio shape and storing it in the shape's Prop.P15 cell. The
' choices come from the device list on the document sheet, kept only where the device's part
' number appears in the parts catalog under the shape's User.Type item code. Initialize must run
' before the dialog is shown. OK writes the combo text back to the cell, while Cancel closes
' without writing.
Option Explicit On
Public Class DsUcPanelDeviceForm

    Private Shape As DsShape
    Private mDsGlobals As DsGlobals

    ''' <summary>
    ''' Shape and globals must be set before PopulateLists, which reads both. The current cell value
    ''' is placed in the combo after the list is filled. The returned string is always empty.
    ''' </summary>
    Public Function Initialize( _
        ByVal shp As Microsoft.Office.Interop.Visio.Shape, _
        ByVal dsGlobals As DsGlobals) As String

        Dim ret As String = String.Empty

        Me.Shape = New DsShape(shp)
        Me.mDsGlobals = dsGlobals

        Me.PopulateLists()

        Me.cbxBomTag.Text = Me.Shape.GetCellStringValue("Prop.P15")

        Return ret
    End Function
    Private Sub PopulateLists()
        Dim row As System.Data.DataRow

        Dim fld As String = String.Empty

        Dim type As String = Me.Shape.GetCellStringValue("User.Type")
        Debug.Write("ItemCode = " & type)

        Dim query As String = "SELECT MfgPartNumber, ItemCode FROM PartProps_PartItemCodes WHERE ItemCode = " & Aldenor.Types.SwString.StrSql(type)
        Dim PartCatalog As System.Data.DataTable = mDsGlobals.GetPartsDbConnection.ExecuteDataTable(query, fld)

        ' The clear happens below this exit, so a failed query leaves the list unchanged.
        If PartCatalog Is Nothing Then Exit Sub
        Dim mfgHash As Aldenor.Data.SwLookupTable
        mfgHash = New Aldenor.Data.SwLookupTable(PartCatalog, True)

        'Instantiate Vsd Device Collection from Visio Template (MasterID Sheet)
        Dim DsVsdDeviceCollection As DsVsdDeviceCollection = DsVsdDeviceCollection.LoadFromDocumentSheet( _
                                     Me.Shape.Shape.Document)

        Me.cbxBomTag.Items.Clear()

        Dim vsdDevice As DsVsdDevice
        For Each vsdDevice In DsVsdDeviceCollection
            'search the part catalog for the MFG part number
            row = mfgHash.FindRowCaseInsensitive("MfgPartNumber", vsdDevice.PartNum, "")

            If row IsNot Nothing Then
                Me.cbxBomTag.Items.Add(vsdDevice.Device)
            End If
        Next

    End Sub

    Private Sub btnCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCancel.Click
        Me.Close()
    End Sub

    Private Sub btnOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnOK.Click
        Me.Shape.SetCellStringValue("Prop.P15", Me.cbxBomTag.Text)
        Me.Close()
    End Sub
End Class
