Option Strict On
Option Explicit On

Imports Microsoft.VisualBasic.PowerPacks
Imports Aldenor.Data
Imports Aldenor.DataCs
Imports Aldenor.Util
Imports Aldenor.Util.EventManager
Imports Aldenor.Util.Io
Imports Aldenor.Util.String
Imports Aldenor.Qt.Attribute
Imports Aldenor.Qt.Containers
Imports Aldenor.Qt.Devices
Imports Aldenor.Qt.Graphics
Imports Aldenor.Qt.Node
Imports Aldenor.Qt.Node.Graph
Imports Aldenor.Qt.Node.Containers
Imports Aldenor.Qt.Node.Devices
Imports Aldenor.Qt.Node.Devices.Niagara
Imports Aldenor.Qt.Node.Reports
Imports Aldenor.Qt.UI.Graphics
Imports Aldenor.Qt.UI.Graphics.Containers
Imports Aldenor.Qt.UI.Graphics.Devices
Imports Aldenor.Qt.UI.Graphics.Flowchart
Imports Aldenor.Qt.UI.Graphics.Tree
Imports Aldenor.Qt.UI.Animation
Imports Aldenor.Qt.Referencing

Imports Aldenor.Qt.UI.Application
Imports Aldenor.Qt.Graphics.Points
Imports Aldenor.Qt.Node.Objects
Imports Aldenor.Qt.UI.Graphics.Objects
Imports Excel = Microsoft.Office.Interop.Excel

Namespace Compiler
Partial Public Class VeltaLiaFormCompilerNw8k
    Inherits System.Windows.Forms.Form

#Region "Constructor & initialization"
    ''' <summary>
    ''' Clear the container's reference to this form, so it no longer points at a closed form.
    ''' </summary>
    Private Sub VeltaLiaFormNw8kCompiler_FormClosed(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed
        'Let the childnode know that the form is closed.
        PmcContainer.FormNw8kCompiler = Nothing
        RemoveHandler VeltaLiaGlobals.Current.IStudioForm.ProjectClosing, AddressOf StudioForm_ProjectClosing
        RemoveHandler VeltaLiaGlobals.Current.IStudioForm.ProjectClosed, AddressOf StudioForm_ProjectClosed
    End Sub

    Private Sub frmVeltaLiaFormNw8kCompiler_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' The object-parameter tab is taken out of TabControl1 on every load. Its controls still
        ' exist, but the user never sees them.
        TabControl1.TabPages.Remove(tbpObjectParameters)
    End Sub
    ''' <summary>
    ''' qtn must not be Nothing, because its Name is read straight away. QtNode is set before any of
    ''' the steps below run.
    ''' </summary>
    Public Sub Initialize(ByVal qtn As VeltaLiaGraphNode)
        QtNode = qtn
        ' A node named "AHU1" gives the title "AHU1 - Aldenor Studio".
        Text = qtn.Name.Value & " - Aldenor Studio"

        'Set the icon
        Icon = VeltaLiaGlobals.Current.StudioForm.Icon

        ' These project handlers are removed again when the form closes.
        AddHandler VeltaLiaGlobals.Current.IStudioForm.ProjectClosing, AddressOf StudioForm_ProjectClosing
        AddHandler VeltaLiaGlobals.Current.IStudioForm.ProjectClosed, AddressOf StudioForm_ProjectClosed

        'Set the flowchart
        shpContainer = New ShapeContainer
        ' The shape container is put into the panel before LoadFlowchart is called.
        pnlFlowchart.Controls.Add(shpContainer)
        LoadFlowchart()

        'Populate the release list (list of Niagara releases for which we can create a project.)
        Dim boolNiagaraInstalled As Boolean
        ' The third argument returns whether Niagara is installed, and the result is copied to
        ' NiagaraInstalled afterwards. The release list is filled from the last release chosen on
        ' the Niagara backup tab.
        VeltaLiaNiagaraStationManager.PopulateNiagaraReleaseList(Me.cbxRelease, VeltaLiaTabPageUctNiagaraBackup.LastSelectedRelease, boolNiagaraInstalled)
        NiagaraInstalled = boolNiagaraInstalled

        'Populate the ProjectTemplateName combobox.
        PopulateProjectTemplateCombobox()

        'Set the project type based on the nodes contained in this node.
        SetProjectType()

        ' SetProjectType can leave the type Unknown. It is then forced to Full and the flowchart
        ' is loaded a second time, because the first load ran before the type was settled.
        If PmcContainer.PmcProjectType.Value = VeltaLiaPmcProjectType.Unknown Then
            'Default to full
            PmcContainer.PmcProjectType.Value = VeltaLiaPmcProjectType.Full
            LoadFlowchart()
        End If


        'Populate the report device list
        PopulateGcmReportDeviceList()

        ' This runs last, so control states reflect the final release, template, project type and
        ' device list.
        EnableDisableControls()
    End Sub

#End Region

End Class
End Namespace
