' Holds one point's settings read from attributes of its XML element, each with a default when the
' attribute is missing, and turns two delimited attributes into a dictionary and a list. The
' indexed Terminal and Common properties resolve the stored IDs through the given controller's
' Terminals collection on each call. They therefore look up whatever IDs LoadFromXml left behind.
Imports Aldenor.Xml

Public Class DsUcPoint_Old
    Public Property PointID As String = String.Empty
    Public Property PointText As String = String.Empty
    Public Property PointTerminalID As String = String.Empty
    Public Property PointCommonID As String = String.Empty
    ''' <summary>
    ''' Starts True and is only turned False by LoadFromXml when no separate common is given.
    ''' </summary>
    Public Property PointCommonInUse As Boolean = True
    Public Property PointType As String = String.Empty
    Public Property PreviousPointIsAdjacent As Boolean = False
    Public Property LineType As String = String.Empty
    Public Property LineBend As DsUcPointLineBend
    Public Property InnerYOffset As Double
    Public Property DiagonalShift As Double
    Public Property PointUnMeshCommon As Boolean = False
    Public Property PointAltermateTerminalPattern As String = String.Empty
    Public Property PointAlternateSelectType As DsUcPointAltSelectType
    Public Property PointAlternateControlID As String
    ''' <summary>
    ''' LoadFromXml replaces this empty dictionary with Nothing when the AlternateValues attribute
    ''' is absent or empty; the same holds for PointSupressColumns.
    ''' </summary>
    Public Property PointAlternateValues As New Generic.Dictionary(Of String, Generic.List(Of String))
    Public Property PointDisplay As Boolean
    Public Property PointSupressColumns As New Generic.List(Of String)
    Public Property PointReverseClosestSide As Boolean
    Public Property PointWireType As DsUcPointWireType

    ''' <summary>
    ''' Load point specific event props with base class from XML
    ''' </summary>
    Public Sub LoadFromXml(ByVal xmlPoint As System.Xml.XmlElement)
        PointID = SwXml.GetAttributeString(xmlPoint, "ID", "")
        PointText = SwXml.GetAttributeString(xmlPoint, "Text", "")
        PointType = SwXml.GetAttributeString(xmlPoint, "Type", "")        'Was missing for round trip
        PointTerminalID = SwXml.GetAttributeString(xmlPoint, "Terminal", "")
        PointCommonID = SwXml.GetAttributeString(xmlPoint, "Common", "")
        PointUnMeshCommon = SwXml.GetAttributeBoolean(xmlPoint, "UnMeshCommon", False)
        PreviousPointIsAdjacent = SwXml.GetAttributeBoolean(xmlPoint, "PreviousPointIsAdjacent", False)
        LineType = SwXml.GetAttributeString(xmlPoint, "LineType", "")
        ' The default is the Long literal -1, widened to Double.
        DiagonalShift = SwXml.GetAttributeDouble(xmlPoint, "DiagonalShift", -1&)
        ' A common equal to the terminal, or a missing one, means there is no separate common: the
        ' ID becomes the terminal ID plus C, so T4 gives T4C.
        If PointCommonID = PointTerminalID Or String.IsNullOrEmpty(PointCommonID) Then
            PointCommonInUse = False
            PointCommonID = String.Format("{0}C", PointTerminalID)
        End If
        PointWireType = SwXml.GetAttributeEnum(xmlPoint, "PointWireType", DsUcPointWireType.Standard)
        PointAltermateTerminalPattern = SwXml.GetAttributeString(xmlPoint, "AlternatePattern", "")
        PointAlternateSelectType = SwXml.GetAttributeEnum(xmlPoint, "AlternateSelectType", DsUcPointAltSelectType.NotMultipleWireType)
        PointAlternateControlID = SwXml.GetAttributeString(xmlPoint, "TerminalValueID", "")
        PointAlternateValues = GetAlternateValues(SwXml.GetAttributeString(xmlPoint, "AlternateValues", ""))
        ' Defaults to True here, although the property itself starts as False before loading.
        PointDisplay = SwXml.GetAttributeBoolean(xmlPoint, "Display", True)
        PointSupressColumns = GetSuppressColumns(SwXml.GetAttributeString(xmlPoint, "SuppressColumns", ""))


        PointReverseClosestSide = SwXml.GetAttributeBoolean(xmlPoint, "ReverseClosestSide", False)
        LineBend = SwXml.GetAttributeEnum(xmlPoint, "LineBend", DsUcPointLineBend.Unknown)
        InnerYOffset = SwXml.GetAttributeDouble(xmlPoint, "InnerYOffset", 0)   'Offset from Bottom
    End Sub

    ''' <summary>
    ''' As the default property, point(controller) returns the same terminal; the result depends on
    ''' the controller passed and nothing is cached.
    ''' </summary>
    Default Public ReadOnly Property Terminal(ByVal controller As DsUcController) As DsUcTerminal
        Get
            Return controller.Terminals.FindTerminalByID(PointTerminalID)
        End Get
    End Property

    Public ReadOnly Property Common(ByVal controller As DsUcController) As DsUcCommon
        Get
            Return controller.Terminals.FindTerminalByID(PointCommonID)
        End Get
    End Property

    ''' <summary>
    ''' This function takes a string of AltValues string and returns a Dictionary 
    ''' AltValues(Key, Value1; Value2...ValueN;)
    ''' </summary>
    Public Function GetAlternateValues(ByVal strAltValues As String) As Generic.Dictionary(Of String, Generic.List(Of String))
        Dim dtValues As New Generic.Dictionary(Of String, Generic.List(Of String))
        Dim lstValue As Generic.List(Of String)
        Dim strValues() As String
        Dim strPipeSeperated() As String
        ' Empty or missing input gives Nothing, not an empty dictionary.
        If String.IsNullOrEmpty(strAltValues) Then Return Nothing
        ' Entries split on / and each one into key and values on |, then the values on ;, so
        ' K1|a;b/K2|c maps K1 to a and b and K2 to c. An entry with no | makes index 1 throw
        ' IndexOutOfRangeException, a repeated key makes Add throw ArgumentException, and a
        ' trailing ; adds an empty string.
        strValues = strAltValues.Split(New Char() {"/"c})
        For i = 0 To strValues.Length - 1
            strPipeSeperated = strValues(i).Split(New Char() {"|"c})
            lstValue = New Generic.List(Of String)
            Dim strValueList() As String = strPipeSeperated(1).ToString.Split(New Char() {";"c})
            For v = 0 To strValueList.Length - 1
                lstValue.Add(strValueList(v))
            Next
            dtValues.Add(strPipeSeperated(0), lstValue)
        Next
        Return dtValues
    End Function

    Public Function GetSuppressColumns(ByVal SuppressColumns As String) As Generic.List(Of String)
        Dim dtSuppressColumns As New Generic.List(Of String)
        ' Empty input gives Nothing; otherwise the parts split on ; are kept in order with empty
        ' ones included, so A;;B gives A, an empty string and B.
        If String.IsNullOrEmpty(SuppressColumns) Then Return Nothing
        Dim laSuppressColumns() As String = SuppressColumns.Split(New Char() {";"c})
        For c = 0 To laSuppressColumns.Length - 1
            dtSuppressColumns.Add(laSuppressColumns(c))
        Next
        Return dtSuppressColumns
    End Function

End Class
