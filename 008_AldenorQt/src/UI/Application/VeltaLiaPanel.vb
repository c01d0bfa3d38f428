' Titled container panel: a title label across the top holds a close button, and the panel
' recolors them and switches the button image as focus enters or leaves. Mouse-downs on direct
' children ask for focus on the panel. OnEnter and OnLeave then apply the selected or unselected
' colors and set PanelSelectMode. That mode picks the image-key prefix that the button handlers
' extend on hover and press. OnLayout turns Fill-docked children into anchored controls placed
' below the title, and clicking the button raises CloseClick.
Imports System.ComponentModel

Namespace UI.Application

    Public Class VeltaLiaPanel
        Inherits VeltaLiaBorderPanel
        Private WithEvents lblTitle As Label
        Private WithEvents btnClose As Button
        Private imgList As ImageList

        ''' <summary>
        ''' Colors start at these defaults and the constructor paints the title with the unselected
        ''' pair; later changes through the color properties are only stored, and show up on the
        ''' next OnEnter or OnLeave.
        ''' </summary>
        Private mvarSelectedBackColor As Color = Color.Blue
        Private mvarSelectedForeColor As Color = Color.White
        Private mvarUnselectedBackColor As Color = Color.Silver
        Private mvarUnselectedForeColor As Color = Color.Black
        Private mvarSelectMode As VeltaLiaPanelSelectMode = VeltaLiaPanelSelectMode.Unselected
        Private mvarShowButton As Boolean = True

        Public Event CloseClick(ByVal sender As Object, ByVal e As System.EventArgs)

        ''' <summary>
        ''' When True, OnEnter and OnLeave leave colors and PanelSelectMode as they are.
        ''' </summary>
        Private mvarIgnoreFocus As Boolean = False

        Public Sub New()
            MyBase.New()

            lblTitle = New Label
            lblTitle.Text = "Title"
            lblTitle.BackColor = mvarUnselectedBackColor
            lblTitle.ForeColor = mvarUnselectedForeColor
            lblTitle.Height = 16
            lblTitle.Anchor = AnchorStyles.Left Or AnchorStyles.Top Or AnchorStyles.Right
            lblTitle.Width = Me.Width - 10
            ' The title sits 1px in from the top-left corner; OnLayout later resets its width to
            ' the panel width minus 2, leaving 1px on each side.
            lblTitle.Location = New Point(1, 1)
            lblTitle.TextAlign = ContentAlignment.MiddleLeft
            Me.Controls.Add(lblTitle)
            ' Sent to the back of the z-order so children added later are stacked above it.
            lblTitle.SendToBack()

            btnClose = New Button
            btnClose.Anchor = AnchorStyles.Right Or AnchorStyles.Top
            btnClose.BackColor = mvarUnselectedBackColor
            btnClose.FlatAppearance.BorderSize = 0
            btnClose.FlatAppearance.MouseDownBackColor = mvarUnselectedBackColor
            btnClose.FlatAppearance.MouseOverBackColor = mvarUnselectedBackColor
            btnClose.FlatStyle = FlatStyle.Flat
            ' The button is a child of the title label, so this position is in label coordinates;
            ' with the right/top anchor it keeps its distance from the label's right edge as
            ' OnLayout widens the label.
            btnClose.Location = New Point(lblTitle.Width - 20, 0)
            btnClose.Name = "btnClose"
            btnClose.Size = New Size(16, 16)
            btnClose.UseVisualStyleBackColor = False
            btnClose.Visible = ShowButton

            If Me.DesignMode Then
                btnClose.Text = "X"
            End If

            ' Because it is the label's child, the button's MouseDown is not hooked by
            ' OnControlAdded, which sees only controls added to the panel itself.
            lblTitle.Controls.Add(btnClose)

            ' The mode starts Unselected, so the initial key is "CloseUnselect"; the assigned
            ' ImageList has to provide it.
            btnClose.ImageKey = Me.ImagePrefix
        End Sub

        Public Property IgnoreFocus() As Boolean
            Get
                Return mvarIgnoreFocus
            End Get
            Set(ByVal value As Boolean)
                mvarIgnoreFocus = value
            End Set
        End Property

        Public Property ShowButton() As Boolean
            Get
                Return mvarShowButton
            End Get
            Set(ByVal Value As Boolean)
                mvarShowButton = Value
                btnClose.Visible = Value
            End Set
        End Property

        Public Property SelectedBackColor() As Color
            Get
                Return mvarSelectedBackColor
            End Get
            Set(ByVal Value As Color)
                mvarSelectedBackColor = Value
            End Set
        End Property

        Public Property SelectedForeColor() As Color
            Get
                Return mvarSelectedForeColor
            End Get
            Set(ByVal Value As Color)
                mvarSelectedForeColor = Value
            End Set
        End Property

        Public Property UnselectedBackColor() As Color
            Get
                Return mvarUnselectedBackColor
            End Get
            Set(ByVal Value As Color)
                mvarUnselectedBackColor = Value
            End Set
        End Property

        Public Property UnselectedForeColor() As Color
            Get
                Return mvarUnselectedForeColor
            End Get
            Set(ByVal Value As Color)
                mvarUnselectedForeColor = Value
            End Set
        End Property

        Public ReadOnly Property ImagePrefix() As String
            Get
                ' Base image key for the current mode; the button handlers append "_Selected" on
                ' hover and "_Click" on press, so the selected state needs, e.g., "CloseSelect",
                ' "CloseSelect_Selected" and "CloseSelect_Click" in the ImageList. Any mode other
                ' than the two named falls back to "Close".
                Select Case Me.PanelSelectMode
                    Case VeltaLiaPanelSelectMode.Selected
                        Return "CloseSelect"
                    Case VeltaLiaPanelSelectMode.Unselected
                        Return "CloseUnselect"
                    Case Else
                        Return "Close"
                End Select
            End Get
        End Property

        Public Property PanelSelectMode() As VeltaLiaPanelSelectMode
            Get
                Return mvarSelectMode
            End Get
            Set(ByVal Value As VeltaLiaPanelSelectMode)
                mvarSelectMode = Value
                ' Refreshing the key here drops any hover or press suffix, so the image follows
                ' the new mode immediately.
                btnClose.ImageKey = Me.ImagePrefix
            End Set
        End Property

        Public Property Title() As String
            Get
                Return lblTitle.Text
            End Get
            Set(ByVal Value As String)
                lblTitle.SuspendLayout()
                lblTitle.Text = Value
                lblTitle.ResumeLayout()
            End Set
        End Property

        Public Property ImageList() As ImageList
            Get
                Return imgList
            End Get
            Set(ByVal Value As ImageList)
                imgList = Value
                ' Image keys set on the button are resolved against this list.
                btnClose.ImageList = imgList
            End Set
        End Property

        Protected Sub ctl_Focused(ByVal sender As Object, ByVal e As MouseEventArgs)
            ' Wired by OnControlAdded to MouseDown of each direct child, so a click on the title
            ' or the content asks for focus on the panel, which can then raise Enter and the
            ' selected colors.
            Me.Focus()
        End Sub

        Protected Overrides Sub OnControlAdded(ByVal e As ControlEventArgs)
            MyBase.OnControlAdded(e)
            ' Runs for every control added directly to the panel, including the title label from
            ' the constructor.
            AddHandler e.Control.MouseDown, AddressOf ctl_Focused
        End Sub

        Protected Overrides Sub OnEnter(ByVal e As System.EventArgs)
            MyBase.OnEnter(e)

            ' Entering the panel or any child applies the selected pair to the title and the
            ' button, including the button's hover and press backgrounds so the flat button blends
            ' with the title; setting PanelSelectMode then swaps the image key.
            If Not Me.IgnoreFocus Then
                lblTitle.BackColor = mvarSelectedBackColor
                lblTitle.ForeColor = mvarSelectedForeColor
                btnClose.BackColor = mvarSelectedBackColor
                btnClose.FlatAppearance.MouseDownBackColor = mvarSelectedBackColor
                btnClose.FlatAppearance.MouseOverBackColor = mvarSelectedBackColor
                Me.PanelSelectMode = VeltaLiaPanelSelectMode.Selected
            End If
        End Sub

        Protected Overrides Sub OnLeave(ByVal e As System.EventArgs)
            MyBase.OnLeave(e)

            ' Mirror of OnEnter: restores the unselected colors and mode once focus leaves the
            ' panel and all its children.
            If Not Me.IgnoreFocus Then
                lblTitle.BackColor = mvarUnselectedBackColor
                lblTitle.ForeColor = mvarUnselectedForeColor
                btnClose.BackColor = mvarUnselectedBackColor
                btnClose.FlatAppearance.MouseDownBackColor = mvarUnselectedBackColor
                btnClose.FlatAppearance.MouseOverBackColor = mvarUnselectedBackColor
                Me.PanelSelectMode = VeltaLiaPanelSelectMode.Unselected
            End If
        End Sub

        Protected Overrides Sub OnLayout(ByVal levent As System.Windows.Forms.LayoutEventArgs)
            Dim c As Control

            For Each c In MyBase.Controls
                If Not lblTitle.Equals(c) Then
                    ' A Fill-docked child would cover the title, so it is undocked and anchored on
                    ' all sides in the area below it. Example: in a 200x300 panel with the 16px
                    ' title, the child is placed at (0,16) and sized 200x283. Since Dock becomes
                    ' None, each child is converted only once.
                    If c.Dock = DockStyle.Fill Then
                        c.Dock = DockStyle.None
                        c.Anchor = AnchorStyles.Left Or AnchorStyles.Right Or AnchorStyles.Top Or AnchorStyles.Bottom
                        c.Height = Me.Height - (lblTitle.Height + 1)
                        c.Width = Me.Width
                        c.Location = New Point(0, lblTitle.Height)
                    End If
                Else
                    ' Keeps the title 2px narrower than the panel; the check skips resizing when
                    ' the width already matches.
                    If lblTitle.Width <> Me.Width - 2 Then
                        lblTitle.Width = Me.Width - 2
                    End If
                End If
            Next

            ' Base layout runs after the adjustments, so it works from the updated bounds and
            ' anchors.
            MyBase.OnLayout(levent)
        End Sub

        Private Sub btnClose_MouseEnter(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnClose.MouseEnter
            btnClose.ImageKey = Me.ImagePrefix & "_Selected"
        End Sub

        Private Sub btnClose_MouseLeave(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnClose.MouseLeave
            btnClose.ImageKey = Me.ImagePrefix
        End Sub

        Private Sub btnClose_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles btnClose.MouseDown
            btnClose.ImageKey = Me.ImagePrefix & "_Click"
        End Sub

        Private Sub btnClose_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnClose.Click
            ' The panel, not the button, is passed as sender; the key is reset after handlers run,
            ' using whatever mode they leave.
            RaiseEvent CloseClick(Me, e)
            btnClose.ImageKey = Me.ImagePrefix
        End Sub

#Region " WndProc "

        Private Const WM_ERASEBKGND As Integer = 20
        Private Const WM_PAINT As Integer = 15
        Private Const WM_LBUTTONDBLCLK As Integer = 515

        Protected Overrides Sub WndProc(ByRef m As Message)
            ' In design mode all messages go to the base. At run time WM_ERASEBKGND is dropped
            ' without reaching the base, so the background is not erased before painting; every
            ' other message passes through.
            If Me.DesignMode Then
                MyBase.WndProc(m)
            Else
                Select Case m.Msg
                    Case WM_ERASEBKGND
                        m.Msg = 0
                    Case Else
                        MyBase.WndProc(m)
                End Select
            End If
        End Sub

#End Region
    End Class
End Namespace
