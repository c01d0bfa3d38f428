' Wraps a Visio shape and classifies it for the designer suite by reading its cells and name. The
' presence of Prop.P13 marks a Ds shape, Prop.DsShapeClassName gives its class, and name prefixes
' identify revision bubbles. ShapeType combines these checks in a fixed priority order, and
' GetSmartCloneState separately reports which shape generation a Ds shape belongs to.
' SplitSystemName is a shared string helper that needs no shape.
Imports Aldenor.Types.SwString

Public Class DsShape
    Inherits Aldenor.Office.SwVisioShape

    Public Sub New(ByVal visShape As Microsoft.Office.Interop.Visio.Shape)
        MyBase.New(visShape)
    End Sub

    ''' <summary>
    ''' Matches by name prefix only, so Visio copies named with a suffix such as Rev Type 1.12 also
    ''' count.
    ''' </summary>
    Public Function IsRevisionBubble() As Boolean
        Dim strShapeName As String
        strShapeName = Me.Shape.Name
        If strShapeName.StartsWith("Rev Type 1") _
            OrElse strShapeName.StartsWith("Rev Type 2") Then
            Return True
        End If
        Return False
    End Function

    Public Function IsDsShape() As Boolean
        Return Me.CellExists("Prop.P13")
    End Function

    ''' <summary>
    ''' Class names under Ds.Component count; when boolUserDefinedOnly is True, any class name
    ''' containing BuiltIn is rejected.
    ''' </summary>
    Public Function IsDsComponent(ByVal boolUserDefinedOnly As Boolean) As Boolean
        Dim strShapeClassName As String
        strShapeClassName = Me.GetShapeClassName
        If strShapeClassName.StartsWith("Ds.Component") Then
            If boolUserDefinedOnly AndAlso InStr(strShapeClassName, "BuiltIn") <> 0 Then
                Return False
            End If
            Return True
        End If
        Return False
    End Function

    Public Function IsSoftware() As Boolean
        Return Me.CellExists("Prop.S99")
    End Function


#Region " REF from Old DsShapeDrivenObjects: FrgWireTag "
    Public Function IsWireTagShape() As Boolean

        'does the shape have a wire tag property
        If Me.GetCellStringValue("User.WireTagShape") <> "" Then
            Return True
        End If
        Return False

    End Function
#End Region

    ''' <summary>
    ''' Splits at the first dot: HVAC.AHU1.Fan returns HVAC and sets strSubSystem to AHU1.Fan; a
    ''' name without a dot is returned whole with an empty subsystem.
    ''' </summary>
    Public Shared Function SplitSystemName(ByVal strSystem As String, ByRef strSubSystem As String) As String
        Dim intPos As Integer
        intPos = InStr(strSystem, ".")
        If intPos = 0 Then
            strSubSystem = String.Empty
            Return strSystem
        End If
        strSubSystem = Mid(strSystem, intPos + 1)
        Return StrLeft(strSystem, intPos - 1)
    End Function

#Region ".PH Related"
    Public Function GetShapeClassName() As String
        Dim strShapeClassName As String
        strShapeClassName = Me.GetCellStringValue("Prop.DsShapeClassName")
        ' Ds shapes with no class name are reported as Ds.Part.Generic; other shapes return
        ' whatever the cell holds.
        If strShapeClassName = "" AndAlso Me.IsDsShape Then
            strShapeClassName = "Ds.Part.Generic"
        End If
        Return strShapeClassName
    End Function

    Public Function GetSmartCloneState() As SmartCloneState
        If Not Me.IsDsShape Then
            Return SmartCloneState.UnCloned
        End If

        Dim strShapeClassname As String
        ' Reads the raw cell rather than GetShapeClassName, so an empty class name maps to
        ' SmartShape2002 instead of being replaced by the generic part name.
        strShapeClassname = Me.GetCellStringValue("Prop.DsShapeClassName")
        If strShapeClassname = String.Empty Then
            Return SmartCloneState.SmartShape2002
        End If
        If strShapeClassname.StartsWith("Ds.Shape.SmartClone") Then
            Return SmartCloneState.SmartClone2005
        End If

        'Default to shape version 3 without converting underlying source object
        Return SmartCloneState.DsShape2005
    End Function
    ''' <summary>
    ''' Numeric values are not in declaration order (DsShape2005 is 2, SmartShape2002 is 3), so
    ''' compare by member rather than by ordering.
    ''' </summary>
    Public Enum SmartCloneState
        Unknown = 0
        UnCloned = 1
        SmartShape2002 = 3
        DsShape2005 = 2
        SmartClone2005 = 4
    End Enum
#End Region

    ''' <summary>
    ''' What kind of drawing shape this is, read from its cells: a title-block frame (Prop.B99),
    ''' a Smart Clone, a component of another shape, a part (Prop.P13), else by Visio type a
    ''' plain shape (LineItem) or a group (DeviceAssembly).
    ''' </summary>
    Public Shadows Function ShapeType() As ShapeTypes
        ' Check order decides overlaps: a Ds component that also has Prop.P13 is reported as
        ' Accessory, not Part, and a title block wins over everything.
        If Not ShapeIsAvailable() Then Return ShapeTypes.Unknown
        If CellExists(DsCellNames.TitleBlock.Flag) Then Return ShapeTypes.CaliperFrame
        If GetShapeClassName().StartsWith("Ds.Shape.SmartClone") Then Return ShapeTypes.SmartClone
        If IsDsComponent(False) Then Return ShapeTypes.Accessory
        If IsDsShape() Then Return ShapeTypes.Part
        Select Case MyBase.ShapeType()
            Case Aldenor.Office.SwVisioConstants.ShapeTypes.visTypeShape : Return ShapeTypes.LineItem
            Case Aldenor.Office.SwVisioConstants.ShapeTypes.visTypeGroup : Return ShapeTypes.DeviceAssembly
        End Select
        Return ShapeTypes.Unknown
    End Function

End Class

Public Enum ShapeTypes
    Unknown
    CaliperFrame
    LineItem
    DeviceAssembly
    Part
    SmartClone
    Accessory
End Enum
