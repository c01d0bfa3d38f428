''' <summary>
''' Names SQL dialects, with Unknown as the zero default.
''' </summary>
Public Enum SwDbNetProviderSqlSyntax
    Unknown = 0
    MicrosoftAccess = 1
    MicrosoftSqlServer = 2
    MySql = 3
End Enum
