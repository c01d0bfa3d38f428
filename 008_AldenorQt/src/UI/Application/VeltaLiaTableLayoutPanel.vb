' Table layout panel that turns on user painting, painting only in WM_PAINT, and optimized double
' buffering.
Namespace UI.Application
    Public Class VeltaLiaTableLayoutPanel
        Inherits TableLayoutPanel

        Public Sub New()
            MyBase.New()

            Me.SetStyle(ControlStyles.UserPaint Or ControlStyles.AllPaintingInWmPaint Or ControlStyles.OptimizedDoubleBuffer, True)
        End Sub

    End Class
End Namespace
