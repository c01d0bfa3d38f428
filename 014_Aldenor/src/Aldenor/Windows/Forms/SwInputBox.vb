Namespace Aldenor.Windows.Forms

Public Class SwInputBox

    Public Shared Function Show(ByVal strTitle As String, ByVal strMessage As String, ByVal strDefaultEntry As String) As String
        ' An empty or Nothing title falls back to "Aldenor". A cancelled box returns an empty
        ' string.
        Return InputBox(strMessage, Types.SwString.IIf(strTitle <> String.Empty, strTitle, "Aldenor"), strDefaultEntry)
    End Function

End Class

End Namespace
