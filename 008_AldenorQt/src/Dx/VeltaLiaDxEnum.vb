' Holds one value of an enum type T, plus free "other" text, as a property data value on top of
' VeltaLiaDxBase. The Value and OtherText setters run every change through OnValueChanging and
' OnValueChanged using snapshot copies, while LoadFromObject, CopyFrom and Clone write the fields
' directly and raise no change events. Each output uses a different text form. XML writes the
' member name, SQL writes the underlying number, and data rows and grid columns write the
' description taken from VeltaLiaEnumDescriptionAttribute. LoadFromDatarow accepts a number, a
' member name or a description.
Imports System.Xml
Imports System.Reflection
Imports Aldenor.Qt.Dx.Editors
Imports Aldenor.Data
Imports Aldenor.Types
Imports Aldenor.Xml
Imports AldenorCs.Data

Namespace Dx
    Public Class VeltaLiaDxEnum(Of T) : Inherits VeltaLiaDxBase
        ''' <summary>
        ''' Starts as Nothing, which for an enum T is its zero value, whether or not a member has
        ''' that value.
        ''' </summary>
        Private mvarValue As T = Nothing
        Private mvarOtherText As String = String.Empty
        Public Sub New()
            ' An enum is reported as an Integer primitive, which matches the numeric form
            ' ToSqlParamString writes.
            PrimitiveTypeName = "Integer"
        End Sub
        Public Sub New(ByVal intValue As T)
            mvarValue = intValue
            PrimitiveTypeName = "Integer"
        End Sub
        Public Sub New(ByVal intValue As T, ByVal strOtherText As String)
            mvarValue = intValue
            mvarOtherText = strOtherText
            PrimitiveTypeName = "Integer"
        End Sub

        ''' <summary>
        ''' Both this and AllowsOtherValue are override points. While AllowsOtherValue returns
        ''' False, CopyFrom does not copy the other text and Equals ignores it.
        ''' </summary>
        Public Overridable Function OtherValue() As T
            Return Nothing
        End Function

        Public Overridable Function AllowsOtherValue() As Boolean
            Return False
        End Function

        Property Value() As T
            Get
                Return mvarValue
            End Get
            Set(ByVal value As T)
                ' If OnValueChanging returns True, the change is abandoned. The snapshots are
                ' plain VeltaLiaDxEnum(Of T) even when this instance is a subclass, and each
                ' carries the other text as it was.
                If Not mvarValue.Equals(value) Then
                    Dim dxNew As New VeltaLiaDxEnum(Of T)(value, mvarOtherText)
                    If OnValueChanging(Me, dxNew) Then Exit Property
                    Dim dxOld As New VeltaLiaDxEnum(Of T)(mvarValue, mvarOtherText)
                    mvarValue = value
                    IsDirty = True
                    OnValueChanged(dxOld, Me)
                End If
            End Set
        End Property

        Property OtherText() As String
            Get
                Return mvarOtherText
            End Get
            Set(ByVal value As String)
                ' Changing only the text takes the same changing, dirty and changed path as Value,
                ' so listeners see a text edit as a value change.
                If mvarOtherText <> value Then
                    Dim dxNew As New VeltaLiaDxEnum(Of T)(mvarValue, value)
                    If OnValueChanging(Me, dxNew) Then Exit Property
                    Dim dxOld As New VeltaLiaDxEnum(Of T)(mvarValue, mvarOtherText)
                    mvarOtherText = value
                    IsDirty = True
                    OnValueChanged(dxOld, Me)
                End If
            End Set
        End Property

        Public ReadOnly Property Description() As String
            Get
                ' For a number with no named member, GetName returns Nothing, which VB compares
                ' equal to an empty string. The attribute lookup is then skipped and the
                ' description is Nothing.
                Dim strName As String = [Enum].GetName(GetType(T), Value)
                Description = strName
                If strName <> String.Empty Then
                    Dim fcInfo As FieldInfo = GetType(T).GetField(strName)
                    ' Only the first description attribute is used, and a member without one is
                    ' described by its own name.
                    Dim aryAttributes() As Object = fcInfo.GetCustomAttributes(GetType(VeltaLiaEnumDescriptionAttribute), True)
                    If aryAttributes.Length > 0 Then
                        Dim da As VeltaLiaEnumDescriptionAttribute = aryAttributes(0)
                        Description = da.Description
                    End If
                End If
            End Get
        End Property

        Public Overrides Sub CopyFrom(ByVal dxFrom As VeltaLiaDxBase)
            ' Copies only from an instance of exactly the same runtime type and silently does
            ' nothing otherwise. No change events fire and IsDirty is untouched.
            If dxFrom.GetType Is Me.GetType Then CopyFrom(DirectCast(dxFrom, VeltaLiaDxEnum(Of T)))
        End Sub

        Public Overloads Sub CopyFrom(ByVal dxFrom As VeltaLiaDxEnum(Of T))
            mvarValue = dxFrom.mvarValue
            If AllowsOtherValue() Then mvarOtherText = dxFrom.OtherText
        End Sub

        Public Overloads Overrides Function Equals(ByVal dx As VeltaLiaDxBase) As Boolean
            ' Instances of different runtime types are never equal, even when they hold the same
            ' enum value.
            If dx.GetType IsNot Me.GetType Then Return False
            Return Equals(DirectCast(dx, VeltaLiaDxEnum(Of T)))
        End Function
        Public Overloads Function Equals(ByVal dx As VeltaLiaDxEnum(Of T)) As Boolean
            Equals = mvarValue.Equals(dx.mvarValue) AndAlso (Not AllowsOtherValue() OrElse OtherText = dx.OtherText)
        End Function

        Public Overrides Function GetEditor(ByVal boolReadOnly As Boolean) As VeltaLiaDxEditor
            Return New VeltaLiaDxEnumEditor(Of T)(Me, boolReadOnly)
        End Function

        Public Overrides Function ToSqlParamString(Optional ByVal boolLast As Boolean = False) As String
            ' The "d" format writes an enum's underlying integer, so a member whose value is 3 is
            ' stored as "3" rather than by its name.
            Return SwString.StrSqlParam(String.Format("{0:d}", Value), boolLast)
        End Function

        Public Overrides Function ToSqlString() As String
            Return MyBase.ToSqlString()
        End Function

        Public Overrides Function Clone() As VeltaLiaDxBase
            ' The copy is of this instance's own type, as CopyFrom and Equals need the exact type.
            Dim dxClone As VeltaLiaDxEnum(Of T) = DirectCast(Activator.CreateInstance(Me.GetType), VeltaLiaDxEnum(Of T))
            ' The fields are set directly, so the clone raises no change events. CreateInstance
            ' needs the runtime type to have a public parameterless constructor.
            dxClone.mvarValue = mvarValue
            dxClone.mvarOtherText = mvarOtherText
            Return dxClone
        End Function

        ''' <summary>The member's name, as SaveToXml and ToSqlString write it and ParseObject reads it back.</summary>
        Public Overrides Function ToString() As String
            Return mvarValue.ToString()
        End Function

#Region " XML Functions "
        Public Overrides Function SaveToXml(ByVal xmlProperties As XmlElement) As String
            ' Only the member name goes into the element. The other text is not written, so a load
            ' from XML restores it as empty.
            Dim xmlProp As XmlElement = SwXml.CreateChildElementNode(xmlProperties, Me.OwnerNodeProperty.PropertyDefintion.PropertyName)
            xmlProp.InnerText = Me.ToString
            xmlProperties.AppendChild(xmlProp)
            Return String.Empty
        End Function
        Public Overrides Function LoadFromXml(ByVal xmlDataNode As System.Xml.XmlNode, Optional ByVal strPreviousName As String = "") As String
            ' A non-empty strPreviousName reads the element stored under an older property name.
            ' For example, "OldColor" gives the XPath "Properties/OldColor".
            Dim strPropXPath As String = "Properties/" + IIf(strPreviousName = String.Empty, Me.OwnerNodeProperty.PropertyDefintion.PropertyName, strPreviousName).ToString
            Dim xmlProp As System.Xml.XmlNode = xmlDataNode.SelectSingleNode(strPropXPath)
            If Not xmlProp Is Nothing Then
                Return Me.LoadFromObject(xmlProp.InnerText)
            End If
            Return "Property Not Found"
        End Function
#End Region

        Public Overloads Overrides Function LoadFromObject(ByVal obj As Object) As String
            Dim strOtherText As String = String.Empty
            ' The fields are assigned directly, so loading never marks the value dirty or raises
            ' change events. An unparsable input leaves T's zero value and empty other text, and
            ' still returns an empty message.
            mvarValue = ParseObject(obj, strOtherText)
            mvarOtherText = strOtherText
            Return String.Empty
        End Function

        Public Function ParseObject(ByVal obj As Object, ByRef strOtherText As String) As T
            Try
                strOtherText = String.Empty
                Dim strObj As String = obj.ToString
                ' Text such as "Other: blue" is split at the colon by the SwString helpers. The
                ' trimmed part after it becomes the other text and the part before it is parsed as
                ' the enum.
                If strObj.Contains(":") Then
                    strOtherText = SwString.StrRightAfterString(strObj, ":").Trim
                    strObj = SwString.StrLeftBeforeString(strObj, ":", "").Trim
                End If
                ' Enum.Parse matches member names case-sensitively and also accepts numeric
                ' strings, including numbers with no named member. Any failure is caught and
                ' returns Nothing, that is, T's zero value.
                Return [Enum].Parse(GetType(T), strObj)
            Catch ex As Exception
                Return Nothing
            End Try
        End Function

        ''' <summary>
        ''' Loads enumeration from its value or description.
        ''' </summary>
        Public Overloads Overrides Function LoadFromDatarow(ByVal dr As DataRow, ByVal strFieldName As String) As String
            Try
                Dim objValue As Object = dr(strFieldName)
                ' Numeric cells go straight to the Value property. Text is tried first as a member
                ' name through SwEnum.Parse and then as a description through ParseDescription.
                Dim boolValue As Boolean = IsNumeric(objValue)
                If boolValue Then
                    objValue = CType(objValue, Integer)
                    ' Unlike LoadFromObject, both branches assign through the Value property, so
                    ' loading from a row fires the change events and sets IsDirty.
                    Me.Value = objValue
                Else
                    Dim strValue As String = objValue.ToString
                    Dim enumValue As T = CType(CObj(SwEnum.Parse(GetType(T), strValue, 0)), T)
                    If enumValue Is Nothing Then enumValue = ParseDescription(strValue)
                    If enumValue Is Nothing Then
                        Return "Unable to convert value " + dr(strFieldName).ToString + " to " + GetType(T).Name
                    End If
                    Me.Value = enumValue
                End If
                Return String.Empty
            Catch ex As Exception
                ' A missing column shows up as an exception on the first dr(strFieldName), so the
                ' column check comes before the message that would read the same cell again.
                If Not dr.Table.Columns.Contains(strFieldName) Then
                    Return "Unable to find column for field '" + strFieldName + "'"
                End If
                Return "Unable to convert value " + dr(strFieldName).ToString + " to " + GetType(T).Name + ": " + ex.Message
            End Try
        End Function

        ''' <summary>
        ''' Each member is compared under its description, or under its name if it has none. The
        ''' comparison is case-insensitive, and the first match wins. A member described as "Light
        ''' Gray" matches "light gray" but not its own name. With no match the result is Nothing,
        ''' which is T's zero value.
        ''' </summary>
        Public Shared Function ParseDescription(ByVal strDescription As String) As T
            Dim names() As String = [Enum].GetNames(GetType(T))
            Dim values As Array = [Enum].GetValues(GetType(T))
            For i As Integer = 0 To names.Length - 1
                Dim strName As String = names(i)
                Dim strValue As String = strName
                Dim fcInfo As FieldInfo = GetType(T).GetField(strName)
                Dim aryAttributes() As Object = fcInfo.GetCustomAttributes(GetType(VeltaLiaEnumDescriptionAttribute), True)
                If aryAttributes.Length > 0 Then
                    Dim da As VeltaLiaEnumDescriptionAttribute = aryAttributes(0)
                    strValue = da.Description
                End If
                If strValue.ToLower = strDescription.ToLower Then
                    Return CType(CObj(SwEnum.Parse(GetType(T), strName, 0)), T)
                End If
            Next
            Return Nothing
        End Function

#Region " Data Write Functions"
        Public Overrides Function GetDataColumnType() As System.Type
            ' The column type is String because FillDataRow writes the description text, not the
            ' number.
            Return GetType(String)
        End Function
        Public Overrides Sub FillDataRow(ByVal dr As DataRow, ByVal strColumnName As String)
            dr(strColumnName) = Me.Description
        End Sub
#End Region

        ''' <summary>
        ''' Creates a grid combobox column for displaying the values in the enumeration. It returns them in the order they were defined.
        ''' </summary>
        Public Overrides Function GetDataGridViewColumn() As System.Windows.Forms.DataGridViewColumn
            Dim column As New System.Windows.Forms.DataGridViewComboBoxColumn
            ' Enum.GetNames orders names by their underlying values. The combo items are
            ' descriptions, so they match what FillDataRow puts in the cells.
            Dim names() As String = [Enum].GetNames(GetType(T))
            For i As Integer = 0 To names.Length - 1
                Dim strName As String = names(i)
                Dim strValue As String = strName
                Dim fcInfo As FieldInfo = GetType(T).GetField(strName)
                Dim aryAttributes() As Object = fcInfo.GetCustomAttributes(GetType(VeltaLiaEnumDescriptionAttribute), True)
                If aryAttributes.Length > 0 Then
                    Dim da As VeltaLiaEnumDescriptionAttribute = aryAttributes(0)
                    strValue = da.Description
                End If
                column.Items.Add(strValue)
            Next
            Return column
        End Function

    End Class
End Namespace
