Option Explicit On

Imports Aldenor.IO.SwIniFile
Imports Aldenor.Lib
Imports Aldenor.Data.Expressions
Imports Aldenor.Types
Imports Aldenor.Crypto
Imports Aldenor.Varia
Imports Aldenor.Xml

''' <summary>
''' Keyed list of ImportScriptField on a VB Collection: positions are 1-based and string keys match
''' without regard to case.
''' </summary>
Public Class ImportScriptFieldCollection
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
    ''' An empty string means the item was added; any other text is the error. Nothing is thrown.
    ''' </summary>
    Public Function Add(ByVal objItem As ImportScriptField) As String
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
    ''' If the key is already present the Collection throws, its message is returned, and the
    ''' collection is unchanged.
    ''' </summary>
    Public Function Add(ByVal objItem As ImportScriptField, ByVal strKey As String) As String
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
    ''' Compares by reference and removes only the first match.
    ''' </summary>
    Public Function Remove(ByVal objItem As ImportScriptField) As Boolean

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
    ''' A missing key gives False instead of an exception.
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
    ''' Out of the range 1 to Count, including 0, the result is Nothing.
    ''' </summary>
    Default Public ReadOnly Property Item(ByVal intIndex As Integer) As ImportScriptField
        Get
            '/ If the index value is out of range, return nothing
            '/ Else pass back the specified object:
            If (intIndex <= 0) Or (intIndex > mcoll.Count) Then
                Return Nothing
            Else
                Return CType(mcoll.Item(intIndex), ImportScriptField)
            End If
        End Get
    End Property

    Default Public ReadOnly Property Item(ByVal strKey As String) As ImportScriptField
        Get
            '/ If there is a match with the key, return the object
            '/ Else return Nothing:
            Try
                Return CType(mcoll.Item(strKey), ImportScriptField)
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
    ''' On any failure the partial collection is dropped and Nothing is returned with strError set.
    ''' Only elements named field, in any case, are read. Without a field child, strError keeps its
    ''' incoming value.
    ''' </summary>
    Public Shared Function ParseXml(ByVal xmlParent As System.Xml.XmlElement, ByRef strError As String) As ImportScriptFieldCollection

        Dim objReturn As New ImportScriptFieldCollection
        Dim objItem As ImportScriptField
        Dim xmlCur As System.Xml.XmlElement
        Dim strName As String

        For Each xmlCur In GetChildElements(xmlParent)
            strName = lcase(xmlCur.name)
            if strName = "field" then
                ' A field whose expression cannot be parsed stops the whole parse here.
                objItem = ImportScriptField.ParseXml(xmlCur, strError)
                If strError <> "" Then
                    objReturn = Nothing
                    Return Nothing
                End If
                ' Fields are keyed by destination name, so two fields naming the same destination
                ' column are rejected.
                strError = objReturn.Add(objItem, objItem.DestinationFieldName)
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
