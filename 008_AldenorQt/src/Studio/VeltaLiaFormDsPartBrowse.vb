''' <summary>
''' Browses the parts of the local parts cache by manufacturer: the manufacturers come from the same
''' query the part finders use for the kind of part browsed, the parts from the kind's sub table. The
''' part's image is shown when ShowImages is set; Select is hidden when BrowsePartsOnly is set.
''' </summary>
Public Class VeltaLiaFormDsPartBrowse
    Inherits VeltaLiaFormStudioTool

    ''' <summary>
    ''' Always the first list entry, so list index i above 0 maps to manufacturer row i - 1.
    ''' </summary>
    Private Const ALL_MANUFACTURERS As String = "(All Manufacturers)"
    ''' <summary>
    ''' Tried in this order; the first file found for a part is the one shown.
    ''' </summary>
    Private Shared ReadOnly IMAGE_EXTENSIONS() As String = {".jpg", ".png", ".bmp", ".gif"}

    Protected WithEvents lstManufacturers As New ListBox
    Protected WithEvents dgvParts As New DataGridView
    Protected WithEvents picPart As New PictureBox
    Protected WithEvents btnSelect As New Button
    Protected mvarConnection As Aldenor.Data.SwDbConnection
    Private mvarManufacturers As DataTable
    Private mvarBrowsePartsOnly As Boolean
    Public Property Context As VeltaLiaDsContext
    Public Property ShowImages As Boolean
    Public Property ImagePath As String = String.Empty

    Public Sub New()
        lstManufacturers.SetBounds(12, 12, 160, 385)
        lstManufacturers.Anchor = AnchorStyles.Top Or AnchorStyles.Bottom Or AnchorStyles.Left
        dgvParts.ReadOnly = True
        dgvParts.AllowUserToAddRows = False
        dgvParts.SelectionMode = DataGridViewSelectionMode.FullRowSelect
        dgvParts.MultiSelect = False
        dgvParts.SetBounds(180, 12, 432, 385)
        dgvParts.Anchor = AnchorStyles.Top Or AnchorStyles.Bottom Or AnchorStyles.Left Or AnchorStyles.Right
        picPart.SetBounds(480, 12, 132, 132)
        picPart.Anchor = AnchorStyles.Top Or AnchorStyles.Right
        picPart.SizeMode = PictureBoxSizeMode.Zoom
        picPart.Visible = False
        btnSelect.Text = "Select"
        btnSelect.DialogResult = DialogResult.OK
        btnSelect.Anchor = AnchorStyles.Bottom Or AnchorStyles.Right
        btnSelect.SetBounds(459, 410, 75, 23)
        Me.Controls.AddRange(New Control() {lstManufacturers, dgvParts, picPart, btnSelect})
    End Sub

    ''' <summary>
    ''' Setting it to True hides the Select button, which otherwise closes the form with
    ''' DialogResult.OK.
    ''' </summary>
    Public Property BrowsePartsOnly As Boolean
        Get
            Return mvarBrowsePartsOnly
        End Get
        Set(value As Boolean)
            mvarBrowsePartsOnly = value
            btnSelect.Visible = Not value
        End Set
    End Property

    Public ReadOnly Property Manufacturers As DataTable
        Get
            Return mvarManufacturers
        End Get
    End Property

    Public ReadOnly Property Parts As DataTable
        Get
            ' Nothing until LoadParts has bound a table to the grid.
            Return TryCast(dgvParts.DataSource, DataTable)
        End Get
    End Property

    ''' <summary>The part chosen in the list (Nothing when none).</summary>
    Public ReadOnly Property SelectedPart As DataRow
        Get
            If dgvParts.CurrentRow Is Nothing Then Return Nothing
            ' The grid is bound to a DataTable, so each row's bound item is a DataRowView over the
            ' table's row.
            Return CType(dgvParts.CurrentRow.DataBoundItem, DataRowView).Row
        End Get
    End Property

    ''' <summary>The sub table of the kind of part browsed (several split by ","); empty for all parts.</summary>
    Protected Overridable Function GetSubTableName() As String
        Return String.Empty
    End Function

    ''' <summary>The manufacturers listed (MfgID, CompanyName): those with a part of the kind browsed.</summary>
    Public Overridable Function GetManufacturerListboxQuery() As String
        ' Grouping gives one row per maker and company name, sorted by name; Initialize relies on
        ' the MfgID and CompanyName columns.
        Return "SELECT Parts.MfgID, Companies.CompanyName FROM Parts INNER JOIN Companies ON Parts.MfgID = Companies.PartDbCompanyCode GROUP BY Parts.MfgID, Companies.CompanyName ORDER BY Companies.CompanyName"
    End Function

    Public Overloads Function Initialize(ctx As VeltaLiaDsContext) As String
        Dim strError As String = String.Empty
        Context = ctx
        ' Parts always come from the local parts cache connection, whatever the context.
        mvarConnection = Pz.VeltaLiaPz.PzConnection(Pz.PzLocale.Local)
        mvarManufacturers = mvarConnection.ExecuteDataTable(GetManufacturerListboxQuery(), "Manufacturers", strError)
        ' A failed query returns its error before the list is touched.
        If mvarManufacturers Is Nothing Then Return strError
        lstManufacturers.Items.Clear()
        lstManufacturers.Items.Add(ALL_MANUFACTURERS)
        For Each dr As DataRow In mvarManufacturers.Rows
            lstManufacturers.Items.Add(dr("CompanyName").ToString)
        Next
        ' Selecting the first entry raises SelectedIndexChanged, which already loads the parts now
        ' that mvarConnection is set; the call below loads again and returns its error to the
        ' caller instead of showing it.
        lstManufacturers.SelectedIndex = 0
        Return LoadParts()
    End Function

    ''' <summary>The parts of the kind browsed, of the chosen manufacturer (all when none is chosen).</summary>
    Public Function LoadParts() As String
        Dim strError As String = String.Empty
        Dim strMfgID As String = String.Empty
        ' Example: with the list at index 3, the MfgID of manufacturer row 2 filters the parts;
        ' index 0 applies no maker filter.
        If lstManufacturers.SelectedIndex > 0 Then strMfgID = mvarManufacturers.Rows(lstManufacturers.SelectedIndex - 1)("MfgID").ToString
        Dim strSubTable As String = GetSubTableName()
        Dim strSql As String = "SELECT qryParts.* FROM qryParts"
        ' Each sub table named adds an EXISTS test on MfgID and MfgPartNumber, joined by OR; for
        ' the valve form this keeps parts found in Parts_ValveBodies or Parts_ValveAssemblies.
        If strSubTable <> String.Empty Then strSql &= " WHERE (" & String.Join(" OR ", strSubTable.Split(","c).Select(Function(t) "EXISTS (SELECT * FROM [" & t & "] s WHERE s.MfgID = qryParts.MfgID AND s.MfgPartNumber = qryParts.MfgPartNumber)")) & ")"
        ' The maker filter joins with AND after the sub table test, or starts the WHERE clause
        ' when there is none; its value fills the ? placeholder as a parameter.
        If strMfgID <> String.Empty Then strSql &= If(strSubTable <> String.Empty, " AND", " WHERE") & " qryParts.MfgID = ?"
        strSql &= " ORDER BY qryParts.MfgPartNumber"
        Dim dt As DataTable = If(strMfgID <> String.Empty, VeltaLiaStudioSql.ExecuteDataTable(mvarConnection, strSql, strError, strMfgID), VeltaLiaStudioSql.ExecuteDataTable(mvarConnection, strSql, strError))
        ' On failure the grid keeps its previous rows and only the error is returned.
        If dt IsNot Nothing Then dgvParts.DataSource = dt
        Return strError
    End Function

    ''' <summary>The image of the part in ImagePath, named after its part number; empty when there is none.</summary>
    Public Function PartImageFile(dr As DataRow) As String
        If dr Is Nothing OrElse ImagePath = String.Empty Then Return String.Empty
        For Each strExtension As String In IMAGE_EXTENSIONS
            ' For part number V100 this tries V100.jpg, V100.png, V100.bmp, then V100.gif inside
            ' ImagePath.
            Dim strFile As String = Aldenor.IO.SwFile.FileSpecWithTrailingSlash(ImagePath, True) & dr("MfgPartNumber").ToString & strExtension
            If Aldenor.IO.SwFile.FileExists(strFile) Then Return strFile
        Next
        Return String.Empty
    End Function

    Private Sub lstManufacturers_SelectedIndexChanged(sender As Object, e As EventArgs) Handles lstManufacturers.SelectedIndexChanged
        ' Skips loading until Initialize has opened the connection.
        If mvarConnection IsNot Nothing Then Aldenor.Qt.UI.Application.VeltaLiaMessageBox.ShowError(LoadParts())
    End Sub

    Private Sub dgvParts_SelectionChanged(sender As Object, e As EventArgs) Handles dgvParts.SelectionChanged
        ' Runs on each grid selection change: the old image is disposed and cleared first, so only
        ' the current part's picture shows.
        picPart.Visible = ShowImages
        If picPart.Image IsNot Nothing Then picPart.Image.Dispose()
        picPart.Image = Nothing
        If Not ShowImages Then Exit Sub
        Dim strFile As String = PartImageFile(SelectedPart)
        If strFile = String.Empty Then Exit Sub
        Try
            ' The image is copied into a new Bitmap and the file image disposed, so the file is
            ' not held open while shown; a file that fails to load leaves the box empty.
            Using img As Image = Image.FromFile(strFile)
                picPart.Image = New Bitmap(img)
            End Using
        Catch ex As Exception
        End Try
    End Sub
End Class

Public Class VeltaLiaFormDsPartFindValve2
    Inherits VeltaLiaFormDsPartBrowse

    Protected Overrides Function GetSubTableName() As String
        ' Valve bodies and assemblies, as qryParts_ValveMfgIDs lists their makers.
        Return "Parts_ValveBodies,Parts_ValveAssemblies"
    End Function

    ''' <summary>
    ''' Makers come from qryParts_ValveMfgIDs and are limited to companies flagged IsMfg.
    ''' </summary>
    Public Overrides Function GetManufacturerListboxQuery() As String
        Return "SELECT qryParts_ValveMfgIDs.MfgID, Companies.CompanyName " &
               "FROM qryParts_ValveMfgIDs INNER JOIN Companies ON qryParts_ValveMfgIDs.MfgID = Companies.PartDbCompanyCode " &
               "WHERE Companies.IsMfg = True " &
               "ORDER BY Companies.CompanyName"
    End Function

    Public Overloads Function Initialize(ctx As VeltaLiaDsContext, boolSmartClone As Boolean) As String
        Return Initialize(ctx)
    End Function
End Class

''' <summary>The parts of one category (ExtPropsCategoryName, for example Sensor or Actuator): its Parts_ table.</summary>
Public Class VeltaLiaFormDsPartFindExtProps
    Inherits VeltaLiaFormDsPartBrowse
    ''' <summary>
    ''' Names the category; GetSubTableName turns it into the Parts_ table by adding an s, so
    ''' Actuator gives Parts_Actuators.
    ''' </summary>
    Public Property ExtPropsCategoryName As String = String.Empty

    Protected Overrides Function GetSubTableName() As String
        Return "Parts_" & ExtPropsCategoryName & "s"
    End Function

    ''' <summary>
    ''' Makers listed are those with a row in the category's own table, grouped to one row per maker
    ''' and name.
    ''' </summary>
    Public Overrides Function GetManufacturerListboxQuery() As String
        Dim strTable As String = GetSubTableName()
        Return "SELECT [" & strTable & "].MfgID, Companies.CompanyName " &
            "FROM [" & strTable & "] INNER JOIN Companies " &
            "ON [" & strTable & "].MfgID = Companies.PartDbCompanyCode " &
            "GROUP BY [" & strTable & "].MfgID, Companies.CompanyName " &
            "ORDER BY Companies.CompanyName"
    End Function
End Class

Public Class VeltaLiaFormDsPartFindActuator2
    Inherits VeltaLiaFormDsPartFindExtProps
    Public Sub New()
        Me.Text = "Browse Actuators"
        ' Set in the constructor so the category is known before Initialize runs the manufacturer
        ' query.
        ExtPropsCategoryName = "Actuator"
    End Sub
End Class
