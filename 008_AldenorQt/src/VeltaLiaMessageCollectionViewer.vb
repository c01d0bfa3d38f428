' A form that shows the text of a message collection under a heading whose wording and colour
' depend on whether the collection holds errors, warnings or neither. Initialize fills the text
' box, sizes the form, chooses dialog or close-button mode, can switch to a brief view, and
' subscribes to the studio's project events so the viewer closes with the project. The brief and
' details views toggle the buttons and the text box, and mvarShowDisplayButtons carries the
' requested button state across that toggle. SetAlwaysOnTopUntilUserInteracts keeps the form on
' top until its first move, resize or click, and CloseCreatorForm closes another form about one
' second later through a one-shot timer.
Imports Smart.Data.SwData
Imports Microsoft.Office.Interop
Imports System.Windows.Forms
Imports NetMessage = Aldenor.Windows.Forms.SwNetMessage

Imports Aldenor.Types
Imports Aldenor.Diognostics
Imports Aldenor.DS.Core
Imports Aldenor.Utilities
Imports Aldenor.Windows.Forms
Imports System.Diagnostics
Imports Aldenor.Qt.UI.Application

Public Class VeltaLiaMessageCollectionViewer

    Private mvarMessageCollection As Global.Aldenor.Types.SwMessageCollection
    ''' <summary>
    ''' Four slots, indices 0 to 3, indexed directly by the numeric value of the message type, so a
    ''' type value outside that range throws IndexOutOfRangeException.
    ''' </summary>
    Private mvarHeadingMessages(3) As String
    ''' <summary>
    ''' Remembers the button visibility last requested through ShowDisplayButtons, so SetDetailsView
    ''' can restore it after SetBriefView has hidden both buttons.
    ''' </summary>
    Private mvarShowDisplayButtons As Boolean = True
    Private mvarAlwaysOnTopUntilUserInteracts As Boolean

    ''' <summary>
    ''' Added to the heading label's width before the form width is clamped in Initialize.
    ''' </summary>
    Private Const PADDING_WIDTH = 30
    Public Sub New()

        ' This call is required by the Windows Form Designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
        Me.HeadingMessage(Global.Aldenor.Types.SwMessageType.Information) = "Completed Successfully"
        Me.HeadingMessage(Global.Aldenor.Types.SwMessageType.Warning) = "There are Warnings"
        Me.HeadingMessage(Global.Aldenor.Types.SwMessageType.Failure) = "There are Errors"

        ' The brief view hides the Notepad button and shows this one, so it takes the same spot.
        btnShowDetails.Left = btnDisplayInNotepad.Left
        btnShowDetails.Top = btnDisplayInNotepad.Top
    End Sub

    Public Property MessageCollection() As Global.Aldenor.Types.SwMessageCollection
        Get
            Return mvarMessageCollection
        End Get
        Set(ByVal value As Global.Aldenor.Types.SwMessageCollection)
            mvarMessageCollection = value
        End Set
    End Property
    ''' <summary>
    ''' Declared Default, so callers can write viewer(SwMessageType.Warning) = "..." without naming
    ''' the property.
    ''' </summary>
    Default Public Property HeadingMessage(ByVal intMessageType As Global.Aldenor.Types.SwMessageType) As String
        Get
            Return mvarHeadingMessages(intMessageType)
        End Get

        Set(ByVal value As String)
            mvarHeadingMessages(intMessageType) = value
        End Set
    End Property

    Private Property AlwaysOnTopUntilUserInteracts() As Boolean
        Get
            Return mvarAlwaysOnTopUntilUserInteracts
        End Get
        Set(ByVal value As Boolean)
            mvarAlwaysOnTopUntilUserInteracts = value
            ' The window's on-top state is changed on every assignment, so it always matches the
            ' stored flag.
            SwForm.SetAlwaysOnTop(Me, value)
        End Set
    End Property

    Public Sub Initialize(ByVal ml As Global.Aldenor.Types.SwMessageCollection, ByVal strTitleBarText As String, Optional ByVal icon As System.Drawing.Icon = Nothing, Optional ByVal boolAsDialog As Boolean = False, Optional ByVal boolBriefView As Boolean = False)

        Me.Text = strTitleBarText
        If icon IsNot Nothing Then
            Me.Icon = icon
        End If

        Me.MessageCollection = ml
        rtfResults.Text = ml.GetMessageLog(False, vbCrLf)

        'change heading color
        If ml.ErrorCount() > 0 Then
            ' Errors take priority, so a collection with both errors and warnings shows the
            ' failure heading; warnings also use red, and only the success case turns blue.
            lblResultHeader.Text = Me.HeadingMessage(Global.Aldenor.Types.SwMessageType.Failure)
            lblResultHeader.ForeColor = System.Drawing.Color.Red
        ElseIf ml.WarningCount > 0 Then
            lblResultHeader.Text = Me.HeadingMessage(Global.Aldenor.Types.SwMessageType.Warning)
            lblResultHeader.ForeColor = System.Drawing.Color.Red
        Else

            lblResultHeader.Text = Me.HeadingMessage(Global.Aldenor.Types.SwMessageType.Information)

            'don't change the color if an alert is displayed
            If boolBriefView = False Then
                lblResultHeader.ForeColor = System.Drawing.Color.Blue
            End If
        End If

        ' Clamps the width to 455..750: a 300-wide label gives 330, which rises to 455; a 500-wide
        ' label gives 530; an 800-wide label gives 830, which falls to 750.
        Me.Width = Math.Min(Math.Max(455, lblResultHeader.Width + PADDING_WIDTH), 750)

        'dialog or close button
        If boolAsDialog Then
            ' In dialog mode OK is shown, Close becomes Cancel and the title-bar control box is
            ' removed.
            btnOK.Visible = True
            btnClose.Text = "Cancel"
            Me.ControlBox = False
        Else
            btnOK.Visible = False
            btnClose.Text = "Close"
        End If

        ' Without a supplied icon, the studio form's icon is used when a studio form exists.
        If icon IsNot Nothing Then
            Me.Icon = icon
        ElseIf VeltaLiaGlobals.Current.StudioForm IsNot Nothing Then
            Me.Icon = VeltaLiaGlobals.Current.StudioForm.Icon
        End If

        ' Runs after the width is set, so the brief view only changes the height, the border and
        ' which controls are visible.
        If boolBriefView Then
            Me.SetBriefView()
        End If

        ' Windows listener
        If VeltaLiaGlobals.Current.IStudioForm IsNot Nothing Then
            ' Both handlers are removed again in the FormClosed handler.
            AddHandler VeltaLiaGlobals.Current.IStudioForm.ProjectClosing, AddressOf StudioForm_ProjectClosing
            AddHandler VeltaLiaGlobals.Current.IStudioForm.ProjectClosed, AddressOf StudioForm_ProjectClosed
        End If

        btnOK.Select()
    End Sub


    ''' <summary>
    ''' Closing the project closes this viewer, which raises FormClosed and detaches these handlers.
    ''' </summary>
    Private Sub StudioForm_ProjectClosing(ByVal sender As Object, ByVal e As FormClosingEventArgs)
        ' Close
        Me.Close()
    End Sub

    Private Sub StudioForm_ProjectClosed(ByVal sender As Object, ByVal e As FormClosedEventArgs)

    End Sub

    ''' <summary>
    ''' Detaching prevents the studio form from holding a reference to the closed viewer and calling
    ''' Close on it again.
    ''' </summary>
    Private Sub VeltaLiaMessageCollectionViewer_FormClosed(ByVal sender As Object, ByVal e As FormClosedEventArgs) Handles Me.FormClosed
        If VeltaLiaGlobals.Current.IStudioForm IsNot Nothing Then
            RemoveHandler VeltaLiaGlobals.Current.IStudioForm.ProjectClosing, AddressOf StudioForm_ProjectClosing
            RemoveHandler VeltaLiaGlobals.Current.IStudioForm.ProjectClosed, AddressOf StudioForm_ProjectClosed
        End If
    End Sub

    Public Sub SetAlwaysOnTopUntilUserInteracts()
        AlwaysOnTopUntilUserInteracts = True
    End Sub

    Private Sub btnDisplayInExcel_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnDisplayInExcel.Click
        MessageCollection.ToExcel("", False, True, False)
    End Sub

    Private Sub btnDisplayInNotepad_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnDisplayInNotepad.Click
        MessageCollection.ShowMessageLog("", "", False, "Display Messages", False)
    End Sub

    Private Sub btnClose_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnClose.Click
        Me.Close()
    End Sub

    Public Property ShowDisplayInNotepadButton() As Boolean
        Get
            Return btnDisplayInNotepad.Visible
        End Get
        Set(ByVal value As Boolean)
            btnDisplayInNotepad.Visible = value
        End Set
    End Property

    Public Property ShowDisplayInExcelButton() As Boolean
        Get
            Return btnDisplayInExcel.Visible
        End Get
        Set(ByVal value As Boolean)
            btnDisplayInExcel.Visible = value
        End Set
    End Property

    ''' <summary>
    ''' Sets both buttons and records the value for SetDetailsView.
    ''' </summary>
    Public WriteOnly Property ShowDisplayButtons() As Boolean
        Set(ByVal value As Boolean)
            ShowDisplayInNotepadButton = value
            ShowDisplayInExcelButton = value
            mvarShowDisplayButtons = value
        End Set
    End Property

    ''' <summary>
    ''' Hides the buttons through the individual properties rather than ShowDisplayButtons, so
    ''' mvarShowDisplayButtons keeps the value the caller last asked for.
    ''' </summary>
    Public Sub SetBriefView()

        MyBase.FormBorderStyle = Global.System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.Height = 130

        ShowDisplayInNotepadButton = False
        ShowDisplayInExcelButton = False
        btnShowDetails.Visible = True
        rtfResults.Visible = False
    End Sub
    Public Sub SetDetailsView()
        Me.FormBorderStyle = Global.System.Windows.Forms.FormBorderStyle.Sizable
        Me.Height = 460
        ' For example, if ShowDisplayButtons was set to False before the brief view, both buttons
        ' stay hidden here.
        Me.ShowDisplayButtons = mvarShowDisplayButtons
        btnShowDetails.Visible = False
        rtfResults.Visible = True
    End Sub

    Private Sub btnShowDetails_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnShowDetails.Click
        SetDetailsView()
    End Sub

    Private Sub VeltaLiaMessageCollectionViewer_Move(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Move
        ' The first move, resize or click drops the on-top state, and the check stops
        ' SetAlwaysOnTop from being called again on later events.
        If AlwaysOnTopUntilUserInteracts Then
            Debug.Print("Not on top: _Move")
            AlwaysOnTopUntilUserInteracts = False
        End If

    End Sub

    Private Sub VeltaLiaMessageCollectionViewer_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Resize
        If AlwaysOnTopUntilUserInteracts Then
            Debug.Print("Not on top: _Resize")
            AlwaysOnTopUntilUserInteracts = False
        End If

    End Sub

    Private Sub VeltaLiaMessageCollectionViewer_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Click
        If AlwaysOnTopUntilUserInteracts Then
            Debug.Print("Not on top: _Click")
            AlwaysOnTopUntilUserInteracts = False
        End If

    End Sub

    Private WithEvents mvarCloseCreatorForm_Timer As System.Windows.Forms.Timer
    Private mvarCloseCreatrorForm_Form As System.Windows.Forms.Form
    ''' <summary>
    ''' Keeps the form and starts a 1000 ms timer; the form is closed on the first tick, not during
    ''' this call.
    ''' </summary>
    Public Sub CloseCreatorForm(ByVal frm As System.Windows.Forms.Form)
        mvarCloseCreatrorForm_Form = frm
        mvarCloseCreatorForm_Timer = New System.Windows.Forms.Timer
        mvarCloseCreatorForm_Timer.Interval = 1000
        mvarCloseCreatorForm_Timer.Start()


    End Sub

    Private Sub mvarCloseCreatorForm_Timer_Tick(ByVal sender As Object, ByVal e As System.EventArgs) Handles mvarCloseCreatorForm_Timer.Tick

        ' The timer is stopped and disposed before the form is closed, so the tick runs only once.
        mvarCloseCreatorForm_Timer.Stop()
        mvarCloseCreatorForm_Timer.Dispose()
        mvarCloseCreatorForm_Timer = Nothing

        If mvarCloseCreatrorForm_Form IsNot Nothing Then
            mvarCloseCreatrorForm_Form.Close()
        End If

        mvarCloseCreatrorForm_Form = Nothing


    End Sub

    End Class
