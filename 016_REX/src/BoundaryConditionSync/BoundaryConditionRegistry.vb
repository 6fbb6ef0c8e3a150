' Keeps three growable caches of boundary-condition objects (node, edge-label and
' surface-support), and uses them to put support labels on Robot nodes, edges and objects. The
' edge and surface routines look for a cached condition that matches by SameAs and reuse its label
' name. When none matches, they create a new support label and cache a new condition. GroupLabels
' works on the node cache in two passes: first it applies labels taken from the Revit elements,
' then it groups the remaining matching conditions under one label. Lookups by point or Robot
' number scan only the node cache. SyncSupportLabel compares a Robot support label's six degrees
' of freedom against a condition and writes any differences back to the condition.
Option Compare Text

Namespace BoundaryConditionSync
Module BoundaryConditionRegistry

    ''' <summary>
    ''' Each array pairs with the count field below it. Entries 0 to count-1 are filled, and the
    ''' upper bound equals the count, so one spare slot is always allocated.
    ''' </summary>
    Public NodeConditions() As REX.DRevit2Robot.clBoundaryCondition
    Public NodeConditionCount As Integer
    Public LabelConditions() As REX.DRevit2Robot.clBoundaryCondition
    Public LabelConditionCount As Integer
    Public SupportConditions() As REX.DRevit2Robot.clBoundaryCondition
    Public SupportConditionCount As Integer

    Sub ResetCounts()

        ' Only the counts are zeroed, and the old entries stay in the arrays. The next
        ' AppendCondition shrinks the array with ReDim Preserve: with count 5 (upper bound 5)
        ' reset to 0, the next append sets count 1 and truncates to upper bound 1.
        NodeConditionCount = 0
        LabelConditionCount = 0
        SupportConditionCount = 0


    End Sub

    Private Sub AppendCondition(ByRef mt() As REX.DRevit2Robot.clBoundaryCondition, _
                           ByRef MatCptr As Integer, _
                            ByVal rvtelem As Autodesk.Revit.DB.Element, _
                            ByVal usnum As Long, _
                            ByVal steptime As Long)

        ' The count is raised before the resize, so the new element goes at index count-1.
        ' Starting from count 0, the count becomes 1, the array becomes mt(1) with two slots, and
        ' the element is stored in mt(0).
        MatCptr = MatCptr + 1
        ReDim Preserve mt(MatCptr)
        Dim mts As New REX.DRevit2Robot.clBoundaryCondition(rvtelem, usnum, steptime)
        ' A new object built from the arguments is stored, not any object the caller already
        ' holds.
        mt(MatCptr - 1) = mts

    End Sub

    Sub AddNodeCondition(ByVal rvtelem As Autodesk.Revit.DB.Element, _
                            ByVal usnum As Long, _
                            ByVal steptime As Long)

        AppendCondition(NodeConditions, NodeConditionCount, rvtelem, usnum, steptime)

    End Sub
    'EDGE
    Sub ApplyEdgeLabel( _
    ByVal rvtelem As Autodesk.Revit.DB.Element, _
    ByVal usnum As Long, _
    ByVal steptime As Long, _
    ByVal rbe As RobotOM.RobotObjEdge)

        Dim rb As REX.DRevit2Robot.clBoundaryCondition
        Dim found As Boolean = False

        ' Declared As Object, so GetLabelName and the SameAs argument are resolved late-bound at
        ' run time.
        Dim tmp2 As Object = New REX.DRevit2Robot.clBoundaryCondition(rvtelem, usnum, steptime)
        ' The loop does not stop at the first match. Every matching entry calls SetLabel again, so
        ' the last match decides the label.
        For i = 0 To LabelConditionCount - 1  ' Cached objects are already sorted
            rb = LabelConditions(i)
            If Not rb Is Nothing Then
                If rb.SameAs(tmp2) Then
                    rbe.SetLabel(RobotOM.IRobotLabelType.I_LT_SUPPORT, rb.GetLabelName)  ' Set Robot Labbel
                    found = True
                End If
            End If
        Next i

        ' With no cached match, a Robot support label is created under the new condition's own
        ' label name and assigned to the edge. An equal condition is then cached so later edges
        ' reuse it.
        If Not found Then

            Dim tmp1 As String = CStr(tmp2.GetLabelName())
            Call RevitRobotExchange.ExchangeBridge.CreateSupportLabel(tmp1, tmp2, RobotOM.IRobotLabelType.I_LT_SUPPORT)
            rbe.SetLabel(RobotOM.IRobotLabelType.I_LT_SUPPORT, tmp1)  ' Set Robot Labbel
            Call AppendCondition(LabelConditions, LabelConditionCount, rvtelem, usnum, steptime)

        End If

    End Sub
    'SURFACE
    Sub ApplyObjectLabel(ByVal rvtelem As Autodesk.Revit.DB.Element, _
           ByVal rbe As RobotOM.RobotObjObject, _
            ByVal steptime As Long)
        ' ########################
        Dim rb As REX.DRevit2Robot.clBoundaryCondition
        Dim found As Boolean = False
        ' Uses the Robot object's own Number as the user number. It searches SupportConditions,
        ' kept apart from the edge cache LabelConditions.
        Dim tmp2 As Object = New REX.DRevit2Robot.clBoundaryCondition(rvtelem, rbe.Number, steptime)
        For i = 0 To SupportConditionCount - 1 ' Cached objects are already sorted
            rb = SupportConditions(i)
            If Not rb Is Nothing Then
                If rb.SameAs(tmp2) Then
                    rbe.SetLabel(RobotOM.IRobotLabelType.I_LT_SUPPORT, rb.GetLabelName)  ' Set Robot Labbel
                    found = True
                End If
            End If
        Next i
        If Not found Then
            Dim tmp1 As String = CStr(tmp2.GetLabelName())
            Call RevitRobotExchange.ExchangeBridge.CreateSupportLabel(tmp1, tmp2, RobotOM.IRobotLabelType.I_LT_SUPPORT)
            rbe.SetLabel(RobotOM.IRobotLabelType.I_LT_SUPPORT, tmp1)  ' Set Robot Labbel
            Call AppendCondition(SupportConditions, SupportConditionCount, rvtelem, rbe.Number, steptime)
        End If
    End Sub

    '##########################################################################################################################################
    Private Sub ApplyStoredNodeLabel(ByVal clb As REX.DRevit2Robot.clBoundaryCondition, ByRef bErr As Boolean)

        Dim el As Autodesk.Revit.DB.Element = Nothing
        Dim rbNode As RobotOM.RobotNode = Nothing

        el = RevitSections.SectionLoader.GetElement(clb.RevitElemId)
        ' bErr is cleared first, so a missing Revit element or Robot node reports False.
        bErr = False

        If Not el Is Nothing Then

            rbNode = RevitRobotExchange.ExchangeBridge.NodeServer.Get(CType(clb.RobotUserNumber, Integer))  ' node number
            If Not rbNode Is Nothing Then
                Call RevitRobotBridge.ParameterSync.ApplyNodeLabel(rbNode, el)
                ' True means the node carries a support label after ParameterSync has run.
                ' GroupLabels reads this flag as "label already exists".
                If rbNode.HasLabel(RobotOM.IRobotLabelType.I_LT_SUPPORT) <> 0 Then bErr = True
            End If

        End If

    End Sub


    Sub GroupLabels(ByVal nodeServer As RobotOM.RobotNodeServer, ByVal labelServer As RobotOM.RobotLabelServer)

        Dim i As Integer = 0
        Dim k As Integer = 0
        Dim sLab As String


        ' Sized with upper bound NodeConditionCount, one entry more than the loop uses.
        Dim done(NodeConditionCount) As Boolean

        ' First pass: each condition with a non-zero Revit element id tries to take its label from
        ' the element. A condition is marked done only when its node then has a support label.
        For i = 0 To NodeConditionCount - 1
            If Not done(i) Then
                Dim condition As REX.DRevit2Robot.clBoundaryCondition = NodeConditions(i)
                If condition.RevitElemId.IntegerValue <> 0 Then
                    Dim labelName As String = condition.GetLabelName()
                    Dim exist As Boolean = False
                    Call ApplyStoredNodeLabel(condition, exist)
                    If exist Then done(i) = True
                End If
            End If
        Next i

        ' Second pass: each condition not yet done becomes the head of a group.
        For i = 0 To NodeConditionCount - 1

            If Not done(i) Then
                ' Marked done even when no label follows, which happens for a zero element id or a
                ' blank label name.
                done(i) = True

                Dim bnext As REX.DRevit2Robot.clBoundaryCondition = NodeConditions(i)
                If bnext.RevitElemId.IntegerValue <> 0 Then

                    Dim sLabel2 As String = bnext.GetLabelName()

                    If Trim(sLabel2) <> "" Then

                        ' Create Robot Label

                        Call RevitRobotExchange.ExchangeBridge.CreateSupportLabel(sLabel2, bnext, RobotOM.IRobotLabelType.I_LT_SUPPORT)

                        ' Builds a space-separated node list. If nodes 3 and 9 match the head at
                        ' node 3, the list becomes "3 9" and node 9 is not revisited.
                        sLab = Format(bnext.RobotUserNumber, "")    ' Starts list

                        ' Only later entries are compared, because earlier ones have already
                        ' headed or joined a group. These later entries are not checked for a zero
                        ' element id.
                        For k = i + 1 To NodeConditionCount - 1
                            Dim other As REX.DRevit2Robot.clBoundaryCondition = NodeConditions(k)
                            If other.SameAs(bnext) Then
                                done(k) = True
                                sLab = sLab & " " & Format(other.RobotUserNumber, "") ' ends list
                            End If
                        Next k
                        ' Assigns the label named sLabel2 to every node in the list in a single
                        ' call.
                        Call RevitRobotExchange.ExchangeBridge.SetNodeLabel(sLabel2, sLab)
                    End If
                End If
            End If ' done
        Next i

    End Sub

    '#########################################################################################################################
    Function FindNearestCondition(ByRef loc As Object, ByVal Limit As Double) As REX.DRevit2Robot.clBoundaryCondition
        Dim VecLn As Double
        Dim vUtil As REX.DRevit2Robot.clRBCT_Geom
        ' Returns the first node condition, in array order, whose distance is within Limit, not
        ' the closest one. Returns Nothing when none qualifies.
        Dim rbObj As REX.DRevit2Robot.clBoundaryCondition = Nothing
        vUtil = New REX.DRevit2Robot.clRBCT_Geom
        Dim i As Integer
        ' Holds indices 0 to 3, of which only 0 to 2 are filled with the stored X, Y and Z.
        Dim pA(3) As Double
        For i = 0 To NodeConditionCount - 1  ' Cached objects are already sorted
            Dim rbo As REX.DRevit2Robot.clBoundaryCondition = NodeConditions(i)
            ' Entries with element id 0 are skipped here, in FindByRobotNumber and in GroupLabels.
            If rbo.RevitElemId.IntegerValue <> 0 Then
                pA(0) = rbo.X
                pA(1) = rbo.Y
                pA(2) = rbo.Z
                VecLn = vUtil.PointsDistance(loc, pA)
                If VecLn <= Limit Then
                    rbObj = rbo
                    Exit For
                End If
            End If
        Next i
        vUtil = Nothing
        Return rbObj
    End Function
    '##########################################################################################################################

    Function FindByRobotNumber(ByVal usrNum As Long) As REX.DRevit2Robot.clBoundaryCondition
        Dim rbObj As REX.DRevit2Robot.clBoundaryCondition = Nothing
        Dim i As Integer
        For i = 0 To NodeConditionCount - 1
            Dim rbo As REX.DRevit2Robot.clBoundaryCondition = NodeConditions(i)
            If rbo.RevitElemId.IntegerValue <> 0 Then
                ' The loop has no Exit, so when numbers repeat the last matching entry is
                ' returned.
                If rbo.RobotUserNumber = usrNum Then rbObj = rbo
            End If
        Next i
        Return rbObj
    End Function
    '##########################################################################################################################
    Function FindAtPoint(ByVal xx As Double, ByVal yy As Double, ByVal zz As Double) As REX.DRevit2Robot.clBoundaryCondition
        Dim rbObj As REX.DRevit2Robot.clBoundaryCondition
        Dim pA(3) As Double
        pA(0) = xx
        pA(1) = yy
        pA(2) = zz
        ' Passes 0.1 as the Limit, so the first cached node within 0.1 of the point is returned.
        rbObj = FindNearestCondition(pA, 0.1)
        Return rbObj
    End Function
    '##########################################################################################################################
    Function IsFullyFixed(ByVal rbno As RobotOM.RobotNodeSupportData) As Boolean
        ' Returns True only when all six components are non-zero. Otherwise the function ends
        ' without a Return and yields the Boolean default, False.
        If rbno.UX <> 0& And rbno.UY <> 0& And rbno.UZ <> 0& And rbno.RX <> 0& And rbno.RY <> 0& And rbno.RZ <> 0& Then
            Return True
        End If
    End Function
    '###########################################################
    Function HasFixedRotations(ByVal rbno As RobotOM.RobotNodeSupportData) As Boolean
        ' True when the three translations are non-zero and the three rotations are zero.
        If rbno.UX <> 0& And rbno.UY <> 0 And rbno.UZ <> 0 And rbno.RX = 0 And rbno.RY = 0 And rbno.RZ = 0 Then
            Return True
        End If
    End Function
    '###########################################################
    Function HasOnlyVerticalFree(ByVal rbno As RobotOM.RobotNodeSupportData) As Boolean
        ' True when UZ is the only non-zero component.
        If rbno.UX = 0 And rbno.UY = 0 And rbno.UZ <> 0& And rbno.RX = 0 And rbno.RY = 0 And rbno.RZ = 0 Then
            Return True
        End If
    End Function
    '##########################################################################################################################'
    Sub SyncSupportLabel(ByVal clb As REX.DRevit2Robot.clBoundaryCondition, ByVal rbl As RobotOM.IRobotLabel, ByRef changed As Boolean)


        ' Labels of other types leave changed untouched.
        If rbl.Type = RobotOM.IRobotLabelType.I_LT_SUPPORT Then

            Dim rbc As RobotOM.RobotNodeSupportData = rbl.Data
            If Not rbc Is Nothing Then

                ' Each Robot value goes through ToZeroFlag, which turns non-zero into 0 and zero
                ' into 1, before it is compared with the condition's stored state. Or does not
                ' short-circuit, so all six checks always run.
                Dim ndif As Boolean = clb.Need2SynchronizeOneParameter(ToZeroFlag(rbc.UX), clb.UXState, CType(-1140502, Autodesk.Revit.DB.BuiltInParameter))
                ndif = ndif Or clb.Need2SynchronizeOneParameter(ToZeroFlag(rbc.UY), clb.UYState, CType(-1140503, Autodesk.Revit.DB.BuiltInParameter))
                ndif = ndif Or clb.Need2SynchronizeOneParameter(ToZeroFlag(rbc.UZ), clb.UZState, CType(-1140504, Autodesk.Revit.DB.BuiltInParameter))
                ndif = ndif Or clb.Need2SynchronizeOneParameter(ToZeroFlag(rbc.RX), clb.RXState, CType(-1140505, Autodesk.Revit.DB.BuiltInParameter))
                ndif = ndif Or clb.Need2SynchronizeOneParameter(ToZeroFlag(rbc.RY), clb.RYState, CType(-1140506, Autodesk.Revit.DB.BuiltInParameter))
                ndif = ndif Or clb.Need2SynchronizeOneParameter(ToZeroFlag(rbc.RZ), clb.RZState, CType(-1140507, Autodesk.Revit.DB.BuiltInParameter))
                If ndif Then
                    ' changed is only ever set to True, so the caller must start it at False.
                    changed = True
                    ' The three tests are mutually exclusive. For example, UX..RZ = 1,1,1,0,0,0
                    ' fails IsFullyFixed, passes HasFixedRotations and writes 1.
                    If IsFullyFixed(rbc) Then
                        clb.SetStateParameter(CType(-1140633, Autodesk.Revit.DB.BuiltInParameter), 0)
                    ElseIf HasFixedRotations(rbc) Then
                        clb.SetStateParameter(CType(-1140633, Autodesk.Revit.DB.BuiltInParameter), 1)
                    ElseIf HasOnlyVerticalFree(rbc) Then
                        clb.SetStateParameter(CType(-1140633, Autodesk.Revit.DB.BuiltInParameter), 2)
                    Else
                        ' Only this fallback branch copies the six component states one by one.
                        ' The 0, 1 and 2 branches write just the single state parameter.
                        clb.SetStateParameter(CType(-1140633, Autodesk.Revit.DB.BuiltInParameter), 3)
                        clb.SynchronizeOneParameter(ToZeroFlag(rbc.UX), clb.UXState, CType(-1140502, Autodesk.Revit.DB.BuiltInParameter))
                        clb.SynchronizeOneParameter(ToZeroFlag(rbc.UY), clb.UYState, CType(-1140503, Autodesk.Revit.DB.BuiltInParameter))
                        clb.SynchronizeOneParameter(ToZeroFlag(rbc.UZ), clb.UZState, CType(-1140504, Autodesk.Revit.DB.BuiltInParameter))
                        clb.SynchronizeOneParameter(ToZeroFlag(rbc.RX), clb.RXState, CType(-1140505, Autodesk.Revit.DB.BuiltInParameter))
                        clb.SynchronizeOneParameter(ToZeroFlag(rbc.RY), clb.RYState, CType(-1140506, Autodesk.Revit.DB.BuiltInParameter))
                        clb.SynchronizeOneParameter(ToZeroFlag(rbc.RZ), clb.RZState, CType(-1140507, Autodesk.Revit.DB.BuiltInParameter))
                    End If
                End If
            End If
        End If
    End Sub
    '###########################################################################################################################
    Function GetPositiveFlag(ByVal vl As Integer) As Integer
        ' Returns 0 for positive input and 1 for zero or negative input: 7 gives 0, -5 gives 1.
        GetPositiveFlag = 1
        If vl > 0 Then GetPositiveFlag = 0
        Return GetPositiveFlag
    End Function
    '###########################################################################################################################
    Function ToZeroFlag(ByVal vl As Integer) As Integer
        ' Inverts zero-ness: 0 gives 1, and any non-zero value such as 1 or -1 gives 0.
        ToZeroFlag = 1
        If vl <> 0 Then ToZeroFlag = 0
        Return ToZeroFlag
    End Function

    ''' <summary>
    ''' Creates one-slot arrays with count 0, which matches the invariant that AppendCondition
    ''' relies on (upper bound equals count).
    ''' </summary>
    Sub InitializeArrays()

        ' initialization
        NodeConditions = New REX.DRevit2Robot.clBoundaryCondition(0) {}
        NodeConditionCount = 0
        LabelConditions = New REX.DRevit2Robot.clBoundaryCondition(0) {}
        LabelConditionCount = 0
        SupportConditions = New REX.DRevit2Robot.clBoundaryCondition(0) {}
        SupportConditionCount = 0

    End Sub

End Module
End Namespace
