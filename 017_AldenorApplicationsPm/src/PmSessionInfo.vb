' Keeps each visitor's page state in the ASP.NET session under the single key "PmSessionInfo".
' Each nested class holds what one page remembers between requests, such as sort settings, a
' DataView, an edit mode or an error message. GetCurrent creates and stores a fresh instance on
' first use, so it never returns Nothing. SetCurrent replaces the stored instance, or removes it
' when given Nothing. The Page and MasterPage overloads only pass their Session on.
Imports System.Web.UI
Imports System.Web.SessionState
Imports Aldenor.Qt.PmToBeMoved.PmConstants
Public Class PmSessionInfo

 Public ErrorPageInfo As New ErrorPageInfoClass
 Public ViewOrderPageInfo As New ViewOrderPageInfoClass
 Public ManageOrdersPageInfo As New ManageOrdersPageInfoClass
 Public ManageUsersPageInfo As New ManageUsersPageInfoClass
 Public AddEditUserPageInfo As New AddEditUserPageInfoClass
 Public AddFilesPageInfo As New AddFilesPageInfoClass

 Public Class ErrorPageInfoClass
  Public ErrorMessage As String
 End Class

 Public Class ViewOrderPageInfoClass
  Public CustomerOrderNumber As Integer
  Public OrderStatus As CustomerOrderStatus
  Public DataView As DataView
  Public SortColumn As String
  Public SortDirection As System.Web.UI.WebControls.SortDirection
  Public PageIndex As Integer
  ''' <summary>
  ''' The bound given is MAX_EDIT_ROWS, so the array has 5001 flags at indexes 0 through 5000; any
  ''' higher row index throws.
  ''' </summary>
  Public IsEditingRow(MAX_EDIT_ROWS) As Boolean
  Public Const MAX_EDIT_ROWS As Integer = 5000

  ''' <summary>
  ''' Restores the defaults: no known status, first page, sorted by FileOriginalName ascending, and
  ''' no row in edit mode. CustomerOrderNumber and DataView keep their values.
  ''' </summary>
  Public Sub Reset()
   OrderStatus = CustomerOrderStatus.Unknown
   PageIndex = 0
   SortColumn = "FileOriginalName"
   SortDirection = System.Web.UI.WebControls.SortDirection.Ascending
   For I As Integer = 0 To IsEditingRow.Length - 1
    IsEditingRow(I) = False
   Next
  End Sub

 End Class

 Public Class ManageOrdersPageInfoClass
  Public DataView As DataView
  Public SortColumn As String
  Public SortDirection As System.Web.UI.WebControls.SortDirection
 End Class

 Public Class ManageUsersPageInfoClass
  Public DataView As DataView
  Public SortColumn As String
  Public SortDirection As System.Web.UI.WebControls.SortDirection
 End Class

 Public Class AddEditUserPageInfoClass
  Public AddEditMode As String = String.Empty
  Public CustomerUserNumber As Integer
  Public UserDataRow As DataRow
 End Class

 Public Class AddFilesPageInfoClass
  Public UploadedFileCount As Integer
 End Class

#Region " Request "

 Public Shared Function GetCurrent(ByVal page As MasterPage) As PmSessionInfo
  Return GetCurrent(page.Session)
 End Function

 Public Shared Function GetCurrent(ByVal page As Page) As PmSessionInfo
  Return GetCurrent(page.Session)
 End Function

 Public Shared Function GetCurrent(ByVal session As HttpSessionState) As PmSessionInfo
  ' Session items are typed Object, so this relies on implicit conversion, and it yields Nothing
  ' when the key was never set or has been removed.
  Dim PmSessionInfo As PmSessionInfo = session("PmSessionInfo")
  If PmSessionInfo Is Nothing Then
   PmSessionInfo = New PmSessionInfo
   SetCurrent(session, PmSessionInfo)
  End If
  Return PmSessionInfo
 End Function

 Public Shared Sub SetCurrent(ByVal page As MasterPage, ByVal info As PmSessionInfo)
  SetCurrent(page.Session, info)
 End Sub

 Public Shared Sub SetCurrent(ByVal page As Page, ByVal info As PmSessionInfo)
  SetCurrent(page.Session, info)
 End Sub

 Public Shared Sub SetCurrent(ByVal session As HttpSessionState, ByVal info As PmSessionInfo)
  If info Is Nothing Then
   session.Remove("PmSessionInfo")
  Else
   ' HttpSessionState.Add overwrites any item already stored under this name, so the same call
   ' both stores a first instance and replaces a later one.
   session.Add("PmSessionInfo", info)
  End If
 End Sub

#End Region

End Class
