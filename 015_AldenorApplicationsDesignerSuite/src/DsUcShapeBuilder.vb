Imports Microsoft.Office.Interop
Imports Microsoft.VisualBasic.DateAndTime
Imports Microsoft.VisualBasic.DateFormat

Imports Aldenor.Data
Imports Aldenor.IO
Imports Aldenor.IO.SwFile
Imports Aldenor.Office
Imports Aldenor.Data.SwIniFile
Imports Aldenor.Types
Imports Aldenor.Applications.DesignerSuite.DsComplexShape
Imports Aldenor.Applications.DesignerSuite.DsCellNames

''' <summary>
''' Builds controller shapes on a Visio page and fills in their part, label and wiring-point cells.
''' Placement state (VisPage, ParentShape) lives in the properties, so the methods depend on being
''' called in the order StartShapeBuildProcess uses.
''' </summary>
Public Class DsUcShapeBuilder


    Public Property AppVisio As Visio.Application
    Public Property VisPage As Visio.Page
    Public Property ParentShape As Visio.Shape
    Public Property ControllerShape As Visio.Shape

    ' Create the Part Properties Form
    ' ------------------------------------------------------------------------------------------
    Private PartInfoForm As New frmDsPartPropertiesController

    ''' <summary>
    ''' Draws one grouped controller shape for each known class name in listShapeClasses, in list order.
    ''' WatchIt may be Nothing. Only the GetController calls in the loop write errorMessage, and
    ''' that text is returned.
    ''' </summary>
    Public Function StartShapeBuildProcess(ByVal visPage As Visio.Page, ByVal listShapeClasses As List(Of String), _
                                           ByRef WatchIt As DsUcWatchIt, ByVal boolDisplayShapeClass As Boolean, _
                                           ByVal boolUseDiagnosticValues As Boolean, ByVal boolIsCompiler As Boolean) As String

        Dim errorMessage As String = String.Empty


        ' ----------------------------------
        ' start shape builder process
        ' ----------------------------------
        ' Instantiate a new controller shape
        ' Active Page
        ' Application (Visio)
        ' Turn off screen updating (Visio)
        Dim ctlShapeGrp As Visio.Shape = Nothing
        ' Sets the VisPage property. UpdatePageLayoutCoordinates may later replace it with a newly
        ' added page, so shapes after that point are drawn on the new page.
        VisPage = visPage
        AppVisio = visPage.Application
        ' Screen updating is switched back on only after the loop has finished.
        AppVisio.ScreenUpdating = False


        ' find the bottom left hand corner of page
        ' find the first available place on page to draw shapes
        ' ----------------------------------
        ' find place on the page
        ' ----------------------------------
        Dim StartPtX1 As Double = 3 '(V)    'upper left hand corner of the shape being drawn and placed on the page
        Dim StartPtX2 As Double = 0 '(U)    'lower right hand corner of the shape being drawn and used to make add'l shapes
        Dim StartPtY1 As Double = 2 '(V)    'upper left hand corner of the shape being drawn and placed on the page
        Dim StartPtY2 As Double = 0 '(U)    'lower right hand corner of the shape being drawn and used to make add'l shapes


        ' --------------------------------------------
        ' p a g e   t o o   s m a l l  ?
        ' --------------------------------------------

        ' Get the first available place on the page.  If there is no room left, then add a new page

        ' loop for each shape that needs to be drawn
        Dim intIdx As Integer
        ' An empty list draws nothing, leaves ControllerShape unchanged and returns an empty
        ' string.
        For intIdx = 0 To listShapeClasses.Count - 1
            ' Get the controller and let it do all the work to draw the shape and put it on the page
            ' Get the shape class we will be drawing and display it to the user
            Dim strShapeClassName As String
            strShapeClassName = listShapeClasses(intIdx).ToString
            If Not WatchIt Is Nothing Then WatchIt.StartTimer(strShapeClassName)
            ' Any failure text from GetController is written into errorMessage through ByRef.
            Dim ctlController As DsUcController = DsUcControllerDictionary.GetController(strShapeClassName, errorMessage)
            ' A class with no controller is not drawn; its error text is returned after the loop.
            If ctlController Is Nothing Then Continue For

            ' Get x and y coordinates for top left corner of shape
            UpdatePageLayoutCoordinates(ctlController, StartPtX1, StartPtX2, StartPtY1, StartPtY2)

            ' create the device and place it on the page
            ' This is the code that draws the shape and also shows and collects properties from the form
            AppVisio.Documents.OpenEx(FileSpec("RM") & "\Universal Controller\\UCStencil.vss", 6)


            ' ------------------------------
            '  Draw the Background Shape
            ' ------------------------------
            ' draw a box that bounds our shape
            ' Create a group object to put all the components in
            ' name the background shape the same name as the stencil shape
            ParentShape = VisPage.DrawRectangle(StartPtX1, StartPtY2, StartPtX2, StartPtY1)
            ' The rectangle gets the class name before it is grouped.
            ParentShape.Name = strShapeClassName
            SwVisioShape.SetCellBooleanValue(ParentShape, "Geometry1.NoFill", True)

            ' Grouping returns a new group shape. From here on, ParentShape is the group, so every
            ' cell and property below lands on the group and not on the rectangle.
            ParentShape = ParentShape.Group
            ' Only the most recent group is kept, so after the loop only the last shape drawn is
            ' selected and stored in ControllerShape.
            ctlShapeGrp = ParentShape
            SwVisioShape.SetCellStringValue(ParentShape, "Prop.DsShapeClassName", "Ds.Shape.Controller." & strShapeClassName)
            ' Set the property so the FMD knows which class of shape to display properties for
            If boolDisplayShapeClass Then ParentShape.Text = listShapeClasses(intIdx).ToString

            ' This must come before ActivatePartPropertyForm, because the form reads its starting
            ' values back from these cells.
            AddSmartShapeProperties(New DsShape(ParentShape), strShapeClassName, SmartShapeType.Part, SwFile.FileSpecWithoutExt(ctlController.StencilFileName))

            ' set the unique id for the new background shape
            Dim strID As String
            strID = ParentShape.UniqueID(UID)

            ' ActivatePartPropertyForm works on the ParentShape property, so it has to run before
            ' ParentShape is cleared below.
            ActivatePartPropertyForm(strShapeClassName, WatchIt, True, False, boolUseDiagnosticValues, boolIsCompiler)

            ' Cleanup
            ParentShape = Nothing


            ' Show how long this shape took to go through this process
            If Not WatchIt Is Nothing Then WatchIt.StopTimer(strShapeClassName)
        Next
        AppVisio.ScreenUpdating = True

        ' Select all the shapes after they have been added.
        If Not ctlShapeGrp Is Nothing Then
            Try
                ' A failed selection is ignored. ControllerShape is still set afterwards.
                AppVisio.ActiveWindow.Select(ctlShapeGrp, Visio.VisSelectArgs.visSelect)
            Catch ex As Exception
                ' do nothing
            End Try
            ControllerShape = ctlShapeGrp
        End If
        AppVisio = Nothing


        Return errorMessage

    End Function

    ''' <summary>
    ''' Opens a fresh part property form for ParentShape, or fills it with defaults when running
    ''' with diagnostic values or from the compiler. ParentShape must already be set.
    ''' </summary>
    Public Sub ActivatePartPropertyForm(ByVal strShapeClassName As String, ByVal WatchIt As DsUcWatchIt, ByVal boolDrawShape As Boolean, _
                                        ByVal boolShowCellBorders As Boolean, ByVal boolUseDiagnosticValues As Boolean, _
                                        ByVal boolIsCompiler As Boolean)

        Dim errorMessage As String = String.Empty
        Dim ctlController As DsUcController = DsUcControllerDictionary.GetController(strShapeClassName, errorMessage)

        ' A new form is created on every call because the previous one is disposed at the end of
        ' this method.
        PartInfoForm = New frmDsPartPropertiesController

        ' add the correct labels and components onto the form
        ctlController.AddTabPages(PartInfoForm, boolShowCellBorders)

        '  change default form size if told to do so
        If ctlController.DialogWidth > 0 Then PartInfoForm.Width = ctlController.DialogWidth
        If ctlController.DialogHeight > 0 Then PartInfoForm.Height = ctlController.DialogHeight

        ' The application path is captured before DsGlobals is built and written back afterwards,
        ' so the path on entry is the one in effect when the form initializes.
        Dim appPath As String = ApplicationPath(2)

        ' Setup the Global object for this shape.  This should fool the tools into thinking that the
        ' current project is a shape build project but really, just creating a mini Global object as apart of this one shape
        Dim ctlGlobals As New DsGlobals(True)
        ctlGlobals.Project.Ds2FileFullPath = "C:\Aldenor\TfsSource\Designer Suite\Universal Controller Testbench\Universal Controller Testbench"
        ctlGlobals.Project.IsProjectOpen = True

        ApplicationPathSet(appPath)
        ' Update the part properties by reading the data from the current shape
        PartInfoForm.Initialize(ParentShape, ctlGlobals, boolUseDiagnosticValues)

        ' Insert Dictionary values into Form
        DsUcControllerDictionary.LoadFormValuesFromShape(ParentShape, PartInfoForm, boolUseDiagnosticValues)
        ' AddTabPages must have put a TextBox named txtBOMTag on the form. Find(...)(0) throws
        ' when there is none. This overwrites any BOM tag loaded from the shape just above.
        CType(PartInfoForm.Controls.Find("txtBOMTag", True)(0), TextBox).Text = strShapeClassName
        If Not WatchIt Is Nothing Then WatchIt.UpdateTimer(strShapeClassName, "Activate Part Property Form")

        ' if we are in diagnostic boolean     OR  this form is being called from the Compiler module
        PartInfoForm.SetToDiagnosticValues = boolUseDiagnosticValues
        ' When using diagnostic values or running from the compiler, no dialog is shown and the
        ' defaults are always saved to the shape.
        If boolUseDiagnosticValues OrElse boolIsCompiler Then
            PartInfoForm.SetToDefaultValues = True
            PartInfoForm.SavePartPropertiesToShape()
            DsUcControllerDictionary.SaveFormValuesToShape(ParentShape, PartInfoForm, boolUseDiagnosticValues, True)
        Else
            ' Display the form to the user and wait to see what they do
            ' if ok then save the values to the Dictionary
            ' ----------------------------------
            PartInfoForm.ShowDialog()

            ' Any result other than OK leaves the shape cells untouched. DrawShape below still
            ' runs.
            If PartInfoForm.DialogResult = System.Windows.Forms.DialogResult.OK Then
                DsUcControllerDictionary.SaveFormValuesToShape(ParentShape, PartInfoForm, boolUseDiagnosticValues, False)
            End If
        End If

        If boolDrawShape Then ctlController.DrawShape(ParentShape)
        ' The form is disposed here, after its values have been saved and the shape drawn.
        PartInfoForm.Dispose()
    End Sub


    ''' <summary>
    ''' Attaches to a running Visio if one exists, otherwise starts a new instance. Either way, the
    ''' active page is sized to 17 x 11 in.
    ''' </summary>
    Public Function StartVisio() As Visio.Application
        ' ----------------------------------
        ' start Visio
        ' ----------------------------------
        Dim ctlVisio As Visio.Application = Nothing
        Dim objVisPage As Visio.Page

        ' The check is by process name only, so any running VISIO process makes GetObject the path
        ' taken.
        If Process.GetProcessesByName("VISIO").Length > 0 Then
            ctlVisio = CType(GetObject(, "visio.application"), Visio.Application)  ' Set to active object instance.
        Else
            ctlVisio = CType(CreateObject("visio.application"), Visio.Application)  ' Set to new instance.
        End If

        ' A blank document is added only when none are open, so that ActivePage can exist.
        If ctlVisio.Documents.Count <= 0 Then
            ' if none exist then create one
            ctlVisio.Documents.Add("")
        End If

        ' ActivePage can be Nothing, for example when no drawing window is active. In that case
        ' the page is left unsized.
        VisPage = ctlVisio.ActivePage
        If Not VisPage Is Nothing Then
            objVisPage = VisPage
            objVisPage.PageSheet.CellsU("PageWidth").FormulaU = "17 in"
            objVisPage.PageSheet.CellsU("PageHeight").FormulaU = "11 in"
            objVisPage.PageSheet.CellsU("PaperKind").FormulaU = "17"  '  Paper size is 11 X 17
            objVisPage = Nothing
        End If
        Return ctlVisio
    End Function

    ''' <summary>
    ''' Advances the layout position for the next shape. All values are in inches on a 17 x 11 page,
    ''' and Y grows upward on a Visio page. Example, starting from X1=3, X2=0, Y1=2, Y2=0 with 4 x 3
    ''' shapes: first 3..7 / 2..5, second 10..14 / 2..5, third 14+4+4=22&gt;17, so it wraps to 3..7
    ''' / 7..10.
    ''' </summary>
    Private Sub UpdatePageLayoutCoordinates(ByVal controller As DsUcController, ByRef X1 As Double, ByRef X2 As Double, ByRef Y1 As Double, ByRef Y2 As Double)

        '   out of room to the right
        If X2 + controller.Width + 4 > 17 Then
            ' On a wrap, the new row starts 2 in above the Y2 of the shape placed just before it.
            X1 = 3
            Y1 = Y2 + 2
        Else
            ' Each shape in a row starts 3 in to the right of the previous shape's right edge.
            X1 = X2 + 3
        End If

        ' Build the lower right hand coordinate based on the size of the controller (box size)
        X2 = X1 + controller.Width

        '   out of room on the page.  Need to make a new page and put this panel on the new page
        If Y1 + controller.Height > 11 Then
            ' The new page gets the same 17 x 11 setup as the first one. X1 and X2 chosen above
            ' are kept.
            AppVisio.ActiveDocument.Pages.Add()
            AppVisio.ActivePage.PageSheet.CellsU("PageWidth").FormulaU = "17 in"
            AppVisio.ActivePage.PageSheet.CellsU("PageHeight").FormulaU = "11 in"
            AppVisio.ActivePage.PageSheet.CellsU("PaperKind").FormulaU = "17"  '  Paper size is 11 X 17
            ' Updating VisPage is what makes DrawRectangle use the new page.
            VisPage = AppVisio.ActivePage
            Y1 = 2
        End If

        ' Y2 is the top of this shape, and it is the value the next wrap measures from.
        Y2 = Y1 + controller.Height

    End Sub



    ''' <summary>
    ''' Writes the default cells, action, control rows and labels for the given smart shape type.
    ''' Returns False and changes nothing when GetController finds no controller for the class name.
    ''' </summary>
    Private Function AddSmartShapeProperties(ByVal shp As DsShape, ByVal strShapeClassName As String, ByVal intSmartShapeType As SmartShapeType, ByVal strStencilName As String) As Boolean
        Dim errorMessage As String = String.Empty
        Dim ctlController As DsUcController = DsUcControllerDictionary.GetController(strShapeClassName, errorMessage)
        If ctlController Is Nothing Then Return False

        ' Add the user defined rows for each type of shape 
        ' ------------------------------------------------------------------------------------
        Select Case intSmartShapeType
            Case SmartShapeType.Part
                ' Get rid of any page tabs on the back of the shape
                While shp.Shape.RowCount(Visio.VisSectionIndices.visSectionUser) > 0
                    shp.Shape.DeleteRow(Visio.VisSectionIndices.visSectionUser, 0)
                End While
                shp.SetCellIntegerValue(C_U51, 0)
                shp.SetCellIntegerValue(C_U52, 0)
                shp.SetCellIntegerValue(C_U60, 1)
                shp.SetCellIntegerValue(C_U54, 1)
                shp.SetCellIntegerValue(C_U66, 0)
                shp.SetCellIntegerValue(C_U67, 0)
                shp.SetCellIntegerValue(C_U55, 0)
                shp.SetCellIntegerValue(C_Unique, HyperlinkUniqueCheck.No)
                shp.SetCellStringValue(C_P10, "Description")        ' Prop.P10
                shp.SetCellStringValue(C_P11, "BOM Tag")            ' Prop.P11
                shp.SetCellStringValue(C_P12, "Part Number")        ' Prop.P12
                shp.SetCellIntegerValue(C_P13, 1)                   ' Prop.P13
                shp.SetCellStringValue(C_P14, "Default")            ' Prop.P14
                shp.SetCellStringValue(C_P20, "")                   ' Prop.P20
                ' Set the note and defaults
                shp.SetCellStringValue(C_P35, "Note:")
                shp.SetCellStringValue(C_P36, "Vendor")
                shp.SetCellStringValue(C_P37, "Range")
                shp.SetCellStringValue(C_P66, "Panel")
                shp.SetCellStringValue(C_P67, "Location")
                shp.SetCellStringValue(C_P46, "Manufacturer")
                shp.SetCellStringValue(C_PDF, "")
                shp.SetCellIntegerValue(C_P21, PartsDbPartType.Device)
                shp.SetCellStringValue(C_P38, "")                   ' Prop.P38
                ' Accessory cells
                For i As Integer = 1 To Accmax
                    shp.SetCellIntegerValue(Accessory.ShowOnBom(i), 1)
                    shp.SetCellIntegerValue(Accessory.Quantity(i), 0)
                    shp.SetCellStringValue(Accessory.PartNumber(i), "")
                    shp.SetCellStringValue(Accessory.Description(i), "")
                    shp.SetCellStringValue(Accessory.Vendor(i), "")
                    shp.SetCellStringValue(Accessory.Mfg(i), "")
                Next
                ' Term Fields
                For i As Integer = 1 To frmDsPartProperties.NumberOfTermFields
                    shp.SetCellStringValue(Part.TermField(i), "")
                Next
                shp.SetCellStringValue(U_TermAmt, "0")

                shp.SetCellBooleanValue(NoObjHandles, True)
                shp.SetCellBooleanValue(NoCtlHandles, False)
                shp.SetCellBooleanValue(NoAlignBox, False)
                shp.SetCellIntegerValue(SelectMode, 0)
                shp.SetCellIntegerValue(C_FillPattern, 0)
                shp.SetCellDoubleValue(C_FillFgTrans, 100)
                shp.SetCellDoubleValue(C_FillBgTrans, 100)
                shp.SetCellStringValue(Prop.DsShapeClassName, "Ds.Shape.Controller." & strShapeClassName)
                shp.Shape.Name = strShapeClassName
                shp.SetCellIntegerValue(Prop.DsShapeVersion, ctlController.ShapeVersion)
                shp.SetCellStringValue(Prop.P1A, "0:0:0:0:0")
                shp.SetCellFormula(C_P99, ctlController.BusTypeFormula)  ' Set the PLC rack PLC type and Bus type to the value in the UC 
                ' An empty DefaultPartNumber falls back to the class name. The same value is also
                ' used as the parts-database lookup key.
                Dim strPartNumber As String = IIf(ctlController.DefaultPartNumber <> "", ctlController.DefaultPartNumber, strShapeClassName)
                shp.SetCellStringValue(Prop.P12, strPartNumber)
                shp.SetCellStringValue(Prop.P11, ctlController.DefaultBomTag)
                ' The database values overwrite the Description, Manufacturer and Vendor
                ' placeholders set above, but only when the part is found.
                PopulatePartDatabaseCells(shp, strPartNumber)
                shp.SetCellIntegerValue(Prop.DsPartFilterType, DsPartFilterTypeE.NotAssigned)
                ' Double-click and the action row share one formula. For a stencil named UC100 it
                ' reads =CALLTHIS("runStencil","DS2000","Controller","UC100").
                Dim strEventCode As String = "=CALLTHIS(""runStencil"",""DS2000"",""Controller"",""" & strStencilName & """)"
                shp.CreateActionRow("Controller Properties...", strEventCode)
                shp.SetCellFormula(C_EventDblClick, strEventCode)
                ' add a floating labels
                ' TopLeftText
                ' ---------------------------------------------
                CreateDevicePointListCells(shp, ctlController)

                ' The seven control rows come in the same order as the seven labels below. The
                ' i-th row's last formula uses the same User cell as label number i (U52, none,
                ' U51, U54, U60, U66, U67), so change both together. The offset is joined in as
                ' text: with an offset of 0.25, this gives "=Height + 0.1 + 0.25".
                shp.CreateControlRow("=Width*0.5", "=Height + 0.1 + " & ctlController.FloatingLabelTopOffset, "=Controls.X1", "=Controls.Y1", "=0", "=If(User.U52=0,0,5)")
                ' BottomRightText
                ' ---------------------------------------------
                shp.CreateControlRow("=Width*0.5", "=-0.1 - " & ctlController.FloatingLabelBottomOffset, "=Controls.X2", "=Controls.Y2", "=0", "=0")
                ' BottomMidText
                ' ---------------------------------------------
                shp.CreateControlRow("=Width*0.5", "=-0.2 - " & ctlController.FloatingLabelBottomOffset, "=Controls.X3", "=Controls.Y3", "=0", "=If(User.U51=0,0,5)")
                ' BottomLeft
                ' ---------------------------------------------
                shp.CreateControlRow("=Width*0.5", "=Height + 0.2 + " & ctlController.FloatingLabelTopOffset, "=Controls.X4", "=Controls.Y4", "=0", "=If(User.U54=0,0,5)")
                ' BottomMidLeftText
                ' ---------------------------------------------
                shp.CreateControlRow("=Width*0.5", "=-0.3 - " & ctlController.FloatingLabelBottomOffset, "=Controls.X5", "=Controls.Y5", "=0", "=If(User.U60=0,0,5)")
                ' BottomMidRightText
                ' ---------------------------------------------
                shp.CreateControlRow("=Width*0.5", "=-0.4 - " & ctlController.FloatingLabelBottomOffset, "=Controls.X6", "=Controls.Y6", "=0", "=If(User.U66=0,0,5)")
                ' BottomMiddleText
                ' ---------------------------------------------
                shp.CreateControlRow("=Width*0.5", "=-0.5 - " & ctlController.FloatingLabelBottomOffset, "=Controls.X7", "=Controls.Y7", "=0", "=If(User.U67=0,0,5)")

                '   add the labels to the shape
                ' --------------------------------------------
                Dim strShapeIdName As String = CStr(shp.Shape.NameID)
                ' Each label's text is a formula pointing back to this shape's Prop cell by
                ' NameID, so the labels follow later edits to those properties.
                Dim ShapeText As New CreateTextComponentParameters("PartDescriptionLabel", 6, "=" & strShapeIdName & "!Prop.P10", "{Description}", "=" & strShapeIdName & "!User.U52", strShapeIdName, 1, Library.BuiltIn)
                DsComplexShape.CreateTextComponent(shp.Shape, ShapeText)

                ShapeText = New CreateTextComponentParameters("PartBomTagLabel", 6, "=" & strShapeIdName & "!Prop.P11", "{BOMTag}", "=0", strShapeIdName, 2, Library.LabelBuiltIn)
                DsComplexShape.CreateTextComponent(shp.Shape, ShapeText)

                ShapeText = New CreateTextComponentParameters("PartNumberLabel", 6, "=" & strShapeIdName & "!Prop.P12", "{PartNumber}", "=" & strShapeIdName & "!User.U51", strShapeIdName, 3, Library.LabelBuiltIn)
                DsComplexShape.CreateTextComponent(shp.Shape, ShapeText)

                ShapeText = New CreateTextComponentParameters("PartRangeLabel", 6, "=" & strShapeIdName & "!Prop.P37", "{Range}", "=" & strShapeIdName & "!User.U54", strShapeIdName, 4, Library.LabelBuiltIn)
                DsComplexShape.CreateTextComponent(shp.Shape, ShapeText)

                ShapeText = New CreateTextComponentParameters("PartNoteLabel", 6, "=" & strShapeIdName & "!Prop.P35", "{Note}", "=" & strShapeIdName & "!User.U60", strShapeIdName, 5, Library.LabelBuiltIn)
                DsComplexShape.CreateTextComponent(shp.Shape, ShapeText)

                ShapeText = New CreateTextComponentParameters("PartPanelLabel", 6, "=" & strShapeIdName & "!Prop.P66", "{Panel}", "=" & strShapeIdName & "!User.U66", strShapeIdName, 6, Library.LabelBuiltIn)
                DsComplexShape.CreateTextComponent(shp.Shape, ShapeText)

                ShapeText = New CreateTextComponentParameters("PartLocationLabel", 6, "=" & strShapeIdName & "!Prop.P67", "{Location}", "=" & strShapeIdName & "!User.U67", strShapeIdName, 7, Library.LabelBuiltIn)
                DsComplexShape.CreateTextComponent(shp.Shape, ShapeText)

                ' add the labels for the panel
            Case SmartShapeType.Panel
                shp.SetCellIntegerValue(Part.DField(1), 5)
                shp.SetCellIntegerValue(Part.DField(2), 5)
                shp.SetCellIntegerValue(Part.DField(3), 5)
                shp.SetCellIntegerValue(Part.DField(4), 0)
                ' User.MountedIn is not used anywhere, BUT it is still looked for in Excel COntroller Reports
                shp.SetCellStringValue(U_MountedIn, "TCP1")       'User.Mountedin
                shp.SetCellStringValue(U_MountedOn, "Subpanel")
                shp.SetCellStringValue(U_Type, "SMARTCLONE")
                shp.SetCellStringValue(Prop.P15, "Device Tag")  ' Prop.P15
                ' Setup the double click event code

                Dim EventCode As String = "=CALLTHIS(""runStencil"",""DS2000"",""PANELPROF"",""Page_Add_Ins"")"
                shp.CreateActionRow("&Edit Device", EventCode)
                shp.SetCellFormula(C_EventDblClick, EventCode)
                shp.CreateControlRow("=Width*0.5", "=Height + 0.1", "=Controls.X1", "=Controls.Y1", "=0", "=0")
                ' ___________________________________
                '  Point all the properties together
                shp.SetCellFormula("Width", "=GUARD(IF(User.D3=0, Height, User.D3/5))")
                ' Together with the Width formula above, both sizes are guarded and derived from
                ' User.D cells. With D2=10 and D3=0, Height is 2 and Width follows Height. With
                ' D3=15, Width is 3.
                shp.SetCellFormula("Height", "=GUARD(User.D2/5)")

                ' add the label to the shape
                Dim strShapeIdName As String = shp.Shape.NameID
                Dim ShapeText As New CreateTextComponentParameters("DeviceTagLabel", 6, "=" & strShapeIdName & "!Prop.P15", "{DeviceTag}", "=0", strShapeIdName, 1, Library.BuiltIn)
                DsComplexShape.CreateTextComponent(shp.Shape, ShapeText)
                shp.SetCellIntegerValue(SelectMode, 0)
                shp.SetCellBooleanValue(NoAlignBox, True)
            ' These two types only set an event formula. Nothing else is written for them.
            Case SmartShapeType.UngroupOnDrop
                shp.SetCellFormula(C_EventDrop, "=CALLTHIS(""RunStencil"", ""DS2000"", ""DSUngrp"", ""Page_Add_Ins"")")
            Case SmartShapeType.UngroupOnDoubleClick
                shp.SetCellFormula(C_EventDblClick, "=CALLTHIS(""RunStencil"", ""DS2000"", ""DSUngrp"", ""Page_Add_Ins"")")
        End Select
        Return True
    End Function

    ''' <summary>
    ''' Fills description, manufacturer, vendor, PDF and accessory class from the parts database.
    ''' The database path comes from the database/Parts entry of the Designer Suite 2005.ini file in
    ''' the Windows directory.
    ''' </summary>
    Private Sub PopulatePartDatabaseCells(ByVal shpController As DsShape, ByVal strMfgPartNumber As String)

        ' Get the path and open the Parts database
        Dim strDesignerSuiteIniFilePath As String = WindowsDirectory() & "\Designer Suite 2005.ini"
        Dim IniFile As SwIniFile = New SwIniFile(strDesignerSuiteIniFilePath)
        ' When the entry is missing, the empty default is passed on as the database path.
        Dim PartsDbPath As String = IniFile.ReadEntry("database", "Parts", "", False)
        Dim ctlPartsDb As New PartsDb(PartsDbPath)
        ' open the part number table and fill in the information for this part
        Dim tblPart As PartsDbPart = ctlPartsDb.LoadPart(strMfgPartNumber, "", "")
        ' When no part matches, every cell keeps the value it already had.
        If Not tblPart Is Nothing Then
            shpController.SetCellStringValue("Prop.P10", tblPart.Description)
            shpController.SetCellStringValue("User.MfgID", tblPart.MfgID)
            shpController.SetCellStringValue("Prop.P46", tblPart.MfgName)
            shpController.SetCellStringValue("Prop.P36", tblPart.VendorName)
            shpController.SetCellStringValue("User.PDF", tblPart.PDF)
            shpController.SetCellStringValue("User.AccessoryClass", tblPart.AccessoryClass)
        End If
    End Sub

    ''' <summary>
    ''' Collects IO point text per signal type and stores it in User.AIDATA, User.AODATA,
    ''' User.DIDATA and User.DODATA.
    ''' </summary>
    Private Sub CreateDevicePointListCells(ByVal shpController As DsShape, ByVal controller As DsUcController)

        ' Index 0 is unused in both arrays, so slots 1 to 4 line up with AI, AO, DI and DO.
        Dim strText() As String = New String(4) {}
        Dim strMultiDestArray() As String = New String(4) {"", "AI", "AO", "DI", "DO"}

        For Each tabPageTables As DsUcTabPageIoPointTable In controller.GetAllIoPointTables
            For Each point As DsUcPoint In tabPageTables.TabPageRowPoints
                ' Write the data to the local shape general cells
                Dim terminalB As DsUcTerminalBase = point.TerminalA
                Dim terminalA As DsUcTerminalBase = point.TerminalB
                ' Points that lack either terminal are skipped entirely.
                If Not terminalB Is Nothing AndAlso Not terminalA Is Nothing Then

                    Dim strTemp As String
                    Dim strText1 As String = point.PointText
                    ' When PointText is empty, terminalB's text is used. Each entry is
                    ' "text,terminalText," with a trailing comma. Two AI points give, for example,
                    ' "SAT,1,RAT,3,".
                    If strText1 = String.Empty Then strText1 = terminalB.TerminalText
                    strTemp = strText1 & "," & terminalA.TerminalText & ","

                    ' Save the point to the shape
                    Select Case point.PointType
                        Case "AI"
                            strText(1) = strText(1) + strTemp
                        Case "AO"
                            strText(2) = strText(2) + strTemp
                        Case "DI"
                            strText(3) = strText(3) + strTemp
                        Case "DO"
                            strText(4) = strText(4) + strTemp

                        ' Universal points are listed in both matching types: UI in AI and DI, UO
                        ' in AO and DO. Any other PointType is ignored.
                        Case "UI"
                            strText(1) = strText(1) + strTemp
                            strText(3) = strText(3) + strTemp
                        Case "UO"
                            strText(2) = strText(2) + strTemp
                            strText(4) = strText(4) + strTemp
                    End Select ' Record Type
                End If
            Next
        Next

        ' save the four io points into the shape
        For i As Integer = 1 To 4
            ' An untouched slot is Nothing, which VB compares as equal to String.Empty, so types
            ' with no points create no cell.
            If strText(i) <> String.Empty Then SwVisioShape.SetCellStringValue(shpController.Shape, "User." & strMultiDestArray(i) & "DATA", strText(i))
        Next


    End Sub

#Region " Cell names and values written by AddSmartShapeProperties (short names of DsCellNames) "
    Private Const C_U51 As String = DsCellNames.Part.HidePartNumber, C_U52 As String = DsCellNames.Part.HideDescription, C_U54 As String = DsCellNames.Part.HideRange
    Private Const C_U55 As String = DsCellNames.Part.ShowOnBom, C_U60 As String = DsCellNames.Part.HideNote, C_U66 As String = DsCellNames.Part.HidePanel
    Private Const C_U67 As String = DsCellNames.Part.HideLocation, C_Unique As String = DsCellNames.Part.IsNotTypical, U_TermAmt As String = DsCellNames.Part.TermAmt
    Private Const C_P10 As String = DsCellNames.Part.Description, C_P11 As String = DsCellNames.Part.BomTag, C_P12 As String = DsCellNames.Part.PartNumber
    Private Const C_P13 As String = DsCellNames.Part.Quantity, C_P14 As String = DsCellNames.Part.System, C_P20 As String = DsCellNames.Part.Trade
    Private Const C_P21 As String = DsCellNames.Part.Footage, C_P35 As String = DsCellNames.Part.Note, C_P36 As String = DsCellNames.Part.Vendor
    Private Const C_P37 As String = DsCellNames.Part.Range, C_P38 As String = DsCellNames.Part.CableType, C_P46 As String = DsCellNames.Part.Mfg
    Private Const C_P66 As String = DsCellNames.Part.Panel, C_P67 As String = DsCellNames.Part.Location, C_PDF As String = DsCellNames.Part.Pdf
    Private Const C_P99 As String = DsCellNames.PartDevice.BusType, U_MountedIn As String = DsCellNames.PanelDevice.MountedIn
    Private Const U_MountedOn As String = DsCellNames.PanelDevice.MountedOn, U_Type As String = DsCellNames.PanelDevice.Type
    Private Const NoObjHandles As String = DsCellNames.Shape.NoObjHandles, NoCtlHandles As String = DsCellNames.Shape.NoCtlHandles
    Private Const NoAlignBox As String = DsCellNames.Shape.NoAlignBox, SelectMode As String = DsCellNames.Shape.SelectMode
    Private Const C_FillPattern As String = DsCellNames.Shape.FillPattern, C_FillFgTrans As String = "FillForegndTrans", C_FillBgTrans As String = "FillBkgndTrans"
    Private Const C_EventDblClick As String = DsCellNames.Events.EventDblClick, C_EventDrop As String = DsCellNames.Events.EventDrop
    Private Const UID As Short = Visio.VisUniqueIDArgs.visGetOrMakeGUID
    ''' <summary>Accessory slots of a part shape (Accessory.* 1 to 4).</summary>
    Private Const Accmax As Integer = 4

    Private Class Prop
        Public Const DsShapeClassName As String = DsCellNames.Admin.ShapeClassName, DsShapeVersion As String = DsCellNames.Admin.ShapeVersion
        Public Const DsPartFilterType As String = DsCellNames.Admin.PartNumberFilter.FilterType, P1A As String = DsCellNames.PartDevice.NetworkAddress
        Public Const P11 As String = DsCellNames.Part.BomTag, P12 As String = DsCellNames.Part.PartNumber, P15 As String = DsCellNames.PartPoint.Device
    End Class

    ''' <summary>Shape class names of the built-in labels: the first label, and the others.</summary>
    Private Class Library
        Public Const BuiltIn As String = "Ds.Component.BuiltInLabel", LabelBuiltIn As String = "Ds.Component.Label.BuiltInLabel"
    End Class

    Private Enum HyperlinkUniqueCheck
        No = 0
    End Enum

    Private Enum PartsDbPartType
        Device = 0
    End Enum

    ''' <summary>A folder by key: "RM" is the Resources folder under the application path; another key names no folder.</summary>
    Private Shared Function FileSpec(ByVal strKey As String) As String
        If strKey = "RM" Then Return SwFile.ApplicationPathWithTrailingSlash & "Resources"
        Return String.Empty
    End Function
#End Region

    ''' <summary>
    ''' Only Part is used by StartShapeBuildProcess. The values are fixed at 1 to 4.
    ''' </summary>
    Enum SmartShapeType
        Part = 1
        Panel = 2
        UngroupOnDrop = 3
        UngroupOnDoubleClick = 4
    End Enum

End Class
