' Hosts a text box whose formula is checked on each text change: the result shows as green "OK" or
' red "Error" with the error message as a tooltip, is kept in IsValid, and then FormulaChanged is
' raised. Validation also reruns when EmptyFormulaIsValid changes, and once at construction
' outside design mode.
Imports System.ComponentModel
Imports Aldenor.Data.Expressions

Public Class SwUctFormulaTextBox

    Public Event FormulaChanged As EventHandler


    Public Property Formula() As String
        Get
            ' Surrounding spaces are trimmed, so a whitespace-only text counts as empty when
            ' validating.
            Return txtFormula.Text.Trim
        End Get

        Set(ByVal value As String)
            txtFormula.Text = value
        End Set
    End Property

    Private mvarEmptyFormulaIsValid As Boolean = True
    Public Property EmptyFormulaIsValid() As Boolean
        Get
            Return mvarEmptyFormulaIsValid
        End Get
        Set(ByVal value As Boolean)
            ' Only a real change revalidates.
            If value <> mvarEmptyFormulaIsValid Then
                mvarEmptyFormulaIsValid = value

                ValidateFormula()
            End If
        End Set
    End Property

    '  Read-only property, it's set in ValidateFormula() function
    Private mvarIsValid As Boolean = False
    <Browsable(False)>
    Public ReadOnly Property IsValid() As Boolean
        Get
            Return mvarIsValid
        End Get
    End Property

    Public Sub New()
        InitializeComponent()

        If Not Me.DesignMode Then
            ValidateFormula()
        End If
    End Sub

    Private Sub txtFormula_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtFormula.TextChanged
        ValidateFormula()

        ' Raised after validation, so handlers reading IsValid see the new result.
        RaiseEvent FormulaChanged(Me, New EventArgs)
    End Sub

    Private Sub ValidateFormula()
        Dim strError As String = String.Empty

        If Formula <> String.Empty Then
            ' The parse result is discarded; only a non-empty strError after the call marks the
            ' formula invalid.
            SwExpression.Parse(Formula, strError)
        Else
            If Not EmptyFormulaIsValid Then
                strError = "Formula is empty"
            End If
        End If

        If strError <> String.Empty Then
            lblIsValid.Text = "Error"
            ttFormulaValid.SetToolTip(lblIsValid, strError)

            lblIsValid.ForeColor = Color.Red

            mvarIsValid = False
        Else
            lblIsValid.Text = "OK"
            ttFormulaValid.SetToolTip(lblIsValid, String.Empty)

            lblIsValid.ForeColor = Color.Green

            mvarIsValid = True
        End If

    End Sub

End Class
