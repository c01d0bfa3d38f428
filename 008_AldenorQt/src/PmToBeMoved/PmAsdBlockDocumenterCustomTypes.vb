' Holds the data types for a block documenter. VEO groups and their attributes are first filled
' from LABEL rows of a block attribute query, keyed by text tags. They are then filled from the
' VEO tables, optionally checking the titles and descriptions against what the preload found.
' Parameter and page-property objects carry a run's settings and per-page Visio identifiers.
' Layout entries wrap a block or external-pointer shape and cache its pin position and height, so
' code can move them virtually and only later write the positions back; the two comparers order
' these entries for right and left layout passes.
Namespace PmToBeMoved
Public Class VeoInfo
  Public WasReadComplete As Boolean
  Public VeoGroupCount As Integer
  Public VeoGroups(10) As VeoGroupInfo
  ''' <summary>
  ''' Creates groups at indices 0 to VeoGroupCount, so a count of 3 creates four groups (0 through
  ''' 3), and slots above the count stay Nothing.
  ''' </summary>
  Sub New(intVeoGroupCount As Integer)
    ' The array's upper bound is 10, so the count is capped there: 15 becomes 10 and creates
    ' groups 0 through 10. A negative count creates no groups.
    VeoGroupCount = Math.Min(intVeoGroupCount, 10)
    For intVeoGroupNumber As Integer = 0 To VeoGroupCount
      VeoGroups(intVeoGroupNumber) = New VeoGroupInfo(intVeoGroupNumber)
    Next
  End Sub
  ''' <summary>
  ''' Reads every LABEL block attribute from the given Access file into a lookup table, then lets
  ''' each group pick its own tags from it. An empty return string means success; otherwise it
  ''' carries the first error hit.
  ''' </summary>
  Public Function PreLoadFromBlockAttributeTable(strDatabaseFileName As String) As String
    Dim strErrorMessages As String = String.Empty

    ' read vader block attribute table
    Dim conn As New Data.SwDbConnection(SwDbNetProvider.AccessOleDb, "")
    conn.FileName = strDatabaseFileName
    Dim strSql As String = "SELECT BlockTNA, AttributeValue FROM qryBlockAttributes WHERE BlockType = 'LABEL'"
    Dim tblBlockAttributes As DataTable = conn.ExecuteDataTable(strSql, "BlockAttributes", strErrorMessages)
    If strErrorMessages <> String.Empty Then Return strErrorMessages

    ' find veo labels
    Dim ltBlockAttributes As New Data.SwLookupTable(tblBlockAttributes)
    strErrorMessages = PreLoadFromBlockAttributeTable(ltBlockAttributes)
    If strErrorMessages <> String.Empty Then Return strErrorMessages

    Return strErrorMessages
  End Function
  ''' <summary>
  ''' Preloads groups 0 through VeoGroupCount in order and stops at the first group that reports an
  ''' error, leaving later groups untouched.
  ''' </summary>
  Public Function PreLoadFromBlockAttributeTable(ltBlockAttributes As Data.SwLookupTable) As String
    Dim strErrorMessages As String = String.Empty

    For intVeoGroupNumber As Integer = 0 To VeoGroupCount
      strErrorMessages = VeoGroups(intVeoGroupNumber).PreLoadFromBlockAttributeTable(ltBlockAttributes)
      If strErrorMessages <> String.Empty Then Exit For
    Next
    If strErrorMessages <> String.Empty Then Return strErrorMessages

    Return strErrorMessages
  End Function
  ''' <summary>
  ''' Builds a fresh connection for the file and runs the shared loader, which closes it again at
  ''' the end.
  ''' </summary>
  Public Function LoadFromDatabaseVeoTables(strDatabaseFileName As String, _
                                            boolValidateAgainstCurrentValues As Boolean) As String
    ' create connection
    Dim Conn As New Data.SwDbConnection(SwDbNetProvider.AccessOleDb, "")
    Conn.FileName = strDatabaseFileName

    Return LoadFromDatabaseVeoTables(Conn, boolValidateAgainstCurrentValues)
  End Function
  ''' <summary>
  ''' Reuses the manager's connection; note that the shared loader closes whatever connection it is
  ''' given before returning.
  ''' </summary>
  Public Function LoadFromDatabaseVeoTables(mgr As Node.Devices.Asd.AsdBlocks.VeltaLiaAsdBlockManager, _
                                            boolValidateAgainstCurrentValues As Boolean) As String
    Return LoadFromDatabaseVeoTables(mgr.DatabaseConnection, boolValidateAgainstCurrentValues)
  End Function
  ''' <summary>
  ''' Reads each row of VeoGroups into the group slot whose index equals the row's VeoGroupNumber,
  ''' then reads that group's attribute rows. When validation is requested, a mismatch against
  ''' preloaded text stops the whole load with a message. Groups processed before the mismatch keep
  ''' their new values.
  ''' </summary>
  Private Function LoadFromDatabaseVeoTables(Conn As Data.SwDbConnection, _
                                             boolValidateAgainstCurrentValues As Boolean) As String
    ' create command recordset
    Dim strErrorMessages As String = String.Empty
    ' Open yields Nothing together with an error message on failure; the jump still reaches the
    ' close and returns that message.
    Dim Cmd As Data.SwDbCommand = Conn.Open(strErrorMessages)
    If Cmd Is Nothing Then GoTo Try_exit

    '--------------
    '-- read VEOs
    '--------------
    ' read veo groups
    Dim strSQL As String
    strSQL = "SELECT * FROM VeoGroups ORDER BY VeoGroupNumber"
    Dim tblVeoGroups As DataTable = Cmd.ExecuteDataTable(strSQL, "VeoGroups", strErrorMessages)
    If strErrorMessages <> String.Empty Then GoTo Try_exit

    ' loop all groups
    For Each drVg As DataRow In tblVeoGroups.Rows
      ' get veo group number
      Dim intVeoGroupNumber As Integer = Data.SwDataRow.GetIntegerValue(drVg, "VeoGroupNumber", 0, 0)
      Dim GroupInfo As VeoGroupInfo = VeoGroups(intVeoGroupNumber)

      ' get group title: validate or fill new value
      Dim strVeoGroupTitle As String = Data.SwDataRow.GetStringValue(drVg, "Title", "", "")
      ' The title is checked only when the current title is non-empty, so a group whose preload
      ' found no TITLE tag accepts any table value.
      If boolValidateAgainstCurrentValues AndAlso _
        GroupInfo.Title <> String.Empty AndAlso _
        GroupInfo.Title <> strVeoGroupTitle Then
        strErrorMessages = "The Title of VEO Group #" & intVeoGroupNumber.ToString & _
                           " in the Block Table does not match the one in the VEO Table"
        GoTo Try_exit
      End If
      GroupInfo.Title = strVeoGroupTitle

      ' get group levels: fill new value
      GroupInfo.ViewLevel = Data.SwDataRow.GetIntegerValue(drVg, "ViewLevel", 0, 0)
      GroupInfo.ChangeLevel = Data.SwDataRow.GetIntegerValue(drVg, "ChangeLevel", 0, 0)

      ' read veo group attributes
      strSQL = "SELECT * FROM VeoGroupAttributes WHERE VeoGroupNumber = " & intVeoGroupNumber.ToString & _
               " ORDER BY VeoAttributeNumber"
      Dim tblVeoGroupAttributes As DataTable = Cmd.ExecuteDataTable(strSQL, "VeoAttributes", strErrorMessages)
      If strErrorMessages <> String.Empty Then GoTo Try_exit

      ' read attributes
      If tblVeoGroupAttributes.Rows.Count = 20 Then
        ' loop all attributes
        For Each drVga As DataRow In tblVeoGroupAttributes.Rows
          ' get attribute number
          Dim intAttributeNumber As Integer = Data.SwDataRow.GetIntegerValue(drVga, "VeoAttributeNumber", 0, 0)
          ' The attribute number in the row selects the slot directly; slots 0 to 20 exist.
          Dim AttributeInfo As VeoGroupAttributeInfo = GroupInfo.Attributes(intAttributeNumber)

          ' get attribute description: validate or fill new value
          Dim strVeoGroupAttributeDescription As String = Data.SwDataRow.GetStringValue(drVga, "Description", "", "")
          ' Unlike the title check, this one also runs when the current description is empty. VB's
          ' string = treats Nothing and "" as equal, so an attribute with no preloaded description
          ' passes only if the table's description is also empty.
          If boolValidateAgainstCurrentValues AndAlso _
            Not AttributeInfo.Description = strVeoGroupAttributeDescription Then
            strErrorMessages = "The Description of VEO Group/Attribute #" & intVeoGroupNumber.ToString & "/" & _
                               intAttributeNumber.ToString & _
                               " in the Block Table does not match the one in the VEO Table"
            GoTo Try_exit
          End If
          AttributeInfo.Description = strVeoGroupAttributeDescription

          ' get attribute value
          AttributeInfo.AttributeValue = Data.SwDataRow.GetStringValue(drVga, "AttributeValue", "", "")
        Next
      End If
      ' Set for every group row reached, including groups whose attribute rows were skipped for
      ' not numbering 20.
      GroupInfo.WasReadComplete = True
    Next
' All error paths converge here so the connection is closed exactly once before the message is
' returned.
Try_exit:
    If Conn IsNot Nothing Then Conn.Close()
    Return strErrorMessages
  End Function
End Class
''' <summary>
''' One VEO group: title, view and change levels, plus 21 attribute slots, each holding a
''' back-reference to this group.
''' </summary>
Public Class VeoGroupInfo
  Public WasReadComplete As Boolean
  Public VeoGroupNumber As Integer
  Public Title As String
  Public Attributes(20) As VeoGroupAttributeInfo
  Public ViewLevel As Integer
  Public ChangeLevel As Integer
  Sub New(intVeoGroupNumber As Integer)
    MyBase.New
    VeoGroupNumber = intVeoGroupNumber

    ' loop all attributes
    For AttributeInfoNumber As Integer = 0 To 20
      Attributes(AttributeInfoNumber) = New VeoGroupAttributeInfo(Me, AttributeInfoNumber)
    Next
  End Sub
  ''' <summary>
  ''' Only slots 1 to 20 count; slot 0 is created and preloaded but never makes a group defined.
  ''' </summary>
  Public Function IsDefined() As Boolean
    For intAttributeNumber As Integer = 1 To 20
      If Attributes(intAttributeNumber).IsDefined Then Return True
    Next
    Return False
  End Function
  ''' <summary>
  ''' Same 1 to 20 range as IsDefined, returned in attribute-number order.
  ''' </summary>
  Public Function DefinedAttributes() As List(Of VeoGroupAttributeInfo)
    Dim l As New List(Of VeoGroupAttributeInfo)
    For intAttributeNumber As Integer = 1 To 20
      If Attributes(intAttributeNumber).IsDefined Then l.Add(Attributes(intAttributeNumber))
    Next
    Return l
  End Function
  ''' <summary>
  ''' Looks up three group-level tags and then each attribute's tag. A tag with no row leaves the
  ''' current value unchanged; any lookup error is returned immediately.
  ''' </summary>
  Public Function PreLoadFromBlockAttributeTable(ltBlockAttributes As Data.SwLookupTable) As String
    Dim strErrorMessages As String = String.Empty
    Dim strTextMessage As String
    Dim drBlockAttribute As DataRow

    ' find veo group view level
    strTextMessage = "LABEL:VEO" & Aldenor.Types.SwString.StrFormatVB6(VeoGroupNumber, "00") & ":VWLVL"
    drBlockAttribute = ltBlockAttributes.FindRow("BlockTNA", strTextMessage, strErrorMessages)
    If strErrorMessages <> String.Empty Then Return strErrorMessages
    If drBlockAttribute IsNot Nothing Then Me.ViewLevel = Aldenor.Types.SwInteger.Parse(Data.SwDataRow.GetStringValue(drBlockAttribute, "AttributeValue", "", ""), 0, "")

    ' find veo group change level
    strTextMessage = "LABEL:VEO" & Aldenor.Types.SwString.StrFormatVB6(VeoGroupNumber, "00") & ":CHLVL"
    drBlockAttribute = ltBlockAttributes.FindRow("BlockTNA", strTextMessage, strErrorMessages)
    If strErrorMessages <> String.Empty Then Return strErrorMessages
    If drBlockAttribute IsNot Nothing Then Me.ChangeLevel = Aldenor.Types.SwInteger.Parse(Data.SwDataRow.GetStringValue(drBlockAttribute, "AttributeValue", "", ""), 0, "")

    ' find veo group title
    strTextMessage = "LABEL:VEO" & Aldenor.Types.SwString.StrFormatVB6(VeoGroupNumber, "00") & ":TITLE"
    drBlockAttribute = ltBlockAttributes.FindRow("BlockTNA", strTextMessage, strErrorMessages)
    If strErrorMessages <> String.Empty Then Return strErrorMessages
    If drBlockAttribute IsNot Nothing Then Me.Title = Data.SwDataRow.GetStringValue(drBlockAttribute, "AttributeValue", "", "")

    ' preload attributes description
    For intAttributeNumber As Integer = 0 To 20
      strErrorMessages = Attributes(intAttributeNumber).PreLoadFromBlockAttributeTable(ltBlockAttributes)
      If strErrorMessages <> String.Empty Then Exit For
    Next
    If strErrorMessages <> String.Empty Then Return strErrorMessages

    Return strErrorMessages
  End Function
End Class
Public Class VeoGroupAttributeInfo
  ''' <summary>
  ''' Owning group; its number forms part of this attribute's lookup key.
  ''' </summary>
  Public VeoBlock As VeoGroupInfo
  Public AttributeNumber As Integer
  Sub New(veoBlock As VeoGroupInfo, intAttributeNumber As Integer)
    MyBase.New

    Me.VeoBlock = veoBlock
    Me.AttributeNumber = intAttributeNumber
  End Sub
  Public Function IsDefined() As Boolean
    ' An attribute counts as undefined only when its description is empty and its value is empty
    ' or "NOT DEFINED". Example: description "" with value "NOT DEFINED" gives False, while
    ' description "Pump" gives True whatever the value. Unset (Nothing) fields compare equal to
    ' String.Empty here.
    Return Not (Description = String.Empty AndAlso (AttributeValue = String.Empty OrElse AttributeValue = "NOT DEFINED"))
  End Function

  Public WasReadComplete As Boolean
  Public Description As String
  Public AttributeValue As String
  Public Function PreLoadFromBlockAttributeTable(ltBlockAttributes As Data.SwLookupTable) As String
    Dim strErrorMessages As String = String.Empty
    Dim strTextMessage As String
    Dim drBlockAttribute As DataRow

    ' find veo attribute description
    strTextMessage = "LABEL:VEO" & Aldenor.Types.SwString.StrFormatVB6(VeoBlock.VeoGroupNumber, "00") & ":ATT" & AttributeNumber.ToString
    drBlockAttribute = ltBlockAttributes.FindRow("BlockTNA", strTextMessage, strErrorMessages)
    If strErrorMessages <> String.Empty Then Return strErrorMessages
    ' Only the description comes from the preload; AttributeValue is filled by the VEO table load.
    If drBlockAttribute IsNot Nothing Then Description = Data.SwDataRow.GetStringValue(drBlockAttribute, "AttributeValue", "", "")

    Return strErrorMessages
  End Function
End Class
Public Class PmAsdBlockDocumenterVisioPageProperties
  Sub New()
  End Sub
  Sub New(intPageNumber As Integer, intVisioPageID As Integer, intTBShapeID As Integer, intSubPageCount As Integer)
    Me.PageNumber = intPageNumber
    Me.VisioPageID = intVisioPageID
    Me.TBShapeID = intTBShapeID
    Me.SubPageCount = intSubPageCount
  End Sub
  Public PageNumber As Integer
  Public VisioPageID As Integer
  Public TBShapeID As Integer
  Public SubPageCount As Integer
End Class
Public Class PmAsdBlockDocumenterVisioPagePropertiesList
  Inherits List(Of PmAsdBlockDocumenterVisioPageProperties)
  ''' <summary>
  ''' Reads the string as consecutive groups of four comma-separated numbers: page number, Visio
  ''' page ID, TB shape ID, sub-page count. Integer division drops any incomplete trailing group, so
  ''' "1,5,12,0,2,6,14,1,3,9" adds two entries and ignores the last two tokens.
  ''' </summary>
  Overloads Sub Add(strPagePropertiesList As String)
    Dim arrPropertiesList As String() = strPagePropertiesList.Split(","c)
    For intToken As Integer = 0 To arrPropertiesList.Length \ 4 - 1
      Add(New PmAsdBlockDocumenterVisioPageProperties(Aldenor.Types.SwInteger.Parse(arrPropertiesList(intToken * 4), 0, ""), _
                                                      Aldenor.Types.SwInteger.Parse(arrPropertiesList(intToken * 4 + 1), 0, ""), _
                                                      Aldenor.Types.SwInteger.Parse(arrPropertiesList(intToken * 4 + 2), 0, ""), _
                                                      Aldenor.Types.SwInteger.Parse(arrPropertiesList(intToken * 4 + 3), 0, "")))
    Next
  End Sub
End Class
Public Class PmAsdBlockDocumenterParameters
  Sub New()
    MyBase.New()

    ' The template is looked up in the Resources folder beside the application executable.
    VisioTemplateFileName = Aldenor.IO.SwFile.ApplicationPath(Aldenor.IO.SwFile.ApplicationPathType.ExcludingDelimiterEnd) & "\Resources\BlankGcmDocument.vsd"
  End Sub
  Public OriginalFileName As String
  Public DatabaseFileName As String
  Public VisioTemplateFileName As String
  Public OutputVisioFileName As String
  Public FileType As PmConstants.CustomerOrderFileType
  Public ReadOnly Property BlockFormat As Node.Devices.Asd.AsdBlocks.VeltaLiaAsdBlockFormat
    Get
      ' Recomputed from FileType on every read, so changing FileType changes the block format too.
      Return PmConstants.CustomerOrderFileTypeToPmBlockFormat(FileType)
    End Get
  End Property
  Public SystemName As String
  Public CustomerOrderNumber As Integer
  Public CustomerOrderFileNumber As Integer
  Public CustomerOrderSubFileNumber As Integer
  Public TitleBlockJobNumber As String
  Public TitleBlockFileName As String
  Public TitleBlockSystemName As String
  Public TaskDataRow As DataRow
  Public DelayTaskSeconds As Integer
  Public WarningLevel As Integer = 1
  Public PbFiles As ProgressBar
  Public PbPages As ProgressBar
  Public PbBlocks As ProgressBar
  Public StatusTextbox As TextBox
  Public PagesPerFile As Integer = 10
  Public VerticalSpacing As Double = 0.2                         ' Type Double, in inches
  Public MaxBlocksPerPage As Integer = 25
  Public MaximumColumns As Integer = 6
  Public ShowBlockNotes As Boolean = True
  Public MinimizeParameters As Boolean = True
  Public ShowConnectors As Boolean = True
  Public AddVeoGroupsPage As Boolean
  Public AddIndexPage As Boolean = True
  Public ShowRulersOnTitleBlock As Boolean = True
  Public PageStart As Integer
  Public PageEnd As Integer
  Public DontCloseVisioAfterSave As Boolean
  Public RouterColorStreetsAndAvenues As Boolean
  Public RouterUsePmRouter As Boolean = True
  Public BlockCount As Integer
  Public FileFormatError As String
  Public SystemError As String
  Public Messages As Aldenor.Types.SwMessageCollection
  Public AckCallback As PmDelegates.DroneProcessAckCallback
  Public VisioPageCount As Integer
  Public VisioPageProperties As New PmAsdBlockDocumenterVisioPagePropertiesList
End Class
Public Class PmAsdBlockLayoutEntry
  ''' <summary>
  ''' Links both ways: the block's LayoutEntry points back at this entry.
  ''' </summary>
  Public Sub New(block As Node.Devices.Asd.AsdBlocks.VeltaLiaAsdBlockNode, intRowNumber As Integer)
    EntryType = PmAsdBlockLayoutEntryType.PmBlock
    Me.Block = block
    Me.RowNumber = intRowNumber
    block.LayoutEntry = Me                                   ' set backward linkage
  End Sub
  ''' <summary>
  ''' External pointer entries have no Block, so every member that touches Block first checks
  ''' EntryType.
  ''' </summary>
  Public Sub New(shpExternalPointerListShape As Microsoft.Office.Interop.Visio.Shape, intRowNumber As Integer)
    EntryType = PmAsdBlockLayoutEntryType.ExternalPointerBlock
    Me.ExternalPointerListShape = shpExternalPointerListShape
    Me.RowNumber = intRowNumber
  End Sub
  Public Overrides Function ToString() As String
    If EntryType = PmAsdBlockLayoutEntryType.ExternalPointerBlock Then
      ' An external pointer entry with no attribute assigned yet prints as empty.
      If ExternalPointerListAttribute Is Nothing Then Return String.Empty
      Return "ExPtrBlk to " & ExternalPointerListAttribute.ParentBlock.ToString & ":" & ExternalPointerListAttribute.AttributeName.Value
    Else
      Return Block.ToString
    End If
  End Function

  Public EntryType As PmAsdBlockLayoutEntryType
  Public Column As PmAsdBlockLayoutColumn
  Public RowNumber As Integer = 0
  Public Block As Node.Devices.Asd.AsdBlocks.VeltaLiaAsdBlockNode
  Public ExternalPointerListShape As Microsoft.Office.Interop.Visio.Shape
  ''' <summary>
  ''' Dispatches to the shape the entry type owns.
  ''' </summary>
  Public Property Shape As Microsoft.Office.Interop.Visio.Shape
    Get
      If EntryType = PmAsdBlockLayoutEntryType.ExternalPointerBlock Then
        Return ExternalPointerListShape
      Else
        Return Block.VisShape
      End If
    End Get
    Set(value As Microsoft.Office.Interop.Visio.Shape)
      If EntryType = PmAsdBlockLayoutEntryType.ExternalPointerBlock Then
        ExternalPointerListShape = value
      Else
        Block.VisShape = value
      End If
      ' Cached geometry belonged to the old shape, so it is reset to NaN, which means not yet
      ' read, and is refetched from the new shape on the next access.
      mvarShapeHeight = Double.NaN
      mvarVirtualPinX = Double.NaN
      mvarVirtualPinY = Double.NaN
    End Set
  End Property

  Public ExternalPointerListAttribute As Node.Devices.Asd.AsdBlocks.VeltaLiaAsdBlockAttributeNode
  Public RouterYTop As Double
  Public RouterYBottom As Double
  ''' <summary>
  ''' NaN marks a value that has not been read or set; these are the virtual values that
  ''' MoveToVirtualPosition writes back.
  ''' </summary>
  Private mvarShapeHeight As Double = Double.NaN
  Private mvarVirtualPinX As Double = Double.NaN
  Private mvarVirtualPinY As Double = Double.NaN
  Public Property VirtualPinX As Double
    Get
      If Double.IsNaN(mvarVirtualPinX) Then
        ' Reads the shape's PinX cell once and caches it. Without a shape it returns 0 but leaves
        ' the cache empty, so a shape assigned later is still read.
        If Shape IsNot Nothing Then
          mvarVirtualPinX = Office.SwVisioShape.GetCellDoubleValue(Shape, "PinX")
        Else
          Return 0
        End If
      End If
      Return mvarVirtualPinX
    End Get
    Set(value As Double)
      mvarVirtualPinX = value
    End Set
  End Property
  Public Property VirtualPinY As Double
    Get
      If Double.IsNaN(mvarVirtualPinY) Then
        ' Same lazy read and cache as VirtualPinX, using the PinY cell.
        If Shape IsNot Nothing Then
          mvarVirtualPinY = Office.SwVisioShape.GetCellDoubleValue(Shape, "PinY")
        Else
          Return 0
        End If
      End If
      Return mvarVirtualPinY
    End Get
    Set(value As Double)
      mvarVirtualPinY = value
    End Set
  End Property
  ''' <summary>
  ''' Sets the virtual position without touching the shape; the Visio cell only changes in
  ''' MoveToVirtualPosition.
  ''' </summary>
  Public Sub SetPinX(dblPinX As Double)
    mvarVirtualPinX = dblPinX
  End Sub
  Public Sub SetPinY(dblPinY As Double)
    mvarVirtualPinY = dblPinY
  End Sub
  ''' <summary>
  ''' Writes back only coordinates that were read or set, so an axis never accessed keeps its
  ''' current Visio value.
  ''' </summary>
  Public Sub MoveToVirtualPosition()
    Dim shp As Microsoft.Office.Interop.Visio.Shape = Shape
    If shp Is Nothing Then Return

    If Not Double.IsNaN(mvarVirtualPinX) Then Office.SwVisioShape.SetCellDoubleValue(shp, "PinX", mvarVirtualPinX)
    If Not Double.IsNaN(mvarVirtualPinY) Then Office.SwVisioShape.SetCellDoubleValue(shp, "PinY", mvarVirtualPinY)
  End Sub
  ''' <summary>
  ''' Moves relative to the current virtual position, loading it from the shape first if needed:
  ''' PinX 2.5 with delta 0.75 gives 3.25 virtually, and the shape stays put until written back.
  ''' </summary>
  Public Sub AdjustPinX(dblDeltaPinX As Double)
    VirtualPinX = VirtualPinX + dblDeltaPinX
  End Sub
  Public Sub AdjustPinY(dblDeltaPinY As Double)
    VirtualPinY = VirtualPinY + dblDeltaPinY
  End Sub

  ''' <summary>
  ''' Read once from the shape's Prop.ShapeHeight custom property. Unlike the pins, a missing shape
  ''' caches 0, so the value stays 0 until the Shape setter resets it.
  ''' </summary>
  Public Function ShapeHeight() As Double
    If Double.IsNaN(mvarShapeHeight) Then
      Dim shp As Microsoft.Office.Interop.Visio.Shape = Shape
      If shp Is Nothing Then
        mvarShapeHeight = 0
      Else
        mvarShapeHeight = Office.SwVisioShape.GetCellDoubleValue(shp, "Prop.ShapeHeight")
      End If
    End If
    Return mvarShapeHeight
  End Function
  ''' <summary>
  ''' The pin Y is taken as the shape's top edge, so heights are measured downward from it.
  ''' </summary>
  Public Function ShapeTop() As Double
    Return VirtualPinY
  End Function
  ''' <summary>
  ''' Example: pin Y 8.0 and height 1.5 give a bottom of 6.5.
  ''' </summary>
  Public Function ShapeBottom() As Double
    Return ShapeTop() - ShapeHeight()
  End Function
  ''' <summary>
  ''' Snapshots the current virtual extent, so later pin changes do not alter what the router uses.
  ''' </summary>
  Public Sub StoreRouterYPos()
    RouterYTop = ShapeTop()
    RouterYBottom = ShapeBottom()
  End Sub
End Class
Public Class PmAsdBlockLayoutEntryList
  Inherits List(Of PmAsdBlockLayoutEntry)
End Class
Public Class PmAsdBlockLayoutEntryMoveRightComparer
  Implements IComparer(Of PmAsdBlockLayoutEntry)
  ''' <summary>
  ''' Orders entries for a rightward pass: external pointer entries first, then regular blocks, with
  ''' page root blocks always last. Root-versus-root and external-versus-external pairs compare
  ''' equal.
  ''' </summary>
  Public Function Compare(x As PmAsdBlockLayoutEntry, y As PmAsdBlockLayoutEntry) As Integer Implements IComparer(Of PmAsdBlockLayoutEntry).Compare
    ' move all user notes to the right already... so this is the same as for the the ones that do not connect
    ' place all user notes at the very bottom
    If x.EntryType = PmAsdBlockLayoutEntryType.PmBlock AndAlso _
       Object.ReferenceEquals(x.Block.GraphPageRootBlock, x.Block) Then _
      Return If(y.EntryType = PmAsdBlockLayoutEntryType.PmBlock AndAlso Object.ReferenceEquals(y.Block.GraphPageRootBlock, y.Block), 0, 1)
    ' Only reached when x is not a root block, so a root y always sorts after x.
    If y.EntryType = PmAsdBlockLayoutEntryType.PmBlock AndAlso _
       Object.ReferenceEquals(y.Block.GraphPageRootBlock, y.Block) Then Return -1

    ' place all the external pointer lists to the left... other than user notes
    If x.EntryType = PmAsdBlockLayoutEntryType.ExternalPointerBlock AndAlso _
       y.EntryType <> PmAsdBlockLayoutEntryType.ExternalPointerBlock Then Return -1

    ' place all external pointer lists to the very top... other than user notes and left external pointer lists
    If y.EntryType = PmAsdBlockLayoutEntryType.ExternalPointerBlock Then Return If(x.EntryType = PmAsdBlockLayoutEntryType.ExternalPointerBlock, 0, 1)

    ' finally the regular user blocks
    If x.Block.LayoutConnectsToRight <> y.Block.LayoutConnectsToRight Then Return Aldenor.Types.SwInteger.CompareGood(x.Block.LayoutConnectsToRight, y.Block.LayoutConnectsToRight)
    If x.Block.LayoutConnectsToLeft <> y.Block.LayoutConnectsToLeft Then Return Aldenor.Types.SwInteger.CompareGood(x.Block.LayoutConnectsToLeft, y.Block.LayoutConnectsToLeft)

    ' Negated so that, on a full tie, the taller shape sorts first.
    Return -Aldenor.Types.SwDouble.Compare(x.ShapeHeight, y.ShapeHeight)
  End Function
End Class
Public Class PmAsdBlockLayoutEntryMoveLeftComparer
  Implements IComparer(Of PmAsdBlockLayoutEntry)
  ''' <summary>
  ''' Mirror of the right comparer: regular blocks come first, then external pointer entries, with
  ''' root blocks still last. Left-side connections are compared before right-side ones.
  ''' </summary>
  Public Function Compare(x As PmAsdBlockLayoutEntry, y As PmAsdBlockLayoutEntry) As Integer Implements IComparer(Of PmAsdBlockLayoutEntry).Compare
    ' move all user notes to the right already... so this is the same as for the the ones that do not connect
    ' place all user notes at the very bottom
    If x.EntryType = PmAsdBlockLayoutEntryType.PmBlock AndAlso _
       Object.ReferenceEquals(x.Block.GraphPageRootBlock, x.Block) Then _
      Return If(y.EntryType = PmAsdBlockLayoutEntryType.PmBlock AndAlso Object.ReferenceEquals(y.Block.GraphPageRootBlock, y.Block), 0, 1)
    If y.EntryType = PmAsdBlockLayoutEntryType.PmBlock AndAlso _
       Object.ReferenceEquals(y.Block.GraphPageRootBlock, y.Block) Then Return -1

    ' place all external pointer lists to the very top... other than user notes and left external pointer lists
    If x.EntryType = PmAsdBlockLayoutEntryType.ExternalPointerBlock Then Return If(y.EntryType = PmAsdBlockLayoutEntryType.ExternalPointerBlock, 0, 1)
    ' Only reached when x is a regular block, so it goes ahead of an external pointer y.
    If y.EntryType = PmAsdBlockLayoutEntryType.ExternalPointerBlock Then Return -1

    ' finally the regular user blocks
    If x.Block.LayoutConnectsToLeft <> y.Block.LayoutConnectsToLeft Then Return Aldenor.Types.SwInteger.CompareGood(x.Block.LayoutConnectsToLeft, y.Block.LayoutConnectsToLeft)
    If x.Block.LayoutConnectsToRight <> y.Block.LayoutConnectsToRight Then Return Aldenor.Types.SwInteger.CompareGood(x.Block.LayoutConnectsToRight, y.Block.LayoutConnectsToRight)

    Return -Aldenor.Types.SwDouble.Compare(x.ShapeHeight, y.ShapeHeight)
  End Function
End Class
End Namespace
