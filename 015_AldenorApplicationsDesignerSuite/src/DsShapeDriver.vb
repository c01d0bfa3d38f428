''' <summary>
''' Abstract base whose four overridable subs, given a DataRow or a parent Visio shape, do nothing,
''' so subclasses override only what they need.
''' </summary>
Public MustInherit Class DsShapeDriver

    Public Overridable Sub DrawShape(ByVal shpParent As Microsoft.Office.Interop.Visio.Shape)
    End Sub

    Public Overridable Sub LoadFromDataRow(ByVal dr As System.Data.DataRow)
    End Sub

    Public Overridable Sub LoadFromShape(ByVal shpParent As Microsoft.Office.Interop.Visio.Shape)
    End Sub

    Public Overridable Sub SaveToShape(ByVal shpParent As Microsoft.Office.Interop.Visio.Shape)
    End Sub
End Class
