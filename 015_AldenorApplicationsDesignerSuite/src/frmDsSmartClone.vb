' Turns a Visio shape into a "Smart Clone" and drives a dialog for editing the label and terminal
' components inside it. Initialize wraps the shape, converts it if it is still uncloned, and wires
' the component-property handlers only for the "Generic" type. The shape can then be opened in a
' group edit window, which unlocks the components; closing that window locks them again by
' rebuilding the clone's control rows. Application-level SelectionChanged loads the selected
' component into the property controls under the LoadingComponentProperties flag, and the change
' handlers write edits back to that component's cells.
Imports System.ComponentModel
Imports Aldenor.Office.SwVisioConstants
Imports Aldenor.Office


Partial Public Class frmDsSmartClone

    Public Sub New()
        MyBase.New()

        InitializeComponent()

        AddHandler btnOpenShape.Click, AddressOf btnOpenShape_Click
    End Sub

#Region "Shape Class Properties"
    ''' <summary>
    ''' Declared WithEvents so that assigning the Visio application hooks WindowActivated and
    ''' SelectionChanged, and setting it to Nothing in the Closed handler unhooks them.
    ''' </summary>
    Dim WithEvents mvarVisioApplication As Microsoft.Office.Interop.Visio.Application
    ''' <summary>
    ''' Declared WithEvents so that BeforeWindowClosed can relock the components. It is non-Nothing
    ''' only while a group edit window opened by btnOpenShape is live.
    ''' </summary>
    Dim WithEvents mvarVisioGroupEditWindow As Microsoft.Office.Interop.Visio.Window
    ''' <summary>
    ''' Caption of the group edit window, saved when it opens. WindowActivated compares captions,
    ''' not window objects, to recognise that window.
    ''' </summary>
    Dim mvarVisioGroupEditWindowCaption As String

    ''' <summary>
    ''' Wrapper around the clone itself. Nearly every method reads Shape.Shape, so Initialize must
    ''' run before any button or option handler.
    ''' </summary>
    Dim mvarShape As DsComplexShape
    ''' <summary>
    ''' Component currently shown in the property controls, or Nothing when zero, several or
    ''' non-component shapes are selected. Every property-change handler checks it before writing.
    ''' </summary>
    Dim mvarComponent As DsShape
    Dim mvarDsGlobals As DsGlobals
    ''' <summary>
    ''' True while SelectionChanged pushes a component's values into the controls, so the control
    ''' change handlers skip writing those same values back to the component.
    ''' </summary>
    Dim mvarLoadingComponentProperties As Boolean
#End Region

#Region "Shape Class Property Procedures"
    Public Property Shape() As DsComplexShape
        Get
            Return mvarShape
        End Get
        Set(ByVal Value As DsComplexShape)
            mvarShape = Value
        End Set
    End Property
    ''' <summary>
    ''' Assigning through this property reattaches the WithEvents handlers to the new application
    ''' object.
    ''' </summary>
    Public Property VisioApplication() As Microsoft.Office.Interop.Visio.Application
        Get
            Return mvarVisioApplication
        End Get
        Set(ByVal Value As Microsoft.Office.Interop.Visio.Application)
            mvarVisioApplication = Value
        End Set
    End Property
    Public Property VisioGroupEditWindow() As Microsoft.Office.Interop.Visio.Window
        Get
            Return mvarVisioGroupEditWindow
        End Get
        Set(ByVal Value As Microsoft.Office.Interop.Visio.Window)
            mvarVisioGroupEditWindow = Value
        End Set
    End Property
    Public Property VisioGroupEditWindowCaption() As String
        Get
            Return mvarVisioGroupEditWindowCaption
        End Get
        Set(ByVal Value As String)
            mvarVisioGroupEditWindowCaption = Value
        End Set
    End Property
    Public Property DsGlobals() As DsGlobals
        Get
            Return mvarDsGlobals
        End Get
        Set(ByVal Value As DsGlobals)
            mvarDsGlobals = Value
        End Set
    End Property
    Public Property Component() As DsShape
        Get
            Return mvarComponent
        End Get

        Set(ByVal Value As DsShape)
            mvarComponent = Value
        End Set
    End Property
#End Region
    ''' <summary>
    ''' Returns an empty string on success or when no shape is passed, and a user-facing message
    ''' when conversion fails. Handlers are attached with AddHandler on each call that reaches the
    ''' end, so a second call on the same form would attach them twice.
    ''' </summary>
    Public Function Initialize(ByVal shpShape As Microsoft.Office.Interop.Visio.Shape, ByVal objGlobals As DsGlobals, _
        ByVal strSmartCloneType As String) As String

        Dim strReturn As String = String.Empty


        ' A null shape is not treated as an error. The caller gets the same empty string as on
        ' success.
        If shpShape Is Nothing Then
            Return String.Empty
        End If

        'Assign our local copy of the shape to a DsComplexShape which we'll be using from here on
        Me.Shape = New DsComplexShape(shpShape)
        ' The globals object is kept because the Closed handler and the properties dialog both use
        ' it, and the Closed handler tolerates Nothing here.
        Me.DsGlobals = objGlobals
        Me.VisioApplication = shpShape.Application


        'If the shape isn't already marked as a Smart Clone, convert it to one
        If Not Shape.GetSmartCloneState() = DsShape.SmartCloneState.UnCloned Then
        Else
            ' Conversion runs only when the clone state is UnCloned. A shape already marked as a
            ' clone keeps its cells and control rows untouched.
            If Not ConvertShapeToSmartClone(strSmartCloneType) Then
                Return "This shape cannot be converted to a Smart Clone."
            End If
        End If

        ' For every type except "Generic", the dialog parameters are not loaded and the
        ' component-editing handlers stay unwired, so those controls never write to any shape.
        If Not strSmartCloneType = "Generic" Then
            Return String.Empty
        End If

        ' Saved dialog settings are restored before the handlers are attached, so restoring them
        ' cannot trigger writes to a component.
        Me.DsGlobals.LoadDialogParametersFromIni(Me)

        ' These seven controls share one handler, so changing any option, the constant text, the
        ' terminal number or the formula text rewrites the selected component's text value.
        AddHandler optTextValueNone.CheckedChanged, AddressOf ComponentTextValue_Changed
        AddHandler optTextValueConstant.CheckedChanged, AddressOf ComponentTextValue_Changed
        AddHandler optTextValueTerminal.CheckedChanged, AddressOf ComponentTextValue_Changed
        AddHandler optTextValueFormula.CheckedChanged, AddressOf ComponentTextValue_Changed
        AddHandler txtTextValueConstant.TextChanged, AddressOf ComponentTextValue_Changed
        AddHandler nudTextValueTerminal.ValueChanged, AddressOf ComponentTextValue_Changed
        AddHandler txtTextValueFormula.TextChanged, AddressOf ComponentTextValue_Changed

        ' These five controls share the show/hide handler, mirroring the text-value wiring above.
        AddHandler optShowHideAlways.CheckedChanged, AddressOf ComponentShowHide_Changed
        AddHandler optShowHideTerminalEmpty.CheckedChanged, AddressOf ComponentShowHide_Changed
        AddHandler optShowHideFormula.CheckedChanged, AddressOf ComponentShowHide_Changed
        AddHandler nudShowHideTerminal.ValueChanged, AddressOf ComponentShowHide_Changed
        AddHandler txtShowHideFormula.TextChanged, AddressOf ComponentShowHide_Changed

        ' The success result is the same empty string as the null-shape case.
        Return String.Empty

    End Function

    ''' <summary>
    ''' Cleanup runs in this order: save settings, close the group edit window (ignoring any Visio
    ''' failure), drop both WithEvents references to detach Visio events, then dispose the form.
    ''' </summary>
    Private Sub frmDsSmartClone_Closed(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Closed

        ' DsGlobals is Nothing when Initialize was never called or returned early on a null shape,
        ' so the save is skipped then.
        If Not Me.DsGlobals Is Nothing Then Me.DsGlobals.SaveDialogParametersToIni(Me)

        If Not VisioGroupEditWindow Is Nothing Then
            Try
                VisioGroupEditWindow.Close()
            Catch ex As Exception
                'Ignore
            End Try
        End If

        ' Setting these to Nothing releases the WithEvents subscriptions, so Visio events stop
        ' reaching a disposed form.
        VisioGroupEditWindow = Nothing
        VisioApplication = Nothing

        Me.Dispose()

    End Sub


    ''' <summary>
    ''' Returns an empty Collection rather than Nothing when no shape is set, so the For Each loops
    ''' that call this simply do nothing.
    ''' </summary>
    Private Function GetComponents(Optional ByVal boolUserDefinedOnly As Boolean = False) As Collection
        If Not Shape Is Nothing Then
            Return Shape.GetComponents(boolUserDefinedOnly)
        Else
            Return New Collection
        End If
    End Function

    ''' <summary>
    ''' Hides both Valid/Invalid indicators. It is called after every selection change and whenever
    ''' the property group is disabled, so a result shown for one component never appears against
    ''' another.
    ''' </summary>
    Private Sub ClearValidLightLabels()
        lblTextFormulaValid.Visible = False
        lblShowHideFormulaValid.Visible = False
    End Sub

    ''' <summary>
    ''' Only the "{SC}" code is replaced, with the clone's NameID. For example, "{SC}!User.Term1"
    ''' becomes "Sheet.12!User.Term1" when the clone's NameID is Sheet.12.
    ''' </summary>
    Private Function FindAndReplaceFieldCodesInFormula(ByVal shpComponent As DsShape, ByVal strFormula As String) As String
        'Replace Smart Clone Field Codes
        strFormula = strFormula.Replace("{SC}", CType(Shape.Shape, Microsoft.Office.Interop.Visio.IVShape).NameID)

        Return strFormula

    End Function

    ''' <summary>
    ''' Returns False for shape types that may not become clones, and True otherwise, including for
    ''' an unrecognised strSmartCloneType, which writes no cells at all.
    ''' </summary>
    Public Function ConvertShapeToSmartClone(ByVal strSmartCloneType As String) As Boolean

        Dim strMessage As String = String.Empty

        'Need to check to make sure we are not trying to convert a frame or something that is already a Caliper object

        Select Case Shape.ShapeType()
            ' Frames, unknown shapes and accessories are rejected before any cell is written, so a
            ' False result leaves the shape unchanged.
            Case ShapeTypes.CaliperFrame
                Return False
            Case ShapeTypes.Unknown
                Return False
            Case ShapeTypes.LineItem, ShapeTypes.DeviceAssembly
                Try
                    ' Line items and device assemblies are wrapped in a new group, and the wrapper
                    ' now points at that group. If Group throws, conversion continues on the
                    ' original shape.
                    Shape.Shape = CType(Shape.Shape, Microsoft.Office.Interop.Visio.IVShape).Group()
                Catch ex As Exception
                    'ignore
                End Try
            ' Parts and existing clones are converted in place. Any ShapeTypes value not listed
            ' here also falls through to conversion.
            Case ShapeTypes.Part, ShapeTypes.SmartClone
            Case ShapeTypes.Accessory
                Return False

        End Select

        'Convert the drawing page shape to a Smart Clone
        Dim intTermNum As Integer


        ' Each case writes a fixed set of cells and rows. Only "Generic" and "Panel" build text
        ' components. The two Ungroup cases set only a single event formula.
        Select Case strSmartCloneType
            Case "Generic"
                ' User flags U51, U52, U54 and U60 are each referenced by one control row formula
                ' and one label's show/hide formula below, so these starting values decide which
                ' of those labels start shown.
                Shape.SetCellIntegerValue("User.U51", 0)
                Shape.SetCellIntegerValue("User.U52", 0)
                Shape.SetCellIntegerValue("User.U60", 1)
                Shape.SetCellIntegerValue("User.U54", 1)
                Shape.SetCellIntegerValue("User.U55", 0)
                Shape.SetCellIntegerValue("User.Unique", 0)
                Shape.SetCellStringValue("Prop.P10", "Description")
                Shape.SetCellStringValue("Prop.P11", "BOM Tag")
                Shape.SetCellStringValue("Prop.P12", "Part Number")
                Shape.SetCellIntegerValue("Prop.P13", 1)
                Shape.SetCellStringValue("Prop.P14", "Default")
                Shape.SetCellStringValue("Prop.P20", "")
                Shape.SetCellStringValue("Prop.P35", "Note:")
                Shape.SetCellStringValue("Prop.P36", "Vendor")
                Shape.SetCellStringValue("Prop.P37", "Range")
                Shape.SetCellStringValue("Prop.P46", "Manufacturer")
                Shape.SetCellStringValue("User.PDF", "")
                Shape.SetCellIntegerValue("Prop.P21", 0)
                Shape.SetCellStringValue("Prop.P38", "")


                ' Clears the four accessory slots: shown on BOM, zero quantity and empty text
                ' fields.
                For intTermNum = 1 To 4
                    Shape.SetCellIntegerValue(DsCellNames.Accessory.ShowOnBom(intTermNum), 1)
                    Shape.SetCellIntegerValue(DsCellNames.Accessory.Quantity(intTermNum), 0)
                    Shape.SetCellStringValue(DsCellNames.Accessory.PartNumber(intTermNum), "")
                    Shape.SetCellStringValue(DsCellNames.Accessory.Description(intTermNum), "")
                    Shape.SetCellStringValue(DsCellNames.Accessory.Vendor(intTermNum), "")
                    Shape.SetCellStringValue(DsCellNames.Accessory.Mfg(intTermNum), "")

                Next


                ' The number of term fields comes from the part properties dialog's constant, so
                ' this clears exactly the fields that dialog edits.
                For intTermNum = 1 To frmDsPartPropertiesSmartClone.NumberOfTermFields
                    Shape.SetCellStringValue(DsCellNames.Part.TermField(intTermNum), "")
                Next

                Shape.SetCellStringValue("User.TermAmt", "0")
                ' This class name is how other code recognises the shape as a generic clone.
                Shape.SetCellStringValue("Prop.DsShapeClassName", "Ds.Shape.SmartClone.Generic")


                ' The name is set before NameID is read below. All the label formulas are built
                ' from NameID, not from this name.
                CType(Shape.Shape, Microsoft.Office.Interop.Visio.IVShape).Name = "SmartClone"

                Shape.SetCellIntegerValue("Prop.DsPartFilterType", 0)


                ' The same CALLTHIS formula serves both the right-click action and double-click,
                ' so both open the same property editor.
                Dim strPropertyFormulas As String = "=CALLTHIS(""runStencil"",""DS2000"",""GenericAccProf"",""Page_Add_Ins"")"

                Shape.CreateActionRow("Set &Properties", strPropertyFormulas)
                Shape.SetCellFormula("EventDblClick", strPropertyFormulas)

                ' Five control rows, one per label created below and in the same order. Each row's
                ' last formula, except row 2's, switches on the same User flag as that label's
                ' show/hide formula.
                Shape.CreateControlRow("=Width*0.5", "=Height + 0.1", "=Controls.X1", "=Controls.Y1", "=0", "=If(User.U52=0,0,5)")
                Shape.CreateControlRow("=Width*0.5", "=-0.1", "=Controls.X2", "=Controls.Y2", "=0", "=0")
                Shape.CreateControlRow("=Width*0.5", "=-0.2", "=Controls.X3", "=Controls.Y3", "=0", "=If(User.U51=0,0,5)")
                Shape.CreateControlRow("=Width*0.5", "=Height + 0.2", "=Controls.X4", "=Controls.Y4", "=0", "=If(User.U54=0,0,5)")
                Shape.CreateControlRow("=Width*0.5", "=-0.3", "=Controls.X5", "=Controls.Y5", "=0", "=If(User.U60=0,0,5)")

                ' NameID is read after any grouping above, so every cross-shape reference below,
                ' such as "=Sheet.5!Prop.P10", points at the clone itself.
                Dim strShapeName As String = CType(Shape.Shape, Microsoft.Office.Interop.Visio.IVShape).NameID

                ' Each label reads its text from one of the clone's Prop cells and its visibility
                ' from one of its User flags. The integers 1 to 5 passed as the seventh argument
                ' follow the order of the five control rows.
                Dim cptDescriptionParams As New DsComplexShape.CreateTextComponentParameters( _
                    "PartDescriptionLabel", _
                    6, _
                    "=" & strShapeName & "!Prop.P10", _
                    "{Description}", _
                    "=" & strShapeName & "!User.U52", _
                    strShapeName, _
                    1, _
                    "Ds.Component.BuiltInLabel")

                DsComplexShape.CreateTextComponent(Shape.Shape, cptDescriptionParams)

                ' The BOM tag label uses "=0" instead of a User flag, matching control row 2,
                ' whose last formula is also "=0".
                Dim cptBomTagParams As New DsComplexShape.CreateTextComponentParameters( _
                    "PartBomTagLabel", _
                    6, _
                    "=" & strShapeName & "!Prop.P11", _
                    "{BOMTag}", _
                    "=0", _
                    strShapeName, _
                    2, _
                    "Ds.Component.Label.BuiltInLabel")

                DsComplexShape.CreateTextComponent(Shape.Shape, cptBomTagParams)

                Dim cptPartNumberParams As New DsComplexShape.CreateTextComponentParameters( _
                    "PartNumberLabel", _
                    6, _
                    "=" & strShapeName & "!Prop.P12", _
                    "{PartNumber}", _
                    "=" & strShapeName & "!User.U51", _
                    strShapeName, _
                    3, _
                    "Ds.Component.Label.BuiltInLabel")

                DsComplexShape.CreateTextComponent(Shape.Shape, cptPartNumberParams)

                Dim cptRangeParams As New DsComplexShape.CreateTextComponentParameters( _
                    "PartRangeLabel", _
                    6, _
                    "=" & strShapeName & "!Prop.P37", _
                    "{Range}", _
                    "=" & strShapeName & "!User.U54", _
                    strShapeName, _
                    4, _
                    "Ds.Component.Label.BuiltInLabel")

                DsComplexShape.CreateTextComponent(Shape.Shape, cptRangeParams)

                Dim cptNoteParams As New DsComplexShape.CreateTextComponentParameters( _
                    "PartNoteLabel", _
                    6, _
                    "=" & strShapeName & "!Prop.P35", _
                    "{Note}", _
                    "=" & strShapeName & "!User.U60", _
                    strShapeName, _
                    5, _
                    "Ds.Component.Label.BuiltInLabel")

                DsComplexShape.CreateTextComponent(Shape.Shape, cptNoteParams)

                ' SelectMode and NoAlignBox are set last, after every component has been added to
                ' the group.
                Shape.SetCellIntegerValue("SelectMode", 0)
                Shape.SetCellBooleanValue("NoAlignBox", True)

            ' The panel variant needs only one control row and one label, the device tag.
            Case "Panel"

                ' The D fields feed the GUARDed Width and Height formulas set below.
                Shape.SetCellIntegerValue(DsCellNames.Part.DField(1), 5)
                Shape.SetCellIntegerValue(DsCellNames.Part.DField(2), 5)
                Shape.SetCellIntegerValue(DsCellNames.Part.DField(3), 5)
                Shape.SetCellIntegerValue(DsCellNames.Part.DField(4), 0)

                Shape.SetCellStringValue("User.MountedIn", "TCP1")
                Shape.SetCellStringValue("User.MountedOn", "Subpanel")

                Shape.SetCellStringValue("User.Type", "SMARTCLONE")
                Shape.SetCellStringValue("Prop.P15", "Device Tag")

                Dim strFormula As String = "=CALLTHIS(""runStencil"",""DS2000"",""PANELPROF"",""Page_Add_Ins"")"

                Shape.CreateActionRow("&Edit Device", strFormula)
                Shape.SetCellFormula("EventDblClick", strFormula)
                Shape.CreateControlRow("=Width*0.5", "=Height + 0.1", "=Controls.X1", "=Controls.Y1", "=0", "=0")

                ' GUARD keeps these formulas from being overwritten by resizing. For example,
                ' User.D2 = 10 and User.D3 = 0 give Height 2 and Width 2, because Width falls back
                ' to Height.
                Shape.SetCellFormula("Width", "=GUARD(IF(User.D3=0, Height, User.D3/5))")
                Shape.SetCellFormula("Height", "=GUARD(User.D2/5)")
                ' Read after the geometry formulas. The device tag label refers back to the clone
                ' through this NameID.
                Dim strShapeName As String = CType(Shape.Shape, Microsoft.Office.Interop.Visio.IVShape).NameID


                Dim cptDeviceTagParams As New DsComplexShape.CreateTextComponentParameters( _
                    "DeviceTagLabel", _
                    6, _
                    "=" & strShapeName & "!Prop.P15", _
                    "{DeviceTag}", _
                    "=0", _
                    strShapeName, _
                    1, _
                    "Ds.Component.BuiltInLabel")


                DsComplexShape.CreateTextComponent(Shape.Shape, cptDeviceTagParams)

                Shape.SetCellIntegerValue("SelectMode", 0)
                Shape.SetCellBooleanValue("NoAlignBox", True)

            ' These two cases only attach the ungroup routine to the drop or double-click event,
            ' with no properties, controls or labels.
            Case "UngroupOnDrop"

                Shape.SetCellFormula("EventDrop", "=CALLTHIS(""RunStencil"", ""DS2000"", ""DSUngrp"", ""Page_Add_Ins"")")
            Case "UngroupOnDoubleClick"

                Shape.SetCellFormula("EventDblClick", "=CALLTHIS(""RunStencil"", ""DS2000"", ""DSUngrp"", ""Page_Add_Ins"")")

        End Select


        Return True

    End Function


    ''' <summary>
    ''' The properties dialog is disposed on both paths. Any error message is shown only after
    ''' disposal, so a failed dialog never stays open behind the message box.
    ''' </summary>
    Private Sub btnShowProperties_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnShowProperties.Click
        'Show the Properties dialog

        Dim dlgProperties As New frmDsPartPropertiesSmartClone

        ' The dialog is given the clone's current Visio shape, which may be the group created
        ' during conversion.
        Dim strError As String = dlgProperties.Initialize(Shape.Shape, Me.DsGlobals, False)
        If Not strError = "" Then
            'An error occurred and we can't display
            dlgProperties.Dispose()

        Else
            dlgProperties.ShowDialog()
            dlgProperties.Dispose()
        End If

        If Not strError = "" Then
            MessageBox.Show(strError, "Designer Suite 2005", _
                MessageBoxButtons.OK, MessageBoxIcon.Warning)
        End If

    End Sub

    ''' <summary>
    ''' A new label takes the dialog's current text mode and view mode (1 for placeholders or view
    ''' all, otherwise 0), so it matches the components already set by the option handlers.
    ''' </summary>
    Private Sub btnAddComponentLabel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnAddComponentLabel.Click

        Dim shpComponent As DsShape = DsComplexShape.CreateLabelComponent(Shape.Shape)

        shpComponent.SetCellIntegerValue("Prop.DsCpTextValueShowWhat", IIf(optShowTextAsPlaceholders.Checked, 1, 0))
        shpComponent.SetCellIntegerValue("Prop.DsCpShowHideSelector", IIf(optViewComponentsAll.Checked, 1, 0))

        ' Selecting the new component raises SelectionChanged, which loads it into the property
        ' controls.
        shpComponent.Shape.Application.ActiveWindow.Select(shpComponent.Shape, 258)


    End Sub
    ''' <summary>
    ''' Same as the label button, but creates a terminal component.
    ''' </summary>
    Private Sub btnAddComponentTerm1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnAddComponentTerm1.Click

        Dim shpComponent As DsShape = DsComplexShape.CreateTerminalComponent(Shape.Shape)


        shpComponent.SetCellIntegerValue("Prop.DsCpTextValueShowWhat", IIf(optShowTextAsPlaceholders.Checked, 1, 0))
        shpComponent.SetCellIntegerValue("Prop.DsCpShowHideSelector", IIf(optViewComponentsAll.Checked, 1, 0))

        shpComponent.Shape.Application.ActiveWindow.Select(shpComponent.Shape, 258)


    End Sub

    ''' <summary>
    ''' Deletes every control row after the first five built at conversion, then adds one row per
    ''' component that shows control handles and binds that component's position to its row. The
    ''' option changes at the end switch every component to calculated text and formula-based
    ''' visibility.
    ''' </summary>
    Private Sub btnLockComponents_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnLockComponents.Click

        Dim intCPnum As Integer

        ' Section row indices are zero-based, so deleting index 5 repeatedly removes each extra
        ' row. For example, 8 rows gives 3 deletions and leaves 5. With 5 rows or fewer the loop
        ' does not run.
        Dim intRowCount As Integer = CType(Shape.Shape, Microsoft.Office.Interop.Visio.IVShape).RowCount(CShort(Microsoft.Office.Interop.Visio.VisSectionIndices.visSectionControls)) - 5

        For i As Integer = 1 To intRowCount
            CType(Shape.Shape, Microsoft.Office.Interop.Visio.IVShape).DeleteRow(CShort(Microsoft.Office.Interop.Visio.VisSectionIndices.visSectionControls), 5)
        Next


        Dim strSmartCloneShapeName As String = CType(Shape.Shape, Microsoft.Office.Interop.Visio.IVShape).NameID

        Dim dblCompPinX As Double
        Dim dblCompPinY As Double
        Dim dblControlX As Double
        Dim dblControlY As Double

        ' The counter is incremented before each use, so the first component gets Controls.X6/Y6,
        ' right after the five fixed rows.
        intCPnum = 5

        ' The rows are rebuilt in the order GetComponents returns, so a component's row number can
        ' change between locks. Each lock rewrites every formula that uses those numbers.
        For Each shpComponent As DsShape In GetComponents(False)

            ' Components without control handles keep their current formulas and get no row.
            If shpComponent.GetCellBooleanValue("Prop.DsCpShowControlHandles") Then

                Select Case shpComponent.GetShapeClassName()
                    Case "Ds.Component.Label"
                        ' A label's pin, read as a value, becomes the new control's position as a
                        ' fraction of the clone's size. The label's PinX/PinY are then bound to
                        ' that control.
                        dblCompPinX = shpComponent.GetCellDoubleValue("PinX")
                        dblCompPinY = shpComponent.GetCellDoubleValue("PinY")

                        intCPnum += 1


                        ' The last two arguments depend on the component's HideText, so the handle
                        ' changes along with whether the label's text is hidden.
                        Shape.CreateControlRow( _
                            Shape.RatioToWidthFormula(dblCompPinX), _
                            Shape.RatioToHeightFormula(dblCompPinY), _
                            "Controls.X" & intCPnum.ToString(), _
                            "Controls.Y" & intCPnum.ToString(), _
                            "=If(" & CType(shpComponent.Shape, Microsoft.Office.Interop.Visio.IVShape).NameID & "!HideText,5,0)", _
                            "=If(" & CType(shpComponent.Shape, Microsoft.Office.Interop.Visio.IVShape).NameID & "!HideText,5,0)")

                        shpComponent.SetCellFormula("PinX", "=" & strSmartCloneShapeName & "!Controls.X" & intCPnum.ToString())
                        shpComponent.SetCellFormula("PinY", "=" & strSmartCloneShapeName & "!Controls.Y" & intCPnum.ToString())

                        ' LockDown(True) is applied after the pin is bound to the clone's control,
                        ' so the label now moves only through that handle.
                        shpComponent.LockDown(True)

                    Case "Ds.Component.Terminal"

                        Dim dblLocPinX As Double
                        Dim dblLocPinY As Double

                        ' For a terminal, the clone's control is placed at the terminal's own
                        ' first control point, translated by (PinX - LocPinX). The formulas
                        ' written below apply the reverse offset.
                        dblCompPinX = shpComponent.GetCellDoubleValue("PinX")
                        dblCompPinY = shpComponent.GetCellDoubleValue("PinY")
                        dblLocPinX = shpComponent.GetCellDoubleValue("LocPinX")
                        dblLocPinY = shpComponent.GetCellDoubleValue("LocPinY")


                        ' Example: X1 = 0.1, PinX = 2 and LocPinX = 0.5 give 0.1 + 1.5 = 1.6. The
                        ' formula below then gives X1 = 1.6 - (2 - 0.5) = 0.1 again.
                        dblControlX = shpComponent.GetCellDoubleValue(SwVisioCellNames.Controls.X(1)) + _
                            ((dblCompPinX - dblLocPinX))

                        ' With FlipX set, the x value is negated as -(X1 + (-PinX - LocPinX)). The
                        ' flipped formula written further down uses the same expression, so the
                        ' round trip still holds.
                        If shpComponent.GetCellBooleanValue("FlipX") Then
                            dblControlX = -1 * (shpComponent.GetCellDoubleValue(SwVisioCellNames.Controls.X(1)) + _
                                ((-dblCompPinX - dblLocPinX)))
                        End If

                        ' The y value is never flipped. It always uses the unflipped (PinY -
                        ' LocPinY) offset.
                        dblControlY = shpComponent.GetCellDoubleValue(SwVisioCellNames.Controls.Y(1)) + _
                            ((dblCompPinY - dblLocPinY))


                        intCPnum += 1


                        ' Same row layout as for labels, but with different HideText-dependent
                        ' values in the last two arguments.
                        Shape.CreateControlRow( _
                            Shape.RatioToWidthFormula(dblControlX), _
                            Shape.RatioToHeightFormula(dblControlY), _
                            "Controls.X" & intCPnum.ToString(), _
                            "Controls.Y" & intCPnum.ToString(), _
                            "=If(" & CType(shpComponent.Shape, Microsoft.Office.Interop.Visio.IVShape).NameID & "!HideText,9,4)", _
                            "=If(" & CType(shpComponent.Shape, Microsoft.Office.Interop.Visio.IVShape).NameID & "!HideText,6,1)")

                        ' The plain formula is written first and replaced when FlipX is set, so a
                        ' flipped terminal ends up with only the negated form.
                        shpComponent.SetCellFormula(SwVisioCellNames.Controls.X(1), "=" & strSmartCloneShapeName & "!Controls.X" & intCPnum.ToString() & "-(PinX-LocPinX)")
                        If shpComponent.GetCellBooleanValue("FlipX") Then
                            shpComponent.SetCellFormula(SwVisioCellNames.Controls.X(1), "=-1 * (" & strSmartCloneShapeName & "!Controls.X" & intCPnum.ToString() & "+(-PinX-LocPinX))")
                        End If
                        ' The Y formula has no flipped variant and always subtracts (PinY -
                        ' LocPinY).
                        shpComponent.SetCellFormula(SwVisioCellNames.Controls.Y(1), "=" & strSmartCloneShapeName & "!Controls.Y" & intCPnum.ToString() & "-(PinY-LocPinY)")

                        shpComponent.LockDown(True)


                End Select

            End If

        Next

        ' Setting these options fires their CheckedChanged handlers, which update every
        ' component's text and visibility selector cells.
        optShowTextAsFormula.Checked = True
        optViewComponentsBasedOnFormula.Checked = True


    End Sub

    ''' <summary>
    ''' Walks the clone's direct sub-shapes and, for each component with control handles, reads the
    ''' evaluated pin (label) or first control point (terminal) and writes it back as a plain value.
    ''' This replaces the link formula set by btnLockComponents before unlocking.
    ''' </summary>
    Private Sub btnUnlockComponents_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnUnlockComponents.Click

        Dim shpComponent As DsShape

        ' Iterates the raw Shapes collection and filters with IsDsComponent, instead of calling
        ' GetComponents as the lock routine does.
        For Each shpVisio As Microsoft.Office.Interop.Visio.Shape In CType(Shape.Shape, Microsoft.Office.Interop.Visio.IVShape).Shapes

            shpComponent = New DsShape(shpVisio)

            If shpComponent.IsDsComponent(False) Then

                If shpComponent.GetCellBooleanValue("Prop.DsCpShowControlHandles") Then


                    Select Case shpComponent.GetShapeClassName()
                        Case "Ds.Component.Label"
                            ' Reading and writing the same cell looks like a no-op, but it stores
                            ' the current result in place of the reference to the clone's control,
                            ' so the label stays where it is.
                            shpComponent.SetCellDoubleValue("PinX", shpComponent.GetCellDoubleValue("PinX"))
                            shpComponent.SetCellDoubleValue("PinY", shpComponent.GetCellDoubleValue("PinY"))

                            shpComponent.LockDown(False)

                        Case "Ds.Component.Terminal"
                            ' A terminal's first control point is frozen the same way. Its pin was
                            ' never bound, so PinX/PinY are left alone.
                            shpComponent.SetCellDoubleValue(SwVisioCellNames.Controls.X(1), shpComponent.GetCellDoubleValue(SwVisioCellNames.Controls.X(1)))
                            shpComponent.SetCellDoubleValue(SwVisioCellNames.Controls.Y(1), shpComponent.GetCellDoubleValue(SwVisioCellNames.Controls.Y(1)))

                            shpComponent.LockDown(False)

                    End Select

                End If


            End If

        Next


    End Sub

#Region "Text Value"

    ''' <summary>
    ''' A ShowWhat value of 0 selects the calculated text. The placeholder variant below writes 1.
    ''' </summary>
    Private Sub SetAllTextValuesToCalculated()

        For Each shpComponent As DsShape In GetComponents(False)
            shpComponent.SetCellIntegerValue("Prop.DsCpTextValueShowWhat", 0)
        Next

    End Sub

    Private Sub SetAllTextValuesToPlaceholders()

        For Each shpComponent As DsShape In GetComponents(False)
            shpComponent.SetCellIntegerValue("Prop.DsCpTextValueShowWhat", 1)
        Next

    End Sub

    ''' <summary>
    ''' Both option handlers call this, and it reads the current checked state, so running it twice
    ''' when the selection moves between the two options gives the same result.
    ''' </summary>
    Private Sub UpdateAllTextValues()
        If optShowTextAsFormula.Checked Then
            SetAllTextValuesToCalculated()
        Else
            SetAllTextValuesToPlaceholders()
        End If

    End Sub

    ''' <summary>
    ''' Also fired when btnLockComponents checks this option.
    ''' </summary>
    Private Sub optShowTextAsFormula_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles optShowTextAsFormula.CheckedChanged
        UpdateAllTextValues()
    End Sub

    Private Sub optShowTextAsPlaceholders_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles optShowTextAsPlaceholders.CheckedChanged
        UpdateAllTextValues()
    End Sub
#End Region

#Region "Show/Hide Selector"

    'Show/Hide Selector
    Private Sub SetAllShowHideSelector(ByVal intSelectorValue As Integer)

        ' 1 shows all components and 0 leaves visibility to each component's formula, set by
        ' UpdateAllShowHideSelectorValues below.
        For Each shpComponent As DsShape In GetComponents(False)
            shpComponent.SetCellIntegerValue("Prop.DsCpShowHideSelector", intSelectorValue)
        Next

    End Sub

    ''' <summary>
    ''' The add-component buttons write the same 1/0 mapping when they create a component.
    ''' </summary>
    Private Sub UpdateAllShowHideSelectorValues()

        If optViewComponentsAll.Checked Then
            SetAllShowHideSelector(1)
        Else
            SetAllShowHideSelector(0)
        End If

    End Sub


    ''' <summary>
    ''' Both option handlers share this update, as in the text-value region.
    ''' </summary>
    Private Sub optViewComponentsBasedOnFormula_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles optViewComponentsBasedOnFormula.CheckedChanged
        UpdateAllShowHideSelectorValues()
    End Sub


    Private Sub optViewComponentsAll_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles optViewComponentsAll.CheckedChanged
        UpdateAllShowHideSelectorValues()
    End Sub
#End Region

#Region "Group Edit"

    ''' <summary>
    ''' Opens the shape in Visio's group edit window with its components unlocked; closing that
    ''' window locks them again (mvarVisioGroupEditWindow_BeforeWindowClosed).
    ''' </summary>
    Private Sub btnOpenShape_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        ' This handler is attached with AddHandler in the constructor, not with Handles. Assigning
        ' the window to the WithEvents property subscribes to its close events.
        VisioGroupEditWindow = Shape.Shape.OpenDrawWindow()
        ' The caption is captured right after opening, for WindowActivated to compare against.
        VisioGroupEditWindowCaption = VisioGroupEditWindow.Caption
        ' Components are unlocked only after the edit window exists, and grpComponents stays
        ' disabled until then.
        btnUnlockComponents_Click(Nothing, Nothing)
        grpComponents.Enabled = True
        btnOpenShape.Enabled = False
        ' TopMost keeps the dialog above the Visio edit window while it is open.
        Me.TopMost = True
    End Sub

    'This is for the group edit mode window close event (when user closes group edit window)
    Private Sub mvarVisioGroupEditWindow_BeforeWindowClosed(ByVal Window As Microsoft.Office.Interop.Visio.Window) Handles mvarVisioGroupEditWindow.BeforeWindowClosed

        'Restore the normal operation of the form and lock everything down
        Me.TopMost = False
        ' The form is made visible again before relocking, so its option changes show as the lock
        ' handler changes them.
        Me.Visible = True
        ' Relocking here means control rows are rebuilt from wherever the user left the
        ' components.
        btnLockComponents_Click(Nothing, Nothing)
        grpComponents.Enabled = False
        ' Clearing the window makes WindowActivated ignore later activations and lets btnOpenShape
        ' open a new window.
        VisioGroupEditWindow = Nothing
        btnOpenShape.Enabled = True

    End Sub

    ''' <summary>
    ''' Subscribed but empty: a cancelled close needs no action.
    ''' </summary>
    Private Sub mvarVisioGroupEditWindow_WindowCloseCanceled(ByVal Window As Microsoft.Office.Interop.Visio.Window) Handles mvarVisioGroupEditWindow.WindowCloseCanceled

    End Sub

#End Region

#Region "WindowActivated"
    ''' <summary>
    ''' Fires for any Visio window. Work is done only while a group edit window is open.
    ''' </summary>
    Private Sub mvarVisioApplication_WindowActivated(ByVal Window As Microsoft.Office.Interop.Visio.Window) Handles mvarVisioApplication.WindowActivated
        'This ensures that if the user switches windows, we bring the group edit window back to the front

        If Not VisioGroupEditWindow Is Nothing Then
            Debug.WriteLine("Activated Window.ID = " & Window.ID)
            ' Windows are matched by caption, so another window with the same caption would also
            ' show the form.
            If Window.Caption = VisioGroupEditWindowCaption Then
                Me.Visible = True
            End If

        End If

    End Sub
#End Region


    ''' <summary>
    ''' Private flag with no side effects. Only SelectionChanged sets it, and only the property
    ''' change handlers read it.
    ''' </summary>
    Private Property LoadingComponentProperties() As Boolean
        Get
            Return mvarLoadingComponentProperties
        End Get
        Set(ByVal Value As Boolean)
            mvarLoadingComponentProperties = Value
        End Set
    End Property

    ''' <summary>
    ''' Loads the selected component into the property controls when exactly one component is
    ''' selected. Otherwise it disables the group and clears the text-value controls. The flag stays
    ''' True throughout, so the control changes made here are not written back.
    ''' </summary>
    Private Sub mvisApp_SelectionChanged(ByVal Window As Microsoft.Office.Interop.Visio.Window) Handles mvarVisioApplication.SelectionChanged

        Dim boolDisableComponentProperties As Boolean
        Dim shpComponent As DsShape
        Dim strComponentClassName As String

        LoadingComponentProperties = True

        'Check to see if exactly one shape is selected
        If Window.Selection.Count = 1 Then

            'Check to make sure that it is a component

            shpComponent = New DsShape(Window.Selection.Item(1))
            strComponentClassName = shpComponent.GetCellStringValue("Prop.DsShapeClassName")


            ' IsDsComponent(False) is the same test btnUnlockComponents uses, so any shape it
            ' accepts becomes the editing target.
            If shpComponent.IsDsComponent(False) Then
                Component = shpComponent
                txtComponentShapeName.Text = CType(shpComponent.Shape, Microsoft.Office.Interop.Visio.IVShape).Name
                chkShowControlHandles.Checked = shpComponent.GetCellBooleanValue("Prop.DsCpShowControlHandles")
                ' The type is set before the parameter because the parameter's setter routes the
                ' value by whichever text-value option is checked at that moment.
                Me.ComponentTextValueType = shpComponent.GetCellIntegerValue("Prop.DsCpTextValueType")
                Me.ComponentTextValueParameter = shpComponent.GetCellStringValue("Prop.DsCpTextValueParameter")
                Dim intTextAlign As Integer = shpComponent.GetCellIntegerValue("Prop.DsCpTextAlign")
                ' The stored alignment is used directly as the combo index, so it must be a valid
                ' index for cbxTextAlignment's items.
                cbxTextAlignment.SelectedIndex = intTextAlign
                chkTextValueShowBoundingRect.Checked = shpComponent.GetCellBooleanValue("Prop.DsCpTextShowBoundingRect")
                Me.ComponentShowHideType = shpComponent.GetCellIntegerValue("Prop.DsCpShowHideType")
                Me.ComponentShowHideParameter = shpComponent.GetCellStringValue("Prop.DsCpShowHideParameter")

            Else
                boolDisableComponentProperties = True

            End If


        Else
            boolDisableComponentProperties = True
        End If


        ' Disabling the group fires grpComponentProperties_EnabledChanged, which also hides the
        ' valid/invalid labels.
        grpComponentProperties.Enabled = Not boolDisableComponentProperties

        ' Only the text-value controls are reset here. The show/hide controls keep the last
        ' component's values, but they are disabled.
        If boolDisableComponentProperties Then
            Component = Nothing
            txtComponentShapeName.Text = ""
            Me.ComponentTextValueType = ComponentTextValueTypes.None
            Me.ComponentTextValueParameter = ""
        End If

        ' Runs on every selection change, including when the group stays enabled.
        ClearValidLightLabels()

        LoadingComponentProperties = False


    End Sub


#Region "Component Text Value"


    ''' <summary>
    ''' These values are stored as integers in Prop.DsCpTextValueType: None 0, Constant 1, Terminal
    ''' 2, Formula 3.
    ''' </summary>
    Public Enum ComponentTextValueTypes
        None
        Constant
        Terminal
        Formula
    End Enum

    ''' <summary>
    ''' Backed only by the option buttons. Setting it checks one of them, which fires
    ''' ComponentTextValue_Changed.
    ''' </summary>
    Private Property ComponentTextValueType() As ComponentTextValueTypes
        Get
            If optTextValueConstant.Checked Then
                Return ComponentTextValueTypes.Constant
            ElseIf optTextValueTerminal.Checked Then
                Return ComponentTextValueTypes.Terminal
            ElseIf optTextValueFormula.Checked Then
                Return ComponentTextValueTypes.Formula
            Else
                Return ComponentTextValueTypes.None
            End If

        End Get

        Set(ByVal Value As ComponentTextValueTypes)
            ' Any value outside Constant, Terminal and Formula, such as a stored 7, falls back to
            ' None.
            Select Case Value
                Case ComponentTextValueTypes.Constant
                    optTextValueConstant.Checked = True
                Case ComponentTextValueTypes.Terminal
                    optTextValueTerminal.Checked = True
                Case ComponentTextValueTypes.Formula
                    optTextValueFormula.Checked = True
                Case Else
                    optTextValueNone.Checked = True
            End Select
        End Set
    End Property

    ''' <summary>
    ''' The getter returns the terminal number as text, the constant or formula text, or "" for
    ''' None.
    ''' </summary>
    Private Property ComponentTextValueParameter() As String
        Get
            Select Case Me.ComponentTextValueType
                Case ComponentTextValueTypes.Constant
                    Return txtTextValueConstant.Text
                Case ComponentTextValueTypes.Terminal
                    Return nudTextValueTerminal.Value.ToString()
                Case ComponentTextValueTypes.Formula
                    Return txtTextValueFormula.Text
                Case Else
                    Return String.Empty
            End Select
        End Get

        Set(ByVal Value As String)
            ' Both text boxes are cleared first so that text from the previous component does not
            ' stay in the control of an option that is not selected.
            txtTextValueFormula.Text = String.Empty
            txtTextValueConstant.Text = String.Empty

            Select Case Me.ComponentTextValueType
                Case ComponentTextValueTypes.Constant
                    txtTextValueConstant.Text = Value
                Case ComponentTextValueTypes.Terminal
                    ' Val gives 0 for non-numeric text, so the terminal number is clamped to 1 to
                    ' 24. For example, "30" becomes 24, and "" or "abc" becomes 1.
                    nudTextValueTerminal.Value = Math.Max(Math.Min(CType(Val(Value), Integer), 24), 1)
                Case ComponentTextValueTypes.Formula
                    txtTextValueFormula.Text = Value
            End Select
        End Set
    End Property


    ''' <summary>
    ''' Rebuilds two cells from the component's stored type and parameter: placeholder text shown in
    ''' placeholder mode, and a calculated-text formula. Returns the result of writing the formula,
    ''' which the caller shows as Valid or Invalid.
    ''' </summary>
    Public Function ComponentUpdateTextFormulas(ByVal shpComponent As DsShape) As Boolean

        ' The type is read from the component's cells, not from the controls, so this works for
        ' any component passed in.
        Dim intTextValueType As ComponentTextValueTypes = shpComponent.GetCellIntegerValue("Prop.DsCpTextValueType")
        Dim strTextValueParameter As String = shpComponent.GetCellStringValue("Prop.DsCpTextValueParameter")
        Dim strCalcValueFormula As String
        Dim strPlaceholderFormula As String

        Select Case intTextValueType
            Case ComponentTextValueTypes.Constant
                ' Embedded quotes are doubled to form a string literal. For example, the text He
                ' said "hi" becomes ="He said ""hi""".
                strCalcValueFormula = ("=""" & strTextValueParameter.Replace("""", """""") & """")
                strPlaceholderFormula = strTextValueParameter
            Case ComponentTextValueTypes.Terminal
                ' The terminal parameter is appended to the clone's NameID. For example, parameter
                ' 3 gives Sheet.12!User.Term3 with placeholder "T3".
                strCalcValueFormula = CType(Shape.Shape, Microsoft.Office.Interop.Visio.IVShape).NameID & "!User.Term" & strTextValueParameter
                strPlaceholderFormula = "T" & strTextValueParameter
            Case ComponentTextValueTypes.Formula
                strCalcValueFormula = strTextValueParameter
                strPlaceholderFormula = "f(x)"
            Case Else
                ' For None or an unknown type, the calculated text is an empty string literal.
                strCalcValueFormula = "="""""
                strPlaceholderFormula = Chr(216)
        End Select

        'Set the Placeholder text typed in text value
        shpComponent.SetCellStringValue("Prop.DsCpTextValuePlaceholder", strPlaceholderFormula)

        'Set the Calculated Text Value
        Return shpComponent.SetCellFormula("Prop.DsCpTextValueCalculated", FindAndReplaceFieldCodesInFormula(shpComponent, strCalcValueFormula))


    End Function


    'Component Properties
    Private Sub EnableDisableTextValueControls()

        txtTextValueConstant.Enabled = optTextValueConstant.Checked
        nudTextValueTerminal.Enabled = optTextValueTerminal.Checked
        txtTextValueFormula.Enabled = optTextValueFormula.Checked

    End Sub

    ''' <summary>
    ''' Index 0, 1 or 2 moves LocPinX to 0, 0.5 or 1 times Width, and the index is stored so
    ''' SelectionChanged can restore the combo.
    ''' </summary>
    Private Sub cbxTextAlignment_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cbxTextAlignment.SelectedIndexChanged

        If LoadingComponentProperties Then Exit Sub

        If Not Component Is Nothing Then

            Dim intTextAlign As Integer = cbxTextAlignment.SelectedIndex

            ' For example, index 1 gives 1/2 = 0.5, formatted as "0.5", so the formula is
            ' "=Width*0.5".
            Component.SetCellFormula("LocPinX", "=Width*" & Format(intTextAlign / 2, "0.0"))
            Component.SetCellIntegerValue("Prop.DsCpTextAlign", intTextAlign)

        End If

    End Sub


    ''' <summary>
    ''' Shared by all seven text-value controls, through handlers attached in Initialize. It stores
    ''' the type and parameter in the component, then regenerates its formulas and shows Valid or
    ''' Invalid depending on the write result.
    ''' </summary>
    Private Sub ComponentTextValue_Changed(ByVal sender As System.Object, ByVal e As System.EventArgs)

        ' The enable/disable step runs before the loading check, so control enablement follows the
        ' loaded component even while writes are suppressed.
        EnableDisableTextValueControls()

        ' Changing an option fires this handler once for the option turning off and once for the
        ' one turning on. Both calls read the same final state, so the component ends up the same.
        If LoadingComponentProperties Then Exit Sub

        If Not Component Is Nothing Then

            Component.SetCellIntegerValue("Prop.DsCpTextValueType", ComponentTextValueType)
            Component.SetCellStringValue("Prop.DsCpTextValueParameter", ComponentTextValueParameter)

            ' The type and parameter cells are written first because ComponentUpdateTextFormulas
            ' reads them back from the component.
            If ComponentUpdateTextFormulas(Component) Then

                lblTextFormulaValid.Text = "Valid"
                lblTextFormulaValid.BackColor = Color.LightGreen
                lblTextFormulaValid.Visible = True
            Else
                lblTextFormulaValid.Text = "Invalid"
                lblTextFormulaValid.BackColor = Color.Red
                lblTextFormulaValid.Visible = True
            End If
        End If


    End Sub

    ''' <summary>
    ''' Writes straight to the component's cell, with no formula rebuild or validity indicator.
    ''' </summary>
    Private Sub chkTextValueShowBoundingRect_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkTextValueShowBoundingRect.CheckedChanged
        If LoadingComponentProperties Then Exit Sub

        If Not Component Is Nothing Then
            Component.SetCellBooleanValue("Prop.DsCpTextShowBoundingRect", chkTextValueShowBoundingRect.Checked)
        End If
    End Sub
#End Region

#Region "Component Show/Hide"

    ''' <summary>
    ''' Stored values: Always 0, Terminal 2, Formula 3. A stored 1 matches no member and is treated
    ''' as Always by both the setter and the formula builder.
    ''' </summary>
    Public Enum ComponentShowHideTypes
        Always
        Terminal = 2
        Formula
    End Enum
    ''' <summary>
    ''' Backed only by the option buttons, just like ComponentTextValueType.
    ''' </summary>
    Private Property ComponentShowHideType() As ComponentShowHideTypes
        Get
            If optShowHideTerminalEmpty.Checked Then
                Return ComponentShowHideTypes.Terminal
            ElseIf optShowHideFormula.Checked Then
                Return ComponentShowHideTypes.Formula
            Else
                Return ComponentShowHideTypes.Always
            End If

        End Get

        Set(ByVal Value As ComponentShowHideTypes)
            Select Case Value
                Case ComponentShowHideTypes.Terminal
                    optShowHideTerminalEmpty.Checked = True
                Case ComponentShowHideTypes.Formula
                    optShowHideFormula.Checked = True
                Case Else
                    optShowHideAlways.Checked = True
            End Select
        End Set
    End Property

    ''' <summary>
    ''' Always and any other type both return "", so only Terminal and Formula store a parameter.
    ''' </summary>
    Private Property ComponentShowHideParameter() As String
        Get
            Select Case Me.ComponentShowHideType
                Case ComponentShowHideTypes.Terminal
                    Return nudShowHideTerminal.Value.ToString()
                Case ComponentShowHideTypes.Formula
                    Return txtShowHideFormula.Text
                Case ComponentShowHideTypes.Always
                    Return String.Empty
                Case Else
                    Return String.Empty
            End Select
        End Get

        Set(ByVal Value As String)
            ' Only the formula box is cleared. The terminal counter keeps its value unless the
            ' Terminal option is selected.
            txtShowHideFormula.Text = String.Empty

            Select Case Me.ComponentShowHideType
                Case ComponentShowHideTypes.Terminal
                    ' Same clamp as for the text value: "0" or non-numeric text gives 1, and
                    ' anything above 24 gives 24.
                    nudShowHideTerminal.Value = Math.Max(Math.Min(CType(Val(Value), Integer), 24), 1)
                Case ComponentShowHideTypes.Formula
                    txtShowHideFormula.Text = Value
            End Select
        End Set
    End Property

    ''' <summary>
    ''' Builds the show/hide formula from the component's stored type. A formula result of "0" means
    ''' the component is always shown. Returns the write result for the Valid/Invalid indicator.
    ''' </summary>
    Public Function ComponentUpdateShowHideFormula(ByVal shpComponent As DsShape) As Boolean

        Dim intShowHideType As ComponentShowHideTypes = shpComponent.GetCellIntegerValue("Prop.DsCpShowHideType")
        Dim strShowHideParameter As String = shpComponent.GetCellStringValue("Prop.DsCpShowHideParameter")
        Dim strShowHideFormula As String

        ' A cell value that matches no member, such as 1, falls through to the Case Else result
        ' "0", the same as Always.
        Select Case intShowHideType
            Case ComponentShowHideTypes.Always
                strShowHideFormula = "0"
            Case ComponentShowHideTypes.Terminal
                ' For the Terminal type, the formula tests the clone's User.Term cell against an
                ' empty string with StrSame. The terminal number is taken from nudShowHideTerminal
                ' on this form.
                strShowHideFormula = "StrSame(" & CType(Shape.Shape, Microsoft.Office.Interop.Visio.IVShape).NameID & "!User.Term" & nudShowHideTerminal.Value.ToString() & ",""" & """)"
            Case ComponentShowHideTypes.Formula
                strShowHideFormula = strShowHideParameter
            Case Else
                strShowHideFormula = "0"
        End Select


        ' {SC} codes in the formula are replaced with the clone's NameID before it is written.
        Return shpComponent.SetCellFormula("Prop.DsCpShowHideCalculated", FindAndReplaceFieldCodesInFormula(shpComponent, strShowHideFormula))

    End Function

    ''' <summary>
    ''' Each input is enabled only while its matching option is checked.
    ''' </summary>
    Private Sub EnableDisableShowHideControls()
        nudShowHideTerminal.Enabled = optShowHideTerminalEmpty.Checked
        txtShowHideFormula.Enabled = optShowHideFormula.Checked

    End Sub

    ''' <summary>
    ''' Shared by the five show/hide controls attached in Initialize. It follows the same order as
    ''' the text-value handler: write the type and parameter, rebuild the formula, then show the
    ''' result.
    ''' </summary>
    Private Sub ComponentShowHide_Changed(ByVal sender As System.Object, ByVal e As System.EventArgs)
        EnableDisableShowHideControls()

        If LoadingComponentProperties Then Exit Sub

        If Not Component Is Nothing Then
            Component.SetCellIntegerValue("Prop.DsCpShowHideType", ComponentShowHideType)
            Component.SetCellStringValue("Prop.DsCpShowHideParameter", ComponentShowHideParameter)

            If ComponentUpdateShowHideFormula(Component) Then
                lblShowHideFormulaValid.Text = "Valid"
                lblShowHideFormulaValid.BackColor = Color.LightGreen
                lblShowHideFormulaValid.Visible = True
            Else
                lblShowHideFormulaValid.Text = "Invalid"
                lblShowHideFormulaValid.BackColor = Color.Red
                lblShowHideFormulaValid.Visible = True
            End If

        End If

    End Sub


    ''' <summary>
    ''' Only this cell is written. The handle rows themselves change at the next lock, which checks
    ''' this flag for each component.
    ''' </summary>
    Private Sub chkShowControlHandles_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles chkShowControlHandles.CheckedChanged
        If LoadingComponentProperties Then Exit Sub

        If Not Component Is Nothing Then
            Component.SetCellBooleanValue("Prop.DsCpShowControlHandles", chkShowControlHandles.Checked)
        End If
    End Sub

    ''' <summary>
    ''' The rename is applied on validation, when focus leaves the box, not on every keystroke.
    ''' </summary>
    Private Sub txtComponentShapeName_Validating(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles txtComponentShapeName.Validating
        If LoadingComponentProperties Then Return

        If Not Component Is Nothing Then
            ' The shape's Name is changed, not its NameID, so the cross-shape formulas built from
            ' NameID stay valid.
            CType(Component.Shape, Microsoft.Office.Interop.Visio.IVShape).Name = txtComponentShapeName.Text
        End If
    End Sub
#End Region


    ''' <summary>
    ''' Hides stale Valid/Invalid indicators whenever the group becomes disabled, which happens when
    ''' the selection is not a single component.
    ''' </summary>
    Private Sub grpComponentProperties_EnabledChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles grpComponentProperties.EnabledChanged
        If Not grpComponentProperties.Enabled Then
            ClearValidLightLabels()
        End If
    End Sub
End Class
