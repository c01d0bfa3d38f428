' Stand-in for the PowerPacks LineShape: a straight line between two points of its ShapeContainer.
Imports System.Drawing
Imports System.Drawing.Drawing2D

Public Class LineShape
    Inherits Shape

    ''' <summary>
    ''' Only the four coordinates are kept, whereas the PowerPacks LineShape also exposes the two
    ''' ends as StartPoint and EndPoint.
    ''' </summary>
    Private mvarX1, mvarY1, mvarX2, mvarY2 As Integer

    Public Sub New()
    End Sub

    Public Sub New(ByVal x1 As Integer, ByVal y1 As Integer, ByVal x2 As Integer, ByVal y2 As Integer)
        mvarX1 = x1 : mvarY1 = y1 : mvarX2 = x2 : mvarY2 = y2
    End Sub

    Public Property X1 As Integer
        Get
            Return mvarX1
        End Get
        Set(ByVal value As Integer)
            mvarX1 = value : Invalidate()
        End Set
    End Property

    Public Property Y1 As Integer
        Get
            Return mvarY1
        End Get
        Set(ByVal value As Integer)
            mvarY1 = value : Invalidate()
        End Set
    End Property

    Public Property X2 As Integer
        Get
            Return mvarX2
        End Get
        Set(ByVal value As Integer)
            mvarX2 = value : Invalidate()
        End Set
    End Property

    Public Property Y2 As Integer
        Get
            Return mvarY2
        End Get
        Set(ByVal value As Integer)
            mvarY2 = value : Invalidate()
        End Set
    End Property

    Friend Overrides Sub Draw(ByVal g As Graphics, ByVal boolSelected As Boolean)
        Using pen As New Pen(BorderColor, BorderWidth)
            If boolSelected Then pen.DashStyle = DashStyle.Dot
            g.DrawLine(pen, mvarX1, mvarY1, mvarX2, mvarY2)
        End Using
    End Sub

    ''' <summary>True within half the width plus 3 pixels of the line.</summary>
    Friend Overrides Function HitTest(ByVal x As Integer, ByVal y As Integer) As Boolean
        Dim dx As Double = mvarX2 - mvarX1, dy As Double = mvarY2 - mvarY1
        Dim len2 As Double = dx * dx + dy * dy
        Dim t As Double = If(len2 = 0, 0, Math.Max(0, Math.Min(1, ((x - mvarX1) * dx + (y - mvarY1) * dy) / len2)))
        Dim px As Double = mvarX1 + t * dx - x, py As Double = mvarY1 + t * dy - y
        Return Math.Sqrt(px * px + py * py) <= BorderWidth / 2 + 3
    End Function
End Class
