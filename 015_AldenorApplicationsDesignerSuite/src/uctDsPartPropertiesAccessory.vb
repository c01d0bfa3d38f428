Imports Aldenor.Windows.Forms
Imports Aldenor.Data

Partial Public Class uctDsPartPropertiesAccessory

    Private mvarDsGlobals As DsGlobals
    Private mvarPartPropertiesForm As frmDsPartProperties   'if directly form, we could add the form itself to the initialize property

#Region " Windows Form Designer generated code "

    ''' <summary>
    ''' InitializeCustom must run after InitializeComponent because it wraps txtQuantity.
    ''' </summary>
    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call
        InitializeCustom()
    End Sub

#End Region

    Private mvarAccessoryClass As String = String.Empty
    Private mvarAccessoryMfgID As String = String.Empty

#Region " Private Methods "
    Private swtxtQuantity As Aldenor.Windows.Forms.SwTextboxWrapper

#End Region

#Region " Public Properties "
    Public Property Title() As String
        Get
            Return grpAccessory.Text
        End Get
        Set(ByVal Value As String)
            grpAccessory.Text = Value
        End Set
    End Property

    Public Property DsGlobals() As DsGlobals
        Get
            Return mvarDsGlobals
        End Get
        Set(ByVal Value As DsGlobals)
            mvarDsGlobals = Value
        End Set
    End Property

    Public Property PartPropertiesForm() As frmDsPartProperties
        Get
            Return mvarPartPropertiesForm
        End Get
        Set(ByVal Value As frmDsPartProperties)
            mvarPartPropertiesForm = Value
        End Set
    End Property

    Private Sub InitializeCustom()
        ' * Quantity Textbox
        swtxtQuantity = New Aldenor.Windows.Forms.SwTextboxWrapper(Me.txtQuantity, SwTextboxWrapper.SwTextboxValidationType.Integer, -1)

        With swtxtQuantity
            .RangeErrorTitle = "Invalid Entry"
            .RangeErrorMessage = "Please enter a valid quantity."
        End With
    End Sub

#End Region

#Region " Control Events "

    Private Sub txtPartNumber_Validating(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles txtPartNumber.Validating
        ' Runs each time focus leaves the part number box, so typed description, vendor and
        ' manufacturer are replaced by the database values. Only the part number is passed, with
        ' no manufacturer ID or database name.
        PopulateFieldsFromDatabasePart(txtPartNumber.Text, "", "")
    End Sub
#End Region

#Region " Private Methods "

    Private Sub PopulateFieldsFromDatabasePart(ByVal strMfgPartNumber As String, _
                                                Optional ByVal strMfgId As String = "", _
                                                Optional ByVal strDatabaseName As String = "")
        ' Without DsGlobals the method returns before the quantity default below, so the quantity
        ' stays empty.
        If mvarDsGlobals Is Nothing Then Return

        Dim dbPart As PartsDbPart

        'Use the current PartsDatabase (unless we decide to allow multiple)
        dbPart = mvarDsGlobals.Application.PartsDb.LoadPart(strMfgPartNumber, strMfgId, strDatabaseName)

        ' If no part matches, the three fields are cleared, so an unknown part number also wipes
        ' values the user typed.
        If Not dbPart Is Nothing Then

            ' Fill in all information available
            Me.txtDescription.Text = dbPart.DescriptionShort
            Me.txtVendor.Text = dbPart.VendorName
            Me.txtManufacturer.Text = dbPart.MfgName
        Else
            ' Clear all information
            Me.txtDescription.Text = ""
            Me.txtVendor.Text = ""
            Me.txtManufacturer.Text = ""
        End If

        ' A quantity already entered is kept; "1" is filled in only when the box is empty.
        If txtQuantity.Text.Length = 0 Then
            ' Default quantity
            txtQuantity.Text = "1"
        End If
    End Sub

#End Region

    Private Sub btnPartList_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnPartList.Click
        Me.Cursor = Cursors.WaitCursor

        ' We need to determine how the accessory part was defined. 
        ' Store the accessory class for the initialized part. 
        ' This is a string we put in Aldenor.AccessoryClass in the
        ' drawing document.

        'Launch the ' Find Accessory' form
        Dim frmFindAccessory As New frmDsPartFindAccessory

        ' With no part properties form set, the finder opens without a manufacturer ID or
        ' accessory class.
        If Not PartPropertiesForm Is Nothing Then
            frmFindAccessory.AccessoryMfgID = PartPropertiesForm.MfgID
            frmFindAccessory.AccessoryClass = PartPropertiesForm.AccessoryClass
        End If

        Dim strError As String
        strError = frmFindAccessory.Initialize(Me.DsGlobals)
        ' If Initialize returns an error, the dialog is never shown and the error is displayed
        ' below.
        If strError = "" Then
            Me.Cursor = Cursors.Default

            If frmFindAccessory.ShowDialog() = DialogResult.OK Then
                Dim row As DataRow = frmFindAccessory.SelectedDataRow
                If Not row Is Nothing Then
                    txtPartNumber.Text = Aldenor.Data.SwDataRow.GetStringValue(row, "MfgPartNumber", "", "")
                    ' Passes the row's MfgId so the lookup finds the part from that manufacturer,
                    ' not just any part with this number.
                    PopulateFieldsFromDatabasePart(txtPartNumber.Text, Aldenor.Data.SwDataRow.GetStringValue(row, "MfgId", "", ""), "")
                End If
            End If
        End If

        frmFindAccessory.Dispose()
        Me.Cursor = Cursors.Default

        'Display any error message from ''Find Accessory''
        If strError <> "" Then
            MessageBox.Show(strError, "Designer Suite 2005", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
        End If
    End Sub
End Class
