Imports Aldenor.Office
Imports Aldenor.Qt.Pz

' Designer Suite windows and helpers the studio's Tools and Developer menus open.

Public Class VeltaLiaDsVisioDrawing
    ''' <summary>Puts the Designer Suite stencil folder into Visio's stencil path.</summary>
    Public Shared Sub UpdateVisioStencilPathForDs()
        SwVisioApplication.AddStencilPathToList(VeltaLiaGlobals.Current.DsStencilsPath(False))
    End Sub
End Class

''' <summary>Shown while the valve browser loads; it closes only once AllowClose is set.</summary>
Public Class VeltaLiaFormDsPartFindValveSplashScreen
    Inherits Form

    Public Property AllowClose As Boolean

    Public Sub New()
        Me.Text = "Loading Valves and Assemblies..."
        Me.Size = New Size(320, 80)
        Me.StartPosition = FormStartPosition.CenterScreen
        Me.ControlBox = False
    End Sub

    Private Sub Me_FormClosing(sender As Object, e As FormClosingEventArgs) Handles Me.FormClosing
        If Not AllowClose AndAlso e.CloseReason = CloseReason.UserClosing Then e.Cancel = True
    End Sub
End Class

Public Class VeltaLiaDsExtPropShapeUtilities
    Inherits VeltaLiaFormStudioTool
    Public Sub New()
        Me.Text = "Extended Property Shape Utilities"
    End Sub
End Class

Public Class VeltaLiaDsConstellationShapeUtilities
    Inherits VeltaLiaFormStudioTool
    Public Sub New()
        Me.Text = "Constellation Shape Utilities"
    End Sub
End Class

Public Class VeltaLiaDsActuatorShapeUtilities
    Inherits VeltaLiaFormStudioTool
    Public Sub New()
        Me.Text = "Actuator Shape Utilities"
    End Sub
End Class

''' <summary>The estimate model templates in the estimate model folder; each can be offered for new projects or not.</summary>
Public Class VeltaLiaUctEstimateModelTemplates
    Inherits UserControl

    Private Const SECTION As String = "Estimate Templates"
    Private WithEvents clbTemplates As New CheckedListBox

    Public Sub New()
        clbTemplates.Dock = DockStyle.Fill
        clbTemplates.CheckOnClick = True
        Me.Controls.Add(clbTemplates)
    End Sub

    Public Sub Initialize(boolReadOnly As Boolean)
        clbTemplates.Items.Clear()
        For Each strFile As String In Aldenor.IO.SwDirectory.DirectoryGetFilesAsList(VeltaLiaGlobals.Current.EstimateModelPath(True), "", "")
            Dim strName As String = Global.System.IO.Path.GetFileName(strFile)
            clbTemplates.Items.Add(strName, VeltaLiaGlobals.Current.IniFile.ReadBoolean(SECTION, strName, True))
        Next
        clbTemplates.Enabled = Not boolReadOnly
    End Sub

    Public Sub SaveChanges()
        For intI As Integer = 0 To clbTemplates.Items.Count - 1
            VeltaLiaGlobals.Current.IniFile.WriteEntry(SECTION, clbTemplates.Items(intI).ToString, clbTemplates.GetItemChecked(intI).ToString)
        Next
    End Sub
End Class
