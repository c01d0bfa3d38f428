' Stand-in for the Internet Explorer automation object (SHDocVw; no Internet Explorer here): it keeps the address it is sent to and its window settings, loads nothing and shows nothing.
Imports System.Runtime.InteropServices

Namespace SHDocVw

    <ProgId("InternetExplorer.Application")>
    Public Class InternetExplorer
        Public Event OnQuit()
        Public Property Visible As Boolean
        Public Property FullScreen As Boolean
        Public Property Left As Integer
        Public Property Top As Integer
        Public Property Width As Integer
        Public Property Height As Integer
        Public ReadOnly Property LocationURL As String = String.Empty
        Public ReadOnly Property Busy As Boolean
            Get
                Return False
            End Get
        End Property
        Public ReadOnly Property HWND As Integer
            Get
                Return 0
            End Get
        End Property
        ''' <summary>An empty page: no document is loaded.</summary>
        Public ReadOnly Property Document As Object
            Get
                Return Nothing
            End Get
        End Property
        Public Sub Navigate(url As String, Optional flags As Object = Nothing, Optional targetFrameName As Object = Nothing, Optional postData As Object = Nothing, Optional headers As Object = Nothing)
            _LocationURL = url
        End Sub
        Public Sub Quit()
            RaiseEvent OnQuit()
        End Sub
    End Class

    Public Class InternetExplorerClass
        Inherits InternetExplorer
    End Class
End Namespace
