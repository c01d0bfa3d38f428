' Form that keeps one part filter and uses it to build both the manufacturer listbox SQL and the
' parts query description. SetPartFilterParameters stores the filter in FilterWhereClause.
' GetManufacturerListboxQuery and GetQueryPartsInfo then read it, so the setter must run before
' either query is requested. An empty clause means no filtering in both queries.
Imports System.ComponentModel
Imports System.Windows.Forms
Imports System.Data.OleDb

Public Class frmDsPartFindSmartClone

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call
    End Sub

#Region " Local Variable Declarations "
    ''' <summary>
    ''' Holds the condition text without the WHERE keyword. An empty value means unfiltered.
    ''' </summary>
    Dim mvarFilterWhereClause As String
#End Region

#Region " Load and Paint Event Processing "
    ''' <summary>
    ''' Both checkboxes start unchecked each time the form loads.
    ''' </summary>
    Private Sub frmDsPartFindSmartClone_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        chkTestedParts.Checked = False
        chkTopParts.Checked = False
    End Sub
#End Region

#Region " Public Method Overrides "

    Public Property FilterWhereClause() As String
        Get
            Return mvarFilterWhereClause
        End Get
        Set(ByVal value As String)
            mvarFilterWhereClause = value
        End Set
    End Property

    ''' <summary>
    ''' intFilterType chooses the clause source. 0 clears it, 1 builds it from the part filter
    ''' arguments, and 2 takes strFilterQuery as given. Arguments not used by the chosen case are
    ''' ignored. Any other type value leaves the current clause unchanged.
    ''' </summary>
    Public Sub SetPartFilterParameters(ByVal intFilterType As Integer, _
                                       ByVal strDatabaseName As String, _
                                       ByVal strMfgID As String, _
                                       ByVal strMfgPartNumberFilter As String, _
                                       ByVal strPartLookupCodeFilter As String, _
                                       ByVal strSoccBitmapFilter As String, _
                                       ByVal strFilterQuery As String)
        ' Highest method call to set filter where clause
        Select Case intFilterType
            Case 0
                FilterWhereClause = String.Empty
            Case 1
                FilterWhereClause = GeneratePartNumberFilterWhereClause(strDatabaseName, strMfgID, strMfgPartNumberFilter, strPartLookupCodeFilter, strSoccBitmapFilter)
            Case 2
                FilterWhereClause = strFilterQuery
        End Select
    End Sub

    Public Overrides Function GetManufacturerListboxQuery() As String

        Dim strQuery As String
        Dim strWhere As String = String.Empty

        ' In Visual Basic a Nothing string compares equal to String.Empty, so an unset clause also
        ' adds no WHERE.
        If FilterWhereClause <> String.Empty Then
            strWhere = " WHERE " & FilterWhereClause
        End If

        ' For example, the clause "A = 1" gives "... PartDbCompanyCode WHERE A = 1 GROUP BY ...".
        ' The clause is concatenated unchanged, so it must be valid SQL against the joined Parts
        ' and Companies tables. Grouping returns one row per MfgID and company name pair, sorted
        ' by company name.
        strQuery = "SELECT [Parts].MfgID, Companies.CompanyName FROM [Parts] INNER JOIN Companies ON [Parts].MfgID = Companies.PartDbCompanyCode" & strWhere & " GROUP BY [Parts].MfgID, Companies.CompanyName ORDER BY Companies.CompanyName"

        Return strQuery

    End Function

    ''' <summary>
    ''' Describes the parts query as structured data rather than SQL text. The shared clause becomes
    ''' the only entry in WhereClauses, or the list stays empty when no filter is set.
    ''' </summary>
    Public Overrides Function GetQueryPartsInfo() As QueryPartsInfo

        Dim udtQueryPartsInfo As New QueryPartsInfo
        Dim arlFields As ArrayList
        With udtQueryPartsInfo
            .SubTableName = ""
            .PartClassNames = New String() {"Database.Part"}
            .WhereClauses = New ArrayList
            If FilterWhereClause <> String.Empty Then
                .WhereClauses.Add(FilterWhereClause)
            End If
            ' All twelve fields come from the Parts table with no join. The first seven are shown.
            ' The last five are retrieved but hidden, so their values stay available to the caller
            ' without appearing as columns.
            arlFields = New ArrayList
            arlFields.Add(New QueryPartsField("MfgPartNumber", QueryPartsFromTable.PartsTable, QueryPartsDisplay.Display, QueryPartsJoinType.None, String.Empty))
            arlFields.Add(New QueryPartsField("MfgID", QueryPartsFromTable.PartsTable, QueryPartsDisplay.Display, QueryPartsJoinType.None, String.Empty))
            arlFields.Add(New QueryPartsField("Description", QueryPartsFromTable.PartsTable, QueryPartsDisplay.Display, QueryPartsJoinType.None, String.Empty))
            arlFields.Add(New QueryPartsField("MfgListPrice", QueryPartsFromTable.PartsTable, QueryPartsDisplay.Display, QueryPartsJoinType.None, String.Empty))
            arlFields.Add(New QueryPartsField("VendorPrice", QueryPartsFromTable.PartsTable, QueryPartsDisplay.Display, QueryPartsJoinType.None, String.Empty))
            arlFields.Add(New QueryPartsField("VendorID", QueryPartsFromTable.PartsTable, QueryPartsDisplay.Display, QueryPartsJoinType.None, String.Empty))
            arlFields.Add(New QueryPartsField("PDF", QueryPartsFromTable.PartsTable, QueryPartsDisplay.Display, QueryPartsJoinType.None, String.Empty))
            arlFields.Add(New QueryPartsField("PdfSubmittal", QueryPartsFromTable.PartsTable, QueryPartsDisplay.DoNotDisplay, QueryPartsJoinType.None, String.Empty))
            arlFields.Add(New QueryPartsField("PdfInstall", QueryPartsFromTable.PartsTable, QueryPartsDisplay.DoNotDisplay, QueryPartsJoinType.None, String.Empty))
            arlFields.Add(New QueryPartsField("PdfOther", QueryPartsFromTable.PartsTable, QueryPartsDisplay.DoNotDisplay, QueryPartsJoinType.None, String.Empty))
            arlFields.Add(New QueryPartsField("IsTopPart", QueryPartsFromTable.PartsTable, QueryPartsDisplay.DoNotDisplay, QueryPartsJoinType.None, String.Empty))
            arlFields.Add(New QueryPartsField("IsTestedPart", QueryPartsFromTable.PartsTable, QueryPartsDisplay.DoNotDisplay, QueryPartsJoinType.None, String.Empty))
            .Fields = arlFields
        End With

        Return udtQueryPartsInfo

    End Function

#End Region

End Class
