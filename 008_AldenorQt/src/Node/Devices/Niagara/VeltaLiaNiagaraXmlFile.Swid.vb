' Works with slash-separated node paths of the kind Node.GetSwid builds. UpdateForRenamedStation
' rewrites a path whose first segment names a renamed station, keeping the caller's leading-slash
' style. CursorDictionary hands out one cloned cursor per path, so repeated lookups for one node
' share a single instance until Clear.
Imports Aldenor.Types

Namespace Node.Devices.Niagara
Partial Public Class VeltaLiaNiagaraXmlFile
	Partial Public Class Swid
        ''' <summary>Returns an updated swid if the given swid is located under the given old station, otherwise the same swid is returned</summary>
        Public Shared Function UpdateForRenamedStation(ByVal strSwid As String, ByVal strOldStationName As String, ByVal strNewStationName As String, Optional ByRef boolUpdated As Boolean = False) As String
            ' Matching is done on a slash-prefixed copy, and this flag restores the caller's form
            ' in the result.
            Dim boolLeadingSlash As Boolean = strSwid.StartsWith("/")
            strSwid = SwString.StrEnsurePrefix(strSwid, "/")
            If strSwid.StartsWith("/" & strOldStationName & "/") Then
                boolUpdated = True
                ' Example: "/Old/Drivers/X" with old "Old" and new "New" gives "New/Drivers/X",
                ' then the slash is restored. A bare "/Old" does not match.
                Dim strUpdatedSwid = strNewStationName & "/" & Mid(strSwid, strOldStationName.Length + 3)
                If boolLeadingSlash Then
                    Return SwString.StrEnsurePrefix(strUpdatedSwid, "/")
                Else
                    Return SwString.StrEnsureNoPrefix(strUpdatedSwid, "/")
                End If
            Else
                boolUpdated = False
                Return If(boolLeadingSlash, strSwid, Mid(strSwid, 2))
            End If
        End Function

        Public Class CursorDictionary
            Private mvarCursorTemplate As SwCursor
            Private mvarDictionary As New Dictionary(Of String, SwCursor)

            Public Sub New(ByVal cursorTemplate As SwCursor)
                mvarCursorTemplate = cursorTemplate
            End Sub

            Public Function GetCursor(ByVal xmlNode As System.Xml.XmlElement, Optional ByVal cursorTemplate As SwCursor = Nothing) As SwCursor
                Return Me.GetCursor(VeltaLiaNiagaraXmlFile.Node.GetSwid(xmlNode), cursorTemplate)
            End Function

            Public Function GetCursor(ByVal strSwid As String, Optional ByVal cursorTemplate As SwCursor = Nothing) As SwCursor
                ' Keys are normalized, so "A/b" and "/a/B" share one cursor.
                strSwid = SwString.StrEnsurePrefix(strSwid, "/").ToLower
                If mvarDictionary.ContainsKey(strSwid) Then
                    Return mvarDictionary.Item(strSwid)
                Else
                    ' A new key stores a clone of the given template, or else the constructor's;
                    ' later calls return that instance and ignore any template passed.
                    Dim cursor As SwCursor
                    If Not cursorTemplate Is Nothing Then
                        cursor = cursorTemplate.Clone
                    Else
                        cursor = mvarCursorTemplate.Clone
                    End If
                    mvarDictionary.Add(strSwid, cursor)
                    Return cursor
                End If
            End Function


            Public Sub Clear()
                mvarDictionary.Clear()
            End Sub
        End Class
    End Class
End Class
End Namespace
