' Lets a tester attach a SwTextboxWrapper validation rule to txtTest1 and remove it again. At most
' one wrapper is held at a time. Both buttons dispose the current wrapper first, so rules never
' stack on the textbox.
Namespace Aldenor.Windows.Forms
Public Class frmSwTextboxWrapperTester

    Private swtxtWrapper As SwTextboxWrapper


    Private Sub btnClearValidation_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnClearValidation.Click
        If Me.swtxtWrapper IsNot Nothing Then
            Me.swtxtWrapper.Dispose()
            Me.swtxtWrapper = Nothing
        End If
    End Sub

    Private Sub btnSetValidation_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnSetValidation.Click
        If Me.swtxtWrapper IsNot Nothing Then
            Me.swtxtWrapper.Dispose()
            Me.swtxtWrapper = Nothing
        End If
        ' The box is emptied even when no type is selected, which leaves it blank with no rule
        ' attached.
        Me.txtTest1.Text = ""
        Dim eValidationType As SwTextboxWrapper.SwTextboxValidationType
        ' List item text must match an enum member name. With nothing selected no new rule is set.
        If String.IsNullOrEmpty(CStr(Me.lbxValidationType.SelectedItem)) Then Exit Sub
        ' Enum.Parse throws an ArgumentException if the item text names no member.
        eValidationType = CType([Enum].Parse(GetType(SwTextboxWrapper.SwTextboxValidationType), CStr(Me.lbxValidationType.SelectedItem)), SwTextboxWrapper.SwTextboxValidationType)
        Select Case eValidationType
            Case SwTextboxWrapper.SwTextboxValidationType.ValidateIntegerRange
                ' Only the integer-range type reads the bounds boxes, parsed through
                ' SwDouble.Parse.
                Me.swtxtWrapper = New SwTextboxWrapper(Me.txtTest1, eValidationType, Types.SwDouble.Parse(Me.txtMinValue.Text, 0, False), Types.SwDouble.Parse(Me.txtMaxValue.Text, 0, False))
            Case Else
                ' Every other type uses the max-length constructor, and txtMinValue and
                ' txtMaxValue are ignored.
                Me.swtxtWrapper = New SwTextboxWrapper(Me.txtTest1, eValidationType, Types.SwInteger.Parse(Me.txtMaxLength.Text, 0, ""))
        End Select
    End Sub
End Class
End Namespace
