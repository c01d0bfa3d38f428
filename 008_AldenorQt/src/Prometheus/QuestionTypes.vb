' Models a form of questions, each tied to one Windows Forms control chosen by its QuestionType.
' The questions sit in QuestionGroup objects, which a QuestionGroupSet holds in order. A Question
' maps its type to its control through Control and reports whether it is shown or editable;
' SetPropertyValue puts a text value into that control, which must be assigned first. Lookups by
' PropertyName ignore case and return the first match: groups are searched in list order, and
' questions in order within each group.
Namespace Prometheus
	Public Class QuestionChoiceValueGeneratedBase
		Private mvarDisplayText As String 'local copy
		Private mvarValueText As String 'local copy
		Private mvarEnableConditions As Generic.List(Of String) 'local copy

		Public Overridable Property DisplayText() As String
			Get
				Return mvarDisplayText
			End Get
			Set(ByVal Value As String)
				mvarDisplayText = Value
			End Set
		End Property

		Public Overridable Property ValueText() As String
			Get
				Return mvarValueText
			End Get
			Set(ByVal Value As String)
				mvarValueText = Value
			End Set
		End Property

		Public Overridable Property EnableConditions() As Generic.List(Of String)
			Get
				Return mvarEnableConditions
			End Get
			Set(ByVal Value As Generic.List(Of String))
				mvarEnableConditions = Value
			End Set
		End Property

	End Class
	''' <summary>
	''' Creates an empty EnableConditions list so callers can add conditions without a null check.
	''' </summary>
	Public Class QuestionChoiceValue
		Inherits QuestionChoiceValueGeneratedBase
		Public Sub New()
			MyBase.new()
			EnableConditions = New Generic.List(Of String)
		End Sub
	End Class

	Public Class QuestionGeneratedBase
		Private mvarQuestionType As QuestionTypes 'local copy
		Private mvarPropertyName As String 'local copy
		Private mvarCaption As String 'local copy
		Private mvarChoiceValues As Generic.List(Of QuestionChoiceValue) 'local copy
		Private mvarDefaultValue As String 'local copy
		Private mvarEnableConditions As Generic.List(Of String) 'local copy
		Private mvarConditionOp As String 'local copy
		Private mvarConditionValue As String 'local copy
		''' <summary>
		''' Separate from the Label field: Control returns Label for Label-type questions and never
		''' returns CaptionLabel.
		''' </summary>
		Private mvarCaptionLabel As System.Windows.Forms.Label 'local copy
		Private mvarComboBox As System.Windows.Forms.ComboBox 'local copy
		Private mvarCheckBox As System.Windows.Forms.CheckBox 'local copy
		Private mvarTextBox As System.Windows.Forms.TextBox 'local copy
		Private mvarNumericUpDown As System.Windows.Forms.NumericUpDown 'local copy
		''' <summary>
		''' SetPropertyValue does not check MinValue or MaxValue; out-of-range numbers are caught
		''' from the NumericUpDown itself.
		''' </summary>
		Private mvarMinValue As Double 'local copy
		Private mvarMaxValue As Double 'local copy
		Private mvarLabel As System.Windows.Forms.Label 'local copy

		Public Overridable Property QuestionType() As QuestionTypes
			Get
				Return mvarQuestionType
			End Get
			Set(ByVal Value As QuestionTypes)
				mvarQuestionType = Value
			End Set
		End Property

		Public Overridable Property PropertyName() As String
			Get
				Return mvarPropertyName
			End Get
			Set(ByVal Value As String)
				mvarPropertyName = Value
			End Set
		End Property

		Public Overridable Property Caption() As String
			Get
				Return mvarCaption
			End Get
			Set(ByVal Value As String)
				mvarCaption = Value
			End Set
		End Property

		Public Overridable Property ChoiceValues() As Generic.List(Of QuestionChoiceValue)
			Get
				Return mvarChoiceValues
			End Get
			Set(ByVal Value As Generic.List(Of QuestionChoiceValue))
				mvarChoiceValues = Value
			End Set
		End Property

		Public Overridable Property DefaultValue() As String
			Get
				Return mvarDefaultValue
			End Get
			Set(ByVal Value As String)
				mvarDefaultValue = Value
			End Set
		End Property

		Public Overridable Property EnableConditions() As Generic.List(Of String)
			Get
				Return mvarEnableConditions
			End Get
			Set(ByVal Value As Generic.List(Of String))
				mvarEnableConditions = Value
			End Set
		End Property

		Public Overridable Property ConditionOp() As String
			Get
				Return mvarConditionOp
			End Get
			Set(ByVal Value As String)
				mvarConditionOp = Value
			End Set
		End Property

		Public Overridable Property ConditionValue() As String
			Get
				Return mvarConditionValue
			End Get
			Set(ByVal Value As String)
				mvarConditionValue = Value
			End Set
		End Property

		Public Overridable Property CaptionLabel() As System.Windows.Forms.Label
			Get
				Return mvarCaptionLabel
			End Get
			Set(ByVal Value As System.Windows.Forms.Label)
				mvarCaptionLabel = Value
			End Set
		End Property

		Public Overridable Property ComboBox() As System.Windows.Forms.ComboBox
			Get
				Return mvarComboBox
			End Get
			Set(ByVal Value As System.Windows.Forms.ComboBox)
				mvarComboBox = Value
			End Set
		End Property

		Public Overridable Property CheckBox() As System.Windows.Forms.CheckBox
			Get
				Return mvarCheckBox
			End Get
			Set(ByVal Value As System.Windows.Forms.CheckBox)
				mvarCheckBox = Value
			End Set
		End Property

		Public Overridable Property TextBox() As System.Windows.Forms.TextBox
			Get
				Return mvarTextBox
			End Get
			Set(ByVal Value As System.Windows.Forms.TextBox)
				mvarTextBox = Value
			End Set
		End Property

		Public Overridable Property NumericUpDown() As System.Windows.Forms.NumericUpDown
			Get
				Return mvarNumericUpDown
			End Get
			Set(ByVal Value As System.Windows.Forms.NumericUpDown)
				mvarNumericUpDown = Value
			End Set
		End Property

		Public Overridable Property MinValue() As Double
			Get
				Return mvarMinValue
			End Get
			Set(ByVal Value As Double)
				mvarMinValue = Value
			End Set
		End Property

		Public Overridable Property MaxValue() As Double
			Get
				Return mvarMaxValue
			End Get
			Set(ByVal Value As Double)
				mvarMaxValue = Value
			End Set
		End Property

		Public Overridable Property Label() As System.Windows.Forms.Label
			Get
				Return mvarLabel
			End Get
			Set(ByVal Value As System.Windows.Forms.Label)
				mvarLabel = Value
			End Set
		End Property

	End Class
	Public Class Question
		Inherits QuestionGeneratedBase
		''' <summary>
		''' Creates EnableConditions but not ChoiceValues, which stays Nothing until assigned.
		''' </summary>
		Public Sub New()
			MyBase.new()
			EnableConditions = New Generic.List(Of String)
		End Sub
		''' <summary>
		''' Returns the one control field matching QuestionType, with ListBox questions using the
		''' ComboBox field; types without a control, such as Actions or WaitFor, give Nothing.
		''' </summary>
		Public Function Control() As System.Windows.Forms.Control
			Select Case QuestionType
				Case QuestionTypes.ListBox
					Return ComboBox
				Case QuestionTypes.CheckBox
					Return CheckBox
				Case QuestionTypes.Numeric
					Return NumericUpDown
				Case QuestionTypes.TextBox
					Return TextBox
				Case QuestionTypes.Label
					Return Label
				Case Else
					Return Nothing
			End Select
		End Function
		''' <summary>
		''' True for exactly the five types that Control maps to a control.
		''' </summary>
		Public Function IsVisibleQuestion() As Boolean
			Select Case QuestionType
				Case QuestionTypes.TextBox, QuestionTypes.ListBox, QuestionTypes.CheckBox, QuestionTypes.Numeric, QuestionTypes.Label
					Return True
				Case Else
					Return False
			End Select
		End Function
		''' <summary>
		''' Only the four input types return False; Label, Actions, WaitFor and any other type count
		''' as read-only.
		''' </summary>
		Public Function IsReadOnlyQuestion() As Boolean
			Select Case QuestionType
				Case QuestionTypes.TextBox, QuestionTypes.ListBox, QuestionTypes.CheckBox, QuestionTypes.Numeric
					Return False
				Case QuestionTypes.Label, QuestionTypes.Actions, QuestionTypes.WaitFor
					Return True
				Case Else
					Return True
			End Select
		End Function
		''' <summary>
		''' Writes the value into the control for this QuestionType, which must already be assigned.
		''' Returns False only when a Numeric value is rejected; every other type returns True,
		''' including types with no control, where nothing is written.
		''' </summary>
		Public Function SetPropertyValue(ByVal strPropertyValue As String) As Boolean
			Select Case QuestionType
				Case QuestionTypes.ListBox
					Aldenor.Windows.Forms.SwComboBox.SetValueText(ComboBox, strPropertyValue)
				Case QuestionTypes.CheckBox
					CheckBox.Checked = Aldenor.Types.SwBoolean.Parse(strPropertyValue)
				Case QuestionTypes.Numeric
					Try
						' Val reads the leading number and gives 0 when there is none, so "12abc"
						' sets 12; a value outside the control's Minimum to Maximum range throws
						' and is reported as False.
						NumericUpDown.Value = Val(strPropertyValue)
					Catch ex As Exception
						Return False
					End Try
				Case QuestionTypes.TextBox
					TextBox.Text = strPropertyValue
				Case QuestionTypes.Label
					Label.Text = strPropertyValue
			End Select
			Return True
		End Function
	End Class

	Public Class QuestionGroupGeneratedBase
		Private mvarQuestions As Generic.List(Of Question) 'local copy
		Private mvarTitle As String 'local copy
		Private mvarPageBreak As Boolean 'local copy
		Private mvarPageTitle As String 'local copy
		Private mvarColumnBreak As Boolean 'local copy
		Private mvarColumnCount As Integer 'local copy
		Private mvarLocationY As Integer 'local copy

		Public Overridable Property Questions() As Generic.List(Of Question)
			Get
				Return mvarQuestions
			End Get
			Set(ByVal Value As Generic.List(Of Question))
				mvarQuestions = Value
			End Set
		End Property

		Public Overridable Property Title() As String
			Get
				Return mvarTitle
			End Get
			Set(ByVal Value As String)
				mvarTitle = Value
			End Set
		End Property

		Public Overridable Property PageBreak() As Boolean
			Get
				Return mvarPageBreak
			End Get
			Set(ByVal Value As Boolean)
				mvarPageBreak = Value
			End Set
		End Property

		Public Overridable Property PageTitle() As String
			Get
				Return mvarPageTitle
			End Get
			Set(ByVal Value As String)
				mvarPageTitle = Value
			End Set
		End Property

		Public Overridable Property ColumnBreak() As Boolean
			Get
				Return mvarColumnBreak
			End Get
			Set(ByVal Value As Boolean)
				mvarColumnBreak = Value
			End Set
		End Property

		Public Overridable Property ColumnCount() As Integer
			Get
				Return mvarColumnCount
			End Get
			Set(ByVal Value As Integer)
				mvarColumnCount = Value
			End Set
		End Property

		Public Overridable Property LocationY() As Integer
			Get
				Return mvarLocationY
			End Get
			Set(ByVal Value As Integer)
				mvarLocationY = Value
			End Set
		End Property

	End Class
	Public Class QuestionGroup
		Inherits QuestionGroupGeneratedBase

		''' <summary>
		''' ColumnCount starts at 1. Questions is not created here, so it must be assigned before
		''' FindQuestionByPropertyName or HasOnlyCheckboxes runs.
		''' </summary>
		Public Sub New()
			MyBase.New()
			ColumnCount = 1
		End Sub
		''' <summary>
		''' Compares lower-cased names and returns the first match or Nothing; a question whose
		''' PropertyName is Nothing throws here.
		''' </summary>
		Public Function FindQuestionByPropertyName(ByVal strPropertyName As String) As Question
			For Each quQuestion As Question In Questions
				If quQuestion.PropertyName.ToLower = strPropertyName.ToLower Then Return quQuestion
			Next
			Return Nothing
		End Function
		''' <summary>
		''' An empty group returns True, since no question fails the check.
		''' </summary>
		Public Function HasOnlyCheckboxes() As Boolean
			For Each quQuestion As Question In Questions
				If quQuestion.QuestionType <> QuestionTypes.CheckBox _
				Then Return False
			Next
			Return True
		End Function
	End Class
	''' <summary>
	''' A list of groups in display order, with search and counting across all of them.
	''' </summary>
	Public Class QuestionGroupSet
		Inherits Generic.List(Of QuestionGroup)

		''' <summary>
		''' Returns the first match in group order, so a question in a later group with the same
		''' PropertyName is never returned.
		''' </summary>
		Public Function FindQuestionByPropertyName(ByVal strPropertyName As String) As Question
			For Each grGroup As QuestionGroup In Me
				Dim quQuestion As Question
				quQuestion = grGroup.FindQuestionByPropertyName(strPropertyName)
				If quQuestion IsNot Nothing Then Return quQuestion
			Next
			Return Nothing
		End Function
		''' <summary>
		''' Counts every question in every group, including Label, Actions and WaitFor questions
		''' that take no input; each group's Questions must be assigned.
		''' </summary>
		Public Function TotalQuestionCount() As Integer
			Dim intCount As Integer = 0
			For Each grGroup As QuestionGroup In Me
				intCount += grGroup.Questions.Count
			Next
			Return intCount
		End Function
	End Class

End Namespace
