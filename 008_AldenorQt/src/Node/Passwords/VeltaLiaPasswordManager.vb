' Wraps password operations for one graph node by sending each request to the network data
' transfer object from VeltaLiaGlobals.Current. Listing and adding are scoped by the node's QTNID
' and its parent project's ProjectID; the other calls pass the password node itself. Each
' operation returns an error string that is empty on success. The two update methods change the
' local node before sending it and put the old value back if the server reports an error. Deleting
' and undoing a delete both go through SetPasswordUserActive, with False and True respectively.
Option Explicit On
Option Strict On
Imports Aldenor.Qt.Node.Base
Imports Aldenor.Qt.UI.PropertyTabs

Namespace Node.Passwords
  Public Class VeltaLiaPasswordManager
    ''' <summary>
    ''' Set once by the constructor; its QTNID and ParentProject must be present before
    ''' GetPasswordList or AddNewPassword runs.
    ''' </summary>
    Private mvarQtNode As Graph.VeltaLiaGraphNode

#Region "Constructors"
    Public Sub New(qtn As Graph.VeltaLiaGraphNode)
      mvarQtNode = qtn
    End Sub

#End Region

#Region "Public functions"
    ''' <summary>
    ''' strError is ByRef, so the caller receives the transfer's error text; the list the transfer
    ''' returned is passed back whether or not an error occurred.
    ''' </summary>
    Public Function GetPasswordList(boolShowInactiveUsers As Boolean, Optional ByRef strError As String = "") As VeltaLiaPasswordList
      Dim qtDataTransfer As Server.VeltaLiaNetworkDataTransfer
      Dim listPasswords As VeltaLiaPasswordList

      qtDataTransfer = VeltaLiaGlobals.Current.GetDataTransfer()
      listPasswords = qtDataTransfer.GetPasswordList(mvarQtNode.QTNID.Value, mvarQtNode.ParentProject.ProjectID, boolShowInactiveUsers, strError)
      If strError = String.Empty Then

      Else

      End If
      Return listPasswords
    End Function

    Public Function AddNewPassword(strUsername As String, strPassword As String, strDescription As String) As String
      Dim qtPassword As VeltaLiaPasswordNode
      Dim qtDataTransfer As Server.VeltaLiaNetworkDataTransfer
      Dim strError As String = String.Empty

      qtPassword = New VeltaLiaPasswordNode
      qtPassword.Username.Value = strUsername
      ' Password is assigned directly, while Username and Description are set through their Value
      ' properties.
      qtPassword.Password = strPassword
      qtPassword.Description.Value = strDescription

      qtDataTransfer = VeltaLiaGlobals.Current.GetDataTransfer()
      strError = qtDataTransfer.AddPassword(qtPassword, mvarQtNode.QTNID.Value, mvarQtNode.ParentProject.ProjectID)
      If strError = String.Empty Then

      Else

      End If
      Return strError
    End Function

    Public Function UpdatePassword(qtPassword As VeltaLiaPasswordNode, strNewPassword As String) As String
      Dim strPrevious As String
      Dim qtDataTransfer As Server.VeltaLiaNetworkDataTransfer
      Dim strError As String = String.Empty

      ' The old value is kept so the change can be undone if the server rejects it.
      strPrevious = qtPassword.Password
      ' The node is changed before the call because the transfer is handed the whole node, not the
      ' new value alone.
      qtPassword.Password = strNewPassword

      qtDataTransfer = VeltaLiaGlobals.Current.GetDataTransfer()
      strError = qtDataTransfer.UpdatePassword(qtPassword)
      ' For example, with old "a" and new "b", a server error leaves Password as "a" again and the
      ' error is returned.
      If Not strError = String.Empty Then
        qtPassword.Password = strPrevious
      Else

      End If
      Return strError

    End Function

    Public Function UpdateDescription(qtPassword As VeltaLiaPasswordNode, strNewDescription As String) As String
      Dim strPrevious As String
      Dim qtDataTransfer As Server.VeltaLiaNetworkDataTransfer
      Dim strError As String = String.Empty

      ' Same change-then-restore pattern as UpdatePassword, applied to Description.Value.
      strPrevious = qtPassword.Description.Value
      qtPassword.Description.Value = strNewDescription

      qtDataTransfer = VeltaLiaGlobals.Current.GetDataTransfer()
      strError = qtDataTransfer.UpdatePasswordDescription(qtPassword)
      If Not strError = String.Empty Then
        qtPassword.Description.Value = strPrevious
      Else

      End If
      Return strError

    End Function

    Public Function LogPasswordView(qtPassword As VeltaLiaPasswordNode) As String
      Dim qtDataTransfer As Server.VeltaLiaNetworkDataTransfer
      Dim strError As String = String.Empty

      qtDataTransfer = VeltaLiaGlobals.Current.GetDataTransfer()
      ' Records a "View" action against the password's id and leaves the node unchanged.
      strError = qtDataTransfer.LogPasswordAction(qtPassword.PasswordId.Value, "View")
      Return strError
    End Function

    Public Function DeletePassword(qtPassword As VeltaLiaPasswordNode) As String
      Return SetPasswordUserActive(qtPassword, False)
    End Function

    Public Function UndoDeletePassword(qtPassword As VeltaLiaPasswordNode) As String
      Return SetPasswordUserActive(qtPassword, True)
    End Function
#End Region

#Region "Private functions"
    ''' <summary>
    ''' Unlike the update methods, no local value is restored on failure; the transfer's error is
    ''' returned as is.
    ''' </summary>
    Private Function SetPasswordUserActive(qtPassword As VeltaLiaPasswordNode, boolIsActive As Boolean) As String
      Dim qtDataTransfer As Server.VeltaLiaNetworkDataTransfer
      Dim strError As String = String.Empty

      qtDataTransfer = VeltaLiaGlobals.Current.GetDataTransfer()
      strError = qtDataTransfer.SetPasswordUserActive(qtPassword, boolIsActive)
      Return strError

    End Function
#End Region

  End Class
End Namespace
