Imports Aldenor.Data
Imports Aldenor.Xml
Namespace Dx
    ''' <summary>
    ''' Passes the stored value to QueryValue handlers. A handler sets NewValue and UseNewValue to
    ''' substitute a different value.
    ''' </summary>
    Public Class VeltaLiaDxQueryValueEventArgs(Of T) : Inherits EventArgs
        Public OldValue As T
        Public NewValue As T
        Public UseNewValue As Boolean

        Public Sub New(ByVal vOldValue As T)
            OldValue = vOldValue
        End Sub
    End Class


    <System.Diagnostics.DebuggerDisplay("{TypeNameDisplay} with Value = {Value}")> _
    Public Class VeltaLiaDxPrimative(Of T As IComparable) : Inherits VeltaLiaDxBase
        Private mvarValue As T

#Region " New"
        Public Sub New(ByVal initValue As T)
            mvarValue = initValue
        End Sub
#End Region

#Region " Get/Set Functions"
        ''' <summary>
        ''' Event to allow user to modify the value returned by get function 
        ''' </summary>
        Public Event QueryValue(ByVal sender As Object, ByVal e As VeltaLiaDxQueryValueEventArgs(Of T))
        Public Overridable Property Value() As T
            Get
                ' A substituted value is written into the stored field, so it persists afterwards.
                ' It does so without change events and without setting IsDirty.
                If RaiseQueryValueEvent Then
                    Dim e As New VeltaLiaDxQueryValueEventArgs(Of T)(mvarValue)
                    RaiseEvent QueryValue(Me, e)
                    If e.UseNewValue Then mvarValue = e.NewValue
                End If
                Return mvarValue
            End Get
            Set(ByVal value As T)
                ' The stored value must not be Nothing here, because Equals is called on it.
                ' Unchanged values raise nothing; a True from OnValueChanging cancels the
                ' assignment.
                If Not mvarValue.Equals(value) Then
                    ' Both snapshots are VeltaLiaDxPrimative(Of T) even when this instance is a
                    ' subclass.
                    Dim dxNew As New VeltaLiaDxPrimative(Of T)(value)
                    If OnValueChanging(Me, dxNew) Then Exit Property
                    Dim dxOld As New VeltaLiaDxPrimative(Of T)(mvarValue)
                    mvarValue = value
                    IsDirty = True
                    OnValueChanged(dxOld, Me)
                End If
            End Set
        End Property

#End Region

#Region " Set and Confirm Functions"
        ''' <summary>
        ''' Allows for forced Set functions (as when a user picks a value) so that they can log for and tell the user.
        ''' </summary>
        Public Overridable Function SetValueWithMessage(ByVal valueNew As T) As String
            Me.Value = valueNew
            ' The message is returned even when the value was unchanged or the change was
            ' cancelled.
            Return "Property '" + OwnerNodeProperty.PropertyDefintion.PropertyLabel + "' set to '" + valueNew.ToString + "'"
        End Function

        ''' <summary>
        ''' Allows for forced Set functions (as when a user picks a value) so that they can log for and tell the user.
        ''' </summary>
        Public Overridable Function SetValueWithMessage(ByVal valueNew As T, ByVal valueIgnore As T) As String
            ' A new value equal to valueIgnore is skipped: nothing is set and an empty string is
            ' returned.
            If valueNew.Equals(valueIgnore) Then Return String.Empty
            Me.Value = valueNew
            Return "Property '" + OwnerNodeProperty.PropertyDefintion.PropertyLabel + "' set to '" + valueNew.ToString + "'"
        End Function

        ''' <summary>
        ''' Updates the value and returns a message stating if the value had changed (suitable for posting or logging).
        ''' </summary>
        ''' <remarks>In reality, if the values are the same, then nothing changes, and then the result is empty. 
        ''' Therefore what this command is really doing is setting the message for you.</remarks>
        Public Overridable Function UpdateValueWithMessage(ByVal valueNew As T) As String
            Dim result As String
            ' This compares against the stored field, bypassing QueryValue. The old value is kept
            ' before assignment so the message still shows it.
            If mvarValue.Equals(valueNew) Then Return String.Empty
            Dim valueOld As T = mvarValue
            Me.Value = valueNew
            If mvarValue.Equals(valueOld) Then Return String.Empty
            result = "Property '" + OwnerNodeProperty.PropertyDefintion.PropertyLabel + "' updated from '" + valueOld.ToString + "' to '" + mvarValue.ToString + "'"
            Return result
        End Function

        ''' <summary>
        ''' Updates the value and returns a message stating if the value had changed (suitable for posting or logging).
        ''' </summary>
        ''' <remarks>In reality, if the values are the same, then nothing changes, and then the result is empty. 
        ''' Therefore what this command is really doing is setting the message for you.</remarks>
        Public Overridable Function UpdateValueWithMessage(ByVal valueNew As T, ByVal valueIgnore As T) As String
            If valueNew.Equals(valueIgnore) Then Return String.Empty
            Return UpdateValueWithMessage(valueNew)
        End Function
#End Region

#Region " Class Functions"
        Public Overrides Sub CopyFrom(ByVal dxFrom As VeltaLiaDxBase)
            ' The runtime types must match exactly. Otherwise nothing is copied.
            If dxFrom.GetType Is Me.GetType Then CopyFrom(DirectCast(dxFrom, VeltaLiaDxPrimative(Of T)))
        End Sub
        Public Overloads Sub CopyFrom(ByVal dxFrom As VeltaLiaDxPrimative(Of T))
            ' The copy goes through the Value getter and setter. QueryValue, overridden setters
            ' and change events all apply.
            Me.Value = dxFrom.Value
        End Sub

        Public Overloads Overrides Function Equals(ByVal dx As VeltaLiaDxBase) As Boolean
            If dx.GetType IsNot Me.GetType Then Return False
            Return Equals(DirectCast(dx, VeltaLiaDxPrimative(Of T)))
        End Function
        Public Overloads Function Equals(ByVal dx As VeltaLiaDxPrimative(Of T)) As Boolean
            ' Reading Value here can run QueryValue handlers on both sides.
            Equals = Value.Equals(dx.Value)
        End Function
        Public Overrides Function ToString() As String
            ' Nothing becomes an empty string, and SaveToXml writes this text.
            If Value Is Nothing Then Return String.Empty
            Return Value.ToString
        End Function
        Public Overrides Function Clone() As VeltaLiaDxBase
            ' The copy is of this instance's own type, so that a subclass keeps its overrides and
            ' CopyFrom and Equals, which need the exact type, accept it.
            Return DirectCast(Activator.CreateInstance(Me.GetType, New Object() {Value}), VeltaLiaDxBase)
        End Function

        Public Overrides Function CompareTo(ByVal dxObject As VeltaLiaDxBase) As Integer
            ' Holders of other types fall back to the base comparison.
            If TypeOf (dxObject) Is VeltaLiaDxPrimative(Of T) Then Return CompareTo(DirectCast(dxObject, VeltaLiaDxPrimative(Of T)))
            Return MyBase.CompareTo(dxObject)
        End Function
        Public Overloads Function CompareTo(ByVal dxPrimative As VeltaLiaDxPrimative(Of T)) As Integer
            Return Value.CompareTo(dxPrimative.Value)
        End Function

        Public Overrides Function GetEditor(ByVal boolReadOnly As Boolean) As Editors.VeltaLiaDxEditor
            Return New Editors.VeltaLiaDxPrimativeEditor(Of T)(Me, boolReadOnly)
        End Function

        Public Overrides Function GetDataColumnType() As System.Type
            Return GetType(T)
        End Function


#End Region

#Region " Xml Functions "
        Public Overrides Function SaveToXml(ByVal xmlProperties As System.Xml.XmlElement) As String
            Dim xmlProp As System.Xml.XmlElement = SwXml.CreateChildElementNode(xmlProperties, Me.OwnerNodeProperty.PropertyDefintion.PropertyName)
            xmlProp.InnerText = Me.ToString
            xmlProperties.AppendChild(xmlProp)
            Return String.Empty
        End Function
        Public Overrides Function LoadFromXml(ByVal xmlDataNode As System.Xml.XmlNode, Optional ByVal strPreviousName As String = "") As String
            Dim strPropXPath As String = "Properties/" + IIf(strPreviousName = String.Empty, Me.OwnerNodeProperty.PropertyDefintion.PropertyName, strPreviousName).ToString
            Dim xmlProp As System.Xml.XmlNode = xmlDataNode.SelectSingleNode(strPropXPath)
            If Not xmlProp Is Nothing Then
                Return Me.LoadFromObject(xmlProp.InnerText)
            End If
            Return "Property Not Found"
        End Function
#End Region

#Region " From Datarow "
        Public Overrides Function LoadFromDatarow(ByVal dr As System.Data.DataRow, ByVal strFieldName As String) As String
            If dr Is Nothing Then Return "Unable to load node properties, the datarow is empty."
            If SwDataRow.ColumnExists(dr, strFieldName) Then
                ' DBNull resets to the type's empty value instead of reporting an error.
                If dr(strFieldName).Equals(DBNull.Value) Then
                    Me.SetToEmptyValue()
                    Return String.Empty
                Else
                    Return Me.LoadFromObject(dr(strFieldName))
                End If
            Else
                Return "Column " + strFieldName + " does not exist."
            End If
        End Function
#End Region

#Region " To Datarow "
        Public Overrides Sub FillDataRow(ByVal dr As DataRow, ByVal strColumnName As String)
            dr(strColumnName) = Value
        End Sub
#End Region

        ''' <summary>
        ''' Parses Object
        ''' </summary>
        Public Overridable Function ParseObject(ByVal obj As Object) As T
            Try
                ' Any conversion failure returns T's default value, for example 0 for Integer.
                Return CType(obj, T)
            Catch ex As System.Exception
                Me.ErrorMessage = ex.Message
                Return Nothing
            End Try
        End Function
        ''' <summary>
        ''' Loads Value, parsing the object into the desired type first
        ''' </summary>
        Public Overloads Overrides Function LoadFromObject(ByVal obj As Object) As String
            Me.ErrorMessage = String.Empty
            Dim objValue As T = ParseObject(obj)
            Dim strValue As String = String.Empty
            If Not obj Is Nothing Then
                strValue = obj.ToString
            End If
            ' The value is assigned through the Value property, so overridden setters and change
            ' events apply, unlike in VeltaLiaDxEnum.
            If objValue Is Nothing OrElse Me.ErrorMessage <> String.Empty Then Return "Unable to load object '" + strValue + "' into " + GetType(T).Name
            Value = objValue
            Return String.Empty
        End Function


    End Class
End Namespace
