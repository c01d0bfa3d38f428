''' <summary>
''' Shows the rows of a DataTable in a grid, for example the results of a query.
''' </summary>
Partial Public Class frmDataTableView
  Inherits System.Windows.Forms.Form

  Private mintMaxColumnWidth As Integer

  Public Sub New()
    MyBase.New()

    'This call is required by the Windows Form Designer.
    InitializeComponent()

  End Sub

  ''' <summary>
  ''' Columns are sized to their contents, each at most intMaxColumnWidthChars characters wide.
  ''' </summary>
  Public Sub Initialize(ByVal dt As System.Data.DataTable, ByVal strCaption As String, _
                        ByVal icon As System.Drawing.Icon, ByVal boolReadOnly As Boolean, _
                        ByVal intMaxColumnWidthChars As Integer)
    Me.Text = strCaption
    Me.Icon = icon
    Me.dgvData.ReadOnly = boolReadOnly
    mintMaxColumnWidth = System.Windows.Forms.TextRenderer.MeasureText(New String("x"c, intMaxColumnWidthChars), Me.dgvData.Font).Width
    Me.dgvData.DataSource = dt
  End Sub

  Private Sub dgvData_DataBindingComplete(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewBindingCompleteEventArgs) Handles dgvData.DataBindingComplete
    Me.dgvData.AutoResizeColumns(System.Windows.Forms.DataGridViewAutoSizeColumnsMode.AllCells)
    For Each col As System.Windows.Forms.DataGridViewColumn In Me.dgvData.Columns
      If col.Width > mintMaxColumnWidth Then col.Width = mintMaxColumnWidth
    Next
  End Sub

End Class
