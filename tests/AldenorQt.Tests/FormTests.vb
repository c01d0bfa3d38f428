Imports System.Reflection
Imports System.Windows.Forms
Imports Aldenor.Qt
Imports Aldenor.Qt.UI.Node
Imports Xunit

Public Class FormTests
  <Fact>
  Public Sub AClickThatLeavesNoEmailSelectedShowsNothing()
    Using tab As New VeltaLiaTabPageUctEmails
      Dim lv As ListView = CType(GetType(VeltaLiaTabPageUctEmails).GetProperty("lvEmails", BindingFlags.Instance Or BindingFlags.NonPublic).GetValue(tab), ListView)
      lv.Items.Add("Site visit")
      ' A Ctrl+click on the only selected item clears the selection and still raises the click.
      GetType(VeltaLiaTabPageUctEmails).GetMethod("lvEmails_MouseClick", BindingFlags.Instance Or BindingFlags.NonPublic).Invoke(tab, New Object() {lv, New MouseEventArgs(MouseButtons.Left, 1, 5, 5, 0)})
      Assert.Null(tab.ActiveEmail)
    End Using
  End Sub
End Class
