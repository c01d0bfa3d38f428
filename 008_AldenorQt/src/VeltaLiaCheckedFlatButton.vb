' A PictureBox-based flat toggle button that paints its own fill, border and content. The mouse
' overrides update IsMouseIn and call Refresh. OnPaintBackground then takes its fill from
' CurrentBackColor (pressed, checked or normal) and draws a black border that thickens while the
' pointer is over the control. OnPaint draws either the centred image or the text at a fixed
' offset, moving it one pixel down and right when checked. A click flips Checked, whose setter
' raises CheckedChanged and repaints.
Imports System.Windows.Forms
Imports System.Drawing

Public Class VeltaLiaCheckedFlatButton
    Inherits PictureBox

#Region "Events"

    Public Event CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs)

#End Region

    Private mvarChecked As Boolean
    Private mvarCurrentBackColor As Color
    Private mvarIsMouseIn As Boolean
    Private mvarText As String

#Region "Public Properties"

    Public Property [Checked]() As Boolean
        Get
            Return mvarChecked
        End Get
        Set(ByVal value As Boolean)
            ' Only a real change raises CheckedChanged and repaints, so setting the same value
            ' again fires nothing.
            If value <> mvarChecked Then
                mvarChecked = value
                RaiseEvent CheckedChanged(Me, New EventArgs())
                Refresh()
            End If
        End Set
    End Property

    Public ReadOnly Property CurrentBackColor() As Color
        Get
            ' The pressed colour takes priority over the checked colour. It reads the global mouse
            ' button state, so it shows only while the left button is held and the pointer is
            ' inside.
            If IsMouseIn AndAlso Control.MouseButtons = Global.System.Windows.Forms.MouseButtons.Left Then
                Return Color.DodgerBlue
            ElseIf Checked Then
                Return Color.PowderBlue
            Else
                Return BackColor
            End If
        End Get
    End Property

    Public Property IsMouseIn() As Boolean
        Get
            Return mvarIsMouseIn
        End Get
        Set(ByVal value As Boolean)
            mvarIsMouseIn = value
        End Set
    End Property

    Public Overrides Property Text() As String
        Get
            Return mvarText
        End Get
        Set(ByVal value As String)
            mvarText = value
        End Set
    End Property

#End Region

#Region "Event Overrides"

    Protected Overrides Sub OnMouseEnter(ByVal e As EventArgs)
        IsMouseIn = True
        Refresh()
    End Sub

    Protected Overrides Sub OnMouseLeave(ByVal e As EventArgs)
        IsMouseIn = False
        Refresh()
    End Sub

    Protected Overrides Sub OnMouseDown(ByVal e As System.Windows.Forms.MouseEventArgs)
        MyBase.OnMouseDown(e)
        Refresh()
    End Sub

    Protected Overrides Sub OnClick(ByVal e As EventArgs)
        ' When ActAsRadioButton is set and the button is already checked, the click returns before
        ' toggling and before MyBase.OnClick. Click is not raised and the button cannot uncheck
        ' itself.
        If ActAsRadioButton AndAlso Checked Then Exit Sub
        Checked = Not Checked
        MyBase.OnClick(e)
    End Sub

    Protected Overrides Sub OnPaint(ByVal pevent As PaintEventArgs)
        ' With no image and empty text, the base PictureBox painting runs instead.
        If Image IsNot Nothing OrElse Text <> String.Empty Then
            Dim imageX As Integer
            Dim imageY As Integer
            Dim textX As Integer
            Dim textY As Integer
            If Image Is Nothing Then
                If Text <> String.Empty Then
                    textX = 4
                    textY = 6
                    If Checked Then
                        textX += 1
                        textY += 1
                    End If
                    ' The text uses the parent's font rather than this control's, so Parent must
                    ' be set before painting.
                    pevent.Graphics.DrawString(Text, Parent.Font, Brushes.Black, textX, textY)
                End If
            Else
                ' Centres the image in the client area. For example, a 24x24 control with a 16x16
                ' image gives 4,4.
                imageX = CInt(ClientRectangle.Width / 2 - Image.Width / 2)
                imageY = CInt(ClientRectangle.Height / 2 - Image.Height / 2)
                If Checked Then
                    imageX += 1
                    imageY += 1
                End If
                pevent.Graphics.DrawImage(Image, imageX, imageY)
            End If
        Else
            MyBase.OnPaint(pevent)
        End If
    End Sub

    Protected Overrides Sub OnPaintBackground(ByVal pevent As PaintEventArgs)
        ' Only the invalidated clip area is filled; the borders below are drawn from
        ' ClientRectangle.
        Dim brush As New SolidBrush(CurrentBackColor)
        pevent.Graphics.FillRectangle(brush, pevent.ClipRectangle)
        brush.Dispose()

        Dim rect As Rectangle
        If IsMouseIn Then
            ' The hover pen is 2 pixels wide, so the rectangle is inset by one pixel on each side
            ' to keep the thick border inside the client area.
            rect = New Rectangle( _
                ClientRectangle.X + 1, _
                ClientRectangle.Y + 1, _
                ClientRectangle.Width - 2, _
                ClientRectangle.Height - 2)
        Else
            ' DrawRectangle covers one pixel beyond Width and Height, so subtracting one keeps the
            ' right and bottom edges visible.
            rect = New Rectangle( _
                ClientRectangle.X, _
                ClientRectangle.Y, _
                ClientRectangle.Width - 1, _
                ClientRectangle.Height - 1)
        End If
        Dim pen As New Pen(Color.Black, CSng(IIf(IsMouseIn, 2, 1)))
        pevent.Graphics.DrawRectangle(pen, rect)
        pen.Dispose()


        ' The checked state adds a 1-pixel gray rectangle at the hover inset, drawn on top of the
        ' black border.
        If Checked Then
            rect = New Rectangle( _
                ClientRectangle.X + 1, _
                ClientRectangle.Y + 1, _
                ClientRectangle.Width - 2, _
                ClientRectangle.Height - 2)
            pevent.Graphics.DrawRectangle(Pens.Gray, rect)
        End If
    End Sub

#End Region

End Class
