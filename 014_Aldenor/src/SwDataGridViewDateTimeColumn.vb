''' <summary>
''' Grid column whose cell template is SwDataGridViewDateTimeCell.
''' </summary>
Public Class SwDataGridViewDateTimeColumn
    Inherits DataGridViewColumn
#Region " Constructors "
    Public Sub New()
        MyBase.New(New SwDataGridViewDateTimeCell)
    End Sub
#End Region
End Class
