' Holds a list of file nodes and offers linear-scan helpers for issuing new ids, adding and
' removing nodes by FileId, looking up one node by id or name, picking the newest node by
' last-modified date, and filtering nodes into new lists. Each method walks the list from the
' start with its own enumerator, so lookups return the first match in list order. Only the id and
' name lookups skip nodes whose FileStatus is DeletedFile, and they do so unless told otherwise;
' removal, newest-date and filter methods ignore FileStatus. Filter results are new lists holding
' the same node objects, so changing a node through a result also changes it here.
Namespace Node.Files

    ''' <summary>
    ''' Implementation of a List for VeltaLiaFileNode
    ''' </summary>
    Public Class VeltaLiaFileList
        Inherits List(Of VeltaLiaFileNode)

        ''' <summary>
        ''' Erzeugt eine neues entindeutige Id 
        ''' </summary>
        Public Function GetNewId() As Integer
            Dim enuFileList As List(Of VeltaLiaFileNode).Enumerator
            Dim objFileNode As VeltaLiaFileNode
            Dim intNextId As Integer

            ' Starting at 1 means an empty list yields -1.
            intNextId = 1

            enuFileList = Me.GetEnumerator

            While enuFileList.MoveNext

                objFileNode = enuFileList.Current

                ' Taking the absolute value lets both positive and negative ids push the counter
                ' past them. For example, ids 3 and -7 leave intNextId at 8, and the result is -8.
                ' Gaps are not reused, because the result is always one more than the largest
                ' magnitude.
                If Math.Abs(objFileNode.FileId.Value) >= intNextId Then
                    intNextId = Math.Abs(objFileNode.FileId.Value) + 1
                End If

            End While

            ' Negating makes every id issued here negative, so callers and the id-based methods
            ' below must compare signed values.
            Return (-intNextId)
        End Function


        ''' <summary>
        ''' Fügt eine File in Datainterchange ein
        ''' </summary>
        Public Function AddIfNotExists(ByVal qtFile As VeltaLiaFileNode) As Boolean
            Dim enuFileList As List(Of VeltaLiaFileNode).Enumerator
            Dim objFileNode As VeltaLiaFileNode
            Dim exists As Boolean

            exists = False

            enuFileList = Me.GetEnumerator()

            While enuFileList.MoveNext

                objFileNode = enuFileList.Current

                ' A match is decided by FileId value alone, so a different node object with an
                ' equal id, including one marked deleted, counts as already present. The loop does
                ' not stop at a hit and always scans the whole list.
                If objFileNode.FileId.Value = qtFile.FileId.Value Then
                    exists = True
                End If

            End While

            If exists = False Then
                Me.Add(qtFile)
            End If

            ' True means qtFile was appended. False means an entry with the same id already
            ' existed and the list is unchanged.
            Return Not exists
        End Function


        ''' <summary>
        ''' Entfernt einen Datensatz aus Dataexchange
        ''' </summary>
        Public Function RemoveIfExists(ByVal qtFile As VeltaLiaFileNode) As Boolean
            Dim enuFileList As List(Of VeltaLiaFileNode).Enumerator
            Dim objFileNode As VeltaLiaFileNode
            Dim objFileNodeToRemove As VeltaLiaFileNode

            objFileNodeToRemove = Nothing

            enuFileList = Me.GetEnumerator()

            While enuFileList.MoveNext

                objFileNode = enuFileList.Current

                ' Only the first node with this id is taken. Exit While ends the scan so that
                ' removal happens after enumeration, since changing a List while its enumerator is
                ' in use makes the next MoveNext throw. Duplicate ids leave later entries in
                ' place.
                If objFileNode.FileId.Value = qtFile.FileId.Value Then
                    objFileNodeToRemove = objFileNode
                    Exit While
                End If

            End While

            If Not objFileNodeToRemove Is Nothing Then
                ' The found instance is removed rather than qtFile itself, because qtFile may be a
                ' different object that only shares the id.
                Me.Remove(objFileNodeToRemove)

                Return True
            End If

            Return False
        End Function


        ''' <summary>
        ''' Entfernt eine Datei anhand ihrer Id
        ''' </summary>
        ''' <param name="intFileId">Zu entfernende Id</param>
        Public Sub RemoveByFileId(ByVal intFileId As Integer)
            Dim enuFileList As List(Of VeltaLiaFileNode).Enumerator
            Dim objFileNode As VeltaLiaFileNode
            Dim objFileNodeToRemove As VeltaLiaFileNode

            objFileNodeToRemove = Nothing

            enuFileList = Me.GetEnumerator()

            While enuFileList.MoveNext

                objFileNode = enuFileList.Current

                ' Works like RemoveIfExists but takes a raw id and gives no result when nothing
                ' matches.
                If objFileNode.FileId.Value = intFileId Then
                    objFileNodeToRemove = objFileNode
                    Exit While
                End If

            End While

            If Not objFileNodeToRemove Is Nothing Then
                Me.Remove(objFileNodeToRemove)
            End If
        End Sub

        ''' <summary>
        ''' Durchsucht Datainterchange anhand der Id und gibt einen bestimmten File zurück
        ''' </summary>
        Public Function FindByFileId(ByVal intFileId As Integer, Optional ByVal boolSearchDelete As Boolean = False) As VeltaLiaFileNode
            Dim enuFileList As List(Of VeltaLiaFileNode).Enumerator
            Dim objFileNode As VeltaLiaFileNode

            enuFileList = Me.GetEnumerator

            While enuFileList.MoveNext
                objFileNode = enuFileList.Current

                ' Deleted entries are passed over unless boolSearchDelete is True. For example, a
                ' DeletedFile node with id 5 is returned by FindByFileId(5, True), while
                ' FindByFileId(5) returns Nothing.
                If (objFileNode.FileStatus.Value <> VeltaLiaFileStatus.DeletedFile OrElse boolSearchDelete) AndAlso objFileNode.FileId.Value = intFileId Then
                    Return objFileNode
                End If

            End While

            Return Nothing
        End Function


        ''' <summary>
        ''' Sucht in Dataexchange nach einer Datei anhand des Dateinamens
        ''' </summary>
        Public Function FindByFileName(ByVal strFileName As String, Optional ByVal boolSearchDelete As Boolean = False) As VeltaLiaFileNode
            Dim enuFileList As List(Of VeltaLiaFileNode).Enumerator
            Dim objFileNode As VeltaLiaFileNode

            enuFileList = Me.GetEnumerator

            While enuFileList.MoveNext
                objFileNode = enuFileList.Current

                ' Names must be exactly equal under VB string comparison, and the first
                ' non-deleted match wins, or the first match of any status when boolSearchDelete
                ' is True.
                If (objFileNode.FileStatus.Value <> VeltaLiaFileStatus.DeletedFile OrElse boolSearchDelete) AndAlso objFileNode.Name.Value = strFileName Then
                    Return objFileNode
                End If

            End While

            Return Nothing
        End Function

        ''' <summary>
        ''' Sucht in Dataexchange die aktuellste Datei 
        ''' </summary>
        Public Function FindFileWithLatestLastModifiedDate() As VeltaLiaFileNode
            Dim enuFileList As List(Of VeltaLiaFileNode).Enumerator
            Dim objFileNode As VeltaLiaFileNode
            Dim objFileNodeWithLatestLastModifiedDate As VeltaLiaFileNode
            Dim datLatestLastModified As Date
            Dim datCurrentLastModified As Date

            objFileNodeWithLatestLastModifiedDate = Nothing

            datLatestLastModified = Date.MinValue

            ' An empty list returns Nothing here, before Item(0) below could throw.
            If Me.Count = 0 Then
                Return Nothing
            End If

            ' Seeding with the first element means a non-empty list always yields a node, even if
            ' every date is Date.MinValue. The loop then revisits element 0 without effect.
            objFileNodeWithLatestLastModifiedDate = Me.Item(0)
            datLatestLastModified = Me.Item(0).GetFileLastModifiedDate()

            enuFileList = Me.GetEnumerator

            While enuFileList.MoveNext()

                objFileNode = enuFileList.Current

                datCurrentLastModified = objFileNode.GetFileLastModifiedDate()

                ' The strict comparison keeps the earliest node in list order when several share
                ' the latest date.
                If datCurrentLastModified > datLatestLastModified Then
                    datLatestLastModified = datCurrentLastModified
                    objFileNodeWithLatestLastModifiedDate = objFileNode
                End If

            End While

            Return objFileNodeWithLatestLastModifiedDate
        End Function

        ''' <summary>
        ''' Sucht in Dataexchange nach Dateien anhand des Status: neu, geändert, gelöscht
        ''' </summary>
        Public Function FindFilesBySoftwareFileStatus(ByVal intSoftwareFileStatus As VeltaLiaFileSoftwareFileStatus) As VeltaLiaFileList
            Dim enuFileList As List(Of VeltaLiaFileNode).Enumerator
            Dim objFileNode As VeltaLiaFileNode
            Dim objFileList As VeltaLiaFileList

            objFileList = New VeltaLiaFileList

            enuFileList = Me.GetEnumerator()

            While enuFileList.MoveNext

                objFileNode = enuFileList.Current

                ' FileStatus is not checked, so nodes marked DeletedFile are included whenever
                ' their software status matches.
                If objFileNode.SoftwareFileStatus.Value = intSoftwareFileStatus Then
                    objFileList.Add(objFileNode)
                End If

            End While

            Return objFileList
        End Function


        ''' <summary>
        ''' Sucht in Dataexchange nach Dateien anhand eines Filetyps
        ''' </summary>
        Public Function FindFilesByType(ByVal strFileType As String) As VeltaLiaFileList
            Dim enuFileList As List(Of VeltaLiaFileNode).Enumerator
            Dim objFileNode As VeltaLiaFileNode
            Dim objFileList As VeltaLiaFileList

            objFileList = New VeltaLiaFileList

            enuFileList = Me.GetEnumerator()

            While enuFileList.MoveNext

                objFileNode = enuFileList.Current

                ' The file type comes from GetFileType called with Nothing and must equal
                ' strFileType exactly, so case differences prevent a match.
                If objFileNode.GetFileType(Nothing) = strFileType Then
                    objFileList.Add(objFileNode)
                End If

            End While

            Return objFileList
        End Function

        ''' <summary>
        ''' Sucht in Dataexchange nach Dateien anhand des Filetyps und des Software-Dateistatus
        ''' </summary>
        Public Function FindFilesByTypeAndSoftwareFileStatus(ByVal strFileType As String, ByVal intSoftwareFileStatus As VeltaLiaFileSoftwareFileStatus) As VeltaLiaFileList
            Dim enuFileList As List(Of VeltaLiaFileNode).Enumerator
            Dim objFileNode As VeltaLiaFileNode
            Dim objFileList As VeltaLiaFileList

            objFileList = New VeltaLiaFileList

            enuFileList = Me.GetEnumerator()

            While enuFileList.MoveNext

                objFileNode = enuFileList.Current

                ' Because of AndAlso, the software status is only read for nodes whose type
                ' already matches.
                If objFileNode.GetFileType(Nothing) = strFileType AndAlso _
                   objFileNode.SoftwareFileStatus.Value = intSoftwareFileStatus Then
                    objFileList.Add(objFileNode)
                End If

            End While

            Return objFileList
        End Function


        ''' <summary>
        ''' Sucht in Dataexchnage nach Dateieiträgen mit GIVEN extension und SOFTWARE FILE STATUS
        ''' </summary>
        Public Function FindFilesByExtAndSoftwareFileStatus(ByVal strFileExt As String, ByVal intSoftwareFileStatus As VeltaLiaFileSoftwareFileStatus) As VeltaLiaFileList
            Dim enuFileList As List(Of VeltaLiaFileNode).Enumerator
            Dim objFileNode As VeltaLiaFileNode
            Dim objFileList As VeltaLiaFileList

            objFileList = New VeltaLiaFileList

            enuFileList = Me.GetEnumerator()

            While enuFileList.MoveNext

                objFileNode = enuFileList.Current

                ' Both sides are lowercased, so the match ignores case. strFileExt must otherwise
                ' take the same form that FileSpecFileExt returns for the node's name. Deleted
                ' nodes are not excluded.
                If Aldenor.IO.SwFile.FileSpecFileExt(objFileNode.Name.Value).ToLower() = strFileExt.ToLower() AndAlso _
                   objFileNode.SoftwareFileStatus.Value = intSoftwareFileStatus Then
                    objFileList.Add(objFileNode)
                End If

            End While

            Return objFileList
        End Function


    End Class

End Namespace
