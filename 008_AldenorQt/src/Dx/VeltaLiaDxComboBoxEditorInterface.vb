' Adds combo box wiring to the editor interface: the control itself, its reqflt values and a value
' set.
Namespace Dx
Public Interface VeltaLiaDxComboBoxEditorInterface
    Inherits VeltaLiaDxEditorInterface

    Sub AddComboBoxValues(ByVal colreqfltvaluesown As Reqflt.SwColReqfltValuesOwn)
    WriteOnly Property EditorComboBox() As ComboBox

    Sub AddListEditorValueSet(ByVal valueset As Node.Base.VeltaLiaNodeValueSet)

End Interface
End Namespace
