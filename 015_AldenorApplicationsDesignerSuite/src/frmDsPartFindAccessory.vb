' Supplies an accessory-finding form with its two queries: the manufacturer list and the parts
' search. Both queries are narrowed by an accessory class and an optional manufacturer code, which
' are held in two properties. The two overrides read the same values, so callers set both
' properties before either override runs. When a manufacturer code is set, the manufacturer list
' shrinks to that one company and the parts search is limited to it as well.
Imports Aldenor.Types

Public Class frmDsPartFindAccessory

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call

    End Sub

    ''' <summary>
    ''' Both start empty to match the String.Empty checks below, so an empty manufacturer code means
    ''' no manufacturer filter.
    ''' </summary>
    Private mvarAccessoryClass As String = String.Empty
    Private mvarAccessoryMfgID As String = String.Empty
    Public Property AccessoryClass() As String
        Get
            Return mvarAccessoryClass
        End Get
        Set(ByVal Value As String)
            mvarAccessoryClass = Value
        End Set
    End Property

    Public Property AccessoryMfgID() As String
        Get
            Return mvarAccessoryMfgID
        End Get
        Set(ByVal Value As String)
            mvarAccessoryMfgID = Value
        End Set
    End Property

    Public Overrides Function GetManufacturerListboxQuery() As String
        ' With no manufacturer fixed, manufacturers come from accessory parts of the class,
        ' grouped so each company appears once and sorted by name. Otherwise only the matching
        ' company row is returned, aliased as MfgID so both branches yield the same column names.
        If AccessoryMfgID = String.Empty Then
            Return "SELECT [Parts].MfgID, Companies.CompanyName FROM [Parts] " & _
                    "INNER JOIN Companies ON [Parts].MfgID = Companies.PartDbCompanyCode " & _
                    "WHERE IsAccessory = True AND AccessoryClass = " & SwString.StrSql(Me.AccessoryClass) & _
                    " GROUP BY [Parts].MfgID, Companies.CompanyName ORDER BY Companies.CompanyName"
        Else
            Return "SELECT PartDbCompanyCode AS MfgID, CompanyName FROM Companies WHERE PartDbCompanyCode = " & SwString.StrSql(Me.AccessoryMfgID)
        End If
    End Function

    Public Overrides Function GetQueryPartsInfo() As QueryPartsInfo
        ' The function's own return variable is filled in place through this With block.
        With GetQueryPartsInfo
            .SubTableName = ""
            .PartClassNames = New String() {"Database.Part"}

            ' The accessory and class filters always apply, and the manufacturer filter is added
            ' only when a code was set.
            .WhereClauses = New ArrayList
            .WhereClauses.Add("IsAccessory = True")
            .WhereClauses.Add("AccessoryClass = " & SwString.StrSql(Me.AccessoryClass))
            If AccessoryMfgID <> String.Empty Then
                .WhereClauses.Add("MfgID = " & SwString.StrSql(Me.AccessoryMfgID))
            End If

            ' All fields come from the parts table with no join. Six are displayed, while the
            ' three PDF variants and the top and tested flags are fetched but hidden.
            Dim fields As ArrayList = New ArrayList
            fields.Add(New QueryPartsField("MfgPartNumber", QueryPartsFromTable.PartsTable, QueryPartsDisplay.Display, QueryPartsJoinType.None, ""))
            fields.Add(New QueryPartsField("MfgID", QueryPartsFromTable.PartsTable, QueryPartsDisplay.Display, QueryPartsJoinType.None, ""))
            fields.Add(New QueryPartsField("Description", QueryPartsFromTable.PartsTable, QueryPartsDisplay.Display, QueryPartsJoinType.None, ""))
            fields.Add(New QueryPartsField("MfgListPrice", QueryPartsFromTable.PartsTable, QueryPartsDisplay.Display, QueryPartsJoinType.None, ""))
            fields.Add(New QueryPartsField("VendorPrice", QueryPartsFromTable.PartsTable, QueryPartsDisplay.Display, QueryPartsJoinType.None, ""))
            fields.Add(New QueryPartsField("PDF", QueryPartsFromTable.PartsTable, QueryPartsDisplay.Display, QueryPartsJoinType.None, ""))
            fields.Add(New QueryPartsField("PdfSubmittal", QueryPartsFromTable.PartsTable, QueryPartsDisplay.DoNotDisplay, QueryPartsJoinType.None, ""))
            fields.Add(New QueryPartsField("PdfInstall", QueryPartsFromTable.PartsTable, QueryPartsDisplay.DoNotDisplay, QueryPartsJoinType.None, ""))
            fields.Add(New QueryPartsField("PdfOther", QueryPartsFromTable.PartsTable, QueryPartsDisplay.DoNotDisplay, QueryPartsJoinType.None, ""))
            fields.Add(New QueryPartsField("IsTopPart", QueryPartsFromTable.PartsTable, QueryPartsDisplay.DoNotDisplay, QueryPartsJoinType.None, ""))
            fields.Add(New QueryPartsField("IsTestedPart", QueryPartsFromTable.PartsTable, QueryPartsDisplay.DoNotDisplay, QueryPartsJoinType.None, ""))
            .Fields = fields
        End With
    End Function

End Class
