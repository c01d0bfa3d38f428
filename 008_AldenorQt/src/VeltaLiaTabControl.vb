''' <summary>
''' Tab control that, when visual styles were enabled at construction, drops WM_ERASEBKGND instead
''' of letting the base erase its background; all other messages, and erase requests without visual
''' styles, go to the base WndProc.
''' </summary>
Public Class VeltaLiaTabControl
    Inherits TabControl

#Region " WndProc "

    Private Const WM_ERASEBKGND As Integer = 20
    Private Const WM_PAINT As Integer = 15
    Private Const WM_LBUTTONDBLCLK As Integer = 515

    Private mvarEraseBackground As Boolean = System.Windows.Forms.Application.RenderWithVisualStyles

    Protected Overrides Sub WndProc(ByRef m As System.Windows.Forms.Message)
        Select Case m.Msg
            Case WM_ERASEBKGND
                If mvarEraseBackground Then
                    m.Msg = 0
                Else
                    MyBase.WndProc(m)
                End If
            Case Else
                MyBase.WndProc(m)
        End Select
    End Sub

#End Region
End Class
