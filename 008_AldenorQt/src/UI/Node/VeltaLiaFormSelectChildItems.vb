' A dialog that lists the child nodes of one tree node so the user can pick several of them for an
' action, by default deletion. Initialize must run before the form is shown. It sets the texts,
' fills the list with each child's name and image, and stores the tree node in each row's Tag. The
' select button is enabled only while rows are selected. Clicking it captures the scroll position
' into TopItem, asks for confirmation using the verb, and on OK sets DialogResult to OK and
' closes.
Imports System.Windows.Forms

Imports Aldenor.Qt.Node.Base
Imports Aldenor.Qt.Node.Graph
Imports Aldenor.Qt.UI.Tree
Imports Aldenor.Qt.UI
Imports Aldenor.Qt.UI.Application
Imports Aldenor.Types

Namespace UI.Node
Public Class VeltaLiaFormSelectChildItems

#Region "Private Variables"

    ''' <summary>
    ''' Placeholder only: Initialize always overwrites it, with "delete" unless a verb is passed,
    ''' and the confirmation question is built from it.
    ''' </summary>
    Private ConfirmVerb As String = "select"

    ''' <summary>
    ''' Assigned only in btnSelect_Click, before the confirmation prompt, so it stays Nothing if the
    ''' dialog is cancelled without pressing select.
    ''' </summary>
    Private mvarTopItem As ListViewItem = Nothing

#End Region

#Region "Public Properties"

    Public ReadOnly Property TopItem() As ListViewItem
        Get
            Return mvarTopItem
        End Get
    End Property

#End Region

    ''' <summary>
    ''' Every optional text defaults to wording about deletion, so callers using the form for
    ''' another action must pass all four.
    ''' </summary>
    Public Sub Initialize(ByVal tnParent As VeltaLiaTreeNode, ByVal intTopItemIndex As Integer, _
                          Optional ByVal strTitleBarText As String = "Delete Child Items", Optional ByVal strCaptionText As String = "Select the Items to Delete", Optional ByVal strButtonText As String = "Delete Selected Items", _
                          Optional ByVal strConfirmVerb As String = "delete")

        Dim item As ListViewItem
        Dim tn As VeltaLiaTreeNode

        Text = strTitleBarText

        lblCaption.Text = strCaptionText
        btnSelect.Text = strButtonText

        ConfirmVerb = strConfirmVerb

        ' initialize the listview
        lvItems.SmallImageList = VeltaLiaGlobals.Current.CurrentProject.NodeImageList
        lvItems.FullRowSelect = True
        lvItems.HideSelection = False


        ' fill the list view with the child node names and images
        For Each tn In tnParent.Nodes
            item = New ListViewItem(tn.DataNode.Name.Value, tn.ImageKey)

            ' The tree node is kept in Tag so the caller can map each selected row back to its
            ' node.
            item.Tag = tn

            lvItems.Items.Add(item)
        Next

        ' make sure the index of the top item is OK
        intTopItemIndex = Math.Min(intTopItemIndex, lvItems.Items.Count - 1)

        ' scroll the list 
        Try
            ' The index was clamped to the last row, so 7 with 5 children becomes 4; with no
            ' children it becomes -1 and no scrolling happens. Any exception from setting TopItem
            ' is ignored.
            If intTopItemIndex >= 0 Then
                lvItems.TopItem = lvItems.Items(intTopItemIndex)
            End If
        Catch ex As Exception
            ' just skip this
        End Try
    End Sub

    Private Sub lvItems_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles lvItems.Resize
        Dim ch As ColumnHeader

        ch = lvItems.Columns(0)
        ' Makes the first column as wide as the visible client area each time the list resizes.
        ch.Width = lvItems.ClientRectangle.Width
    End Sub

    Private Sub EnableDisableControls()
        btnSelect.Enabled = lvItems.SelectedItems.Count > 0
    End Sub

    Private Sub lvItems_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles lvItems.SelectedIndexChanged
        EnableDisableControls()
    End Sub

    Private Sub btnCancel_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnCancel.Click
        ' just like the caption says....
        Me.Close()
    End Sub

    Private Sub btnSelect_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnSelect.Click
        Dim strMsg As String

        ' save the current top item in case we want to restore it later
        mvarTopItem = lvItems.TopItem

        strMsg = String.Empty

        ' With 3 rows selected and the verb "delete", the prompt reads "Are you sure you want to
        ' delete the 3 selected items?"
        If lvItems.SelectedItems.Count = 1 Then
            strMsg = "selected item"

        Else
            strMsg = lvItems.SelectedItems.Count.ToString() & " selected items"
        End If

        ' ask for confirmation of the action
        strMsg = "Are you sure you want to " & ConfirmVerb & " the " & strMsg & "?"

        ' On Cancel the dialog stays open and DialogResult is not set, so the user can change the
        ' selection; closing through btnCancel never yields OK.
        If VeltaLiaMessageBox.ShowConfirmMessage(strMsg, MessageBoxButtons.OKCancel, MessageBoxIcon.Question) = System.Windows.Forms.DialogResult.Cancel Then
            ' don't do anything

        Else
            ' give the calling form a return value
            Me.DialogResult = System.Windows.Forms.DialogResult.OK
            Me.Close()
        End If
    End Sub

End Class
End Namespace
