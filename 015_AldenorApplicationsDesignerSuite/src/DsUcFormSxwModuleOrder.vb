' Dialog around the uctSxwModuleOrder control. Initialize hands the Visio document to the control
' and returns its message. OK calls the control's SaveChanges before closing, while Cancel only
' closes.
Imports visio = Microsoft.Office.Interop.Visio
Imports System.Windows.Forms

Public Class DsUcFormSxwModuleOrder

  Public Function Initialize(ByVal visDoc As visio.Document) As String

    Dim strMessage As String = String.Empty
    strMessage = uctSxwModuleOrder.Initialize(visDoc)

    If strMessage = String.Empty Then

    Else

    End If
    Return strMessage
  End Function

  Private Sub btnCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCancel.Click
    Me.Close()
  End Sub

  Private Sub btnOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnOK.Click
    Dim strMessage As String = uctSxwModuleOrder.SaveChanges
    Me.Close()
  End Sub
End Class
