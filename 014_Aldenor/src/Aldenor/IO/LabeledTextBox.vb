' Pairs a caption label with a text box and makes the pair act as one text control. Text, ReadOnly
' and MaxLength pass straight through to the box, and the box's TextChanged and Validating are
' re-raised as this control's own events. Layout puts the caption at the left, centred vertically
' on the box. The box starts at the caption width plus CaptionSpacing, rounded up to a multiple of
' TextboxGridWidth, so instances whose captions round to the same step start their boxes at the
' same x.
Imports System.Windows.Forms
Imports System.Drawing

Namespace Aldenor.IO

    ''' <summary>
    ''' A caption and a text box on one line. The box starts CaptionSpacing pixels after the caption,
    ''' rounded up to a multiple of TextboxGridWidth, and fills the rest of the width.
    ''' </summary>
    <System.ComponentModel.DefaultEvent("TextChanged")>
    Public Class LabeledTextBox
        Inherits UserControl

        Private lblCaption As New Label With {.AutoSize = True}
        Private WithEvents txtValue As New TextBox
        ''' <summary>
        ''' This is the gap in pixels between the caption's preferred width and the box, applied
        ''' before grid rounding.
        ''' </summary>
        Private mintCaptionSpacing As Integer = 4
        ''' <summary>
        ''' This is the grid step for the box's left edge; a value of zero or less turns rounding
        ''' off.
        ''' </summary>
        Private mintTextboxGridWidth As Integer = 8

        Public Sub New()
            Controls.Add(lblCaption)
            Controls.Add(txtValue)
            Height = txtValue.PreferredHeight
        End Sub

        ''' <summary>
        ''' Exposes the inner box for settings that this control does not wrap itself.
        ''' </summary>
        Public ReadOnly Property TextBox As TextBox
            Get
                Return txtValue
            End Get
        End Property

        Public Property LabelText As String
            Get
                Return lblCaption.Text
            End Get
            Set(value As String)
                lblCaption.Text = value
                PerformLayout()
            End Set
        End Property

        ''' <summary>
        ''' These attributes make Text appear in the designer's property grid and get serialized;
        ''' reads and writes go to the box.
        ''' </summary>
        <System.ComponentModel.Browsable(True), System.ComponentModel.EditorBrowsable(System.ComponentModel.EditorBrowsableState.Always),
         System.ComponentModel.DesignerSerializationVisibility(System.ComponentModel.DesignerSerializationVisibility.Visible)>
        Public Overrides Property Text As String
            Get
                Return txtValue.Text
            End Get
            Set(value As String)
                ' Setting the box's text fires its TextChanged, which this control re-raises as
                ' its own TextChanged.
                txtValue.Text = value
            End Set
        End Property

        Public Property [ReadOnly] As Boolean
            Get
                Return txtValue.ReadOnly
            End Get
            Set(value As Boolean)
                txtValue.ReadOnly = value
            End Set
        End Property

        Public Property MaxLength As Integer
            Get
                Return txtValue.MaxLength
            End Get
            Set(value As Integer)
                txtValue.MaxLength = value
            End Set
        End Property

        Public Property CaptionSpacing As Integer
            Get
                Return mintCaptionSpacing
            End Get
            Set(value As Integer)
                mintCaptionSpacing = value
                PerformLayout()
            End Set
        End Property

        Public Property TextboxGridWidth As Integer
            Get
                Return mintTextboxGridWidth
            End Get
            Set(value As Integer)
                mintTextboxGridWidth = value
                PerformLayout()
            End Set
        End Property

        Protected Overrides Sub OnLayout(e As LayoutEventArgs)
            MyBase.OnLayout(e)
            Dim intLeft As Integer = If(lblCaption.Text = String.Empty, 0, lblCaption.PreferredWidth + mintCaptionSpacing)
            ' Example: a caption 37 wide plus a spacing of 4 gives 41; with a grid of 8, 41 / 8 =
            ' 5.125 rounds up to 6, so the box starts at 48. An empty caption gives 0, which stays
            ' 0.
            If mintTextboxGridWidth > 0 Then intLeft = CInt(Math.Ceiling(intLeft / mintTextboxGridWidth)) * mintTextboxGridWidth
            lblCaption.Location = New Point(0, (txtValue.Height - lblCaption.PreferredHeight) \ 2)
            ' The box fills the rest of the width, clamped to 0 when the caption leaves no room.
            txtValue.SetBounds(intLeft, 0, Math.Max(0, ClientSize.Width - intLeft), txtValue.Height)
        End Sub

        Private Sub txtValue_TextChanged(sender As Object, e As EventArgs) Handles txtValue.TextChanged
            OnTextChanged(e)
        End Sub

        Private Sub txtValue_Validating(sender As Object, e As System.ComponentModel.CancelEventArgs) Handles txtValue.Validating
            ' The same CancelEventArgs object is passed on, so a handler of this control's
            ' Validating that sets Cancel also cancels the box's validation.
            OnValidating(e)
        End Sub

    End Class

End Namespace
