' Event arguments that let a handler cancel with an error number and message. A nonzero number
' also sets the inherited Cancel flag, and the message can only be set through RaiseCancelError.
Namespace Aldenor.Windows.Forms


Public Class SwTreeViewWrapperCancelErrorEventArgs
    Inherits SwTreeViewWrapperEventArgs

    Private plngCancelError               As Integer
    Private pstrCancelErrorMessage        As String

    Public Property CancelError() As Integer
        Get
            CancelError = plngCancelError
        End Get
        Set(ByVal Value As Integer)
            plngCancelError = Value
            ' Setting zero leaves Cancel unchanged, so setting 5 and then 0 still leaves Cancel
            ' True.
            If plngCancelError <> 0 Then Cancel = True
        End Set
    End Property

    Public ReadOnly Property CancelErrorMessage() As String
        Get
            CancelErrorMessage = pstrCancelErrorMessage
        End Get
    End Property

    Public Sub RaiseCancelError(ByVal lngErrorNumber As Integer, ByVal strErrorMessage As String)
        CancelError = lngErrorNumber
        pstrCancelErrorMessage = strErrorMessage
    End Sub

    Public Sub New(ByVal node As System.Windows.Forms.TreeNode)
        MyBase.New(node)
    End Sub

End Class


End Namespace
