' Evaluates an expression typed by the user with SwExpression, against identifiers parsed from
' name = value lines. Evaluate builds a symbol table from those lines, with ParseValue giving each
' value its type. The button then shows the result's variant type and its text.
Imports Aldenor.Types
Imports Aldenor.Data.Expressions

''' <summary>
''' Evaluates an expression typed in, as Prometheus evaluates its conditions (SwExpression), with
''' the identifiers given one per line as name = value.
''' </summary>
Public Class VeltaLiaFormPrometheusExpressionTester
    Inherits VeltaLiaFormStudioTool

    Private WithEvents txtExpression As New TextBox
    Private WithEvents txtVariables As New TextBox
    Private WithEvents txtResult As New TextBox
    Private WithEvents btnEvaluate As New Button

    Public Sub New()
        Me.Text = "Expression Tester"
        Dim lblExpression As New Label With {.Text = "Expression:"}
        lblExpression.SetBounds(12, 12, 300, 16)
        txtExpression.Multiline = True
        txtExpression.SetBounds(12, 30, 600, 80)
        Dim lblVariables As New Label With {.Text = "Identifiers (one per line: name = value):"}
        lblVariables.SetBounds(12, 118, 300, 16)
        txtVariables.Multiline = True
        txtVariables.ScrollBars = ScrollBars.Vertical
        txtVariables.SetBounds(12, 136, 600, 130)
        btnEvaluate.Text = "Evaluate"
        btnEvaluate.SetBounds(12, 274, 75, 23)
        Dim lblResult As New Label With {.Text = "Result:"}
        lblResult.SetBounds(12, 306, 300, 16)
        txtResult.Multiline = True
        txtResult.ReadOnly = True
        txtResult.SetBounds(12, 324, 600, 70)
        Me.Controls.AddRange(New Control() {lblExpression, txtExpression, lblVariables, txtVariables, btnEvaluate, lblResult, txtResult})
        Me.AcceptButton = btnEvaluate
    End Sub

    ''' <summary>A number or True/False is taken as such; any other value as text (quotes removed).</summary>
    Private Shared Function ParseValue(strValue As String) As SwVariant
        Dim dbl As Double
        Dim bool As Boolean
        ' Invariant culture with Float style means "1.5" and "-2e3" are numbers whatever the
        ' system locale, while "1,5" is not. A number is tried before a Boolean, so only text that
        ' fails both becomes a string.
        If Double.TryParse(strValue, Global.System.Globalization.NumberStyles.Float, Global.System.Globalization.CultureInfo.InvariantCulture, dbl) Then Return New SwVariant(dbl)
        If Boolean.TryParse(strValue, bool) Then Return New SwVariant(bool)
        ' Trim removes every leading and trailing double quote, so """abc""" gives abc; unquoted
        ' text is kept as typed.
        Return New SwVariant(strValue.Trim(""""c))
    End Function

    ''' <summary>Evaluates strExpression with the identifiers of strVariables.</summary>
    Public Shared Function Evaluate(strExpression As String, strVariables As String) As SwVariant
        Dim params As New SwExpressionEvaluateParameters
        params.SymbolTableVariantCollection = New SwVariantCollection
        ' Both CRLF and LF line breaks are accepted, and blank lines are dropped.
        For Each strLine As String In strVariables.Split(New String() {vbCrLf, vbLf}, StringSplitOptions.RemoveEmptyEntries)
            Dim intEquals As Integer = strLine.IndexOf("="c)
            ' Lines with no '=' or starting with it, so with no name, are skipped. Only the first
            ' '=' splits the line, so "s = a=b" gives the name s and the value a=b.
            If intEquals < 1 Then Continue For
            ' Add takes the value first and the name second.
            params.SymbolTableVariantCollection.Add(ParseValue(strLine.Substring(intEquals + 1).Trim), strLine.Substring(0, intEquals).Trim)
        Next
        Return SwExpression.Evaluate(strExpression, params)
    End Function

    Private Sub btnEvaluate_Click(sender As Object, e As EventArgs) Handles btnEvaluate.Click
        Dim result As SwVariant = Evaluate(txtExpression.Text, txtVariables.Text)
        txtResult.Text = result.VariantType.ToString & ": " & result.ToString
    End Sub
End Class
