''' <summary>
''' A button column whose cells are image button cells; setting Image stores it and pushes it into
''' the template, so cells cloned afterwards carry it.
''' </summary>
Public Class DataGridViewImageButtonColumn
    Inherits DataGridViewButtonColumn

    Private mvarImage As Image

    Public Property Image As Image
        Get
            Return mvarImage
        End Get
        Set(value As Image)
            mvarImage = value
            DirectCast(CellTemplate, DataGridViewImageButtonCell).Image = value
        End Set
    End Property


    Public Sub New()
        CellTemplate = New DataGridViewImageButtonCell()
    End Sub

End Class
