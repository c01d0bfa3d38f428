' A dialog that passes a Visio shape to its embedded module-order control and returns that
' control's result. OK saves the control's changes before closing, while Cancel closes without
' saving.
Imports System.Security.Permissions
Imports System.Windows.Forms

Public Class DsUcFormCioModuleOrder
    Public Function Initialize(shpNC2 As Microsoft.Office.Interop.Visio.Shape) As String
        Return Me.uctCioModuleOrder.Initialize(shpNC2)
    End Function
    Private Sub btnCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCancel.Click
        Me.Close()
    End Sub
    Private Sub btnOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnOK.Click
        Dim strMsg As String = Me.uctCioModuleOrder.SaveChanges
        Me.Close()
    End Sub
End Class
