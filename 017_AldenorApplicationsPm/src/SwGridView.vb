' Static helpers for ASP.NET GridView pages. One writes a page number into each row of a DataView.
' Two handlers turn rows or buttons into postbacks carrying a "command$rowIndex" argument. One
' builds numbered page labels that post "Page$n" back to the grid. The row handlers take the
' sender and arguments a RowDataBound handler receives, and cast the sender to GridView.
Imports System.Data

Imports Aldenor.Web.Controls

Public Class SwGridView
    ''' <summary>
    ''' Writes each row's page number into the named column, following the view's current sort and
    ''' filter order. With page size 10, view position 23 gets 23 \ 10 = 2. A missing column leaves
    ''' the rows unchanged, and a page size of 0 throws DivideByZeroException once the view has
    ''' rows.
    ''' </summary>
    Public Shared Sub RepageDataView(ByVal dv As DataView, _
                                     ByVal intPageSize As Integer, _
                                     ByVal strPageNumberFieldName As String)
        Dim dc As DataColumn
        dc = dv.Table.Columns(strPageNumberFieldName)

        If Not dc Is Nothing Then
            Dim intOrdinal As Integer
            intOrdinal = dc.Ordinal

            For iIndex As Integer = 0 To dv.Count - 1
                Dim iPage As Integer
                iPage = iIndex \ intPageSize
                dv(iIndex).Row(intOrdinal) = iPage
            Next
        End If
    End Sub

    ''' <summary>
    ''' Only data rows get this behavior. A click posts back to the grid with, for example,
    ''' "Select$3" for row index 3 when strCommand is "Select".
    ''' </summary>
    Public Shared Sub OnRowDataBound_AddSelectRowBehavior(ByVal sender As Object, _
                                                           ByVal e As System.Web.UI.WebControls.GridViewRowEventArgs, _
                                                           ByVal strHighlightColor As String, _
                                                           ByVal strCommand As String)
        Dim gv As System.Web.UI.WebControls.GridView = sender

        If e.Row.RowType = System.Web.UI.WebControls.DataControlRowType.DataRow Then
            SwWebControlUtilities.AddHighlightOnMouseOverBehavior(e.Row, strHighlightColor)
            e.Row.Attributes.Add("onclick", gv.Page.ClientScript.GetPostBackEventReference(sender, _
                strCommand & "$" & e.Row.RowIndex.ToString))
        End If
    End Sub

    ''' <summary>
    ''' The named control must exist in each data row and be a Button. With an empty strCommand, the
    ''' button keeps its own click behavior and only its visibility and highlighting change.
    ''' </summary>
    Public Shared Sub OnRowDataBound_AddHighlightButtonBehavior(ByVal sender As Object, _
                                                                ByVal e As System.Web.UI.WebControls.GridViewRowEventArgs, _
                                                                ByVal strButtonID As String, _
                                                                ByVal strHighlightColor As String, _
                                                                ByVal boolVisible As Boolean, _
                                                                Optional ByVal strCommand As String = "")
        Dim gv As System.Web.UI.WebControls.GridView = sender

        If e.Row.RowType = System.Web.UI.WebControls.DataControlRowType.DataRow Then
            Dim btn As System.Web.UI.WebControls.Button
            btn = e.Row.FindControl(strButtonID)
            btn.Visible = boolVisible
            SwWebControlUtilities.AddHighlightOnMouseOverBehavior(btn, strHighlightColor)

            If strCommand <> "" Then
                btn.Attributes.Add("onclick", gv.Page.ClientScript.GetPostBackEventReference(sender, _
                    strCommand & "$" & e.Row.RowIndex.ToString))
            End If
        End If
    End Sub

    ''' <summary>
    ''' Adds nothing when the view is Nothing or all rows fit on one page. The page count uses every
    ''' row of the underlying table, not only the rows the view shows: 25 rows at page size 10 give
    ''' Ceiling(2.5) = 3 labels, numbered 1 to 3.
    ''' </summary>
    Public Shared Sub CreatePagingControls(ByVal gv As System.Web.UI.WebControls.GridView, _
                                           ByVal panPageControls As System.Web.UI.WebControls.Panel, _
                                           ByVal dv As DataView, _
                                           ByVal intPageSize As Integer, _
                                           ByVal intCurrentPage As Integer)
        If dv Is Nothing Then
            Exit Sub
        End If

        Dim intRowCount As Integer
        intRowCount = dv.Table.Rows.Count

        If intRowCount <= intPageSize Then
            Exit Sub
        End If

        Dim intPageCount As Integer
        intPageCount = CInt(Math.Ceiling(intRowCount / intPageSize))

        For iPage As Integer = 0 To intPageCount - 1
            Dim lit As System.Web.UI.WebControls.Literal
            lit = New System.Web.UI.WebControls.Literal
            lit.Text = "&nbsp;&nbsp;"
            panPageControls.Controls.Add(lit)

            ' Every page except the current one becomes an underlined clickable label that posts
            ' "Page$n" with the zero-based n. The current page is shown as plain text.
            If iPage <> intCurrentPage Then
                Dim lbl As System.Web.UI.WebControls.Label
                lbl = New System.Web.UI.WebControls.Label
                lbl.Text = (iPage + 1).ToString
                lbl.Font.Underline = True
                lbl.Attributes.Add("onmouseover", "this.style.cursor='hand'; this.style.foregroundColor=this.style.backgroundColor; this.style.backgroundColor='lightblue';")
                lbl.Attributes.Add("onmouseout", "this.style.backgroundColor=this.style.foregroundColor;this.style.foregroundColor='';")
                lbl.Attributes.Add("onclick", gv.Page.ClientScript.GetPostBackEventReference(gv, "Page$" & iPage.ToString))
                panPageControls.Controls.Add(lbl)
            Else
                Dim lbl As System.Web.UI.WebControls.Label
                lbl = New System.Web.UI.WebControls.Label
                lbl.Text = (iPage + 1).ToString
                panPageControls.Controls.Add(lbl)
            End If
        Next iPage
    End Sub
End Class
