' Decides the final status and message of a Revit–Robot exchange, and creates or links Revit
' elements for Robot bars. CreateRevitBar turns a bar's two end nodes and its section label into a
' placed family instance and records the bar-to-element mapping. When an instance cannot be
' placed, it sets HasMissingBars, which ResolveExportStatus later reports as a section warning.
' CollectBarElements gathers the Revit elements already mapped to a bar's simple bars. Bars it
' cannot match go into PendingTypes/PendingCount, which ExportUnmatchedBars retries once and then
' clears. Option Compare Text makes the string tests here, such as the empty-string checks,
' case-insensitive.
Option Compare Text

Imports Autodesk.Revit
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.DB.Structure
Imports System.Collections.Generic
Imports REX.API
Imports RobotOM

Imports REX.DRevit2Robot
Imports Autodesk.Revit.UI
Imports REX.Common
Imports System.Math

Imports App.BarAlignment
Imports App.IdMapping
Imports Localization
Imports ProgressState
Imports ProjectStorage
Imports ReinforcementAreas
Imports RevitFamilyTools
Imports RevitRobotBridge
Imports RevitRobotLogging
Imports RevitRobotSteelDesign
Imports RevitSections
Imports RobotSectionMapping
Imports RobotVersionChecks

Namespace RevitRobotExchange
Partial Module ExchangeBridge

    ''' <summary>
    ''' Sets LastMessage and/or ExecutionResult from the module flags. The branches are tested in
    ''' order, and only the first match applies. Branches that only set LastMessage leave
    ''' ExecutionResult at whatever value it already had.
    ''' </summary>
    Sub ResolveExportStatus(ByVal exportedCount As Double, Optional ByVal suppressWarning As Boolean = False)


        If IsCalculating Then
            LastMessage = LocalizedStrings.ErrorProt()
        ElseIf IsRevitSelectionMode Then
            If IsNoActiveModel And (RobotApp Is Nothing) Then
                LastMessage = LocalizedStrings.ErrorNoRobot()
            ElseIf Not IsCancelRequested Then
                If exportedCount = 0 Then
                    ' When nothing was exported from an unfiltered or whole-project send, the run
                    ' still succeeds, and the message box appears only in interactive sessions.
                    ' With a filtered selection, an error message is set instead, and
                    ' ExecutionResult is left unchanged.
                    If Filter.NoFilter Or SendOptions.Selection = clSendOptions.SelectionEnum.EntireProject Then
                        If Journal.UserInteraction() Then
                            MsgBox(LocalizedStrings.ErrorNoElements(), MsgBoxStyle.Information, LocalizedStrings.Title())
                        End If
                        ExecutionResult = Result.Succeeded
                    Else
                        LastMessage = LocalizedStrings.ErrorNoSelElements()
                    End If
                Else
                    ExecutionResult = Result.Succeeded
                End If
            Else
                ExecutionResult = Result.Cancelled
            End If
        ElseIf IsExtendedAnalysis Then
            LastMessage = LocalizedStrings.ErrorExportFirst()
        ElseIf RobotApp Is Nothing Then
            LastMessage = LocalizedStrings.ErrorOpenStructure()
        ElseIf SectionLoader.RevitApplication.SharedParametersFilename = "" Then
            LastMessage = LocalizedStrings.WarnNoParFile()
            ExecutionResult = Result.Cancelled
        ElseIf Not IsCancelRequested Then
            If Not IsModelOpen And IsProjectLoaded Then
                LastMessage = LocalizedStrings.ErrorRMProjectCreatedFromSelection()
                ExecutionResult = Result.Failed
            Else
                ExecutionResult = Result.Succeeded
                ' Only one warning is kept: missing bar sections outrank a missing parameter,
                ' which outranks a zero parameter.
                If HasMissingBars Then
                    LastMessage = LocalizedStrings.WarnSection()
                ElseIf IsRecalcPending Then
                    LastMessage = LocalizedStrings.ErrorParamNotFound()
                ElseIf IsReleaseSet Then
                    LastMessage = LocalizedStrings.ErrorParamZero()
                ElseIf exportedCount = 0 And RevitFamilyUtils.GetSelectionSet().Size = 0 And Not suppressWarning Then
                    LastMessage = LocalizedStrings.WarnNoUpdate()
                End If
            End If
        Else
            ExecutionResult = Result.Cancelled
        End If

    End Sub

    ''' <summary>
    ''' Compares the Z of this segment's start point with the Z of the next segment's start point.
    ''' The result is True when they differ by less than the tolerance. Segments are 1-based. With 4
    ''' segments and counter 4, the next index wraps to 1, so the closing edge is tested.
    ''' </summary>
    Function IsSegmentAtConstantZ(ByVal contour As RobotGeoContour, ByVal counter As Integer, ByVal _ZOrdinateTolerance As Double) As Boolean

        Dim RSA_Segment As RobotGeoSegmentLine
        IsSegmentAtConstantZ = False
        '----------------------------
        Dim nPoints As Integer
        nPoints = contour.Segments.Count
        '----------------------------
        Dim cyclicCounter As Integer
        cyclicCounter = counter + 1
        If cyclicCounter > nPoints Then cyclicCounter = 1
        '----------------------------
        RSA_Segment = contour.Segments.Get(counter)
        Dim Zo1 As Double
        Zo1 = RSA_Segment.P1.Z

        RSA_Segment = contour.Segments.Get(cyclicCounter)
        Dim Zo2 As Double
        Zo2 = RSA_Segment.P1.Z

        '----------------------------
        If Abs(Zo1 - Zo2) < _ZOrdinateTolerance Then IsSegmentAtConstantZ = True

    End Function
    ''' <summary>
    ''' Uses only X and Y: the plan distance between this segment's start and the next segment's
    ''' start, compared with the tolerance. For points (0,0,0) and (0.0005,0,3) with a tolerance of
    ''' 0.001, it returns True even though they are 3 apart in Z.
    ''' </summary>
    Function IsSegmentCoincident2D(ByVal contour As RobotGeoContour, ByVal counter As Integer, ByVal _ZOrdinateTolerance As Double) As Boolean

        Dim RSA_Segment As RobotGeoSegmentLine
        IsSegmentCoincident2D = False
        '----------------------------
        Dim nPoints As Integer
        nPoints = contour.Segments.Count
        '----------------------------
        Dim cyclicCounter As Integer
        cyclicCounter = counter + 1
        If cyclicCounter > nPoints Then cyclicCounter = 1
        '----------------------------
        Dim RSAWGeom As New clRBCT_Geom

        RSA_Segment = contour.Segments.Get(counter)
        Dim p1(3) As Double
        RSAWGeom.InitPoint(p1, RSA_Segment.P1.X, RSA_Segment.P1.Y, RSA_Segment.P1.Z)
        RSA_Segment = contour.Segments.Get(cyclicCounter)
        Dim p2(3) As Double
        RSAWGeom.InitPoint(p2, RSA_Segment.P1.X, RSA_Segment.P1.Y, RSA_Segment.P1.Z)
        '----------------------------
        If Sqrt((p1(0) - p2(0)) * (p1(0) - p2(0)) + (p1(1) - p2(1)) * (p1(1) - p2(1))) < _ZOrdinateTolerance Then IsSegmentCoincident2D = True

    End Function

    ''' <summary>
    ''' Returns the distance between this segment's start point and the next segment's start point,
    ''' wrapping to segment 1 after the last. It builds the difference vector and passes it to
    ''' VectorLength.
    ''' </summary>
    Function GetSegmentLength(ByVal contour As RobotGeoContour, ByVal counter As Integer) As Double

        Dim RSA_Segment As RobotGeoSegmentLine

        '----------------------------
        Dim nPoints As Integer
        nPoints = contour.Segments.Count
        '----------------------------
        Dim cyclicCounter As Integer
        cyclicCounter = counter + 1
        If cyclicCounter > nPoints Then cyclicCounter = 1
        '----------------------------
        Dim RSAWGeom As New clRBCT_Geom

        RSA_Segment = contour.Segments.Get(counter)
        Dim p1(3) As Double
        RSAWGeom.InitPoint(p1, RSA_Segment.P1.X, RSA_Segment.P1.Y, RSA_Segment.P1.Z)
        RSA_Segment = contour.Segments.Get(cyclicCounter)
        Dim p2(3) As Double
        RSAWGeom.InitPoint(p2, RSA_Segment.P1.X, RSA_Segment.P1.Y, RSA_Segment.P1.Z)
        '----------------------------
        Dim p12(3) As Double
        RSAWGeom.InitVect(p12, p2(0) - p1(0), p2(1) - p1(1), p2(2) - p1(2))
        GetSegmentLength = RSAWGeom.VectorLength(p12)

    End Function

    ''' <summary>
    ''' Str$ puts a leading space before non-negative numbers, so Str$(5) is " 5". Keys must be
    ''' stored in that same form to be found.
    ''' </summary>
    Private Function IsKeyMissing(ByVal _StructuralGroups As Scripting.Dictionary, ByRef KeyValue As Integer) As Boolean
        With _StructuralGroups
            IsKeyMissing = Not .Exists(Str$(KeyValue))
        End With
    End Function

    ''' <summary>
    ''' A bar counts as vertical when its member-type label parses to Column. If no label gives a
    ''' structural type, it counts as vertical when its geometry is nearly vertical. A label that
    ''' parses to any other structural type skips the geometric test.
    ''' </summary>
    Public Function IsVerticalBar(ByVal rsaBar As RobotBar) As Boolean
        IsVerticalBar = False
        Dim revitType As StructuralType = StructuralType.NonStructural
        Dim instanceUsage As StructuralInstanceUsage
        Dim id As Integer = -1

        If rsaBar.HasLabel(IRobotLabelType.I_LT_MEMBER_TYPE) Then
            RevitRobotDesignHelpers.ParseFamilyName(rsaBar.GetLabelName(IRobotLabelType.I_LT_MEMBER_TYPE), revitType, instanceUsage, id)
        End If
        ' The bar counts as a column when length minus vertical extent is under 1% of the length,
        ' so dz > 0.99·L, or within about 8 degrees of vertical. For L = 10 and dz = 9.995, 0.005
        ' < 0.1 passes. If either end node no longer exists, the bar stays non-structural and the
        ' result is False.
        If revitType = StructuralType.NonStructural Then
            Dim numberST As Integer = rsaBar.Start.Node
            Dim numberEN As Integer = rsaBar.End.Node
            If NodeServer.Exist(numberST) And NodeServer.Exist(numberEN) Then
                Dim node1 As RobotNode = NodeServer.Get(numberST)
                Dim point1(2) As Double
                clTransform.Instance.PointRSA2RST(node1.X, node1.Y, node1.Z, point1(0), point1(1), point1(2))
                Dim node2 As RobotNode = NodeServer.Get(numberEN)
                Dim point2(2) As Double
                clTransform.Instance.PointRSA2RST(node2.X, node2.Y, node2.Z, point2(0), point2(1), point2(2))
                Dim clWGeom As New clRBCT_Geom
                Dim p12(3) As Double
                clWGeom.InitVect(p12, point2(0) - point1(0), point2(1) - point1(1), point2(2) - point1(2))
                Dim BarLen As Double = clWGeom.VectorLength(p12)
                If BarLen - Abs(point2(2) - point1(2)) < 0.01 * BarLen Then revitType = StructuralType.Column
            End If
        End If
        If revitType = StructuralType.Column Then IsVerticalBar = True
    End Function

    ''' <summary>
    ''' Places a single Robot bar as a Revit element. The result is True only when CreateRevitBar
    ''' raised the placed-instance count. Passing totalBars = 0 skips progress reporting, so any
    ''' pending messages may be shown at the end of CreateRevitBar.
    ''' </summary>
    Public Function ExportBarByNumber(ByVal RsaBarID As Integer, Optional ByVal revitFamily As FamilySymbol = Nothing) As Boolean
        ExportBarByNumber = False
        Dim revitDocument As Creation.Document = SectionLoader.ActiveDocument.Create
        Dim rsaBar As RobotBar = Nothing
        If Not BarServer Is Nothing Then rsaBar = BarServer.Get(RsaBarID)
        If Not rsaBar Is Nothing Then
            '----------------------------
            Dim kFailedToCreateElement As Integer = 0
            Dim kInstancePlacedCount = 0
            CreateRevitBar(revitDocument, False, rsaBar, kFailedToCreateElement, kInstancePlacedCount, 0, 0, Nothing, revitFamily)
            If Not kInstancePlacedCount = 0 Then ExportBarByNumber = True
        End If
    End Function

    ''' <summary>
    ''' Converts both end nodes to Revit coordinates and places an instance, sized by the bar's
    ''' section label, between them. Success raises both ByRef counters. Failure leaves them
    ''' unchanged and records the bar through SectionsAddName.
    ''' </summary>
    Public Sub CreateRevitBar(ByVal revitDocument As Creation.Document, ByVal skipIdParameters As Boolean, ByVal RsaBar As RobotBar, ByRef kFailedToCreateElement As Integer, ByRef kInstancePlacedCount As Integer, ByVal nBarsCreated As Integer, ByVal totalBars As Integer, _
                          Optional ByVal _BarsAndIDs As Dictionary(Of Integer, Element) = Nothing, Optional ByVal aFamilySymbol As FamilySymbol = Nothing)

        '----------------------------
        Dim mFailed As Boolean = False
        Dim wstNet As New clStringUtl
        Dim wRSA_Geom As New clRBCT_Geom

        Dim BeamPoint1(2) As Double
        Dim BeamPoint2(2) As Double

        ' Starts at 0 and is passed to CreateBarInstance. The same variable is recorded for bars
        ' whose instance could not be created.
        Dim SpliceLevel As Long = 0
        '----------------------------
        Dim st As Integer
        Dim en As Integer
        st = RsaBar.Start.Node
        en = RsaBar.End.Node
        '   Check if a node is deleted or no longer exists
        If NodeServer.Exist(st) And NodeServer.Exist(en) Then

            Dim start As RobotNode = NodeServer.Get(st)
            clTransform.Instance.PointRSA2RST(start.X, start.Y, start.Z, BeamPoint1(0), BeamPoint1(1), BeamPoint1(2))
            Dim [end] As RobotNode = NodeServer.Get(en)
            clTransform.Instance.PointRSA2RST([end].X, [end].Y, [end].Z, BeamPoint2(0), BeamPoint2(1), BeamPoint2(2))
            ' End points closer than Tolerance produce only a warning, and no element is
            ' attempted.
            If wRSA_Geom.PointsDistance(BeamPoint1, BeamPoint2) < Tolerance Then
                ErrorLog.WriteWarning(LocalizedStrings.RMBarNumber() + _
                                        " " + Trim(Str(RsaBar.Number)) + ": " + LocalizedStrings.Degenerated() + ". " + LocalizedStrings.WarnRSElemCantCreate(), -1)

            Else

                Dim SectionAlias As String = ""
                If RsaBar.HasLabel(IRobotLabelType.I_LT_BAR_SECTION) Then SectionAlias = SectionMapper.StripLabelPrefix(RsaBar.GetLabelName(IRobotLabelType.I_LT_BAR_SECTION))
                ' Progress is reported only when a total is known. The flag set here stops
                ' ShowPendingMessages from running at the end of this call.
                If totalBars > 0 Then
                    ProgressContext.ReportProgress(LocalizedStrings.ProgCreateElem() + ": " + Format(kInstancePlacedCount + 1, "") + " (" + LocalizedStrings.BarNumber() + " " + Trim(Format(RsaBar.Number, "")) + "). " + LocalizedStrings.Item() + " " + Trim(Format(nBarsCreated, "")) + "/" + Trim(Format(totalBars, "")) + " - " + SectionAlias, 0, False)
                    mFailed = True
                End If
                Dim instance As FamilyInstance = Nothing
                ' A bar without a section label leaves the alias empty, so no instance is
                ' attempted and an "no section" warning is logged.
                If Trim(SectionAlias) <> "" Then
                    instance = SectionLoader.CreateBarInstance(revitDocument, RsaBar, RsaBar.Number, BeamPoint1, BeamPoint2, wstNet.NoSpaces(SectionAlias), SpliceLevel, aFamilySymbol)
                    If Not instance Is Nothing Then
                        RevitFamilyUtils.AddToSelection(instance)
                        If Not skipIdParameters Then RevitParameters.SetIDParameters(instance, RsaBar.Number, RsaBar.UniqueId)
                        ' Links the Robot bar's UniqueId to the new Revit element id, so later
                        ' lookups can find it.
                        BarElementMap.TryAddPair(RsaBar.UniqueId, instance.Id.IntegerValue)
                        ErrorLog.SetContext(LocalizedStrings.ProgCreateElem() + ": " + Format(kInstancePlacedCount + 1, "") + " (" + LocalizedStrings.BarNumber() + " " + Trim(Format(RsaBar.Number, "")) + "). " + LocalizedStrings.Item() + " " + Trim(Format(nBarsCreated, "")) + "/" + Trim(Format(totalBars, "")) + " - " + SectionAlias, instance.Id.IntegerValue)
                    End If
                    Dim revitAlias As String = SectionAlias
                    Dim sectionLabel As RobotLabel = Nothing
                    ' With no explicit family symbol, the Revit alias may be replaced from the
                    ' section data. On versions above 19, FindRevitAlias is tried first. If
                    ' nothing was found, the loop leaves the last stored alias. With zero aliases,
                    ' the label name is kept.
                    If aFamilySymbol Is Nothing Then
                        sectionLabel = RsaBar.GetLabel(IRobotLabelType.I_LT_BAR_SECTION)
                        If Not sectionLabel Is Nothing AndAlso RobotVersionCache.IsVersion18Point1OrLater() Then
                            Dim sectionData As RobotBarSectionData = sectionLabel.Data
                            If Not sectionData Is Nothing Then
                                Dim foundAlias As String = ""
                                If RobotVersionCache.IsVersionAbove19() Then
                                    If SectionsCommon.FindRevitAlias(sectionData, foundAlias) Then revitAlias = foundAlias
                                End If
                                If foundAlias = "" Then
                                    For aliasIndex As Integer = 1 To sectionData.AliasCount
                                        revitAlias = sectionData.GetAlias(aliasIndex)
                                    Next
                                End If
                            End If
                        End If
                    End If
                    If Not instance Is Nothing Then
                        If sectionLabel Is Nothing Then sectionLabel = RsaBar.GetLabel(IRobotLabelType.I_LT_BAR_SECTION)
                        Dim rotationAngle As Double = 0
                        Dim isTapered As Boolean = False
                        If Not sectionLabel Is Nothing Then
                            Dim labelData As RobotBarSectionData = sectionLabel.Data
                            If Not labelData Is Nothing Then
                                isTapered = SectionMapper.IsTaperedConcrete(labelData)
                            End If
                        End If
                        ' A tapered concrete section is rotated by 180 before the rotation is
                        ' aligned with the Robot bar.
                        If isTapered Then rotationAngle = 180
                        RotationUtils.AlignBarRotation(RsaBar, instance, rotationAngle, True)
                        If UpdateOptions.TheoreticalReinforcement Then
                            ' The bar is either handed to the caller's dictionary or has its
                            ' reinforcement results saved immediately. Dictionary.Add throws if
                            ' the same bar number is added twice.
                            If Not _BarsAndIDs Is Nothing Then
                                _BarsAndIDs.Add(RsaBar.Number, instance)
                            ElseIf ReinforcementAreaExport.SaveBarResults(instance, RsaBar.Number) Then
                                RevitFamilyUtils.AddToSelection(instance)
                            End If
                        End If
                        ParameterSync.WriteBarLabelToElement(RsaBar, instance)
                        ' Both counters are incremented here, and only when an instance was
                        ' placed.
                        kFailedToCreateElement = kFailedToCreateElement + 1
                        kInstancePlacedCount = kInstancePlacedCount + 1
                        If aFamilySymbol Is Nothing Then
                            SectionsCommon.SectionsAddName(RsaBar.Number, instance.Id, SectionAlias, revitAlias, "", True, True)
                        End If
                    Else
                        ' This flag makes ResolveExportStatus report a section warning. The
                        ' failure is recorded with the family's category name when a family symbol
                        ' was supplied.
                        HasMissingBars = True
                        If Not aFamilySymbol Is Nothing Then
                            SectionsCommon.SectionsAddName(RsaBar.Number, SectionAlias, revitAlias, "", aFamilySymbol.Category.Name, SpliceLevel, False, True)
                        Else
                            SectionsCommon.SectionsAddName(RsaBar.Number, SectionAlias, revitAlias, "", "", SpliceLevel, False, True)
                        End If
                    End If
                Else
                    ErrorLog.WriteWarning(LocalizedStrings.RMBarNumber() + " " + Trim(Str(RsaBar.Number)) + ". " + LocalizedStrings.ErrNoSection(), -1)
                End If
            End If
        End If
        '   Display pending messages, if any
        '----------------------------
        If Not mFailed And ProgressContext.SafeSteps() > 0 Then ProgressContext.ShowPendingMessages()

    End Sub


    ''' <summary>
    ''' Finds the Revit elements already mapped to each simple bar of RSA_Bar and registers them as
    ''' one bar item. If none are found, the bar number is queued in PendingTypes for
    ''' ExportUnmatchedBars.
    ''' </summary>
    Public Sub CollectBarElements(ByVal revitDocument As Creation.Document, ByVal RSA_Bar As RobotBar, ByRef ncsDone As Integer, ByRef SOFarCreated As Integer, _
                            ByVal barsAfterJR As Integer, ByVal totalBars As Integer)

        Dim knowMCS_Failure As Boolean = False

        If totalBars > 0 Then ProgressContext.ReportProgress(LocalizedStrings.ProgRMSuperBar() + _
                                                     ": " + Format(SOFarCreated + 1, "") + _
                                                     " (" + LocalizedStrings.BarNumber() + " " + Trim(Format(RSA_Bar.Number, "")) + "). " + _
                                                     LocalizedStrings.Item() + " " + Trim(Format(barsAfterJR, "")) + "/" + Trim(Format(totalBars, "")), -1, True)

        ' If this returns Nothing, or the bar server returns no collection, the bar is queued as
        ' unmatched.
        Dim existingSimilarBars As RobotSelection = RSA_Bar.GetSimpleBars

        If Not existingSimilarBars Is Nothing Then
            Dim BarsGroup As IRobotCollection = BarServer.GetMany(existingSimilarBars)

            If Not BarsGroup Is Nothing Then
                Dim helpCollection As New Collection

                '   Elements of the simple bars fetched from the Revit document

                Dim j As Integer
                For j = 1 To BarsGroup.Count

                    Dim BarUniqueId As ElementId
                    Dim genericObjectToElement As Element
                    Dim genericObject As Object = BarsGroup.Get(j)
                    Dim typedObjectToCadBar As RobotBar = genericObject

                    If Not typedObjectToCadBar Is Nothing Then 'It's a bar
                        BarUniqueId = RevitParameters.GetRevitIdFromRobotId(typedObjectToCadBar.UniqueId)

                        ' An id value of 0 means the Robot bar has no Revit counterpart, so it is
                        ' skipped.
                        If BarUniqueId.IntegerValue <> 0 Then
                            genericObjectToElement = SectionLoader.ActiveDocument.Element(BarUniqueId)
                            If Not genericObjectToElement Is Nothing Then
                                helpCollection.Add(genericObjectToElement.Id, Nothing, Nothing, Nothing)
                            End If
                        End If
                    End If

                Next j
                ' The ByRef counters are raised only when at least one element was collected.
                If helpCollection.Count > 0 Then
                    SectionLoader.AddBarItem(helpCollection, RSA_Bar)
                    ncsDone = ncsDone + 1
                    SOFarCreated = SOFarCreated + 1
                    knowMCS_Failure = True
                End If
            End If
        End If

        If Not knowMCS_Failure Then
            PendingCount = PendingCount + 1
            ' The upper bound is reset to the new count, which leaves one spare slot. Going from
            ' count 0 to 1 gives indices 0..1, and the number is stored at index 0.
            ReDim Preserve PendingTypes(PendingCount)
            PendingTypes(PendingCount - 1) = RSA_Bar.Number
        End If

    End Sub
    ''' <summary>
    ''' Retries each queued bar with fresh local counters and without progress reporting, since
    ''' totalBars is 0.
    ''' </summary>
    Public Sub ExportUnmatchedBars()

        Dim revitDocument As Creation.Document = SectionLoader.ActiveDocument.Create
        ' The For limit is evaluated once. Bars that fail again are appended past that limit and
        ' are not revisited in this pass.
        For k As Integer = 0 To PendingCount - 1
            Dim soFarCreated As Integer = 0
            Dim barsDone As Integer = 0
            Dim rsaBar As RobotBar = BarServer.Get(PendingTypes(k))
            If Not rsaBar Is Nothing Then
                CollectBarElements(revitDocument, rsaBar, barsDone, soFarCreated, 0, 0)
            End If
        Next

        ' Clears the queue after the retry, including any bars that failed again during this pass.
        ReDim PendingTypes(0)
        PendingCount = 0


    End Sub



End Module
End Namespace
