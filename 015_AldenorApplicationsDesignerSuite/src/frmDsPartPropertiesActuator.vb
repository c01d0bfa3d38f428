' A part-properties dialog for actuator shapes on a Visio drawing, built on frmDsPartProperties.
' The actuator variant is taken from the shape's class name and then decides which controls show,
' the window title, which shape cells are read and written, and whether a DsShapeDriverActuatorV4
' loads and draws the shape. InitializeDerivedForm sets ShapeSubClass and creates ShapeDriver,
' which the load, database-populate and save overrides all use, so it has to run before them. A
' Generic shape is not edited in place: the user picks a part, a matching master is dropped,
' filled and saved, and the original shape is flagged for deletion.
Option Explicit On 

Imports Aldenor.Office
Imports Aldenor.Data
Imports Aldenor.Types

Public Class frmDsPartPropertiesActuator

    Inherits frmDsPartProperties

#Region "Constructors/Destructors"

    Public Sub New()

        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call

    End Sub

#End Region

#Region "Public Enums"

    ''' <summary>
    ''' Names must match the text after the last dot of a shape class name, since
    ''' GetActuatorShapeSubClass parses them by name. SelectActuatorAndReplaceShape also reads these
    ''' values as integers from the ActuatorShapeClass column, and builds master names from them.
    ''' </summary>
    Public Enum ActuatorShapeSubClasses
        Generic = 0
        Electric = 1
        GearTrain = 2
        GearTrainTwoPos = 3
        Hydraulic = 4
        Pneumatic = 5
        V4 = 6
    End Enum

#End Region

#Region "Private Data Members"

    Private mvarShapeSubClass As ActuatorShapeSubClasses
    Private mvarShapeDriver As DsShapeDriverActuatorV4
    ''' <summary>
    ''' Holds 6 when the database part has a positioner and 2 otherwise; it round-trips through the
    ''' User.ActuatorType cell, and only 6 shows the second pneumatic port.
    ''' </summary>
    Private mvarPneumaticPosit As Integer

#End Region

#Region "Public Shared Methods"

    ''' <summary>
    ''' Drops everything up to the last dot and parses the rest as an enum name, so
    ''' "Ds.Shape.Actuator.Hydraulic" gives Hydraulic (4). Enum.Parse is case-sensitive here and
    ''' also accepts numeric text such as "3". A name that doesn't parse throws, and the catch turns
    ''' that into Generic.
    ''' </summary>
    Public Shared Function GetActuatorShapeSubClass( _
        ByVal strShapeClassName As String) _
            As ActuatorShapeSubClasses

        Dim nDotPos As Integer

        nDotPos = InStrRev(strShapeClassName, ".")
        If nDotPos > 0 Then
            strShapeClassName = Mid(strShapeClassName, nDotPos + 1)
        End If
        Try
            Return [Enum].Parse(GetType(ActuatorShapeSubClasses), strShapeClassName)
        Catch ex As Exception
            Return ActuatorShapeSubClasses.Generic
        End Try

    End Function

#End Region

#Region "Public Properties"

    Public Overridable Property PneumaticPosit() As Integer
        Get
            Return mvarPneumaticPosit
        End Get

        Set(ByVal Value As Integer)
            mvarPneumaticPosit = Value
        End Set
    End Property

    Public Property ShapeSubClass() As ActuatorShapeSubClasses
        Get
            Return mvarShapeSubClass
        End Get

        Set(ByVal Value As ActuatorShapeSubClasses)
            mvarShapeSubClass = Value
        End Set
    End Property

    Public Property ShapeDriver() As DsShapeDriverActuatorV4
        Get
            Return mvarShapeDriver
        End Get

        Set(ByVal Value As DsShapeDriverActuatorV4)
            mvarShapeDriver = Value
        End Set
    End Property

#End Region

#Region "Public Methods"

    ''' <summary>
    ''' Only switches controls on and never hides them, so controls shown by an earlier call stay
    ''' visible.
    ''' </summary>
    Public Sub SetShapeSubClass(ByVal strShapeClassName As String)

        ShapeSubClass = GetActuatorShapeSubClass(strShapeClassName)

        Select Case ShapeSubClass
            Case ActuatorShapeSubClasses.Electric, _
                ActuatorShapeSubClasses.GearTrain, _
                ActuatorShapeSubClasses.GearTrainTwoPos, _
                ActuatorShapeSubClasses.Hydraulic

                ' For these variants the ground checkbox takes the vertical position of the first
                ' pneumatic port label.
                chkHideGround.Top = lblPneumaticPort1.Top
                chkHideGround.Visible = True

            Case ActuatorShapeSubClasses.Pneumatic
                txtPneumaticPort1.Visible = True
                txtPneumaticPort2.Visible = True
                lblPneumaticPort1.Visible = True
                lblPneumaticPort2.Visible = True

            Case ActuatorShapeSubClasses.Generic
            Case ActuatorShapeSubClasses.V4
        End Select

    End Sub

    Public Overrides Function InitializeDerivedForm() As String

        ' V4 starts with OK disabled; LoadCustomPartPropertiesFromShape or
        ' PopulateCustomFieldsFromDatabasePart enables it again once the driver holds a valid part
        ' or a database row is found.
        SetShapeSubClass(Shape.GetShapeClassName)

        Select Case ShapeSubClass
            Case ActuatorShapeSubClasses.Electric
                Text = "Electric Actuator Part Properties"
            Case ActuatorShapeSubClasses.GearTrain
                Text = "Gear Train Actuator Part Properties"
            Case ActuatorShapeSubClasses.GearTrainTwoPos
                Text = "Gear Train (2-Position) Actuator Part Properties"
            Case ActuatorShapeSubClasses.Hydraulic
                Text = "Hydraulic Actuator Part Properties"
            Case ActuatorShapeSubClasses.Pneumatic
                Text = "Pneumatic Actuator Part Properties"
            Case ActuatorShapeSubClasses.Generic
                Text = "Actuator Part Properties"
            Case ActuatorShapeSubClasses.V4
                Text = "Actuator Part Properties"
                btnOK.Enabled = False
        End Select

        ' Created before the Generic branch below, because replacing the shape reaches
        ' PopulateCustomFieldsFromDatabasePart, which calls LoadFromDataRow on this driver.
        ShapeDriver = New DsShapeDriverActuatorV4()

        If ShapeSubClass = ActuatorShapeSubClasses.Generic Then
            SelectActuatorAndReplaceShape()
        End If

        Return ""

    End Function

    ''' <summary>
    ''' Ignores the class name argument; it always returns an actuator find form bound to the
    ''' current shape.
    ''' </summary>
    Public Overrides Function CreatePartFindForm( _
        ByVal strShapeClassName As String) _
            As frmDsPartFind

        Dim frm As New frmDsPartFindActuator2
        frm.Shape = Shape

        Return frm

    End Function

    Public Overrides Function LoadCustomPartPropertiesFromShape( _
        ByVal shp As DsShape, _
        Optional ByVal unused As Boolean = False) _
            As String

        Select Case ShapeSubClass
            Case ActuatorShapeSubClasses.Electric, _
                ActuatorShapeSubClasses.GearTrainTwoPos, _
                ActuatorShapeSubClasses.Hydraulic

                LoadTermFieldsFromShape()
                LoadDFieldsFromShape()
                ' Electric, two-position gear train and hydraulic shapes store the checkbox state
                ' directly in User.Gnd.
                chkHideGround.Checked = shp.GetCellBooleanValue("User.Gnd")

            Case ActuatorShapeSubClasses.GearTrain
                LoadTermFieldsFromShape()
                LoadDFieldsFromShape()
                ' Plain gear train shapes store the opposite sense in User.U60, so U60 = True
                ' loads as unchecked. SaveCustomPartPropertiesToShape inverts it back the same
                ' way.
                chkHideGround.Checked = Not shp.GetCellBooleanValue("User.U60")

            Case ActuatorShapeSubClasses.Pneumatic
                txtPneumaticPort1.Text = shp.GetCellStringValue("User.PneuPort1")
                txtPneumaticPort2.Text = shp.GetCellStringValue("User.PneuPort2")
                PneumaticPosit = shp.GetCellIntegerValue("User.ActuatorType")

            Case ActuatorShapeSubClasses.V4
                ShapeDriver.LoadFromShape(shp.Shape)
                btnOK.Enabled = ShapeDriver.IsValidPart

            Case ActuatorShapeSubClasses.Generic 'do nothing

        End Select

        ' Runs after the cells are loaded, so visibility follows the loaded DField(4) and
        ' PneumaticPosit values.
        ShowHideControlsByPart()

        Return ""

    End Function

    Public Overrides Function SaveCustomPartPropertiesToShape( _
        ByVal shp As DsShape) _
            As String

        Select Case ShapeSubClass
            Case ActuatorShapeSubClasses.Electric, _
               ActuatorShapeSubClasses.GearTrainTwoPos, _
               ActuatorShapeSubClasses.Hydraulic

                SaveTermFieldsToShape()
                SaveDFieldsToShape()
                shp.SetCellBooleanValue("User.Gnd", chkHideGround.Checked)

            Case ActuatorShapeSubClasses.GearTrain
                SaveTermFieldsToShape()
                SaveDFieldsToShape()
                shp.SetCellBooleanValue("User.U60", Not chkHideGround.Checked)

            Case ActuatorShapeSubClasses.Pneumatic
                shp.SetCellStringValue("User.PneuPort1", txtPneumaticPort1.Text)
                shp.SetCellStringValue("User.PneuPort2", txtPneumaticPort2.Text)
                shp.SetCellIntegerValue("User.ActuatorType", PneumaticPosit)

            Case ActuatorShapeSubClasses.V4

                Dim partnumber As String
                Dim shapenumber As String

                ShapeDriver.SaveToShape(shp.Shape)

                ' Read after SaveToShape so the comparison sees the cells as the driver left them.
                ' The shape is redrawn only when the part number differs from the one recorded at
                ' the last draw, and then that number is recorded, so saving again with the same
                ' part skips the redraw.
                partnumber = shp.GetCellStringValue("Prop.P12")
                shapenumber = shp.GetCellStringValue("User.DsShapeDrawnPartNumber")

                If partnumber <> shapenumber Then
                    ShapeDriver.DrawShape(shp.Shape)
                    shp.SetCellStringValue("User.DsShapeDrawnPartNumber", partnumber)
                End If

            Case ActuatorShapeSubClasses.Generic
                'Do nothing

        End Select

        Return ""

    End Function

    Public Overrides Sub PopulateCustomFieldsFromDatabasePart(ByVal part As PartsDbPart)

        Dim db As PartsDb = DsGlobals.Application.PartsDb
        Dim dr As DataRow
        Dim sql As String
        Dim errmsg As String = String.Empty

        ' Term and D fields are filled from the part whether or not the actuator row below is
        ' found.
        PopulateTermFieldsFromDatabasePart(part)
        PopulateDFieldsFromDatabasePart(part)

        ' SwString.StrSql prepares the part number for the SQL text; only the row returned by
        ' ExecuteDataRow is used.
        sql = "SELECT * FROM [Parts_Actuators]" _
            & " WHERE MfgPartNumber = " & SwString.StrSql(part.MfgPartNumber)

        dr = db.ExecuteDataRow(sql, "Part", errmsg)

        If dr IsNot Nothing Then

            txtRange.Text = SwDataRow.GetStringValue(dr, "ActuatorSignalRange", "", "")
            ' IIf returns Object, which is converted implicitly to the Integer property: 6 with a
            ' positioner, 2 without.
            PneumaticPosit = IIf(SwDataRow.GetBooleanValue(dr, "ActuatorHasPositioner"), 6, 2)

            ShapeDriver.LoadFromDataRow(dr)
            btnOK.Enabled = True
        Else
            ' With no matching Parts_Actuators row the part can't be confirmed, so OK stays
            ' disabled.
            btnOK.Enabled = False
        End If

        ShowHideControlsByPart()

    End Sub

    ''' <summary>
    ''' The getter always answers "Actuator" whatever was assigned; the setter still forwards the
    ''' value to the base class.
    ''' </summary>
    Public Overrides Property AccessoryClass() As String
        Get
            Return "Actuator"
        End Get
        Set(ByVal Value As String)
            MyBase.AccessoryClass = Value
        End Set
    End Property


    Public Sub ShowHideControlsByPart()

        Select Case ShapeSubClass
            Case ActuatorShapeSubClasses.Electric, _
            ActuatorShapeSubClasses.GearTrain, _
            ActuatorShapeSubClasses.GearTrainTwoPos, _
            ActuatorShapeSubClasses.Hydraulic

                ' Val reads the leading number of the text, so "12V" shows the checkbox, while
                ' "abc" or an empty field gives 0 and hides it.
                chkHideGround.Visible = (Val(DField(4)) <> 0)
            Case ActuatorShapeSubClasses.Pneumatic
                lblPneumaticPort2.Visible = (PneumaticPosit = 6)
                txtPneumaticPort2.Visible = (PneumaticPosit = 6)
            Case ActuatorShapeSubClasses.V4
            Case ActuatorShapeSubClasses.Generic
        End Select

    End Sub

    ''' <summary>
    ''' Replaces a Generic actuator with the real one for the part the user picks. Cancelling the
    ''' dialog leaves msg empty and changes nothing, but the form is still set to close.
    ''' </summary>
    Public Sub SelectActuatorAndReplaceShape()

        Dim frm As frmDsPartFind = CreatePartFindForm(Shape.GetShapeClassName)
        Dim msg As String = frm.Initialize(DsGlobals)
        Dim subClass As ActuatorShapeSubClasses

        If msg <> "" Then
            ' do nothing - error already displayed
        ElseIf frm.ShowDialog = System.Windows.Forms.DialogResult.OK Then
            ' A missing or zero ActuatorShapeClass maps to Generic, which has no master to drop,
            ' so it ends in the message at the bottom.
            subClass = SwDataRow.GetIntegerValue(frm.SelectedDataRow, "ActuatorShapeClass", 0, 0)
            If subClass <> ActuatorShapeSubClasses.Generic Then
                With Shape.Shape

                    Dim app As Microsoft.Office.Interop.Visio.Application = .Application
                    Dim page As Microsoft.Office.Interop.Visio.Page = app.ActivePage
                    Dim stencil As Microsoft.Office.Interop.Visio.Document = SwVisioApplication.GetLoadedStencil(app, "Actuators.vss")

                    If stencil IsNot Nothing Then
                        ' For example, sub-class 4 looks for a master whose
                        ' Prop.DsMasterShapeClassName is "Ds.Shape.Actuator.Hydraulic".
                        Dim masterName As String = "Ds.Shape.Actuator." & subClass.ToString
                        Dim master As Microsoft.Office.Interop.Visio.Master = SwVisioStencil.FindMasterByCellValue _
                            (stencil, "Prop.DsMasterShapeClassName", masterName)

                        If master IsNot Nothing Then

                            Dim parentID As Integer
                            Dim parentSaved As DsShape
                            Dim actuatorSub As DsShape

                            Try
                                parentSaved = Shape
                                ' The new master is dropped at the old shape's pin position; its
                                ' ID is kept so the catch block can remove it.
                                actuatorSub = New DsShape(page.Drop(master, .Cells("PinX").Result(0), .Cells("PinY").Result(0)))
                                parentID = actuatorSub.Shape.ID

                                ' For every variant except Pneumatic, the actuator shape to edit
                                ' is the child whose Prop.DsGroupParentID matches the dropped
                                ' shape and whose class name matches the master. Its parent link
                                ' is set to -1 once found.
                                If subClass <> ActuatorShapeSubClasses.Pneumatic Then
                                    For Each shp As Microsoft.Office.Interop.Visio.Shape In page.Shapes
                                        If SwVisioShape.GetCellIntegerValue(shp, "Prop.DsGroupParentID") = parentID AndAlso _
                                            SwVisioShape.GetCellStringValue(shp, "Prop.DsShapeClassName") = masterName Then

                                            actuatorSub = New DsShape(shp)
                                            actuatorSub.SetCellIntegerValue("Prop.DsGroupParentID", -1)
                                            Exit For
                                        End If
                                    Next

                                    If actuatorSub Is Nothing Then
                                        'Should never happen, but just in case..
                                        msg = "Unable to drop shape on drawing: Unable to find actuator sub-shape in group"
                                        Exit Try
                                    End If
                                End If

                                ' Pointing Shape at the new shape makes the load, populate and
                                ' save calls below work on it, and SetShapeSubClass re-runs so the
                                ' controls match the new variant.
                                Shape = actuatorSub
                                actuatorSub.SetCellStringValue("Prop.DsShapeClassName", masterName)
                                SetShapeSubClass(masterName)
                                LoadPartPropertiesFromShape(False)

                                Dim partnumber As String = SwDataRow.GetStringValue(frm.SelectedDataRow, "MfgPartNumber", "", "")
                                Dim manufacturer As String = SwDataRow.GetStringValue(frm.SelectedDataRow, "MfgId", "", "")
                                Dim dbname As String = SwDataRow.GetStringValue(frm.SelectedDataRow, "DatabaseName", "", "")
                                PopulateFieldsFromDatabasePart(partnumber, manufacturer, dbname)

                                SavePartPropertiesToShape()
                                ' The original shape is restored and marked with Prop.DsAction =
                                ' "Delete" rather than deleted here.
                                Shape = parentSaved
                                Shape.SetCellStringValue("Prop.DsAction", "Delete")
                            Catch ex As Exception
                                msg = "Unable to drop shape on drawing: " & ex.Message
                                Shape = parentSaved
                                ' A parentID of 0 means nothing was dropped. Otherwise the found
                                ' child is deleted if it differs from the dropped shape, and then
                                ' the dropped shape itself, so a failure leaves the page as
                                ' before.
                                If parentID <> 0 Then
                                    If actuatorSub IsNot Nothing AndAlso actuatorSub.Shape.ID <> parentID Then actuatorSub.Shape.Delete()
                                    page.Shapes.ItemFromID(parentID).Delete()
                                End If
                            End Try
                        Else
                            msg = "Unable to find actuator shape for '" & masterName & "'"
                        End If
                    Else
                        msg = "Unable to find Actuator stencil to get shape"
                    End If
                End With
            Else
                msg = "Unable to determine the shape to use for this actuator"
            End If
        End If

        If msg <> "" Then
            MessageBox.Show(msg, "Designer Suite 2005", MessageBoxButtons.OK, MessageBoxIcon.Warning)
        End If

        ' Set on every path, success, failure or cancel, after any message has been shown.
        CloseFormImmediately = True

        frm.Dispose()

    End Sub

#End Region

    ''' <summary>
    ''' Fills a fresh driver with bracketed placeholder labels and texts for every numbered item,
    ''' then draws it onto the current shape.
    ''' </summary>
    Private Sub btnTestDalvirixStyle_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Dim driver As New DsShapeDriverActuatorV4

        Dim n1 As Integer

        For n1 = 1 To 6
            driver.IncludeSection(n1) = True
        Next

        For n1 = 1 To 7
            driver.CText(n1) = "[C" & n1 & "Text]"
            driver.CLabel(n1) = "[C" & n1 & "]"
        Next

        ' Comes after the loop so this text replaces the placeholder the loop wrote for C7.
        driver.CText(7) = "Y input,0-20V phasecut"

        driver.CGround(3) = True
        driver.CGround(7) = True

        For n1 = 1 To 6
            driver.SLabel(n1) = "[S" & n1 & "]"
        Next

        driver.SText(1) = "[S1Text]"
        driver.SText(2) = "[S2Text]"

        driver.SConnect = True

        For n1 = 1 To 3
            driver.VLabel(n1) = "[V" & n1 & "]"
            driver.VText(n1) = "[V" & n1 & "Text]"
        Next

        driver.RLabel(1) = "CCW"
        driver.RLabel(2) = "CW"

        driver.RShow(1) = True
        driver.RShow(2) = True

        driver.DrawShape(Shape.Shape)
    End Sub
End Class
