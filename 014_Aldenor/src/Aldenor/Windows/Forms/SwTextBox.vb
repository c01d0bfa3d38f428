' Adds positive-integer checks to a text box by building a wrapper whose event handlers, held by
' the text box, keep it alive.
Namespace Aldenor.Windows.Forms
Public Class SwTextbox

    Public Shared Sub AddWrapperPositiveInteger(ByVal txt As System.Windows.Forms.TextBox)
        Dim txtWrapper As SwTextboxWrapper
        txtWrapper = New SwTextboxWrapper(txt, SwTextboxWrapper.SwTextboxValidationType.ValidatePositiveInteger)
    End Sub

End Class
End Namespace
