' Copies chosen property values onto the nodes shown in a property sheet, taking each value from
' that node's next or previous linked graph node. Initialize must run first. It stores the sheet
' and lists its editable grid columns as checkable items. btnCopyValues_Click walks the sheet's
' TreeNodes. For each node that has a linked neighbour, it copies every checked property that
' exists on both nodes, then reports how many values were copied.
Imports Aldenor.Windows.Forms
Imports Aldenor.Qt.UI.Node
Imports Aldenor.Qt.UI
Imports Aldenor.Qt.UI.Tree
Imports Aldenor.Qt.UI.Application
Imports Aldenor.Qt.Node.Base
Imports Aldenor.Qt.Node.Graph
Imports Aldenor.Types
Public Class VeltaLiaFormPropertySheetCopyFromLinked

#Region "Private Variables"

    ''' <summary>
    ''' Set by Initialize; btnCopyValues_Click reads its TreeNodes, so a copy before Initialize
    ''' fails.
    ''' </summary>
    Private mvarPropertySheet As VeltaLiaFormPropertySheet

#End Region

#Region "Public Properties"

    Public Property PropertySheet() As VeltaLiaFormPropertySheet
        Get
            Return mvarPropertySheet
        End Get
        Set(ByVal value As VeltaLiaFormPropertySheet)
            mvarPropertySheet = value
        End Set
    End Property

#End Region

    Public Sub Initialize(ByVal frmPropertySheet As VeltaLiaFormPropertySheet)

        PropertySheet = frmPropertySheet

        ' fill up listbox with property names which are not read-only

        For Each col As DataGridViewColumn In PropertySheet.dgvProperties.Columns
            ' Read-only columns are left out, so only editable properties can be chosen.
            If col.ReadOnly Then
                ' don't include in list

            Else
                ' The copy step matches each checked item's ValueText against node property names.
                lbxProperties.Items.Add(New SwListBoxItem(col.HeaderText, col.DataPropertyName))
            End If
        Next col

    End Sub

    Private Sub btnCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCancel.Click
        ' Hide keeps the form instance and its checked items for reuse rather than disposing it.
        Hide()
    End Sub

    Private Sub EnableDisableControls()

    End Sub

    Private Sub lbxProperties_ItemCheck(ByVal sender As Object, ByVal e As System.Windows.Forms.ItemCheckEventArgs) Handles lbxProperties.ItemCheck
        Dim count As Integer

        ' ItemCheck fires before the item's checked state changes, so the event args are passed
        ' along to count the pending state.
        count = SwCheckedListBox.GetCheckedItemCount(lbxProperties, e)

        btnCopyValues.Enabled = count > 0

    End Sub

    Private Sub btnCopyValues_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCopyValues.Click
        Dim nodeSelected As VeltaLiaGraphNode
        Dim nodeLinked As VeltaLiaGraphNode
        Dim prop As VeltaLiaNodeProperty
        Dim propLinked As VeltaLiaNodeProperty
        Dim propName As String
        Dim cntValuesCopied As Integer

        cntValuesCopied = 0

        SwForm.HourglassOn(Me)

        For Each tn As VeltaLiaTreeNode In PropertySheet.TreeNodes
            nodeSelected = tn.DataNode

            If optCopyFromNext.Checked Then
                nodeLinked = nodeSelected.GetNextNode()
            Else
                nodeLinked = nodeSelected.GetPreviousNode()
            End If

            ' Nodes with no next or previous node are skipped and add nothing to the count.
            If nodeLinked Is Nothing Then
                ' skip this selected node

            Else
                ' copy the values from the selected list box items
                For Each item As SwListBoxItem In lbxProperties.CheckedItems
                    propName = item.ValueText

                    propLinked = nodeLinked.NodeProperties.FindPropertyByName(propName)

                    If propLinked Is Nothing Then

                    Else
                        prop = nodeSelected.NodeProperties.FindPropertyByName(propName)

                        If prop Is Nothing Then

                        ElseIf Not chkCopyEmptyValues.Checked AndAlso propLinked.PropertyValue.IsEmptyValue Then
                            ' skip this

                        Else
                            ' Reached only when both nodes have the property and either the source
                            ' value is non-empty or chkCopyEmptyValues is checked; with 2 nodes
                            ' and 3 checked properties at most 6 are counted.
                            prop.PropertyValue.CopyFrom(propLinked.PropertyValue)

                            cntValuesCopied += 1
                        End If
                    End If
                Next
            End If
        Next

        SwForm.HourglassOff(Me)

        ' The message reports only values actually copied; skipped nodes and properties are not
        ' mentioned.
        VeltaLiaMessageBox.ShowMessage(SwString.StrPlural("value", cntValuesCopied, "s") & " copied.")
    End Sub

End Class
