' Loads a Niagara station's XML configuration for one device node, keeps the parsed document and
' key elements in public fields, and then edits, searches and saves it. PreLoadStation reads only
' the station name and release. LoadStation keeps the whole document and calls ScanStationXml,
' which sets the station, link and ASD network elements that GetAllLinks, RenameStation and
' FindNodeBySwid rely on. UnloadStation clears that document state, while PmGenReset separately
' resets the layout cursors and the LCM and GCM slots. The class also carries a
' character-scrambling routine (Encrypt with preset, shift and efix) and a shared helper that
' fills a combo box with installed Niagara releases.
Option Strict On
Option Explicit On

Imports System
Imports System.IO
Imports System.Collections.Generic
Imports System.Xml
Imports System.Windows.Forms

Imports Aldenor.Data
Imports Aldenor.IO
Imports Aldenor.Types
Imports Aldenor.Strings
Imports Aldenor.Conversion
Imports Aldenor.Xml
Imports Aldenor.Currency

Imports Aldenor.Qt.Node.IO
Imports Aldenor.Qt.Node.Files
Imports Aldenor.Qt.Node.Devices
Imports Aldenor.Qt.Node.Devices.Gcm
Imports Aldenor.Qt.Node.Devices.Pg

Namespace Node.Devices.Niagara
    Public Class VeltaLiaNiagaraStationManager
        ''' <summary>
        ''' Owning device node; its FileManager and current folder are used to find the station XML
        ''' file and resolve its path.
        ''' </summary>
        Private mvarNiagaraDeviceNode As VeltaLiaNiagaraDeviceNode
        ''' <summary>
        ''' Set True by a successful PreLoadStation or LoadStation, while IsLoaded is set True only
        ''' by LoadStation; UnloadStation clears both.
        ''' </summary>
        Private mvarIsPreloaded As Boolean = False
        Private mvarIsLoaded As Boolean = False
        Private mvarIsDirty As Boolean = False
        ''' <summary>
        ''' Taken from the station element's name attribute by both scan methods, or empty when the
        ''' attribute is missing; RenameStation and UnloadStation also set it.
        ''' </summary>
        Private mvarStationName As String = String.Empty
        ''' <summary>
        ''' Only coreRuntime is written in this class, from the station element's release attribute.
        ''' </summary>
        Private mvarModuleReleaseVersions As New VeltaLiaNiagaraXmlFile.ModuleReleaseVersions

        ''' <summary>
        ''' Assigned only by LoadStation and cleared by UnloadStation; PreLoadStation parses into a
        ''' local document and leaves this unchanged.
        ''' </summary>
        Public XmlDocument As XmlDocument
        Public XmlStation As XmlElement
        ''' <summary>
        ''' Set by ScanStationXml to the parent of the station element.
        ''' </summary>
        Public XmlLinks As XmlElement
        ''' <summary>
        ''' First element named link under the document element. The link walks in GetAllLinks and
        ''' GetAllExternalSubscriptionLinksTo start here and continue through its following element
        ''' siblings.
        ''' </summary>
        Public XmlLinksFirst As XmlElement

        'XmlIbsAsdNetwork(0) = Serial Dialer Network
        'XmlIbsAsdNetwork(1) = Raw TCP Network
        'XmlIbsAsdNetwork(2) = Unknown Network
        Public XmlIbsAsdNetwork(2) As XmlElement

        ''' <summary>
        ''' PmGenReset empties both dictionaries; the SwCursor given here is the one handed to each
        ''' dictionary when it is built.
        ''' </summary>
        Public ParentContainerCursors As New VeltaLiaNiagaraXmlFile.Swid.CursorDictionary(New SwCursor(16, 0, 780, 500, 64, 48))
        Public LogicContainerCursors As New VeltaLiaNiagaraXmlFile.Swid.CursorDictionary(New SwCursor(64, 16, 1200, 1300, 352, 64))

        'AsdNetworkCursor(0) = Serial Dialer Network
        'AsdNetworkCursor(1) = Raw TCP Network
        'AsdNetworkCursor(2) = Unknown Network
        Public AsdNetworkCursor(2) As SwCursor

        ''' <summary>
        ''' An upper bound of 32 gives 33 slots, indexes 0 to 32; each slot is Nothing until
        ''' PmGenReset fills it with a fresh empty LcmInfo.
        ''' </summary>
        Public LcmDeviceNodes(32) As VeltaLiaNiagaraStationLcmInfo

        'GcmSerialDevice(0) = Serial Gcm Network
        'GcmSerialDevice(1) = Raw TCP Gcm Network
        Public GcmSerialDevice(2) As VeltaLiaGcmDeviceNode
        Public XmlGcmSerialNetwork As XmlElement
        Public XmlLonChannelsAndRouters As New List(Of XmlElement)

        Public Sub New(ByVal qtnNiagaraDevice As VeltaLiaNiagaraDeviceNode)
            Me.NiagaraDeviceNode = qtnNiagaraDevice
            ' Only ASD network slots 0 and 1 get cursors; slot 2 stays Nothing, and PmGenReset
            ' resets just these two.
            Me.AsdNetworkCursor(0) = New SwCursor(48, 16, 1000, 1300, 128, 80, SwCursor.MoveDirections.Vertical)
            Me.AsdNetworkCursor(1) = New SwCursor(48, 16, 1000, 1300, 128, 80, SwCursor.MoveDirections.Vertical)
        End Sub

        Public Property NiagaraDeviceNode() As VeltaLiaNiagaraDeviceNode
            Get
                Return Me.mvarNiagaraDeviceNode
            End Get
            Set(ByVal Value As VeltaLiaNiagaraDeviceNode)
                Me.mvarNiagaraDeviceNode = Value
            End Set
        End Property

        Public Property ModuleReleaseVersions() As VeltaLiaNiagaraXmlFile.ModuleReleaseVersions
            Get
                Return Me.mvarModuleReleaseVersions
            End Get
            Set(ByVal Value As VeltaLiaNiagaraXmlFile.ModuleReleaseVersions)
                Me.mvarModuleReleaseVersions = Value
            End Set
        End Property

        Public Property IsPreLoaded() As Boolean
            Get
                Return Me.mvarIsPreloaded
            End Get
            Set(ByVal Value As Boolean)
                Me.mvarIsPreloaded = Value
            End Set
        End Property

        Public Property IsLoaded() As Boolean
            Get
                Return Me.mvarIsLoaded
            End Get
            Set(ByVal Value As Boolean)
                Me.mvarIsLoaded = Value
            End Set
        End Property

        Public Property IsDirty() As Boolean
            Get
                Return Me.mvarIsDirty
            End Get
            Set(ByVal value As Boolean)
                Me.mvarIsDirty = value
            End Set
        End Property

        Public Property StationName() As String
            Get
                Return Me.mvarStationName
            End Get
            Set(ByVal value As String)
                Me.mvarStationName = value
            End Set
        End Property

        ''' <summary>
        ''' Returns the manager to its not-loaded state. Layout cursors, LCM slots and GCM devices
        ''' are left as they are, so PmGenReset state survives an unload.
        ''' </summary>
        Public Sub UnloadStation()
            Me.IsPreLoaded = False
            Me.IsLoaded = False
            Me.XmlDocument = Nothing
            Me.XmlStation = Nothing
            ' Only slots 0 and 1 are cleared, the two that ScanStationXml can fill.
            Me.XmlIbsAsdNetwork(0) = Nothing
            Me.XmlIbsAsdNetwork(1) = Nothing
            Me.XmlLinks = Nothing
            Me.XmlLinksFirst = Nothing
            ' A new empty list replaces the old one rather than clearing it, so a caller still
            ' holding the old list keeps its contents.
            Me.XmlLonChannelsAndRouters = New List(Of XmlElement)
            Me.IsDirty = False
            Me.StationName = String.Empty
        End Sub

        ''' <summary>
        ''' Reads just the station name and core release from the file without keeping the document.
        ''' The file is found through the device's FileManager, brought to its latest version, then
        ''' resolved to an absolute path in the device's current folder before loading. Returns an
        ''' empty string on success, otherwise a message naming the file; a failure leaves
        ''' IsPreLoaded unchanged.
        ''' </summary>
        Public Function PreLoadStation(Optional ByVal strNiagaraXmlFileName As String = "config.xml") As String
            Dim strError As String = String.Empty
            Dim fnFile As VeltaLiaFileNode = Me.NiagaraDeviceNode.FileManager.FindFileByName(strNiagaraXmlFileName)
            If (fnFile Is Nothing) Then
                strError = "Unable to pre-load '" & strNiagaraXmlFileName & "': Unable to find file with node."
            Else
                ' Failure comes back through the ByRef strError rather than as an exception, so
                ' the string is checked right after the call.
                fnFile.EnsureLatestVersion(strError, True)
                If (strError <> String.Empty) Then
                    strError = "Unable to pre-load '" & strNiagaraXmlFileName & "': " & strError
                Else
                    Dim strStationsFolder As String = Me.NiagaraDeviceNode.GetFileSystemCurrentFolder(True)
                    ' From here on the name is the absolute path, so a later load error message
                    ' shows the full path.
                    strNiagaraXmlFileName = SwFile.FileSpecAbsolute(strNiagaraXmlFileName, strStationsFolder)
                    Dim xmlDoc As New XmlDocument
                    ' With no resolver, external DTDs and entities referenced by the file are not
                    ' fetched while loading.
                    xmlDoc.XmlResolver = Nothing
                    Try
                        xmlDoc.Load(strNiagaraXmlFileName)

                        'Scan for Module Release versions
                        Me.PreScanStationXml(xmlDoc)

                        Me.IsPreLoaded = True

                    Catch ex As Exception
                        strError = "Unable to pre-load '" & strNiagaraXmlFileName & "': " & ex.Message
                    End Try
                End If
            End If

            Return strError
        End Function

        ''' <summary>
        ''' Parses the station file, keeps it in XmlDocument and scans it into the element fields.
        ''' Names starting with _~ skip the FileManager lookup and version check but are still
        ''' resolved against the current folder. With no device node, the name is loaded exactly as
        ''' given. Returns an empty string on success or a message naming the file.
        ''' </summary>
        Public Function LoadStation(Optional ByVal strNiagaraXmlFileName As String = "config.xml") As String
            Dim strError As String = String.Empty
            If Not (Me.NiagaraDeviceNode Is Nothing) Then
                If Not (strNiagaraXmlFileName.StartsWith("_~")) Then
                    Dim fnFile As VeltaLiaFileNode = Me.NiagaraDeviceNode.FileManager.FindFileByName(strNiagaraXmlFileName)
                    If (fnFile Is Nothing) Then
                        strError = "Unable to Load Station: Unable to load '" & strNiagaraXmlFileName & "': Unable to find file with node."
                        ' Returns before touching any state, so a previously loaded document stays
                        ' in place.
                        Return strError
                    Else
                        fnFile.EnsureLatestVersion(strError, True)
                        If (strError <> String.Empty) Then
                            strError = "Unable to Load Station: Unable to load '" & strNiagaraXmlFileName & "': " & strError
                            Return strError
                        End If
                    End If
                End If

                Dim strStationsFolder As String = Me.NiagaraDeviceNode.GetFileSystemCurrentFolder(True)
                strNiagaraXmlFileName = SwFile.FileSpecAbsolute(strNiagaraXmlFileName, strStationsFolder)
            End If

            Dim xmlDoc As New XmlDocument
            xmlDoc.XmlResolver = Nothing
            Try
                xmlDoc.Load(strNiagaraXmlFileName)

                ' The document is stored before scanning because ScanStationXml reads
                ' Me.XmlDocument. If the scan throws, the new document stays assigned but this
                ' call does not set IsLoaded.
                Me.XmlDocument = xmlDoc

                'Commit the doc to Stations properties
                Me.ScanStationXml()

                Me.IsPreLoaded = True
                Me.IsLoaded = True

            Catch ex As Exception
                strError = "Unable to Load Station: Unable to load '" & strNiagaraXmlFileName & "': " & ex.Message
            End Try

            Return strError
        End Function

        ''' <summary>
        ''' Reads only the station name and release from a document the caller supplies; unlike
        ''' ScanStationXml, it sets no element fields.
        ''' </summary>
        Public Sub PreScanStationXml(ByVal xmlDoc As XmlDocument)
            Dim xmlStationX As XmlElement = VeltaLiaNiagaraXmlFile.Document.GetStationNode(xmlDoc)
            Me.StationName = SwXml.GetAttributeString(xmlStationX, "name", "")
            Me.ModuleReleaseVersions.coreRuntime = SwXml.GetAttributeString(xmlStationX, "release", "")
        End Sub

        ''' <summary>
        ''' Requires XmlDocument to be set, which LoadStation does just before calling. Fills
        ''' XmlStation, the station name and release, the ASD network slots and the two link fields.
        ''' </summary>
        Public Sub ScanStationXml()
            Me.XmlStation = VeltaLiaNiagaraXmlFile.Document.GetStationNode(Me.XmlDocument)
            Me.StationName = SwXml.GetAttributeString(Me.XmlStation, "name", "")
            Me.ModuleReleaseVersions.coreRuntime = SwXml.GetAttributeString(Me.XmlStation, "release", "")

            'Isolate each of the ibsAsdNetworks
            Dim lstxml As List(Of XmlElement) = VeltaLiaNiagaraXmlFile.Node.FindChildNodesByClass(Me.XmlStation, "tridiumx.ibsAsd.containers.IbsAsdNetwork")
            ' Each IbsAsdNetwork child is filed by its serviceId property, read with 0 as the
            ' default passed in. Slots with no match keep whatever they held, and when two
            ' networks share an id the later one wins; for example, serviceId 1 lands in slot 1
            ' while serviceId 5 falls to Case Else and is ignored.
            For Each xmle As XmlElement In lstxml
                Dim xmlPropertiesX As XmlElement = VeltaLiaNiagaraXmlFile.Node.GetProperties(xmle)
                Dim intServiceId As Integer = SwXml.GetChildNodeTextAsInteger(xmlPropertiesX, "serviceId", 0)
                Select Case intServiceId
                    Case 0, 1
                        Me.XmlIbsAsdNetwork(intServiceId) = xmle
                    Case Else
                        'Unknown Network Type
                End Select
            Next

            'Isolate all the links in config.xml
            Me.XmlLinksFirst = SwXml.FindChildElementByName(Me.XmlDocument.DocumentElement, "link")
            ' XmlLinks is the station element's parent, whereas XmlLinksFirst was searched for
            ' under the document element.
            Me.XmlLinks = SwXml.ParentElement(Me.XmlStation)
        End Sub

        ''' <summary>
        ''' Writes the in-memory document, including any rename, to the given path and returns the
        ''' string SwXml.Save gives back.
        ''' </summary>
        Public Function SaveStation(ByVal strSaveAsFileFullPath As String) As String
            Return SwXml.Save(Me.XmlDocument, strSaveAsFileFullPath)
        End Function

        ''' <summary>
        ''' Returns Nothing before LoadStation or after UnloadStation instead of searching.
        ''' </summary>
        Public Function FindNodeBySwid(ByVal strSwid As String) As XmlElement
            If (Me.XmlDocument Is Nothing) Then
                Return Nothing
            Else
                Return VeltaLiaNiagaraXmlFile.Document.FindNodeBySwid(Me.XmlDocument, strSwid)
            End If
        End Function

        ''' <summary>
        ''' Every sibling after the first link is taken, whatever its name. Siblings that are not
        ''' elements, such as comments or processing instructions, are skipped.
        ''' </summary>
        Public Function GetAllLinks() As VeltaLiaNiagaraXmlFileLinkList
            ' A new list is built on every call, wrapping each element in a new link object; it is
            ' empty when no first link was found.
            Dim qtnxlist As New VeltaLiaNiagaraXmlFileLinkList
            If Not (Me.XmlLinksFirst Is Nothing) Then
                Dim xmll As XmlElement = Me.XmlLinksFirst
                While Not (xmll Is Nothing)
                    Dim qtnx As New VeltaLiaNiagaraXmlFileLink(xmll)
                    qtnxlist.Add(qtnx)
                    xmll = NextElementSibling(xmll)
                End While
            End If

            Return qtnxlist
        End Function

        ''' <summary>
        ''' Walks the same sibling chain as GetAllLinks but keeps only links whose
        ''' IsExternalSubscriptionLinkTo is true for the given station name.
        ''' </summary>
        Public Function GetAllExternalSubscriptionLinksTo(ByVal strStationName As String) As VeltaLiaNiagaraXmlFileLinkList
            Dim qtnxlist As New VeltaLiaNiagaraXmlFileLinkList
            If Not (Me.XmlLinksFirst Is Nothing) Then
                Dim xmll As XmlElement = Me.XmlLinksFirst
                While Not (xmll Is Nothing)
                    Dim qtnx As New VeltaLiaNiagaraXmlFileLink(xmll)
                    If (qtnx.IsExternalSubscriptionLinkTo(strStationName)) Then
                        qtnxlist.Add(qtnx)
                    End If
                    xmll = NextElementSibling(xmll)
                End While
            End If

            Return qtnxlist
        End Function

        ''' <summary>
        ''' Returns the next sibling that is an element, skipping comments, text and other node
        ''' kinds, or Nothing at the end of the parent. For example, for siblings link, comment,
        ''' link it returns the second link, and for link, comment it returns Nothing.
        ''' </summary>
        Friend Shared Function NextElementSibling(ByVal xmln As XmlNode) As XmlElement
            Dim xmlNext As XmlNode = xmln.NextSibling
            While Not (xmlNext Is Nothing) AndAlso Not (TypeOf xmlNext Is XmlElement)
                xmlNext = xmlNext.NextSibling
            End While
            Return DirectCast(xmlNext, XmlElement)
        End Function

        ''' <summary>
        ''' Resets state that does not depend on the loaded document: it empties both cursor
        ''' dictionaries, rewinds the two ASD network cursors, gives every LCM slot a new empty info
        ''' object and drops both GCM devices.
        ''' </summary>
        Public Sub PmGenReset()
            Me.ParentContainerCursors.Clear()
            Me.LogicContainerCursors.Clear()

            Me.AsdNetworkCursor(0).Reset()
            Me.AsdNetworkCursor(1).Reset()

            ' The range 0 To 32 covers all 33 slots of LcmDeviceNodes, so none is left Nothing
            ' after this.
            For intLcm As Integer = 0 To 32
                Me.LcmDeviceNodes(intLcm) = New VeltaLiaNiagaraStationLcmInfo
            Next

            Me.GcmSerialDevice(0) = Nothing
            Me.GcmSerialDevice(1) = Nothing
        End Sub

        ''' <summary>
        ''' Validates the name first; an invalid name returns a message and changes nothing.
        ''' Requires a loaded station, since it writes to XmlStation and walks links from
        ''' XmlLinksFirst. Returns an empty string on success.
        ''' </summary>
        Public Function RenameStation(ByVal strNewStationName As String) As String
            Dim strError As String = String.Empty
            If Not (VeltaLiaNiagaraXmlFile.Node.IsValidNodeName(strNewStationName)) Then
                Return "The new Station Name '" & strNewStationName & "' is not a valid Niagara node name"
            Else
                ' The old name is captured before the attribute changes because each link's
                ' UpdateForRenamedStation is given both the old and the new name.
                Dim strOldStationName As String = Me.StationName
                SwXml.SetAttributeValue(Me.XmlStation, "name", strNewStationName)

                For Each qtnx As VeltaLiaNiagaraXmlFileLink In Me.GetAllLinks()
                    qtnx.UpdateForRenamedStation(strOldStationName, strNewStationName)
                Next

                ' StationName is updated only after the XML and the links, so it still holds the
                ' old name while they are rewritten.
                Me.StationName = strNewStationName

                Return strError
            End If
        End Function

        Private Sub Button1_Click(ByVal sender As Object, ByVal e As EventArgs)
            Dim str As String = "password"

            MessageBox.Show(str & " = " & Me.Encrypt(str, 183))
        End Sub

        ''' <summary>
        ''' Callers pass the zero-based index they read with Chars; one is added before handing it
        ''' to StrReplaceChar, so position 0 is passed as 1.
        ''' </summary>
        Public Function ReplaceChar(ByVal str As String, ByVal intPos As Integer, ByVal charNew As Char) As String
            Return SwString.StrReplaceChar(str, intPos + 1, charNew)
        End Function

        ''' <summary>
        ''' Scrambles a string character by character. Character n is shifted up by i + n and
        ''' wrapped with Mod 255, then efix spells letters a to g and certain control and space
        ''' characters as two-character sequences. The loop works on the input string s as passed
        ''' in, and empty or Nothing input is first replaced by a fixed default.
        ''' </summary>
        Public Function Encrypt(ByVal s As String, ByVal i As Integer) As String

            ' Replacing empty input also keeps preset from failing, since preset reads the first
            ' and last characters.
            If s Is Nothing OrElse s = String.Empty Then
                s = "N23Kx@qvu"
            End If

            Dim str As String = s
            s = preset(str)
            Dim k As Integer = i
            Dim chCurrent As Char
            Dim intI As Integer
            For intI = 0 To str.Length - 1
                chCurrent = str.Chars(intI)
                ' Example with i = 183: the character Q (code 81) at index 0 gives (81 + 183) Mod
                ' 255 = 9, a tab, which efix later writes as dd.
                chCurrent = Chr((Asc(chCurrent) + (k + intI)) Mod 255)
                str = Me.ReplaceChar(str, intI, chCurrent)
            Next

            str = efix(str)

            Return str
        End Function

        ''' <summary>
        ''' Reverses the string, toggles the case of the characters at positions 0, 3, 6 and so on,
        ''' and moves each vowel one step forward through shift. It then wraps the result in the
        ''' original first and last characters, so the output is two characters longer and the input
        ''' must not be empty. Example: ab reverses to ba, b becomes B, a becomes e, and the result
        ''' is aBeb.
        ''' </summary>
        Private Function preset(ByVal s As String) As String
            Dim start As Char = s.Chars(0)
            Dim last As Char = s.Chars(s.Length - 1)

            s = StrReverse(s)
            Dim i As Integer
            Dim cCurrent As Char
            For i = 0 To s.Length - 1
                cCurrent = s.Chars(i)

                If i Mod 3 = 0 Then

                    If Char.IsUpper(cCurrent) Then
                        cCurrent = Char.ToLower(cCurrent)
                    Else
                        cCurrent = Char.ToUpper(cCurrent)
                    End If

                End If

                cCurrent = shift(cCurrent, True)
                s = Me.ReplaceChar(s, i, cCurrent)
            Next

            Return start & s & last
        End Function

        ''' <summary>
        ''' Maps each vowel to its neighbour in the cycle a, e, i, o, u and keeps its case. A True
        ''' flag moves forward, so u wraps to a; False moves back, so a wraps to u. Any other
        ''' character is returned unchanged.
        ''' </summary>
        Private Function shift(ByVal c As Char, ByVal flag As Boolean) As Char
            Select Case c
                Case "A"c
                    If Not flag Then Return "U"c Else Return "E"c
                Case "a"c
                    If Not flag Then Return "u"c Else Return "e"c
                Case "E"c
                    If Not flag Then Return "A"c Else Return "I"c
                Case "e"c
                    If Not flag Then Return "a"c Else Return "i"c
                Case "I"c
                    If Not flag Then Return "E"c Else Return "O"c
                Case "i"c
                    If Not flag Then Return "e"c Else Return "o"c
                Case "O"c
                    If Not flag Then Return "I"c Else Return "U"c
                Case "o"c
                    If Not flag Then Return "i"c Else Return "u"c
                Case "U"c
                    If Not flag Then Return "O"c Else Return "A"c
                Case "u"c
                    If Not flag Then Return "o"c Else Return "a"c
                Case Else
                    Return c
            End Select
        End Function

        ''' <summary>
        ''' Runs two passes. The first inserts h after every letter from a to g and steps past it,
        ''' so bad becomes bhahdh. The second replaces NUL, BEL, backspace, tab, line feed, carriage
        ''' return and space with a doubled letter from a to g in that order; a tab, for example,
        ''' becomes dd. Because the first pass runs before the second, the letters produced for
        ''' control characters get no h after them.
        ''' </summary>
        Private Function efix(ByVal s As String) As String
            Dim i As Integer = 0
            Dim c As Char
            While i < s.Length
                c = s.Chars(i)

                If c >= "a" AndAlso c <= "g" Then
                    s = s.Insert(i + 1, "h")
                    i = i + 1
                End If

                i = i + 1
            End While

            Dim j As Integer = 0
            While j < s.Length

                Select Case s.Chars(j)
                    Case ControlChars.NullChar
                        s = Me.ReplaceChar(s, j, "a"c)
                        s = s.Insert(j + 1, "a")

                        j = j + 1


                    Case ChrW(7)
                        s = Me.ReplaceChar(s, j, "b"c)
                        s = s.Insert(j + 1, "b")

                        j = j + 1


                    Case ControlChars.Back
                        s = Me.ReplaceChar(s, j, "c"c)
                        s = s.Insert(j + 1, "c")

                        j = j + 1


                    Case ControlChars.Tab
                        s = Me.ReplaceChar(s, j, "d"c)
                        s = s.Insert(j + 1, "d")

                        j = j + 1


                    Case ControlChars.Lf
                        s = Me.ReplaceChar(s, j, "e"c)
                        s = s.Insert(j + 1, "e")

                        j = j + 1


                    Case ControlChars.Cr
                        s = Me.ReplaceChar(s, j, "f"c)
                        s = s.Insert(j + 1, "f")

                        j = j + 1


                    Case " "c
                        s = Me.ReplaceChar(s, j, "g"c)
                        s = s.Insert(j + 1, "g")

                        j = j + 1

                End Select

                j = j + 1
            End While

            Return s
        End Function

        ''' <summary>
        ''' Lists the subfolders of C:\Niagara whose names start with r and reselects
        ''' strPreviousSelection when present. When no folder qualifies, a disabled placeholder is
        ''' shown and boolNiagaraInstalled is set False.
        ''' </summary>
        Public Shared Sub PopulateNiagaraReleaseList(ByVal cbxRelease As ComboBox, ByVal strPreviousSelection As String, ByRef boolNiagaraInstalled As Boolean)
            cbxRelease.Items.Clear()
            Dim astrRelease() As String = SwDirectory.DirectoryGetDirectories("C:\Niagara")
            If Not (astrRelease Is Nothing) AndAlso (astrRelease.Length > 0) Then
                For Each strRelease As String In astrRelease
                    Dim strRel As String = SwFile.FileSpecFileName(strRelease)
                    ' StartsWith here is case-sensitive, so a folder whose name starts with R is
                    ' not listed.
                    If (strRel.StartsWith("r")) Then
                        cbxRelease.Items.Add(strRel)
                        If (strPreviousSelection = strRel) Then cbxRelease.SelectedIndex = cbxRelease.Items.Count - 1
                    End If
                Next
            End If

            If (cbxRelease.Items.Count = 0) Then
                cbxRelease.Items.Add("(None Installed)")
                cbxRelease.Enabled = False
                boolNiagaraInstalled = False
            Else
                cbxRelease.Enabled = True
                boolNiagaraInstalled = True
            End If

            ' Selects the last entry when the previous selection was not found, or the placeholder
            ' when nothing was installed.
            If (cbxRelease.SelectedIndex = -1) Then cbxRelease.SelectedIndex = cbxRelease.Items.Count - 1
        End Sub

    End Class

End Namespace
