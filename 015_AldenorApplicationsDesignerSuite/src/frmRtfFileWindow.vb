''' <summary>
''' Read-only window that shows an RTF document embedded in this assembly, such as a help topic.
''' </summary>
Public Class frmRtfFileWindow

    ''' <summary>
    ''' Loads the embedded resource whose name ends with strResourceName (e.g. "HelpSchedule.rtf").
    ''' </summary>
    Public Sub LoadFromResource(ByVal strResourceName As String)
        Dim asm As System.Reflection.Assembly = GetType(frmRtfFileWindow).Assembly
        For Each strName As String In asm.GetManifestResourceNames()
            If strName.EndsWith(strResourceName, StringComparison.OrdinalIgnoreCase) Then
                Using stm As System.IO.Stream = asm.GetManifestResourceStream(strName)
                    rtfText.LoadFile(stm, System.Windows.Forms.RichTextBoxStreamType.RichText)
                End Using
                Exit Sub
            End If
        Next
    End Sub

End Class
