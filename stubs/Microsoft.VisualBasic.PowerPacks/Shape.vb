' Stand-in for the PowerPacks Shape: the base of the shapes a ShapeContainer draws.
Imports System.Drawing
Imports System.Windows.Forms

Public MustInherit Class Shape
    Implements IDisposable

    Private mvarContainer As ShapeContainer
    Private mvarBorderColor As Color = SystemColors.WindowText
    Private mvarBorderWidth As Integer = 1
    Private mvarVisible As Boolean = True

    ''' <summary>
    ''' KeyDown is the only event declared here, whereas the PowerPacks Shape also raises click,
    ''' mouse and focus events.
    ''' </summary>
    Public Event KeyDown As KeyEventHandler

    Public Property Tag As Object

    Public Property Parent As ShapeContainer
        Get
            Return mvarContainer
        End Get
        Set(ByVal value As ShapeContainer)
            If value Is mvarContainer Then Return
            If mvarContainer IsNot Nothing Then mvarContainer.Shapes.Remove(Me)
            If value IsNot Nothing Then value.Shapes.Add(Me)
        End Set
    End Property

    Public Property BorderColor As Color
        Get
            Return mvarBorderColor
        End Get
        Set(ByVal value As Color)
            mvarBorderColor = value
            Invalidate()
        End Set
    End Property

    Public Property BorderWidth As Integer
        Get
            Return mvarBorderWidth
        End Get
        Set(ByVal value As Integer)
            mvarBorderWidth = value
            Invalidate()
        End Set
    End Property

    Public Property Visible As Boolean
        Get
            Return mvarVisible
        End Get
        Set(ByVal value As Boolean)
            mvarVisible = value
            Invalidate()
        End Set
    End Property

    Public Sub Invalidate()
        If mvarContainer IsNot Nothing Then mvarContainer.Redraw()
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        Parent = Nothing
    End Sub

    Friend Sub SetContainer(ByVal container As ShapeContainer)
        mvarContainer = container
    End Sub

    Friend Sub RaiseKeyDown(ByVal e As KeyEventArgs)
        RaiseEvent KeyDown(Me, e)
    End Sub

    ''' <summary>Draws the shape in the container's coordinates; a selected shape gets a dotted outline.</summary>
    Friend MustOverride Sub Draw(ByVal g As Graphics, ByVal boolSelected As Boolean)

    Friend MustOverride Function HitTest(ByVal x As Integer, ByVal y As Integer) As Boolean
End Class
