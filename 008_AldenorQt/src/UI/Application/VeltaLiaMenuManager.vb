' Keeps cut, copy, paste and delete toolbar buttons and menu items in step with whichever
' IVeltaLiaMenuContext is current, through one lazily created shared instance. Each control setter
' attaches the control's Click to the matching handler. That handler asks the current context to
' perform the action and shows any error text it returns. Assigning a non-null CurrentMenuContext
' enables or disables each button and menu item pair from the context's Can* answers.
' ResetCurrentContext clears the context and disables all of them. All eight controls have to be
' assigned before a context is set or reset, since both paths touch each one.
Imports System.Windows.Forms
Imports Aldenor.Windows.Forms

Namespace UI.Application
Public Class VeltaLiaMenuManager
#Region ".: Members :."

    Private WithEvents mvarCutMenuItem As ToolStripMenuItem
    Private WithEvents mvarCopyMenuItem As ToolStripMenuItem
    Private WithEvents mvarPasteMenuItem As ToolStripMenuItem
    Private WithEvents mvarDeleteMenuItem As ToolStripMenuItem
    Private WithEvents mvarCutButton As ToolStripButton
    Private WithEvents mvarCopyButton As ToolStripButton
    Private WithEvents mvarPasteButton As ToolStripButton
    Private WithEvents mvarDeleteButton As ToolStripButton

    Private mvarCurrentContext As IVeltaLiaMenuContext
    ''' <summary>
    ''' Backing field for the shared instance returned by MenuManager.
    ''' </summary>
    Private Shared mvarMenuManager As VeltaLiaMenuManager

#End Region

#Region ".: Properties :."

    ''' <summary>
    ''' Creates the instance on first access and returns that same instance on every later call.
    ''' </summary>
    Public Shared ReadOnly Property MenuManager() As VeltaLiaMenuManager
        Get
            If mvarMenuManager Is Nothing Then
                mvarMenuManager = New VeltaLiaMenuManager
            End If

            Return mvarMenuManager
        End Get
    End Property

    Public Property CutButton() As ToolStripButton
        Get
            Return mvarCutButton
        End Get
        Set(ByVal value As ToolStripButton)
            mvarCutButton = value
            ' Each assignment adds a Click handler. Assigning Nothing stores it without wiring,
            ' and handlers attached to a control assigned earlier stay attached.
            If value IsNot Nothing Then AddHandler mvarCutButton.Click, AddressOf Me.Cut_Clicked
        End Set
    End Property

    Public Property CutMenuItem() As ToolStripMenuItem
        Get
            Return mvarCutMenuItem
        End Get
        Set(ByVal value As ToolStripMenuItem)
            mvarCutMenuItem = value
            If value IsNot Nothing Then AddHandler mvarCutMenuItem.Click, AddressOf Me.Cut_Clicked
        End Set
    End Property

    Public Property CopyButton() As ToolStripButton
        Get
            Return mvarCopyButton
        End Get
        Set(ByVal value As ToolStripButton)
            mvarCopyButton = value
            If value IsNot Nothing Then AddHandler mvarCopyButton.Click, AddressOf Me.Copy_Clicked
        End Set
    End Property
    Public Property CopyMenuItem() As ToolStripMenuItem
        Get
            Return mvarCopyMenuItem
        End Get
        Set(ByVal value As ToolStripMenuItem)
            mvarCopyMenuItem = value
            If value IsNot Nothing Then AddHandler mvarCopyMenuItem.Click, AddressOf Me.Copy_Clicked
        End Set
    End Property

    Public Property PasteButton() As ToolStripButton
        Get
            Return mvarPasteButton
        End Get
        Set(ByVal value As ToolStripButton)
            mvarPasteButton = value
            If value IsNot Nothing Then AddHandler mvarPasteButton.Click, AddressOf Me.Paste_Clicked
        End Set
    End Property
    Public Property PasteMenuItem() As ToolStripMenuItem
        Get
            Return mvarPasteMenuItem
        End Get
        Set(ByVal value As ToolStripMenuItem)
            mvarPasteMenuItem = value
            If value IsNot Nothing Then AddHandler mvarPasteMenuItem.Click, AddressOf Me.Paste_Clicked
        End Set
    End Property

    Public Property DeleteButton() As ToolStripButton
        Get
            Return mvarDeleteButton
        End Get
        Set(ByVal value As ToolStripButton)
            mvarDeleteButton = value
            If value IsNot Nothing Then AddHandler mvarDeleteButton.Click, AddressOf Me.Delete_Clicked
        End Set
    End Property
    Public Property DeleteMenuItem() As ToolStripMenuItem
        Get
            Return mvarDeleteMenuItem
        End Get
        Set(ByVal value As ToolStripMenuItem)
            mvarDeleteMenuItem = value
            If value IsNot Nothing Then AddHandler mvarDeleteMenuItem.Click, AddressOf Me.Delete_Clicked
        End Set
    End Property


    ''' <summary>
    ''' Setting Nothing only clears the field and leaves the controls' Enabled state unchanged;
    ''' ResetCurrentContext is what disables them.
    ''' </summary>
    Public Property CurrentMenuContext() As IVeltaLiaMenuContext
        Get
            Return mvarCurrentContext
        End Get
        Set(ByVal value As IVeltaLiaMenuContext)
            mvarCurrentContext = value
            If value IsNot Nothing Then
                SetCurrentMenuContext()
            End If
        End Set
    End Property

#End Region

#Region ".: Methods :."

    ''' <summary>
    ''' Each action's button and menu item always get the same value, taken from one call to the
    ''' context per action.
    ''' </summary>
    Private Sub SetCurrentMenuContext()
        Dim canCopy As Boolean = CurrentMenuContext.CanCopy()
        CopyButton.Enabled = canCopy
        CopyMenuItem.Enabled = canCopy

        Dim canCut As Boolean = CurrentMenuContext.CanCut()
        CutButton.Enabled = canCut
        CutMenuItem.Enabled = canCut

        Dim canPaste As Boolean = CurrentMenuContext.CanPaste()
        PasteButton.Enabled = canPaste
        PasteMenuItem.Enabled = canPaste

        Dim canDelete As Boolean = CurrentMenuContext.CanDelete()
        DeleteButton.Enabled = canDelete
        DeleteMenuItem.Enabled = canDelete
    End Sub

    ''' <summary>
    ''' The property setter skips SetCurrentMenuContext for Nothing, so the controls are disabled
    ''' explicitly here.
    ''' </summary>
    Public Sub ResetCurrentContext()
        CurrentMenuContext = Nothing
        CopyButton.Enabled = False
        CopyMenuItem.Enabled = False
        CutButton.Enabled = False
        CutMenuItem.Enabled = False
        PasteButton.Enabled = False
        PasteMenuItem.Enabled = False
        DeleteButton.Enabled = False
        DeleteMenuItem.Enabled = False
    End Sub

    ''' <summary>
    ''' Needs a current context. That holds while the controls are enabled, since
    ''' ResetCurrentContext disables them when it clears the context. An empty result means success
    ''' and shows nothing.
    ''' </summary>
    Public Sub Copy_Clicked(ByVal sender As Object, ByVal e As System.EventArgs)
        Dim strError As String = CurrentMenuContext.PerformCopy()

        If strError <> String.Empty Then VeltaLiaMessageBox.ShowError(strError)
    End Sub

    ''' <summary>
    ''' Follows the same pattern as Copy_Clicked: the context returns either an error message or
    ''' empty text.
    ''' </summary>
    Public Sub Cut_Clicked(ByVal sender As Object, ByVal e As System.EventArgs)
        Dim strError As String = CurrentMenuContext.PerformCut()

        If strError <> String.Empty Then VeltaLiaMessageBox.ShowError(strError)
    End Sub

    Public Sub Paste_Clicked(ByVal sender As Object, ByVal e As System.EventArgs)
        Dim strError As String = CurrentMenuContext.PerformPaste()

        If strError <> String.Empty Then VeltaLiaMessageBox.ShowError(strError)
    End Sub

    Public Sub Delete_Clicked(ByVal sender As Object, ByVal e As System.EventArgs)
        Dim strError As String = CurrentMenuContext.PerformDelete()

        If strError <> String.Empty Then VeltaLiaMessageBox.ShowError(strError)
    End Sub

#End Region

End Class
End Namespace
