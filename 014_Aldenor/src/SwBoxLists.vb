Imports System.Runtime.Serialization

''' <summary>
''' Plain lists for the "entries" arrays of Box replies, and the account list of SwCloudAccount.
''' </summary>
Public Class SwBoxMiniFolderList
    Inherits List(Of SwBoxMiniFolder)
End Class

Public Class SwBoxUserList
    Inherits List(Of SwBoxUser)

    ''' <summary>
    ''' One row per user, one column per public property of a plain type (text, number, date, flag, enum).
    ''' </summary>
    Public Function GetDataTableFromList() As DataTable
        Dim dt As New DataTable("Users")
        Dim props = GetType(SwBoxUser).GetProperties(Reflection.BindingFlags.Public Or Reflection.BindingFlags.Instance).
            Where(Function(p) p.CanRead AndAlso p.GetIndexParameters.Length = 0 AndAlso Not p.Name.StartsWith("mvar") AndAlso
                              (p.PropertyType.IsPrimitive OrElse p.PropertyType.IsEnum OrElse p.PropertyType Is GetType(String) OrElse p.PropertyType Is GetType(Date) OrElse p.PropertyType Is GetType(Decimal))).ToList
        For Each p In props
            dt.Columns.Add(p.Name, If(p.PropertyType.IsEnum, GetType(String), p.PropertyType))
        Next
        For Each user As SwBoxUser In Me
            Dim dr As DataRow = dt.NewRow
            For Each p In props
                Dim objValue As Object = p.GetValue(user, Nothing)
                dr(p.Name) = If(objValue Is Nothing, DBNull.Value, If(p.PropertyType.IsEnum, objValue.ToString, objValue))
            Next
            dt.Rows.Add(dr)
        Next
        Return dt
    End Function
End Class

Public Class SwBoxCollaborationList
    Inherits List(Of SwBoxCollaboration)
End Class

Public Class SwBoxUserEmailAliasList
    Inherits List(Of SwBoxUserEmailAlias)
End Class

Public Class SwBoxFileList
    Inherits List(Of SwBoxFile)
End Class

Public Class SwCloudAvailableAccountTypeList
    Inherits List(Of SwCloudAvailableAccountType)
End Class

''' <summary>
''' New tokens of a cloud account, raised before they are saved.
''' </summary>
Public Class SwCloudAuthenticationAttributesEvent
    Inherits EventArgs

    Public Property Attributes As ISwCloudAuthenticationAttributes
    Public Property AccountType As SwCloudAccountType

    Public Sub New(attributes As ISwCloudAuthenticationAttributes, accountType As SwCloudAccountType)
        Me.Attributes = attributes
        Me.AccountType = accountType
    End Sub
End Class
