' A panel that draws a one-pixel rectangle in BorderColor just inside its client area, under the
' base painting. The border is drawn only when DisplayBorder is set, outside the designer and when
' visual styles are rendering. Changing BorderColor repaints at once, while a change of
' DisplayBorder shows on the next repaint.
Imports System.Windows.Forms

Public Class VeltaLiaBorderPanel
    Inherits Panel

    Private mvarDisplayBorder As Boolean = True
    <System.ComponentModel.DefaultValue(True)> Public Property DisplayBorder() As Boolean
        Get
            Return mvarDisplayBorder
        End Get
        Set(ByVal value As Boolean)
            mvarDisplayBorder = value
        End Set
    End Property

    Private mvarBorderColor As Color = Color.FromArgb(127, 157, 185) 'Color of border, when focused.
    Private mvarDefaultBorderColor As Color = Color.FromArgb(127, 157, 185)
    Public Property BorderColor() As Color
        Get
            Return mvarBorderColor
        End Get
        Set(ByVal value As Color)
            mvarBorderColor = value
            Me.Invalidate()
        End Set
    End Property


    Public Sub New()
        Me.BorderColor = mvarDefaultBorderColor
        ' ResizeRedraw repaints the whole panel on resize, so the border follows the new edges and
        ' no old edge lines are left behind.
        Me.SetStyle(ControlStyles.AllPaintingInWmPaint Or ControlStyles.OptimizedDoubleBuffer Or ControlStyles.ResizeRedraw, True)
    End Sub

    Protected Overrides Sub OnPaint(ByVal e As System.Windows.Forms.PaintEventArgs)
        'this will draw the themed border
        If Not Me.DisplayBorder Then GoTo jmpFinish
        If Me.DesignMode Then GoTo jmpFinish
        If Not Application.RenderWithVisualStyles Then GoTo jmpFinish

        Dim p As New Pen(Me.BorderColor, 1)
        Dim r As Rectangle = Me.ClientRectangle
        ' DrawRectangle covers the pixel at x + width, so the size is cut by one to keep all four
        ' lines visible. A 100x50 client area gives lines at x 0 and 99 and at y 0 and 49.
        r.Width -= 1
        r.Height -= 1
        e.Graphics.DrawRectangle(p, r)
        p.Dispose()

jmpFinish:
        MyBase.OnPaint(e)
    End Sub
End Class
