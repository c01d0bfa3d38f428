Imports Aldenor.Qt.Node.Projects

Namespace Projects
    ''' <summary>
    ''' The template a new project starts from: the server projects marked as new-project templates of the chosen type.
    ''' "(None)" makes an empty project; a template is duplicated as the new project (ProjectIdToDuplicate).
    ''' </summary>
    Partial Public Class VeltaLiaFormNewProject
        Friend WithEvents cbxTemplate As New ComboBox
        Private mvarServerProjects As VeltaLiaProjectList

        ''' <summary>The server project to copy; 0 when no template is chosen.</summary>
        Public ReadOnly Property ProjectIdToDuplicate As Integer
            Get
                Dim qtTemplate As VeltaLiaProject = TryCast(cbxTemplate.SelectedItem, VeltaLiaProject)
                Return If(qtTemplate Is Nothing, 0, qtTemplate.ProjectID)
            End Get
        End Property

        ''' <summary>The chosen template's name; empty when none is chosen.</summary>
        Public ReadOnly Property TemplateName As String
            Get
                Dim qtTemplate As VeltaLiaProject = TryCast(cbxTemplate.SelectedItem, VeltaLiaProject)
                Return If(qtTemplate Is Nothing, String.Empty, qtTemplate.ProjectName)
            End Get
        End Property

        Private Sub VeltaLiaFormNewProject_Templates_Load(sender As Object, e As EventArgs) Handles MyBase.Load
            Dim lblTemplate As New Label With {.Text = "Template:", .AutoSize = True, .Location = New Point(55, 93)}
            cbxTemplate.DropDownStyle = ComboBoxStyle.DropDownList
            cbxTemplate.DisplayMember = "ProjectName"
            cbxTemplate.SetBounds(112, 90, 150, 21)
            GroupBox1.Controls.AddRange(New Control() {lblTemplate, cbxTemplate})
            Dim strError As String = String.Empty
            If VeltaLiaGlobals.Current.NetworkAvailable(False) Then mvarServerProjects = VeltaLiaProjectList.GetServerProjectList(strError)
            FillTemplates()
        End Sub

        Private Sub cbxProjectType_Templates_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cbxProjectType.SelectedIndexChanged
            FillTemplates()
        End Sub

        Private Sub FillTemplates()
            cbxTemplate.Items.Clear()
            cbxTemplate.Items.Add("(None)")
            If mvarServerProjects IsNot Nothing AndAlso cbxProjectType.SelectedItem IsNot Nothing Then
                For Each qtProject As VeltaLiaProject In mvarServerProjects
                    If qtProject.IsNewProjectTemplate AndAlso qtProject.ProjectType = SelectedProjectType Then cbxTemplate.Items.Add(qtProject)
                Next
            End If
            cbxTemplate.SelectedIndex = 0
        End Sub
    End Class
End Namespace
