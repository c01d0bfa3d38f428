''' <summary>
''' Grid column types whose cell template is a combo dialog cell; the generic form creates its
''' template with New T.
''' </summary>
Public Class SwComboDialogColumn
    Inherits DataGridViewColumn

    Public Sub New(cell As SwDataGridViewComboDialogCell)
        MyBase.New(cell)
    End Sub

End Class

Public Class SwComboDialogColumn(Of T As {New, SwDataGridViewComboDialogCell})
    Inherits SwComboDialogColumn

    Public Sub New()
        MyBase.New(New T())
    End Sub

End Class
