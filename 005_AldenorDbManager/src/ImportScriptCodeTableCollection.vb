Option Explicit On

Imports Aldenor.IO.SwIniFile
Imports Aldenor.Lib
Imports Aldenor.Data.Expressions
Imports Aldenor.Types
Imports Aldenor.Crypto
Imports Aldenor.Varia
Imports Aldenor.Xml

''' <summary>
''' Keyed list of ImportScriptCodeTable built on a VB Collection, so positions run from 1 to Count
''' and string keys match without regard to case.
''' </summary>
Public Class ImportScriptCodeTableCollection
    Implements System.Collections.IEnumerable

    '/ Local collection object to handle the declared collection:
    Private mcoll As New Collection()

    Public ReadOnly Property Count() As Integer
        Get
            '/ Return the number of objects in the collection:
            Count = mcoll.Count()
        End Get
    End Property

    ''' <summary>
    ''' Returns an empty string on success and the error message otherwise; nothing is thrown to the
    ''' caller.
    ''' </summary>
    Public Function Add(ByVal objItem As ImportScriptCodeTable) As String
        Dim strRet As String = String.Empty

        '/ Exit if no item was passed:
        If objItem Is Nothing Then
            strRet = "Item cannot be null"

            '/ If an item WAS specified, try to add it to the collection and handle the key not being specified or being a duplicate:
        Else
            Try
                mcoll.Add(objItem)
            Catch ex As Exception
                strRet = ex.Message
            End Try
        End If

        Return strRet

    End Function

    ''' <summary>
    ''' A duplicate key makes the Collection throw, and its message is returned instead; the item is
    ''' then not added.
    ''' </summary>
    Public Function Add(ByVal objItem As ImportScriptCodeTable, ByVal strKey As String) As String
        Dim strRet As String = String.Empty

        '/ Exit if no item was passed:
        If objItem Is Nothing Then
            strRet = "Item cannot be null"

            '/ If an item WAS specified, try to add it to the collection and handle the key not being specified or being a duplicate:
        Else
            Try
                mcoll.Add(objItem, strKey)
            Catch ex As Exception
                strRet = ex.Message
            End Try
        End If

        Return strRet

    End Function

    ''' <summary>
    ''' Matches by reference, not by value, and removes only the first occurrence.
    ''' </summary>
    Public Function Remove(ByVal objItem As ImportScriptCodeTable) As Boolean

        Dim lngCount As Integer

        '/ Locate the specified object collection and remove if found:
        For lngCount = 1 To mcoll.Count
            If mcoll.Item(lngCount) Is objItem Then
                mcoll.Remove(lngCount)

                '/ If found and removed, we're done:
                Return True
            End If
        Next lngCount

        '/ Item not found:
        Return False

    End Function

    ''' <summary>
    ''' A key that is not present gives False rather than an exception.
    ''' </summary>
    Public Function Remove(ByVal strKey As String) As Boolean
        Try
            mcoll.Remove(strKey)
            Return True
        Catch ex As Exception
            Return False
        End Try
    End Function

    ''' <summary>
    ''' The index is 1-based; 0, negatives and anything past Count give Nothing.
    ''' </summary>
    Default Public ReadOnly Property Item(ByVal intIndex As Integer) As ImportScriptCodeTable
        Get
            '/ If the index value is out of range, return nothing
            '/ Else pass back the specified object:
            If (intIndex <= 0) Or (intIndex > mcoll.Count) Then
                Return Nothing
            Else
                Return CType(mcoll.Item(intIndex), ImportScriptCodeTable)
            End If
        End Get
    End Property

    Default Public ReadOnly Property Item(ByVal strKey As String) As ImportScriptCodeTable
        Get
            '/ If there is a match with the key, return the object
            '/ Else return Nothing:
            Try
                Return CType(mcoll.Item(strKey), ImportScriptCodeTable)
            Catch
                Return Nothing
            End Try
        End Get
    End Property

    '/ Support the enumeration method:
    Public Function GetEnumerator() As System.Collections.IEnumerator Implements System.Collections.IEnumerable.GetEnumerator
        Return mcoll.GetEnumerator
    End Function

    ''' <summary>
    ''' Any failure returns Nothing with strError set, so a partly filled collection never reaches
    ''' the caller. Element names are compared in lower case, and children other than codetable are
    ''' skipped. With no codetable child, strError is left as the caller passed it.
    ''' </summary>
    Public Shared Function ParseXml(ByVal xmlParent As System.Xml.XmlElement, ByRef strError As String) As ImportScriptCodeTableCollection

        Dim objReturn As New ImportScriptCodeTableCollection
        Dim objItem As ImportScriptCodeTable
        Dim xmlCur As System.Xml.XmlElement
        Dim strName As String

        For Each xmlCur In GetChildElements(xmlParent)
            strName = lcase(xmlCur.name)
            if strName = "codetable" then
                objItem = ImportScriptCodeTable.ParseXml(xmlCur, strError)
                If strError <> "" Then
                    objReturn = Nothing
                    Return Nothing
                End If
                ' Each table is keyed by its Tag, so two tables with the same Tag fail the whole
                ' parse.
                strError = objReturn.Add(objItem, objItem.Tag)
                If strError <> "" Then
                    objReturn = Nothing
                    Return Nothing
                End If
            else
                '/ Do nothing
            End If
        Next

        return objReturn

    End Function

End Class
