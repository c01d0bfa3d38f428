' A part finder that searches across all parts by clearing the tested and top part filters when
' the form loads. It gives the base form the SQL for the manufacturer list, the Parts columns to
' load, and row filter strings built from the keywords box. Each edit to that box calls
' RefilterParts on the base form. GetFilterConditions adds its conditions to the list it is
' passed, and it always adds the not-for-sale condition.
Imports Aldenor.IO

Public Class frmDsPartFindAny
    Inherits Aldenor.Applications.DesignerSuite.frmDsPartFind

    ' ==================================================================
    '       Event handlers
    ' ==================================================================
    Private Sub frmDsPartFindAny_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' Remove filterring on TestedParts and TopParts
        ' since it is not desired for query programs
        chkTestedParts.Checked = False
        chkTopParts.Checked = False
    End Sub

    Private Sub frmDsPartFindAny_SelectButtonClicked(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles Me.SelectButtonClicked
        ' When BrowsePartsOnly is True, the handler sets Cancel on the shared event args so the
        ' raiser sees the selection refused. Otherwise the event passes through unchanged.
        If BrowsePartsOnly = True Then
            e.Cancel = True
        End If
    End Sub

    Public Overrides Function GetManufacturerListboxQuery() As String
        ' GROUP BY gives one row per manufacturer ID and name pair. IsMfg is listed in the GROUP
        ' BY because the HAVING clause tests it without an aggregate, so only companies flagged as
        ' manufacturers appear, sorted by name.
        Return "SELECT [Parts].MfgID, Companies.CompanyName " & _
                "FROM [Parts] " & _
                "INNER JOIN Companies ON [Parts].MfgID = Companies.PartDbCompanyCode " & _
                "GROUP BY [Parts].MfgID, Companies.CompanyName, Companies.IsMfg " & _
                "HAVING Companies.IsMfg = True " & _
                "ORDER BY Companies.CompanyName"
    End Function
    Public Overrides Function GetQueryPartsInfo() As QueryPartsInfo
        Dim qpi As New QueryPartsInfo
        ' No sub table and a single part class. WhereClauses is an empty list, so this form adds
        ' no SQL where conditions and relies on row filters instead.
        qpi.SubTableName = ""
        qpi.PartClassNames = New String() {"Database.Part"}
        qpi.WhereClauses = New ArrayList

        Dim alFields As New ArrayList
        alFields.Add(New QueryPartsField("MfgPartNumber", QueryPartsFromTable.PartsTable, QueryPartsDisplay.Display, QueryPartsJoinType.None, ""))
        alFields.Add(New QueryPartsField("MfgID", QueryPartsFromTable.PartsTable, QueryPartsDisplay.Display, QueryPartsJoinType.None, ""))
        alFields.Add(New QueryPartsField("Description", QueryPartsFromTable.PartsTable, QueryPartsDisplay.Display, QueryPartsJoinType.None, ""))
        alFields.Add(New QueryPartsField("MfgListPrice", QueryPartsFromTable.PartsTable, QueryPartsDisplay.Display, QueryPartsJoinType.None, ""))
        alFields.Add(New QueryPartsField("VendorPrice", QueryPartsFromTable.PartsTable, QueryPartsDisplay.Display, QueryPartsJoinType.None, ""))
        alFields.Add(New QueryPartsField("LocaleInTacXls", QueryPartsFromTable.PartsTable, QueryPartsDisplay.Display, QueryPartsJoinType.None, ""))
        alFields.Add(New QueryPartsField("LocaleInTacIportal", QueryPartsFromTable.PartsTable, QueryPartsDisplay.Display, QueryPartsJoinType.None, ""))
        alFields.Add(New QueryPartsField("VendorID", QueryPartsFromTable.PartsTable, QueryPartsDisplay.Display, QueryPartsJoinType.None, ""))
        ' DoNotDisplay columns are still loaded. VendorPartIsNotForSale must stay in this list
        ' because GetFilterConditions filters rows on it.
        alFields.Add(New QueryPartsField("VendorPartIsNotForSale", QueryPartsFromTable.PartsTable, QueryPartsDisplay.DoNotDisplay, QueryPartsJoinType.None, ""))
        alFields.Add(New QueryPartsField("PDF", QueryPartsFromTable.PartsTable, QueryPartsDisplay.Display, QueryPartsJoinType.None, ""))
        alFields.Add(New QueryPartsField("PdfSubmittal", QueryPartsFromTable.PartsTable, QueryPartsDisplay.DoNotDisplay, QueryPartsJoinType.None, ""))
        alFields.Add(New QueryPartsField("PdfInstall", QueryPartsFromTable.PartsTable, QueryPartsDisplay.DoNotDisplay, QueryPartsJoinType.None, ""))
        alFields.Add(New QueryPartsField("PdfOther", QueryPartsFromTable.PartsTable, QueryPartsDisplay.DoNotDisplay, QueryPartsJoinType.None, ""))
        alFields.Add(New QueryPartsField("IsTopPart", QueryPartsFromTable.PartsTable, QueryPartsDisplay.DoNotDisplay, QueryPartsJoinType.None, ""))
        alFields.Add(New QueryPartsField("IsTestedPart", QueryPartsFromTable.PartsTable, QueryPartsDisplay.DoNotDisplay, QueryPartsJoinType.None, ""))
        qpi.Fields = alFields

        Return qpi

    End Function

    Private Sub txtKeywords_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtKeywords.TextChanged
        Me.RefilterParts()
    End Sub

    Public Overrides Sub GetFilterConditions(ByVal alRowFilters As System.Collections.ArrayList)
        Dim strKeyWordClause As String = String.Empty

        ' Splitting on single spaces gives empty entries for runs of spaces, and these are skipped
        ' after Trim. Each keyword must match Description or MfgPartNumber, and the keywords are
        ' ANDed together. For example, "relay 24v" becomes "(Description LIKE '%relay%' OR
        ' MfgPartNumber LIKE '%relay%') AND (Description LIKE '%24v%' OR MfgPartNumber LIKE
        ' '%24v%')".
        Dim strKeywords() As String = txtKeywords.Text.Split(New Char() {" "c})
        For Each strKeyWord As String In strKeywords
            strKeyWord = strKeyWord.Trim
            If strKeyWord <> "" Then
                If strKeyWordClause <> "" Then
                    strKeyWordClause &= " AND "
                End If
                strKeyWordClause &= "(Description LIKE '%" & EscapeLikeValue(strKeyWord) & "%' OR MfgPartNumber LIKE '%" & EscapeLikeValue(strKeyWord) & "%')"
            End If
        Next

        ' An empty or all-space keyword box adds no keyword clause. The not-for-sale condition
        ' below is still added.
        If strKeyWordClause <> "" Then
            alRowFilters.Add("(" & strKeyWordClause & ")")
        End If

        ' Do not display Parts with VendorPartIsNotForSale = true
        alRowFilters.Add("(VendorPartIsNotForSale = 0)")

    End Sub

    ' Escapes quotes and wildcard characters so that the keyword is matched literally
    Private Shared Function EscapeLikeValue(ByVal strValue As String) As String
        Dim sb As New System.Text.StringBuilder
        ' A quote is doubled so it does not end the string literal. A wildcard or bracket is
        ' wrapped in brackets so it matches literally. For example, "50%" becomes "50[%]" and
        ' "O'Brien" becomes "O''Brien".
        For Each ch As Char In strValue
            Select Case ch
                Case "'"c
                    sb.Append("''")
                Case "*"c, "%"c, "["c, "]"c
                    sb.Append("[").Append(ch).Append("]")
                Case Else
                    sb.Append(ch)
            End Select
        Next
        Return sb.ToString()
    End Function

    Public Overrides Function ResetCustomFilterControls() As String
        ' Clearing the box raises TextChanged, so RefilterParts runs again from here.
        Me.txtKeywords.Text = String.Empty
        Return String.Empty

    End Function

End Class
