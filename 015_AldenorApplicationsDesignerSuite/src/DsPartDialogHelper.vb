''' <summary>
''' Base helper that builds custom property controls for a part properties dialog and tracks where
''' the next control goes. Subclasses override the three overridable functions, set LayoutContainer,
''' then call AddCheckbox or AddLabeledTextbox. Each add places its controls at the current LayoutY,
''' appends them to LayoutContainer, then advances LayoutY and LayoutTabIndex so the next control
''' lands below with the next tab stop. The shape being edited comes from the form passed to the
''' constructor.
''' </summary>
Public Class DsPartDialogHelper

	Private mvarPartPropertiesForm As frmDsPartProperties
	Private mvarPage1CustomPropertiesGroupBox As GroupBox
	Private mvarShape As DsShape

	Private mvarLayoutY As Integer
	''' <summary>
	''' Next tab index to hand out; starts at 1 and the add methods only ever increase it.
	''' </summary>
	Private mvarLayoutTabIndex As Integer = 1
	Private mvarLayoutContainer As Control	'	Group box or panel containing custom property controls
	Public Const LayoutYSpacing As Integer = 6

	Public Property PartPropertiesForm() As frmDsPartProperties
		Get
			Return mvarPartPropertiesForm
		End Get
		Set(ByVal Value As frmDsPartProperties)
			mvarPartPropertiesForm = Value
			' Setting the form also replaces the shape with the form's shape, so Shape must be
			' assigned afterwards to use a different one.
			mvarShape = Value.Shape
		End Set
	End Property

	Public Property Shape() As DsShape
		Get
			Return mvarShape
		End Get
		Set(ByVal Value As DsShape)
			mvarShape = Value
		End Set
	End Property

	Public Property Page1CustomPropertiesGroupBox() As GroupBox
		Get
			Return mvarPage1CustomPropertiesGroupBox
		End Get
		Set(ByVal Value As GroupBox)
			mvarPage1CustomPropertiesGroupBox = Value
		End Set
	End Property

	Public Property LayoutY() As Integer
		Get
			Return mvarLayoutY
		End Get
		Set(ByVal Value As Integer)
			mvarLayoutY = Value
		End Set
	End Property

	Public Property LayoutTabIndex() As Integer
		Get
			Return mvarLayoutTabIndex
		End Get
		Set(ByVal Value As Integer)
			mvarLayoutTabIndex = Value
		End Set
	End Property

	Public Property LayoutContainer() As Control
		Get
			Return mvarLayoutContainer
		End Get
		Set(ByVal Value As Control)
			mvarLayoutContainer = Value
			' Assigning a container also makes it visible.
			mvarLayoutContainer.Visible = True
		End Set
	End Property

	Public Sub New(ByVal frmPartProperties As frmDsPartProperties)
	   PartPropertiesForm = frmPartProperties
	End Sub
	''' <summary>
	''' Overridable hooks; the base versions do nothing and return String.Empty.
	''' </summary>
	Public Overridable Function CreateCustomPropertyControls() As String
		Return String.Empty
	End Function
	Public Overridable Function ReadCustomPropertyValuesFromShape() As String
		Return String.Empty
	End Function
	Public Overridable Function WriteCustomPropertyValuesToShape() As String
		Return String.Empty
	End Function
	''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
	'	Create standard controls
	''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
	Public Function AddCheckbox(ByVal strControlName As String, ByVal strText As String) As CheckBox
		Dim ckbNew As New CheckBox
		ckbNew.Location = New Point(8, LayoutY)
		ckbNew.Name = strControlName
		ckbNew.TabIndex = LayoutTabIndex
		ckbNew.Text = strText

		LayoutContainer.Controls.Add(ckbNew)

		LayoutTabIndex = LayoutTabIndex + 1
		' Example: with LayoutY at 10 and a checkbox 24 high, the next control starts at 10 + 24 +
		' 6 = 40.
		LayoutY = LayoutY + ckbNew.Height + LayoutYSpacing

		Return ckbNew
	End Function

	Public Function AddLabeledTextbox(ByVal strControlName As String, ByVal strText As String, ByVal intTextboxWidth As Integer) As TextBox
		'	Add label
		Dim lblNew As New Label
		lblNew.Location = New Point(6, LayoutY)
		lblNew.Name = "lbl" & strControlName
		lblNew.Size = New Size(68, 20)
		lblNew.TabIndex = LayoutTabIndex
		lblNew.Text = strText
		lblNew.TextAlign = ContentAlignment.MiddleRight

		'	Add TextBox
		Dim txtNew As New TextBox
		txtNew.Location = New Point(80, LayoutY)
		txtNew.Name = strControlName
		txtNew.Size = New Size(intTextboxWidth, 42)
		' The label takes tab index N and the textbox N + 1, so the counter advances by two below.
		txtNew.TabIndex = LayoutTabIndex + 1
		txtNew.Text = ""

		LayoutContainer.Controls.Add(lblNew)
		LayoutContainer.Controls.Add(txtNew)

		LayoutTabIndex = LayoutTabIndex + 2
		LayoutY = LayoutY + txtNew.Height + LayoutYSpacing

		Return txtNew
	End Function

End Class
