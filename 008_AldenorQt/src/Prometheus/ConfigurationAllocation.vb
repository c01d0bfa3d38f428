' Works out whether a controller configuration can host a list of logical points. It does this by
' tying each logical point to a free physical point and recording whether that worked.
' ConfigurationAllocation builds one ControllerAllocation per controller, plus one more after them
' for an optional SLink. AllocateLogicalPointsToConfiguration then fills them in passes: fixed
' internal pairs, first rules of type Always, a repeated loop over controller-bound Preferred
' rules, any free point on a preferred controller, and finally a search with no controller named.
' The GetPhysicalPoint overloads turn a controller number, point type and point number into a
' physical point, and treat numbers in the SLink range as a quiet miss. Rule progress is kept in
' NextRuleToTry on the ConfigurationInfo's own points, so a run changes the configuration it reads
' as well as the allocation it returns.
Imports Aldenor.Types

Namespace Prometheus

''' <summary>
''' Plain storage for an allocation result; the setters do no checks, so
''' AllocateLogicalPointsToConfiguration is what keeps these fields consistent.
''' </summary>
Public Class ConfigurationAllocationGeneratedBase

    Private mvarConfiguration As ConfigurationInfo
    Private mvarSLinkInfo As VeltaLiaPrometheusSLinkInfo
    ''' <summary>
    ''' Holds one entry per controller in Configuration.Controllers order, then one for the SLink
    ''' when one was given. Entry i has ControllerNumber i+1, which GetPhysicalPoint relies on when
    ''' it indexes by number - 1.
    ''' </summary>
    Private mvarControllerAllocations As ControllerAllocationList
    ''' <summary>
    ''' The constructors leave this False; AllocateLogicalPointsToConfiguration sets it True first
    ''' and clears it on any failure.
    ''' </summary>
    Private mvarIsPossible As Boolean
    ''' <summary>
    ''' Holds either a "No room left to allocate" text or "ERROR: " followed by the error string,
    ''' set together with IsPossible = False.
    ''' </summary>
    Private mvarIsNotPossibleMessage As String

    Public Overridable Property Configuration() As ConfigurationInfo
        Get
            Return mvarConfiguration
        End Get
        Set(ByVal value As ConfigurationInfo)
            mvarConfiguration = value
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
    Public Overridable Property ControllerAllocations() As ControllerAllocationList
        Get
            Return mvarControllerAllocations
        End Get
        Set(ByVal value As ControllerAllocationList)
            mvarControllerAllocations = value
        End Set
    End Property
    Public Overridable Property IsPossible() As Boolean
        Get
            Return mvarIsPossible
        End Get
        Set(ByVal value As Boolean)
            mvarIsPossible = value
        End Set
    End Property
    Public Overridable Property IsNotPossibleMessage() As String
        Get
            Return mvarIsNotPossibleMessage
        End Get
        Set(ByVal value As String)
            mvarIsNotPossibleMessage = value
        End Set
    End Property


End Class

''' <summary>
''' Mapping of logical points onto the physical points of one configuration, with the allocation
''' routine, point lookup and table output built on it.
''' </summary>
Public Class ConfigurationAllocation
    Inherits ConfigurationAllocationGeneratedBase

    ''' <summary>
    ''' Numbers controllers from 1 in list order, e.g. three controllers get 1, 2 and 3.
    ''' Configuration.Controllers must not be Nothing; the ConfigurationInfo constructor creates it.
    ''' </summary>
    Sub New(ByVal configuration As ConfigurationInfo)
        Me.Configuration = configuration
        Me.ControllerAllocations = New ControllerAllocationList

        Dim lngControllerNumber As Integer
        Dim ctlr As VeltaLiaPrometheusControllerInfo

        For Each ctlr In Me.Configuration.Controllers
            lngControllerNumber += 1
            Me.ControllerAllocations.Add(New ControllerAllocation(ctlr, lngControllerNumber))
        Next
    End Sub

    ''' <summary>
    ''' The SLink entry is numbered one past the last controller, e.g. 4 with three controllers.
    ''' With slink Nothing this behaves exactly like the first constructor.
    ''' </summary>
    Sub New(ByVal configuration As ConfigurationInfo, ByVal slink As VeltaLiaPrometheusSLinkInfo)
        Me.New(configuration)
        If slink Is Nothing = False Then
            Me.SLinkInfo = slink
            Dim ctlr As New ControllerAllocation(slink, Me.Configuration.Controllers.Count + 1)
            Me.ControllerAllocations.Add(ctlr)
        End If
    End Sub

    ''' <summary>
    ''' Builds one row per physical point, controller by controller, in the order
    ''' ControllerAllocations and their PhysicalPoints are enumerated.
    ''' </summary>
    Public Function PointsToDataTable() As DataTable
        Dim tbl As New DataTable

        tbl.Columns.Add("ControllerNumber", GetType(System.Int32))
        tbl.Columns.Add("PointType", GetType(System.String))
        tbl.Columns.Add("PointNumber", GetType(System.Int32))
        tbl.Columns.Add("PhyscialPointNameFull", GetType(System.String))
        tbl.Columns.Add("LogicalPointName", GetType(System.String))

        Dim alloc As ControllerAllocation
        Dim pt As ControllerPhysicalPoint
        Dim strPhysicalPointFullName As String
        Dim strLogicalPointFullName As String

        For Each alloc In Me.ControllerAllocations
            For Each pt In alloc.PhysicalPoints

                ' An unassigned point shows an empty logical name; an assigned optional point gets
                ' " (Not Used)" appended.
                If pt.LogicalPointAssigned Is Nothing Then
                    strLogicalPointFullName = String.Empty
                Else
                    strLogicalPointFullName = pt.LogicalPointAssigned.ToString
                    If pt.LogicalPointAssigned.IsRequired = False Then strLogicalPointFullName &= " (Not Used)"
                End If

                ' Numbers above the controller count are SLink entries and are labelled relative
                ' to the SLinks. With three controllers, number 4 becomes "S1:" plus the point
                ' name, and number 2 becomes "C2:".
                If alloc.ControllerNumber > Me.Configuration.Controllers.Count Then
                    strPhysicalPointFullName = "S" & (alloc.ControllerNumber - Me.Configuration.Controllers.Count).ToString & ":" & pt.PhysicalPointName.ToString
                Else
                    strPhysicalPointFullName = "C" & (alloc.ControllerNumber).ToString & ":" & pt.PhysicalPointName.ToString
                End If

                tbl.Rows.Add(New Object() {alloc.ControllerNumber, pt.PhysicalPointName.PointType, pt.PhysicalPointName.PointNumber, strPhysicalPointFullName, strLogicalPointFullName})
            Next
        Next

        Return tbl

    End Function

    ''' <summary>
    ''' Always returns a new allocation, even on failure; callers must read IsPossible and
    ''' IsNotPossibleMessage. strError should be empty on entry, because any non-empty value still
    ''' set at cleanup marks the result as an error.
    ''' </summary>
    Public Shared Function AllocateLogicalPointsToConfiguration(ByVal points As LogicalPointInfoList, ByVal configuration As ConfigurationInfo, ByVal slink As VeltaLiaPrometheusSLinkInfo, ByRef strError As String) As ConfigurationAllocation
        'Arrange rules in order of priority
        'Go into first rule and see if point can be assigned as said.
        'If not add rule to next rule list and follow next time through or later
        'For any rule except assignment rule go to next until 0 rules.
        'Once 0 rules left apply any rule

        Dim allocConfiguration As New ConfigurationAllocation(configuration, slink)
        ' Only the failure paths below reset this, so reaching cleanup with an empty strError and
        ' no capacity failure leaves it True.
        allocConfiguration.IsPossible = True
        Dim configPt As ConfigurationLogicalPointInfo = Nothing
        Dim rule As ConfigurationPointAllocationRule
        Dim listConfigurationPointsToFollow As ConfigurationLogicalPointInfoList     'This is list of logical points to follow on this loop
        Dim ptPhysicalAssigment As ControllerPhysicalPoint = Nothing
        Dim intCurrentAssignmentRule As Integer = 0
        Dim ok As Boolean

        'For each assignment add logical point to physical point
        For intCurrentAssignmentRule = 0 To configuration.InternalAssignments.Count \ 2 - 1
            ' InternalAssignments is read as pairs: entry 2k is the logical side and 2k+1 the
            ' physical side. With 5 entries the loop runs for k = 0 and 1, and the fifth entry is
            ' ignored because 5 \ 2 - 1 = 1.
            Dim nameLogical As PointName = configuration.InternalAssignments.Item(intCurrentAssignmentRule * 2)
            Dim namePhysical As PointName = configuration.InternalAssignments.Item(intCurrentAssignmentRule * 2 + 1)

            Dim ptPhysicalLogical As ControllerPhysicalPoint = allocConfiguration.GetPhysicalPoint(nameLogical, strError)
            ' A lookup error aborts the whole allocation. A Nothing result with no error, such as
            ' a number in the SLink range, only skips that side of the pair below.
            If strError <> String.Empty Then GoTo cleanup
            Dim ptPhysicalPhysical As ControllerPhysicalPoint = allocConfiguration.GetPhysicalPoint(namePhysical, strError)
            If strError <> String.Empty Then GoTo cleanup

            ' Each side of the pair gets a synthetic required internal logical point named after
            ' the other side. Both physical points are then taken before any rule runs, and
            ' PointsToDataTable shows each pointing at its partner.
            Dim logicalLogicalPoint As New LogicalPointInfo
            logicalLogicalPoint.PointType = "Internal"
            logicalLogicalPoint.PointName = namePhysical.ToString
            logicalLogicalPoint.IsInternal = True
            logicalLogicalPoint.IsRequired = True
            If ptPhysicalLogical Is Nothing = False Then ptPhysicalLogical.LogicalPointAssigned = logicalLogicalPoint

            Dim logicalPhysicalPoint As New LogicalPointInfo
            logicalPhysicalPoint.PointType = "Internal"
            logicalPhysicalPoint.PointName = nameLogical.ToString
            logicalPhysicalPoint.IsInternal = True
            logicalPhysicalPoint.IsRequired = True
            If ptPhysicalPhysical Is Nothing = False Then ptPhysicalPhysical.LogicalPointAssigned = logicalPhysicalPoint

        Next

        'Reset rule following to start
        For Each configPt In configuration.ConfigurationLogicalPoints
            ' The counters live on the configuration's points, not on this allocation. Without the
            ' reset, a second run on the same configuration would start from where an earlier run
            ' stopped.
            configPt.NextRuleToTry = 0
        Next

        'Follow each logical point's  next rule
        'If it is not available add it to the next list to follow
        listConfigurationPointsToFollow = New ConfigurationLogicalPointInfoList
        For intCurrentAssignmentRule = 0 To configuration.ConfigurationLogicalPoints.Count - 1
            configPt = configuration.ConfigurationLogicalPoints(intCurrentAssignmentRule)
            ' Counters were just reset, so this reads each point's first rule. Points are handled
            ' in ConfigurationLogicalPoints order, which decides who gets a contested Always
            ' target.
            rule = configPt.AllocationRules(configPt.NextRuleToTry)
            If rule.RuleType = ConfigurationPointAllocationRuleType.Always Then

                ' A Nothing result means the rule names no existing physical point. The counter
                ' then moves on and control falls through to SkipAllocation.
                ptPhysicalAssigment = allocConfiguration.GetPhysicalPoint(rule, strError)

                If ptPhysicalAssigment Is Nothing Then
                    'This rule isn't available, go to next one
                    configPt.NextRuleToTry += 1
                ElseIf ptPhysicalAssigment.LogicalPointAssigned Is Nothing Then
                    'Check to see if the physical point can be used
                    If configPt.LogicalPointInfo.IsRequired = False Then
                        'If required, check to see that no required point with same rule is coming up
                        For intFuture As Integer = intCurrentAssignmentRule + 1 To configuration.ConfigurationLogicalPoints.Count - 1
                            ' Look-ahead for an optional point: if any later point's first rule is
                            ' a required Always rule for the same physical point, the optional
                            ' point yields. For example, an optional point at position 2 and a
                            ' required one at position 5 both aiming at C1:AI3 leave C1:AI3 for
                            ' position 5.
                            Dim configPtFuture As ConfigurationLogicalPointInfo = configuration.ConfigurationLogicalPoints.Item(intFuture)
                            Dim ruleFuture As ConfigurationPointAllocationRule = configPtFuture.AllocationRules.Item(0)
                            If ruleFuture.IsRuleForSamePoint(rule) AndAlso _
                                ruleFuture.RuleType = ConfigurationPointAllocationRuleType.Always AndAlso _
                                configPtFuture.LogicalPointInfo.IsRequired = True Then
                                ' Only required points are kept at SkipAllocation, so an optional
                                ' point that yields here is never placed by any later pass.
                                GoTo SkipAllocation
                            End If
                        Next
                    End If

                    'OK to allocate 
                    ptPhysicalAssigment.LogicalPointAssigned = configPt.LogicalPointInfo
                    ' Skips SkipAllocation so the point just placed is not followed again.
                    Continue For
                Else 'There is already a point allocated to this "always rule" point
                    ' The target is already taken: an optional point is silently dropped, while a
                    ' required point ends the whole allocation with an error.
                    If configPt.LogicalPointInfo.IsRequired = False Then
                        'We can ignore the error optional points 
                    Else
                        strError = "Can't follow assignment rule for " & configPt.ToString & ": point is already assigned"
                        GoTo cleanup
                    End If
                    Continue For
                End If

                'OK so we have not been able to assign the point
                'and there is no high priority rule coming up so remember
                'this point for the next list. 
            End If
SkipAllocation:
            ' Reached for non-Always first rules, unavailable Always targets and yielded optional
            ' points. An optional point whose first rule is not Always is therefore never placed
            ' by the later passes.
            If configPt.LogicalPointInfo.IsRequired Then
                'Only leave required points because if next iteration needed then they'll be needed else
                'they'll be the ANY rules 
                listConfigurationPointsToFollow.Add(configPt)
            End If
        Next

        'For items on the list (listConfigurationPointsToFollow) 
        'follow through on the preferred rules but not the existing assignments
        'Take care of existing assignments above.
        Do
            ' ok stays True only if a full scan neither advanced a counter with rules left nor
            ' assigned a point. Each repeat is tied to a bounded counter increase or a list
            ' removal, so the loop ends.
            ok = True
            ' Set when a scan picks a point to assign; the scan exits at once so the list is not
            ' edited while it is being walked.
            Dim boolAssignedPointAtThisLevelThisLoop As Boolean = False
            For intCurrentAssignmentRule = 0 To listConfigurationPointsToFollow.Count - 1
                'if the rule is from a preferred controller then it must follow a rule from
                'a preferred controller that has a higher priority (lower priority number) but 
                'all rules on a particular controller have the same priority.
                'If there is no rule that follows that then try to allocate the point
                'If the rule is an assign then try to allocate point
                'If the rule is an any rule then allocate any available point
                'else try to allocate the best preferred rule possible.
                configPt = listConfigurationPointsToFollow.Item(intCurrentAssignmentRule)
                ' CurrentRule can be Nothing, and every use below checks for that first.
                rule = configPt.CurrentRule

                ' Only Preferred rules bound to a controller number above 0 are handled in this
                ' loop; every other point waits for the passes after it.
                If rule Is Nothing = False AndAlso rule.RuleType = ConfigurationPointAllocationRuleType.Preferred AndAlso rule.ControllerNumber > 0 Then
                    'Test to see if can follow this rule on this loop
                    ptPhysicalAssigment = allocConfiguration.GetPhysicalPoint(rule, strError)

                    If ptPhysicalAssigment Is Nothing Then
                        'This rule isn't available, go to next one
                        configPt.NextRuleToTry += 1
                        ' A new round is only forced while rules remain. For example, a point with
                        ' 3 rules whose counter goes from 2 to 3 no longer sets ok to False.
                        If configPt.NextRuleToTry < configPt.AllocationRules.Count Then
                            ok = False
                        Else
                            'No more rules so can't follow rule
                        End If
                    ElseIf ptPhysicalAssigment.LogicalPointAssigned Is Nothing = False Then
                        'The rule is already allocated so follow the next one 
                        configPt.NextRuleToTry += 1
                        If configPt.NextRuleToTry < configPt.AllocationRules.Count Then
                            ok = False
                        Else
                            'No more rules so can't follow rule
                        End If
                    Else
                        'Ok to assign. If priority is 0 then assign anyway (high priority assigns)
                        If rule.Priority = 0 Then
                            'OK to try an assign but only the highest priority one at this level
                            boolAssignedPointAtThisLevelThisLoop = True
                            ' A priority-0 rule is assigned at once with its own configPt and
                            ' physical point, without looking for competing rules.
                            Exit For
                        End If
                        'try to find a higher priority way to assign it
                        For intLowerLevel As Integer = intCurrentAssignmentRule + 1 To listConfigurationPointsToFollow.Count - 1
                            Dim configPtLowerLevel As ConfigurationLogicalPointInfo = listConfigurationPointsToFollow.Item(intLowerLevel)
                            Dim ruleLowerLevel As ConfigurationPointAllocationRule = configPtLowerLevel.CurrentRule
                            If ruleLowerLevel Is Nothing = False AndAlso ruleLowerLevel.IsHigherPriorityRuleForSamePoint(rule) Then
                                configPt = configPtLowerLevel
                                rule = ruleLowerLevel
                            End If
                        Next
                        ' Exactly one assignment happens per scan; the next scan starts again from
                        ' the top of the shrunken list.
                        boolAssignedPointAtThisLevelThisLoop = True
                        Exit For
                    End If
                End If
            Next

            'The following code will assign a rule if the assigment variables are set above.
            If boolAssignedPointAtThisLevelThisLoop Then
                ok = False
                ' ptPhysicalAssigment is still the point found for the first rule, so a swapped-in
                ' entry receives that same physical point.
                ptPhysicalAssigment.LogicalPointAssigned = configPt.LogicalPointInfo
                ' Removed so the point is not followed again in later scans or in the passes
                ' below.
                listConfigurationPointsToFollow.Remove(configPt)
            End If
        Loop Until ok = True

        'Follow the rules near the end so that all unallocated preferred rules are allocated
        Dim listConfigurationPointsToFollowEnd As ConfigurationLogicalPointInfoList = listConfigurationPointsToFollow.CopyList
        'Assign all the preferred rules
        listConfigurationPointsToFollow = New ConfigurationLogicalPointInfoList
        For Each configPt In listConfigurationPointsToFollowEnd
            ' Points whose current rule names a controller get any free point of a matching type
            ' on that controller, with the SLink included. Points without such a rule go straight
            ' to the Any list.
            If configPt.CurrentRule Is Nothing = False AndAlso configPt.CurrentRule.ControllerNumber > 0 Then
                ' On failure the next preferred rule is not tried: the point either falls back to
                ' an Any rule or the configuration is declared impossible.
                If allocConfiguration.AssignLogicalPointToAnyPhysicalPoint(configPt.LogicalPointInfo, True, configPt.CurrentRule.ControllerNumber) = False Then
                    'Try the next rule.
                    configPt.NextRuleToTry += 1
                    If configPt.OnlyAnyRuleLeft(False) Then
                        listConfigurationPointsToFollow.Add(configPt)
                    Else
                        allocConfiguration.IsNotPossibleMessage = "No room left to allocate " & configPt.ToString
                        allocConfiguration.IsPossible = False
                        GoTo cleanup
                    End If
                End If
            Else
                listConfigurationPointsToFollow.Add(configPt)
            End If
        Next

        'Allocate the Any rules
        For Each configPt In listConfigurationPointsToFollow
            ' Every point reaching this pass must have only an Any rule left; otherwise the run
            ' ends as an error rather than a capacity failure.
            If configPt.OnlyAnyRuleLeft(True) = False Then
                strError = "Applying ANY rule to " & configPt.ToString & " but the rule list is not just an ANY rule left"
                GoTo cleanup
            Else
                ' Passes False and 0, where the previous pass passed True and the rule's
                ' controller number.
                If allocConfiguration.AssignLogicalPointToAnyPhysicalPoint(configPt.LogicalPointInfo, False, 0) = False Then
                    allocConfiguration.IsNotPossibleMessage = "No room left to allocate " & configPt.ToString
                    allocConfiguration.IsPossible = False
                    GoTo cleanup
                End If
            End If
        Next

        'This is the clean up procedure called if there is an error
cleanup:
        ' Normal completion also arrives here. Only a non-empty strError is turned into an "ERROR:
        ' " message; capacity failures have already set their own message.
        If strError <> String.Empty Then
            allocConfiguration.IsPossible = False
            allocConfiguration.IsNotPossibleMessage = "ERROR: " & strError
        End If
        Return allocConfiguration

    End Function

    ''' <summary>
    ''' Valid numbers run from 1 to ControllerAllocations.Count. Example: two controllers,
    ''' SLinkCount 1 and no SLink passed: number 3 returns Nothing with an empty error, number 4
    ''' sets an error, and 0 always sets an error.
    ''' </summary>
    Public Function GetPhysicalPoint(ByVal intControllerNumber As Integer, ByVal strPointType As String, ByVal intPointNumber As Integer, ByRef strError As String) As ControllerPhysicalPoint

        Dim boolOkIfControllerNumberTooBig As Boolean

        ' The SLink range is Controllers.Count < n <= Controllers.Count + SLinkCount, whether or
        ' not an SLink entry was actually added.
        If Configuration.SLinkCount > 0 AndAlso intControllerNumber > Configuration.Controllers.Count AndAlso intControllerNumber <= Configuration.Controllers.Count + Configuration.SLinkCount Then
            'Allow error if controller number is too big but only for points that could possibly come from an Slink
            boolOkIfControllerNumberTooBig = True
        Else
            boolOkIfControllerNumberTooBig = False
        End If
        If intControllerNumber <= 0 Then
            strError = "Invalid Point Name: Controller Number is out of range"
            Return Nothing
        ElseIf intControllerNumber > Me.ControllerAllocations.Count Then
            'Check controll number
            If boolOkIfControllerNumberTooBig Then
                ' An empty error lets callers that test strError carry on instead of aborting.
                strError = String.Empty
                Return Nothing
            Else
                strError = "Invalid Point Name: Controller Number is out of range"
                Return Nothing
            End If
        End If
        ' Numbers are 1-based, so number n is entry n - 1.
        Dim ctlr As ControllerAllocation = Me.ControllerAllocations(intControllerNumber - 1)
        Dim ptPhysicalAssigment As ControllerPhysicalPoint = ctlr.PhysicalPoints.GetPhysicalPoint(strPointType, intPointNumber, strError)
        ' Inside the SLink range a missing point is a quiet miss too, so any error the inner
        ' lookup set is cleared.
        If ptPhysicalAssigment Is Nothing AndAlso boolOkIfControllerNumberTooBig = True Then
            strError = String.Empty
        End If

        Return ptPhysicalAssigment

    End Function

    ''' <summary>
    ''' Unpacks the rule's controller, type and number into the main overload, with the same error
    ''' rules.
    ''' </summary>
    Public Function GetPhysicalPoint(ByVal rule As ConfigurationPointAllocationRule, ByRef strError As String) As ControllerPhysicalPoint
        Return GetPhysicalPoint(rule.ControllerNumber, rule.PointType, rule.PointNumber, strError)
    End Function

    ''' <summary>
    ''' Same lookup for a parsed point name.
    ''' </summary>
    Public Function GetPhysicalPoint(ByVal namePt As PointName, ByRef strError As String) As ControllerPhysicalPoint
        Return GetPhysicalPoint(namePt.ControllerNumber, namePt.PointType, namePt.PointNumber, strError)
    End Function

    ''' <summary>
    ''' Sums each controller's free points, assigning back the value returned by PointCounts.Add.
    ''' </summary>
    Public Function UnassignedPointCounts() As PointCounts
        Dim counts As New PointCounts
        Dim ctlr As ControllerAllocation

        For Each ctlr In Me.ControllerAllocations
            counts = counts.Add(ctlr.UnassignedPointCounts)
        Next

        Return counts
    End Function

    ''' <summary>
    ''' Takes the first free point found; returns False, changing nothing, when none is found.
    ''' </summary>
    Public Function AssignLogicalPointToAnyPhysicalPoint(ByVal logicalPt As LogicalPointInfo, ByVal boolIncludeSLink As Boolean, Optional ByVal intSpecificControllerNumber As Integer = 0) As Boolean

        Dim ptPhysicalAssigment As ControllerPhysicalPoint = Nothing

        'This logical point has no available rule so assign the first available point
        Select Case logicalPt.PointType.ToUpper
            ' Point types are matched upper-cased, so "ai" and "AI" behave alike, but the original
            ' text is passed to FindAvailablePoint. A DI point with no free DI lands on a free UI
            ' point.
            Case "AI", "DI"
                'Find an unallocated AI or DI point
                ptPhysicalAssigment = Me.ControllerAllocations.FindAvailablePoint(logicalPt.PointType, boolIncludeSLink, intSpecificControllerNumber)
                If Not ptPhysicalAssigment Is Nothing Then Exit Select
                'Could not find an unallocated AI or DI point so assign a UI point 
                ptPhysicalAssigment = Me.ControllerAllocations.FindAvailablePoint("UI", boolIncludeSLink, intSpecificControllerNumber)
                If Not ptPhysicalAssigment Is Nothing Then Exit Select

            ' Outputs fall back the same way, to a free UO point.
            Case "AO", "DO"
                'Find an unallocated AO or DO point
                ptPhysicalAssigment = Me.ControllerAllocations.FindAvailablePoint(logicalPt.PointType, boolIncludeSLink, intSpecificControllerNumber)
                If Not ptPhysicalAssigment Is Nothing Then Exit Select
                'Could not find an unallocated AO or DO point so assign a UO point
                ptPhysicalAssigment = Me.ControllerAllocations.FindAvailablePoint("UO", boolIncludeSLink, intSpecificControllerNumber)
                If Not ptPhysicalAssigment Is Nothing Then Exit Select

            ' SLink points have no fallback type. Any type not listed in this Select finds nothing
            ' and returns False.
            Case "SLINK"
                'Find an unallocated SLink point
                ptPhysicalAssigment = Me.ControllerAllocations.FindAvailablePoint(logicalPt.PointType, boolIncludeSLink, intSpecificControllerNumber)
                If Not ptPhysicalAssigment Is Nothing Then Exit Select

        End Select

        If Not ptPhysicalAssigment Is Nothing Then
            'Ok to assign point
            ptPhysicalAssigment.LogicalPointAssigned = logicalPt
            Return True
        Else
            Return False
        End If


    End Function

End Class

''' <summary>
''' Holds one allocation result per SLink choice: slot 0 is the run without an SLink, and slot k is
''' the k-th SLink in the list.
''' </summary>
Public Class ConfigurationAllocationTable

    Private mvarAllocations() As ConfigurationAllocation

    Sub New(ByVal intSlinkCount As Integer)
        ' ReDim with an upper bound gives intSlinkCount + 1 slots, e.g. 2 gives slots 0, 1 and 2.
        ReDim mvarAllocations(intSlinkCount)
    End Sub

    Default Public Property Item(ByVal intSlink As Integer) As ConfigurationAllocation
        Get
            Return mvarAllocations(intSlink)
        End Get
        Set(ByVal value As ConfigurationAllocation)
            mvarAllocations(intSlink) = value
        End Set
    End Property

    ''' <summary>
    ''' Writes a "None" row from slot 0, then one row per SLink in list order. Every slot from 0 to
    ''' listSlink.Count must be filled, since reading IsPossible on Nothing throws.
    ''' </summary>
    Public Function ToSLinkDataTable(ByVal listSlink As VeltaLiaPrometheusSLinkInfoList) As DataTable
        Dim tbl As New DataTable
        tbl.Columns.Add("Part Number", GetType(System.String))
        tbl.Columns.Add("IsPossible", GetType(System.String))
        tbl.Columns.Add("Why Not Possible", GetType(System.String))

        Dim allocConfiguration As ConfigurationAllocation = Me(0)
        tbl.Rows.Add(New Object() {"None", SwString.IIf(allocConfiguration.IsPossible, "YES", "NO"), allocConfiguration.IsNotPossibleMessage})

        For lngSlink As Integer = 1 To listSlink.Count
            Dim slink As VeltaLiaPrometheusSLinkInfo = listSlink.Item(lngSlink - 1)
            allocConfiguration = Me(lngSlink)
            tbl.Rows.Add(New Object() {slink.PartName, SwString.IIf(allocConfiguration.IsPossible, "YES", "NO"), allocConfiguration.IsNotPossibleMessage})
        Next
        Return tbl
    End Function

End Class

''' <summary>
''' Definition of one controller configuration, plus the results stored on it after allocation.
''' </summary>
Public Class ConfigurationInfo

    Public SatellitePointInfo As New ConfigurationPhysicalPointInfoList
    Private mvarConfigurationName As String
    Private mvarConfigurationDescription As String
    Private mvarControllers As List(Of VeltaLiaPrometheusControllerInfo)
    ''' <summary>
    ''' GetPhysicalPoint uses this to accept controller numbers just past the real controllers
    ''' without an error.
    ''' </summary>
    Private mvarSLinkCount As Integer
    Private mvarInternalPointCounts As PointCounts
    ''' <summary>
    ''' A flat list read as pairs by AllocateLogicalPointsToConfiguration: the logical-side name at
    ''' even indexes and the physical-side name at the odd index after it.
    ''' </summary>
    Private mvarInternalAssignments As List(Of PointName)
    ''' <summary>
    ''' Each point carries its own rule list and NextRuleToTry counter, which an allocation run
    ''' resets and then advances.
    ''' </summary>
    Private mvarConfigurationLogicalPoints As ConfigurationLogicalPointInfoList
    Private mvarTotalPointCounts As PointCounts
    Private mvarIsPossibleByAllocation As Boolean
    Private mvarIsNotPossibleMessage As String
    Private mvarAllocation As ConfigurationAllocation
    Private mvarAllocations As ConfigurationAllocationTable

    Public Overridable Property ConfigurationName() As String
        Get
            Return mvarConfigurationName
        End Get
        Set(ByVal value As String)
            mvarConfigurationName = value
        End Set
    End Property
    Public Overridable Property ConfigurationDescription() As String
        Get
            Return mvarConfigurationDescription
        End Get
        Set(ByVal value As String)
            mvarConfigurationDescription = value
        End Set
    End Property
    Public Overridable Property Controllers() As List(Of VeltaLiaPrometheusControllerInfo)
        Get
            Return mvarControllers
        End Get
        Set(ByVal value As List(Of VeltaLiaPrometheusControllerInfo))
            mvarControllers = value
        End Set
    End Property
    Public Overridable Property SLinkCount() As Integer
        Get
            Return mvarSLinkCount
        End Get
        Set(ByVal value As Integer)
            mvarSLinkCount = value
        End Set
    End Property
    Public Overridable Property InternalPointCounts() As PointCounts
        Get
            Return mvarInternalPointCounts
        End Get
        Set(ByVal value As PointCounts)
            mvarInternalPointCounts = value
        End Set
    End Property
    Public Overridable Property InternalAssignments() As List(Of PointName)
        Get
            Return mvarInternalAssignments
        End Get
        Set(ByVal value As List(Of PointName))
            mvarInternalAssignments = value
        End Set
    End Property

    Public Overridable Property ConfigurationLogicalPoints() As ConfigurationLogicalPointInfoList
        Get
            Return mvarConfigurationLogicalPoints
        End Get
        Set(ByVal value As ConfigurationLogicalPointInfoList)
            mvarConfigurationLogicalPoints = value
        End Set
    End Property
    Public Overridable Property TotalPointCounts() As PointCounts
        Get
            Return mvarTotalPointCounts
        End Get
        Set(ByVal value As PointCounts)
            mvarTotalPointCounts = value
        End Set
    End Property
    Public Overridable Property IsPossibleByAllocation() As Boolean
        Get
            Return mvarIsPossibleByAllocation
        End Get
        Set(ByVal value As Boolean)
            mvarIsPossibleByAllocation = value
        End Set
    End Property

    Public Overridable Property IsNotPossibleMessage() As String
        Get
            Return mvarIsNotPossibleMessage
        End Get
        Set(ByVal value As String)
            mvarIsNotPossibleMessage = value
        End Set
    End Property

    Public Overridable Property Allocation() As ConfigurationAllocation
        Get
            Return mvarAllocation
        End Get
        Set(ByVal value As ConfigurationAllocation)
            mvarAllocation = value
        End Set
    End Property
    Public Overridable Property Allocations() As ConfigurationAllocationTable
        Get
            Return mvarAllocations
        End Get
        Set(ByVal value As ConfigurationAllocationTable)
            mvarAllocations = value
        End Set
    End Property

    ''' <summary>
    ''' Creates the collections the allocation code iterates without checking for Nothing.
    ''' Allocation and Allocations stay Nothing until set, which ConfigurationInfoList.ToDataTable
    ''' allows for Allocation.
    ''' </summary>
    Sub New()
        Me.Controllers = New List(Of VeltaLiaPrometheusControllerInfo)
        Me.InternalPointCounts = New PointCounts
        Me.TotalPointCounts = New PointCounts
        Me.ConfigurationLogicalPoints = New ConfigurationLogicalPointInfoList
        Me.InternalAssignments = New List(Of PointName)
    End Sub

    ''' <summary>
    ''' Adds Me.Controllers' counts to the current TotalPointCounts and then subtracts
    ''' InternalPointCounts, so a second call adds again. From zero, controller counts of 8 and 4
    ''' with 2 internal give 10. Always returns an empty string.
    ''' </summary>
    Public Function CalculateTotalPointCounts(ByVal controllers As VeltaLiaPrometheusControllerInfoList) As String
        Dim strMessage As String = String.Empty
        Dim ctlr As VeltaLiaPrometheusControllerInfo

        For Each ctlr In Me.Controllers
            Me.TotalPointCounts = Me.TotalPointCounts.Add(ctlr.PointCounts)
        Next
        Me.TotalPointCounts = Me.TotalPointCounts.Subtract(Me.InternalPointCounts)

        Return strMessage
    End Function

End Class

Public Class ConfigurationInfoList
    Inherits List(Of ConfigurationInfo)

    ''' <summary>
    ''' Compares lower-cased names, returns the first match and returns Nothing when none matches.
    ''' </summary>
    Public Function FindByConfigurationName(ByVal strConfigurationName As String) As ConfigurationInfo
        strConfigurationName = strConfigurationName.ToLower
        Dim configuration As ConfigurationInfo
        For Each configuration In Me
            If configuration.ConfigurationName.ToLower = strConfigurationName Then Return configuration
        Next
        Return Nothing
    End Function

    Public Function ToDataTable() As DataTable
        Dim tbl As New DataTable
        tbl.Columns.Add("Name", GetType(System.String))
        tbl.Columns.Add("Description", GetType(System.String))
        tbl.Columns.Add("Total Points", GetType(System.String))
        tbl.Columns.Add("IsPossible", GetType(System.String))
        tbl.Columns.Add("Extra Points", GetType(System.String))
        tbl.Columns.Add("Why Not Possible", GetType(System.String))

        ' Row 0 is a caption row holding PointCounts.ToStringCaption over the count columns, so
        ' configurations start at row 1.
        tbl.Rows.Add(New Object() {"", "", PointCounts.ToStringCaption, "", PointCounts.ToStringCaption, ""})
        Dim configuration As ConfigurationInfo
        Dim unassigned As PointCounts

        For Each configuration In Me
            ' A configuration with no allocation yet shows zero free points.
            If configuration.Allocation Is Nothing Then
                unassigned = New PointCounts
            Else
                unassigned = configuration.Allocation.UnassignedPointCounts
            End If

            ' The Total Points column shows TotalPointCounts minus InternalPointCounts as computed
            ' here.
            tbl.Rows.Add(New Object() {configuration.ConfigurationName, configuration.ConfigurationDescription, configuration.TotalPointCounts.Subtract(configuration.InternalPointCounts).ToString, SwString.IIf(configuration.IsPossibleByAllocation, "YES", "NO"), unassigned.ToString, configuration.IsNotPossibleMessage})

        Next

        Return tbl

    End Function

End Class

''' <summary>
''' Plain per-point record of public fields, looked up by point name in
''' ConfigurationPhysicalPointInfoList.
''' </summary>
Public Class ConfigurationPhysicalPointInfo
    Public PhysicalPointName As PointName
    Public SatelliteAITypeRule As String
    Public SatelliteDITypeRule As String
    Public SatelliteAOTypeRule As String
    Public SatelliteDOTypeRule As String
    Public SatellitePointValid As Boolean
    Public SatelliteTypeCurrent As String
    Public SatelliteTypeUserPointName As String
    Public SatelliteTypeUserPointDescription As String
End Class


Public Class ConfigurationPhysicalPointInfoList
    Inherits List(Of ConfigurationPhysicalPointInfo)

    ''' <summary>
    ''' Parses the text with PointName.FromString, returns the first entry matching by
    ''' EqualsTypeAndNumber, and returns Nothing when none matches.
    ''' </summary>
    Public Function FindByPointName(ByVal strPointName As String) As ConfigurationPhysicalPointInfo
        Dim namePoint As PointName = PointName.FromString(strPointName)
        Dim point As ConfigurationPhysicalPointInfo
        For Each point In Me
            If point.PhysicalPointName.EqualsTypeAndNumber(namePoint) Then Return point
        Next
        Return Nothing
    End Function

End Class

End Namespace
