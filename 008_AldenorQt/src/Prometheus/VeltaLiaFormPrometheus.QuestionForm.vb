' Builds a question form at run time from the question groups read for a system ID, then keeps the
' controls' enabled state, list choices and label text in step with the answers.
' BuildQuestionForm2 clears the dynamic controls from the first two tab pages and places one group
' box per question group, stacked in columns and pages. While it builds, each question's value
' goes into a symbol table that the choice and enable expressions are evaluated against. After a
' successful build and after every control change, RecalculateQuestionControls rebuilds that table
' through GetSymbolValues and GetQuestionValue and re-evaluates every question in order. The
' mboolBuildingQuestionForm and EnableRecalc flags stop these steps from re-entering one another.
#Region " Imports "

Imports Excel = Microsoft.Office.Interop.Excel

Imports System.Collections.Generic
Imports System.ComponentModel

imports Aldenor.Types
Imports Aldenor.Data
Imports Aldenor.Data.Expressions
Imports Aldenor.Windows.Forms

Imports System.Text.RegularExpressions


#End Region

Namespace Prometheus

#Region " VeltaLiaFormPrometheus "

    Partial Class VeltaLiaFormPrometheus
        Inherits System.Windows.Forms.Form

#Region " Fields "

#End Region

#Region " Controls "

#End Region

#Region " Methods "

        ''' <summary>
        ''' Always returns an empty string, so callers cannot detect failure from the result; errors
        ''' are shown in a message box at the end instead. A second call made while a build is
        ''' running returns at once.
        ''' </summary>
        Public Function BuildQuestionForm2(ByVal strSystemID As String) As String
            Dim i As Integer
            Dim m_strError As String = String.Empty

            ' This guard matters because event handlers are attached before default values are set
            ' below; RecalculateQuestionControls also exits while this flag is True, so setting
            ' Checked, Value or combo selections during the build triggers no recalculation.
            If mboolBuildingQuestionForm = True Then
                Return String.Empty
            End If

            TabControl1.SelectedTab = tbpPage1

            mboolBuildingQuestionForm = True

            Me.Cursor = Cursors.WaitCursor
            ' Lets the wait cursor paint before the slow build starts; any user input pumped here
            ' meets the guard flag set above.
            Application.DoEvents()

            ' One font object is shared by every group box, label and control created below.
            Dim e_normal As System.Drawing.Font = New Font("MS Sans Serif", 8.0F, FontStyle.Regular, GraphicsUnit.Point, CType(0, Byte))

            ' An empty ID skips straight to cleanup with no error set, so the old controls stay
            ' and RecalculateQuestionControls still runs against whatever QuestionGroupSet is
            ' already loaded.
            If strSystemID = String.Empty Then
                GoTo End_Of_Function
            End If

            ' The new set replaces the old one before its error is checked; on error the form
            ' jumps to cleanup, shows the message and skips recalculation.
            Me.QuestionGroupSet = ReadSystemQuestions(strSystemID, m_strError)
            If m_strError <> String.Empty Then
                GoTo End_Of_Function
            End If

            ' read point values from spreadsheet and assign
            m_strError = ReadPointAndConfigurationInfo()
            If m_strError <> String.Empty Then
                GoTo End_Of_Function
            End If

            ' Only the first two tab pages are cleared. Controls whose Tag contains "Predefined"
            ' survive. The others are collected first and removed in a second loop, because
            ' removing items while enumerating the Controls collection would break the
            ' enumeration.
            For i = 0 To 1
                Dim tbp As TabPage = TabControl1.TabPages(i)

                Dim a_colControls As New List(Of Control)

                For Each ctlControl As Control In tbp.Controls
                    ' An untagged control gives an empty or Nothing string, for which InStr
                    ' returns 0, so untagged controls are removed.
                    If InStr(CStr(ctlControl.Tag), "Predefined") <= 0 Then
                        a_colControls.Add(ctlControl)
                    End If
                Next
                For Each ctlControl As Control In a_colControls
                    tbp.Controls.Remove(ctlControl)
                Next
            Next

            '            
            ' Now AutoPopulate the values
            '
            ' Create symbol table
            Dim expression_params As New SwExpressionEvaluateParameters
            ' The symbol table starts empty and gains one entry per question at
            ' UpdateQuestionValue below, so a list choice's enable condition evaluated during the
            ' build can only see questions placed before it.
            expression_params.SymbolTableVariantCollection = New SwVariantCollection

            ' Layout cursor: the left and top margins give the position of the next group box,
            ' m_intMaxWidth tracks the widest box in the current column, and m_intPageIndex picks
            ' the tab page.
            Dim m_intTopMargin As Integer = QuestionFormParams.FormPageParams.TopMargin
            Dim m_intLeftMargin As Integer = QuestionFormParams.FormPageParams.LeftMargin
            Dim m_intMaxWidth As Integer
            Dim m_intPageIndex As Integer = 0
            Dim m_tbp As TabPage = TabControl1.TabPages(0)
            For Each group As QuestionGroup In Me.QuestionGroupSet
                ' A page break moves to the next tab and resets the cursor to the page's top-left
                ' corner; each break advances the index by exactly one.
                If group.PageBreak Then
                    m_intPageIndex += 1
                    m_tbp = TabControl1.TabPages(m_intPageIndex)
                    m_intLeftMargin = QuestionFormParams.FormPageParams.LeftMargin
                    m_intTopMargin = QuestionFormParams.FormPageParams.TopMargin
                    m_intMaxWidth = 0
                End If
                ' When several groups on a page carry a title, the last one processed sets the tab
                ' text.
                If group.PageTitle <> String.Empty Then
                    m_tbp.Text = group.PageTitle
                End If

                ' A new column starts right of the widest box so far plus the inter-column margin;
                ' for example, left 10, widest 300 and margin 8 put the next column at 318. Its
                ' top comes from the group's LocationY, not the page margin.
                If group.ColumnBreak Then
                    m_intLeftMargin += m_intMaxWidth
                    m_intLeftMargin += QuestionFormParams.FormPageParams.InterColumnMargin
                    m_intMaxWidth = 0
                    m_intTopMargin = group.LocationY
                End If

                Dim gbx As New System.Windows.Forms.GroupBox()
                gbx.Text = group.Title
                gbx.Font = e_normal

                Dim a_colLabels As New List(Of Label)
                Dim a_colControls As New List(Of Control)

                ' Is this a checkbox group?

                Dim boolCheckboxGroup As Boolean = group.HasOnlyCheckboxes()

                ' this block sets the control's value, such that in event handler
                ' subroutine they can be used to evaluate "expressions" to enable/disable
                ' other controls
                '
                Dim m_intVisibleControlCount As Integer = 0
                ' Invisible questions get no new control, but UpdateQuestionValue at the end of
                ' the loop still runs for every question, so each one has a symbol table entry.
                For Each quest As Question In group.Questions
                    If Not quest.IsVisibleQuestion() Then
                        ' DO NOTHING!
                    Else
                        m_intVisibleControlCount += 1

                        If Not boolCheckboxGroup Then
                            ' create question caption/label
                            Dim lbl As New System.Windows.Forms.Label()
                            ' AutoSize lets each label take its text width, which decides how wide
                            ' the label column becomes below.
                            lbl.Text = quest.Caption & ":"
                            lbl.Font = e_normal
                            lbl.TextAlign = ContentAlignment.MiddleRight

                            lbl.AutoSize = True

                            ' Stored so RecalculateQuestionControls can enable or disable the
                            ' caption with its control; it stays unset in checkbox groups, which
                            ' that method checks for.
                            quest.CaptionLabel = lbl
                            a_colLabels.Add(lbl)
                            gbx.Controls.Add(lbl)
                        End If

                        Select Case quest.QuestionType

                            Case QuestionTypes.ListBox
                                Dim cbx As New System.Windows.Forms.ComboBox
                                quest.ComboBox = cbx

                                a_colControls.Add(cbx)

                                cbx.DropDownStyle = ComboBoxStyle.DropDownList
                                cbx.Font = e_normal

                                AddHandler cbx.SelectedIndexChanged, AddressOf cbxQuestion_SelectedIndexChanged

                                Dim strValueText As String = String.Empty

                                ' Fills the choices by evaluating each choice's enable conditions;
                                ' on failure strValueText receives the expression text used in the
                                ' message.
                                PopulateQuestionListbox(quest, expression_params, m_strError, strValueText)

                                If m_strError <> String.Empty Then
                                    m_strError = "Unable to evaluate enable condition in question for property '" & quest.PropertyName & "' ('" & strValueText & "'): " & m_strError
                                    GoTo End_Of_Function
                                End If

                                SwComboBox.SetValueText(cbx, quest.DefaultValue, False, "")

                            Case QuestionTypes.CheckBox
                                Dim chk As New System.Windows.Forms.CheckBox()
                                quest.CheckBox = chk

                                a_colControls.Add(chk)

                                chk.Name = "chk" & quest.PropertyName

                                chk.Font = e_normal
                                chk.TextAlign = ContentAlignment.MiddleLeft
                                chk.AutoSize = True
                                ' Outside checkbox groups the caption is in the separate label, so
                                ' the checkbox itself stays without text.
                                If boolCheckboxGroup Then
                                    chk.Text = quest.Caption
                                End If

                                AddHandler chk.CheckedChanged, AddressOf chkQuestion_CheckedChanged
                                If SwBoolean.Parse(quest.DefaultValue) Then
                                    chk.Checked = True
                                End If

                            Case QuestionTypes.TextBox
                                Dim txt As New System.Windows.Forms.TextBox
                                quest.TextBox = txt

                                a_colControls.Add(txt)

                                txt.Name = "txt" & quest.PropertyName
                                txt.Width = 200

                                ' Text boxes recalculate on Validating, when focus leaves the box,
                                ' rather than on every keystroke.
                                AddHandler txt.Validating, AddressOf txtQuestion_Validating

                                txt.Text = quest.DefaultValue

                            Case QuestionTypes.Numeric
                                Dim nud As New NumericUpDown
                                quest.NumericUpDown = nud

                                a_colControls.Add(nud)

                                nud.Name = "nud" & quest.PropertyName
                                nud.Width = 60

                                AddHandler nud.ValueChanged, AddressOf nudQuestion_ValueChanged

                                ' Limits are applied only when they differ, so equal values such
                                ' as both 0 leave the control's own default range in place.
                                If quest.MinValue <> quest.MaxValue Then
                                    nud.Minimum = quest.MinValue
                                    nud.Maximum = quest.MaxValue
                                End If

                                ' An unparsable default becomes 0; a value outside the range is
                                ' not assigned and the control keeps its current value.
                                Dim value As Integer = SwInteger.Parse(quest.DefaultValue, 0, "")
                                If value >= nud.Minimum AndAlso value <= nud.Maximum Then
                                    nud.Value = value
                                End If

                            Case QuestionTypes.Label
                                Dim lbl As New Label
                                quest.Label = lbl

                                a_colControls.Add(lbl)

                                lbl.Name = "lbl" & quest.PropertyName
                                lbl.Width = 200

                                ' Starting text only; when the question has enable conditions,
                                ' RecalculateQuestionControls replaces it with the result of the
                                ' first one.
                                lbl.Text = quest.DefaultValue
                            Case Else
                                ' Unknown question type!
                        End Select
                    End If
                    gbx.Controls.Add(quest.Control)

                    ' Recording the value right after the control is made lets later questions in
                    ' this loop evaluate against it.
                    UpdateQuestionValue(expression_params.SymbolTableVariantCollection, quest)
                Next

                ' Figure out max width of our two columns
                Dim m_intMaxLabelWidth As Integer = 0
                For Each lbl As Label In a_colLabels
                    m_intMaxLabelWidth = System.Math.Max(m_intMaxLabelWidth, lbl.Width)
                Next
                Dim m_intMaxControlWidth As Integer = 0
                For Each ctlControl As Control In a_colControls
                    m_intMaxControlWidth = System.Math.Max(m_intMaxControlWidth, ctlControl.Width)
                Next

                Dim m_intGroupBoxLeftMargin As Integer = QuestionFormParams.GroupBoxParams.LeftMargin
                Dim m_intGroupBoxTopMargin As Integer = QuestionFormParams.GroupBoxParams.TopMargin

                If boolCheckboxGroup Then
                    ' A VB array bound is the upper index, so ColumnCount + 1 slots exist and only
                    ' 0 to ColumnCount - 1 are used. ColumnCount must be at least 1, since i Mod 0
                    ' throws.
                    Dim m_arrColumnWidths(group.ColumnCount) As Integer
                    For i = 0 To a_colControls.Count - 1
                        ' Controls fill rows left to right: with 3 columns, control index 4 goes
                        ' to column 1 of row 1.
                        Dim intColumn As Integer = i Mod group.ColumnCount
                        m_arrColumnWidths(intColumn) = System.Math.Max(m_arrColumnWidths(intColumn), a_colControls(i).Width)
                    Next

                    Dim m_arrColumnX(group.ColumnCount) As Integer
                    ' Column positions accumulate: left margin 5, widths 80 and 120 and margin 10
                    ' give X values 5, 95 and 225.
                    m_arrColumnX(0) = QuestionFormParams.GroupBoxParams.LeftMargin
                    For i = 1 To group.ColumnCount - 1
                        m_arrColumnX(i) = m_arrColumnX(i - 1) + m_arrColumnWidths(i - 1)
                        m_arrColumnX(i) += QuestionFormParams.GroupBoxParams.InterColumnMargin
                    Next

                    ' Every row takes the first checkbox's height, so a checkbox group needs at
                    ' least one visible control.
                    Dim m_intRowHeight As Integer = a_colControls(0).Height

                    For i = 0 To a_colControls.Count - 1
                        Dim intColumn As Integer = i Mod group.ColumnCount
                        Dim intRow As Integer = i \ group.ColumnCount
                        Dim ctlQuestion As Control = a_colControls(i)
                        ctlQuestion.Left = m_arrColumnX(intColumn)
                        ctlQuestion.Top = QuestionFormParams.GroupBoxParams.TopMargin + intRow * (m_intRowHeight + QuestionFormParams.GroupBoxParams.InterRowMargin)

                        m_arrColumnWidths(intColumn) = System.Math.Max(m_arrColumnWidths(intColumn), a_colControls(i).Width)
                    Next

                    ' Ceiling division: 7 controls in 3 columns give (6 \ 3) + 1 = 3 rows.
                    Dim m_intRowCount As Integer = (a_colControls.Count - 1) \ group.ColumnCount + 1

                    ' The group box width runs to the right edge of the last column plus the right
                    ' margin.
                    gbx.Width = m_arrColumnX(group.ColumnCount - 1) + m_arrColumnWidths(group.ColumnCount - 1) + QuestionFormParams.GroupBoxParams.RightMargin
                    gbx.Height = QuestionFormParams.GroupBoxParams.TopMargin + _
                        m_intRowCount * (m_intRowHeight + QuestionFormParams.GroupBoxParams.InterRowMargin) + _
                                                                      QuestionFormParams.GroupBoxParams.BottomMargin
                Else
                    ' The control column starts just past the widest label plus the inter-column
                    ' margin.
                    Dim m_intQuestionLeftMargin As Integer = QuestionFormParams.GroupBoxParams.LeftMargin + _
                        m_intMaxLabelWidth + QuestionFormParams.GroupBoxParams.InterColumnMargin
                    For Each quest As Question In group.Questions
                        If Not quest.IsVisibleQuestion() Then
                            Continue For
                        End If

                        Dim lbl As Label = quest.CaptionLabel
                        Dim ctlQuestion As Control = quest.Control()
                        ' Right-aligns each label against the control column: its left edge is the
                        ' margin plus the widest label width minus its own width.
                        lbl.Left = QuestionFormParams.GroupBoxParams.LeftMargin + m_intMaxLabelWidth - lbl.Width
                        ' Centres the label vertically on its control using the label's height
                        ' before it is reassigned on the next line.
                        lbl.Top = m_intGroupBoxTopMargin + (ctlQuestion.Height - lbl.Height) \ 2
                        lbl.Height = ctlQuestion.Height

                        ctlQuestion.Left = m_intQuestionLeftMargin
                        ctlQuestion.Top = m_intGroupBoxTopMargin
                        ' The running top advances by each control's height plus the row margin
                        ' and then serves as the box's content height.
                        m_intGroupBoxTopMargin = m_intGroupBoxTopMargin + ctlQuestion.Height + QuestionFormParams.GroupBoxParams.InterRowMargin
                    Next

                    gbx.Width = m_intQuestionLeftMargin + m_intMaxControlWidth + QuestionFormParams.GroupBoxParams.RightMargin
                    gbx.Height = m_intGroupBoxTopMargin + QuestionFormParams.GroupBoxParams.BottomMargin
                End If

                gbx.Left = m_intLeftMargin
                gbx.Top = m_intTopMargin
                ' Group boxes stack down the column with a fixed 10-pixel gap.
                m_intTopMargin = m_intTopMargin + gbx.Height + 10

                ' Kept so a later column break knows how far right the next column must start.
                m_intMaxWidth = System.Math.Max(m_intMaxWidth, gbx.Width)

                m_tbp.Controls.Add(gbx)
            Next

' Every exit path lands here, so the cursor and the guard flag are always restored.
End_Of_Function:
            Me.Cursor = Cursors.Default
            Application.DoEvents()

            'don't show unless we hit an error -- other user controls are showing error messages!
            If m_strError <> String.Empty Then
                MessageBox.Show(m_strError, VeltaLiaGlobals.Current.ApplicationTitle, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            End If

            ' Must be cleared before the call below, because RecalculateQuestionControls exits
            ' while this flag is True.
            mboolBuildingQuestionForm = False

            If m_strError = String.Empty Then
                RecalculateQuestionControls()
            End If

            Return String.Empty
        End Function

        ''' <summary>
        ''' Pass-through wrapper with the same empty-string result.
        ''' </summary>
        Public Function BuildQuestionForm(ByVal strSystemID As String) As String
            BuildQuestionForm = BuildQuestionForm2(strSystemID)
        End Function

#Region " Questions group "

        ''' <summary>
        ''' Rebuilds the combo's items from the choices whose enable conditions hold, with a blank
        ''' first item, and reselects the prior value. The width uses the longest DisplayText among
        ''' all choices, enabled or not, so the box does not resize as choices come and go: 20
        ''' characters give 5 * 20 + 35 = 135 pixels.
        ''' </summary>
        Private Sub PopulateQuestionListbox(ByVal quest As Question, ByVal params As SwExpressionEvaluateParameters, ByRef strError As String, Optional ByRef strErrorExpression As String = "")
            Dim cbx As ComboBox = quest.ComboBox
            Dim intMaxLength As Integer
            ' The current selection is read before Clear wipes it and is restored by value after
            ' the items are rebuilt.
            Dim strSelectedValueText As String = SwComboBox.GetSelectedSwListBoxItemValue(cbx)
            cbx.Items.Clear()

            intMaxLength = 0

            cbx.Items.Add(New SwListBoxItem(String.Empty, String.Empty))
            For Each choice As QuestionChoiceValue In quest.ChoiceValues
                Dim boolEnable As Boolean = EvaluateConditionsBoolean(choice.EnableConditions, params, strError, strErrorExpression)
                If boolEnable Then
                    cbx.Items.Add(New SwListBoxItem(choice.DisplayText, choice.ValueText))
                End If
                intMaxLength = System.Math.Max(intMaxLength, choice.DisplayText.Length)
            Next
            SwComboBox.SetValueText(cbx, strSelectedValueText, False, "")

            cbx.Width = 5 * intMaxLength + 35
        End Sub

        ''' <summary>
        ''' These handlers do nothing while EnableRecalc is False, which RecalculateQuestionControls
        ''' sets while it runs, so changes it makes to controls do not start a nested recalculation.
        ''' </summary>
        Private Sub cbxQuestion_SelectedIndexChanged(ByVal sender As Object, ByVal e As EventArgs)
            If Not EnableRecalc Then
                Exit Sub
            End If
            RecalculateQuestionControls()
        End Sub

        Private Sub chkQuestion_CheckedChanged(ByVal sender As Object, ByVal e As EventArgs)
            If Not EnableRecalc Then
                Exit Sub
            End If
            RecalculateQuestionControls()
        End Sub

        Private Sub txtQuestion_TextChanged(ByVal sender As Object, ByVal e As EventArgs)
            If Not EnableRecalc Then
                Exit Sub
            End If
            RecalculateQuestionControls()
        End Sub

        Private Sub txtQuestion_Validating(ByVal sender As Object, ByVal e As CancelEventArgs)
            If Not EnableRecalc Then
                Exit Sub
            End If
            RecalculateQuestionControls()
        End Sub

        Private Sub nudQuestion_ValueChanged(ByVal sender As Object, ByVal e As EventArgs)
            If Not EnableRecalc Then
                Exit Sub
            End If
            RecalculateQuestionControls()
            ' The control name is "nud" plus the PropertyName, so this fires for the TypicalOf
            ' question. It runs after recalculation and resizes the setpoint table to the new
            ' value.
            Dim nudQuest As System.Windows.Forms.NumericUpDown = CType(sender, System.Windows.Forms.NumericUpDown)
            If nudQuest.Name = "nudTypicalOf" Then
                UpdateSetpointTableRowCount(CInt(nudQuest.Value), SystemID)
            End If
        End Sub

        ''' <summary>
        ''' Re-evaluates every question in order. It is skipped during a build and when no question
        ''' set is loaded. Each question's value is written back after it is processed, so later
        ''' questions see an earlier question's new enabled state and value.
        ''' </summary>
        Public Sub RecalculateQuestionControls()
            Dim m_strError As String = String.Empty

            If mboolBuildingQuestionForm = True Then
                Exit Sub
            End If

            If Me.QuestionGroupSet Is Nothing Then
                Exit Sub
            End If

            EnableRecalc = False

            ' A Static local keeps its count across calls; it only feeds the on-screen
            ' recalculation counter.
            Static mbytRecalcCount As Integer = 0

            StatusText = "Recalculating..."

            mbytRecalcCount += 1
            lblRecalcCount.Text = mbytRecalcCount.ToString

            Me.Cursor = Cursors.WaitCursor
            pbStatus.Value = 0
            ' The bar advances once for each question in the loop, visible or not.
            pbStatus.Maximum = Me.QuestionGroupSet.TotalQuestionCount()

            Dim expression_params As New SwExpressionEvaluateParameters
            ' Starts from a fresh snapshot of all current values rather than the table built
            ' during construction.
            expression_params.SymbolTableVariantCollection = GetSymbolValues()

            Dim strCachedExpression As String = String.Empty
            For Each group As QuestionGroup In Me.QuestionGroupSet
                For Each quest As Question In group.Questions
                    pbStatus.Value += 1

                    If quest.IsVisibleQuestion Then

                        ' List choices are refreshed before the enable state is computed, so a
                        ' combo's items reflect the current answers.
                        If quest.QuestionType = QuestionTypes.ListBox Then
                            PopulateQuestionListbox(quest, expression_params, m_strError, strCachedExpression)
                            If m_strError <> String.Empty Then
                                m_strError = "Unable to evaluate enable condition in question for property '" & quest.PropertyName & "' ('" & strCachedExpression & "'): " & m_strError
                                GoTo Recalc_End_Of_Function
                            End If
                        End If

                        ' Read-only questions keep whatever enabled state they already have.
                        If Not quest.IsReadOnlyQuestion Then
                            Dim boolEnable As Boolean = EvaluateConditionsBoolean(quest.EnableConditions, expression_params, m_strError, strCachedExpression)
                            If m_strError <> String.Empty Then
                                m_strError = "Unable to evaluate enable condition in question for property '" & quest.PropertyName & "' ('" & strCachedExpression & "'): " & m_strError
                                GoTo Recalc_End_Of_Function
                            End If

                            ' Disabling matters beyond looks: GetQuestionValue reports a disabled
                            ' control as False, an empty string or 0.
                            quest.Control.Enabled = boolEnable
                            If Not quest.CaptionLabel Is Nothing Then
                                quest.CaptionLabel.Enabled = boolEnable
                            End If
                        End If

                        ' For Label questions the first EnableConditions entry is a value
                        ' expression, and its result becomes the label text.
                        If quest.QuestionType = QuestionTypes.Label AndAlso quest.EnableConditions.Count > 0 Then
                            quest.Label.Text = EvaluateExpression(quest.EnableConditions(0), expression_params, m_strError)
                            If m_strError <> String.Empty Then
                                m_strError = "Unable to evaluate expression in question for property '" & quest.PropertyName & "': " & m_strError
                                GoTo Recalc_End_Of_Function
                            End If
                        End If
                    End If

                    UpdateQuestionValue(expression_params.SymbolTableVariantCollection, quest)
                Next
            Next
            ' Redrawing happens only when every question was evaluated without error.
            RedrawBitmap()

' EnableRecalc is restored on every path; otherwise every control handler would stay silent.
Recalc_End_Of_Function:
            Me.Cursor = Cursors.Default
            StatusText = String.Empty
            pbStatus.Value = 0
            EnableRecalc = True

            If m_strError <> String.Empty Then
                MessageBox.Show(m_strError, "Spec Writer", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            End If
        End Sub

        'This function convert Controls Values to SwVariant.
        Public Function GetQuestionValue(ByVal quest As Question, ByVal collSymbolValues As SwVariantCollection) As SwVariant
            ' Converts a question's control state into a symbol value. Disabled controls give
            ' neutral values: False for checkboxes, since Nothing assigned to a Boolean is False,
            ' an empty string for lists, text and labels, and 0 for numerics. Other types give an
            ' integer 0.
            Select Case quest.QuestionType
                Case Aldenor.Qt.Prometheus.QuestionTypes.CheckBox
                    Dim boolChecked As Boolean
                    If Not quest.Control.Enabled Then
                        boolChecked = Nothing
                    Else
                        boolChecked = quest.CheckBox.Checked
                    End If
                    Return New SwVariant(boolChecked)
                Case Aldenor.Qt.Prometheus.QuestionTypes.ListBox
                    Dim strValueText As String
                    If Not quest.Control.Enabled Then
                        strValueText = String.Empty
                    Else
                        strValueText = SwComboBox.GetSelectedSwListBoxItemValue(quest.ComboBox)
                    End If
                    Return New SwVariant(strValueText)
                Case Aldenor.Qt.Prometheus.QuestionTypes.TextBox
                    Dim strValueText As String
                    If Not quest.Control.Enabled Then
                        strValueText = String.Empty
                    Else
                        strValueText = quest.TextBox.Text
                    End If
                    Return New SwVariant(strValueText)
                Case Aldenor.Qt.Prometheus.QuestionTypes.Label
                    Dim strValueText As String
                    If Not quest.Control.Enabled Then
                        strValueText = String.Empty
                    Else
                        strValueText = quest.Label.Text
                    End If
                    Return New SwVariant(strValueText)
                Case Aldenor.Qt.Prometheus.QuestionTypes.Numeric
                    Dim intValue As Integer
                    If Not quest.Control.Enabled Then
                        intValue = 0
                    Else
                        intValue = CInt(quest.NumericUpDown.Value)
                    End If
                    Return New SwVariant(intValue)
                ' Variable questions evaluate their first EnableConditions entry against the given
                ' table, or an empty one when none is given; with no entries they yield 0.
                Case Aldenor.Qt.Prometheus.QuestionTypes.Variable
                    If quest.EnableConditions.Count = 0 Then
                        Return New SwVariant(SwVariantType.Integer, 0)
                    Else
                        Dim params2 As New SwExpressionEvaluateParameters
                        params2.SymbolTableVariantCollection = collSymbolValues

                        If collSymbolValues IsNot Nothing Then
                            params2.SymbolTableVariantCollection = collSymbolValues
                        Else
                            params2.SymbolTableVariantCollection = New SwVariantCollection
                        End If

                        Return SwExpression.Evaluate(quest.EnableConditions(0), params2)
                    End If
                ' Call questions treat the first entry as the name of a routine run by
                ' MakeQuestionCall, so computing their value has that routine's side effects.
                Case Aldenor.Qt.Prometheus.QuestionTypes.Call
                    If quest.EnableConditions.Count = 0 Then
                        Return New SwVariant(SwVariantType.Integer, 0)
                    Else
                        Dim params2 As New SwExpressionEvaluateParameters
                        params2.SymbolTableVariantCollection = collSymbolValues

                        If collSymbolValues IsNot Nothing Then
                            params2.SymbolTableVariantCollection = collSymbolValues
                        Else
                            params2.SymbolTableVariantCollection = New SwVariantCollection
                        End If

                        Return MakeQuestionCall(quest.EnableConditions(0), params2)
                    End If
                Case Else
                    Return New SwVariant(SwVariantType.Integer, 0)
            End Select
        End Function

        ''' <summary>
        ''' Matches the routine name case-insensitively and returns True on success. On any error it
        ''' shows a message box and returns the same "Unknown Call function" string whether the name
        ''' was unmatched or the matched routine reported an error.
        ''' </summary>
        Public Function MakeQuestionCall(ByVal strExpression As String, _
                ByVal params As SwExpressionEvaluateParameters) As SwVariant
            Dim strError As String = String.Empty
            Dim strErrorExpression As String = String.Empty

            Select Case strExpression.ToLower
                Case "calculatepoints"
                    CalculatePoints(params, strError, strErrorExpression)
                    If strError <> String.Empty Then
                        GoTo error_function
                    Else
                        Return New SwVariant(True)
                    End If

                Case "allocatepointstoconfigurations"
                    AllocatePointsToConfigurations(params, strError)
                    If strError <> String.Empty Then
                        GoTo error_function
                    Else
                        Return New SwVariant(True)
                    End If

                Case "calculateslinks"
                    CalculateSLinks(params, strError, "")
                    If strError <> String.Empty Then
                        GoTo error_function
                    Else
                        Return New SwVariant(True)
                    End If

                Case "getcurrentconfiguration"
                    GetCurrentConfiguration(params, strError)
                    If strError <> String.Empty Then
                        GoTo error_function
                    Else
                        Return New SwVariant(True)
                    End If

                Case "configuresatellitepointsforconfiguration"
                    ConfigureSatellitePointsForConfiguration(params, strError, "")
                    If strError <> String.Empty Then
                        GoTo error_function
                    Else
                        Return New SwVariant(True)
                    End If

                ' An unmatched name sets the error and falls through to the shared error block.
                Case Else
                    strError = "Unknown Call function '" & strExpression & "'"

            End Select
error_function:
            If strError <> String.Empty Then
                MessageBox.Show(strError, VeltaLiaGlobals.Current.ApplicationTitle, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                Return New SwVariant(SwVariantType.String, "Unknown Call function '" & strExpression & "'")
            End If

            Return New SwVariant(True)
        End Function

        'Loops through questions to return CollectionSymbol and its type.
        Public Function GetSymbolValues() As SwVariantCollection
            Dim collVariant As New SwVariantCollection
            For Each group As QuestionGroup In Me.QuestionGroupSet
                For Each quest As Question In group.Questions
                    Dim v_swvariant As SwVariant = GetQuestionValue(quest, collVariant)
                    collVariant.Add(v_swvariant, quest.PropertyName)
                Next
            Next

            Dim pSatellitePoints As SwVariantObject = GetSatellitePointsObject()
            If pSatellitePoints IsNot Nothing Then
                collVariant.Add(New SwVariant(pSatellitePoints), "SatellitePoints")
            End If

            Return collVariant
        End Function

        'Update or Add quest.PropertyName and Value to CollectionSymbolValues 
        Public Sub UpdateQuestionValue(ByVal collSymbolValues As SwVariantCollection, ByVal quest As Question)
            ' The old entry is removed before the new value is computed, so an expression that
            ' refers to its own property name does not see the stale value.
            collSymbolValues.Remove(quest.PropertyName)
            Dim varValue As SwVariant = GetQuestionValue(quest, collSymbolValues)
            collSymbolValues.Add(varValue, quest.PropertyName)
        End Sub

#End Region

#End Region

    End Class

#End Region

End Namespace
