Imports System.Web.UI

Namespace Aldenor.Web.Controls

''' <summary>
''' Page header control: a title and an optional link to the main menu; derived headers render them.
''' </summary>
Public Class PageHeaderSmartEdge
    Inherits System.Web.UI.Control

    Protected mstrTitle As String = String.Empty

    Public Property Title As String
        Get
            Return mstrTitle
        End Get
        Set(value As String)
            mstrTitle = value
        End Set
    End Property

    Public Property ShowMainMenu As Boolean = True

End Class

End Namespace
