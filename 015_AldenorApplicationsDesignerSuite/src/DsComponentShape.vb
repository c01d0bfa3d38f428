' Wraps a single Visio component shape in DsShape, adding nothing beyond the constructor.
Imports System.Drawing
Imports Visio = Microsoft.Office.Interop.Visio
Imports Aldenor.Office

Public Class DsComponentShape
    Inherits DsShape

#Region "Constructors"

    Public Sub New(ByVal visShape As Visio.Shape)
        MyBase.New(visShape)
    End Sub

#End Region

End Class
