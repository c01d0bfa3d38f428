' Keeps auxiliary XML elements, each tagged with one of the listed kinds and carrying X and Y
' offsets and a height. The list adds these records, finds one by the name read from its XML
' element, and sums their heights.
Imports System.Xml
Imports Aldenor.Qt.Node.Devices.Niagara

Namespace PmToBeMoved
Public Class PmCompilerAncillaryObject

    Public AncillaryObjectType As AncillaryObjectTypes
    Public XmlObject As XmlElement
    Public XOffset As Integer
    Public YOffset As Integer
    ''' <summary>
    ''' Defaults to 48, but the constructor always overwrites it with the height passed in.
    ''' </summary>
    Public NodeHeight As Integer = 48

    Public Enum AncillaryObjectTypes
        Unknown = 0
        [Log] = 1
        [Alarm] = 2
        [AO] = 3
        [BO] = 4
        [Apt] = 5
        [Dpt] = 6
        [FlexAnalog] = 7
        [FlexBoolean] = 8
        [LonMux] = 9
        [LonDemux] = 10
        [LonValToEnum] = 11
        [LonEnumToVal] = 12
        [AI] = 13
        [BI] = 14
        [LonBsToFs] = 15
        [LonFsToBs] = 16
        [StatusValueForEmptyDpt] = 17
    End Enum

    Public Sub New(ByVal intObjectType As AncillaryObjectTypes, ByVal xmlObj As XmlElement, _
        ByVal intXOffset As Integer, ByVal intYOffset As Integer, _
        ByVal intNodeHeight As Integer)

        AncillaryObjectType = intObjectType
        XmlObject = xmlObj
        XOffset = intXOffset
        YOffset = intYOffset
        NodeHeight = intNodeHeight
    End Sub

End Class

Public Class PmCompilerAncillaryObjectList
    Inherits List(Of PmCompilerAncillaryObject)

    Public Property TopCursorYOffset As Integer
    ''' <summary>
    ''' Defaults to 128, while TopCursorYOffset starts at 0.
    ''' </summary>
    Public Property BottomCursorYOffset As Integer = 128

    Public Overloads Sub Add(ByVal intObjectType As PmCompilerAncillaryObject.AncillaryObjectTypes, ByVal xmlObject As XmlElement, _
        ByVal intXOffset As Integer, ByVal intYOffset As Integer, _
        ByVal intNodeHeight As Integer)
        Add(New PmCompilerAncillaryObject(intObjectType, xmlObject, intXOffset, intYOffset, intNodeHeight))
    End Sub

    ''' <summary>
    ''' Linear search that returns the first element whose XML name equals the given string exactly,
    ''' or Nothing if none does.
    ''' </summary>
    Public Overloads Function FindByObjectName(ByVal strObjectName As String) As PmCompilerAncillaryObject
        For Each obj As PmCompilerAncillaryObject In Me
            If VeltaLiaNiagaraXmlFile.Node.GetName(obj.XmlObject) = strObjectName Then Return obj
        Next
        Return Nothing
    End Function

    ''' <summary>
    ''' Returns the matched record's XML element, or Nothing when no name matches.
    ''' </summary>
    Public Overloads Function FindXmlObjectByObjectName(ByVal strObjectName As String) As XmlElement
        Dim retVal As PmCompilerAncillaryObject = FindByObjectName(strObjectName)
        If retVal Is Nothing Then
            Return Nothing
        Else
            Return retVal.XmlObject
        End If
    End Function

    ''' <summary>
    ''' Sum of every element's NodeHeight; 0 for an empty list.
    ''' </summary>
    Public Function TotalHeight() As Integer
        Dim intSum As Integer = 0
        For Each ancObj As PmCompilerAncillaryObject In Me
            intSum += ancObj.NodeHeight
        Next
        Return intSum
    End Function

End Class
End Namespace
