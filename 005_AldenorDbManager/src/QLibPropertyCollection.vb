' Keeps property definitions in a one-based Visual Basic Collection, normally keyed by
' PropertyName, and offers lookup, removal, merging and XML parsing. ParseXml turns each property
' child of an element into a QLibProperty through QLibProperty.ParseXml. That method calls back
' into this ParseXml for nested properties, so the two recurse. Failures come back as message
' strings or False rather than exceptions. AnyEnums and AnyCompanies scan the items for their
' flags.
Imports System.Data.OleDb
Imports Microsoft.VisualBasic.FileIO
Imports Aldenor.Types
Imports Aldenor.Xml
Imports Aldenor.Data
Imports Aldenor.Data.VariantHandling
Imports Microsoft.Office.Interop

''' <summary>
''' QLibPropertyCollection
''' </summary>
''' <remarks>
''' The collection of QLibProperty class objects.
''' </remarks>
Public Class QLibPropertyCollection
    Implements System.Collections.IEnumerable

    '*****************************************************************************************
    'local collection
    Private mcoll As New Collection

    '*****************************************************************************************
    'get count
    Public ReadOnly Property Count() As Integer
        Get
            Count = mcoll.Count
        End Get
    End Property

    '*****************************************************************************************
    'add key
    Public Function Add(ByVal objItem As QLibProperty) As String
        '----------------------------------------------------------------------------------------------------
        'note:
        'you must set the objItem keys before this
        'Add is called, or you will not be able
        'to access it using its key
        '----------------------------------------------------------------------------------------------------
        Add = String.Empty

        If objItem Is Nothing Then
            ' Null items are refused with a message; an empty return means the add worked.
            Add = "Item cannot be null"
            Exit Function
        End If

        Try
            mcoll.Add(objItem)
        Catch ex As Exception
            Add = ex.Message
        End Try
    End Function

    '*****************************************************************************************
    'add
    Public Function Add(ByVal objItem As QLibProperty, ByVal strKey As String) As String
        Add = String.Empty

        If objItem Is Nothing Then
            Add = "Item cannot be null"
            Exit Function
        End If

        Try
            ' A key already present, such as a repeated property name, makes the collection throw,
            ' and the message is returned instead.
            mcoll.Add(objItem, strKey)
        Catch ex As Exception
            Add = ex.Message
        End Try
    End Function

    '*****************************************************************************************
    'add
    Public Function Add(ByVal collProperties As QLibPropertyCollection) As String
        '----------------------------------------------------------------------------------------------------
        'copies the passed collection into this collection
        '----------------------------------------------------------------------------------------------------
        Dim objProperty As QLibProperty
        Dim strError As String
        ' Adds the other collection's items keyed by PropertyName; the same objects are shared,
        ' not copied. It stops at the first duplicate name, leaving any earlier items already
        ' added.
        For Each objProperty In collProperties
            strError = Add(objProperty, objProperty.PropertyName)
            If strError <> "" Then Return strError

        Next
        Return String.Empty
    End Function

    '*****************************************************************************************
    'remove item from collection
    Public Function Remove(ByVal objItem As QLibProperty) As Boolean
        Dim intIndex As Integer

        ' Matches by reference. Only the first hit is removed, and the method returns before the
        ' shrinking count can matter.
        For intIndex = 1 To mcoll.Count
            If CType(mcoll.Item(intIndex), QLibProperty) Is objItem Then
                mcoll.Remove(intIndex)
                Return True
            End If
        Next
        Return False

    End Function

    '*****************************************************************************************
    'remove item from collection by key
    Public Function Remove(ByVal strKey As String) As Boolean
        Try
            ' An unknown key throws in Collection.Remove and becomes False.
            mcoll.Remove(strKey)
            Return True
        Catch ex As Exception
            Return False
        End Try

    End Function

    '*****************************************************************************************
    'name property
    Default Public ReadOnly Property Item(ByVal intIndex As Integer) As QLibProperty
        Get
            ' One-based; out-of-range indexes, including 0, return Nothing.
            If intIndex <= 0 Or intIndex > mcoll.Count Then
                Return Nothing
            Else
                Return CType(mcoll.Item(intIndex), QLibProperty)
            End If
        End Get
    End Property
    Default Public ReadOnly Property Item(ByVal strKey As String) As QLibProperty
        Get
            ' Checking Contains first avoids an exception for an unknown key; the Try still guards
            ' the cast.
            If Not mcoll.Contains(strKey) Then Return Nothing
            Try
                Return CType(mcoll.Item(strKey), QLibProperty)
            Catch ex As Exception
                Return Nothing
            End Try

        End Get
    End Property
    '*****************************************************************************************
    'new enumeration that uses
    'a private variable to hold
    'the original enumeration
    Public Function GetEnumerator() As System.Collections.IEnumerator Implements System.Collections.IEnumerable.GetEnumerator
        ' For Each over this object walks the inner collection in insertion order.
        GetEnumerator = mcoll.GetEnumerator
    End Function

    '*****************************************************************************************
    'populate class collection from XML
    Public Shared Function ParseXml(ByVal xmlParent As System.Xml.XmlElement, ByRef strError As String) As QLibPropertyCollection

        Dim collProperties As New QLibPropertyCollection

        Dim objProperty As QLibProperty

        Dim xmlElement As System.Xml.XmlElement
        Dim strName As String

        For Each xmlElement In GetChildElements(xmlParent)

            strName = LCase(xmlElement.Name)
            ' Only property children, in any letter case, are read; others are skipped.
            If strName = "property" Then
                objProperty = QLibProperty.ParseXml(xmlElement, strError)
                If strError <> "" Then
                    GoTo ExitSub
                End If
                ' Keyed by name so that Item(strKey) works. A duplicate name stops the parse with
                ' the collection's error.
                strError = collProperties.Add(objProperty, objProperty.PropertyName)
                If strError <> "" Then GoTo ExitSub
                ' Position is set after the add, from the new count, so the third property element
                ' read gets Position 3.
                objProperty.Position = collProperties.Count
            Else
            End If
        Next xmlElement

        Return collProperties

' Failure exit: returns Nothing with strError set by the failing step.
ExitSub:
        collProperties = Nothing
        Return Nothing

    End Function

    '*****************************************************************************************
    'are any enum properties in collection?
    Public Function AnyEnums() As Boolean
        Dim objProperty As QLibProperty
        ' Returns at the first enum property; an empty collection gives False.
        For Each objProperty In mcoll
            If objProperty.IsEnum Then Return True
        Next
        Return False
    End Function

    '*****************************************************************************************
    'are any companies in collection?
    Public Function AnyCompanies() As Boolean
        Dim objProperty As QLibProperty
        ' Same early-exit scan, for IsCompany.
        For Each objProperty In mcoll
            If objProperty.IsCompany Then Return True
        Next
        Return False
    End Function

    ' ******************************************************************************************
End Class
