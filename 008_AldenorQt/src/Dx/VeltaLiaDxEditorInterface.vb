' Requires editors to supply their final value as a string.
Namespace Dx
Public Interface VeltaLiaDxEditorInterface

    Function GetFinalValueString() As String


End Interface
End Namespace
