' Holds a tab page's column controls, with a parallel list of column titles. Both lists are
' appended in the same loop, so index n in ColumnList is the title of the nth control.
Imports Aldenor.Xml


Public Class DsUcTabPageColumnList
    Inherits List(Of IDsUcControlProperties)

    Private mvarColumnList As New List(Of String)

    Public Property ColumnList() As List(Of String)
        Get
            ColumnList = mvarColumnList
        End Get
        Set(ByVal Value As List(Of String))
            mvarColumnList = Value
        End Set
    End Property

    Private strFindColumnID As String = String.Empty
    ''' <summary>
    ''' Searches the list that is passed in, which need not be this one. It stores the ID in
    ''' strFindColumnID for the FindColumn predicate. The first match is returned, or Nothing if no
    ''' column matches.
    ''' </summary>
    Default Public ReadOnly Property FindColumnByID(ByVal ColumnID As String, ByVal ColumnList As DsUcTabPageColumnList) As IDsUcControlProperties
        Get
            strFindColumnID = ColumnID
            Return ColumnList.Find(AddressOf FindColumn)
        End Get
    End Property

    Public Sub LoadFromXml(ByVal xmlTabPageColumns As System.Xml.XmlElement)

        Dim Column As IDsUcControlProperties
        For Each xmlTabPageColumn As System.Xml.XmlElement In SwXml.FindChildElementsByName(xmlTabPageColumns, "Column")
            ' The title goes in before the control, and an empty string is stored when Title is
            ' missing, so the indices stay aligned.
            mvarColumnList.Add(SwXml.GetAttributeString(xmlTabPageColumn, "Title", ""))
            Column = DsUcControls.GetColumnControl(xmlTabPageColumn)
            Add(Column)
        Next

    End Sub

    ''' <summary>
    ''' Exact, case-sensitive match against the ID stored by FindColumnByID.
    ''' </summary>
    Private Function FindColumn(ByVal clmn As IDsUcControlProperties) As Boolean

        If clmn.ID = strFindColumnID Then Return True
        Return False

    End Function

End Class
