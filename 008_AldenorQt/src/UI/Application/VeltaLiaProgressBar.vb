' Progress bar drawn entirely in OnPaint from a Double Value against a Double Maximum, with
' optional centered text; each property setter calls Refresh so the bar repaints at once.
Namespace UI.Application
    Public Class VeltaLiaProgressBar
        Inherits Control

        Private mvarMinimum As Double
        Private mvarMaximum As Double
        Private mvarValue As Double

        Public Property Minimum() As Double
            Get
                Return mvarMinimum
            End Get
            Set(ByVal Value As Double)
                mvarMinimum = Value

                Me.Refresh()
            End Set
        End Property

        Public Property Maximum() As Double
            Get
                Return mvarMaximum
            End Get
            Set(ByVal Value As Double)
                mvarMaximum = Value

                Me.Refresh()
            End Set
        End Property

        Public Property Value() As Double
            Get
                Return mvarValue
            End Get
            Set(ByVal Value As Double)
                mvarValue = Value

                Me.Refresh()
            End Set
        End Property

        Public Sub New()
            MyBase.New()
        End Sub

        Protected Overrides Sub OnPaint(ByVal e As System.Windows.Forms.PaintEventArgs)
            MyBase.OnPaint(e)

            If Not Me.DesignMode Then
                Dim rBase As Rectangle = Me.ClientRectangle
                ' Shrinking by 1px keeps the right and bottom edges of the DrawRectangle outline
                ' inside the client area.
                rBase.Width -= 1
                rBase.Height -= 1

                Dim b As Brush = New SolidBrush(BackColor)
                e.Graphics.FillRectangle(b, rBase)

                Dim dblPercent As Double = 0
                ' The fill fraction is Value/Maximum clamped to 0..1, and stays 0 when Maximum is
                ' zero or negative. Example: a 101px-wide control gives a 100px rBase; Value 25
                ' with Maximum 100 fills 25px, and Value 150 fills all 100px.
                If Maximum > 0 Then
                    dblPercent = Math.Min(Math.Max((Value / Maximum), 0), 1)
                End If

                Dim rBar As Rectangle = rBase
                rBar.Width = CInt(rBar.Width * dblPercent)

                Dim b2 As Brush = New SolidBrush(Me.ForeColor)
                e.Graphics.FillRectangle(b2, rBar)

                e.Graphics.DrawRectangle(Pens.Black, rBase)

                ' Text is drawn last, in black and centered, over both the filled and the empty
                ' part.
                If Me.Text <> String.Empty Then
                    Dim sf As New StringFormat
                    sf.Alignment = StringAlignment.Center
                    sf.LineAlignment = StringAlignment.Center

                    e.Graphics.DrawString(Me.Text, Me.Font, Brushes.Black, rBase, sf)
                    sf.Dispose()
                End If

                b.Dispose()
                b2.Dispose()
            Else
                ' In design mode only the clip rectangle is filled with BackColor and outlined; no
                ' bar or text is drawn.
                Dim rBase As Rectangle = e.ClipRectangle
                rBase.Width -= 1
                rBase.Height -= 1

                Dim b As Brush = New SolidBrush(BackColor)
                e.Graphics.FillRectangle(b, rBase)
                e.Graphics.DrawRectangle(Pens.Black, rBase)

                b.Dispose()
            End If
        End Sub

    End Class
End Namespace
