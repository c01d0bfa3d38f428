' Tests project group trees. Deleting a group must empty its own child list and remove it from its
' parent. With LocalOnly set, the groups must load from ProjectGroups.xml in the application
' folder. The constructor sets the application path and creates the shared globals object if none
' exists yet.
Imports System.Xml
Imports Aldenor.IO
Imports Aldenor.Qt
Imports Aldenor.Qt.Node.Projects
Imports Xunit

Public Class ProjectGroupTests
  Public Sub New()
    SwFile.ApplicationPathSet(AppDomain.CurrentDomain.BaseDirectory)
    If VeltaLiaGlobals.Current Is Nothing Then VeltaLiaGlobals.Current = New VeltaLiaGlobals()
  End Sub

  <Fact>
  Public Sub DeletingAGroupDeletesAllItsSubgroups()
    Dim grpParent As New VeltaLiaProjectGroup With {.GroupId = -5101, .GroupName = "Sites"}
    For Each strName As String In {"North", "South", "East"}
      ' All three children share GroupId -5102, so deleting them must not depend on ids being
      ' distinct.
      grpParent.AddChildGroup(New VeltaLiaProjectGroup With {.GroupId = -5102, .GroupName = strName})
    Next
    Dim grpRoot As New VeltaLiaProjectGroup
    grpRoot.AddChildGroup(grpParent)

    grpParent.DeleteGroup()

    Assert.Empty(grpParent.ChildGroups)
    Assert.Empty(grpRoot.ChildGroups)
  End Sub

  <Fact>
  Public Sub OfflineTheLocalCopyOfTheGroupsIsRead()
    ' The current LocalOnly flag is saved so Finally can restore the shared globals for later
    ' tests.
    Dim boolLocalOnly As Boolean = VeltaLiaGlobals.Current.LocalOnly
    Dim strLocalCopy As String = SwFile.ApplicationPathWithTrailingSlash() & "ProjectGroups.xml"
    ' One top group with one child nested under ChildGroups. The child's ParentGroupId of 7
    ' matches the parent's GroupId.
    System.IO.File.WriteAllText(strLocalCopy,
      "<ProjectGroups><ProjectGroup GroupId=""7"" GroupName=""Sites"" ParentGroupId=""0"" DisplayOrder=""0"">" &
      "<MemberProjects /><ChildGroups><ProjectGroup GroupId=""8"" GroupName=""North"" ParentGroupId=""7"" DisplayOrder=""0"" /></ChildGroups>" &
      "</ProjectGroup></ProjectGroups>")
    Try
      VeltaLiaGlobals.Current.LocalOnly = True
      Dim listGroups As VeltaLiaProjectGroupList = VeltaLiaProjectGroup.LoadGroupsFromXml(New VeltaLiaProjectList)
      Assert.Equal({"Sites"}, listGroups.Select(Function(g) g.GroupName).ToArray())
      Assert.Equal({"North"}, listGroups(0).ChildGroups.Select(Function(g) g.GroupName).ToArray())
    Finally
      VeltaLiaGlobals.Current.LocalOnly = boolLocalOnly
      System.IO.File.Delete(strLocalCopy)
    End Try
  End Sub
End Class
