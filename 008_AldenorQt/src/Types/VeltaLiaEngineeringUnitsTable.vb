Imports Aldenor.Data

Namespace Types
    ''' <summary>
    ''' One row of the units table. UnitsIndex is the BACnet engineering-units number (64 is
    ''' degrees F, 95 is no units); the other columns give the names the same units have in
    ''' Niagara, in GCM blocks and in Signal points.
    ''' </summary>
    Public Class VeltaLiaEngineeringUnitsTableEntry
        Public Const UNITS_TEMP_DEGREES_F As Integer = 64
        Public Const UNITS_NO_UNITS As Integer = 95

        Public UnitsIndex As Integer
        Public Description As String = String.Empty
        Public NiagaraEngUnitsEnum As String = String.Empty
        Public GcmUnits As String = String.Empty
        Public SignalUnits As String = String.Empty
        Public Precision As Integer

        Public Sub New(ByVal dr As DataRow)
            Me.UnitsIndex = SwDataRow.GetIntegerValue(dr, "UnitsIndex", 0, 0)
            Me.Description = SwDataRow.GetStringValue(dr, "Description", "", "")
            Me.NiagaraEngUnitsEnum = SwDataRow.GetStringValue(dr, "NiagaraEngUnitsEnum", "", "")
            Me.GcmUnits = SwDataRow.GetStringValue(dr, "GcmUnits", "", "")
            Me.SignalUnits = SwDataRow.GetStringValue(dr, "SignalUnits", "", "")
            Me.Precision = SwDataRow.GetIntegerValue(dr, "Precision", 0, 0)
        End Sub

        ''' <summary>
        ''' For example "64 - degrees-fahrenheit".
        ''' </summary>
        Public Function DisplayString() As String
            Return Me.UnitsIndex.ToString & " - " & If(Me.Description <> String.Empty, Me.Description, Me.NiagaraEngUnitsEnum)
        End Function

        ''' <summary>
        ''' A column may hold several spellings separated by commas; the match ignores case.
        ''' </summary>
        Friend Shared Function Matches(ByVal strColumnValue As String, ByVal strUnits As String) As Boolean
            For Each strName As String In strColumnValue.Split(","c)
                If String.Compare(strName.Trim, strUnits.Trim, True) = 0 Then Return True
            Next
            Return False
        End Function
    End Class

    ''' <summary>
    ''' The units table, read from a workbook or database table (for example the "Units Table"
    ''' sheet of &lt;app&gt;\Resources\Databases\Units Table.xls). The first table loaded becomes
    ''' GlobalTable.
    ''' </summary>
    Public Class VeltaLiaEngineeringUnitsTable
        Public Shared Property GlobalTable As VeltaLiaEngineeringUnitsTable

        Public ReadOnly Entries As New List(Of VeltaLiaEngineeringUnitsTableEntry)

        Public Sub New(ByVal strDatabasePath As String, ByVal strWorkbookOrTableName As String, ByRef strError As String)
            Dim db As New SwDbConnection(strDatabasePath)
            Dim dt As DataTable = db.ExecuteDataTable("SELECT * FROM " & db.TableNameQualified(strWorkbookOrTableName), "UnitsTable", strError)
            If dt Is Nothing Then Return
            For Each dr As DataRow In dt.Rows
                Me.Entries.Add(New VeltaLiaEngineeringUnitsTableEntry(dr))
            Next
            If GlobalTable Is Nothing Then GlobalTable = Me
        End Sub

        Public Function FindByIndex(ByVal intUnitsIndex As Integer) As VeltaLiaEngineeringUnitsTableEntry
            Return Me.Entries.Find(Function(e) e.UnitsIndex = intUnitsIndex)
        End Function

        Public Function FindByNiagaraEngUnitsEnum(ByVal strNiagaraEngUnits As String) As VeltaLiaEngineeringUnitsTableEntry
            Return Me.Entries.Find(Function(e) VeltaLiaEngineeringUnitsTableEntry.Matches(e.NiagaraEngUnitsEnum, strNiagaraEngUnits))
        End Function

        ''' <summary>
        ''' intPrecision gets the entry's precision; strError says when the units are unknown.
        ''' </summary>
        Public Function FindByGcmUnits(ByVal strGcmUnits As String, ByRef intPrecision As Integer, ByRef strError As String) As VeltaLiaEngineeringUnitsTableEntry
            Dim entry As VeltaLiaEngineeringUnitsTableEntry = Me.Entries.Find(Function(e) VeltaLiaEngineeringUnitsTableEntry.Matches(e.GcmUnits, strGcmUnits))
            If entry Is Nothing Then
                strError = "Unknown GCM units '" & strGcmUnits & "'"
            Else
                intPrecision = entry.Precision
            End If
            Return entry
        End Function

        ''' <summary>
        ''' boolNonStandardUnits is True when the Signal units are not in the table.
        ''' </summary>
        Public Function FindBySignalUnits(ByVal strSignalUnits As String, ByRef boolNonStandardUnits As Boolean) As VeltaLiaEngineeringUnitsTableEntry
            Dim entry As VeltaLiaEngineeringUnitsTableEntry = Me.Entries.Find(Function(e) VeltaLiaEngineeringUnitsTableEntry.Matches(e.SignalUnits, strSignalUnits))
            boolNonStandardUnits = (entry Is Nothing)
            Return entry
        End Function
    End Class
End Namespace
