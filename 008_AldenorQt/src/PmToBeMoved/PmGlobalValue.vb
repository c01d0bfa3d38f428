' Describes one named global value: its data type, its defaults, the block attribute of a GCM
' device it is read from, and templates used to find its landing-zone XML nodes in a Niagara
' station. PmGlobalValueList finds a value by that source location. PmGenUncLandingZone picks the
' analog or binary template by DataType, puts the station name into it and looks up the node by
' SWID. The file also holds a graph-link data class and a keyed collection for it that wraps a
' 1-based VB Collection and reports add failures as error strings.
Namespace PmToBeMoved
    Public Class PmGlobalValue

        Public GlobalValueName As String = String.Empty
        Public DataType As Types.VeltaLiaEngineeringPointDataType
        Public DefaultValueDouble As Double
        Public DefaultValueBoolean As Boolean
        ''' <summary>
        ''' Starts as an empty list, so callers can add station names without creating the list
        ''' first.
        ''' </summary>
        Public UncStationNames As New Collections.Generic.List(Of String)

        ''' <summary>
        ''' The constructor does not set these source references. ValueSourceIs reads members of all
        ''' three, so they must be assigned before the containing list is searched.
        ''' </summary>
        Public PmGenValueSourceGcm As Qt.Node.Devices.Gcm.VeltaLiaGcmDeviceNode
        Public PmGenValueSourceBlock As Qt.Node.Devices.Asd.AsdBlocks.VeltaLiaAsdBlockNode
        Public PmGenValueSourceAttribute As Qt.Node.Devices.Asd.AsdBlocks.VeltaLiaAsdBlockAttributeNode
        ''' <summary>
        ''' The landing-zone SWID templates may contain the placeholder "{StationName}", which is
        ''' filled in per station when a lookup runs.
        ''' </summary>
        Public PmGenValueSourceSwidEx As String = String.Empty
        Public PmGenUncLandingZoneAISwid As String = String.Empty
        Public PmGenUncLandingZoneBISwid As String = String.Empty

        Public PmGenEsParentContainerSwid As String = String.Empty
        Public PmGenEsLandingZone As Global.System.Xml.XmlElement

        Public Sub New(ByVal strGlobalValueName As String, ByVal intDataType As Aldenor.Qt.Types.VeltaLiaEngineeringPointDataType)
            Me.GlobalValueName = strGlobalValueName
            Me.DataType = intDataType
        End Sub

        ''' <summary>
        ''' True only when all four strings equal the GCM name, block type, block name and attribute
        ''' name of the stored source. AndAlso stops at the first mismatch, so later source members
        ''' are not read once one fails.
        ''' </summary>
        Public Function ValueSourceIs(ByVal strGcmName As String, ByVal strGcmBlockType As String, ByVal strGcmBlockName As String, ByVal strGcmAttributeName As String) As Boolean

            Return (strGcmName = Me.PmGenValueSourceGcm.GcmName AndAlso strGcmBlockType = Me.PmGenValueSourceBlock.BlockType.Value AndAlso strGcmBlockName = Me.PmGenValueSourceBlock.BlockName.Value AndAlso strGcmAttributeName = Me.PmGenValueSourceAttribute.AttributeName.Value)

        End Function

        ''' <summary>
        ''' The Niagara node name is the global value name itself, so renaming GlobalValueName
        ''' renames the node.
        ''' </summary>
        Public ReadOnly Property NiagaraNodeName() As String
            Get
                Return Me.GlobalValueName
            End Get
        End Property

        ''' <summary>
        ''' Replaces the placeholder with this station's name before the search; for example,
        ''' template "A/{StationName}/B" with station "S1" gives "A/S1/B". A template without the
        ''' placeholder is searched for unchanged.
        ''' </summary>
        Public Function PmGenUncLandingZoneAI(ByVal stationUnc As Qt.Node.Devices.Niagara.VeltaLiaNiagaraDeviceNode) As Global.System.Xml.XmlElement
            Dim strSwid As String

            strSwid = Me.PmGenUncLandingZoneAISwid.Replace("{StationName}", stationUnc.StationName.Value)

            Return stationUnc.FindNodeBySwid(strSwid)
        End Function

        ''' <summary>
        ''' Works the same way as the analog lookup, but uses the binary template.
        ''' </summary>
        Public Function PmGenUncLandingZoneBI(ByVal stationUnc As Qt.Node.Devices.Niagara.VeltaLiaNiagaraDeviceNode) As Global.System.Xml.XmlElement
            Dim strSwid As String

            strSwid = Me.PmGenUncLandingZoneBISwid.Replace("{StationName}", stationUnc.StationName.Value)

            Return stationUnc.FindNodeBySwid(strSwid)
        End Function

        ''' <summary>
        ''' Chooses the landing zone from DataType: Analog uses the AI template, Binary uses the BI
        ''' template, and Null has no landing zone and returns Nothing. Any other data type calls
        ''' Debugger.Break and then also returns Nothing.
        ''' </summary>
        Public Function PmGenUncLandingZone(ByVal stationUnc As Qt.Node.Devices.Niagara.VeltaLiaNiagaraDeviceNode) As Global.System.Xml.XmlElement
            Select Case Me.DataType
                Case Types.VeltaLiaEngineeringPointDataType.Analog
                    Return Me.PmGenUncLandingZoneAI(stationUnc)
                Case Types.VeltaLiaEngineeringPointDataType.Binary
                    Return Me.PmGenUncLandingZoneBI(stationUnc)
                Case Types.VeltaLiaEngineeringPointDataType.Null
                    Return Nothing
                Case Else
                    ' Should never reach this ELSE block:
                    Diagnostics.Debugger.Break()
                    Return Nothing
            End Select

        End Function


    End Class

    ''' <summary>
    ''' A plain List of global values with a lookup by source location.
    ''' </summary>
    Public Class PmGlobalValueList
        Inherits Collections.Generic.List(Of PmGlobalValue)

        ''' <summary>
        ''' A linear search that returns the first match, so a later entry with the same source is
        ''' never found. Returns Nothing when nothing matches.
        ''' </summary>
        Public Function FindByValueSource(ByVal strGcmName As String, ByVal strGcmBlockType As String, ByVal strGcmBlockName As String, ByVal strGcmAttributeName As String) As PmGlobalValue
            For Each gv As PmGlobalValue In Me
                If gv.ValueSourceIs(strGcmName, strGcmBlockType, strGcmBlockName, strGcmAttributeName) Then
                    Return gv
                End If
            Next
            Return Nothing
        End Function

    End Class

#Region " Collection classes (generated!) "

    ''' <summary>
    ''' Data for one link in the block graph: the source block and attribute, the destination block
    ''' and attribute (the attribute also by name), an integer ID and a distance. Each property only
    ''' reads or writes its backing field.
    ''' </summary>
    Public Class PmGraphLinkGeneratedBase
        Private mvarPmLinkID As Integer 'local copy
        Private mvarSourceBlock As Qt.Node.Devices.Asd.AsdBlocks.VeltaLiaAsdBlockNode 'local copy
        Private mvarSourceAttribute As Qt.Node.Devices.Asd.AsdBlocks.VeltaLiaAsdBlockAttributeNode 'local copy
        Private mvarDestBlock As Qt.Node.Devices.Asd.AsdBlocks.VeltaLiaAsdBlockNode 'local copy
        Private mvarDestAttributeName As String 'local copy
        Private mvarDestAttribute As Qt.Node.Devices.Asd.AsdBlocks.VeltaLiaAsdBlockAttributeNode 'local copy
        Private mvarDistance As Integer 'local copy

        Public Overridable Property PmLinkID() As Integer
            Get
                PmLinkID = mvarPmLinkID
            End Get
            Set(ByVal Value As Integer)
                mvarPmLinkID = Value
            End Set
        End Property

        Public Overridable Property SourceBlock() As Qt.Node.Devices.Asd.AsdBlocks.VeltaLiaAsdBlockNode
            Get
                SourceBlock = mvarSourceBlock
            End Get
            Set(ByVal Value As Qt.Node.Devices.Asd.AsdBlocks.VeltaLiaAsdBlockNode)
                mvarSourceBlock = Value
            End Set
        End Property

        Public Overridable Property SourceAttribute() As Qt.Node.Devices.Asd.AsdBlocks.VeltaLiaAsdBlockAttributeNode
            Get
                SourceAttribute = mvarSourceAttribute
            End Get
            Set(ByVal Value As Qt.Node.Devices.Asd.AsdBlocks.VeltaLiaAsdBlockAttributeNode)
                mvarSourceAttribute = Value
            End Set
        End Property

        Public Overridable Property DestBlock() As Qt.Node.Devices.Asd.AsdBlocks.VeltaLiaAsdBlockNode
            Get
                DestBlock = mvarDestBlock
            End Get
            Set(ByVal Value As Qt.Node.Devices.Asd.AsdBlocks.VeltaLiaAsdBlockNode)
                mvarDestBlock = Value
            End Set
        End Property

        Public Overridable Property DestAttributeName() As String
            Get
                DestAttributeName = mvarDestAttributeName
            End Get
            Set(ByVal Value As String)
                mvarDestAttributeName = Value
            End Set
        End Property

        Public Overridable Property DestAttribute() As Qt.Node.Devices.Asd.AsdBlocks.VeltaLiaAsdBlockAttributeNode
            Get
                DestAttribute = mvarDestAttribute
            End Get
            Set(ByVal Value As Qt.Node.Devices.Asd.AsdBlocks.VeltaLiaAsdBlockAttributeNode)
                mvarDestAttribute = Value
            End Set
        End Property

        Public Overridable Property Distance() As Integer
            Get
                Distance = mvarDistance
            End Get
            Set(ByVal Value As Integer)
                mvarDistance = Value
            End Set
        End Property

    End Class

    ''' <summary>
    ''' Wraps a VB Collection, so item indexes run from 1 to Count, not from 0.
    ''' </summary>
    Public Class PmGraphLinkCollectionGeneratedBase
        Implements System.Collections.IEnumerable
        Private mcoll As Collection

        Public Sub New()
            mcoll = New Collection
        End Sub

        Public Overridable ReadOnly Property Count() As Integer
            Get
                Count = mcoll.Count
            End Get
        End Property

        ''' <summary>
        ''' Returns an empty string on success. If Collection.Add throws, it returns the exception
        ''' message instead of raising the exception.
        ''' </summary>
        Public Overridable Function Add(ByVal objItem As PmGraphLink) As String

            ' Local copy
            Dim mobjItem As PmGraphLink

            Dim strErr As String = ""

            If objItem Is Nothing Then
                strErr = "Item cannot be null"
            End If

            mobjItem = objItem
            Try
                mcoll.Add(mobjItem)
            Catch ex As Exception
                strErr = ex.Message
            End Try

            Return strErr
        End Function

        ''' <summary>
        ''' Adding with a key that is already present makes Collection.Add throw, and that message
        ''' is returned as the result.
        ''' </summary>
        Public Overridable Function Add(ByVal objItem As PmGraphLink, ByVal strKey As String) As String

            ' Local copy
            Dim mobjItem As PmGraphLink

            Dim strErr As String = ""

            If objItem Is Nothing Then
                strErr = "Item cannot be null"
            End If

            mobjItem = objItem
            Try
                mcoll.Add(mobjItem, strKey)
            Catch ex As Exception
                strErr = ex.Message
            End Try

            Return strErr
        End Function

        ''' <summary>
        ''' Matches by reference identity and removes only the first occurrence. It returns right
        ''' after the removal, so the loop never reads indexes that have shifted. Returns False if
        ''' the item is not present.
        ''' </summary>
        Public Overridable Function Remove(ByVal objItem As PmGraphLink) As Boolean

            Dim intIndex As Integer

            For intIndex = 1 To mcoll.Count
                If CType(mcoll(intIndex), PmGraphLink) Is objItem Then
                    mcoll.Remove(intIndex)
                    Return True
                End If
            Next

            Return False
        End Function

        ''' <summary>
        ''' A key that is not present makes Collection.Remove throw, and this reports it as False.
        ''' </summary>
        Public Overridable Function Remove(ByVal strKey As String) As Boolean
            Dim blnResult As Boolean
            Try
                mcoll.Remove(strKey)
                blnResult = True
            Catch ex As Exception
                blnResult = False
            End Try
            Return blnResult
        End Function

        ''' <summary>
        ''' An index outside 1 to Count returns Nothing instead of raising an error.
        ''' </summary>
        Default Public Overridable ReadOnly Property Item(ByVal intIndex As Integer) As PmGraphLink
            Get
                If intIndex <= 0 Or intIndex > mcoll.Count Then Return Nothing
                Item = CType(mcoll.Item(intIndex), PmGraphLink)
            End Get
        End Property

        ''' <summary>
        ''' An unknown key, or any other lookup failure, returns Nothing.
        ''' </summary>
        Default Public Overridable ReadOnly Property Item(ByVal strKey As String) As PmGraphLink
            Get
                Try

                    Dim tmpItem As PmGraphLink = CType(mcoll.Item(strKey), PmGraphLink)
                    Return tmpItem

                Catch ex As Exception
                    Return Nothing
                End Try
            End Get
        End Property

        ''' <summary>
        ''' Enumerates the underlying Collection directly, so items come back as Object in insertion
        ''' order.
        ''' </summary>
        Public Function GetEnumerator() As System.Collections.IEnumerator Implements System.Collections.IEnumerable.GetEnumerator
            Return mcoll.GetEnumerator()
        End Function

    End Class

#End Region ' Collection classes        

    ''' <summary>
    ''' The concrete link and collection types add nothing to their bases.
    ''' </summary>
    Public Class PmGraphLink
        Inherits PmGraphLinkGeneratedBase
    End Class

    Public Class PmGraphLinkCollection
        Inherits PmGraphLinkCollectionGeneratedBase
    End Class

End Namespace
