''' <summary>
''' Wraps a designer shape and reads its cio-related cell values from the shape on every access
''' rather than caching them, so the values always reflect the shape's current cells.
''' </summary>
Public Class DsUcCioShape
    Public Property DsShape As DsShape
    Public Sub New(dsshp As DsShape)
        Me.DsShape = dsshp
    End Sub
    Public ReadOnly Property Position As Integer
        Get
            Return Me.DsShape.GetCellIntegerValue("User.CioPosition")
        End Get
    End Property
    Public ReadOnly Property ModuleName As String
        Get
            Return Me.DsShape.GetCellStringValue("User.CioModuleName")
        End Get
    End Property
    Public ReadOnly Property PartNumber As String
        Get
            Return Me.DsShape.GetCellStringValue("Prop.P12")
        End Get
    End Property
    Public ReadOnly Property BomTag As String
        Get
            Return Me.DsShape.GetCellStringValue("Prop.P11")
        End Get
    End Property

    Public ReadOnly Property ShapeClassName As String
        Get
            Return Me.DsShape.GetCellStringValue("Prop.DsShapeClassName")
        End Get
    End Property
    ''' <summary>
    ''' Takes the text after the last dot of the shape class name; for example "A.B.Ctl" gives
    ''' "Ctl". The full name is passed as the fallback, and the result keys the controller lookup in
    ''' GetController.
    ''' </summary>
    Public ReadOnly Property ControllerClassName As String
        Get
            Return Aldenor.Types.SwString.StrRightAfterLastString(Me.ShapeClassName, ".", Me.ShapeClassName)
        End Get
    End Property

    Public Function GetController() As DsUcController
        Return DsUcControllerDictionary.GetController(Me.ControllerClassName, "")
    End Function

End Class
