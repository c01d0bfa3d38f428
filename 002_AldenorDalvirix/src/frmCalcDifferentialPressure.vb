' Dialog that shows a psi value as feet of head for editing and then converts it back. The caller
' calls Initialize, shows the form, and reads ConvertedPsi if the result is OK.
Option Explicit On
Option Strict On

Imports Aldenor.Windows.Forms

Public Class frmCalcDifferentialPressure
    Public ReadOnly Property ConvertedPsi() As Double
        Get
            Dim dblFeet As Double = 0R
            Double.TryParse(Me.txtFtHead.Text, dblFeet)

            ' Text that does not parse leaves dblFeet at 0, so this returns 0. For example, 23.1
            ' ft / 2.31 gives 10 psi.
            Return Math.Round(dblFeet / 2.31R, 2)
        End Get
    End Property

    Public Sub Initialize(ByVal dblDifferentialPressure As Double)
        Dim tbDA As New SwTextboxWrapper(Me.txtFtHead, SwTextboxWrapper.SwTextboxValidationType.ValidateReal, -1)

        ' This is the inverse of ConvertedPsi: 10 psi becomes 23.1 ft.
        Me.txtFtHead.Text = Math.Round(2.31R * dblDifferentialPressure, 2).ToString
    End Sub

    Private Sub btnTransferToForm_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnTransferToForm.Click
        Me.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.Close()
    End Sub

    Private Sub btnCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCancel.Click
        Me.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.Close()
    End Sub
End Class
