' Holds one string value picked from an item list and reads or writes it as XML, a data column or
' an editor. The Value setter is the one path for edits: it rejects values outside Items unless
' the owner property's definition allows free form, and OnValueChanging can stop the edit by
' returning True. Otherwise it stores the value, marks the object dirty, appends a new value to
' Items and raises OnValueChanged with the old value. LoadFromXml fills Items before setting
' Value, so loaded values pass the membership check.
Imports Aldenor.Qt.Dx.Editors
Imports Aldenor.Collections.Generic
Imports Aldenor.Types
Imports Aldenor.Xml
Imports System.Xml

Namespace Dx
    Public Class VeltaLiaDxStringList
        Inherits VeltaLiaDxBase

        Private mvarItems As New List(Of String)
        Private mvarValue As String = String.Empty

        Public Sub New()
        End Sub

        ''' <summary>
        ''' Stores the value without adding it to Items or raising events; only the Value setter
        ''' keeps the two in step.
        ''' </summary>
        Public Sub New(ByVal value As String)
            mvarValue = value
        End Sub

        Public ReadOnly Property Items() As List(Of String)
            Get
                Items = mvarItems
            End Get
        End Property

        Public ReadOnly Property AllowFreeForm() As Boolean
            Get
                ' Read from the owner property's definition on each access, so OwnerNodeProperty
                ' must be set before a value outside Items is assigned.
                AllowFreeForm = OwnerNodeProperty.PropertyDefintion.AllowFreeForm
            End Get
        End Property

        Public Property Value() As String
            Get
                Value = mvarValue
            End Get
            Set(ByVal Value As String)
                If Not Me.Items.Contains(Value) AndAlso Not AllowFreeForm Then Exit Property 'Value Not Found

                'value is allowed
                'Raise The Changing
                Dim dxNew As New VeltaLiaDxStringList(Value) 'create a new object to use in the event for the new value
                ' A True result stops the set here, before the field, IsDirty or Items change, so
                ' no changed event follows.
                If OnValueChanging(Me, dxNew) = True Then Exit Property

                'Make the change
                Dim dxOld As New VeltaLiaDxStringList(mvarValue)
                mvarValue = Value
                Me.IsDirty = True

                ' With free form allowed, a new value joins the list, e.g. Items {"A","B"} and
                ' Value "C" leaves Items {"A","B","C"}.
                If Not Me.Items.Contains(Value) Then Me.Items.Add(Value)

                'Raise the Changed Event and return
                Me.OnValueChanged(dxOld, Me)
            End Set
        End Property

        Public Overrides Sub CopyFrom(ByVal dxFrom As VeltaLiaDxBase)
            If TypeOf dxFrom Is VeltaLiaDxStringList Then
                CopyFrom(CType(dxFrom, VeltaLiaDxStringList))
            End If
        End Sub

        Public Overloads Sub CopyFrom(ByVal dxFrom As VeltaLiaDxStringList)
            ' The source's list itself is assigned, so both instances then share one Items list;
            ' writing the fields directly raises no events.
            Me.mvarItems = dxFrom.Items
            Me.mvarValue = dxFrom.Value
        End Sub

        Public Overrides Function Equals(ByVal dx As VeltaLiaDxBase) As Boolean
            If TypeOf dx Is VeltaLiaDxStringList Then
                Return Equals(CType(dx, VeltaLiaDxStringList))
            Else
                Return False
            End If
        End Function

        Public Overloads Function Equals(ByVal dx As VeltaLiaDxStringList) As Boolean
            ' Only Value is compared, so different Items with the same value are equal.
            Return Value.Equals(dx.Value)
        End Function

        Public Overrides Function GetEditor(ByVal boolReadOnly As Boolean) As Aldenor.Qt.Dx.Editors.VeltaLiaDxEditor
            Return New VeltaLiaDxStringListEditor(Me, boolReadOnly)
        End Function

        Public Overrides Function LoadFromXml(ByVal xmlDataNode As System.Xml.XmlNode, Optional ByVal strPreviousName As String = "") As String
            Dim boolFound As Boolean

            'Load the node Defintion
            Dim strPropertyPath As String = "Properties/" & IIf(strPreviousName = String.Empty, OwnerNodeProperty.PropertyDefintion.PropertyName, strPreviousName).ToString
            Dim xmlProperty As System.Xml.XmlNode
            xmlProperty = xmlDataNode.SelectSingleNode(strPropertyPath)
            If Not xmlProperty Is Nothing Then
                'See if We are Multi
                Dim xmlList As XmlNodeList = xmlProperty.SelectNodes("Item")
                If xmlList.Count > 0 Then
                    Dim strItem As String = String.Empty
                    For Each xmlItem As XmlNode In xmlList
                        ' Item texts that ParseObject turns into Nothing are skipped.
                        strItem = ParseObject(xmlItem.InnerText)
                        If Not strItem Is Nothing Then
                            Me.Items.Add(strItem)
                            ' Each item is added before it can become Value, so the setter accepts
                            ' it without free form; if several carry Selected, the last one wins.
                            If Not xmlItem.Attributes("Selected") Is Nothing Then
                                'selected
                                Me.Value = strItem
                            End If
                        End If
                    Next

                    'Success
                    Return String.Empty
                Else
                    'Single Item
                    Dim strItemValue As String = xmlProperty.InnerText
                    ' The match is already in Items, so the setter adds nothing and the list is
                    ' not changed while it is enumerated.
                    For Each strItem As String In Me.Items
                        If strItem.ToString = strItemValue Then
                            Me.Value = strItem ' set value, but do not add to the list since it already exists in the list
                            boolFound = True
                        End If
                    Next

                    'Non Predefined Value
                    If Not boolFound Then
                        ' SaveToXml writes only the value text, so reloading its output comes
                        ' through this single-item branch.
                        Dim strItem As String = ParseObject(strItemValue)
                        Me.Items.Add(strItem)
                        Me.Value = strItem
                    End If

                    'Success
                    Return String.Empty
                End If
            End If

            Return "Property Not Found"
        End Function

        Public Overrides Function SaveToXml(ByVal xmlProperties As System.Xml.XmlElement) As String
            Dim xmlProperty As XmlElement = SwXml.CreateChildElementNode(xmlProperties, OwnerNodeProperty.PropertyDefintion.PropertyName)
            If Me.Value Is Nothing Then
                xmlProperty.InnerText = String.Empty
            Else
                xmlProperty.InnerText = Me.Value.ToString
            End If
            Return String.Empty
        End Function

        Public Overridable Function ParseObject(ByVal obj As Object) As String
            Try
                ' A failed CStr becomes Nothing instead of an exception.
                Return CStr(obj)
            Catch ex As Exception
                Return Nothing
            End Try
        End Function

        Public Overrides Function LoadFromObject(ByVal obj As Object) As String
            Return "Not Implemented"
        End Function

        Public Overrides Function ToString() As String
            If Me.Value Is Nothing Then
                Return String.Empty
            Else
                Return Me.Value.ToString
            End If
        End Function

        Public Overrides Function GetDataColumnType() As System.Type
            Return GetType(String)
        End Function

        Public Overrides Sub FillDataRow(ByVal dr As System.Data.DataRow, ByVal strColumnName As String)
            dr(strColumnName) = Me.Value
        End Sub

        Public Overrides Function LoadFromDatarow(ByVal dr As System.Data.DataRow, ByVal strFieldName As String) As String
            Return String.Empty  'should never be used
        End Function

    End Class
End Namespace
