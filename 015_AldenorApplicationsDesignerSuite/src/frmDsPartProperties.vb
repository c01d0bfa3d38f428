' Edits a drawing shape's part data in a dialog. A factory picks a form subclass from the shape's
' class name. Initialize wraps the Visio shape, fills the system and trade lists, runs the
' subclass hook, decides which tabs appear and copies the shape's cells into the controls. Paired
' load and save routines keep controls and cells in step, and overridable hooks let derived forms
' add their own fields at each stage. The part number can be filled from a parts database, either
' when the typed number is validated or through a filtered part find dialog. OK writes every
' control back to the shape; Cancel writes nothing.
Imports Aldenor.IO
Imports Aldenor.Types
Imports Aldenor.Data
Imports Aldenor.Windows.Forms
Imports System.ComponentModel
Imports Microsoft.Office.Interop

''' <summary>
''' Base part properties dialog; derived forms plug in through the Overridable hooks, and a form is
''' only usable after Initialize has set Shape and DsGlobals.
''' </summary>
Public Class frmDsPartProperties
    Inherits System.Windows.Forms.Form

#Region " Windows Form Designer generated code "

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Add any constructor code after InitializeComponent call

    End Sub

    ' Constants
    Public Const NumberOfTermFields As Integer = 24

    ' Class-level variables
    Private mshpShape As DsShape
    Private mdsGlobals As DsGlobals
    Private mdbPartProps As PartPropsDb
    Private mdbUserPartProps As PartPropsDb
    ''' <summary>
    ''' Declared with upper bound NumberOfTermFields, so it holds 25 slots; every loop in this class
    ''' uses indexes 1 to 24 and leaves slot 0 empty.
    ''' </summary>
    Private mvarTermFields(NumberOfTermFields) As String
    ''' <summary>
    ''' Terminal amount text, loaded from the User.TermAmt cell or the database column TA.
    ''' </summary>
    Private mvarTermAmt As String = String.Empty
    ''' <summary>
    ''' Upper bound 6 gives slots 0 to 6; the D-field loops use 1 to 6 only.
    ''' </summary>
    Private mvarDFields(6) As String
    ''' <summary>
    ''' Number of terminal rows to consider; ShowHideTerminalTabRows treats rows above it as hidden,
    ''' so values are expected to stay within 0 to NumberOfTermFields.
    ''' </summary>
    Private mvarTerminalCount As Integer
    Private mvarMfgID As String = String.Empty
    Private mvarAccessoryClass As String = String.Empty
    ''' <summary>
    ''' A derived form can set this inside InitializeDerivedForm to make Initialize return before
    ''' any tab or control loading.
    ''' </summary>
    Private mvarCloseFormImmediately As Boolean
    ''' <summary>
    ''' When a derived form sets this before Initialize reaches the tab checks, the terminals tab is
    ''' kept regardless of the shape's DsTerminalTabShow cell.
    ''' </summary>
    Private mvarTerminalsTabShow As Boolean
    ''' <summary>
    ''' When true, the base class neither builds nor saves the terminal text boxes, leaving that tab
    ''' to the derived form.
    ''' </summary>
    Private mvarTerminalsTabOwnerDraw As Boolean

    Private swtxtQuanity As SwTextboxWrapper

#End Region


#Region " Public Methods and Properties "

    ''' <summary>
    ''' Chooses the form type by prefix of the shape's class name, so for example
    ''' Ds.Shape.Sensor.Pressure gets the sensor form and any unmatched name gets this base form;
    ''' the returned form still needs Initialize.
    ''' </summary>
    Public Shared Function CreatePartPropertiesForm(ByVal shp As DsShape) As frmDsPartProperties
        Dim strClassName As String

        strClassName = shp.GetShapeClassName()
        If strClassName.StartsWith("Ds.Shape.Actuator") Then
            Return New frmDsPartPropertiesActuator
        ElseIf strClassName.StartsWith("Ds.Shape.Sensor") Then
            Return New frmDsPartPropertiesSensor
        ElseIf strClassName.StartsWith("Ds.Shape.Controller") Then
            Return New frmDsPartPropertiesController
        Else
            Return New frmDsPartProperties
        End If
    End Function

    Public Property Shape() As DsShape
        Get
            Return mshpShape
        End Get
        Set(ByVal Value As DsShape)
            mshpShape = Value
        End Set
    End Property

    Public Property DsGlobals() As DsGlobals
        Get
            Return mdsGlobals
        End Get
        Set(ByVal Value As DsGlobals)
            mdsGlobals = Value
        End Set
    End Property


    ''' <summary>
    ''' Default indexed property over the terminal field array; callers use indexes 1 to
    ''' NumberOfTermFields.
    ''' </summary>
    Default Public Property TermField(ByVal intIx As Integer) As String
        Get
            Return mvarTermFields(intIx)
        End Get
        Set(ByVal Value As String)
            mvarTermFields(intIx) = Value
        End Set
    End Property

    Public Property TermAmt() As String
        Get
            Return mvarTermAmt
        End Get
        Set(ByVal Value As String)
            mvarTermAmt = Value
        End Set
    End Property

    Public Property DField(ByVal intIx As Integer) As String
        Get
            Return mvarDFields(intIx)
        End Get
        Set(ByVal Value As String)
            mvarDFields(intIx) = Value
        End Set
    End Property

    Public Overridable Property AccessoryClass() As String
        Get
            Return mvarAccessoryClass
        End Get
        Set(ByVal Value As String)
            mvarAccessoryClass = Value
        End Set
    End Property

    Public Property MfgID() As String
        Get
            Return mvarMfgID
        End Get
        Set(ByVal Value As String)
            mvarMfgID = Value
        End Set
    End Property


    Public Property TerminalsTabShow() As Boolean
        Get
            Return mvarTerminalsTabShow
        End Get
        Set(ByVal Value As Boolean)
            mvarTerminalsTabShow = Value
        End Set
    End Property

    Public Property TerminalsTabOwnerDraw() As Boolean
        Get
            Return mvarTerminalsTabOwnerDraw
        End Get
        Set(ByVal Value As Boolean)
            mvarTerminalsTabOwnerDraw = Value
        End Set
    End Property

    Public Property TerminalCount() As Integer
        Get
            Return mvarTerminalCount
        End Get
        Set(ByVal Value As Integer)
            mvarTerminalCount = Value
        End Set
    End Property

    Public Property CloseFormImmediately() As Boolean
        Get
            Return mvarCloseFormImmediately
        End Get
        Set(ByVal Value As Boolean)
            mvarCloseFormImmediately = Value
        End Set
    End Property


    ''' <summary>
    ''' Returns an empty string on success or a message from the derived initialization; a Nothing
    ''' shape returns empty without setting anything, so the caller must not rely on Shape
    ''' afterwards.
    ''' </summary>
    Public Function Initialize(ByVal shpShape As Visio.Shape, _
                               ByVal objDsGlobals As DsGlobals, _
                               ByVal boolUseDiagnosticValues As Boolean) As String

        Dim strMsg As String = String.Empty
        Dim dt As DataTable
        Dim dr As DataRow
        Dim strTerminalTabName As String

        If shpShape Is Nothing Then
            Return String.Empty
        End If

        Shape = New DsShape(shpShape)
        Me.DsGlobals = objDsGlobals
        ' Each accessory control gets the globals and a back reference to this form before any
        ' accessory data is loaded into it.
        Me.accAccessory1.DsGlobals = objDsGlobals
        Me.accAccessory2.DsGlobals = objDsGlobals
        Me.accAccessory3.DsGlobals = objDsGlobals
        Me.accAccessory4.DsGlobals = objDsGlobals

        Me.accAccessory1.PartPropertiesForm = Me
        Me.accAccessory2.PartPropertiesForm = Me
        Me.accAccessory3.PartPropertiesForm = Me
        Me.accAccessory4.PartPropertiesForm = Me

        swtxtQuanity = New SwTextboxWrapper(Me.txtQuantity, SwTextboxWrapper.SwTextboxValidationType.IntegerValue, -1)

        ' Initialize parts databases
        mdbPartProps = New PartPropsDb(objDsGlobals)
        ' The user database, not the application one, supplies the installing trade list filled
        ' below.
        mdbUserPartProps = New PartPropsDb(objDsGlobals.Application.UserDatabasePath)

        cbxSystem.Items.Clear()

        ' strMsg receives any error text from reading the system list; a Nothing table just leaves
        ' the system combo empty.
        dt = DsVisioDrawing.GetSystemList(shpShape.Document, strMsg)
        If Not dt Is Nothing Then
            For Each dr In dt.Rows
                ' Load combobox with valid project-specific systems for this drawing
                cbxSystem.Items.Add(SwDataRow.GetStringValue(dr, "strSystem", "", ""))
            Next
        End If

        ' Load combobox with list of valid installing trades for this company
        mdbUserPartProps.PopulateInstallingTrade(cbxTrade)

        ' Call the derived form's initialization function (if applicable)
        strMsg = InitializeDerivedForm()
        ' The derived hook runs before the tab decisions so it can set TerminalsTabShow,
        ' TerminalsTabOwnerDraw or CloseFormImmediately; a non-empty message, or an empty one with
        ' CloseFormImmediately set, ends initialization here.
        If strMsg = "" Then
            If (CloseFormImmediately = False) Then
                ' Do nothing
            Else
                Return strMsg
            End If
        Else
            Return strMsg
        End If


        ' Show or hide some tab pages based on the values of various shape user-defined cells
        If Shape.CellExists("Prop.DsPartFilterType") Then
            ' A filter type of 0 means no part find is possible, matching CreatePartFindForm,
            ' which returns Nothing for values of 0 or less.
            If (Shape.GetCellIntegerValue("Prop.DsPartFilterType") = 0) Then
                btnPartList.Visible = False
            End If
        End If

        If Shape.GetCellBooleanValue("Prop.DsHideAccessoriesTab") Then
            TabControl1.TabPages.Remove(tabAccessories)
        End If

        ' The tab is removed only when neither the form nor the shape asks for it; when the shape
        ' cell is true the property is set so later load and save steps treat the tab as present.
        If Not TerminalsTabShow Then
            If Shape.GetCellBooleanValue("Prop.DsTerminalTabShow") = False Then
                TabControl1.TabPages.Remove(tabTerminals)
            Else
                TerminalsTabShow = True
            End If
        End If


        ' Update controls on form with values from shape
        LoadPartPropertiesFromShape(boolUseDiagnosticValues)


        ' The order matters: the text boxes must exist before they are loaded, and
        ' LoadTerminalTabControlsFromShape reads TerminalCount, which ShowHideTerminalTabRows then
        ' uses.
        If (TerminalsTabShow) AndAlso (Not TerminalsTabOwnerDraw) Then
            CreateTerminalEditFields()
            LoadTerminalTabControlsFromShape()
            ShowHideTerminalTabRows()

            strTerminalTabName = Shape.GetCellStringValue("Prop.DsTerminalTabName")
            If strTerminalTabName <> String.Empty Then
                tabTerminals.Text = strTerminalTabName
            End If
        End If

        ' Select 1st tab to display
        TabControl1.SelectedTab = TabControl1.TabPages(0)

        Return strMsg
    End Function


    ''' <summary>
    ''' If the derived OnOkButtonClick returns False the dialog stays open and nothing is written to
    ''' the shape.
    ''' </summary>
    Private Sub btnOK_Click(ByVal sender As System.Object, _
                            ByVal e As System.EventArgs) Handles btnOK.Click

        ' Call derived class's routine for any last-minute tasks here
        ' prior to closing this form
        If OnOkButtonClick() = False Then
            Return
        End If

        ' Save controls from form to shape
        SavePartPropertiesToShape()


        System.GC.Collect()
        ' Setting DialogResult after the save means a caller seeing OK can rely on the shape
        ' already holding the edited values.
        Me.DialogResult = DialogResult.OK
        Me.Close()
    End Sub

    Private Sub btnCancel_Click(ByVal sender As System.Object, _
                                ByVal e As System.EventArgs) Handles btnCancel.Click

        ' No shape cells are written on Cancel; edits stay only in the controls.
        Me.DialogResult = DialogResult.Cancel

        Me.Close()

    End Sub


    ' Data Loading Routines

    Public Sub LoadPartPropertiesFromShape(ByVal boolUseDiagnosticValues As Boolean)
        ' Works on the wrapped shape set by Initialize; the order is base controls, accessories,
        ' derived hook, then control enabling.
        Dim shp As DsShape

        shp = Shape

        ' Load controls on main form with values from shape parameter data
        txtBomTag.Text = shp.GetCellStringValue("Prop.P11")
        txtPartNumber.Text = shp.GetCellStringValue("Prop.P12")
        txtQuantity.Text = SwDouble.Format(shp.GetCellDoubleValue("Prop.P13"), "#", False)
        txtDescription.Text = shp.GetCellStringValue("Prop.P10")
        txtManufacturer.Text = shp.GetCellStringValue("Prop.P46")
        txtVendor.Text = shp.GetCellStringValue("Prop.P36")
        txtNote.Text = shp.GetCellStringValue("Prop.P35")
        txtRange.Text = shp.GetCellStringValue("Prop.P37")
        txtPdf.Text = shp.GetCellStringValue("User.PDF")
        chkNotTypical.Checked = shp.GetCellBooleanValue("User.Unique")
        MfgID = shp.GetCellStringValue("User.MfgID")
        AccessoryClass = shp.GetCellStringValue("User.AccessoryClass")
        cbxSystem.Text = shp.GetCellStringValue("Prop.P14")
        cbxTrade.Text = shp.GetCellStringValue("Prop.P20")
        chkShowOnBom.Checked = shp.GetCellBooleanValue("User.U55")

        ' The U51, U52, U54 and U60 cells hold hide flags while the checkboxes mean show, so each
        ' value is inverted; for example U51 true leaves chkShowPartNumber unchecked and later
        ' disables txtPartNumber.
        chkShowPartNumber.Checked = Not shp.GetCellBooleanValue("User.U51")
        chkShowDescription.Checked = Not shp.GetCellBooleanValue("User.U52")
        chkShowRange.Checked = Not shp.GetCellBooleanValue("User.U54")
        chkShowNote.Checked = Not shp.GetCellBooleanValue("User.U60")

        ' Populate accessory fields on tabAccessories
        Dim i As Integer
        Dim acc As uctDsPartPropertiesAccessory
        For i = 1 To 4
            ' Accessory controls are found by name on tabAccessories, accAccessory1 to
            ' accAccessory4; any slot whose control is not found is skipped without error.
            acc = Aldenor.Windows.Forms.SwForm.FindControlByName(tabAccessories, "accAccessory" & i, False)
            If Not acc Is Nothing Then
                acc.txtDescription.Text = shp.GetCellStringValue(DsCellNames.Accessory.Description(i))
                acc.txtPartNumber.Text = shp.GetCellStringValue(DsCellNames.Accessory.PartNumber(i))
                acc.txtManufacturer.Text = shp.GetCellStringValue(DsCellNames.Accessory.Mfg(i))
                acc.txtVendor.Text = shp.GetCellStringValue(DsCellNames.Accessory.Vendor(i))
                acc.txtQuantity.Text = SwDouble.Format(shp.GetCellDoubleValue(DsCellNames.Accessory.Quantity(i)), "#", False)
                acc.chkShowOnBom.Checked = shp.GetCellBooleanValue(DsCellNames.Accessory.ShowOnBom(i))
            End If
        Next i

        ' Call derived class's routine for any loading specific to that class here.
        ' Any controls placed on the derived part properties form which have values that need to be 'loaded' 
        ' from the shape object need to be done in that functon override.
        LoadCustomPartPropertiesFromShape(shp, boolUseDiagnosticValues)

        ' Brings the enabled state of the text boxes in line with the freshly loaded show
        ' checkboxes.
        EnableDisableControls()
    End Sub

    ' New function in 3.4.x
    ' moved these properties from uctDsPartPropertiesActuator component to frmDsPartProperties class
    Public Sub LoadTermFieldsFromShape()
        ' Copies terminal cells 1 to NumberOfTermFields and User.TermAmt into the in-memory
        ' TermField and TermAmt values, not into the terminal tab text boxes.
        Dim shp As DsShape
        Dim i As Integer

        shp = Shape

        ' Get terminal fields
        For i = 1 To NumberOfTermFields
            TermField(i) = shp.GetCellStringValue(DsCellNames.Part.TermField(i))
        Next i
        TermAmt = shp.GetCellStringValue("User.TermAmt")
    End Sub

    Public Sub LoadDFieldsFromShape()
        ' Copies the six D-field cells into the DField slots 1 to 6.
        Dim shp As DsShape
        Dim i As Integer

        shp = Shape

        For i = 1 To 6
            DField(i) = shp.GetCellStringValue(DsCellNames.Part.DField(i))
        Next i
    End Sub

    ' Data Saving Routines

    Public Sub SavePartPropertiesToShape()
        ' Mirrors LoadPartPropertiesFromShape cell for cell, inverting the show checkboxes back
        ' into hide flags.
        Dim shp As DsShape

        shp = Shape

        ' Save controls on main form to shape parameter data
        shp.SetCellStringValue("Prop.P11", txtBomTag.Text)
        shp.SetCellStringValue("Prop.P12", txtPartNumber.Text)
        ' The quantity text is parsed with 0 passed as the second argument of SwDouble.Parse
        ' before being stored as a double cell.
        shp.SetCellDoubleValue("Prop.P13", SwDouble.Parse(txtQuantity.Text, 0D))
        shp.SetCellStringValue("Prop.P10", txtDescription.Text)
        shp.SetCellStringValue("Prop.P46", txtManufacturer.Text)
        shp.SetCellStringValue("Prop.P36", txtVendor.Text)
        shp.SetCellStringValue("Prop.P35", txtNote.Text)
        shp.SetCellStringValue("Prop.P37", txtRange.Text)
        shp.SetCellStringValue("User.PDF", txtPdf.Text)
        shp.SetCellBooleanValue("User.Unique", chkNotTypical.Checked)
        shp.SetCellStringValue("User.MfgID", MfgID)
        shp.SetCellStringValue("User.AccessoryClass", AccessoryClass)
        shp.SetCellStringValue("Prop.P14", cbxSystem.Text)
        shp.SetCellStringValue("Prop.P20", cbxTrade.Text)
        shp.SetCellBooleanValue("User.U55", chkShowOnBom.Checked)

        shp.SetCellBooleanValue("User.U51", Not chkShowPartNumber.Checked)
        shp.SetCellBooleanValue("User.U52", Not chkShowDescription.Checked)
        shp.SetCellBooleanValue("User.U54", Not chkShowRange.Checked)
        shp.SetCellBooleanValue("User.U60", Not chkShowNote.Checked)

        ' Save accessory fields on tabAccessories
        Dim j As Integer
        Dim acc As uctDsPartPropertiesAccessory
        For j = 1 To 4
            ' Find accessory controls by name "accAccessory"
            acc = Aldenor.Windows.Forms.SwForm.FindControlByName(tabAccessories, "accAccessory" & j, False)
            If Not acc Is Nothing Then
                shp.SetCellStringValue(DsCellNames.Accessory.Description(j), acc.txtDescription.Text)
                shp.SetCellStringValue(DsCellNames.Accessory.PartNumber(j), acc.txtPartNumber.Text)
                shp.SetCellStringValue(DsCellNames.Accessory.Mfg(j), acc.txtManufacturer.Text)
                shp.SetCellStringValue(DsCellNames.Accessory.Vendor(j), acc.txtVendor.Text)
                shp.SetCellDoubleValue(DsCellNames.Accessory.Quantity(j), SwDouble.Parse(acc.txtQuantity.Text, 0D))
                shp.SetCellBooleanValue(DsCellNames.Accessory.ShowOnBom(j), acc.chkShowOnBom.Checked)
            End If
        Next

        ' Call derived class's routine for any saving specific to that class here.
        ' Any controls placed on the derived part properties form which have values that need to be 'written' to 
        ' the shape object need to be done in that function override.
        SaveCustomPartPropertiesToShape(shp)

        ' New in V3
        If (TerminalsTabShow) AndAlso (Not TerminalsTabOwnerDraw) Then
            SaveTerminalTabControlsToShape()
        End If

        EnableDisableControls()
    End Sub

    ' New function in 3.4.x
    ' moved these properties from uctDsPartPropertiesActuator component to frmDsPartProperties class
    Public Sub SaveTermFieldsToShape()
        ' Writes the in-memory TermField values and TermAmt back to their cells; it does not read
        ' the terminal tab text boxes.
        Dim shp As DsShape
        Dim i As Integer

        shp = Shape

        ' Save terminal fields
        For i = 1 To NumberOfTermFields
            shp.SetCellStringValue(DsCellNames.Part.TermField(i), TermField(i))
        Next i
        shp.SetCellStringValue("User.TermAmt", TermAmt)
    End Sub

    Public Sub SaveDFieldsToShape()
        ' Writes DField slots 1 to 6 to their matching cells.
        Dim shp As DsShape
        Dim i As Integer

        shp = Shape

        For i = 1 To 6
            shp.SetCellStringValue(DsCellNames.Part.DField(i), DField(i))
        Next i
    End Sub

    Private Sub EnableDisableControls()
        OnShowOnDrawingShapeCheckboxChange()
    End Sub

    ''' <summary>
    ''' Each show checkbox enables its paired text box; unchecking Show Part Number, for example,
    ''' greys out txtPartNumber without clearing it.
    ''' </summary>
    Private Sub OnShowOnDrawingShapeCheckboxChange()
        txtPartNumber.Enabled = chkShowPartNumber.Checked
        txtDescription.Enabled = chkShowDescription.Checked
        txtRange.Enabled = chkShowRange.Checked
        txtNote.Enabled = chkShowNote.Checked
    End Sub

    Private Sub chkShowPartNumber_CheckedChanged(ByVal sender As Object, ByVal e As EventArgs) Handles chkShowPartNumber.CheckedChanged
        OnShowOnDrawingShapeCheckboxChange()
    End Sub

    Private Sub chkShowDescription_CheckedChanged(ByVal sender As Object, ByVal e As EventArgs) Handles chkShowDescription.CheckedChanged
        OnShowOnDrawingShapeCheckboxChange()
    End Sub

    Private Sub chkShowRange_CheckedChanged(ByVal sender As Object, ByVal e As EventArgs) Handles chkShowRange.CheckedChanged
        OnShowOnDrawingShapeCheckboxChange()
    End Sub

    Private Sub chkShowNote_CheckedChanged(ByVal sender As Object, ByVal e As EventArgs) Handles chkShowNote.CheckedChanged
        OnShowOnDrawingShapeCheckboxChange()
    End Sub

    Private Sub txtPdf_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtPdf.TextChanged
        ' The view button is usable only while a PDF name is entered.
        btnViewPdf.Enabled = (txtPdf.Text <> String.Empty)
    End Sub

    Private Sub btnViewPdf_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnViewPdf.Click
        Dim strPdfFile As String
        Dim strFileSpec As String
        Dim pdf As PdfView
        Dim strError As String

        ' The PDF name is resolved through PdfView; an empty result means it could not be found,
        ' and a non-empty result from ShowPdfFile is an error text.
        pdf = New PdfView(Me.DsGlobals)

        strFileSpec = txtPdf.Text
        strPdfFile = pdf.FindPdfFile(strFileSpec)
        If strPdfFile = "" Then
            MessageBox.Show("Unable to locate PDF File '" & strFileSpec & "'", _
                "Designer Suite 2005", MessageBoxButtons.OK, _
                MessageBoxIcon.Exclamation)
        Else
            strError = SwFile.ShowPdfFile(strPdfFile)
            If strError <> "" Then
                MessageBox.Show("Unable to show PDF File '" & _
                    strPdfFile & "': " & strError, "Designer Suite 2005", _
                    MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Sets only the text; no database lookup is made here.
    ''' </summary>
    Public Sub SetPartNumber(ByVal strPartNumber As String)
        txtPartNumber.Text = strPartNumber
    End Sub

    ''' <summary>
    ''' Opens the part find dialog for this shape and, on OK with a row selected, fills the part
    ''' number and the remaining fields from that row's MfgPartNumber and MfgId.
    ''' </summary>
    Private Sub btnPartList_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnPartList.Click
        Dim frmPartFind As frmDsPartFind
        Dim strMsg As String
        Dim dr As DataRow


        ' Set mouse cursor to "Working"...
        Me.Cursor = Cursors.WaitCursor

        ' Find the selected part
        frmPartFind = CreatePartFindForm(Shape.GetShapeClassName)
        ' With no find form available the button is hidden so the user is not offered it again.
        If frmPartFind Is Nothing Then
            strMsg = "There are no parts available for this shape.  Its class is unknown."
            btnPartList.Visible = False
        Else
            strMsg = frmPartFind.Initialize(Me.DsGlobals)
            ' A non-empty message from Initialize skips the dialog and is shown below after the
            ' cursor is restored.
            If strMsg <> "" Then
            Else
                Me.Cursor = Cursors.Default

                If frmPartFind.ShowDialog() = DialogResult.OK Then
                    dr = frmPartFind.SelectedDataRow
                    If Not dr Is Nothing Then
                        txtPartNumber.Text = SwDataRow.GetStringValue(dr, "MfgPartNumber", "", "")
                        PopulateFieldsFromDatabasePart(txtPartNumber.Text, _
                            SwDataRow.GetStringValue(dr, "MfgId", "", ""), "")
                    End If
                End If
                frmPartFind.Dispose()
            End If
        End If

        ' Restore mouse cursor to Default shape...
        Me.Cursor = Cursors.Default

        ' One message box serves both failure paths, so the user sees it only after the wait
        ' cursor is gone.
        If strMsg <> "" Then
            MessageBox.Show(strMsg, "Designer Suite 2005", _
                MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
        End If

    End Sub

    ''' <summary>
    ''' Every validation of the part number text, including leaving the box unchanged, repeats the
    ''' database lookup with no manufacturer or database filter.
    ''' </summary>
    Private Sub txtPartNumber_Validating(ByVal sender As Object, _
                                         ByVal e As System.ComponentModel.CancelEventArgs) Handles txtPartNumber.Validating
        PopulateFieldsFromDatabasePart(txtPartNumber.Text, "", "")
    End Sub

    ''' <summary>
    ''' Looks the part up by number, optionally narrowed by manufacturer and database; a hit
    ''' overwrites the text fields, MfgID and AccessoryClass, while a miss clears them but keeps the
    ''' typed part number.
    ''' </summary>
    Public Sub PopulateFieldsFromDatabasePart(ByVal strMfgPartNumber As String, _
                                              Optional ByVal strMfgId As String = "", _
                                              Optional ByVal strDatabaseName As String = "")
        Dim part As PartsDbPart

        ' Make sure parts database is accessible
        part = DsGlobals.Application.PartsDb.LoadPart(strMfgPartNumber, strMfgId, strDatabaseName)
        If Not part Is Nothing Then
            ' Part found in Parts database
            txtPartNumber.Text = part.MfgPartNumber
            txtDescription.Text = part.DescriptionShort
            txtVendor.Text = part.VendorName
            txtManufacturer.Text = part.MfgName
            txtPdf.Text = part.PDF
            MfgID = part.MfgID
            AccessoryClass = part.AccessoryClass

            ' New in V3 - derived form may perform other customized part population based on items found in database
            '   in respective derived part properties forms...
            PopulateCustomFieldsFromDatabasePart(part)
            ' Runs after the derived hook so terminal text and count from the database are applied
            ' last.
            PopulateTerminalTabControlsFromDatabasePart(part)
        Else
            txtDescription.Text = ""
            txtVendor.Text = ""
            txtManufacturer.Text = ""
            txtPdf.Text = ""
            MfgID = String.Empty
            AccessoryClass = String.Empty
        End If
    End Sub

    ''' <summary>
    ''' Fills TermField 1 to 24 from the columns T1 to T24 of the part's row and TermAmt from column
    ''' TA; a Nothing part leaves the values unchanged.
    ''' </summary>
    Public Sub PopulateTermFieldsFromDatabasePart(ByVal part As PartsDbPart)
        Dim intIx As Integer

        If part Is Nothing Then
            Return
        End If

        For intIx = 1 To NumberOfTermFields
            TermField(intIx) = SwDataRow.GetStringValue(part.DataRow, "T" & intIx)
        Next intIx
        TermAmt = SwDataRow.GetStringValue(part.DataRow, "TA")
    End Sub

    ''' <summary>
    ''' Fills DField 1 to 6 from the columns D1 to D6; a Nothing part changes nothing.
    ''' </summary>
    Public Sub PopulateDFieldsFromDatabasePart(ByVal part As PartsDbPart)
        Dim intIx As Integer

        If part Is Nothing Then
            Return
        End If

        For intIx = 1 To 6
            DField(intIx) = SwDataRow.GetStringValue(part.DataRow, "D" & intIx)
        Next intIx
    End Sub

    ''' <summary>
    ''' Hook for derived forms; a non-empty return makes Initialize stop and pass that text to its
    ''' caller.
    ''' </summary>
    Public Overridable Function InitializeDerivedForm() As String
        Return String.Empty
    End Function

    Public Overridable Function LoadCustomPartPropertiesFromShape(ByVal shp As DsShape, _
                                                                  Optional ByVal boolUseDiagnosticValues As Boolean = False) As String
        Return String.Empty
    End Function

    Public Overridable Function SaveCustomPartPropertiesToShape(ByVal shp As DsShape) As String
        Return String.Empty
    End Function

    ''' <summary>
    ''' Builds a filtered part find form from the shape's DsPartFilter cells; a filter type of 0 or
    ''' less returns Nothing, which btnPartList_Click reports as an unknown class.
    ''' </summary>
    Public Overridable Function CreatePartFindForm(ByVal strShapeClassName As String) As frmDsPartFind
        Dim intPartFilterTypeCode As Integer
        Dim strFilterTypeCodeDatabase As String
        Dim strFilterTypeCodeMfgId As String
        Dim strFilterTypeCodePartNumber As String
        Dim strFilterTypeCodePartFilterCode As String
        Dim strFilterTypeCodeSoccBitmap As String
        Dim strFilterTypeCodeSqlFragment As String
        Dim frmPartFind As frmDsPartFindSmartClone

        ' Create new intance of part find form, showing parts filtered for this component
        ' Note this code is specific to one project!!!
        intPartFilterTypeCode = Shape.GetCellIntegerValue("Prop.DsPartFilterType")
        If intPartFilterTypeCode <= 0 Then
            ' Internal error; hidden value not set
            Return Nothing
        Else
            strFilterTypeCodeDatabase = Shape.GetCellStringValue("Prop.DsPartFilterDatabaseName")
            strFilterTypeCodeMfgId = Shape.GetCellStringValue("Prop.DsPartFilterMfgId")
            strFilterTypeCodePartNumber = Shape.GetCellStringValue("Prop.DsPartFilterMfgPartNumber")
            strFilterTypeCodePartFilterCode = Shape.GetCellStringValue("Prop.DsPartFilterPartFilterCode")
            strFilterTypeCodeSoccBitmap = Shape.GetCellStringValue("Prop.DsPartFilterSoccBitmap")
            strFilterTypeCodeSqlFragment = Shape.GetCellStringValue("Prop.DsPartFilterQuery")

            frmPartFind = New frmDsPartFindSmartClone
            frmPartFind.SetPartFilterParameters(intPartFilterTypeCode, strFilterTypeCodeDatabase, _
                strFilterTypeCodeMfgId, strFilterTypeCodePartNumber, _
                strFilterTypeCodePartFilterCode, strFilterTypeCodeSoccBitmap, _
                strFilterTypeCodeSqlFragment)
            ' The returned form is already initialized with the globals and filter parameters set.
            frmPartFind.Initialize(Me.DsGlobals)

            Return frmPartFind
        End If
    End Function

    Public Overridable Sub PopulateCustomFieldsFromDatabasePart(ByVal part As PartsDbPart)
        ' Used to populate customized fields from database part
        '   usually only called from PopulateFieldsFromDatabasePart
        ' When coding this routine, it is important to have the call to this routine made
        '   at the end of the above function...!!!

        ' Descendant classes should override this routine.

    End Sub

    ''' <summary>
    ''' Hook run before saving on OK; returning False cancels both the save and the close.
    ''' </summary>
    Public Overridable Function OnOkButtonClick() As Boolean
        Return True
    End Function

#End Region

    ''' <summary>
    ''' Builds 12 rows of two label and text box pairs, 24 in all; the index is i times 2 plus n
    ''' plus 1, so odd terminals sit in the left column and even ones in the right.
    ''' </summary>
    Private Sub CreateTerminalEditFields()
        Dim shp As DsShape
        Dim i As Integer
        Dim n As Integer
        Dim lbl As Label
        Dim txt As TextBox

        shp = Shape
        n = 0

        For i = 0 To 11
            For n = 0 To 1
                Dim terminalIndex As Integer = i * 2 + n + 1
                ' NumberOfTermFields, 24, is used here as the top margin in pixels; for i equal to
                ' 3 and n equal to 1 the terminal is 8, the label sits at x 254, y 108, and its
                ' text box at x 358.
                Dim yPos As Integer = i * 28 + NumberOfTermFields

                lbl = New Label
                lbl.Location = New System.Drawing.Point(n * 250 + 4, yPos)
                lbl.Size = New System.Drawing.Size(100, 20)
                lbl.Text = shp.GetCellStringValue(DsCellNames.Admin.TerminalsTab.TerminalLabel(terminalIndex))
                lbl.TextAlign = System.Drawing.ContentAlignment.MiddleRight
                tabTerminals.Controls.Add(lbl)
                ' The label and text box arrays are filled at the same index so later loops can
                ' treat each pair as one row.
                mlblTerminalLabel(terminalIndex) = lbl

                txt = New TextBox
                txt.Location = New System.Drawing.Point((n * 250) + 4 + 104, ((i * 28) + NumberOfTermFields))
                txt.Size = New System.Drawing.Size(116, 20)
                txt.Text = shp.GetCellStringValue(DsCellNames.Part.TermField(terminalIndex))
                tabTerminals.Controls.Add(txt)
                mtxtTerminalValue(terminalIndex) = txt
            Next

        Next
    End Sub

    ''' <summary>
    ''' Both arrays are indexed 1 to NumberOfTermFields and stay Nothing until
    ''' CreateTerminalEditFields runs.
    ''' </summary>
    Private mlblTerminalLabel(NumberOfTermFields) As Label
    Private mtxtTerminalValue(NumberOfTermFields) As TextBox

    Private Sub ShowHideTerminalTabRows()
        Dim i As Integer
        Dim shp As DsShape
        Dim terminalTabShow As Boolean

        ' Returns when the terminal controls were never built, such as when the tab is hidden or
        ' owner drawn.
        If mlblTerminalLabel(1) Is Nothing Then
            Exit Sub
        End If

        shp = Shape

        ' Rows up to TerminalCount follow each terminal's show cell; every later row is hidden, so
        ' with TerminalCount 6 rows 7 to 24 are always hidden.
        For i = 1 To TerminalCount
            terminalTabShow = shp.GetCellBooleanValue(DsCellNames.Admin.TerminalsTab.TerminalShow(i))

            mlblTerminalLabel(i).Visible = terminalTabShow
            mtxtTerminalValue(i).Visible = terminalTabShow
        Next

        For i = TerminalCount + 1 To NumberOfTermFields
            mlblTerminalLabel(i).Visible = False
            mtxtTerminalValue(i).Visible = False
        Next
    End Sub

    ''' <summary>
    ''' Reloads the terminal text from the shape and reads the terminal count that the row
    ''' visibility step depends on.
    ''' </summary>
    Private Sub LoadTerminalTabControlsFromShape()
        Dim shp As DsShape
        Dim i As Integer

        shp = Shape

        For i = 1 To NumberOfTermFields
            mtxtTerminalValue(i).Text = shp.GetCellStringValue(DsCellNames.Part.TermField(i))
        Next

        TerminalCount = shp.GetCellIntegerValue("Prop.DsTerminalCount")
    End Sub

    ''' <summary>
    ''' Writes the text boxes and the current TerminalCount back, so a count taken from the database
    ''' is persisted on OK.
    ''' </summary>
    Private Sub SaveTerminalTabControlsToShape()
        Dim shp As DsShape
        Dim i As Integer

        shp = Shape

        For i = 1 To NumberOfTermFields
            shp.SetCellStringValue(DsCellNames.Part.TermField(i), mtxtTerminalValue(i).Text)
        Next

        shp.SetCellIntegerValue("Prop.DsTerminalCount", TerminalCount)
    End Sub

    ''' <summary>
    ''' Applies database terminal values only where the shape allows it; text needs the
    ''' DsTerminalLoadTextFromDb flag and built text boxes, and the count needs
    ''' DsTerminalLoadCountFromDb.
    ''' </summary>
    Public Sub PopulateTerminalTabControlsFromDatabasePart(ByVal part As PartsDbPart)
        Dim intIx As Integer
        Dim strTermCount As String
        Dim intTermCount As Integer

        If part Is Nothing Then
            Exit Sub
        End If

        ' Make sure we should be populating these fields from the database
        If Shape.GetCellBooleanValue("Prop.DsTerminalLoadTextFromDb") = True AndAlso Not mtxtTerminalValue(1) Is Nothing Then
            For intIx = 1 To NumberOfTermFields
                mtxtTerminalValue(intIx).Text = SwDataRow.GetStringValue(part.DataRow, "T" & intIx, "", "")
            Next
        End If

        ' Make sure we should be populating this field from the database
        If Shape.GetCellBooleanValue("Prop.DsTerminalLoadCountFromDb") = True Then
            strTermCount = SwDataRow.GetStringValue(part.DataRow, "TA", "", "")
            ' The TA column must be numeric and within 1 to NumberOfTermFields; for example 8
            ' becomes the new count, while 30, 0 or text leave TerminalCount unchanged.
            If IsNumeric(strTermCount) Then
                intTermCount = CInt(strTermCount)
                If (intTermCount > 0) AndAlso (intTermCount <= NumberOfTermFields) Then
                    TerminalCount = intTermCount
                    ' Rows are redrawn only when the base class owns the terminal controls.
                    If (TerminalsTabShow) AndAlso (Not TerminalsTabOwnerDraw) Then
                        ShowHideTerminalTabRows()
                    End If
                End If
            End If
        End If
    End Sub

End Class
