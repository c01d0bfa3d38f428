' Builds, in code, a settings form of indented checkbox and combo-box rows, one row per device
' category key such as "Device.Asd.OnGcm", and uses them to set the display text format of network
' tree nodes. AddControlPair creates each row under a parent, placing it by row count and depth.
' Once all rows exist they are flattened into PairList, which drives loading and saving of the
' "DeviceFormatStrings" INI section and every format lookup. Initialize must run first, because it
' builds the rows before loading values into them. OK recomputes every tree node's format from the
' current rows and then saves; Cancel reloads the saved values and hides.
Option Strict On

Imports Aldenor.IO
Imports Aldenor.Windows.Forms
Imports Aldenor.Qt.Node.Graph
Imports Aldenor.Qt.Node.Devices
Imports Aldenor.Qt.UI.Tree
Imports Aldenor.Qt.Node.Devices.Asd
Imports Aldenor.Qt.Node.Devices.Lon
Imports Aldenor.Qt.Node.Devices.Bacnet
Imports Aldenor.Qt.Node.Projects

Public Class VeltaLiaFormDeviceFormatStrings

#Region " Nested Classes "
    ''' <summary>
    ''' One form row. ClassName is the key used both as the INI entry name and in
    ''' CalculateFormatString lookups. Items holds the offered format strings, whose first element
    ''' is the default. Parent and ChildPairs link rows into a tree.
    ''' </summary>
    Private Class ControlPair
        Public ClassName As String = String.Empty
        Public Checkbox As CheckBox = Nothing
        Public ComboBox As ComboBox = Nothing
        Public Items As String() = Nothing
        Public Parent As ControlPair = Nothing
        Public ChildPairs As ControlPairList = New ControlPairList

        Public Sub New(ByVal strClassName As String, _
                       ByVal chk As CheckBox, _
                       ByVal cbx As ComboBox)

            MyBase.New()
            Me.ClassName = strClassName
            Me.Checkbox = chk
            Me.ComboBox = cbx

        End Sub


        Public Sub New()

            MyBase.New()

        End Sub


        ''' <summary>
        ''' Depth found by counting parents recursively: the hidden root is 0 and its direct
        ''' children are 1. AddControlPair indents by the parent's level plus one.
        ''' </summary>
        Public Function Level() As Integer
            If Me.Parent Is Nothing Then
                Return 0
            Else
                Return Parent.Level() + 1
            End If

        End Function

        ''' <summary>
        ''' The first offered string is the default. Several rows list "" first, so their default is
        ''' empty and RestoreDefaults leaves them unchecked. Rows with no Items also default to
        ''' empty.
        ''' </summary>
        Public Function DefaultFormatString() As String
            If Me.Items Is Nothing Then
                Return String.Empty
            Else
                Return Me.Items(0)
            End If

        End Function

    End Class 'End ControlPair NestedClass

    Private Class ControlPairList
        Inherits List(Of ControlPair)

        ''' <summary>
        ''' Flattens the tree depth-first with each parent before its children, so the result keeps
        ''' on-screen order.
        ''' </summary>
        Public Function GetAllPairs() As ControlPairList
            Dim listRv As ControlPairList = New ControlPairList
            Return GetAllPairs(listRv)

        End Function

        ''' <summary>
        ''' Appends into the list it is given and returns that same list, so the recursive calls
        ''' share one result.
        ''' </summary>
        Public Function GetAllPairs(ByVal listRv As ControlPairList) As ControlPairList
            With Me
                For Each pair As ControlPair In Me
                    listRv.Add(pair)
                    pair.ChildPairs.GetAllPairs(listRv)

                Next pair

            End With

            Return listRv

        End Function

        ''' <summary>
        ''' Compares names case-insensitively and searches only this list's own members, not their
        ''' children. For that reason it is called on the flattened PairList. It returns the first
        ''' match, or Nothing.
        ''' </summary>
        Public Function FindPairByClassName(ByVal strClassName As String) As ControlPair
            With Me
                For Each pair As ControlPair In Me
                    If pair.ClassName.ToLower = strClassName.ToLower Then
                        Return pair
                    End If

                Next pair

            End With

            Return Nothing
        End Function

        ''' <summary>
        ''' Returns the row's text only when the row exists, is checked and has non-empty text;
        ''' otherwise it passes strDefault through. Chaining calls from general to specific keys
        ''' therefore lets each enabled deeper row override the result so far.
        ''' </summary>
        Public Function GetFormatString(ByVal strClassName As String, _
                                        ByVal strDefault As String) As String

            Dim pair As ControlPair = FindPairByClassName(strClassName)

            If pair Is Nothing Then
                Return strDefault

            ElseIf pair.Checkbox.Checked = False Then
                Return strDefault

            ElseIf pair.ComboBox.Text = String.Empty Then
                Return strDefault

            Else
                Return pair.ComboBox.Text

            End If

        End Function

    End Class
#End Region 'End Nested Classes

#Region " Mvar Declarations "
    Private mvarProject As VeltaLiaProject
    ''' <summary>
    ''' Hidden root with no controls; only its ChildPairs appear on the form.
    ''' </summary>
    Private mvarRootPair As ControlPair = New ControlPair()
    Private mvarPairList As ControlPairList
    ''' <summary>
    ''' Number of rows added so far. It sets each new row's vertical slot and the form height.
    ''' </summary>
    Private mvarTotalPairCount As Integer
    ''' <summary>
    ''' Rightmost combo-box edge seen so far, used to size the form's width.
    ''' </summary>
    Private mvarMaxRight As Integer

    ''' <summary>
    ''' Layout constants in pixels.
    ''' </summary>
    Private Const YTOPMARGIN As Integer = 35
    Private Const YBOTTOMMARGIN As Integer = 20
    Private Const YHEIGHT As Integer = 30
    Private Const XLEFTMARGIN As Integer = 10
    Private Const XRIGHTMARGIN As Integer = 20
    Private Const XINDENT As Integer = 25
    Private Const XCOMBOBOXOFFSET As Integer = 2
    Private Const YCOMBOBOXOFFSET As Integer = -1
    Private Const WIDTHCOMBOBOX As Integer = 300

#End Region 'End Mvar Declarations

#Region " Public Properties "
    Public Property Project() As VeltaLiaProject
        Get
            Return mvarProject
        End Get
        Set(ByVal value As VeltaLiaProject)
            mvarProject = value
        End Set
    End Property

    Private Property RootPair() As ControlPair
        Get
            Return mvarRootPair
        End Get
        Set(ByVal value As ControlPair)
            mvarRootPair = value
        End Set
    End Property

    Public Property TotalPairCount() As Integer
        Get
            Return mvarTotalPairCount
        End Get
        Set(ByVal value As Integer)
            mvarTotalPairCount = value
        End Set
    End Property

    Public Property MaxRight() As Integer
        Get
            Return mvarMaxRight
        End Get
        Set(ByVal value As Integer)
            mvarMaxRight = value
        End Set
    End Property

    Private Property PairList() As ControlPairList
        Get
            Return mvarPairList
        End Get
        Set(ByVal value As ControlPairList)
            mvarPairList = value
        End Set
    End Property

#End Region 'End Public Properties

#Region " Public Methods "

    ''' <summary>
    ''' PopulateFormControls must run before loading, because LoadControlPairsFromIniFile iterates
    ''' PairList and PopulateFormControls is what sets it.
    ''' </summary>
    Public Sub Initialize(ByVal qtProject As VeltaLiaProject)

        Me.Icon = VeltaLiaGlobals.Current.StudioForm.Icon
        Me.PopulateFormControls()
        Me.Project = qtProject
        Me.LoadControlPairsFromIniFile(qtProject.IniFile)

    End Sub

#End Region ' End Public Methods

#Region " Private Methods "

    ''' <summary>
    ''' Creates ten rows under the root. The two suffix rows sit at top level beside "Device". With
    ''' ten rows the height is 35 + (10 + 2) * 30 + 20 = 415, leaving two extra row heights below
    ''' the last row.
    ''' </summary>
    Private Sub PopulateFormControls()
        With Me
            Dim pairDevice As ControlPair = _
                    .AddControlPair(.RootPair, "Device", "Devices", New String() {"{PN}"})

            Dim pairDeviceAsd As ControlPair = _
                    .AddControlPair(pairDevice, "Device.Asd", "ASD Devices", New String() {"", "{PN} Addr:{AsdAddress}"})

            .AddControlPair(pairDeviceAsd, "Device.Asd.OnGcm", "On GCM", New String() {"{GcmBlockType}:{GcmBlockName}"})

            .AddControlPair(pairDeviceAsd, "Device.Asd.OffGcm", "Off GCM", Nothing)

            Dim pairDeviceLon As ControlPair = _
                    .AddControlPair(pairDevice, "Device.Lon", "Lon Devices", New String() {"", "{LonSubnetId}:{LonNodeId}"})

            .AddControlPair(pairDeviceLon, "Device.Lon.OnLnc", "On LNC", New String() {"{GcmBlockType}:{GcmBlockName}"})

            .AddControlPair(pairDeviceLon, "Device.Lon.OffLnc", "Off LNC", Nothing)

            .AddControlPair(pairDevice, "Device.Bacnet", "Bacnet Devices", New String() {"", "{PN} Inst:{BacnetInstanceNumber}"})

            .AddControlPair(.RootPair, "Device.Suffix.Previous", "Suffix for Previous Device", New String() {"", " (was {PreviousDeviceShortPath})"})
            .AddControlPair(.RootPair, "Device.Suffix.Next", "Suffix for Next Device", New String() {"", " (became {NextDeviceShortPath})"})

            ' Preorder gives Device, Asd, OnGcm, OffGcm, Lon, OnLnc, OffLnc, Bacnet,
            ' Suffix.Previous, Suffix.Next.
            .PairList = .RootPair.ChildPairs.GetAllPairs
            .Height = YTOPMARGIN + (.TotalPairCount + 2) * YHEIGHT + YBOTTOMMARGIN
            .Width = .MaxRight + XRIGHTMARGIN
            SwForm.CenterFormInScreen(Me)
        End With
    End Sub

    ''' <summary>
    ''' Writes an entry for every row, using an empty value for unchecked rows. The flag becomes
    ''' true if any row differs from its default. For example, leaving "Device" checked with "{PN}"
    ''' sets nothing, but unchecking it sets the flag because its default is not empty.
    ''' </summary>
    Private Sub SaveControlPairsToIniFile(ByVal iniFile As SwIniFile)
        Dim boolCustomFormatsDefined As Boolean = False

        For Each pair As ControlPair In Me.PairList
            If pair.Checkbox.Checked Then
                iniFile.WriteEntry("DeviceFormatStrings", pair.ClassName, pair.ComboBox.Text)
                boolCustomFormatsDefined = boolCustomFormatsDefined _
                                           Or Not pair.ComboBox.Text = pair.DefaultFormatString

            Else
                iniFile.WriteEntry("DeviceFormatStrings", pair.ClassName, String.Empty)
                boolCustomFormatsDefined = boolCustomFormatsDefined _
                                           Or Not pair.DefaultFormatString = String.Empty

            End If

        Next pair

        ' Stored as lowercase "true" or "false".
        iniFile.WriteEntry("DeviceFormatStrings", "CustomFormatsDefined", boolCustomFormatsDefined.ToString.ToLower)

    End Sub

    ''' <summary>
    ''' Stored entries are read only when CustomFormatsDefined is true. With no INI file, or with
    ''' the flag false, every row gets its default instead.
    ''' </summary>
    Private Sub LoadControlPairsFromIniFile(ByVal iniFile As SwIniFile)
        Dim strText As String

        If Not iniFile Is Nothing Then
            If iniFile.ReadBoolean("DeviceFormatStrings", "CustomFormatsDefined", False) = True Then
                'These nodes contain custom format strings previously defined by the user
            Else
                Me.RestoreDefaults()
                Return

            End If
        Else
            Me.RestoreDefaults()
            Return
        End If

        For Each pair As ControlPair In Me.PairList
            strText = iniFile.ReadEntry("DeviceFormatStrings", pair.ClassName, "", False)

            ' An empty entry means the row was saved unchecked. Unchecking also fires
            ' Checkbox_CheckChanged, which disables the combo box.
            If strText = String.Empty Then
                pair.ComboBox.Text = String.Empty
                pair.Checkbox.Checked = False

            Else
                ' Text is set before checking, and checking only enables the combo box, so the
                ' loaded text survives.
                pair.ComboBox.Text = strText
                pair.Checkbox.Checked = True

            End If

        Next pair

    End Sub

    ''' <summary>
    ''' With the built rows this checks "Device" with "{PN}" and checks "Device.Asd.OnGcm" and
    ''' "Device.Lon.OnLnc" with "{GcmBlockType}:{GcmBlockName}". All other rows are left unchecked
    ''' because their defaults are empty.
    ''' </summary>
    Private Sub RestoreDefaults()
        For Each pair As ControlPair In Me.PairList
            If pair.DefaultFormatString = String.Empty Then
                pair.ComboBox.Text = String.Empty
                pair.Checkbox.Checked = False

            Else
                pair.ComboBox.Text = pair.DefaultFormatString
                pair.Checkbox.Checked = True

            End If

        Next pair

    End Sub

    Private Sub btnRestoreDefaults_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnRestoreDefaults.Click
        Me.RestoreDefaults()

    End Sub

    Private Sub btnCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCancel.Click
        ' Hiding rather than closing keeps this instance and its built controls for the next time
        ' it is shown. The rows are first reloaded from the saved settings.
        Me.LoadControlPairsFromIniFile(Me.Project.IniFile)
        Me.Hide()

    End Sub

    ''' <summary>
    ''' Node formats are computed from the rows as they stand on screen, not from the INI file, and
    ''' the values are saved afterwards.
    ''' </summary>
    Private Sub btnOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnOK.Click
        Me.RefreshNetworkTreeNodes(Me)
        Me.SaveControlPairsToIniFile(Me.Project.IniFile)
        Me.Hide()

    End Sub

    ''' <summary>
    ''' BeginUpdate and EndUpdate bracket the loop so the tree is redrawn once, after all nodes have
    ''' been updated.
    ''' </summary>
    Public Sub RefreshNetworkTreeNodes(ByVal frm As Form)
        SwForm.HourglassOn(frm)

        VeltaLiaGlobals.Current.IStudioForm.NetworkTreeView.BeginUpdate()

        With VeltaLiaGlobals.Current.IStudioForm.NetworkTreeView.RootNode
            For Each qtTreeNode As VeltaLiaTreeNode In .GetDescendentNodes(False, VeltaLiaGraphNodeSetName.All)
                Me.CalculateFormatString(qtTreeNode.DataNode)
            Next qtTreeNode

        End With

        VeltaLiaGlobals.Current.IStudioForm.NetworkTreeView.EndUpdate()
        VeltaLiaGlobals.Current.IStudioForm.NetworkTreeView.Refresh()
        SwForm.HourglassOff(frm)

    End Sub

    ''' <summary>
    ''' Only device nodes are changed. Lookups go from general to specific, each passing the
    ''' previous result as the fallback. For an ASD device on the GCM bus with defaults: "Device"
    ''' gives "{PN}", unchecked "Device.Asd" keeps it, and "OnGcm" gives
    ''' "{GcmBlockType}:{GcmBlockName}". The node's format then becomes "{N}
    ''' [{GcmBlockType}:{GcmBlockName}]".
    ''' </summary>
    Public Sub CalculateFormatString(ByVal qtNode As VeltaLiaGraphNode)
        Dim strFormatter As String = String.Empty

        If qtNode.CastToDeviceNode Is Nothing Then
            Exit Sub
        End If

        With qtNode.CastToDeviceNode
            strFormatter = Me.PairList.GetFormatString("Device", strFormatter)

            If .IsAsdDevice Then
                strFormatter = Me.PairList.GetFormatString("Device.Asd", strFormatter)

                If .CastToAsdDevice.IsOnGcmAsdBus Then
                    strFormatter = Me.PairList.GetFormatString("Device.Asd.OnGcm", strFormatter)
                Else
                    strFormatter = Me.PairList.GetFormatString("Device.Asd.OffGcm", strFormatter)
                End If

            ' The OnLnc row applies only to a Lon device on an LNC bus; every other Lon node falls
            ' to the OffLnc row.
            ElseIf .IsLonNode Then
                strFormatter = Me.PairList.GetFormatString("Device.Lon", strFormatter)

                Dim qtLonNode As VeltaLiaLonNode = .CastToLonNode
                If qtLonNode.IsLonDevice AndAlso qtLonNode.CastToLonDevice.IsOnLncLonBus Then
                    strFormatter = Me.PairList.GetFormatString("Device.Lon.OnLnc", strFormatter)
                Else
                    strFormatter = Me.PairList.GetFormatString("Device.Lon.OffLnc", strFormatter)
                End If

            ElseIf .IsBacnetDevice Then
                strFormatter = Me.PairList.GetFormatString("Device.Bacnet", strFormatter)

            End If

            Dim strSuffix As String = String.Empty

            ' Suffixes get an empty fallback so they never inherit the device text. Both can
            ' apply, with Previous appended before Next.
            strSuffix = Me.PairList.GetFormatString("Device.Suffix.Previous", String.Empty)
            If strSuffix <> String.Empty Then
                strFormatter &= strSuffix
            End If

            strSuffix = Me.PairList.GetFormatString("Device.Suffix.Next", String.Empty)
            If strSuffix <> String.Empty Then
                strFormatter &= strSuffix
            End If

            ' When every applicable row is unchecked or empty, the node falls back to "{N}
            ' [{PN}]".
            If strFormatter <> String.Empty Then
                qtNode.DisplayTextFormat = "{N} [" & strFormatter & "]"
            Else
                qtNode.DisplayTextFormat = "{N} [{PN}]"
            End If

        End With

    End Sub

#End Region ' End Private Methods

#Region " Private Screen Build Methods "

    ''' <summary>
    ''' Rows are stacked by count: the fourth row, added when TotalPairCount is 3, sits at y = 35 +
    ''' 3 * 30 = 125. Indentation is 10 + (parent level + 1) * 25, so children of the root start at
    ''' x = 35 and rows under "Device" start at x = 60.
    ''' </summary>
    Private Function AddControlPair(ByVal pairParent As ControlPair, _
                                    ByVal strClassName As String, _
                                    ByVal strCaption As String, _
                                    Optional ByVal strFormatStrings As String() = Nothing) As ControlPair

        Dim yPos As Integer = YTOPMARGIN + Me.TotalPairCount * YHEIGHT
        Dim xPos As Integer = XLEFTMARGIN + (pairParent.Level + 1) * XINDENT
        Dim chkLabel As New CheckBox()
        
        chkLabel.AutoSize = True
        chkLabel.Text = strCaption & ":"
        chkLabel.Location = New Point(xPos, yPos)
        Me.Controls.Add(chkLabel)

        Dim cbxValue As New ComboBox()
        ' The combo box is placed just right of the checkbox's current width and 1 pixel higher.
        cbxValue.Location = New Point(xPos + chkLabel.Width + XCOMBOBOXOFFSET, _
                                      yPos + YCOMBOBOXOFFSET)
        
        cbxValue.Width = WIDTHCOMBOBOX
        ' Starts disabled; Checkbox_CheckChanged enables it when the row is checked.
        cbxValue.Enabled = False
        
        ' The list always starts with one blank item. Empty strings in the array are skipped so
        ' that blank is not repeated.
        If strFormatStrings IsNot Nothing Then
            cbxValue.Items.Add(String.Empty)
            
            For Each strItem As String In strFormatStrings
                If Not strItem = String.Empty Then
                    cbxValue.Items.Add(strItem)
                End If
            
            Next strItem

        End If

        Me.Controls.Add(cbxValue)
        
        Dim pair As New ControlPair(strClassName, chkLabel, cbxValue)
        pair.Items = strFormatStrings

        pairParent.ChildPairs.Add(pair)
        pair.Parent = pairParent
        ' Both controls point back to the pair so the shared handler can find the row.
        cbxValue.Tag = pair
        chkLabel.Tag = pair
        AddHandler chkLabel.CheckedChanged, AddressOf Checkbox_CheckChanged

        TotalPairCount += 1
        Me.MaxRight = Math.Max(Me.MaxRight, cbxValue.Right)

        Return pair

    End Function

#End Region ' End Private Screen Build Methods

    ''' <summary>
    ''' Unchecking clears the text as well as disabling the combo box. A row that is checked again
    ''' therefore starts empty, and GetFormatString treats it as unset until text is entered.
    ''' </summary>
    Private Sub Checkbox_CheckChanged(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Dim chk As CheckBox = DirectCast(sender, CheckBox)
        Dim pair As ControlPair = DirectCast(chk.Tag, ControlPair)

        If chk.Checked Then
            pair.ComboBox.Enabled = True

        Else
            pair.ComboBox.Enabled = False
            pair.ComboBox.Text = String.Empty
        End If

    End Sub

End Class
