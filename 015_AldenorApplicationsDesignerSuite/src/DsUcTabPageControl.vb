' Describes one configurable control on a designer tab page and builds a concrete subclass for it
' from an XML element. CreateFromXml reads ControlType, and CreateTabPageControl uses reflection
' to create the subclass named after that type. LoadFromXml then fills the properties, and
' subclasses supply the WinForms control and how values move to and from a Visio shape. Setting
' Control attaches a DsUcTabPageControlTagInfo to the control's Tag, which the list's enabler
' wiring later reads.
Imports Aldenor.Xml
Imports Aldenor.Types

Public Class DsUcTabPageControl

	Property Controller As DsUcController
	Property ParentList As DsUcTabPageControlList
	Property ID As String = String.Empty
	Property NameSuffix As String = String.Empty
	Property ControlType As DsUcTabPageControlType
	''' <summary>
	''' IDs of checkbox controls that enable or disable this control; LoadFromXml appends to this
	''' list, so loading twice keeps both entries.
	''' </summary>
	Property EnablerIds As New List(Of String)

	''' <summary>
	''' IDs of combobox controls that enable this control; like EnablerIds, it is appended to on
	''' each load.
	''' </summary>
	Property EnablerCombos As New List(Of String)
	Property ClearOnDisable As Boolean = False
	Property Title As String = String.Empty
	Property Text As String = String.Empty
	Property DefaultText As String = String.Empty
	Property ColumnSpan As Integer
	Property RowSpan As Integer
	''' <summary>
	''' Defaults to Left and Top; LoadFromXml replaces it only when the element has an Anchor
	''' attribute.
	''' </summary>
	Property Anchor As AnchorStyles = AnchorStyles.Left Or AnchorStyles.Top
	Property Width As Integer
	Property HeaderWidth As Integer
	Property EnablerFunction As DsUcTabPageControlEnablerFunction = DsUcTabPageControlEnablerFunction.Unknown
	Private mvarControl As Control = Nothing

	''' <summary>
	''' Assigning a control gives it a DsUcTabPageControlTagInfo if its Tag is empty, and an
	''' existing Tag is kept; the enabler wiring in DsUcTabPageControlList casts this Tag.
	''' </summary>
	Public Property Control As Control
		Get
			Return mvarControl
		End Get
		Set(value As Control)
			mvarControl = value
			If value IsNot Nothing AndAlso value.Tag Is Nothing Then
				value.Tag = New DsUcTabPageControlTagInfo(Me, value)
			End If
		End Set
	End Property

	Public Sub New()
	End Sub
	Public Sub New(strID As String, strNameSuffix As String, strText As String)
		Me.ID = strID
		Me.NameSuffix = strNameSuffix
		Me.Text = strText


	End Sub

	''' <summary>
	''' Combines ID and suffix, e.g. ID "Amount" with suffix "2" gives "Amount_2", and an empty
	''' suffix gives just "Amount".
	''' </summary>
	Public ReadOnly Property Name As String
		Get
			If NameSuffix = String.Empty Then
				Return ID
			Else
				Return String.Format("{0}_{1}", ID, NameSuffix)
			End If
		End Get
	End Property

	''' <summary>
	''' Overwrites type, text, size and enabler settings from attributes, with missing ones falling
	''' back to empty, zero, False or Unknown; NameSuffix and HeaderWidth are not read here.
	''' </summary>
	Public Overridable Sub LoadFromXml(xmlControl As System.Xml.XmlElement)

		ControlType = SwXml.GetAttributeEnum(Of DsUcTabPageControlType)(xmlControl, "ControlType",
															  DsUcTabPageControlType.Unknown)
		ID = SwXml.GetAttributeString(xmlControl, "ID", "")
		Text = SwXml.GetAttributeString(xmlControl, "Text", "")
		DefaultText = SwXml.GetAttributeString(xmlControl, "DefaultText", "")
		Title = SwXml.GetAttributeString(xmlControl, "Title", "")
		ColumnSpan = SwXml.GetAttributeInteger(xmlControl, "ColumnSpan", 0)
		RowSpan = SwXml.GetAttributeInteger(xmlControl, "RowSpan", 0)
		Width = SwXml.GetAttributeInteger(xmlControl, "Width", 0)
		ClearOnDisable = SwXml.GetAttributeBoolean(xmlControl, "ClearOnDisable", False)
		EnablerFunction = SwXml.GetAttributeEnum(Of DsUcTabPageControlEnablerFunction)(xmlControl, "EnablerFunction",
																					   DsUcTabPageControlEnablerFunction.Unknown)
		' A single EnablerID attribute may still hold several IDs separated by ";", which are
		' split during checkbox wiring.
		Dim strEnablerID As String = SwXml.GetAttributeString(xmlControl, "EnablerID", "")
		If strEnablerID <> String.Empty Then
			EnablerIds.Add(strEnablerID)
		End If
		Dim strComboEnablerID As String = SwXml.GetAttributeString(xmlControl, "EnablerComboID", "")
		If strComboEnablerID <> String.Empty Then
			EnablerCombos.Add(strComboEnablerID)
		End If

		If xmlControl.HasAttribute("Anchor") Then
			Anchor = SwXml.GetAttributeEnum(Of AnchorStyles)(xmlControl, "Anchor", AnchorStyles.None)
		End If

	End Sub

	Public Overridable Function CreateWinFormControl() As Control
		'override this one to create and instance of the corresponding winform control, eg DevExpress.XtraEditors.TextEdit
		Return Nothing
	End Function
	Public Overridable Sub LoadFormValueFromShape(shp As Microsoft.Office.Interop.Visio.Shape, ctrl As Control,
												  boolUseDiagnosticValues As Boolean)
		'override this to define how the value will be loaded if new form is brought up
	End Sub
	Public Overridable Sub SaveFormValueToShape(shp As Microsoft.Office.Interop.Visio.Shape, ctrl As Control,
												boolSetToDiagnosticValue As Boolean, boolSetToDefaultValue As Boolean)
		'override this to save value to shape

	End Sub

	''' <summary>
	''' The class name is built from this class's namespace plus "DsUcTabPage" and the enum name,
	''' e.g. a type named TextBox resolves to "&lt;namespace&gt;.DsUcTabPageTextBox".
	''' </summary>
	Public Shared Function CreateTabPageControl(intControlType As DsUcTabPageControlType,
												cont As DsUcController) As DsUcTabPageControl
		Dim f As DsUcTabPageControl = Nothing

		Dim tp As Type = GetType(DsUcTabPageControl)
		' Namespace taken from the full type name up to its last dot.
		Dim ns As String = SwString.StrLeftBeforeLastString(tp.FullName, ".", "")

		' The lookup runs in the calling assembly and ignores case, and the result is cast to the
		' base class.
		f = CType(Reflection.Assembly.GetCallingAssembly.CreateInstance(ns & ".DsUcTabPage" & intControlType.ToString, True), DsUcTabPageControl)
		If f Is Nothing Then Stop
		f.Controller = cont

		Return f
	End Function

	''' <summary>
	''' Returns Nothing when ControlType is missing or Unknown; otherwise creates the subclass and
	''' loads all its attributes from the same element.
	''' </summary>
	Public Shared Function CreateFromXml(xmlPoint As System.Xml.XmlElement, controller As DsUcController) _
		As DsUcTabPageControl
		Dim intFieldType As DsUcTabPageControlType =
				SwXml.GetAttributeEnum(Of DsUcTabPageControlType)(xmlPoint, "ControlType",
																  DsUcTabPageControlType.Unknown)
		If intFieldType = DsUcTabPageControlType.Unknown Then Return Nothing

		Dim oField As DsUcTabPageControl = CreateTabPageControl(intFieldType, controller)
		oField.LoadFromXml(xmlPoint)

		Return oField

	End Function

End Class
