' Lists catalog parts for picking, filters them by keywords and category, and turns the chosen row
' into a new part node handed out through the AddPart event. On load, the category dropdown is
' filled from the parts database, with the empty category first. The base search control uses
' GetQueryPartsInfo and GetManufacturerListboxQuery to load rows, and calls GetFilterConditions to
' narrow them. A change to the keyword text or the category selection refilters. A category tree
' popup, created on first use, refilters the same way by setting the dropdown's selection.
Imports System.ComponentModel
Imports Aldenor.IO
Imports Aldenor.Data
Imports Aldenor.Qt.Node.Parts
Imports Aldenor.Applications.DesignerSuite

Public Class VeltaLiaUctDsPartFindAny

    Inherits uctDsPartFind

    ''' <summary>
    ''' Raised only from the select handler, after a part has been built from a selected row;
    ''' listeners decide what to do with it.
    ''' </summary>
    Public Event AddPart(ByVal sender As Object, ByVal e As AddPartEventArgs)
    Private Sub uctDsPartFindAny_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Load

        Dim categoryTree As VeltaLiaDsPartsCategoryList

        Dim category As String = String.Empty

        chkTestedParts.Checked = False
        chkTopParts.Checked = False

        ' The empty category goes in first so it heads the list; GetFilterConditions adds no
        ' category condition for it.
        Me.cbxCategory.Items.Add(VeltaLiaDsPartsCategory.EmptyCategory)

        ' If the database returns no category list, the dropdown holds only the empty entry.
        categoryTree = VeltaLiaDsPartsDbInterface.CategoryList
        If Not (categoryTree Is Nothing) Then
            AddCategoryListToCombobox(categoryTree)
        End If

    End Sub

    ''' <summary>
    ''' Each category is added followed at once by its subcategories, recursively, so the tree
    ''' appears in depth-first order, e.g. A, A.1, A.1.x, A.2, B.
    ''' </summary>
    Private Sub AddCategoryListToCombobox(ByVal listCategories As VeltaLiaDsPartsCategoryList)
        Dim category As VeltaLiaDsPartsCategory

        For Each category In listCategories
            cbxCategory.Items.Add(category)

            AddCategoryListToCombobox(category.SubCategories)
        Next

    End Sub

    Private Sub uctDsPartFindAny_SelectButtonClicked(ByVal sender As System.Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles MyBase.SelectButtonClicked
        Dim dataRow As DataRow
        Dim addPartEventArgs As AddPartEventArgs

        ' In browse-only mode the event is cancelled so the form stays open, but a part is still
        ' built and raised below.
        If Me.BrowsePartsOnly Then
            e.Cancel = True
        End If

        dataRow = Me.SelectedDataRow
        ' With no row selected, AddPart is not raised.
        If (dataRow Is Nothing) Then
            'don't cancel the event so the form closes...
            Exit Sub
        End If

        Dim part As Node.Parts.VeltaLiaPartNode
        part = New Node.Parts.VeltaLiaPartNode

        ' Each value is read by column name, and the extra arguments give fallback values; these
        ' columns must be in the field list from GetQueryPartsInfo.
        part.PartNumber.Value = SwDataRow.GetStringValue(dataRow, "MfgPartNumber", "", "")
        part.ManufacturerID.Value = SwDataRow.GetStringValue(dataRow, "MfgID", "", "")

        part.ListPrice.Value = SwDataRow.GetDoubleValue(dataRow, "MfgListPrice", 0, 0)
        part.Description.Value = SwDataRow.GetStringValue(dataRow, "Description", "", "")
        part.PdfSubmittal.Value = SwDataRow.GetStringValue(dataRow, "PdfSubmittal", "", "")
        part.PdfInstall.Value = SwDataRow.GetStringValue(dataRow, "PdfInstall", "", "")

        ' Every new part starts at quantity 1, with a sell multiplier of 1, and shown on the BOM.
        part.Quantity.Value = 1

        ' The cost multiplier is the vendor price over the list price, e.g. vendor 60 and list 100
        ' give 0.6. A list price of zero or less would divide badly, so 1 is used instead.
        If (part.ListPrice.Value > 0) Then
            part.CostMultiplier.Value = SwDataRow.GetDoubleValue(dataRow, "VendorPrice", 0, 0) / part.ListPrice.Value
        Else
            part.CostMultiplier.Value = 1
        End If
        part.SellPriceMultiplier.Value = 1
        part.ShowOnBom.Value = True

        ' Get labor factors from table based on CategoryClass
        ' ==========================================================================================
        Dim categoryClass As String
        categoryClass = SwDataRow.GetStringValue(dataRow, "CategoryClass", "", "")
        ' The labor factor values are written into the part, looked up by its CategoryClass
        ' string.
        VeltaLiaDsPartsDbInterface.GetLaborFactorsFromCategoryClass(part, categoryClass)

        addPartEventArgs = New AddPartEventArgs(part)
        RaiseEvent AddPart(Me, addPartEventArgs)

    End Sub

    ''' <summary>
    ''' Returns each manufacturer id and company name pair that has parts, restricted to companies
    ''' flagged as manufacturers and sorted by name; the GROUP BY removes duplicate pairs from the
    ''' join.
    ''' </summary>
    Public Overrides Function GetManufacturerListboxQuery() As String
        Dim strSQL As String

        strSQL = "SELECT [Parts].MfgID, Companies.CompanyName FROM [Parts] " _
               + "INNER JOIN Companies ON [Parts].MfgID = Companies.PartDbCompanyCode " _
               + "GROUP BY [Parts].MfgID, Companies.CompanyName, Companies.IsMfg " _
               + "HAVING Companies.IsMfg = True ORDER BY Companies.CompanyName"
        Return strSQL
    End Function

    Public Overrides Function GetQueryPartsInfo() As QueryPartsInfo
        Dim qtPartInfo As QueryPartsInfo
        Dim qtPartField As QueryPartsField
        Dim fieldList As ArrayList

        ' specify which table(s) to use for the dbParts.
        ' syntax:   "Part" or "Part, PartPlus" - server
        '           "Database.Part" or "Database.Part, Database.PartPlus" - non-server


        qtPartInfo = New QueryPartsInfo
        qtPartInfo.SubTableName = ""
        qtPartInfo.PartClassNames = New String() {"Database.Part"}
        ' No fixed where clauses are given; all narrowing comes from GetFilterConditions.
        qtPartInfo.WhereClauses = New ArrayList()

        fieldList = New ArrayList
        ' Eight columns are displayed. The five Hidden ones further down are still loaded, so the
        ' select handler can read PdfSubmittal and PdfInstall.
        qtPartField = New QueryPartsField("MfgPartNumber", QueryPartsFromTable.Part, QueryPartsDisplay.Column, QueryPartsJoinType.None, "") : fieldList.Add(qtPartField)
        qtPartField = New QueryPartsField("MfgID", QueryPartsFromTable.Part, QueryPartsDisplay.Column, QueryPartsJoinType.None, "") : fieldList.Add(qtPartField)
        qtPartField = New QueryPartsField("Description", QueryPartsFromTable.Part, QueryPartsDisplay.Column, QueryPartsJoinType.None, "") : fieldList.Add(qtPartField)
        qtPartField = New QueryPartsField("MfgListPrice", QueryPartsFromTable.Part, QueryPartsDisplay.Column, QueryPartsJoinType.None, "") : fieldList.Add(qtPartField)
        qtPartField = New QueryPartsField("VendorPrice", QueryPartsFromTable.Part, QueryPartsDisplay.Column, QueryPartsJoinType.None, "") : fieldList.Add(qtPartField)
        qtPartField = New QueryPartsField("VendorID", QueryPartsFromTable.Part, QueryPartsDisplay.Column, QueryPartsJoinType.None, "") : fieldList.Add(qtPartField)
        qtPartField = New QueryPartsField("CategoryClass", QueryPartsFromTable.Part, QueryPartsDisplay.Column, QueryPartsJoinType.None, "") : fieldList.Add(qtPartField)
        qtPartField = New QueryPartsField("PDF", QueryPartsFromTable.Part, QueryPartsDisplay.Column, QueryPartsJoinType.None, "") : fieldList.Add(qtPartField)
        qtPartField = New QueryPartsField("PdfSubmittal", QueryPartsFromTable.Part, QueryPartsDisplay.Hidden, QueryPartsJoinType.None, "") : fieldList.Add(qtPartField)
        qtPartField = New QueryPartsField("PdfInstall", QueryPartsFromTable.Part, QueryPartsDisplay.Hidden, QueryPartsJoinType.None, "") : fieldList.Add(qtPartField)
        qtPartField = New QueryPartsField("PdfOther", QueryPartsFromTable.Part, QueryPartsDisplay.Hidden, QueryPartsJoinType.None, "") : fieldList.Add(qtPartField)
        qtPartField = New QueryPartsField("IsTopPart", QueryPartsFromTable.Part, QueryPartsDisplay.Hidden, QueryPartsJoinType.None, "") : fieldList.Add(qtPartField)
        qtPartField = New QueryPartsField("IsTestedPart", QueryPartsFromTable.Part, QueryPartsDisplay.Hidden, QueryPartsJoinType.None, "") : fieldList.Add(qtPartField)

        qtPartInfo.Fields = fieldList

        Return qtPartInfo
    End Function

    ''' <summary>
    ''' Refilters on every keystroke.
    ''' </summary>
    Private Sub txtKeywords_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtKeywords.TextChanged
        RefilterParts()
    End Sub

    Private Sub cbxCategory_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cbxCategory.SelectedIndexChanged
        RefilterParts()
    End Sub

    ''' <summary>
    ''' Adds row filter strings for the base control to apply. Keywords are split on spaces, and
    ''' each non-blank word must appear in Description or MfgPartNumber, with the words joined by
    ''' AND. For example, "valve 2in" gives (Description LIKE '%valve%' OR MfgPartNumber LIKE
    ''' '%valve%') AND (Description LIKE '%2in%' OR MfgPartNumber LIKE '%2in%'). Runs of spaces give
    ''' empty words, which are skipped.
    ''' </summary>
    Public Overrides Sub GetFilterConditions(ByVal alRowFilters As System.Collections.ArrayList)
        Dim strTemp As String
        Dim strTemp2 As String
        Dim strWhere As String
        Dim keywordList() As String

        Dim currentCategory As VeltaLiaDsPartsCategory

        strWhere = String.Empty

        '-------------------------------------------------------------------------------------------
        ' Multiple Keyword Filtering
        '-------------------------------------------------------------------------------------------
        keywordList = txtKeywords.Text.Split(" "c)
        For Each strTemp In keywordList
            strTemp = strTemp.Trim
            If strTemp <> "" Then
                If (strWhere <> "") Then strWhere &= " AND "
                ' Single quotes are doubled so a keyword like O'Neil stays inside the quoted LIKE
                ' pattern.
                strTemp2 = strTemp.Replace("'", "''")
                strWhere &= "(Description LIKE '%" & strTemp2 & "%' OR MfgPartNumber LIKE '%" & strTemp2 & "%')"
            End If
        Next

        If (strWhere <> "") Then
            alRowFilters.Add("(" & strWhere & ")")
        End If

        If (Not cbxCategory.SelectedItem Is Nothing) Then
            currentCategory = CType(cbxCategory.SelectedItem, VeltaLiaDsPartsCategory)

            If Not (currentCategory.IsEmptyCategory) Then
                ' A prefix match on the dot-joined full path, so choosing A.B also keeps rows
                ' whose class is A.B.C.
                alRowFilters.Add("(CategoryClass LIKE '" & currentCategory.CategoryNameFullPath(".") & "%')")
            End If
        End If

    End Sub

    ''' <summary>
    ''' Clears both custom filters; changing the text and the selection can raise their change
    ''' handlers, which refilter.
    ''' </summary>
    Public Overrides Function ResetCustomFilterControls() As String
        Me.txtKeywords.Text = String.Empty
        Me.cbxCategory.SelectedIndex = -1

        Return String.Empty
    End Function


    Private WithEvents mvarCategoryTree As VeltaLiaUctDsPartsCategoryTree
    ''' <summary>
    ''' The tree is created, placed over the button and wired up once, then reused on later clicks.
    ''' </summary>
    Private Sub btnCategoryTree_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCategoryTree.Click
        If (mvarCategoryTree Is Nothing) Then
            mvarCategoryTree = New VeltaLiaUctDsPartsCategoryTree
            mvarCategoryTree.Initialize()
            mvarCategoryTree.Location = Me.btnCategoryTree.Location
            AddHandler mvarCategoryTree.CategorySelected, AddressOf mvarCategoryTree_CategorySelected

            Me.Controls.Add(mvarCategoryTree)
        End If

        ' Hide-on-focus-loss is off while the tree is shown and focused, so those steps cannot
        ' hide it, and is turned on again afterwards so clicking elsewhere closes it.
        mvarCategoryTree.HideIfLosesFocus = False
        mvarCategoryTree.Show()
        mvarCategoryTree.BringToFront()
        mvarCategoryTree.Focus()
        mvarCategoryTree.HideIfLosesFocus = True
    End Sub

    ''' <summary>
    ''' Setting the dropdown selection raises SelectedIndexChanged, which refilters the parts; a
    ''' null category leaves the selection unchanged.
    ''' </summary>
    Public Sub mvarCategoryTree_CategorySelected(ByVal sender As Object, ByVal e As VeltaLiaUctDsPartsCategoryTree.CategoryTreeEventArgs)
        If Not e.Category Is Nothing Then
            Me.cbxCategory.SelectedItem = e.Category
        End If

    End Sub

    ''' <summary>
    ''' Carries the newly built part to AddPart listeners.
    ''' </summary>
    Public Class AddPartEventArgs
        Inherits EventArgs
        Public Part As Node.Parts.VeltaLiaPartNode

        Public Sub New(ByVal qtPart As Node.Parts.VeltaLiaPartNode)
            Part = qtPart
        End Sub
    End Class

End Class
