' Supplies the state shared by the column control settings classes: identity, type, span, width,
' anchor, text and the XML element the settings come from. A factory assigns the element and the
' common attributes, then calls the subclass's LoadFromXML. That method reads its own attributes
' from the same element, so the element must be assigned before loading.
Imports Aldenor.Xml.SwXml

Public MustInherit Class DsUcControlPropertiesBase
    Implements Aldenor.Applications.DesignerSuite.IDsUcControlProperties

    Private mvarID As String = String.Empty
    ''' <summary>
    ''' This field is set only through SetControlType, so callers holding the interface can read the
    ''' type but not change it.
    ''' </summary>
    Private mvarControlType As DsUcColumnControlTypes
    Private mvarColumnSpan As Integer
    ''' <summary>
    ''' Holds the source element for LoadFromXML and stays Nothing until assigned.
    ''' </summary>
    Private mvarColumnElement As System.Xml.XmlElement
    Private mvarText As String = String.Empty
    Private mvarAnchor As System.Windows.Forms.AnchorStyles
    Private mvarWidth As Integer
    ''' <summary>
    ''' Backs DefeatEnabler and is false unless set.
    ''' </summary>
    Private mvarEnablerID As Boolean = False

    Public Property ID As String Implements IDsUcControlProperties.ID
        Set(value As String)
            mvarID = value
        End Set
        Get
            Return mvarID
        End Get
    End Property

    Public ReadOnly Property ControlType As DesignerSuite.DsUcColumnControlTypes Implements IDsUcControlProperties.ControlType
        Get
            Return mvarControlType
        End Get
    End Property

    ''' <summary>
    ''' This Friend setter lets each subclass's LoadFromXML record the type that the factory chose.
    ''' </summary>
    Friend WriteOnly Property SetControlType As DesignerSuite.DsUcColumnControlTypes
        Set(value As DesignerSuite.DsUcColumnControlTypes)
            mvarControlType = value
        End Set
    End Property

    Public Property ColumnSpan As Integer Implements IDsUcControlProperties.ColumnSpan
        Set(value As Integer)
            mvarColumnSpan = value
        End Set
        Get
            Return mvarColumnSpan
        End Get
    End Property

    Public Property xmlColumnElement As System.Xml.XmlElement Implements IDsUcControlProperties.xmlColumnElement
        Set(value As System.Xml.XmlElement)
            mvarColumnElement = value
        End Set
        Get
            Return mvarColumnElement
        End Get
    End Property

    Public Property Text As String Implements IDsUcControlProperties.Text
        Set(value As String)
            mvarText = value
        End Set
        Get
            Return mvarText
        End Get
    End Property

    Public Property Anchor As System.Windows.Forms.AnchorStyles Implements IDsUcControlProperties.Anchor
        Set(value As System.Windows.Forms.AnchorStyles)
            mvarAnchor = value
        End Set
        Get
            Return mvarAnchor
        End Get
    End Property

    Public Property Width As Integer Implements IDsUcControlProperties.Width
        Set(value As Integer)
            mvarWidth = value
        End Set
        Get
            Return mvarWidth
        End Get
    End Property

    Public Property DefeatEnabler As Boolean Implements IDsUcControlProperties.DefeatEnabler
        Set(value As Boolean)
            mvarEnablerID = value
        End Set
        Get
            Return mvarEnablerID
        End Get
    End Property

    ''' <summary>
    ''' Overrides must record the control type and read their own attributes from xmlColumnElement,
    ''' which has to be set first.
    ''' </summary>
    Public MustOverride Sub LoadFromXML(ControlType As DsUcColumnControlTypes) Implements IDsUcControlProperties.LoadFromXML

End Class
