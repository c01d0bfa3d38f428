' Base page with typed readers for query string, form and session values, each falling back to a
' default when the value is missing or unusable. It also flattens the page's control tree into one
' list, with each control followed by all of its descendants.
Imports System.Web.UI
Imports System.Web

Namespace Aldenor.Web

Public Class SwWebPage
    Inherits System.Web.UI.Page

    ''' <summary>
    ''' A missing key gives Nothing, and in VB Nothing = String.Empty is True, so absent and empty
    ''' values both return strDefault.
    ''' </summary>
    Public Function QueryStringGetString(ByVal strName As String, Optional ByVal strDefault As String = "") As String

        Dim s As String = Request.QueryString(strName)
        If s = String.Empty Then s = strDefault
        Return s

    End Function

    ''' <summary>
    ''' TryParse fails on Nothing or non-numeric text, so "12a" or a missing key returns intDefault.
    ''' </summary>
    Public Function QueryStringGetInteger(ByVal strName As String, Optional ByVal intDefault As Integer = 0) As Integer

        Dim intValue As Integer = 0
        If Not Integer.TryParse(Request.QueryString(strName), intValue) Then intValue = intDefault
        Return intValue

    End Function

    Public Function QueryStringGetBoolean(ByVal strName As String) As Boolean

        Return Types.SwBoolean.Parse(Request.QueryString(strName))

    End Function

    Public Function FormGetString(ByVal strName As String, Optional ByVal strDefault As String = "") As String

        Dim s As String = Request.Form(strName)
        If s = String.Empty Then s = strDefault
        Return s

    End Function

    Public Function FormGetInteger(ByVal strName As String, Optional ByVal intDefault As Integer = 0) As Integer

        Dim intValue As Integer = 0
        If Not Integer.TryParse(Request.Form(strName), intValue) Then intValue = intDefault
        Return intValue

    End Function

    Public Function FormGetBoolean(ByVal strName As String) As Boolean

        Return Types.SwBoolean.Parse(Request.Form(strName))

    End Function

    ''' <summary>
    ''' The Nothing check must come before ToString. Any stored object is converted by ToString, and
    ''' an empty result still falls back to strDefault.
    ''' </summary>
    Public Function SessionGetString(ByVal strName As String, Optional ByVal strDefault As String = "") As String

        If Session(strName) Is Nothing Then Return strDefault
        Dim s As String = Session(strName).ToString
        If s = String.Empty Then s = strDefault
        Return s

    End Function

    ''' <summary>
    ''' Session values are parsed from their ToString text, so a stored Integer 5 and a stored
    ''' string "5" both return 5.
    ''' </summary>
    Public Function SessionGetInteger(ByVal strName As String, Optional ByVal intDefault As Integer = 0) As Integer

        Dim intValue As Integer = 0
        If Session(strName) Is Nothing Then Return intDefault
        If Not Integer.TryParse(Session(strName).ToString, intValue) Then intValue = intDefault
        Return intValue

    End Function

    ''' <summary>
    ''' Lists the page's controls in depth-first pre-order but not the page itself. A page holding a
    ''' form that contains a TextBox gives form, then TextBox.
    ''' </summary>
    Public Function GetAllControls() As List(Of Control)

        Dim ListOfControls As New List(Of Control)

        For Each ctrl As Control In Controls
            ListOfControls.Add(ctrl)
            GetAllControls(ctrl, ListOfControls)
        Next

        Return ListOfControls

    End Function

    Private Sub GetAllControls(ctrlParent As Control, ByVal listControls As List(Of Control))

        For Each ctrl As Control In ctrlParent.Controls
            listControls.Add(ctrl)
            ' The Count test only skips a call that would add nothing.
            If ctrl.Controls.Count > 0 Then GetAllControls(ctrl, listControls)
        Next

    End Sub

End Class

End Namespace
