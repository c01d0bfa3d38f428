' The tests share the fixture's one Studio. They click menu items through Click, which closes the
' windows a click opened and returns their type names, and they read control state through OnUi on
' the UI thread. Tests that toggle a setting click twice, so the shared Studio is left as they
' found it.
Imports System.Drawing
Imports System.IO
Imports System.Reflection
Imports System.Windows.Forms
Imports Aldenor.Qt
Imports Xunit

''' <summary>Each menu area of frmStudio: a click reaches its handler, which runs through the Studio's own classes.</summary>
<Collection("Studio")>
Public Class StudioMenuTests

    Private ReadOnly S As StudioFixture

    Public Sub New(fixture As StudioFixture)
        S = fixture
    End Sub

    <Fact>
    Public Sub File_LicenceOpensTheLicenceDialog_AndTheLicenceCheckKeepsProjectsClosed()
        ' InvalidLicense is True only if the fixture's licence check failed, so this test depends
        ' on how the fixture started.
        Assert.True(VeltaLiaGlobals.Current.InvalidLicense)
        Assert.False(S.OnUi(Function()
                                ' Opening and closing the drop-down lets item states be read as
                                ' they stand after the File menu has been opened.
                                S.Member(Of ToolStripMenuItem)("mnuFile").ShowDropDown()
                                S.Member(Of ToolStripMenuItem)("mnuFile").HideDropDown()
                                Return S.Member(Of ToolStripItem)("mnuFileOpenProject").Enabled
                            End Function))
        Assert.Contains("VeltaLiaFormClapton", S.Click("mnuFileLicense"))
    End Sub

    <Fact>
    Public Sub View_StatusBarHidesAndShowsTheStatusStrip()
        ' Each read is marshalled to the UI thread.
        Dim fnVisible = Function() S.OnUi(Function() S.Member(Of StatusStrip)("StatusStrip").Visible)
        Dim boolBefore As Boolean = fnVisible()
        S.Click("mnuViewStatusBar")
        Assert.Equal(Not boolBefore, fnVisible())
        Assert.Equal(Not boolBefore, S.OnUi(Function() S.Member(Of ToolStripMenuItem)("mnuViewStatusBar").Checked))
        S.Click("mnuViewStatusBar")
        Assert.Equal(boolBefore, fnVisible())
    End Sub

    <Fact>
    Public Sub Tools_OptionsOpensTheOptionsDialog()
        Assert.Contains("frmStudioOptions", S.Click("mnuToolsOptions"))
    End Sub

    <Fact>
    Public Sub Admin_ServerConfigurationOpensTheServerSettings()
        Assert.Contains("VeltaLiaFormServerConfiguration", S.Click("mnuAdminServerConfiguration"))
    End Sub

    <Fact>
    Public Sub Developer_SystemPropertiesTabTogglesTheSetting()
        Dim boolBefore As Boolean = VeltaLiaGlobals.Current.ShowSystemPropertiesTab
        S.Click("mnuDeveloperToggleShowSystemPropertiesTab")
        Assert.Equal(Not boolBefore, VeltaLiaGlobals.Current.ShowSystemPropertiesTab)
        Assert.Equal(Not boolBefore, S.OnUi(Function() S.Member(Of ToolStripMenuItem)("mnuDeveloperToggleShowSystemPropertiesTab").Checked))
        ' The second click restores the setting for the other tests; its state is not checked
        ' again.
        S.Click("mnuDeveloperToggleShowSystemPropertiesTab")
    End Sub

    <Fact>
    Public Sub Help_AboutShowsTheAboutBox()
        Assert.Contains("frmAbout", S.Click("mnuHelpAbout"))
    End Sub

    <Fact>
    Public Sub TreeIcons_AnIconNarrowerAndTallerThan16IsAddedToTheTreeImages()
        Dim strDir As String = Directory.CreateDirectory(Path.Combine(Path.GetTempPath(), "treeicons-" & Guid.NewGuid.ToString("N"))).FullName
        Try
            ' An 8 by 20 image is narrower and taller than 16, the case the test name covers.
            Using bmp As New Bitmap(8, 20)
                bmp.Save(Path.Combine(strDir, "NarrowTallIcon.png"), Imaging.ImageFormat.Png)
            End Using
            Dim listKeys As List(Of String) = S.OnUi(Function()
                                                         ' The private loader is called on the folder, then
                                                         ' tnilImages is read with GetField, unlike Member's
                                                         ' property lookup; the file is expected under two
                                                         ' keys, its name without extension plus _Normal and
                                                         ' _Selected.
                                                         GetType(Aldenor.Applications.Studio.frmStudio).GetMethod("LoadImagesFromFolder", BindingFlags.Instance Or BindingFlags.NonPublic).Invoke(S.Studio, New Object() {strDir})
                                                         Dim il As ImageList = CType(GetType(Aldenor.Applications.Studio.frmStudio).GetField("tnilImages", BindingFlags.Instance Or BindingFlags.NonPublic).GetValue(S.Studio), ImageList)
                                                         Return il.Images.Keys.Cast(Of String).ToList()
                                                     End Function)
            Assert.Contains("NarrowTallIcon_Normal", listKeys)
            Assert.Contains("NarrowTallIcon_Selected", listKeys)
        Finally
            ' Deleting the folder leaves the two keys in the shared image list.
            Directory.Delete(strDir, True)
        End Try
    End Sub
End Class
