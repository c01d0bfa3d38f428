Namespace Aldenor.IO
''' <summary>
''' Writes progress text to a status bar. Adding it to the container means it is disposed along with
''' that container.
''' </summary>
Class StatusUpdate
    Inherits System.ComponentModel.Component
' DESCRIPTION: Updates the user on the status of the current process

    'Constants
    Const CLASS_STATUSUPDATE As String = "StatusUpdate"

    'Member variables
    Private theStatusBar As System.Windows.Forms.StatusBar

    'Constructor
    Public Sub New(ByVal container As System.ComponentModel.IContainer, ByVal status As System.Windows.Forms.StatusBar)
        '----------------------------------------------
        'REQUIRED for Windows.Forms class composition designer support
        container.Add(Me)
        '-----------------------------------------------

        theStatusBar = status
    End Sub

    ''' <summary>
    ''' No status bar is assigned here, so Update drops its text until the StatusBar property is
    ''' set.
    ''' </summary>
    Public Sub New(ByVal container As System.ComponentModel.IContainer)
        '----------------------------------------------
        'REQUIRED for Windows.Forms class composition designer support
        container.Add(Me)
        '-----------------------------------------------

        theStatusBar = Nothing
    End Sub

    'Properties
    Public Property StatusBar() As System.Windows.Forms.StatusBar
        Get
            Return theStatusBar
        End Get
        Set(ByVal Value As System.Windows.Forms.StatusBar)
            theStatusBar = Value
        End Set
    End Property

    'Methods
    Public Sub Update(ByVal updateText As String)
        ' Does nothing when no status bar is assigned.
        If Not Me.StatusBar Is Nothing Then theStatusBar.Text = updateText
    End Sub
End Class
End Namespace
