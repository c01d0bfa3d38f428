' Resolves user-interface text by id from the TextTranslations table, falling back across language
' and region, and applies the results to Windows Forms controls. The whole table is read on first
' use and cached in shared fields. Each lookup then resets the RowFilter of the one shared view
' and picks the best LanguageRegion match. The control and tool strip loaders walk child
' collections recursively and overwrite text only when a translation is found, so untranslated
' controls keep their existing text.
Imports System.Windows.Forms
Imports Aldenor.Types
Imports Aldenor.Data

Public Class DalvirixTextTranslations

    Private Shared TextDataTable As DataTable
    Private Shared TextDataView As DataView

    ''' <summary>
    ''' Takes the language and region from the current globals on every call, so a language change
    ''' takes effect on the next lookup.
    ''' </summary>
    Public Shared Function GetText(ByVal strTextId As String, Optional ByVal strFormId As String = "") As String
        Dim dalvirixGlobals As DalvirixGlobals = DalvirixGlobals.Current
        Return GetText(strTextId, strFormId, dalvirixGlobals.Language, dalvirixGlobals.Region)
    End Function

    Private Shared Function GetText(ByVal strTextId As String, ByVal strFormId As String, ByVal intLanguage As DalvirixLanguage, ByVal intRegion As DalvirixRegion) As String

        ' The table is loaded only once; when the load query reports an error, this call returns
        ' an empty string.
        If TextDataTable Is Nothing Then
            Dim strSql As String
            strSql = "SELECT * FROM TextTranslations"
            Dim strError As String = String.Empty
            TextDataTable = DalvirixGlobals.Current.DalvirixConnection.ExecuteDataTable(strSql, "TextTranslations", strError)
            If strError <> String.Empty Then Return String.Empty
            TextDataView = New DataView(TextDataTable)
        End If

        ' Keeps rows for this id, and this form when one is given, whose LanguageRegion starts
        ' with the requested language or with EN. All four fallbacks below then search this small
        ' table.
        TextDataView.RowFilter = "TextId ='" & strTextId & "' " & _
                                 SwString.IIf(strFormId <> String.Empty, " AND FormId ='" & strFormId & "' ", "") & _
                                 " AND (LanguageRegion LIKE '" & intLanguage.ToString & "%' OR LanguageRegion LIKE '" & DalvirixLanguage.EN.ToString & "%')"
        Dim dt As DataTable = TextDataView.ToTable()

        ' Tries keys in order and returns the first non-empty text. For language L and region AM
        ' the keys are "L-AM", "L", "EN-AM" and then "EN".
        Dim strText As String = GetTextForLanguageRegion(dt, intLanguage.ToString & "-" & intRegion.ToString)
        If strText <> String.Empty Then Return strText
        strText = GetTextForLanguageRegion(dt, intLanguage.ToString)
        If strText <> String.Empty Then Return strText
        strText = GetTextForLanguageRegion(dt, DalvirixLanguage.EN.ToString & "-" & intRegion.ToString)
        If strText <> String.Empty Then Return strText
        strText = GetTextForLanguageRegion(dt, DalvirixLanguage.EN.ToString)
        Return strText

    End Function
    ''' <summary>
    ''' Exact match on LanguageRegion; with duplicates the first row in view order wins, and no
    ''' match gives an empty string.
    ''' </summary>
    Private Shared Function GetTextForLanguageRegion(ByVal dt As DataTable, ByVal strLanguageRegion As String) As String
        Dim rgdr() As DataRow = dt.Select("LanguageRegion = '" & strLanguageRegion & "'")
        If rgdr.Length > 0 Then
            Return rgdr(0).GetStringValue("Text", "")
        End If
        Return String.Empty
    End Function

    ''' <summary>
    ''' Uses the control's Name as the text id. Recursion covers nested containers; then grid and
    ''' list view column headers and menu strip items are handled, since they are not in Controls.
    ''' </summary>
    Public Shared Sub LoadTextTranslationsForControl(ByVal ctl As Control, Optional ByVal strFormId As String = "")
        Dim strText As String = DalvirixTextTranslations.GetText(ctl.Name, strFormId)
        If strText <> String.Empty Then
            ctl.Text = strText
        End If

        For Each ctlSub As Control In ctl.Controls
            LoadTextTranslationsForControl(ctlSub, strFormId)
        Next ctlSub

        If TypeOf ctl Is DataGridView Then
            Dim dgv As DataGridView = CType(ctl, DataGridView)
            For Each col As DataGridViewColumn In dgv.Columns
                strText = DalvirixTextTranslations.GetText(col.Name, strFormId)
                If strText <> String.Empty Then
                    col.HeaderText = strText
                End If
            Next col
        ElseIf TypeOf ctl Is ListView Then
            Dim lv As ListView = CType(ctl, ListView)
            For Each colHdr As ColumnHeader In lv.Columns
                strText = DalvirixTextTranslations.GetText(colHdr.Name, strFormId)
                If strText <> String.Empty Then
                    colHdr.Text = strText
                End If
            Next colHdr
        ElseIf TypeOf ctl Is MenuStrip Then
            Dim ms As MenuStrip = CType(ctl, MenuStrip)
            For Each item As ToolStripItem In ms.Items
                LoadTextTranslationsForToolStripItem(item, strFormId)
            Next item
        End If

    End Sub

    ''' <summary>
    ''' A translated item that has an owner item, such as an entry inside a drop-down, gets "..."
    ''' appended; top-level items do not. The method recurses into the DropDownItems of menu items.
    ''' </summary>
    Public Shared Sub LoadTextTranslationsForToolStripItem(ByVal item As ToolStripItem, Optional ByVal strFormId As String = "")
        Dim strText As String = DalvirixTextTranslations.GetText(item.Name, strFormId)
        If strText <> String.Empty Then
            item.Text = strText
            If item.OwnerItem IsNot Nothing Then
                item.Text &= "..."
            End If
        End If

        If TypeOf item Is ToolStripMenuItem Then
            Dim menuItem As ToolStripMenuItem = CType(item, ToolStripMenuItem)
            For Each subItem As ToolStripItem In menuItem.DropDownItems
                LoadTextTranslationsForToolStripItem(subItem, strFormId)
            Next subItem
        End If
    End Sub

End Class
