' Abstract base for the typed data values that node properties hold. It keeps a dirty flag, a
' snapshot of the original value, the owning node property and the last error message. Subclasses
' supply copying, equality, an editor and loading from an object. ValueChanging lets handlers veto
' a change and give a message, and ValueChanged reports a change. XML and datarow loading throw
' unless a subclass overrides them, and the SQL text helpers work from ToString.
Imports Aldenor
Imports Aldenor.Types
Imports Aldenor.Xml
Imports Aldenor.Data
Imports System.Xml
Imports System.Data
Imports System.Windows.Forms

Namespace Dx
Public MustInherit Class VeltaLiaDxBase

	Private mvarIsDirty as Boolean
	''' <summary>
	''' Holds the snapshot made by CopyCurrentToOriginal, which IsCurrentEqualToOriginal compares
	''' with the current value.
	''' </summary>
	Private mvarOriginalValue as VeltaLiaDxBase
	Private mvarOwnerNodeProperty as Aldenor.Qt.Node.Base.VeltaLiaNodeProperty
	Private mvarErrorMessage as String = string.Empty
	Private mvarPrimitiveTypeName As String = string.Empty
	Private mvarRaiseQueryValueEvent As Boolean

	Public MustOverride Sub CopyFrom(ByVal dxFrom As VeltaLiaDxBase)
	Public MustOverride Overloads Function Equals(ByVal dx As VeltaLiaDxBase) As Boolean
	Public MustOverride Function GetEditor(ByVal boolReadOnly As Boolean) As Editors.VeltaLiaDxEditor
	''' <summary>
	''' The primitive editor's SaveProperty passes this result straight back to its caller.
	''' </summary>
	Public MustOverride Function LoadFromObject(ByVal obj As Object) As String

	Public Delegate Sub ValueChangedDelegate(ByVal sender As Object, ByVal e As VeltaLiaDxBaseEventArgs)
	Public Delegate Sub ValueChangingDelegate(ByVal sender As Object, ByVal e As VeltaLiaDxBaseEventArgs)

	Public Event ValueChanging As ValueChangingDelegate
	Public Event ValueChanged As ValueChangedDelegate

	Public Overridable Sub AddValueChangedHandler(ByVal handler As ValueChangedDelegate)
		' Removing first means a handler added twice is attached only once; removing a delegate
		' that is not attached does nothing.
		RemoveHandler ValueChanged, handler
		AddHandler ValueChanged,handler
	End Sub

	Public Overridable Sub RemoveValueChangedHandler(ByVal handler As ValueChangedDelegate)
		RemoveHandler ValueChanged, handler
	End Sub

	Public Overridable Sub AddValueChangingHandler(ByVal handler As ValueChangingDelegate)
		RemoveHandler ValueChanging, handler
		AddHandler ValueChanging,handler
	End Sub

	Public Overridable Sub RemoveValueChangingHandler(ByVal handler As ValueChangingDelegate)
		RemoveHandler ValueChanging, handler
	End Sub

	Protected Overridable Function OnValueChanging (ByVal dxOldValue As VeltaLiaDxBase, ByVal dxNewValue As VeltaLiaDxBase) As Boolean
		' Clear the old message first, so that a message from an earlier rejected change does not
		' outlive it.
		ErrorMessage = string.Empty
		Dim VeltaLiaDxBaseEventArgs As new VeltaLiaDxBaseEventArgs( dxOldValue,  dxNewValue)
		' Every handler shares one args object, so a later handler can overwrite Cancel or
		' ErrorMessage set by an earlier one. A True result means the change was vetoed.
		RaiseEvent ValueChanging(Me, VeltaLiaDxBaseEventArgs )
		If VeltaLiaDxBaseEventArgs.Cancel Then ErrorMessage = VeltaLiaDxBaseEventArgs.ErrorMessage
		Return VeltaLiaDxBaseEventArgs.Cancel
	End Function

	Protected Overridable Function OnValueChanged (ByVal dxOldValue As VeltaLiaDxBase, ByVal dxNewValue As VeltaLiaDxBase) As Boolean
		Dim VeltaLiaDxBaseEventArgs As new VeltaLiaDxBaseEventArgs( dxOldValue,  dxNewValue)
		RaiseEvent ValueChanged (Me, VeltaLiaDxBaseEventArgs )
		' Handlers see the same old and new pair; Cancel is reported only if a handler set it.
		Return VeltaLiaDxBaseEventArgs.Cancel
	End Function

	''' <summary>
	''' Carries the old and new values to handlers, which write Cancel and ErrorMessage back.
	''' </summary>
	Public Class VeltaLiaDxBaseEventArgs
		Inherits System.EventArgs
		Public Cancel As Boolean = false
		Public Original as VeltaLiaDxBase
		Public NewValue as VeltaLiaDxBase
		Public ErrorMessage as String

		Public Sub New(ByVal dxOldValue As VeltaLiaDxBase, ByVal  dxNewValue As VeltaLiaDxBase)
			Original = dxOldValue
			NewValue = dxNewValue
		End Sub
	End Class

	Public ReadOnly property TypeNameDisplay as string
		Get
			Return Me.GetType.Name
		End Get
	End Property

	''' <summary>
	''' Unless a subclass overrides this, it returns the type's full name, and the SQL helpers and
	''' CompareTo then work on that name.
	''' </summary>
	Public Overloads Overrides Function ToString() as string
		return Mybase.ToString()
	End Function

	Public Overridable Function ToSqlParamString( Optional ByVal boolLast as Boolean = False) as String
		Return SwString.StrSqlParam(ToString(), boolLast)
	End Function

	Public Overridable Function ToSqlString() as String
		Return SwString.StrSql(ToString())
	End Function


	''' <summary>
	''' Gives Nothing unless overridden, so CopyCurrentToOriginal then clears the snapshot and
	''' IsCurrentEqualToOriginal returns False.
	''' </summary>
	Public Overridable Function Clone() as VeltaLiaDxBase
		return nothing
	End Function

	Public Property IsDirty as Boolean
		Get
			Return mvarIsDirty
		End Get
		Set
			mvarIsDirty = Value
		End Set
	End Property


	Public Property RaiseQueryValueEvent as Boolean
		Get
			Return mvarRaiseQueryValueEvent
		End Get
		Set
			mvarRaiseQueryValueEvent = Value
		End Set
	End Property

	Public Property OriginalValue as VeltaLiaDxBase
		Get
			Return mvarOriginalValue
		End Get
		Set
			mvarOriginalValue = Value
		End Set
	End Property

	Public Property OwnerNodeProperty as Aldenor.Qt.Node.Base.VeltaLiaNodeProperty
		Get
			Return mvarOwnerNodeProperty
		End Get
		Set
			mvarOwnerNodeProperty = Value
		End Set
	End Property

	Public Property ErrorMessage as String
		Get
			Return mvarErrorMessage
		End Get
		Set
			mvarErrorMessage = Value
		End Set
	End Property

	Public Property PrimitiveTypeName as String
		Get
			Return mvarPrimitiveTypeName
		End Get
		Set
			mvarPrimitiveTypeName = Value
		End Set
	End Property

	Public Sub CopyCurrentToOriginal()
		OriginalValue = Clone()
	End Sub

	Public Function IsCurrentEqualToOriginal as Boolean
		' False when no snapshot exists; otherwise the subclass's Equals decides.
		Return OriginalValue IsNot nothing andalso Equals(OriginalValue)
	End Function

	Public Overridable Function CompareTo(ByVal dxObject As VeltaLiaDxBase) As Integer
		' Compares string forms, so numbers order as text; for example, "10" sorts before "9".
		return ToString().CompareTo(dxObject.ToString())
	End Function


	Public Overridable Function IsEmptyValue() as Boolean
		return False
	End Function


	Public Overridable Function EmptyValue() as VeltaLiaDxBase
		Return nothing
	End Function


	Public Sub SetToEmptyValue
		' The base EmptyValue gives Nothing, so the result depends on the subclass's EmptyValue
		' and CopyFrom.
		CopyFrom(EmptyValue())
	End Sub

	Public Overridable Function IsDefaultValue() as Boolean
		' A default set on the property definition wins. Without one, the empty value counts as
		' the default; for example, a double of 0 with no default counts as default.
		If OwnerNodeProperty IsNot nothing Then
			Dim propDef as Aldenor.Qt.Node.Base.VeltaLiaNodePropertyDefinition = OwnerNodeProperty.PropertyDefintion
			If propDef IsNot nothing Then
				If propDef.DefaultValue IsNot nothing Then
					Return Equals(propDef.DefaultValue)
				End If
			End If
		End If
		Return IsEmptyValue()
	End Function

	Public Overridable Function GetDataColumnType() as Type
		Return Nothing
	End Function

	Public Overridable Function GetVariantType() As SwVariantType
		' Integer maps to Long. Any unlisted type, or the base's Nothing, gives NotTranslatable.
		Dim Type as Type = GetDataColumnType()
		If Type is GetType(Integer) Then
			Return SwVariantType.Long
		ElseIf Type is GetType(string) Then
			Return SwVariantType.String
		ElseIf Type is GetType(double) Then
			Return SwVariantType.Double
		ElseIf Type is GetType(System.DateTime) Then
			Return SwVariantType.Date
		ElseIf Type is GetType(boolean) Then
			Return SwVariantType.Boolean
		End If
		Return SwVariantType.NotTranslatable
	End Function

	Public Overridable Function GetDataGridViewColumn() as DataGridViewColumn
		Return new DataGridViewTextBoxColumn()
	End Function

	Public Overridable Function SaveToXml(ByVal xmlProperties As XmlElement) As String
		' Types that support XML override this and LoadFromXml; the rest fail loudly.
		Throw new Exception("Class " & Me.GetType().Name & " does not support SaveToXml()")
	End Function

	Public Overridable Function LoadFromXml(ByVal xmlDataNode As XmlNode, Optional ByVal strPreviousName As String = "") As String
		Throw new Exception("Class " & Me.GetType().Name & " does not support LoadFromXml()")
	End Function

	Public Overridable Function LoadFromDatarow (ByVal dr As datarow, ByVal strFieldName as String) as String
		throw new Exception("Class " & Me.gettype().name & " does not support LoadFromDatarow()")
	End Function

	''' <summary>
	''' Does nothing by default, so types that do not override it leave the row unchanged.
	''' </summary>
	Public Overridable Sub FillDataRow (ByVal dr As datarow, ByVal strColumnName As String)
	End Sub
End Class
End Namespace
