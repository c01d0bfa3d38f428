' Stand-in for the Internet Explorer HTML document model (mshtml; no Internet Explorer here): elements keep an id, their children and their box; nothing is parsed or laid out.
Namespace mshtml

    Public Class IHTMLElement
        Public Property id As String = String.Empty
        Public Property offsetLeft As Integer
        Public Property offsetTop As Integer
        Public Property clientWidth As Integer
        Public Property clientHeight As Integer
        Public ReadOnly Property childNodes As New List(Of Object)
        Public ReadOnly Property firstChild As Object
            Get
                Return If(childNodes.Count = 0, Nothing, childNodes(0))
            End Get
        End Property
    End Class

    Public Class HTMLDivElement
        Inherits IHTMLElement
    End Class

    Public Class HTMLObjectElement
        Inherits IHTMLElement
    End Class

    Public Class HTMLDocument
        Public ReadOnly Property all As New List(Of IHTMLElement)
        Public Function getElementById(v As String) As IHTMLElement
            Return all.Find(Function(e) e.id = v)
        End Function
    End Class
End Namespace
