' Turns allocation rule text such as "C2:AI5 pref(3)" into rule objects, and models controllers
' and SLink devices as lists of physical points that logical points can claim. A rule string is
' split on ';' by ConfigurationPointAllocationRuleList.FromString, parsed by
' ConfigurationPointAllocationRule.FromString, then checked against a ConfigurationInfo.
' ConfigurationLogicalPointInfo pairs a LogicalPointInfo with its rule list and a NextRuleToTry
' cursor that walks those rules in order. ControllerAllocationList searches controllers for a
' physical point of a given type whose LogicalPointAssigned is still Nothing, which is the only
' marker of a free point. Controller numbers are 1-based, and S-prefixed numbers are shifted past
' the controller count so SLink devices follow the controllers.
Imports System.Text.RegularExpressions
Imports Aldenor.Types

Namespace Prometheus

#Region " PointAllocationRule "

Public Class ConfigurationPointAllocationRule
    Inherits ConfigurationPointAllocationRuleGeneratedBase

    ''' <summary>
    ''' Cache for the built pattern; an empty value means RegexPattern has not yet assembled it, and
    ''' afterwards every call reuses the same string.
    ''' </summary>
    Private Shared strPattern As String = String.Empty

    Private Shared Function RegexPattern() As String

        Dim strAnyPoint As String
        Dim strModifier As String
        Dim strPriority As String
        Dim strPoint As String
        Dim strController As String

        If strPattern <> String.Empty Then Return strPattern

        ' The controller prefix is optional as a whole, so "AI5" and "C2:AI5" both match; case is
        ' left to the IgnoreCase option at the call site.
        strController = "((?<ControllerPrefix>C|S)(?<ControllerNumber>\d+):)"
        strPoint = "(?<Point>((?<PointType>UI|AI|DI|UO|AO|DO|SLink)(?<PointNumber>\d+))|any)"
        strModifier = "(?<Modifier>always|pref)"
        strPriority = "(\((?<Priority>\d+)\))"

        ' Modifier and priority form one optional tail, and the priority can only follow a
        ' modifier: "AI5 pref(3)" and "AI5pref" match, but "AI5 (3)" does not.
        strAnyPoint = "(\s*" & strModifier & strPriority & "?)"

        ' Anchored at both ends, so any extra text fails the match. Example: "S1:DO2 always" gives
        ' ControllerPrefix S, ControllerNumber 1, PointType DO, PointNumber 2, Modifier always.
        strPattern = "^" & strController & "?" & strPoint & strAnyPoint & "?$"

        Return strPattern

    End Function

    ''' <summary>
    ''' Returns Nothing when the text does not match the pattern; the list parser turns that into an
    ''' error message.
    ''' </summary>
    Public Shared Function FromString(ByVal strRule As String, ByVal intControllerCount As Integer) As ConfigurationPointAllocationRule
        Dim Rule As New ConfigurationPointAllocationRule
        Dim m As System.Text.RegularExpressions.Match = Regex.Match(strRule.Trim, RegexPattern, System.Text.RegularExpressions.RegexOptions.IgnoreCase)
        Dim strControllerPrefix As String
        If m.Success Then
            ' Matching ignores case, so the prefix is upper-cased before comparison; with no
            ' controller group it is empty and matches neither letter.
            strControllerPrefix = SwString.StrLeft(m.Groups("ControllerPrefix").Value, 1).ToUpper
            Rule.ControllerNumber = SwInteger.Parse(m.Groups("ControllerNumber").Value, 0, "")
            ' SLink numbers are placed after the controllers: with 4 controllers, "S3:..." becomes
            ' controller 7. ValidateForConfiguration and ControllerAllocationList rely on this
            ' single numbering.
            If strControllerPrefix = "S" Then Rule.ControllerNumber += intControllerCount
            ' Upper-cased so that IsRuleForSamePoint treats "ai5" and "AI5" as the same point.
            Rule.PointType = m.Groups("PointType").Value.ToUpper
            Rule.PointNumber = SwInteger.Parse(m.Groups("PointNumber").Value, 0, "")
            ' A missing modifier counts as Always; Priority is read only for "pref" and otherwise
            ' keeps its default.
            Select Case m.Groups("Modifier").Value.ToLower
                Case "always", ""
                    Rule.RuleType = ConfigurationPointAllocationRuleType.Always
                Case "pref"
                    Rule.RuleType = ConfigurationPointAllocationRuleType.Preferred
                    Rule.Priority = SwInteger.Parse(m.Groups("Priority").Value, 0, "")
            End Select
            ' "any" overrides the modifier, so "any pref(2)" becomes an Any rule that still
            ' carries Priority 2.
            If m.Groups("Point").Value.ToLower = "any" Then
                Rule.RuleType = ConfigurationPointAllocationRuleType.Any
            Else
                ' A specific point with no controller given is pinned to controller 1. An Any rule
                ' keeps its parsed number, and 0 there means no specific controller to
                ' ControllerAllocationList.FindAvailablePoint.
                If Rule.ControllerNumber = 0 Then Rule.ControllerNumber = 1
            End If
            Return Rule
        Else
            Return Nothing
        End If
    End Function

    ''' <summary>
    ''' Returns an empty string when valid and a message otherwise; only the upper bound of the
    ''' controller number is checked. Example: with 3 controllers and 2 SLinks, number 5 passes and
    ''' 6 fails.
    ''' </summary>
    Public Function ValidateForConfiguration(ByVal configuration As ConfigurationInfo) As String
        Dim strError As String = String.Empty
        If Me.ControllerNumber > configuration.Controllers.Count + configuration.SLinkCount Then
            Return "Specified Controller Number is greater than the number of controllers in the configuration"
        End If
        Return String.Empty
    End Function

    ''' <summary>
    ''' Compares only the point identity; RuleType and Priority are ignored, so an Always rule and a
    ''' pref rule for C1:AI2 count as the same point.
    ''' </summary>
    Public Function IsRuleForSamePoint(ByVal rule As ConfigurationPointAllocationRule) As Boolean
        Return Me.ControllerNumber = rule.ControllerNumber AndAlso Me.PointType = rule.PointType AndAlso Me.PointNumber = rule.PointNumber
    End Function

    ''' <summary>
    ''' A smaller Priority number ranks higher: Me as pref(1) against pref(3) for the same point
    ''' gives True. Only Me has to be Preferred; the argument's rule type is not checked.
    ''' </summary>
    Public Function IsHigherPriorityRuleForSamePoint(ByVal rulePreferred As ConfigurationPointAllocationRule) As Boolean
        If Not IsRuleForSamePoint(rulePreferred) Then Return False
        If Me.RuleType <> ConfigurationPointAllocationRuleType.Preferred Then Return False
        Return Me.Priority < rulePreferred.Priority
    End Function

End Class

Public Class ConfigurationPointAllocationRuleList
    Inherits List(Of ConfigurationPointAllocationRule)

    ''' <summary>
    ''' On failure, returns Nothing and sets strError for the first bad segment, dropping any rules
    ''' already parsed. On success strError is left as it was.
    ''' </summary>
    Public Shared Function FromString(ByVal strRules As String, ByVal intControllerCount As Integer, ByRef strError As String) As ConfigurationPointAllocationRuleList
        Dim list As New ConfigurationPointAllocationRuleList
        Dim Rule As ConfigurationPointAllocationRule
        ' A blank rule string means one Any rule with controller number 0, so the point may go to
        ' any controller.
        If strRules.Trim = String.Empty Then
            Rule = New ConfigurationPointAllocationRule
            Rule.RuleType = ConfigurationPointAllocationRuleType.Any
            list.Add(Rule)
            Return list
        End If
        ' A trailing ';' leaves an empty segment, which fails the pattern and rejects the whole
        ' string.
        Dim rules As String() = strRules.Split(";"c)
        For Each strRule As String In rules
            Rule = ConfigurationPointAllocationRule.FromString(strRule.Trim, intControllerCount)
            If Rule Is Nothing Then
                strError = "Invalid rule format: '" & strRule & "'"
                Return Nothing
            End If
            list.Add(Rule)
        Next
        Return list
    End Function

    ''' <summary>
    ''' Returns the message of the first rule that fails, checked in list order, or an empty string
    ''' when all pass. An empty list is reported as an error.
    ''' </summary>
    Public Function ValidateForConfiguration(ByVal configuration As ConfigurationInfo) As String
        Dim list As ConfigurationPointAllocationRuleList = Me
        Dim strResult As String = String.Empty
        If Me.Count = 0 Then Return "There are no point allocation rules defined."
        For Each rule As ConfigurationPointAllocationRule In list
            strResult = rule.ValidateForConfiguration(configuration)
            If strResult <> String.Empty Then Return strResult
        Next
        Return String.Empty
    End Function

End Class

#End Region

#Region " LogicalPointInfo "

Public Class ConfigurationLogicalPointInfoGeneratedBase

    Private mvarLogicalPointInfo As LogicalPointInfo
    Private mvarAllocationRules As ConfigurationPointAllocationRuleList
    ''' <summary>
    ''' Index into AllocationRules of the rule to try next; it may equal the rule count once every
    ''' rule has been tried.
    ''' </summary>
    Private mvarNextRuleToTry As Integer

    Public Overridable Property LogicalPointInfo() As LogicalPointInfo
        Get
            Return mvarLogicalPointInfo
        End Get
        Set(ByVal value As LogicalPointInfo)
            mvarLogicalPointInfo = value
        End Set
    End Property

    Public Overridable Property AllocationRules() As ConfigurationPointAllocationRuleList
        Get
            Return mvarAllocationRules
        End Get
        Set(ByVal value As ConfigurationPointAllocationRuleList)
            mvarAllocationRules = value
        End Set
    End Property

    Public Overridable Property NextRuleToTry() As Integer
        Get
            Return mvarNextRuleToTry
        End Get
        Set(ByVal value As Integer)
            mvarNextRuleToTry = value
        End Set
    End Property

End Class

Public Class ConfigurationLogicalPointInfo
    Inherits ConfigurationLogicalPointInfoGeneratedBase

    ''' <summary>
    ''' Declared Overloads rather than Overrides, so it applies only when called through this type,
    ''' not through Object.
    ''' </summary>
    Public Overloads Function ToString() As String
        Return Me.LogicalPointInfo.ToString
    End Function

    ''' <summary>
    ''' Returns Nothing once the cursor has moved past the last rule, so callers must check the
    ''' result before using it.
    ''' </summary>
    Public Function CurrentRule() As ConfigurationPointAllocationRule
        If Me.NextRuleToTry >= Me.AllocationRules.Count Then Return Nothing
        Return Me.AllocationRules(Me.NextRuleToTry)
    End Function

    ''' <summary>
    ''' Example with rules [C1:AI1, any]: cursor 1 gives True and cursor 0 gives False. Cursor 2
    ''' gives True only when boolAnyImpliedIfNoRulesLeft is set, meaning used-up rules count as an
    ''' implicit "any".
    ''' </summary>
    Public Function OnlyAnyRuleLeft(ByVal boolAnyImpliedIfNoRulesLeft As Boolean) As Boolean
        If boolAnyImpliedIfNoRulesLeft AndAlso Me.NextRuleToTry = Me.AllocationRules.Count Then Return True
        ' Past this check the cursor is on the last rule, so CurrentRule cannot be Nothing on the
        ' next line.
        If Me.NextRuleToTry <> Me.AllocationRules.Count - 1 Then Return False
        If Me.CurrentRule.RuleType <> ConfigurationPointAllocationRuleType.Any Then Return False
        Return True
    End Function

End Class

Public Class ConfigurationLogicalPointInfoList
    Inherits List(Of ConfigurationLogicalPointInfo)

    ''' <summary>
    ''' Matches by reference (Is), not by name, so an equal but separate LogicalPointInfo is not
    ''' found.
    ''' </summary>
    Public Function FindByLogicalPointInfo(ByVal logicalPt As LogicalPointInfo) As ConfigurationLogicalPointInfo
        Dim list As ConfigurationLogicalPointInfoList = Me
        For Each info As ConfigurationLogicalPointInfo In list
            If info.LogicalPointInfo Is logicalPt Then Return info
        Next
        Return Nothing
    End Function

    ''' <summary>
    ''' Shallow copy: the new list holds the same item objects, so moving an item's NextRuleToTry
    ''' cursor shows in both lists. Adding or removing items affects only one list.
    ''' </summary>
    Public Function CopyList() As ConfigurationLogicalPointInfoList
        Dim list As ConfigurationLogicalPointInfoList = Me
        Dim NewList As New ConfigurationLogicalPointInfoList
        For Each item As ConfigurationLogicalPointInfo In list
            NewList.Add(item)
        Next
        Return NewList
    End Function

End Class

#End Region

#Region " Controller Allocation "

Public Class ControllerAllocationGeneratedBase

    Private mvarControllerNumber As Integer
    ''' <summary>
    ''' The two constructors set exactly one of ControllerInfo and SLinkInfo. The naming methods and
    ''' ControllerAllocationList test these fields for Nothing to tell a controller from an SLink.
    ''' </summary>
    Private mvarControllerInfo As VeltaLiaPrometheusControllerInfo
    Private mvarSLinkInfo As VeltaLiaPrometheusSLinkInfo
    Private mvarPhysicalPoints As ControllerPhysicalPointList

    Public Overridable Property ControllerNumber() As Integer
        Get
            Return mvarControllerNumber
        End Get
        Set(ByVal value As Integer)
            mvarControllerNumber = value
        End Set
    End Property

    Public Overridable Property ControllerInfo() As VeltaLiaPrometheusControllerInfo
        Get
            Return mvarControllerInfo
        End Get
        Set(ByVal value As VeltaLiaPrometheusControllerInfo)
            mvarControllerInfo = value
        End Set
    End Property

    Public Overridable Property SLinkInfo() As VeltaLiaPrometheusSLinkInfo
        Get
            Return mvarSLinkInfo
        End Get
        Set(ByVal value As VeltaLiaPrometheusSLinkInfo)
            mvarSLinkInfo = value
        End Set
    End Property

    Public Overridable Property PhysicalPoints() As ControllerPhysicalPointList
        Get
            Return mvarPhysicalPoints
        End Get
        Set(ByVal value As ControllerPhysicalPointList)
            mvarPhysicalPoints = value
        End Set
    End Property

End Class

Public Class ControllerAllocation
    Inherits ControllerAllocationGeneratedBase

    ''' <summary>
    ''' Builds one free physical point for each count in the controller's PointCounts.
    ''' </summary>
    Public Sub New(ByVal controller As VeltaLiaPrometheusControllerInfo, ByVal intControllerNumber As Integer)
        Me.ControllerInfo = controller
        Me.PhysicalPoints = New ControllerPhysicalPointList(controller.PointCounts)
        Me.ControllerNumber = intControllerNumber
    End Sub

    ''' <summary>
    ''' Builds its physical points from the SLink's own list of point names, not from counts.
    ''' </summary>
    Public Sub New(ByVal slink As VeltaLiaPrometheusSLinkInfo, ByVal intControllerNumber As Integer)
        Me.SLinkInfo = slink
        Me.PhysicalPoints = New ControllerPhysicalPointList(slink)
        Me.ControllerNumber = intControllerNumber
    End Sub

    Public Function FindAvailablePoint(ByVal strPointType As String) As ControllerPhysicalPoint
        Return Me.PhysicalPoints.FindAvailablePoint(strPointType)
    End Function

    ''' <summary>
    ''' The type's name template has each '#' replaced by the point number; a template "X#" for
    ''' point 4 gives "X4". An SLink falls back to the point's own name.
    ''' </summary>
    Public Function GetPhysicalPointTrueName(ByVal physicalPt As ControllerPhysicalPoint) As String
        If Me.ControllerInfo IsNot Nothing Then
            Dim strResult As String = Me.ControllerInfo.PointTypeTrueNames.GetPointTypeName(physicalPt.PhysicalPointName.PointType)
            strResult = strResult.Replace("#", physicalPt.PhysicalPointName.PointNumber.ToString)
            Return strResult
        Else
            Return physicalPt.PhysicalPointName.ToString
        End If
    End Function

    ''' <summary>
    ''' Uses the same '#' substitution as GetPhysicalPointTrueName, but from the cell point name
    ''' templates; an SLink gets an empty string.
    ''' </summary>
    Public Function GetPhysicalPointDsCellPointName(ByVal physicalPt As ControllerPhysicalPoint) As String
        If Me.ControllerInfo IsNot Nothing Then
            Dim strResult As String = Me.ControllerInfo.CellPointNames.GetPointTypeName(physicalPt.PhysicalPointName.PointType)
            Return strResult.Replace("#", physicalPt.PhysicalPointName.PointNumber.ToString)
        Else
            Return String.Empty
        End If
    End Function

    ''' <summary>
    ''' Uses the same template substitution from the cell software names; an SLink yields an empty
    ''' string.
    ''' </summary>
    Public Function GetPhysicalPointDsCellSoftwareName(ByVal physicalPt As ControllerPhysicalPoint) As String
        If Me.ControllerInfo IsNot Nothing Then
            Dim strResult As String = Me.ControllerInfo.CellSoftwareNames.GetPointTypeName(physicalPt.PhysicalPointName.PointType)
            Return strResult.Replace("#", physicalPt.PhysicalPointName.PointNumber.ToString)
        Else
            Return String.Empty
        End If
    End Function

    ''' <summary>
    ''' Uses the same template substitution from the CellDisable table; an SLink yields an empty
    ''' string.
    ''' </summary>
    Public Function GetPhysicalPointDsCellDisable(ByVal physicalPt As ControllerPhysicalPoint) As String
        If Me.ControllerInfo IsNot Nothing Then
            Dim strResult As String = Me.ControllerInfo.CellDisable.GetPointTypeName(physicalPt.PhysicalPointName.PointType)
            Return strResult.Replace("#", physicalPt.PhysicalPointName.PointNumber.ToString)
        Else
            Return String.Empty
        End If
    End Function

    ''' <summary>
    ''' Counts free points per type. The result of Add is assigned back on each step, so the total
    ''' builds up only through that returned value.
    ''' </summary>
    Public Function UnassignedPointCounts() As PointCounts
        Dim shiftCounts As New PointCounts
        For Each pt As ControllerPhysicalPoint In Me.PhysicalPoints
            If pt.LogicalPointAssigned Is Nothing Then
                ' Example: free points UI1, UI2 and AI3 give UI=2 and AI=1.
                shiftCounts = shiftCounts.Add(pt.PhysicalPointName.PointType, 1)
            End If
        Next
        Return shiftCounts
    End Function

End Class

Public Class ControllerAllocationList
    Inherits List(Of ControllerAllocation)

    ''' <summary>
    ''' With a specific number, that controller alone is searched, by 1-based position, and
    ''' boolIncludeSLink is not applied. Otherwise the first controller in list order with a free
    ''' point of the type wins.
    ''' </summary>
    Public Function FindAvailablePoint(ByVal strPointType As String, ByVal boolIncludeSLink As Boolean, Optional ByVal intSpecificControllerNumber As Integer = 0) As ControllerPhysicalPoint
        Dim list As ControllerAllocationList = Me
        If intSpecificControllerNumber <> 0 Then
            ' A number above Count returns Nothing instead of failing on the index below.
            If intSpecificControllerNumber > Me.Count Then Return Nothing
            ' Treats the number as a list position, so S-shifted numbers reach SLink entries only
            ' if those follow the controllers in this list.
            Dim controller As ControllerAllocation = Me(intSpecificControllerNumber - 1)
            Return controller.FindAvailablePoint(strPointType)
        End If

        For Each controller As ControllerAllocation In list
            ' SLink entries are skipped unless asked for, so controllers with plain points are
            ' used first.
            If Not boolIncludeSLink AndAlso controller.SLinkInfo IsNot Nothing Then Continue For
            Dim pt As ControllerPhysicalPoint = controller.FindAvailablePoint(strPointType)
            If pt IsNot Nothing Then Return pt
        Next
        Return Nothing
    End Function

End Class

Public Class ControllerPhysicalPointGeneratedBase

    Private mvarPhysicalPointName As PointName
    Private mvarLogicalPointAssigned As LogicalPointInfo

    Public Overridable Property PhysicalPointName() As PointName
        Get
            Return mvarPhysicalPointName
        End Get
        Set(ByVal value As PointName)
            mvarPhysicalPointName = value
        End Set
    End Property

    Public Overridable Property LogicalPointAssigned() As LogicalPointInfo
        Get
            Return mvarLogicalPointAssigned
        End Get
        Set(ByVal value As LogicalPointInfo)
            mvarLogicalPointAssigned = value
        End Set
    End Property

End Class

Public Class ControllerPhysicalPoint
    Inherits ControllerPhysicalPointGeneratedBase

    Public Sub New(ByVal strPhysicalPointType As String, ByVal intPhysicalPointNumber As Integer)
        Me.PhysicalPointName = New PointName(strPhysicalPointType, intPhysicalPointNumber)
    End Sub

End Class

Public Class ControllerPhysicalPointList
    Inherits List(Of ControllerPhysicalPoint)

    Public Sub New()
        MyBase.New()
    End Sub

    ''' <summary>
    ''' Points are added grouped by type in the fixed order UI, AI, DI, UO, AO, DO, SLink, numbered
    ''' from 1 within each type. UI=2 and AI=1 gives UI1, UI2, AI1. Because searches take the first
    ''' match, the lowest free number of a type is always picked.
    ''' </summary>
    Public Sub New(ByVal pc As PointCounts)
        MyBase.New()
        For ptNum As Integer = 1 To pc.UI
            Me.Add(New ControllerPhysicalPoint("UI", ptNum))
        Next
        For ptNum As Integer = 1 To pc.AI
            Me.Add(New ControllerPhysicalPoint("AI", ptNum))
        Next
        For ptNum As Integer = 1 To pc.DI
            Me.Add(New ControllerPhysicalPoint("DI", ptNum))
        Next
        For ptNum As Integer = 1 To pc.UO
            Me.Add(New ControllerPhysicalPoint("UO", ptNum))
        Next
        For ptNum As Integer = 1 To pc.AO
            Me.Add(New ControllerPhysicalPoint("AO", ptNum))
        Next
        For ptNum As Integer = 1 To pc.[DO]
            Me.Add(New ControllerPhysicalPoint("DO", ptNum))
        Next
        For ptNum As Integer = 1 To pc.SLink
            Me.Add(New ControllerPhysicalPoint("SLink", ptNum))
        Next
    End Sub

    Public Sub New(ByVal slink As VeltaLiaPrometheusSLinkInfo)
        MyBase.New()
        For Each pt As PointName In slink.PointNames
            Me.Add(New ControllerPhysicalPoint(pt.PointType, pt.PointNumber))
        Next
    End Sub

    ''' <summary>
    ''' Sets strError only when nothing matches; for "AI" and 5 the message names 'AI5'.
    ''' </summary>
    Public Function GetPhysicalPoint(ByVal strPointType As String, ByVal intPointNumber As Integer, ByRef strError As String) As ControllerPhysicalPoint
        Dim list As ControllerPhysicalPointList = Me
        For Each pt As ControllerPhysicalPoint In list
            If pt.PhysicalPointName.PointType = strPointType AndAlso pt.PhysicalPointName.PointNumber = intPointNumber Then
                Return pt
            End If
        Next
        strError = "Physical Point '" & strPointType & intPointNumber.ToString & "' doesn't exist."
        Return Nothing
    End Function

    ''' <summary>
    ''' First-fit: returns the earliest unassigned point of the type in list order, or Nothing when
    ''' every point of the type is taken.
    ''' </summary>
    Public Function FindAvailablePoint(ByVal strPointType As String) As ControllerPhysicalPoint
        Dim list As ControllerPhysicalPointList = Me
        For Each pt As ControllerPhysicalPoint In list
            If pt.LogicalPointAssigned Is Nothing AndAlso pt.PhysicalPointName.PointType = strPointType Then Return pt
        Next
        Return Nothing
    End Function

End Class

#End Region

#Region " Configuration Point Information "

Public Class LogicalPointInfoGeneratedBase

    Private mvarRowNumber As Integer
    Private mvarPointName As String
    Private mvarPointType As String
    Private mvarPointDescription As String
    Private mvarConditions As List(Of String)
    ''' <summary>
    ''' Kept as a separate list beside Conditions; nothing shown here fills either list.
    ''' </summary>
    Private mvarConditionsCompiled As List(Of Aldenor.Data.Expressions.SwExpression)
    Private mvarIsRequired As Boolean
    Private mvarIsInternal As Boolean

    Public Overridable Property RowNumber() As Integer
        Get
            Return mvarRowNumber
        End Get
        Set(ByVal value As Integer)
            mvarRowNumber = value
        End Set
    End Property

    Public Overridable Property PointName() As String
        Get
            Return mvarPointName
        End Get
        Set(ByVal value As String)
            mvarPointName = value
        End Set
    End Property

    Public Overridable Property PointType() As String
        Get
            Return mvarPointType
        End Get
        Set(ByVal value As String)
            mvarPointType = value
        End Set
    End Property

    Public Overridable Property PointDescription() As String
        Get
            Return mvarPointDescription
        End Get
        Set(ByVal value As String)
            mvarPointDescription = value
        End Set
    End Property

    Public Overridable Property Conditions() As List(Of String)
        Get
            Return mvarConditions
        End Get
        Set(ByVal value As List(Of String))
            mvarConditions = value
        End Set
    End Property

    Public Overridable Property ConditionsCompiled() As List(Of Aldenor.Data.Expressions.SwExpression)
        Get
            Return mvarConditionsCompiled
        End Get
        Set(ByVal value As List(Of Aldenor.Data.Expressions.SwExpression))
            mvarConditionsCompiled = value
        End Set
    End Property

    Public Overridable Property IsRequired() As Boolean
        Get
            Return mvarIsRequired
        End Get
        Set(ByVal value As Boolean)
            mvarIsRequired = value
        End Set
    End Property

    Public Overridable Property IsInternal() As Boolean
        Get
            Return mvarIsInternal
        End Get
        Set(ByVal value As Boolean)
            mvarIsInternal = value
        End Set
    End Property

End Class

Public Class LogicalPointInfo
    Inherits LogicalPointInfoGeneratedBase

    ''' <summary>
    ''' Both condition lists start empty rather than Nothing, so callers can add to them at once.
    ''' </summary>
    Public Sub New()
        Me.Conditions = New List(Of String)
        Me.ConditionsCompiled = New List(Of Aldenor.Data.Expressions.SwExpression)
    End Sub

    ''' <summary>
    ''' Produces "type:name", for example "AI:Supply"; like the other ToString here it is an
    ''' overload, not an override.
    ''' </summary>
    Public Overloads Function ToString() As String
        Return Me.PointType & ":" & Me.PointName
    End Function
End Class

Public Class LogicalPointInfoList
    Inherits List(Of LogicalPointInfo)

    ''' <summary>
    ''' Exports required logical points first, then satellite points whose SatelliteTypeCurrent is
    ''' not empty. Each row has four Boolean columns flagging AI, AO, DI or DO, so a "UI" or "UO"
    ''' point has all four False.
    ''' </summary>
    Public Function ToDataTable(Optional ByVal listSatellitePoints As ConfigurationPhysicalPointInfoList = Nothing) As DataTable
        Dim list As LogicalPointInfoList = Me
        Dim dt As New DataTable
        dt.Columns.Add("Point Name", GetType(String))
        dt.Columns.Add("Point Description", GetType(String))
        dt.Columns.Add("Point Type", GetType(String))
        dt.Columns.Add("Is AI", GetType(Boolean))
        dt.Columns.Add("Is AO", GetType(Boolean))
        dt.Columns.Add("Is DI", GetType(Boolean))
        dt.Columns.Add("Is DO", GetType(Boolean))
        For Each pt As LogicalPointInfo In list
            ' Points that are not required are left out of the table entirely.
            If pt.IsRequired Then
                dt.Rows.Add(pt.PointName, pt.PointDescription, pt.PointType, pt.PointType = "AI", pt.PointType = "AO", pt.PointType = "DI", pt.PointType = "DO")
            End If
        Next
        If listSatellitePoints IsNot Nothing Then
            For Each sat As ConfigurationPhysicalPointInfo In listSatellitePoints
                If sat.SatelliteTypeCurrent <> String.Empty Then
                    dt.Rows.Add(sat.SatelliteTypeUserPointName, sat.SatelliteTypeUserPointDescription, sat.SatelliteTypeCurrent, sat.SatelliteTypeCurrent = "AI", sat.SatelliteTypeCurrent = "AO", sat.SatelliteTypeCurrent = "DI", sat.SatelliteTypeCurrent = "DO")
                End If
            Next
        End If
        Return dt
    End Function

    ''' <summary>
    ''' Shallow copy into a plain List(Of LogicalPointInfo), not a LogicalPointInfoList, so
    ''' ToDataTable is not available on the result.
    ''' </summary>
    Public Function CopyList() As List(Of LogicalPointInfo)
        Dim list As LogicalPointInfoList = Me
        Dim NewList As New List(Of LogicalPointInfo)
        For Each item As LogicalPointInfo In list
            NewList.Add(item)
        Next
        Return NewList
    End Function

End Class

#End Region

End Namespace
