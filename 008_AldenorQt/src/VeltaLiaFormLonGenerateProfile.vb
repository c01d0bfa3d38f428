' Builds a Lon profile CSV for a Lon device from the matching shadow object in its parent Niagara
' station. Initialize stores the root node, hooks the studio's project closing events and looks up
' the shadow object XML by the device's swid. The generate button is enabled when that lookup
' succeeds. Clicking it parses the stored XML into a profile, writes the CSV into the device's
' managed files and shows the collected messages in a viewer. The handlers attached in Initialize
' are detached when the form closes.
Imports Aldenor.IO
Imports Aldenor.Types
Imports Aldenor.Qt.UI.Application
Imports Aldenor.Qt.Node.Graph
Imports Aldenor.Qt.Node.Devices.Lon.Snvt
Imports Aldenor.Qt.Node.Devices.Niagara
Imports Aldenor.Qt.Node.Devices.Lon

Public Class VeltaLiaFormLonGenerateProfile

  ' *****************************************************************************
  ' Declarations
  ' *****************************************************************************

  Private mvarRootNode As VeltaLiaGraphNode
  ''' <summary>
  ''' Set by LoadNiagaraParameters and read by the generate click handler, so it stays Nothing
  ''' whenever the lookup failed.
  ''' </summary>
  Private mvarLonShadowObjectXml As System.Xml.XmlElement

  ' *****************************************************************************
  ' Properties
  ' *****************************************************************************
  Public Property RootNode() As VeltaLiaGraphNode
    Get
      Return mvarRootNode
    End Get
    Set(ByVal value As VeltaLiaGraphNode)
      mvarRootNode = value
    End Set
  End Property

  Public ReadOnly Property LonDevice() As VeltaLiaLonDeviceNode
    Get
      ' Derived on every access from RootNode through two casts, so RootNode must already be set
      ' by Initialize before this is read.
      Return RootNode.CastToDeviceNode.CastToLonDevice
    End Get
  End Property

  Public Property LonShadowObjectXml() As System.Xml.XmlElement
    Get
      Return mvarLonShadowObjectXml
    End Get
    Set(ByVal value As System.Xml.XmlElement)
      mvarLonShadowObjectXml = value
    End Set
  End Property

  ' *****************************************************************************
  ' Methods
  ' *****************************************************************************

#Region "Form Load / Initialize"

  Public Sub Initialize(ByVal qt As VeltaLiaGraphNode)
    ' Must be assigned before LoadNiagaraParameters runs, because that function reads LonDevice,
    ' which depends on RootNode.
    RootNode = qt
    Me.Icon = VeltaLiaGlobals.Current.StudioForm.Icon

    ' Closing the project closes this form; the FormClosed handler removes both handlers so the
    ' global studio form stops calling into a closed form.
    AddHandler VeltaLiaGlobals.Current.IStudioForm.ProjectClosing, AddressOf StudioForm_ProjectClosing
    AddHandler VeltaLiaGlobals.Current.IStudioForm.ProjectClosed, AddressOf StudioForm_ProjectClosed

    If LoadNiagaraParameters() Then
      btnGenerateFromNiagaraShadowObject.Enabled = True
    End If

  End Sub

  Private Sub StudioForm_ProjectClosing(ByVal sender As System.Object, ByVal e As System.Windows.Forms.FormClosingEventArgs)
    Me.Close()
  End Sub

  Private Sub StudioForm_ProjectClosed(ByVal sender As System.Object, ByVal e As System.Windows.Forms.FormClosedEventArgs)

  End Sub

  Private Sub VeltaLiaFormLonGenerateProfile_FormClosed(ByVal sender As System.Object, ByVal e As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed
    RemoveHandler VeltaLiaGlobals.Current.IStudioForm.ProjectClosing, AddressOf StudioForm_ProjectClosing
    RemoveHandler VeltaLiaGlobals.Current.IStudioForm.ProjectClosed, AddressOf StudioForm_ProjectClosed
  End Sub

#End Region

#Region "Generate from Niagara Station"

  ''' <summary>
  ''' Returns True only when the shadow object is found. Every failure writes an ERROR text into the
  ''' class box instead of raising, and leaves LonShadowObjectXml unset.
  ''' </summary>
  Private Function LoadNiagaraParameters() As Boolean
    Dim msg As String = String.Empty
    Dim shadowObjectXml As System.Xml.XmlElement

    txtShadowObjectSwid.Text = LonDevice.NiagaraSwid.Value

    Dim d As VeltaLiaNiagaraDeviceNode = LonDevice.GetParentNiagaraDevice
    If d Is Nothing Then
      txtShadowObjectClass.Text = "ERROR: Cannot find parent UNC device."
      Return False
    End If

    ' Load station if not loaded
    If Not d.StationManager.IsLoaded Then
      ' LoadStation reports failure through a non-empty message string rather than an exception.
      msg = d.StationManager.LoadStation("config.xml")
      If msg <> String.Empty Then
        txtShadowObjectClass.Text = "ERROR: Unable to load station: " & msg
        Return False
      End If
    End If

    ' Find Lon Shadow Object
    shadowObjectXml = d.StationManager.FindNodeBySwid(LonDevice.NiagaraSwid.Value)
    If shadowObjectXml Is Nothing Then
      txtShadowObjectClass.Text = "ERROR: Unable to find device at that swid"
      Return False
    Else
      ' On success, the class box shows the class of the shadow object that the generate button
      ' will parse.
      txtShadowObjectClass.Text = VeltaLiaNiagaraXmlFile.Node.GetClass(shadowObjectXml)
      LonShadowObjectXml = shadowObjectXml
      Return True
    End If

  End Function

  Private Sub btnGenerateFromNiagaraShadowObject_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnGenerateFromNiagaraShadowObject.Click
    Dim viewer As VeltaLiaMessageCollectionViewer
    Dim mc As SwMessageCollection
    Dim profile As VeltaLiaLonProfile
    Dim fileName As String
    Dim msg As String = String.Empty

    profile = New VeltaLiaLonProfile

    ' Load Profile from Niagara
    mc = profile.LoadFromNiagaraDynamicDevice(LonShadowObjectXml)
    ' When loading reports errors, no file is written, but the messages still reach the viewer
    ' below.
    If mc.ErrorCount > 0 Then
      ' Errors loading
    Else
      ' Save file
      fileName = LonDevice.FileManager.GetNodeManagedFile(LonDevice.Name.Value & " Lon Profile.csv", True)
      msg = SwFile.FileWriteAll(fileName, profile.ToCsvString)
      If msg <> String.Empty Then
        mc.AddMessage("Unable to save Profile: " & msg, SwMessageType.ssErrorMessage, 0, 0)
      Else
        ' Write all messages to the screen
        mc.AddList(profile.GetNvListAsMessageCollection, 1)
        mc.AddBlankMessage()
        mc.AddMessage("Profile saved to '" & SwFile.FileSpecFileName(fileName) & "'", SwMessageType.ssInformationMessage, 0, 0)

        ' Refresh File Manager
        LonDevice.FileManager.RefreshList()
      End If
    End If

    ' Reached on every path, so load errors, save errors and success are all reported in the same
    ' viewer.
    viewer = New VeltaLiaMessageCollectionViewer
    viewer.Initialize(mc, "Generate Lon Profile", VeltaLiaGlobals.Current.StudioForm.Icon, False, False)
    viewer.Width += 300
    viewer.Show()

  End Sub


#End Region

End Class
