' Copies a Dx editor's settings onto a SwDataGridViewEditor so that the grid editor knows which
' node, property and graph node it works on and how to fill its cells. The shared entry point
' first copies the common context and then uses the editor type to choose the read-only state,
' whether the value object is stored in the value, and which mouse and keyboard auto-fill methods
' apply. A Nothing dx leaves the grid editor untouched.
Imports Aldenor.Qt.Node.Graph
Imports Aldenor.Qt.Node.Property

Namespace Dx
Public Class VeltaLiaDxEditorFactory
    Public Shared Sub AddEditorParameters(ByVal dx As VeltaLiaDxBase, _
                                ByVal dgve As SwDataGridViewEditor, _
                                ByVal qtp As Node.Base.VeltaLiaNodeProperty, _
                                ByVal qtinstance As Node.Base.VeltaLiaNode, _
                                ByVal parentgraphnode As Node.Graph.VeltaLiaGraphNode, _
                                ByVal showpropertiesdialog As Boolean)
        Dim editortype As VeltaLiaDxBase.EditorTypes
        If dx Is Nothing Then
            Return
        End If
        editortype = dx.DxEditorType
        ' These assignments happen for every editor type. The Select below only adds type-specific
        ' settings and never undoes them, so any property a case does not set keeps whatever the
        ' grid editor already held.
        With dgve
            .Dx = dx
            .DxEditorType = editortype
            .ShowPropertiesDialog = showpropertiesdialog
            .Qtnode = qtinstance
            .Qtp = qtp
            .ParentGraphNode = parentgraphnode


            Select Case dx.DxEditorType
                ' Reqflt values may only be picked from a forced drop-down list, by mouse or by
                ' keyboard, while the cell text itself stays read-only.
                Case dx.EditorTypes.ColReqflt
                    .AddValueObjectInValue = True  ' the valueobject contains the reqflt
                    .DataGridViewAutoFillMouseMethod = SwDataGridViewEditor.DataGridViewAutoFillMouseMethods.DropDown
                    .DataGridViewAutoFillKeyboardMethod = SwDataGridViewEditor.DataGridViewAutoFillKeyboardMethods.DropDown
                    .ForceDropDownList = True
                    .ReadOnly = True
                    Exit Select
                Case dx.EditorTypes.Table
                    ' Example: an empty DxParentNodePropertyName gives False, so only the plain
                    ' value is stored; any other name gives True.
                    .AddValueObjectInValue = dx.DxParentNodePropertyName <> "" ' only add the value subobject when a child property has defined the need for a subobject (anti/preinjection details)
                    .DataGridViewAutoFillMouseMethod = SwDataGridViewEditor.DataGridViewAutoFillMouseMethods.PropertiesList
                    .DataGridViewAutoFillKeyboardMethod = SwDataGridViewEditor.DataGridViewAutoFillKeyboardMethods.PopupList
                    .ReadOnly = True
                    Exit Select
                Case dx.EditorTypes.Area
                    .ReadOnly = True
                    Exit Select
                Case dx.EditorTypes.Graph
                    .ReadOnly = True
                    .AddValueObjectInValue = True
                    .DataGridViewAutoFillMouseMethod = SwDataGridViewEditor.DataGridViewAutoFillMouseMethods.PropertiesList
                    .DataGridViewAutoFillKeyboardMethod = SwDataGridViewEditor.DataGridViewAutoFillKeyboardMethods.PopupList
                    Exit Select
                ' DataGridView and MathsTolPair, and any type not listed here, get only the common
                ' settings above.
                Case dx.EditorTypes.DataGridView
                    Exit Select
                Case dx.EditorTypes.KeySave
                    .DataGridViewAutoFillKeyboardMethod = SwDataGridViewEditor.DataGridViewAutoFillKeyboardMethods.SaveNew
                    .DataGridViewAutoFillMouseMethod = SwDataGridViewEditor.DataGridViewAutoFillMouseMethods.SaveNew
                    Exit Select
                ' Only the ComboBox type pops up on the edit control; ComboBoxList is instead made
                ' read-only.
                Case dx.EditorTypes.ComboBox
                    .PopupOnEditControl = True
                    Exit Select
                Case dx.EditorTypes.ComboBoxList
                    .ReadOnly = True
                    Exit Select
                Case dx.EditorTypes.MathsTolPair

                    Exit Select
            End Select
        End With
    End Sub
End Class
End Namespace
