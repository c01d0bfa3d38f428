' Holds QLibPropertyValue items in a VB Collection keyed by lowercased text, normally each value's
' own PropertyValue. Items can be looked up by 1-based position or by key, removed by identity or
' key, and enumerated. ParseXml builds a collection from "propertyvalue" child elements, adding
' each one through Add, so a duplicate key stops the parse. Errors come back as message strings or
' Nothing results instead of thrown exceptions.
Imports System.Xml
Imports Aldenor.Xml

Public Class QLibPropertyValueCollection
    Implements System.Collections.IEnumerable

    ''' <summary>
    ''' Backing store; every positional access here is 1-based, as Collection requires.
    ''' </summary>
    Private mcoll As Collection
    Private mstrPropertyName As String

    Public Property ParentProperty() As QLibProperty
        Get
            Return mvarParentProperty
        End Get
        Set(ByVal Value As QLibProperty)
            mvarParentProperty = Value
        End Set
    End Property
    Private mvarParentProperty As QLibProperty   'local copy

    Public Sub New()
        mcoll = New Collection
    End Sub

    Public ReadOnly Property Count() As Integer
        Get
            Count = mcoll.Count
        End Get
    End Property
    ''' <summary>
    ''' Keys on the value's own PropertyValue text, so two values that differ only in case collide.
    ''' </summary>
    Public Function Add(ByVal qlPropVal As QLibPropertyValue) As String
        Return Add(qlPropVal, qlPropVal.PropertyValue)
    End Function
    Public Function Add(ByVal qlPropVal As QLibPropertyValue, ByVal strKey As String) As String
        Dim strError As String = String.Empty
        If qlPropVal Is Nothing Then
            strError = "Item cannot be null"
            Return strError
        End If
        ' A duplicate key or a Nothing strKey throws here; its message becomes the return value,
        ' and an empty string means success.
        Try
            mcoll.Add(qlPropVal, strKey.ToLower)
        Catch ex As Exception
            strError = ex.Message
        End Try
        Add = strError
    End Function

    ''' <summary>
    ''' Compares by reference, not content, and removes only the first match; returns False when the
    ''' item is absent.
    ''' </summary>
    Public Function Remove(ByVal objItem As QLibPropertyValue) As Boolean
        Dim intItem As Integer
        Dim intCount As Integer

        intCount = mcoll.Count

        For intItem = 1 To intCount
            If CType(mcoll.Item(intItem), QLibPropertyValue) Is objItem Then
                mcoll.Remove(intItem)
                Return True
            End If
        Next intItem

        Return False
    End Function
    ''' <summary>
    ''' A missing or Nothing key fails inside the Try and yields False.
    ''' </summary>
    Public Function Remove(ByVal strKey As String) As Boolean
        Try
            mcoll.Remove(strKey.ToLower)
            Remove = True
        Catch ex As Exception
            Remove = False
        End Try
    End Function
    Default Public ReadOnly Property Item(ByVal intIndex As Integer) As QLibPropertyValue
        Get
            ' Index 0, negatives and values above Count return Nothing instead of throwing.
            If intIndex <= 0 Or intIndex > mcoll.Count Then
                Item = Nothing
            Else
                Item = CType(mcoll(intIndex), QLibPropertyValue)
            End If
        End Get
    End Property
    Default Public ReadOnly Property Item(ByVal strKey As String) As QLibPropertyValue
        Get
            ' Nothing is also returned when no item has the key or the key is Nothing.
            Try
                Item = CType(mcoll(strKey.ToLower), QLibPropertyValue)
            Catch ex As Exception
                Item = Nothing
            End Try
        End Get
    End Property

    Public Function GetEnumerator() As System.Collections.IEnumerator Implements System.Collections.IEnumerable.GetEnumerator
        GetEnumerator = mcoll.GetEnumerator
    End Function

    Public Shared Function ParseXml(ByVal xmlParent As System.Xml.XmlElement, ByRef strError As String) As QLibPropertyValueCollection
        Dim qpvc As New QLibPropertyValueCollection
        Dim xmlChild As System.Xml.XmlElement
        Dim strName As String
        Dim qlPropVal As QLibPropertyValue

        Dim xmlChildren As List(Of XmlElement) = GetChildElements(xmlParent)
        For Each xmlChild In xmlChildren
            ' Names are lowercased so "PropertyValue" and "propertyvalue" both match; any other
            ' child element is skipped.
            strName = LCase(xmlChild.Name)
            If strName = "propertyvalue" Then
                qlPropVal = QLibPropertyValue.ParseXml(xmlChild, strError)
                If Not strError = "" Then
                    Return Nothing
                End If

                ' Example: children with values "Red" then "red" both give key "red", so the
                ' second Add returns an error and the whole parse returns Nothing.
                strError = qpvc.Add(qlPropVal, qlPropVal.PropertyValue)
                If Not strError = "" Then
                    Return Nothing
                End If
            End If
        Next xmlChild

        Return qpvc
    End Function

End Class
