' Adds buttons to a legacy ToolBar and finds them again by an integer Tag. When an image resource
' is named, the image is appended to the toolbar's ImageList, which must therefore already be set,
' and the button points at the new last index.
Imports Aldenor

Namespace Aldenor.Windows.Forms
Public Class SwToolbar

    Public Shared Function AddSeparator(toolbar As System.Windows.Forms.ToolBar) As ToolBarButton
        Return AddButton(toolbar, ToolBarButtonStyle.Separator, 0, "", "")
    End Function

    Public Shared Function AddButton(toolbar As System.Windows.Forms.ToolBar, intStyle As ToolBarButtonStyle, intButtonTag As Integer, _
                               strResourceFileName As String, strToolTipText As String, Optional boolEnabled As Boolean = True) As ToolBarButton
        Dim Button As System.Windows.Forms.ToolBarButton

        Button = New ToolBarButton
        If strResourceFileName <> "" Then
            ' In this overload of ImageList.Images.Add, red is the colour drawn as transparent.
            toolbar.ImageList.Images.Add(Drawing.SwImage.LoadImageFromAssembly(strResourceFileName, ""), System.Drawing.Color.Red)
            Button.ImageIndex = toolbar.ImageList.Images.Count - 1
            Button.ToolTipText = strToolTipText
            ' Tag and tooltip are set only when an image is given, so separators and image-less
            ' buttons keep a Tag of Nothing.
            Button.Tag = intButtonTag
        End If
        Button.Style = intStyle
        Button.Enabled = boolEnabled
        toolbar.Buttons.Add(Button)

        Return Button
    End Function

    Public Shared Function GetButton(toolbar As ToolBar, intButtonTag As Integer) As ToolBarButton
        For Each btn As ToolBarButton In toolbar.Buttons
            ' CInt(Nothing) is 0, so untagged buttons match a search for 0, and the first match in
            ' button order wins.
            If CInt(btn.Tag) = intButtonTag Then Return btn
        Next

        Return Nothing
    End Function

End Class
End Namespace
