''' <summary>
''' Small status window: a title, a bold heading, a message, a progress bar and an Abort button.
''' </summary>
Public Class frmStatus2

    Public Property StatusTitle() As String
        Get
            Return Me.Text
        End Get
        Set(ByVal Value As String)
            Me.Text = Value
        End Set
    End Property

    Public Property StatusHeading() As String
        Get
            Return lblHeading.Text
        End Get
        Set(ByVal Value As String)
            lblHeading.Text = Value
        End Set
    End Property

    Public Property StatusText() As String
        Get
            Return lblText.Text
        End Get
        Set(ByVal Value As String)
            lblText.Text = Value
        End Set
    End Property

End Class
