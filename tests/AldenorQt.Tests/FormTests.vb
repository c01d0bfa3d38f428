' Tests of form and tree view behaviour that call handlers and helpers directly on controls
' created in code, without showing a window. The e-mail tab test reaches a non-public list view
' and click handler by reflection; the tree tests drive a VeltaLiaTreeViewManager around a fresh,
' empty tree, and the table test checks how CompareDataTables reports differences by key.
Imports System.Data
Imports System.Reflection
Imports System.Windows.Forms
Imports Aldenor.Qt
Imports Aldenor.Qt.UI.Node
Imports Xunit

Public Class FormTests
  <Fact>
  Public Sub AClickThatLeavesNoEmailSelectedShowsNothing()
    Using tab As New VeltaLiaTabPageUctEmails
      ' The list view is a non-public property, so it is fetched by reflection.
      Dim lv As ListView = CType(GetType(VeltaLiaTabPageUctEmails).GetProperty("lvEmails", BindingFlags.Instance Or BindingFlags.NonPublic).GetValue(tab), ListView)
      ' The item is added but never selected, so after the click no e-mail is selected.
      lv.Items.Add("Site visit")
      ' A Ctrl+click on the only selected item clears the selection and still raises the click.
      GetType(VeltaLiaTabPageUctEmails).GetMethod("lvEmails_MouseClick", BindingFlags.Instance Or BindingFlags.NonPublic).Invoke(tab, New Object() {lv, New MouseEventArgs(MouseButtons.Left, 1, 5, 5, 0)})
      ' With no item selected, the click must leave ActiveEmail as Nothing.
      Assert.Null(tab.ActiveEmail)
    End Using
  End Sub

  <Fact>
  Public Sub TableCompareMatchesRowsByKey()
    Dim dtOriginal As New DataTable, dtCache As New DataTable
    For Each dt As DataTable In {dtOriginal, dtCache}
      dt.Columns.Add("MfgPartNumber", GetType(String))
      dt.Columns.Add("Description", GetType(String))
    Next
    dtOriginal.Rows.Add("VA-1", "Valve")
    dtOriginal.Rows.Add("VA-2", "Damper")
    dtOriginal.Rows.Add("VA-4", "Sensor")
    dtCache.Rows.Add("VA-1", "Valve")
    dtCache.Rows.Add("VA-3", "Relay")
    dtCache.Rows.Add("VA-4", "Sensor")

    ' Rows are matched on MfgPartNumber, and strings are trimmed before comparing.
    Dim smc As Aldenor.Types.SwMessageCollection = VeltaLiaFormPartsDatabaseTest1.CompareDataTables(dtOriginal, dtCache,
      "MfgPartNumber", New List(Of String) From {"MfgPartNumber", "Description"}, New List(Of String), Aldenor.Data.SwDataRow.CompareValuesFlags.TrimStringsBeforeComparing)
    ' Only VA-2, which exists only in the first table, is reported; VA-3, which exists only in the
    ' second, is not, and VA-1 and VA-4 match.
    Assert.Equal({"KEY=VA-2::No row with this key in the second table"}, smc.Select(Function(m) m.Message).ToArray())
  End Sub

  <Fact>
  Public Sub ANodeTheGraphCannotCreateReturnsItsError()
    Dim xmlDoc As New System.Xml.XmlDocument
    ' The master names a class that does not exist, so no node can be created from it.
    xmlDoc.LoadXml("<Master Name=""Pump""><MasterInfo ClassName=""NoSuchNode"" /></Master>")
    Dim master As New Aldenor.Qt.Node.Stencils.VeltaLiaStencilMaster(xmlDoc.DocumentElement)
    Using tv As New Aldenor.Qt.UI.Tree.VeltaLiaTreeView
      Dim manager As New Aldenor.Qt.UI.Tree.VeltaLiaTreeViewManager(tv)
      manager.CurrentGraph = New Aldenor.Qt.Node.Projects.VeltaLiaProjectGraph(Nothing)
      ' The error names the class and ends in ": " with nothing after it.
      Assert.Equal("Unable to create an instance of 'NoSuchNode': ", manager.CreateNewNode(Nothing, master))
    End Using
  End Sub

  <Fact>
  Public Sub AFileDraggedOverBlankTreeSpaceIsNotOfferedForDrop()
    Using tv As New Aldenor.Qt.UI.Tree.VeltaLiaTreeView
      Dim manager As New Aldenor.Qt.UI.Tree.VeltaLiaTreeViewManager(tv)
      ' The tree holds no nodes, so the point (5, 50) lies over blank space; it is turned into
      ' screen coordinates because drag events carry screen positions.
      Dim pt As System.Drawing.Point = tv.PointToScreen(New System.Drawing.Point(5, 50))
      Dim e As New DragEventArgs(New DataObject(DataFormats.FileDrop, New String() {"/tmp/Site visit.txt"}), 0, pt.X, pt.Y, DragDropEffects.All, DragDropEffects.None)
      manager.tvManagedTree_DragOver(tv, e)
      ' Over blank space the drop must be refused, leaving the effect at None.
      Assert.Equal(DragDropEffects.None, e.Effect)
    End Using
  End Sub

  <Fact>
  Public Sub DeleteWithNoNodeSelectedDeletesNothing()
    ' A timer on the UI thread still ticks while a modal message box runs its message loop; every
    ' 300 ms it clicks OK on any open message box, so a confirmation cannot block the test.
    Using tv As New Aldenor.Qt.UI.Tree.VeltaLiaTreeView, tmr As New Timer With {.Interval = 300}
      ' A confirmation, if one is asked, is answered OK.
      AddHandler tmr.Tick, Sub() Application.OpenForms.Cast(Of Form).Where(Function(f) f.GetType().Name = "MessageBoxForm").ToList().ForEach(Sub(f) f.Controls.OfType(Of Button).First(Function(b) b.Text.Replace("&", "") = "OK").PerformClick())
      tmr.Start()
      ' With no node selected the delete reports no error and removes nothing.
      Assert.Equal("", New Aldenor.Qt.UI.Tree.VeltaLiaTreeViewManager(tv).PerformDelete())
    End Using
  End Sub
End Class
