' Extends the WinForms TreeView with an insertion bar drawn straight onto the control, flicker
' suppression, and typed access to the selected and first node. TurnIBarOn stores the rectangle,
' which erases any previous bar, then sets the flag, which draws the new bar. WndProc redraws the
' bar after every paint so normal painting does not wipe it out. Background erases are dropped,
' and left double-clicks go to OnDoubleClick without native handling.
Option Explicit On
Option Strict On
Option Compare Binary

Namespace UI.Tree

    Public Class VeltaLiaTreeView
        Inherits System.Windows.Forms.TreeView


        Public Sub New()
            MyBase.New()
            MyBase.UpdateStyles()
        End Sub

#Region "DrawIBar"
        Private mvarDrawIBar As Boolean
        Private mvarIBarRectangle As New System.Drawing.Rectangle

        Public Sub TurnIBarOn(ByVal rect As System.Drawing.Rectangle)
            Me.IBarRectangle = rect
            Me.DrawIBar = True
        End Sub

        Public Sub TurnIBarOff()
            Me.DrawIBar = False
        End Sub

        Private Property DrawIBar() As Boolean
            Get
                Return Me.mvarDrawIBar
            End Get
            Set(ByVal Value As Boolean)
                Me.mvarDrawIBar = Value
                Me.DoDrawIBar(Value)
            End Set
        End Property

        Private Property IBarRectangle() As System.Drawing.Rectangle
            Get
                Return Me.mvarIBarRectangle
            End Get
            Set(ByVal Value As System.Drawing.Rectangle)
                ' Moving the bar first repaints the old one in white; the Width check skips the
                ' initial empty rectangle.
                If Me.mvarIBarRectangle.Width > 0 Then
                    Me.DoDrawIBar(False)
                End If
                Me.mvarIBarRectangle = Value
            End Set
        End Property

        ''' <summary>
        ''' Draws a horizontal line from X to X + Width at Y, with short vertical ticks at each end:
        ''' two pixels either side on the outer column and one pixel on the column just inside. For
        ''' X 10, Y 50 and Width 100, the line runs from 10 to 110 and the ticks sit at columns 10,
        ''' 11, 109 and 110. Erasing repaints the same pixels white, which hides the bar only on a
        ''' white background.
        ''' </summary>
        Private Sub DoDrawIBar(ByVal boolDraw As Boolean)
            Dim intX1 As Integer = Me.IBarRectangle.X
            Dim intX2 As Integer = Me.IBarRectangle.X + Me.IBarRectangle.Width
            Dim intY As Integer = Me.IBarRectangle.Y

            Dim g As System.Drawing.Graphics = MyBase.CreateGraphics()
            ' IIf returns Object, so the pen needs CType under Option Strict.
            Dim p As System.Drawing.Pen = CType(IIf(boolDraw, System.Drawing.Pens.Black, System.Drawing.Pens.White), System.Drawing.Pen)

            g.DrawLine(p, intX1, intY, intX2, intY)

            g.DrawLine(p, intX1 + 1, intY - 1, intX1 + 1, intY + 1)
            g.DrawLine(p, intX1, intY - 2, intX1, intY + 2)

            g.DrawLine(p, intX2, intY - 2, intX2, intY + 2)
            g.DrawLine(p, intX2 - 1, intY - 1, intX2 - 1, intY + 1)
            g.Dispose()
        End Sub

#End Region

#Region "Monkey around with Base TreeView properites"

        Public Shadows Property DrawMode() As System.Windows.Forms.TreeViewDrawMode
            Get
                Return MyBase.DrawMode
            End Get
            Set(ByVal Value As System.Windows.Forms.TreeViewDrawMode)
                MyBase.DrawMode = Value
                ' Every DrawMode assignment also turns ResizeRedraw off.
                MyBase.ResizeRedraw = False
            End Set
        End Property

        ' For flicker free painting.
        Private Const WM_ERASEBKGND As Integer = 20
        Private Const WM_PAINT As Integer = 15
        Private Const WM_LBUTTONDBLCLK As Integer = 515

        Protected Overrides Sub WndProc(ByRef m As System.Windows.Forms.Message)
            Select Case m.Msg
                ' Zeroing the message without passing it to the base drops it, so the background
                ' is never erased before painting.
                Case WM_ERASEBKGND
                    ' For flicker free painting. Do not erase background.
                    m.Msg = 0
                Case WM_PAINT
                    MyBase.WndProc(m)
                    ' The bar is drawn outside the paint cycle, so it must be redrawn after each
                    ' base paint while the flag is on.
                    If Me.DrawIBar = True Then
                        Me.DoDrawIBar(True)
                    End If

                ' The base never sees the double-click, so native handling such as toggling
                ' expansion does not run; only the DoubleClick event is raised.
                Case WM_LBUTTONDBLCLK
                    m.Msg = 0
                    OnDoubleClick(New System.EventArgs)
                Case Else
                    MyBase.WndProc(m)
            End Select
        End Sub

#End Region

#Region "SelectedNode (and that type)"

        ''' <summary>
        ''' CType throws InvalidCastException if the selected node is a plain TreeNode.
        ''' </summary>
        Public ReadOnly Property VeltaLiaSelectedNode() As VeltaLiaTreeNode
            Get
                If Me.SelectedNode Is Nothing Then Return Nothing Else Return CType(Me.SelectedNode, VeltaLiaTreeNode)
            End Get
        End Property

        Public ReadOnly Property RootNode() As VeltaLiaTreeNode
            Get
                ' The first top-level node counts as the root; returns Nothing when the tree is
                ' empty.
                If Me.Nodes.Count = 0 Then Return Nothing Else Return CType(Me.Nodes.Item(0), VeltaLiaTreeNode)
            End Get
        End Property

#End Region

    End Class

End Namespace
