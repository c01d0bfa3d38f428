' Asks how to save the current project and keeps the answer in SaveResult. Each button stores its
' choice and closes the form, so the caller reads SaveResult once the dialog has closed. The
' network option is offered only when the network check at load reports it available.
Imports Aldenor.Qt

Public Class frmSaveProject
    ''' <summary>
    ''' Stays Uknown if the form is closed without any of the four buttons.
    ''' </summary>
    Private mvarSaveChoice As VeltaLiaSaveProjectChoice = VeltaLiaSaveProjectChoice.Uknown

    Public Property SaveResult() As VeltaLiaSaveProjectChoice
        Get
            Return mvarSaveChoice
        End Get
        Set(ByVal Value As VeltaLiaSaveProjectChoice)
            mvarSaveChoice = Value
        End Set
    End Property

    Private Sub frmSaveProject_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' When the check is False the network button is hidden, so Network can only be chosen if
        ' the network was available when the form loaded.
        If VeltaLiaGlobals.Current.NetworkAvailable(False) = True Then
            Me.lblMessage.Text = "Do you want to save this project locally or to the network?"
            Me.btnSaveNetwork.Visible = True
        Else
            Me.lblMessage.Text = "Do you want to save this project locally?"
            Me.btnSaveNetwork.Visible = False
        End If
    End Sub
    Private Sub btnSaveLocal_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnSaveLocal.Click
        Me.SaveResult = VeltaLiaSaveProjectChoice.LocalOnly
        Me.Close()
    End Sub

    Private Sub btnSaveNetwork_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnSaveNetwork.Click
        Me.SaveResult = VeltaLiaSaveProjectChoice.Network
        Me.Close()
    End Sub

    Private Sub btnNoSave_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnNoSave.Click
        Me.SaveResult = VeltaLiaSaveProjectChoice.NoSave
        Me.Close()
    End Sub

    Private Sub btnCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCancel.Click
        Me.SaveResult = VeltaLiaSaveProjectChoice.Cancel
        Me.Close()
    End Sub
End Class
