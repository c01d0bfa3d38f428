' Loads lookup data from an Access database under the application's Resources\Databases folder and
' caches it in shared fields: GCM standard block and attribute tables wrapped in SwLookupTable,
' and microzone and PEM output attribute tables as DataViews. Each shared property getter queries
' the database only while its cached field is Nothing. A failed load writes the shared error
' message and returns Nothing without caching, so the next access queries again. The lookup
' functions go through these getters, then search by a "group:attribute" key or filter a view by
' block type.
Imports Microsoft.VisualBasic
Imports Aldenor.Data

Public Class VeltaLiaAsdBlockLookupTables

#Region " Private Instance Variables "
    ''' <summary>
    ''' Shared, so the instance ErrorMessage property reads and writes this same value for every
    ''' instance. Getters set it only on failure and never clear it, so it holds the most recent
    ''' load failure.
    ''' </summary>
    Private Shared mvarErrorMessage As String = String.Empty
    Private Shared mstrDatabaseFileName As String = String.Empty
#End Region
#Region " Shared Instance Variables "
    Private Shared mvarGcmStandardAttributeTable As SwLookupTable
    Private Shared mvarGcmStandardBlockTable As SwLookupTable
    Private Shared mvarMzOutputAttributeDataView As DataView
    Private Shared mvarPemOutputAttributeDataView As DataView
#End Region

#Region " Shared Constructor "
    Shared Sub New()
        ' Runs once, before any shared member is used, so every getter opens the same database
        ' file.
        mstrDatabaseFileName = Aldenor.IO.SwFile.ApplicationPathWithTrailingSlash() & "Resources\Databases\ASD Block Lookup Tables.mdb"
    End Sub
#End Region

#Region " Public Instance Properties "
    Public Property ErrorMessage() As String
        Get
            Return mvarErrorMessage
        End Get
        Set(ByVal Value As String)
            mvarErrorMessage = Value
        End Set
    End Property
#End Region

#Region " Public Shared Properties "
    Public Shared Property GcmStandardBlockTable() As SwLookupTable
        Get
            ' Lazy load. The table is cached only when GetDataTable returns a table.
            If mvarGcmStandardBlockTable Is Nothing Then
                Dim strError As String = String.Empty
                Dim strSql As String
                Dim db As New SwDbConnection(mstrDatabaseFileName)
                Dim dt As DataTable

                strSql = "SELECT * FROM qryGCM_StandardBlocks"
                dt = db.GetDataTable("StandardBlocks", strSql, strError)
                If dt Is Nothing Then
                    mvarErrorMessage = "Unable to load Standard Block Table: " & strError
                Else
                    mvarGcmStandardBlockTable = New SwLookupTable(dt)
                End If
            End If
            Return mvarGcmStandardBlockTable
        End Get
        Set(ByVal Value As SwLookupTable)
            ' Assigning Nothing here makes the next Get reload from the database.
            mvarGcmStandardBlockTable = Value
        End Set
    End Property
    Public Shared Property GcmStandardAttributeTable() As SwLookupTable
        Get
            If mvarGcmStandardAttributeTable Is Nothing Then
                Dim strError As String = String.Empty
                Dim strSql As String
                Dim db As New SwDbConnection(mstrDatabaseFileName)
                Dim dt As DataTable

                strSql = "SELECT * FROM qryGCM_StandardAttributes"
                dt = db.GetDataTable("StandardAttributes", strSql, strError)
                If dt Is Nothing Then
                    mvarErrorMessage = "Unable to load Standard Attribute Table: " & strError
                Else
                    mvarGcmStandardAttributeTable = New SwLookupTable(dt)
                End If
            End If
            Return mvarGcmStandardAttributeTable
        End Get
        Set(ByVal Value As SwLookupTable)
            mvarGcmStandardAttributeTable = Value
        End Set
    End Property
    ''' <summary>
    ''' Builds the lookup key as block type, colon, attribute name; for example "TypeA" and "Attr1"
    ''' give "TypeA:Attr1". strError is reset first and then receives any message from FindRow. If
    ''' the table failed to load, the result is Nothing, strError stays empty, and the reason is in
    ''' ErrorMessage.
    ''' </summary>
    Public Shared Function GetStandardGcmAttribute(ByVal strBlockType As String, _
                                 ByVal strAttributeName As String, _
                                 Optional ByRef strError As String = "") As DataRow
        Dim objRow As DataRow
        strError = String.Empty
        Dim tbl As SwLookupTable = GcmStandardAttributeTable
        If tbl IsNot Nothing Then
            objRow = tbl.FindRow("LookupKey", strBlockType & ":" & strAttributeName, strError)
        Else
            objRow = Nothing
        End If
        Return objRow
    End Function
    ''' <summary>
    ''' Takes a pointer string rather than separate parts. ValueIsPointer is called with block
    ''' format 1 and is relied on to fill strGroup and strAttributeName, which then form the same
    ''' "group:attribute" key as the overload above. Any FindRow error text is dropped here.
    ''' </summary>
    Public Shared Function GetStandardGcmAttribute(ByVal strPointerValue As String) As DataRow
        Dim strError As String
        Dim strGroup, strAttributeName As String
        strError = String.Empty
        strGroup = String.Empty
        strAttributeName = String.Empty

        Dim strValue As String = strPointerValue
        Dim intBlockFormat As Integer = 1                       ' - Integer value of AsdblockFormat
        Dim isPointerValue As Boolean                           ' - Returned value from procedure that indicates is strValue is a pointer value
        Dim isPrimitive As Integer = 0
        Dim strDataType As String = String.Empty
        Dim hasWrongBlockFormat As Boolean = False
        isPointerValue = Node.Devices.Asd.AsdBlocks.VeltaLiaAsdBlockAttributeNode.ValueIsPointer(strValue, intBlockFormat, strGroup, isPrimitive, strDataType, strAttributeName, hasWrongBlockFormat)
        ' A value that is not a pointer returns Nothing before the attribute table is touched or
        ' loaded.
        If Not isPointerValue Then Return Nothing

        Dim tbl As SwLookupTable = GcmStandardAttributeTable
        If Not tbl Is Nothing Then
            Return tbl.FindRow("LookupKey", strGroup & ":" & strAttributeName, strError)
        Else
            Return Nothing
        End If

    End Function

    Public Shared Property MzOutputAttributeDataView() As DataView
        Get
            If mvarMzOutputAttributeDataView Is Nothing Then
                Dim strError As String = String.Empty
                Dim strSql As String
                Dim db As New SwDbConnection(mstrDatabaseFileName)
                Dim dt As DataTable

                strSql = "SELECT * FROM MZ_OutputAttributes"
                dt = db.GetDataTable("MzOutputAttributes", strSql, strError)
                If dt Is Nothing Then
                    mvarErrorMessage = "Unable to load Standard Microzone Output Attribute Table: " & strError
                Else
                    ' Sorting by BlockType, then AttributeName, keeps rows filtered for one block
                    ' type in attribute-name order.
                    mvarMzOutputAttributeDataView = New DataView(dt, "", "BlockType, AttributeName", DataViewRowState.CurrentRows)
                End If
            End If
            Return mvarMzOutputAttributeDataView
        End Get
        Set(ByVal value As DataView)
            mvarMzOutputAttributeDataView = value
        End Set
    End Property
    ''' <summary>
    ''' Returns the AttributeName of each row whose BlockType matches, in the view's AttributeName
    ''' order.
    ''' </summary>
    Public Shared Function MzOutputAttributesByBlockType(ByVal strBlockType As String) As ArrayList
        Dim al As New ArrayList
        Dim dvMzOutputAttributes As DataView = MzOutputAttributeDataView
        ' Single quotes are doubled so the value stays inside the filter literal; for example A'B
        ' becomes 'A''B'. The filter is set on the shared cached view and remains in place after
        ' the call, so other users of MzOutputAttributeDataView see the last filter applied.
        dvMzOutputAttributes.RowFilter = "BlockType = '" & Replace(strBlockType, "'", "''") & "'"
        For Each objRow As DataRowView In dvMzOutputAttributes
            al.Add(SwDataRow.GetStringValue(objRow.Row, "AttributeName", "", ""))
        Next
        Return al
    End Function

    Public Shared Property PemOutputAttributeDataView() As DataView
        Get
            If mvarPemOutputAttributeDataView Is Nothing Then
                Dim strError As String = String.Empty
                Dim strSql As String
                Dim db As New SwDbConnection(mstrDatabaseFileName)
                Dim dt As DataTable

                strSql = "SELECT * FROM Pem_OutputAttributes"
                dt = db.GetDataTable("PemOutputAttributes", strSql, strError)
                If dt Is Nothing Then
                    mvarErrorMessage = "Unable to load Standard Microzone Output Attribute Table: " & strError
                Else
                    ' Same sort as the microzone view, so filtered PEM rows also come back in
                    ' attribute-name order.
                    mvarPemOutputAttributeDataView = New DataView(dt, "", "BlockType, AttributeName", DataViewRowState.CurrentRows)
                End If
            End If
            Return mvarPemOutputAttributeDataView
        End Get
        Set(ByVal value As DataView)
            mvarPemOutputAttributeDataView = value
        End Set
    End Property
    ''' <summary>
    ''' Same pattern as MzOutputAttributesByBlockType, applied to the PEM view. The filter likewise
    ''' stays on the shared cached view after the call.
    ''' </summary>
    Public Shared Function PemOutputAttributesByBlockType(ByVal strBlockType As String) As ArrayList
        Dim al As New ArrayList
        Dim dvMzOutputAttributes As DataView = PemOutputAttributeDataView
        dvMzOutputAttributes.RowFilter = "BlockType = '" & Replace(strBlockType, "'", "''") & "'"
        For Each objRow As DataRowView In dvMzOutputAttributes
            al.Add(SwDataRow.GetStringValue(objRow.Row, "AttributeName", "", ""))
        Next
        Return al
    End Function


#End Region

End Class
