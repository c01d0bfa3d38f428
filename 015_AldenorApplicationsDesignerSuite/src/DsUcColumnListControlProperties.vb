' Holds the settings for a list column. Its items are kept as one semicolon-joined string from the
' "Values" attribute and turned back into a list on each read.
Imports Aldenor.Xml.SwXml

Public Class DsUcColumnListControlProperties
    Inherits DsUcControlPropertiesBase

    Private mvarValues As String

    Public Property Values As List(Of String)
        Set(value As List(Of String))
            mvarValues = String.Join(";", value)
        End Set
        Get
            Dim oRtn As New List(Of String)
            ' For a value such as "{FromMethod:Name}", the text after the colon, with the closing
            ' brace removed, is parsed as a DsUcListControlValueType member name, and
            ' DsUcControllerDictionary supplies the items. A name that is not a member makes
            ' Enum.Parse throw.
            If mvarValues.StartsWith("{FromMethod") Then
                Dim stringToConvert As String = mvarValues.Split(":")(1).Replace("}", "")
                Dim ValueListType As DsUcControllerDictionary.DsUcListControlValueType
                ValueListType = [Enum].Parse(GetType(DsUcControllerDictionary.DsUcListControlValueType), stringToConvert)
                oRtn = DsUcControllerDictionary.GetListControlValues(ValueListType)
            Else
                ' Otherwise the items are split on ";", so "A;B" gives two items and an empty
                ' attribute gives one empty item.
                Dim valueItems() As String = mvarValues.Split(";")
                For t As Integer = 0 To valueItems.GetUpperBound(0)
                    oRtn.Add(valueItems(t))
                Next
            End If
            Return oRtn
        End Get
    End Property

    Public Overrides Sub LoadFromXML(controlType As DsUcColumnControlTypes)
        Me.SetControlType = controlType
        Me.Anchor = GetAttributeEnum(Of System.Windows.Forms.AnchorStyles)(xmlColumnElement, "Anchor", System.Windows.Forms.AnchorStyles.None)
        DefeatEnabler = GetAttributeBoolean(xmlColumnElement, "DefeatEnabler", False)
        mvarValues = GetAttributeString(xmlColumnElement, "Values", "")
    End Sub

End Class
