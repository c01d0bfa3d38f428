Namespace SwtServer
    ''' <summary>
    ''' A response of the Aldenor (SWT) server: the same Response/Status/Data XML as an IPC
    ''' response.
    ''' </summary>
    Public Class VeltaLiaResponseMessageSwt
        Inherits Ipc.VeltaLiaIpcResponseMessage

        Public Sub New()
            MyBase.New()
        End Sub

        Public Sub New(ByVal strXml As String)
            MyBase.New(strXml)
        End Sub

        ''' <summary>
        ''' Data holds a DataTable written with its schema; Nothing when Data is empty.
        ''' </summary>
        Public Function GetDataAsDataTable() As DataTable
            If Me.Data = String.Empty Then Return Nothing
            Dim ds As New DataSet
            ds.ReadXml(New System.IO.StringReader(Me.Data), XmlReadMode.ReadSchema)
            If ds.Tables.Count = 0 Then Return New DataTable
            Return ds.Tables(0)
        End Function
    End Class
End Namespace
