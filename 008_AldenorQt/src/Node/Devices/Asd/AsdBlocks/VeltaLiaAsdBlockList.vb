Imports Aldenor.Types

Namespace Node.Devices.Asd.AsdBlocks
Public Class VeltaLiaAsdBlockList
    Inherits List(Of VeltaLiaAsdBlockNode)

    Private mvarBlockFormat As VeltaLiaAsdBlockFormat
    Public Property BlockFormat() As VeltaLiaAsdBlockFormat
        Get
            Return mvarBlockFormat
        End Get
        Set(ByVal value As VeltaLiaAsdBlockFormat)
            mvarBlockFormat = value
        End Set
    End Property

    Private mvarBlockGraphCreated As Boolean
    Public Property BlockGraphCreated() As Boolean
        Get
            Return mvarBlockGraphCreated
        End Get
        Set(ByVal value As Boolean)
            mvarBlockGraphCreated = value
        End Set
    End Property

    Public Sub New(ByVal intBlockFormat As VeltaLiaAsdBlockFormat)
        BlockFormat = intBlockFormat
    End Sub


    '   ################################################
    '   ###   Methods to manipulate whole list
    '   ################################################

    Public Sub ClearPmGenFields()
        For Each objBlock As VeltaLiaAsdBlockNode In Me
            objBlock.ClearPmGenFields()
        Next
    End Sub

    '   Clone the List (meaning OK to add and remove from new list, without affecting the original),
    '   but just point to the same Block objects.  Generally returns the new list to the same
    '   BlockList owner (and the original). Since the new List contains a pointer to the Owner
    '   BlockList, it too 'owns' the Block objects in it.
    Public Function CloneShallow() As VeltaLiaAsdBlockList
        ' The new list starts with no name indexes, and they are built on its first lookup. The
        ' block objects are shared, so changes to a block show in both lists.
        Dim listNew As New VeltaLiaAsdBlockList(BlockFormat)
        For Each objBlockNode As VeltaLiaAsdBlockNode In Me
            listNew.Add(objBlockNode)
        Next
        Return listNew
    End Function
    '   Duplicate Block(s) may exist (especially in GCM files), so add the sort key to ensure that
    '   the SortedList indexer doesn't raise an exception.
    Public Function CloneByBlockTypeAndName() As VeltaLiaAsdBlockList
        Dim dictBlocks As New SortedList(Of String, VeltaLiaAsdBlockNode)
        Dim strKeyBefore As String
        For Each objBlockNode As VeltaLiaAsdBlockNode In Me
            Dim strBlockName As String = String.Empty
            Dim intBlockNameIndex As Integer
            If SwString.StrParsePrefixAndIndex(objBlockNode.BlockName.Value, strBlockName, intBlockNameIndex) Then
                ' Padding the parsed index to 8 digits makes the string order follow the numeric
                ' order. With padding, index 2 sorts before index 10; without it, "10" would sort
                ' before "2".
                strKeyBefore = objBlockNode.BlockType.Value & ":" & strBlockName & SwString.StrPadZero(intBlockNameIndex, 8)
            Else
                strKeyBefore = objBlockNode.BlockType.Value & ":" & objBlockNode.BlockName.Value
            End If
            ' Duplicate keys get an "x" appended until unique. Two "AI:TEMP" blocks give "AI:TEMP"
            ' and "AI:TEMPx". The repeat may sort after other names that start with the same text,
            ' not directly after its twin.
            Do While dictBlocks.ContainsKey(strKeyBefore)
                strKeyBefore &= "x"
            Loop
            dictBlocks.Add(strKeyBefore, objBlockNode)
        Next
        Dim listNew As New VeltaLiaAsdBlockList(BlockFormat)
        For Each block As VeltaLiaAsdBlockNode In dictBlocks.Values
            listNew.Add(block)
        Next
        Return listNew
    End Function

    '   Adding List(s) to Collection(s) could be a little sloppy.  But it is also very easy to revert
    '   to the original Collection (before you ruin it's integrity).  Made method so it will work
    '   if I need it.
    Public Sub AddList(ByVal listToAdd As VeltaLiaAsdBlockList)
        For Each block As VeltaLiaAsdBlockNode In listToAdd
            Me.Add(block)
        Next
    End Sub
    '   Create a Dump of all Block Names in the List
    Public Overrides Function ToString() As String
        Dim sbText As New Text.StringBuilder
        ' One line per block, each ending in a newline. An empty list returns an empty string.
        For Each objBlock As VeltaLiaAsdBlockNode In Me
            sbText.AppendLine(objBlock.BlockTypeAndName)
        Next
        Return sbText.ToString
    End Function


    '   ###########################################################
    '   ###   Methods to get subsets into a new BlockList Object
    '   ###     The Methods do NOT update the Blocks in
    '   ###     Me into the new instance, so the code that
    '   ###     calls the Methods is the owner of the new Instance.
    '   ###########################################################

    Public Function GetPageRootBlocks() As VeltaLiaAsdBlockList
        Dim listPageRootBlocks As New VeltaLiaAsdBlockList(BlockFormat)
        For Each objBlockNode As VeltaLiaAsdBlockNode In Me
            ' Depends on the graph having been built. On an ungraphed list this returns an empty
            ' list.
            If objBlockNode.GraphIsPageRootBlock Then
                listPageRootBlocks.Add(objBlockNode)
            End If
        Next
        listPageRootBlocks.SortByBlockTypeAndName()
        Return listPageRootBlocks
    End Function
    '   NOTE 7/17/2014:  I added the 'NoLabels' capability for AD since including labels didn't seem to make sense
    '   Don't know why I didn't think of it before.
    Public Function GetBlocksWithPageRoot(ByVal blockPageRoot As VeltaLiaAsdBlockNode, Optional ByVal boolOmitLabelBlocks As Boolean = True) As VeltaLiaAsdBlockList
        Dim listBlocks As New VeltaLiaAsdBlockList(BlockFormat)
        For Each objBlockNode As VeltaLiaAsdBlockNode In Me
            ' Compares by reference, so only blocks whose graph root is this exact object match.
            ' The graph must be created or restored first. List order is kept, and LABEL blocks
            ' are dropped unless boolOmitLabelBlocks is False.
            If objBlockNode.GraphPageRootBlock Is blockPageRoot Then
                If objBlockNode.BlockType.Value = "LABEL" AndAlso boolOmitLabelBlocks Then
                    '    Don't include in the new List
                Else
                    listBlocks.Add(objBlockNode)
                End If
            End If
        Next
        Return listBlocks
    End Function


    '   ################################################
    '   ###   Methods to access specific Block(s), 
    '   ###     sorted as defined by method name.
    '   ################################################

    '   Duplicate Block(s) may exist (especially in GCM files), so add the sort key to ensure that
    '   the SortedList indexer doesn't raise an exception.
    Public Function GetDeviceBlocks() As VeltaLiaAsdBlockList
        Dim dictBlocks As New SortedList(Of String, VeltaLiaAsdBlockNode)
        Dim strKeyBefore As String
        For Each objBlockNode As VeltaLiaAsdBlockNode In Me
            If objBlockNode.IsDeviceBlock Then
                Dim strBlockName As String = String.Empty
                Dim intBlockNameIndex As Integer
                If SwString.StrParsePrefixAndIndex(objBlockNode.BlockName.Value, strBlockName, intBlockNameIndex) Then
                    strKeyBefore = objBlockNode.BlockType.Value & ":" & strBlockName & SwString.StrPadZero(intBlockNameIndex, 8)
                Else
                    strKeyBefore = objBlockNode.BlockType.Value & ":" & objBlockNode.BlockName.Value
                End If
                Do While dictBlocks.ContainsKey(strKeyBefore)
                    strKeyBefore &= "x"
                Loop
                dictBlocks.Add(strKeyBefore, objBlockNode)
            End If
        Next
        Dim listBlocks As New VeltaLiaAsdBlockList(BlockFormat)
        For Each block As VeltaLiaAsdBlockNode In dictBlocks.Values
            listBlocks.Add(block)
        Next

        Return listBlocks
    End Function


    '   ################################################
    '   ###   Methods to access specific Block(s)
    '   ###     These probably should utilize a key-based
    '   ###     indexing scheme since they are used
    '   ###     MANY times during large project verifications
    '   ################################################
    Private mvarTypeAndNameIndex As Hashtable '   Is really a Hashtable of VeltaLiaAsdBlockNode instances
    Public Sub CreateTypeAndNameIndex()
        mvarTypeAndNameIndex = New Hashtable(Me.Count)
        For Each block As VeltaLiaAsdBlockNode In Me
            ' If two blocks share a BlockTypeAndName, the first one in list order is indexed. The
            ' index is built once and is not updated by Add or Remove on this list, so call this
            ' again after changing the list.
            If Not mvarTypeAndNameIndex.ContainsKey(block.BlockTypeAndName) Then mvarTypeAndNameIndex.Add(block.BlockTypeAndName, block)
        Next
    End Sub
    Private mvarTypeAndTypeIndexIndex As Hashtable '   Is really a Hashtable of VeltaLiaAsdBlockNode instances
    Public Sub CreateTypeAndTypeIndexIndex()
        mvarTypeAndTypeIndexIndex = New Hashtable(Me.Count)
        For Each block As VeltaLiaAsdBlockNode In Me
            ' Same rule as the name index: duplicate BlockTypeAndTypeIndex values throw, and the
            ' index does not follow later changes to the list.
            mvarTypeAndTypeIndexIndex.Add(block.BlockTypeAndTypeIndex, block)
        Next
    End Sub
    Public Function FindByBlockId(ByVal intBlockId As Integer) As VeltaLiaAsdBlockNode
        For Each block As VeltaLiaAsdBlockNode In Me
            ' A linear scan that returns the first block with this ID, in list order.
            If block.BlockID.Value = intBlockId Then
                Return block
            End If
        Next
        Return Nothing 'not found
    End Function
    Public Function FindByBlockTypeAndName(ByVal strBlockType As String, ByVal strBlockName As String) As VeltaLiaAsdBlockNode
        If mvarTypeAndNameIndex Is Nothing Then CreateTypeAndNameIndex()
        ' The key is built as type, colon, name, so it matches only if BlockTypeAndName uses that
        ' same form. Hashtable string keys compare case-sensitively.
        Dim strKey As String = strBlockType & ":" & strBlockName
        If mvarTypeAndNameIndex.ContainsKey(strKey) Then
            Return DirectCast(mvarTypeAndNameIndex.Item(strKey), VeltaLiaAsdBlockNode)
        Else
            Return Nothing 'not found
        End If
    End Function
    Public Function FindByTypeAndTypeIndex(ByVal strBlockType As String, ByVal intBlockTypeIndex As Integer) As VeltaLiaAsdBlockNode
        If mvarTypeAndTypeIndexIndex Is Nothing Then CreateTypeAndTypeIndexIndex()
        ' The key is built as type, colon, decimal index, and must match BlockTypeAndTypeIndex
        ' exactly.
        Dim strKey As String = strBlockType & ":" & intBlockTypeIndex.ToString
        If mvarTypeAndTypeIndexIndex.ContainsKey(strKey) Then
            Return DirectCast(mvarTypeAndTypeIndexIndex.Item(strKey), VeltaLiaAsdBlockNode)
        Else
            Return Nothing 'not found
        End If
    End Function
    '   NOTE:  The Singular implies that there is only one of this Block Type.
    Public Function FindByBlockTypeSingular(ByVal strBlockType As String) As VeltaLiaAsdBlockNode
        For Each block As VeltaLiaAsdBlockNode In Me

            ' Returns the first match in list order. Any other blocks of the same type are
            ' ignored.
            If block.BlockType.Value = strBlockType Then
                Return block
            End If
        Next

        Return Nothing 'not found
    End Function
    Public Function FindByBlockType(ByVal strBlockType As String) As VeltaLiaAsdBlockList
        Dim listBlockTypes As New List(Of String)
        ' Wraps the single type in a list so all type searches share one sorted path.
        listBlockTypes.Add(strBlockType)
        Return FindByBlockTypes(listBlockTypes)
    End Function
    Public Function FindByBlockTypes(ByVal ParamArray strBlockTypes() As String) As VeltaLiaAsdBlockList
        Dim listBlockTypes As New List(Of String)
        listBlockTypes.AddRange(strBlockTypes)
        Return FindByBlockTypes(listBlockTypes)
    End Function
    Public Function FindByBlockTypes(ByVal listBlockTypes As List(Of String)) As VeltaLiaAsdBlockList
        Dim dictBlocks As New SortedList(Of String, VeltaLiaAsdBlockNode)
        For Each block As VeltaLiaAsdBlockNode In Me
            If listBlockTypes.Contains(block.BlockType.Value) Then
                ' As in GetDeviceBlocks, matching blocks with the same BlockTypeAndName get an
                ' "x" appended to the key until it is unique.
                Dim strKey As String = block.BlockTypeAndName
                Do While dictBlocks.ContainsKey(strKey)
                    strKey &= "x"
                Loop
                dictBlocks.Add(strKey, block)
            End If
        Next
        Dim listBlocks As New VeltaLiaAsdBlockList(BlockFormat)
        listBlocks.AddRange(dictBlocks.Values)
        Return listBlocks
    End Function
    Public Function FindHoliBlocks() As VeltaLiaAsdBlockList
        Return FindByBlockType("HOLI")
    End Function


    '   ################################################
    '   ###   Methods to access specific Attribute(s)
    '   ###     These probably should utilize a key-based
    '   ###     indexing scheme since they are used
    '   ###     MANY times during large project verifications
    '   ################################################
    Public Function FindAttributeByName(ByVal strBlockType As String, ByVal strBlockName As String, ByVal strAttributeName As String) As VeltaLiaAsdBlockAttributeNode
        Dim block As VeltaLiaAsdBlockNode = FindByBlockTypeAndName(strBlockType, strBlockName)
        If block Is Nothing Then
            Return Nothing
        Else
            Return block.FindAttributeByName(strAttributeName)
        End If
    End Function
    Public Function FindAttributeByName(ByVal strAttributeFullNameElements() As String) As VeltaLiaAsdBlockAttributeNode
        ' The array must hold exactly type, name and attribute, in that order. Any other length
        ' returns Nothing.
        If strAttributeFullNameElements.Length <> 3 Then
            Return Nothing
        Else
            Return FindAttributeByName(strAttributeFullNameElements(0), strAttributeFullNameElements(1), strAttributeFullNameElements(2))
        End If
    End Function


    '   ################################################
    '   ###   Methods to provide Verification functionality
    '   ###     Produce a Message Collection of Errors and Warnings
    '   ###     For this code to be useful very early in the 
    '   ###     Verification process, probably should be in the
    '   ###     Pre-PM code (another list?).  Until its all debugged
    '   ###     first, leave here with everything else.
    '   ################################################
    Private Shared Function SupersedeBlockPageRoot(ByVal block As VeltaLiaAsdBlockNode, ByVal collBlocks As VeltaLiaAsdBlockList) As VeltaLiaAsdBlockNode
        ' In Visual Basic a Nothing string compares equal to String.Empty, so Nothing in either
        ' field also means no supersede.
        If block.SupersedePageRootBlockType <> String.Empty AndAlso block.SupersedePageRootBlockName <> String.Empty Then
            Return collBlocks.FindByBlockTypeAndName(block.SupersedePageRootBlockType, block.SupersedePageRootBlockName)
        Else
            Return Nothing
        End If
    End Function
    '   NOTE:  If there is anything that can destroy BAS logic, it is if a valid input pointer address
    '   starts pointing to the wrong Block Attribute.  So in this method, we just make sure it points at 
    '   a Block Attribute.  But, don't assume it is the right one.
    Public Function ValidatePointerValues() As SwMessageCollection
        Dim collMessages As New SwMessageCollection
        For Each block As VeltaLiaAsdBlockNode In Me
            For Each attrib As VeltaLiaAsdBlockAttributeNode In block.Attributes
                ' Only input attributes whose value parses as a pointer are checked. The check
                ' confirms the target attribute exists, not that it is the intended one.
                If attrib.AttributeType.Value = "I" AndAlso attrib.ValueIsPointer Then
                    ' The pointed-to attribute name comes back through this ByRef argument and is
                    ' then used to look up the attribute on the target block.
                    Dim strPointedToAttributeIsPointerTo As String = ""
                    Dim blockPointedTo As VeltaLiaAsdBlockNode = attrib.ValueAsPointedToBlock(Me, strPointedToAttributeIsPointerTo)
                    If blockPointedTo Is Nothing Then
                        collMessages.AddMessage("Unable to find Pointed To Block from " & attrib.AttributeFullName() & " (Pointer value = " & attrib.AttributeValue.Value & ")", SwMessageType.warning)
                    Else
                        Dim attribPointedTo As VeltaLiaAsdBlockAttributeNode = blockPointedTo.Attributes(strPointedToAttributeIsPointerTo)
                        If attribPointedTo Is Nothing Then
                            Select Case blockPointedTo.BlockType.Value
                                Case "APT", "DPT"   '   Not fatal, because the Pointed To System Point might exist
                                    ' Continue For skips only the warning for this attribute and
                                    ' moves on to the next attribute of the same block. A missing
                                    ' OVTIM on APT or DPT is not reported.
                                    If strPointedToAttributeIsPointerTo = "OVTIM" Then Continue For
                                Case Else
                            End Select
                            collMessages.AddMessage("Unable to find Pointed To Attribute from " & attrib.AttributeFullName() & " (Pointer value = " & attrib.AttributeValue.Value & ")", SwMessageType.warning)
                        End If
                    End If
                End If
            Next
        Next
        Return collMessages
    End Function


    ''' <summary>
    ''' Restores only GraphPageRootBlock from the stored row fields. It does not set GraphIsGraphed,
    ''' distances, links or BlockGraphCreated.
    ''' </summary>
    Public Sub RestoreBlockGraphFromDataRow()
        For Each blockChild As VeltaLiaAsdBlockNode In Me
            Dim blockParent As VeltaLiaAsdBlockNode = Nothing
            Dim strPageRootBlockType = Data.SwDataRow.GetStringValue(blockChild.DataRow, "PageRootBlockType")
            Dim intPageRootBlockTypeIndex = Data.SwDataRow.GetIntegerValue(blockChild.DataRow, "PageRootBlockTypeIndex")
            Dim strPageRootBlockName = Data.SwDataRow.GetStringValue(blockChild.DataRow, "PageRootBlockName")
            ' GCM finds the root by type and name, while the Mz formats find it by type and type
            ' index. A row whose root is not found leaves GraphPageRootBlock as Nothing. The first
            ' lookup builds the whole-list index, so the list must be complete before this runs.
            Select Case BlockFormat
                Case VeltaLiaAsdBlockFormat.Unknown
                    Stop
                Case VeltaLiaAsdBlockFormat.Gcm
                    blockChild.GraphPageRootBlock = Me.FindByBlockTypeAndName(strPageRootBlockType, strPageRootBlockName)
                Case VeltaLiaAsdBlockFormat.Mz, VeltaLiaAsdBlockFormat.MzPem, VeltaLiaAsdBlockFormat.McgPem
                    blockChild.GraphPageRootBlock = Me.FindByTypeAndTypeIndex(strPageRootBlockType, intPageRootBlockTypeIndex)
            End Select
        Next
    End Sub

    Public Function CreateBlockGraph(ByVal mgr As VeltaLiaAsdBlockManager, ByVal intBlockFormat As VeltaLiaAsdBlockFormat, ByRef collPageRootBlocks As VeltaLiaAsdBlockList, ByRef collBlocksUngraphed As VeltaLiaAsdBlockList) As SwMessageCollection
        ' Dispatch uses the intBlockFormat argument, not this list's BlockFormat property.
        Select Case intBlockFormat
            Case VeltaLiaAsdBlockFormat.Unknown
                Stop
            Case VeltaLiaAsdBlockFormat.Gcm
                Return CreateGcmBlockGraph(mgr, collPageRootBlocks, collBlocksUngraphed)
            Case VeltaLiaAsdBlockFormat.MzPem, VeltaLiaAsdBlockFormat.Mz, VeltaLiaAsdBlockFormat.McgPem
                Return CreateMzPemBlockGraph(mgr, collPageRootBlocks, collBlocksUngraphed)
        End Select
        Stop
        Return Nothing
    End Function
    '   Supersede the Page Root tagging in the GCM files.  At least one RNET is not tagged
    '   properly, not net set to Page Root, so tags every PLCM as Page Root.  I am sure
    '   some IP-TEM-E MIS-TAGING, but a better (not necessarily perfectly) way of determining
    '   the PAGE ROOT BLOCKS.
    Public Function CreateGcmBlockGraph(ByVal mgr As VeltaLiaAsdBlockManager, ByRef listPageRootBlocks As VeltaLiaAsdBlockList, ByRef listBlocksUngraphed As VeltaLiaAsdBlockList) As SwMessageCollection

        '   ==========================================================================================
        '   So my thoughts if how to find everything that could be inputs to a given block are
        '   as follows.  I think this approach works since the AoNet is the only real Network
        '   that has multiple segments, like the Point-I/O.
        '   1. Put the Controller Blocks on the Queue.
        '   2. Process until the Queue is empty:
        '       Look at all the Input Pointers to see the Blocks feeding this one.  If not
        '       already done, Add this block to the queue, (and set StartPointBlock) to the
        '       Block we just examined.  All non-AON RLCM Inputs will already be on the Queue,
        '       within AON RLCM Inputs are NOT.  The 'trick' is to add a function that takes
        '       a BlockNode and Attribute AND returns the 'size' of the Pointer (.I, .IX, .VI, or .VIX).
        '       Not if size = 0, the Attribute is NOT a Pointer.
        '   3. When an AON RLCM block is visited and then processed from the Queue, look at
        '       its Output Pointers to find Input pointers to it, and then go to them.
        '   4. Somehow link together (if AoNet at least, hopefully always) an RLCM with its drop RLB.
        '   ==========================================================================================
        Dim strReturnMessage As String
        Dim intBlocksGraphed As Integer
        ' Clearing first lets a rerun start from scratch instead of treating blocks from an
        ' earlier graph as already visited.
        For Each block As VeltaLiaAsdBlockNode In Me
            block.ClearGraphingFields()
        Next
        Dim collMessages As New SwMessageCollection
        listPageRootBlocks = New VeltaLiaAsdBlockList(BlockFormat)
        Dim queueBlocks As New VeltaLiaAsdBlockQueue
        '   FIRST:  Add ALL of the Controller Blocks to the Queue.
        listBlocksUngraphed = CloneShallow()
        For Each objBlock As VeltaLiaAsdBlockNode In Me
            ' Controllers and SIM blocks seed the traversal as their own page roots at distance 0.
            If objBlock.IsAsdController OrElse objBlock.BlockType.Value = "SIM" Then
                objBlock.GraphIsGraphed = True
                objBlock.GraphPageRootBlock = objBlock
                objBlock.GraphPageRootDistance = 0
                listBlocksUngraphed.Remove(objBlock)
                intBlocksGraphed += 1
                queueBlocks.Enqueue(objBlock)
                listPageRootBlocks.Add(objBlock)
            End If
        Next
        collMessages.Add(New SwMessage("Put " & queueBlocks.Count.ToString & " controller blocks on the Queue"))

        ' For GCM the traversal runs in rounds. After the queue and the right-side scan are
        ' exhausted, ungraphed network blocks become new roots and the traversal resumes from
        ' them.
        Do
            Do While queueBlocks.Count > 0
                Do While queueBlocks.Count > 0
                    Dim objBlockBase As VeltaLiaAsdBlockNode = queueBlocks.Dequeue
                    collMessages.Add(New SwMessage("Processing '" & objBlockBase.ToString & "' from the Queue"))
                    '   ==========================================================================================
                    '   Loop thru the inputs of the current block
                    '   ==========================================================================================
                    For Each objAttributeInput As VeltaLiaAsdBlockAttributeNode In objBlockBase.Attributes
                        If objAttributeInput.AttributeType.Value <> "I" Then Continue For
                        collMessages.Add(New SwMessage("Checking input '" & objBlockBase.ToString & ":" & objAttributeInput.AttributeName.Value & "'"), 1)
                        Dim strDestPageRootName As String = String.Empty
                        Dim strDestAttributeName As String = String.Empty
                        Dim strDestAttributeNameBase As String = String.Empty
                        Dim intDestAttributeNameIndex As Integer
                        Dim boolIsRightSide As Boolean
                        If objAttributeInput.ValueIsPointer(strDestAttributeNameBase, intDestAttributeNameIndex, strDestPageRootName, strDestAttributeName, boolIsRightSide) Then
                            '   #####################################################################
                            '   ##########   This Attribute is a Pointer to another Block
                            '   #####################################################################
                            Dim blockPointedTo As VeltaLiaAsdBlockNode = objAttributeInput.ValueAsPointedToBlock(Me)
                            ' For GCM a pointer to a missing block is only a warning, whereas the
                            ' Mz traversal reports it as a fatal error.
                            If blockPointedTo Is Nothing Then
                                collMessages.Add(New SwMessage("BAD POINTER: Couldn't find block for pointer reference '" & objAttributeInput.AttributeValue.Value & "' in block '" & objBlockBase.ToString & ":" & objAttributeInput.AttributeName.Value, SwMessageType.warning), 2)
                                '   ==========================================================================================
                            Else
                                '   ==========================================================================================
                                collMessages.Add(New SwMessage("Linking to '" & objAttributeInput.AttributeValue.Value & "'"), 2)
                                Dim objLink As New PmToBeMoved.PmGraphLink
                                objLink.SourceBlock = objBlockBase
                                objLink.SourceAttribute = objAttributeInput
                                objLink.DestBlock = blockPointedTo
                                objLink.DestAttributeName = strDestAttributeName
                                objLink.DestAttribute = blockPointedTo.Attributes(strDestAttributeName)
                                ' A link is recorded for every pointer, even when the target is
                                ' already graphed. GraphLinks and GraphLinksRev can therefore hold
                                ' links whose Distance differs from the target's
                                ' GraphPageRootDistance.
                                objLink.Distance = objBlockBase.GraphPageRootDistance + 1
                                objBlockBase.GraphLinks.Add(objLink)
                                blockPointedTo.GraphLinksRev.Add(objLink)
                                '   ==========================================================================================
                                '   Put the input source (blockPointedTo) on the Queue & Linked List
                                '   ==========================================================================================
                                Dim boolBlockIsSuperseded As Boolean = False
                                ' The supersede root is searched for only among the page roots
                                ' collected so far, not the whole list.
                                Dim blockSupersededRoot As VeltaLiaAsdBlockNode = SupersedeBlockPageRoot(blockPointedTo, listPageRootBlocks)
                                If blockSupersededRoot IsNot Nothing Then
                                    ' A block that names a different page root is left ungraphed
                                    ' here, so that root's own traversal can claim it. If its
                                    ' named root is this block's root, or no root is named, it is
                                    ' graphed normally.
                                    If blockSupersededRoot IsNot objBlockBase.GraphPageRootBlock Then boolBlockIsSuperseded = True
                                End If
                                ' The first root whose traversal reaches a block keeps it, and
                                ' later visits only add links. The block's distance is therefore
                                ' the hop count along the first path that reached it.
                                If Not blockPointedTo.GraphIsGraphed AndAlso Not boolBlockIsSuperseded Then
                                    blockPointedTo.GraphIsGraphed = True
                                    blockPointedTo.GraphPageRootBlock = objBlockBase.GraphPageRootBlock
                                    blockPointedTo.GraphPageRootDistance = objLink.Distance
                                    listBlocksUngraphed.Remove(blockPointedTo)
                                    intBlocksGraphed += 1
                                    queueBlocks.Enqueue(blockPointedTo)
                                    collMessages.Add(New SwMessage("Initial Distance to '" & objAttributeInput.AttributeValue.Value & "' is " & objLink.Distance), 3)
                                Else
                                    '   It already has been put on the Queue
                                End If
                            End If
                        Else
                            '   The Pointer Address is not a Pointer, and probably should be, but...
                        End If
                    Next
                Loop
                '   ==========================================================================================
                If listBlocksUngraphed.Count > 0 Then
                    '   ==========================================================================================
                    '   See if the attribute should be linked with the next block,
                    '   Primarily intended for linking AO/AI's with RLB's
                    '   ==========================================================================================
                    For Each block As VeltaLiaAsdBlockNode In listBlocksUngraphed
                        '   I THOUGHT THIS SHOULD NEVER HAPPEN, BUT IT DIDN'T BREAK 3/30/2011
                        If block.GraphIsGraphed Then Stop
                        For Each objAttributeInput As VeltaLiaAsdBlockAttributeNode In block.Attributes
                            If objAttributeInput.AttributeType.Value <> "I" Then Continue For
                            Dim strDestPageRootName As String = String.Empty
                            Dim strDestAttributeName As String = String.Empty
                            Dim strDestAttributeNameBase As String = String.Empty
                            Dim intDestAttributeNameIndex As Integer
                            Dim boolIsRightSide As Boolean
                            If objAttributeInput.ValueIsPointer(strDestAttributeNameBase, intDestAttributeNameIndex, strDestPageRootName, strDestAttributeName, boolIsRightSide) Then
                                Dim blockPointedTo As VeltaLiaAsdBlockNode = objAttributeInput.ValueAsPointedToBlock(Me)
                                If blockPointedTo Is Nothing Then
                                    collMessages.Add(New SwMessage("BAD POINTER: Couldn't find block for pointer reference '" & objAttributeInput.AttributeValue.Value & "' in block '" & block.ToString & ":" & objAttributeInput.AttributeName.Value, SwMessageType.warning), 1)
                                Else
                                    ' Only link to a block that already has a page root, so this
                                    ' block can take over that root. Skipping the attribute lets a
                                    ' later input of the same block try again.
                                    If Not blockPointedTo.GraphIsGraphed Then Continue For
                                    collMessages.Add(New SwMessage("Right-side linking attribute '" & block.ToString & ":" & objAttributeInput.AttributeName.Value & "' to '" & blockPointedTo.ToString & "'"), 1)
                                    Dim objLink As New PmToBeMoved.PmGraphLink
                                    objLink.SourceBlock = block
                                    objLink.SourceAttribute = objAttributeInput
                                    objLink.DestBlock = blockPointedTo
                                    objLink.DestAttributeName = strDestAttributeName
                                    objLink.DestAttribute = blockPointedTo.Attributes(strDestAttributeName)
                                    ' A right-side linked block feeds the block it points to, so
                                    ' its distance is one less than that block's distance. If the
                                    ' pointed-to block is a page root at distance 0, the result is
                                    ' -1, so distances here can be negative.
                                    objLink.Distance = blockPointedTo.GraphPageRootDistance - 1
                                    block.GraphLinks.Add(objLink)
                                    blockPointedTo.GraphLinksRev.Add(objLink)
                                    '   ======================================================================
                                    block.GraphIsGraphed = True
                                    block.GraphPageRootBlock = blockPointedTo.GraphPageRootBlock
                                    block.GraphPageRootDistance = objLink.Distance
                                    listBlocksUngraphed.Remove(block)
                                    intBlocksGraphed += 1
                                    queueBlocks.Enqueue(block)
                                    ' Continue Do jumps back to the queue test of the enclosing Do
                                    ' While, which leaves this For Each before its next step. The
                                    ' next step would fail, because the list being enumerated was
                                    ' just changed by Remove. Only one ungraphed block is
                                    ' right-side linked per pass. Its feeders are then traversed
                                    ' before the ungraphed list is scanned again.
                                    Continue Do    '   We ARE enqueuing the single Block object in listBlocksUngraphed, so we
                                    '               must exit the For...Each... so we don't RUN off the end of the For...Each...
                                End If
                            End If
                        Next
                    Next
                End If
            Loop

            '   ==========================================================================================
            '   ===============   Copy the un-graphed RLCM and SGRP2 Blocks to the PageRoot List
            '   ==========================================================================================
            '   RLB's on the 'Output' (right) side cannot be graphed in the above way.  And I have seemed 
            '   to have forgotten that the initial pointers are always OUTPUTs!  Doh!  So I need to get
            '   RLCM's with no links, and to a little thing to tag them as a 'PageRoot'.  Actually either
            '   RLCM with NO links or ALL links, and their are RNET's with no links too, but these we always
            '   want graphed.
            '   27 Apr 2011, ALSO need to get the un-graphed Polls in AoNet that have not addresses.
            '   ==========================================================================================
            Dim listRLCMPageRoots As New VeltaLiaAsdBlockList(VeltaLiaAsdBlockFormat.Gcm)
            For Each block As VeltaLiaAsdBlockNode In listBlocksUngraphed
                '   Everybody else, except RLRM (not generally used in GCM files) should be connected
                If (block.BlockType.Value = "RLCM") OrElse (block.BlockType.Value = "RNET") OrElse (block.BlockType.Value = "SGRP2") OrElse (block.BlockType.Value = "POLL") Then listRLCMPageRoots.Add(block)
            Next

            For Each block As VeltaLiaAsdBlockNode In listRLCMPageRoots
                block.GraphIsGraphed = True
                block.GraphPageRootBlock = block
                block.GraphPageRootDistance = 0
                listBlocksUngraphed.Remove(block)
                intBlocksGraphed += 1
                queueBlocks.Enqueue(block)
                '   The RLCM's are PageRootBlocks, that are on a separate Network Segment (separate from the Controller Blocks
                '   that are all directly connected).  In Mz files, the SGRP2 PageRoot blocks will be done like Controller
                '   blocks, and NO RLCM's will exist as PageRoot blocks, since everything will be on one network.
                listPageRootBlocks.Add(block)
            Next
            If listRLCMPageRoots.Count > 0 Then
                listPageRootBlocks.CreateTypeAndNameIndex()
                collMessages.Add(New SwMessage("Added " & listRLCMPageRoots.Count.ToString & " RLCM/RNET blocks on the Queue as Page Root Blocks"))
            Else
                ' The outer loop ends only when a pass finds no new RLCM, RNET, SGRP2 or POLL
                ' roots. Each pass removes the roots it finds from the ungraphed list, so the loop
                ' cannot repeat on the same blocks.
                Exit Do
            End If
        Loop
        '   ==========================================================================================
        '   Display the Node Graph Results, but TOTALLY IGNORING so far....  (may actually be fixable, like AON links, but not generally valid)
        '   ==========================================================================================
        '   IP-TEM-E did NOT (probably will happen though) have linking on a .VI on a deviceBlock.attribute that was at the 
        '       start of our PageRootBlock Chain.  VERY interesting, too.
        '   14-Sep-2012.  These BAD Pointers in the 'ST02 RE_Gas Pump Room_20120607.bdf' project
        '       Wt1           	604  	ReadElecMeter	.I_GE001:VALCUR     	
        '       Wt1           	620  	ReadElecMeter	.I_GE001:VALCUR     	
        '       Wt1           	636  	ReadElecMeter	.I_GE001:VALCUR     	
        '=============================================================================================================
        For Each objBlock As VeltaLiaAsdBlockNode In Me
            ' Every graphed block was given a page root in this method, so GraphPageRootBlock is
            ' not Nothing here.
            If objBlock.GraphIsGraphed Then collMessages.Add(New SwMessage("Graphed " & objBlock.ToString & " , PageRoot=" & objBlock.GraphPageRootBlock.ToString & " ," & objBlock.GraphPageRootDistance.ToString))
        Next
        For Each block As VeltaLiaAsdBlockNode In listBlocksUngraphed
            collMessages.Add(New SwMessage("Not Graphed " & block.ToString))
        Next
        ' Any non-empty string returned is treated as a fatal error, but BlockGraphCreated is
        ' still set below.
        strReturnMessage = mgr.UpdatePageRootFieldsInBlocksTable(Me)
        If strReturnMessage <> String.Empty Then collMessages.AddMessage(strReturnMessage, SwMessageType.fatalError)
        collMessages.Add(New SwMessage("Graphed " & intBlocksGraphed.ToString & " / " & Me.Count & " blocks"))

        ' Set only by the two graph-building methods. RestoreBlockGraphFromDataRow does not set
        ' it.
        Me.BlockGraphCreated = True

        Return collMessages
    End Function
    Public Function CreateMzPemBlockGraph(ByVal mgr As VeltaLiaAsdBlockManager, ByRef listlPageRootBlocks As VeltaLiaAsdBlockList, ByRef collBlocksUngraphed As VeltaLiaAsdBlockList) As SwMessageCollection

        '   ==========================================================================================
        '   So my thoughts if how to find everything that could be inputs to a given block are
        '   as follows.  I think this approach works since the AoNet is the only real Network
        '   that has multiple segments, like the Point-I/O.
        '   1. Put the Controller Blocks on the Queue.
        '   2. Process until the Queue is empty:
        '       Look at all the Input Pointers to see the Blocks feeding this one.  If not
        '       already done, Add this block to the queue, (and set StartPointBlock) to the
        '       Block we just examined.  All non-AON RLCM Inputs will already be on the Queue,
        '       within AON RLCM Inputs are NOT.  The 'trick' is to add a function that takes
        '       a BlockNode and Attribute AND returns the 'size' of the Pointer (.I, .IX, .VI, or .VIX).
        '       Not if size = 0, the Attribute is NOT a Pointer.
        '   3. When an AON RLCM block is visited and then processed from the Queue, look at
        '       its Output Pointers to find Input pointers to it, and then go to them.
        '   4. Somehow link together (if AoNet at least, hopefully always) an RLCM with its drop RLB.
        '   ==========================================================================================
        Dim strReturnMessage As String
        Dim intBlocksGraphed As Integer
        For Each block As VeltaLiaAsdBlockNode In Me
            block.ClearGraphingFields()
        Next
        Dim collMessages As New SwMessageCollection
        listlPageRootBlocks = New VeltaLiaAsdBlockList(BlockFormat)
        Dim queueBlocks As New VeltaLiaAsdBlockQueue
        '   FIRST:  Add ALL of the Controller Blocks to the Queue.
        collBlocksUngraphed = CloneShallow()
        For Each objBlock As VeltaLiaAsdBlockNode In Me
            ' For the Mz formats the seeds are IsMzPemOutput blocks, not controllers. No supersede
            ' check is applied, and no later rounds add RLCM roots.
            If objBlock.IsMzPemOutput Then
                objBlock.GraphIsGraphed = True
                objBlock.GraphPageRootBlock = objBlock
                objBlock.GraphPageRootDistance = 0
                collBlocksUngraphed.Remove(objBlock)
                intBlocksGraphed += 1
                queueBlocks.Enqueue(objBlock)
                listlPageRootBlocks.Add(objBlock)
            End If
        Next
        collMessages.Add(New SwMessage("Put " & queueBlocks.Count.ToString & " AO/DO blocks on the Queue"))

        ' Ends when the queue is drained and the right-side scan finds no block to enqueue.
        Do While queueBlocks.Count > 0
            Do While queueBlocks.Count > 0
                Dim objBlockBase As VeltaLiaAsdBlockNode = queueBlocks.Dequeue
                collMessages.Add(New SwMessage("Processing '" & objBlockBase.ToString & "' from the Queue"))
                '   ==========================================================================================
                '   Loop thru the inputs of the current block
                '   ==========================================================================================
                For Each objAttributeInput As VeltaLiaAsdBlockAttributeNode In objBlockBase.Attributes
                    If objAttributeInput.AttributeType.Value <> "I" Then Continue For
                    collMessages.Add(New SwMessage("Checking input '" & objBlockBase.ToString & ":" & objAttributeInput.AttributeName.Value & "'"), 1)
                    Dim strDestPageRootName As String = String.Empty
                    Dim strDestAttributeName As String = String.Empty
                    Dim strDestAttributeNameBase As String = String.Empty
                    Dim intDestAttributeNameIndex As Integer
                    Dim boolIsRightSide As Boolean
                    If objAttributeInput.ValueIsPointer(strDestAttributeNameBase, intDestAttributeNameIndex, strDestPageRootName, strDestAttributeName, boolIsRightSide) Then
                        '   #####################################################################
                        '   ##########   This Attribute is a Pointer to another Block
                        '   #####################################################################
                        Dim blockPointedTo As VeltaLiaAsdBlockNode = objAttributeInput.ValueAsPointedToBlock(Me)
                        If blockPointedTo Is Nothing Then
                            ' For the Mz formats a pointer to a missing block is a fatal error,
                            ' whereas GCM only warns.
                            collMessages.Add(New SwMessage("BAD POINTER: Couldn't find block for pointer reference '" & objAttributeInput.AttributeValue.Value & "' in block '" & objBlockBase.ToString & ":" & objAttributeInput.AttributeName.Value, SwMessageType.fatalError), 2)
                            '   ==========================================================================================
                        Else
                            '   ==========================================================================================
                            collMessages.Add(New SwMessage("Linking to '" & objAttributeInput.AttributeValue.Value & "'"), 2)
                            Dim objLink As New PmToBeMoved.PmGraphLink
                            objLink.SourceBlock = objBlockBase
                            objLink.SourceAttribute = objAttributeInput
                            objLink.DestBlock = blockPointedTo
                            objLink.DestAttributeName = strDestAttributeName
                            objLink.DestAttribute = blockPointedTo.Attributes(strDestAttributeName)
                            objLink.Distance = objBlockBase.GraphPageRootDistance + 1
                            objBlockBase.GraphLinks.Add(objLink)
                            blockPointedTo.GraphLinksRev.Add(objLink)
                            '   ==========================================================================================
                            '   Put the input source (blockPointedTo) on the Queue & Linked List
                            '   ==========================================================================================
                            If Not blockPointedTo.GraphIsGraphed Then
                                blockPointedTo.GraphIsGraphed = True
                                blockPointedTo.GraphPageRootBlock = objBlockBase.GraphPageRootBlock
                                blockPointedTo.GraphPageRootDistance = objLink.Distance
                                collBlocksUngraphed.Remove(blockPointedTo)
                                intBlocksGraphed += 1
                                queueBlocks.Enqueue(blockPointedTo)
                                collMessages.Add(New SwMessage("Initial Distance to '" & objAttributeInput.AttributeValue.Value & "' is " & objLink.Distance), 3)
                            Else
                                '   It already has been put on the Queue
                            End If
                        End If
                    Else
                        '   The Pointer Address is not a Pointer, and probably should be, but...
                    End If
                Next
            Loop

            '   ==========================================================================================
            If collBlocksUngraphed.Count > 0 Then
                '   ==========================================================================================
                '   See if the attribute should be linked with the next block,
                '   Primarily intended for linking AO/AI's with RLB's
                '   ==========================================================================================
                For Each block As VeltaLiaAsdBlockNode In collBlocksUngraphed
                    If block.GraphIsGraphed Then Stop
                    For Each objAttributeInput As VeltaLiaAsdBlockAttributeNode In block.Attributes
                        If objAttributeInput.AttributeType.Value <> "I" Then Continue For
                        Dim strDestPageRootName As String = String.Empty
                        Dim strDestAttributeName As String = String.Empty
                        Dim strDestAttributeNameBase As String = String.Empty
                        Dim intDestAttributeNameIndex As Integer
                        Dim boolIsRightSide As Boolean
                        If objAttributeInput.ValueIsPointer(strDestAttributeNameBase, intDestAttributeNameIndex, strDestPageRootName, strDestAttributeName, boolIsRightSide) Then
                            Dim blockPointedTo As VeltaLiaAsdBlockNode = objAttributeInput.ValueAsPointedToBlock(Me)
                            If blockPointedTo Is Nothing Then
                                collMessages.Add(New SwMessage("BAD POINTER: Couldn't find block for pointer reference '" & objAttributeInput.AttributeValue.Value & "' in block '" & block.ToString & ":" & objAttributeInput.AttributeName.Value, SwMessageType.fatalError), 1)
                            Else
                                If Not blockPointedTo.GraphIsGraphed Then Continue For
                                collMessages.Add(New SwMessage("Right-side linking attribute '" & block.ToString & ":" & objAttributeInput.AttributeName.Value & "' to '" & blockPointedTo.ToString & "'"), 1)
                                Dim objLink As New PmToBeMoved.PmGraphLink
                                objLink.SourceBlock = block
                                objLink.SourceAttribute = objAttributeInput
                                objLink.DestBlock = blockPointedTo
                                objLink.DestAttributeName = strDestAttributeName
                                objLink.DestAttribute = blockPointedTo.Attributes(strDestAttributeName)
                                objLink.Distance = blockPointedTo.GraphPageRootDistance - 1
                                block.GraphLinks.Add(objLink)
                                blockPointedTo.GraphLinksRev.Add(objLink)
                                '   ======================================================================
                                block.GraphIsGraphed = True
                                block.GraphPageRootBlock = blockPointedTo.GraphPageRootBlock
                                block.GraphPageRootDistance = objLink.Distance
                                collBlocksUngraphed.Remove(block)
                                intBlocksGraphed += 1
                                queueBlocks.Enqueue(block)
                                ' Same as the GCM version: Continue Do leaves the For Each over
                                ' collBlocksUngraphed before the next step would fail on the list
                                ' changed by Remove. The single enqueued block is then traversed
                                ' before the next scan.
                                Continue Do    '   We ARE enqueuing the single Block object in collBlocksUngraphed, so we
                                '               must exit the For...Each... so we don't RUN off the end of the For...Each...
                            End If
                        End If
                    Next
                Next
            End If
        Loop


        '=============================================================================================================
        '   Display the Node Graph Results, but TOTALLY IGNORING:
        '=============================================================================================================
        For Each objBlock As VeltaLiaAsdBlockNode In Me
            If objBlock.GraphIsGraphed Then collMessages.Add(New SwMessage("Graphed " & objBlock.ToString & " , PageRoot=" & objBlock.GraphPageRootBlock.ToString & " ," & objBlock.GraphPageRootDistance.ToString))
        Next
        For Each objBlock As VeltaLiaAsdBlockNode In collBlocksUngraphed
            collMessages.Add(New SwMessage("Not Graphed " & objBlock.ToString))
        Next
        strReturnMessage = mgr.UpdatePageRootFieldsInBlocksTable(Me)
        If strReturnMessage <> String.Empty Then collMessages.AddMessage(strReturnMessage, SwMessageType.fatalError)
        collMessages.Add(New SwMessage("Graphed " & intBlocksGraphed.ToString & " / " & Me.Count & " blocks"))

        Me.BlockGraphCreated = True

        Return collMessages
    End Function


    Private Class BlockTypeAndNameComparer
        Implements IComparer(Of VeltaLiaAsdBlockNode)
        Public Function Compare(ByVal x As VeltaLiaAsdBlockNode, ByVal y As VeltaLiaAsdBlockNode) As Integer Implements System.Collections.Generic.IComparer(Of VeltaLiaAsdBlockNode).Compare
            ' String.Compare here is culture-sensitive. List.Sort is not stable, so blocks with
            ' equal BlockTypeAndName may swap places.
            Return String.Compare(x.BlockTypeAndName, y.BlockTypeAndName)
        End Function
    End Class
    Public Sub SortByBlockTypeAndName()
        Dim c As New BlockTypeAndNameComparer
        Sort(c)
    End Sub
    Private Class RLCMComparer
        Implements IComparer(Of VeltaLiaAsdBlockNode)
        Public Function Compare(ByVal x As VeltaLiaAsdBlockNode, ByVal y As VeltaLiaAsdBlockNode) As Integer Implements System.Collections.Generic.IComparer(Of VeltaLiaAsdBlockNode).Compare
            '   First compare LCM
            Dim intX As Integer = x.GetAttributeValueInteger("LCM", -1)
            Dim intY As Integer = y.GetAttributeValueInteger("LCM", -1)
            If intX <> intY Then
                Return SwInteger.CompareGood(intX, intY)
            Else
                '   Then DATYP
                Dim strX As String = x.GetAttributeValue("DATYP")
                Dim strY As String = y.GetAttributeValue("DATYP")
                If strX <> strY Then
                    Return String.Compare(strX, strY)
                Else
                    '   Then AVNUM for AI,AO & DVNUM for DI,DO
                    '  These are important for 'linearised' AI's, i.e.,
                    '   for 51-1302 Linear field input module is 'orderd' 
                    '   by AVNUM's in the .I file.  DVNUM's don't need to
                    '   be included in the Sort (though we tend to use them
                    '   to create unique Object names) as this is just to 
                    '   get a consistent Block Order for all files.
                    If strX.StartsWith("A") Then
                        Return SwInteger.CompareGood(x.GetAttributeValueInteger("AVNUM", -1), y.GetAttributeValueInteger("AVNUM", -1))
                    Else
                        Return SwInteger.CompareGood(x.GetAttributeValueInteger("DVNUM", -1), y.GetAttributeValueInteger("DVNUM", -1))
                    End If
                End If
            End If
        End Function
    End Class
    Public Sub SortByRLCM()
        Dim c As New RLCMComparer
        Sort(c)
    End Sub

    Public Sub GenerateCleanAndUniqueBlockTypesAndNames()
        Dim hshBlocks As New Hashtable
        For Each block As VeltaLiaAsdBlockNode In Me
            ' Uniqueness is checked after cleaning, so names that differ only in characters
            ' CleanNodeName changes count as duplicates.
            Dim strBlockTypeAndNameCleanAndUnique As String = Niagara.VeltaLiaNiagaraXmlFile.Node.CleanNodeName(block.BlockTypeAndName)
            If Not hshBlocks.Contains(strBlockTypeAndNameCleanAndUnique) Then
                block.PmGenBlockTypeAndNameCleanAndUnique = strBlockTypeAndNameCleanAndUnique
                hshBlocks.Add(strBlockTypeAndNameCleanAndUnique, 1)
            Else
                '   A Duplicate block name.  So increment the count by one, set the CleanAndUnique Name
                '       to be like 'BLOCK_TYPE_AND_NAME_001 (this is what the Niagara Station guy has to do)
                Dim intCount As Integer = hshBlocks.Item(strBlockTypeAndNameCleanAndUnique)
                intCount += 1
                hshBlocks.Item(strBlockTypeAndNameCleanAndUnique) = intCount
                block.PmGenBlockTypeAndNameCleanAndUnique = strBlockTypeAndNameCleanAndUnique & "_" & intCount.ToString
                ' PmGenBlockNameCleanAndUnique is set here only for repeats; the first occurrence
                ' is not assigned one by this method.
                block.PmGenBlockNameCleanAndUnique = Niagara.VeltaLiaNiagaraXmlFile.Node.CleanNodeName(block.BlockName.Value) & "_" & intCount.ToString
            End If
        Next
    End Sub
End Class
End Namespace
