' Holds the settings for a radio button column: its choices as one semicolon-joined string from
' the "Values" attribute, a caption, and the enabler opt-out.
Imports Aldenor.Xml.SwXml

Public Class DsUcRadioButtonsControlProperties
    Inherits DsUcControlPropertiesBase

    Private mvarValues As String
    Private mvarCaption As String

    Public Property Values As List(Of String)
        Set(value As List(Of String))
            mvarValues = String.Join(";", value)
        End Set
        Get
            Dim oRtn As New List(Of String)
            ' Splitting on ";" turns "A;B;C" into three choices, while an empty attribute gives
            ' one empty choice.
            Dim valueItems() As String = mvarValues.Split(";")
            For t As Integer = 0 To valueItems.GetUpperBound(0)
                oRtn.Add(valueItems(t))
            Next
            Return oRtn
        End Get
    End Property

    Public Property Caption As String
        Set(value As String)
            mvarCaption = value
        End Set
        Get
            Return mvarCaption
        End Get
    End Property

    Public Overrides Sub LoadFromXML(controlType As DsUcColumnControlTypes)
        Me.SetControlType = controlType
        mvarValues = GetAttributeString(xmlColumnElement, "Values", "")
        mvarCaption = GetAttributeString(xmlColumnElement, "Caption", "")
        DefeatEnabler = GetAttributeBoolean(xmlColumnElement, "DefeatEnabler", False)
    End Sub

End Class
