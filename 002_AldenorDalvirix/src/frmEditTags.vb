Public Class frmEditTags
    Private mvarQty As Integer
    Public Property Qty() As Integer
        Get
            Return mvarQty
        End Get
        Set(ByVal value As Integer)
            mvarQty = value
        End Set
    End Property

    ''' <summary>
    ''' Pass the quantity and the tags
    ''' </summary>
    ''' <param name="intQty">Quantity of the part</param>
    ''' <param name="strTags">;-delimited string of tags from the Tags column of orderparts</param>
    ''' <remarks></remarks>
    Public Sub Initialize(ByVal intQty As Integer, ByVal strTags As String)
        ' Load translations
        DalvirixTextTranslations.LoadTextTranslationsForControl(Me, "")

        ' Qty must be set before the tags are loaded, because assigning txtTags.Text raises
        ' TextChanged, which compares the count against Qty.
        Qty = intQty
        txtQuantity.Text = intQty.ToString()

        Dim strResult As String
        ' Reformat our tags list
        strResult = String.Empty
        ' Every item gets a trailing CrLf, so an empty tags string becomes one blank line; strTags
        ' must not be Nothing.
        For Each strItem In strTags.Split(";"c)
            strResult += strItem.Trim() & ControlChars.CrLf
        Next
        txtTags.Text = strResult
        ' Select the end of the string
        txtTags.Select(txtTags.Text.Length, 0)

    End Sub

    Private Sub txtTags_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtTags.TextChanged
        Dim strTags As String = txtTags.Text

        Dim clrColor As System.Drawing.Color
        Dim arrTagItems() As String
        Dim intTagCount As Integer
        ' Count the number of lines in the tags
        arrTagItems = strTags.Split(New String() {";", ControlChars.CrLf}, StringSplitOptions.RemoveEmptyEntries)
        ' Empty segments and blank lines are dropped but whitespace-only ones still count, so "a;
        ' ;b" counts three.
        intTagCount = arrTagItems.Length
        txtTagCount.Text = intTagCount.ToString()
        ' Go ahead and set the colors for the display so the user knows whether they match
        If intTagCount = Qty OrElse intTagCount < 2 Then
            ' Zero or one tag is always shown green, whatever the quantity.
            clrColor = System.Drawing.Color.LightGreen
        Else
            clrColor = System.Drawing.Color.Tomato
        End If
        txtQuantity.BackColor = clrColor
        txtTagCount.BackColor = clrColor
    End Sub

    ''' <summary>
    ''' Use this to get our list of cleaned tags.
    ''' Uses a visible 3-char separator because ; or \r\n may not be visible
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function GetTag() As String
        Const cstrSeparator As String = " ; "
        Dim arrTagItems() As String
        ' Items are not trimmed, so spaces typed around a semicolon stay in the result.
        arrTagItems = txtTags.Text.Split(New String() {";", ControlChars.CrLf}, StringSplitOptions.RemoveEmptyEntries)
        Return String.Join(cstrSeparator, arrTagItems)
    End Function


    Private Sub btnOk_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnOk.Click
        Me.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.Close()
    End Sub

    Private Sub btnCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCancel.Click
        Me.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.Close()
    End Sub
End Class
