Imports System.Windows.Forms

Namespace Aldenor.Controls

    ''' <summary>
    ''' Base of the report block controls.
    ''' </summary>
    Public Class SwUserControl
        Inherits UserControl
    End Class

    Public Class SwPanel
        Inherits Panel
    End Class

    Public Class SwPanelScroll
        Inherits Panel

        Public Property Panelresize As Control
    End Class

    ''' <summary>
    ''' A heading label that can carry the node and property it names.
    ''' </summary>
    Public Class SwUserControlLabel
        Inherits Label

        Public Property LockBackColor As Color = Color.WhiteSmoke
        Public Property NodeProperty As Object
        Public Property NodeRelativeQtNode As Object
    End Class

    ''' <summary>
    ''' A multi-line rich text area.
    ''' </summary>
    Public Class SwUserControlTextArea
        Inherits RichTextBox
    End Class

End Namespace
