Imports System.IO
Imports System.Xml
Imports Microsoft.Office.Interop

Public Class DsUcControllerDictionary
    Private Shared mvarDictionary As New Dictionary(Of String, XmlElement)
    Private Shared mvarInitialized As Boolean = False
    Private Shared mvarShapeClassList As New List(Of String)

    ''' <summary>
    ''' Once initialized, calls without boolForceReload return an empty string even if the first
    ''' load stopped on an error. A forced reload clears both shared collections in place before
    ''' reloading.
    ''' </summary>
    Public Shared Function Initialize(Optional ByVal boolForceReload As Boolean = False) As String
        If mvarInitialized And (Not boolForceReload) Then Return String.Empty ' We are done
        Dim strError As String = String.Empty
        mvarDictionary.Clear()
        mvarShapeClassList.Clear()
        ' Load all controllers from the XML directory
        Dim strFolder As String = Aldenor.IO.SwFile.ApplicationPathWithTrailingSlash & "Resources\Universal Controller\Xml\"
        Dim strIniFileName As String = Aldenor.IO.SwFile.WindowsDirectory & "\Designer Suite 2005.ini"
        Dim sini As New Aldenor.IO.SwIniFile(strIniFileName)
        Dim boolDeveloperMode As Boolean = sini.ReadBoolean("misc", "DeveloperMode", False)
        ' DeveloperMode in the [misc] section of the ini file switches loading from the
        ' application's Resources folder to a fixed source-tree folder.
        If boolDeveloperMode Then strFolder = "C:\Aldenor\TfsSource\Designer Suite\Designer Suite\Resources\Universal Controller\Xml\"
        ' Load each controller
        Dim strFiles() As String = Aldenor.IO.SwDirectory.DirectoryGetFiles(strFolder, "*.xml")
        ' A Nothing result is treated as no files: the dictionary stays empty and no error is
        ' returned.
        If strFiles IsNot Nothing Then
            For Each strXmlFileName As String In strFiles
                strError = LoadXmlFile(strXmlFileName)
                ' Files after the first failing one are not loaded, but the dictionary is
                ' still marked initialized below.
                If strError <> String.Empty Then
                    ' Break out of the loop when a problem occurs
                    Exit For
                End If
            Next
        End If

        ' Remember that the dictionary has been initialized
        mvarInitialized = True
        Return strError
    End Function

    Public Shared Function LoadXmlFile(ByVal strXmlFileName As String) As String
        Dim strError As String = String.Empty
        Dim xmlDocument As XmlDocument = Aldenor.Xml.SwXml.Load(strXmlFileName, strError)
        If xmlDocument Is Nothing Then Return strError
        Dim xmlRootElement As XmlElement = xmlDocument.DocumentElement
        ' Is this a "Controllers" element?
        If xmlRootElement.Name <> "Controllers" Then
            strError = "File '" & strXmlFileName & "' is not a Controller Definition file."
            Return strError
        End If
        Dim strStencilFileName As String = Aldenor.Xml.SwXml.GetAttributeString(xmlRootElement, "StencilFileName", "")
        ' Put each controller in the stencil into the dictionary file
        Dim xmlControllersList As List(Of XmlElement) = Aldenor.Xml.SwXml.FindChildElementsByName(xmlDocument.DocumentElement, "Controller")
        For Each xmlController As XmlElement In xmlControllersList
            Dim strShapeClassName As String = Aldenor.Xml.SwXml.GetAttributeString(xmlController, "ShapeClass", "")
            Dim strStencilFileNameShape As String = Aldenor.Xml.SwXml.GetAttributeString(xmlController, "StencilFileName", "")
            ' A controller without its own StencilFileName takes the file-level one. This
            ' writes into the cached XmlElement, so later readers see the filled-in value.
            If strStencilFileNameShape = String.Empty Then Aldenor.Xml.SwXml.SetAttributeValue(xmlController, "StencilFileName", strStencilFileName, True)
            Try
                ' Dictionary.Add throws ArgumentException on a key that is already present,
                ' including one from an earlier file. Keys compare case-sensitively, and
                ' controllers added before the duplicate stay in the dictionary.
                mvarDictionary.Add(strShapeClassName, xmlController)
            Catch ex As ArgumentException
                strError = "Duplicate shape class: '" & strShapeClassName & "' in '" & strXmlFileName & "'"
                Exit For
            End Try
            Dim blSelectable As Boolean = Aldenor.Xml.SwXml.GetAttributeBoolean(xmlController, "Selectable", True)
            ' Non-selectable controllers are left out of the pick list but stay in the
            ' dictionary, so they can still serve as an Inherits base.
            If blSelectable = True Then mvarShapeClassList.Add(strShapeClassName)
        Next
        Return strError
    End Function

    Public Shared Function GetShapeClassList() As List(Of String)
        Initialize()
        ' The shared list itself is returned, not a copy, so callers see it change on a forced
        ' reload.
        Return mvarShapeClassList
    End Function

    Public Shared Function GetControllerXml(ByVal strShapeClass As String) As XmlElement
        Initialize()
        If Not mvarDictionary.ContainsKey(strShapeClass) Then Return Nothing
        Return mvarDictionary(strShapeClass)
    End Function

    Public Shared Function GetController(ByVal shp As DsShape, ByRef strError As String) As DsUcController
        ' Only the part after the last "." of the shape class name is used as the key, e.g.
        ' "Lib.Ctl42" gives "Ctl42".
        Dim strShapeClass As String = Aldenor.Types.SwString.StrRightAfterLastString(shp.GetShapeClassName, ".", "")
        Return GetController(strShapeClass, strError)
    End Function

    ''' <summary>
    ''' Resolves the Inherits chain and loads every level into one controller, base first, so
    ''' each derived level overrides what its ancestors set. strError is only written on
    ''' failure.
    ''' </summary>
    Public Shared Function GetController(ByVal strShapeClass As String, ByRef strError As String) As DsUcController
        ' Validate that the dictionary is initialized
        Initialize()
        Dim objController As New DsUcController
        Dim listShapeClass As New List(Of String)
        listShapeClass.Add(strShapeClass)
        Dim boolRoot As Boolean = False
        ' Example: C inherits B, B inherits A. The list grows [C] → [B,C] → [A,B,C]. A has no
        ' Inherits, so boolRoot becomes true and stays true. A, B and C are then loaded and
        ' removed in that order without looking at their Inherits again.
        Do While listShapeClass.Count <> 0
            ' Get the first element of the list
            Dim xmlController As XmlElement = GetControllerXml(listShapeClass(0))
            If xmlController Is Nothing Then
                strError = "Unable to find Controller '" & listShapeClass(0) & "' in dictionary"
                ' The partly loaded controller is discarded. Any missing link in the chain
                ' fails the whole lookup.
                Return Nothing
            Else
                Dim strInherits As String = Aldenor.Xml.SwXml.GetAttributeString(xmlController, "Inherits", "")
                If String.IsNullOrEmpty(strInherits) Then boolRoot = True
                If boolRoot Then
                    ' Do not inherit from the parent controller. This is the root.
                    objController.LoadFromXml(xmlController)
                    listShapeClass.RemoveAt(0)
                Else
                    ' Delay possibility to load this one because the parent has to be loaded first
                    listShapeClass.Insert(0, strInherits)
                End If
            End If
        Loop
        ' Return a fully loaded controller
        Return objController
    End Function

    Public Shared Sub LoadFormValuesFromShape(ByVal shp As Visio.Shape, ByVal frm As frmDsPartPropertiesController, ByVal boolUseInitializerValues As Boolean)
        ' Load the standard form values
        Dim SHP_ As New DsShape(shp)
        Dim strError As String = String.Empty
        Dim CTLR As DsUcController = GetController(SHP_, strError)
        ' Iterate through tab pages (partinfo and accessories) and load values
        Dim tabs As System.Windows.Forms.TabControl = frm.Controls.Find("TabControl1", True)(0)
        For Each pg As System.Windows.Forms.TabPage In tabs.TabPages
            Dim strTabPageName As String = pg.Text
            Select Case strTabPageName
                ' Tabs are matched by caption text, so renaming either caption makes its
                ' controls take part in loading.
                Case "Part Information", "Accessories"
                    ' We don't load form values from these tab pages
                Case Else
                    LoadFormValuesFromShape(shp, pg, boolUseInitializerValues)
            End Select
        Next
        ' Iterate through module managers assigned to each different tab page. Each module manager
        ' queries the shape and decides how and what to load itself.
        For Each tp As DsUcTabPage In frm.Controller.TabPages
            ' Module managers run after the per-control pass, each with its own DsShape
            ' wrapper.
            If tp.XpModuleManager IsNot Nothing Then tp.XpModuleManager.Initialize(New DsShape(shp))
        Next
    End Sub

    ''' <summary>
    ''' Depth-first walk: a tagged control is loaded before its children. Controls without a tag
    ''' or without a TabPageControl are still descended into.
    ''' </summary>
    Private Shared Sub LoadFormValuesFromShape(ByVal shp As Visio.Shape, ByVal ctrl As System.Windows.Forms.Control, ByVal boolUseInitializerValues As Boolean)
        ' Recursively walks through all controls on the form and, using 'P1' cell names, loads values from the shape
        Dim objTag As DsUcTabPageControlTagInfo = ctrl.Tag
        If objTag IsNot Nothing Then
            ' This control has a tag. Get the control in charge of saving the values..
            Dim objTabPageControl As DsUcTabPageControl = objTag.TabPageControl
            ' Tell the tab page control to load values from the form if it exists
            If objTabPageControl IsNot Nothing Then objTabPageControl.LoadFormValueFromShape(shp, ctrl, boolUseInitializerValues)
        End If
        If Not ctrl.HasChildren Then Exit Sub
        ' Process all child controls
        For Each ctrl_ As System.Windows.Forms.Control In ctrl.Controls
            LoadFormValuesFromShape(shp, ctrl_, boolUseInitializerValues)
        Next
    End Sub

    Public Shared Sub SaveFormValuesToShape(ByVal shp As Visio.Shape, ByVal frm As frmDsPartPropertiesController, Optional ByVal boolUseDiagnosticValues As Boolean = False, Optional ByVal boolUseDefaultValue As Boolean = False)
        ' Save the embedded form values
        Dim tabs As System.Windows.Forms.TabControl = frm.Controls.Find("TabControl1", True)(0)
        For Each pg As System.Windows.Forms.TabPage In tabs.TabPages
            Dim strTabPageName As String = pg.Text
            Select Case strTabPageName
                Case "Part Information", "Accessories"
                    ' We don't save form values from these tab pages
                Case Else
                    SaveFormValuesToShape(shp, pg, boolUseDiagnosticValues, boolUseDefaultValue)
            End Select
        Next

        ' Iterate through module managers assigned to each different tab page. Each module manager
        ' saves its own form values.
        For Each tp As DsUcTabPage In frm.Controller.TabPages
            ' Module managers save after the per-control pass. If both write the same cell,
            ' the module manager's value is the one left on the shape.
            If tp.XpModuleManager IsNot Nothing Then tp.XpModuleManager.SaveFormValuesToShape()
        Next
    End Sub

    ''' <summary>
    ''' Same walk as the load overload, in the same order, passing both flags through unchanged
    ''' to each TabPageControl.
    ''' </summary>
    Private Shared Sub SaveFormValuesToShape(ByVal shp As Visio.Shape, ByVal ctrl As System.Windows.Forms.Control, Optional ByVal boolSetToDiagnosticValues As Boolean = False, Optional ByVal boolSetToDefaultValue As Boolean = False)
        Dim objTag As DsUcTabPageControlTagInfo = ctrl.Tag
        If objTag IsNot Nothing Then
            ' This control has a tag. Get the control in charge of saving the values..
            Dim objTabPageControl As DsUcTabPageControl = objTag.TabPageControl
            ' Tell the tab page control to save values from the form if it exists
            If objTabPageControl IsNot Nothing Then objTabPageControl.SaveFormValueToShape(shp, ctrl, boolSetToDiagnosticValues, boolSetToDefaultValue)
        End If
        If Not ctrl.HasChildren Then Exit Sub
        ' Process all child controls
        For Each ctrl_ As System.Windows.Forms.Control In ctrl.Controls
            SaveFormValuesToShape(shp, ctrl_, boolSetToDiagnosticValues, boolSetToDefaultValue)
        Next
    End Sub

    ''' <summary>
    ''' Value lists a column control can name as "{FromMethod:Name}": ShapeClasses lists the
    ''' selectable controllers of the dictionary; None gives an empty list.
    ''' </summary>
    Public Enum DsUcListControlValueType
        None
        ShapeClasses
    End Enum

    Public Shared Function GetListControlValues(ByVal intValueType As DsUcListControlValueType) As List(Of String)
        If intValueType = DsUcListControlValueType.ShapeClasses Then Return New List(Of String)(GetShapeClassList())
        Return New List(Of String)
    End Function

    Private Shared Sub PopulateFromToDeviceComboBox(ByVal cbx As System.Windows.Forms.ComboBox, ByVal shp As Visio.Shape)
        Dim vsdFile As DsVsdDeviceCollection = DsVsdDeviceCollection.LoadFromDocumentSheet(shp.Document)
        ' Prop.P99 is read as a bit mask; an unparsable value gives 0, which matches no
        ' device.
        Dim intDeviceType As Integer = Aldenor.Types.SwInteger.Parse(Aldenor.Office.SwVisioShape.GetCellStringValue(shp, "Prop.P99"), 0, "")
        Dim listDeviceName As New List(Of String)
        For Each dev As DsVsdDevice In vsdFile
            ' A device is listed if it shares any bit with the mask. E.g. mask 6 with
            ' DeviceType 2 gives 2, which is listed; DeviceType 1 gives 0, which is skipped.
            If (dev.DeviceType And intDeviceType) > 0 Then listDeviceName.Add(dev.Device)
        Next
        listDeviceName.Sort()
        cbx.Items.Clear()
        cbx.Items.AddRange(listDeviceName.ToArray)
        ' The current value comes from the User cell named after the combo box.
        cbx.Text = Aldenor.Office.SwVisioShape.GetCellStringValue(shp, "User." & cbx.Name)
    End Sub

End Class
