Namespace Node.Base
    ''' <summary>
    ''' Raised by VeltaLiaNode.SaveToXml/LoadFromXml so that subclasses save or load what the
    ''' property definitions don't cover. NodeXmlElement is the node's element, PropertiesXmlElement
    ''' its "Properties" child.
    ''' </summary>
    Public Class VeltaLiaNodeXmlEventArgs
        Inherits EventArgs

        Public ReadOnly NodeXmlElement As System.Xml.XmlElement
        Public ReadOnly PropertiesXmlElement As System.Xml.XmlElement

        Public Sub New(ByVal xmlNode As System.Xml.XmlElement, ByVal xmlNodeProperties As System.Xml.XmlElement)
            Me.NodeXmlElement = xmlNode
            Me.PropertiesXmlElement = xmlNodeProperties
        End Sub
    End Class

    ''' <summary>
    ''' Raised on the source node after a copy of it was made.
    ''' </summary>
    Public Class VeltaLiaNodeDuplicatedEventArgs
        Inherits EventArgs

        Public ReadOnly SourceNode As VeltaLiaNode
        Public ReadOnly DestinationNode As VeltaLiaNode

        Public Sub New(ByVal qtSourceNode As VeltaLiaNode, ByVal qtDestinationNode As VeltaLiaNode)
            Me.SourceNode = qtSourceNode
            Me.DestinationNode = qtDestinationNode
        End Sub
    End Class

    ''' <summary>
    ''' Marks the typed lists of nodes.
    ''' </summary>
    Public Interface IVeltaLiaNodeList
    End Interface

    ''' <summary>
    ''' The values a list editor offers.
    ''' </summary>
    Public Class VeltaLiaNodeValueSet
        Public ListOfValues As New List(Of String)
    End Class

    ''' <summary>
    ''' The property ids and values a table editor builds its rows from.
    ''' </summary>
    Public Class VeltaLiaNodePropertyValueObject
    End Class
End Namespace
