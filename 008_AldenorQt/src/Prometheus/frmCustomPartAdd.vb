' Lets the user choose whether a new custom part is a valve or a generic part, and reports the
' choice through PartClass and the dialog result. PartClass is set only when OK is pressed, so
' after Cancel it keeps whatever value it had before.
Namespace Prometheus
Public Class frmCustomPartAdd
    Private mvarPartClass As VeltaLiaPrometheusPartListItem.PartClassTypes
    Public Property PartClass() As VeltaLiaPrometheusPartListItem.PartClassTypes
        Get
            Return mvarPartClass
        End Get
        Set(ByVal Value As VeltaLiaPrometheusPartListItem.PartClassTypes)
            mvarPartClass = Value
        End Set
    End Property
    Private Sub btnOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnOK.Click
        ' Anything other than the valve option falls back to Generic.
        If optValvePart.Checked Then
            PartClass = VeltaLiaPrometheusPartListItem.PartClassTypes.Valve
        Else
            PartClass = VeltaLiaPrometheusPartListItem.PartClassTypes.Generic
        End If
        Me.DialogResult = Global.System.Windows.Forms.DialogResult.OK
        ' The form is hidden rather than closed, so the caller can still read PartClass
        ' afterwards.
        Me.Hide()
    End Sub

    Private Sub btnCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCancel.Click
        Me.DialogResult = Global.System.Windows.Forms.DialogResult.Cancel
        Me.Hide()
    End Sub

End Class
End Namespace
