' A dialog that gathers the details of a new project: its type, its name, a primary field whose
' meaning depends on the type, and a project manager. Initialize must run first. It builds a list
' of icons, one per type, fills the owner-drawn type combo box and selects the first entry. After
' that, each change of selection relabels the fields and shows or hides them. The caller reads the
' entered values through the read-only properties once the dialog closes with OK.
Imports System.Windows.Forms
Imports Aldenor.Qt.Node.Projects
Imports Aldenor.Types
Imports Aldenor.Windows.Forms
Imports Aldenor.Drawing

Namespace Projects
Public Class VeltaLiaFormNewProject

    Private mvarImages As ImageList
    ''' <summary>
    ''' Maps each project type to a base image name. Initialize uses it to find the source bitmaps,
    ''' and DrawItem uses it to find each row's icon.
    ''' </summary>
    Private mvarImageNameFromProjectType As New Dictionary(Of VeltaLiaProjectType, String)

#Region "Public Properties"

    Public Property ImageNameFromProjectType() As Dictionary(Of VeltaLiaProjectType, String)
        Get
            Return mvarImageNameFromProjectType
        End Get
        Set(ByVal value As Dictionary(Of VeltaLiaProjectType, String))
            mvarImageNameFromProjectType = value
        End Set
    End Property

    Public Property Images() As ImageList
        Get
            Return mvarImages
        End Get
        Set(ByVal value As ImageList)
            mvarImages = value
        End Set
    End Property

    ''' <summary>
    ''' Gets / Sets the project type that is currently selected in the UI
    ''' </summary>
    Public Property SelectedProjectType() As VeltaLiaProjectType
        Get
            ' This casts the selected item without checking it first, so it needs an item to be
            ' selected. Initialize guarantees that by selecting index 0.
            Return CType(CType(cbxProjectType.SelectedItem, SwListBoxItem).ValueInteger, VeltaLiaProjectType)
        End Get
        Set(ByVal value As VeltaLiaProjectType)

            ' This is a linear search by integer value. If no item matches, the current selection
            ' stays unchanged.
            For Each objListBoxItem As SwListBoxItem In cbxProjectType.Items

                If objListBoxItem.ValueInteger = value Then
                    cbxProjectType.SelectedItem = objListBoxItem
                    Exit For
                End If
            Next
        End Set
    End Property

    Public ReadOnly Property ProjectName() As String
        Get
            Return txtProjectName.Text
        End Get
    End Property


    ''' <summary>
    ''' CustomerName, JobNumber and QuoteNumber all return the same text box. Which one is
    ''' meaningful depends on the selected type, which is also what sets the box's label.
    ''' </summary>
    Public ReadOnly Property CustomerName() As String
        Get
            Return txtPrimaryField.Text
        End Get
    End Property

    Public ReadOnly Property JobNumber() As String
        Get
            Return txtPrimaryField.Text
        End Get
    End Property

    Public ReadOnly Property QuoteNumber() As String
        Get
            Return txtPrimaryField.Text
        End Get
    End Property


    Public ReadOnly Property ProjectManager() As String
        Get
            Return txtProjectManager.Text
        End Get
    End Property

#End Region


#Region "Public Methods"

    ''' <summary>
    ''' Initializes the dialog 
    ''' </summary>
    Public Sub Initialize(ByVal imgs As ImageList)
        ' Dictionary.Add throws on a duplicate key, so Initialize can run only once per form. It
        ' must run before the form is shown, because Load and DrawItem need the items and images
        ' it creates.
        ImageNameFromProjectType.Add(VeltaLiaProjectType.CustomerSite, "CustomerSite")
        ImageNameFromProjectType.Add(VeltaLiaProjectType.Job, "Job")
        ImageNameFromProjectType.Add(VeltaLiaProjectType.Estimate, "Estimate")
        ImageNameFromProjectType.Add(VeltaLiaProjectType.Library, "Library")

        Dim imgList As New ImageList
        imgList.ColorDepth = ColorDepth.Depth24Bit

        For Each strImageName As String In ImageNameFromProjectType.Values
            ' For example, Job maps to "Job", so the bitmap "Job_Normal" is read from the supplied
            ' list, made transparent, and stored under "Job_T". The supplied list must hold a
            ' "_Normal" entry for every type.
            imgList.Images.Add(strImageName & "_T", SwImage.MakeTransparent(CType(imgs.Images.Item(strImageName & "_Normal"), Bitmap)))
        Next

        Images = imgList
        cbxProjectType.ItemHeight = 18
        Me.AddProjectType(VeltaLiaProjectType.CustomerSite)
        Me.AddProjectType(VeltaLiaProjectType.Job)
        Me.AddProjectType(VeltaLiaProjectType.Estimate)
        Me.AddProjectType(VeltaLiaProjectType.Library)
        ' Selecting index 0 picks CustomerSite and raises SelectedIndexChanged, so the fields are
        ' configured before Load configures them again.
        Me.cbxProjectType.SelectedIndex = 0

    End Sub

#End Region

#Region "Protected Methods"

    ''' <summary>
    ''' Adds an item to the Project Type control
    ''' </summary>
    ''' <param name="intProjectType">The project type to be added</param>
    Protected Sub AddProjectType(ByVal intProjectType As VeltaLiaProjectType)
        ' The stored value is the enum's integer. SelectedProjectType, ConfigureProjectDetails and
        ' DrawItem cast it back to the type.
        Me.cbxProjectType.Items.Add(New SwListBoxItem(SwString.StrUncram(intProjectType.ToString), intProjectType))
    End Sub

    ''' <summary>
    ''' Configures the project details based upon the project type selected
    ''' </summary>
    Protected Sub ConfigureProjectDetails()

        Dim intProjectType As VeltaLiaProjectType = CType(CType(cbxProjectType.SelectedItem, SwListBoxItem).ValueInteger, VeltaLiaProjectType)
        Select Case intProjectType
            Case VeltaLiaProjectType.CustomerSite
                lblPrimaryField.Text = "Customer Name:"
            Case VeltaLiaProjectType.Job
                lblPrimaryField.Text = "Job Number:"
            Case VeltaLiaProjectType.Estimate
                lblPrimaryField.Text = "Quote Number:"
            ' Library leaves the label text unchanged, because the primary field is hidden below
            ' in that case.
            Case VeltaLiaProjectType.Library
        End Select

        ' The manager field is shown only for Job. For example, Estimate shows the primary field
        ' labelled "Quote Number:" and hides the manager field.
        lblProjectManager.Visible = intProjectType = VeltaLiaProjectType.Job
        txtProjectManager.Visible = lblProjectManager.Visible

        lblPrimaryField.Visible = intProjectType <> VeltaLiaProjectType.Library
        txtPrimaryField.Visible = lblPrimaryField.Visible

    End Sub

#End Region

    Private Sub cbxProjectType_SelectedIndexChanged(ByVal sender As Object, ByVal e As EventArgs) Handles cbxProjectType.SelectedIndexChanged

        ConfigureProjectDetails()

    End Sub

    Private Sub btnCreate_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnCreate.Click

        ' Only an empty name is rejected, so whitespace passes. On rejection the dialog stays open
        ' with no DialogResult set.
        If txtProjectName.Text = String.Empty Then
            MessageBox.Show("Please Enter a Project Name")
            Exit Sub
        End If

        Me.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.Close()
    End Sub

    Private Sub VeltaLiaFormNewProject_Load(ByVal sender As Object, ByVal e As EventArgs) Handles MyBase.Load

        ConfigureProjectDetails()

    End Sub

    Private Sub cbxProjectType_DrawItem(ByVal sender As Object, ByVal e As DrawItemEventArgs) Handles cbxProjectType.DrawItem

        If e.Index = -1 Then Exit Sub

        Dim intProjectType As VeltaLiaProjectType
        Dim objListItem As SwListBoxItem

        objListItem = CType(cbxProjectType.Items.Item(e.Index), SwListBoxItem)
        intProjectType = CType(objListItem.ValueInteger, VeltaLiaProjectType)

        e.DrawBackground()
        e.DrawFocusRectangle()

        ' The icon is looked up as the base name plus "_T", the key Initialize stored. The text
        ' starts 18 pixels in, which leaves room for the icon and matches the item height of 18.
        e.Graphics.DrawImage(Images.Images.Item(ImageNameFromProjectType.Item(intProjectType) & "_T"), e.Bounds.Left + 1, e.Bounds.Top + 1)
        Using objBrush As New SolidBrush(e.ForeColor)
            e.Graphics.DrawString(objListItem.DisplayText, cbxProjectType.Font, objBrush, e.Bounds.Left + 18, e.Bounds.Top + 2)
        End Using

        If (e.State And DrawItemState.Selected) = DrawItemState.HotLight Then
            Dim objBackColor As Object = e.BackColor
        End If


    End Sub

    Private Sub btnCancel_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnCancel.Click
        Me.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.Close()
    End Sub
End Class
End Namespace
