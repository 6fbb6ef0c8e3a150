' Converts a Revit element's boundary curves into Robot contour objects, registers the main one,
' and keeps a running extent of everything exported so a mesh step can be derived. ExportCurves
' walks the curve array twice: the first walk picks the closed contour with the longest
' bounding-box diagonal, and the second builds segment lists and creates one Robot object per
' closed contour. FinalizeRobotObject then names, labels and types the main object, and widens the
' shared extent held in MinSpan/CurrentPointX, MaxSpan/CurrentPointY and OffsetX/CurrentPointZ.
' GetMeshStepSize reads that extent, so it returns 0 until at least one object has been finalized.
' Option Compare Text makes the empty-string tests on marks and name templates case-insensitive.
Option Compare Text

Imports Autodesk.Revit.DB

Namespace RevitRobotExchange
Partial Module ExchangeBridge

    ''' <summary>
    ''' Each closed run of curves becomes its own Robot object. Contours are told apart by an end
    ''' point meeting the contour's start point. When secondaryOnly is True, no main contour is
    ''' chosen: every contour is numbered from BarCount and FinalizeRobotObject is skipped.
    ''' Otherwise uniqueId receives the main object's UniqueId.
    ''' </summary>
    Public Sub ExportCurves(revitElement As Element, curves As CurveArray, ByRef uniqueId As Integer, Optional secondaryOnly As Boolean = False)
        Dim arcSegment As RobotOM.RobotGeoSegmentArc
        Dim contour As RobotOM.RobotGeoContour
        Dim contourClosed As Boolean
        Dim largestContourIndex As Integer
        Dim geom As REX.DRevit2Robot.clRBCT_Geom
        Dim i, curveIndex As Integer
        Dim isArc, isMain, firstContour As Boolean
        Dim curveIterator As IEnumerator = curves.ForwardIterator()
        contour = New RobotOM.RobotGeoContour
        Dim lineSegment As RobotOM.RobotGeoSegmentLine
        Dim contourIndex As Integer
        Dim segmentCount As Integer = 0
        geom = New REX.DRevit2Robot.clRBCT_Geom
        Dim robotObject As RobotOM.RobotObjObject
        Dim mainObjectNumber As Integer
        Dim points As List(Of XYZ)
        Dim swapped As Boolean = False
        largestContourIndex = 0
        Dim segment As RobotOM.RobotGeoSegment
        ' Growable segment buffer: index UBound-1 is always the next free slot and UBound a spare,
        ' so UBound-2 is the most recently appended segment.
        Dim segments() As RobotOM.RobotGeoSegment = Nothing
        Dim startNewContour As Boolean = True
        contourClosed = False
        firstContour = True
        contourIndex = 0
        Dim startX, startY, startZ As Double
        Dim endX, endY, endZ As Double
        Dim prevEndX, prevEndY, prevEndZ As Double
        Dim contourStartX, contourStartY, contourStartZ As Double
        Dim arcPoint1X, arcPoint1Y, arcPoint1Z As Double
        Dim arcPoint2X, arcPoint2Y, arcPoint2Z As Double
        Dim midX, midY, midZ As Double
        Dim minX, minY, minZ, maxX, maxY, maxZ As Double
        Dim bestMinX, bestMinY, bestMinZ, bestMaxX, bestMaxY, bestMaxZ As Double
        Dim isClosed As Boolean
        Dim objectNumber As Integer

        ' The first pass only measures. It repeats the second pass's contour-splitting logic so
        ' that largestContourIndex numbers contours the same way the second pass will.
        If Not secondaryOnly Then
            curveIterator.Reset()
            curveIndex = 0
            While curveIterator.MoveNext()
                If curveIterator.Current Is Nothing Then
                    Exit While
                End If
                curveIndex += 1
                If contourClosed Then
                    startNewContour = True
                    contourClosed = False
                End If
                prevEndX = endX
                prevEndY = endY
                prevEndZ = endZ
                TransformCurve(CType(curveIterator.Current, Curve), isArc, startX, startY, startZ, endX, endY, endZ, arcPoint1X, arcPoint1Y, arcPoint1Z, arcPoint2X, arcPoint2Y, arcPoint2Z)
                swapped = False
                ' A new contour reseeds its bounding box from Revit2Any's MinX..MaxZ, so the first
                ' contour always counts as main and later ones compete through IsDiagonalLonger.
                If startNewContour Then
                    contourStartX = startX
                    contourStartY = startY
                    contourStartZ = startZ
                    segmentCount = 0
                    minX = REX.DRevit2Robot.Revit2Any.MinX
                    maxX = REX.DRevit2Robot.Revit2Any.MaxX
                    minY = REX.DRevit2Robot.Revit2Any.MinY
                    maxY = REX.DRevit2Robot.Revit2Any.MaxY
                    minZ = REX.DRevit2Robot.Revit2Any.MinZ
                    maxZ = REX.DRevit2Robot.Revit2Any.MaxZ
                    segmentCount = 1
                    startNewContour = False
                ElseIf Math.Abs(endX - prevEndX) < Tolerance AndAlso Math.Abs(endY - prevEndY) < Tolerance AndAlso Math.Abs(endZ - prevEndZ) < Tolerance Then
                    geom.Swap(startX, endX)
                    geom.Swap(startY, endY)
                    geom.Swap(startZ, endZ)
                    swapped = True
                End If
                isClosed = False
                ' Closure needs all three coordinates within 0.0001 of the contour start.
                ' Otherwise the IsApproximatelyEqual test is tried, but only on the last curve in
                ' the array.
                If AreClose(endX, contourStartX, 0.0001) And AreClose(endY, contourStartY, 0.0001) And AreClose(endZ, contourStartZ, 0.0001) Then
                    isClosed = True
                ElseIf curveIndex = curves.Size AndAlso (IsApproximatelyEqual(endX, contourStartX) And IsApproximatelyEqual(endY, contourStartY) And IsApproximatelyEqual(endZ, contourStartZ)) Then
                    isClosed = True
                End If
                If isClosed Then
                    contourIndex += 1
                    contourClosed = True
                    ' A later contour replaces the best one only when its box diagonal is longer
                    ' than the stored best box, so on a tie the earlier contour stays main.
                    isMain = firstContour OrElse REX.DRevit2Robot.Revit2Any.IsDiagonalLonger(minX, minY, minZ, maxX, maxY, maxZ, bestMinX, bestMinY, bestMinZ, bestMaxX, bestMaxY, bestMaxZ)
                    If isMain Then
                        bestMinX = minX
                        bestMinY = minY
                        bestMinZ = minZ
                        bestMaxX = maxX
                        bestMaxY = maxY
                        bestMaxZ = maxZ
                        largestContourIndex = contourIndex
                    End If
                    firstContour = False
                Else
                    REX.DRevit2Robot.Revit2Any.UpdateMinMax(endX, minX, maxX)
                    REX.DRevit2Robot.Revit2Any.UpdateMinMax(endY, minY, maxY)
                    REX.DRevit2Robot.Revit2Any.UpdateMinMax(endZ, minZ, maxZ)
                    segmentCount += 1
                End If
            End While
        End If

        ' The second pass builds geometry. Contour state is reset so contourIndex again counts
        ' from 1 and can be compared with largestContourIndex.
        startNewContour = True
        contourClosed = False
        firstContour = True
        contourIndex = 0
        curveIterator.Reset()
        curveIndex = 0
        While curveIterator.MoveNext()
            If curveIterator.Current Is Nothing Then
                Exit While
            End If
            curveIndex += 1
            If contourClosed Then
                startNewContour = True
                contourClosed = False
            End If
            points = Nothing
            ' Curves other than arcs and lines are tessellated into polylines before
            ' transformation, so they can be exported as chains of straight segments.
            If Not TypeOf curveIterator.Current Is Arc And Not TypeOf curveIterator.Current Is Line Then
                points = RevitFamilyTools.RevitFamilyUtils.ToPointList(curveIterator.Current.Tessellate())
            End If
            prevEndX = endX
            prevEndY = endY
            prevEndZ = endZ
            TransformCurve(CType(curveIterator.Current, Curve), isArc, startX, startY, startZ, endX, endY, endZ, arcPoint1X, arcPoint1Y, arcPoint1Z, arcPoint2X, arcPoint2Y, arcPoint2Z)
            swapped = False
            If startNewContour Then
                contourStartX = startX
                contourStartY = startY
                contourStartZ = startZ
                contour.Clear()
                segmentCount = 0
                lineSegment = New RobotOM.RobotGeoSegmentLine
                segment = lineSegment
                ' Each segment gets only its start point (P1) here; the following segment's start
                ' closes it off, so a contour is a chain of start points.
                ReDim segments(1)
                segments(UBound(segments) - 1) = segment
                ReDim Preserve segments(UBound(segments) + 1)
                segment.P1.Set(startX, startY, startZ)
                segmentCount = 1
                startNewContour = False
            ElseIf Math.Abs(endX - prevEndX) < Tolerance AndAlso Math.Abs(endY - prevEndY) < Tolerance AndAlso Math.Abs(endZ - prevEndZ) < Tolerance Then
                geom.Swap(startX, endX)
                geom.Swap(startY, endY)
                geom.Swap(startZ, endZ)
                swapped = True
            End If
            ' The interior tessellation points become extra line segments. The list is reversed
            ' when the curve was swapped so the points follow the chain direction.
            If points IsNot Nothing AndAlso points.Count > 2 Then
                If swapped Then
                    points.Reverse()
                End If
                REX.DRevit2Robot.clTransform.Instance.PointRST2RSA(points(1), endX, endY, endZ)
                i = 1
                ' Trace with 5 points (0..4): segments start at points 1, 2 and 3, and the loop
                ' exits with endX..endZ holding point 4, the curve end, for the closure test
                ' below.
                While i < points.Count - 1
                    lineSegment = New RobotOM.RobotGeoSegmentLine
                    segment = lineSegment
                    segments(UBound(segments) - 1) = segment
                    ReDim Preserve segments(UBound(segments) + 1)
                    segment.P1.Set(endX, endY, endZ)
                    REX.DRevit2Robot.Revit2Any.UpdateMinMax(endX, minX, maxX)
                    REX.DRevit2Robot.Revit2Any.UpdateMinMax(endY, minY, maxY)
                    REX.DRevit2Robot.Revit2Any.UpdateMinMax(endZ, minZ, maxZ)
                    segmentCount += 1
                    i += 1
                    REX.DRevit2Robot.clTransform.Instance.PointRST2RSA(points(i), endX, endY, endZ)
                End While
            End If
            ' An arc replaces the segment appended last, whose start point is the arc start, with
            ' an arc segment. P2 is a midpoint computed from the two arc points and the swap flag.
            If isArc Then
                REX.DRevit2Robot.Revit2Any.ComputeArcMidpoint(startX, startY, startZ, endX, endY, endZ, arcPoint1X, arcPoint1Y, arcPoint1Z, arcPoint2X, arcPoint2Y, arcPoint2Z, midX, midY, midZ, swapped)
                arcSegment = New RobotOM.RobotGeoSegmentArc
                segment = segments(UBound(segments) - 2)
                arcSegment.P2.Set(midX, midY, midZ)
                arcSegment.P1.Set(startX, startY, startZ)
                AdjustArcSegment(arcSegment, True)
                segments(UBound(segments) - 2) = Nothing
                segments(UBound(segments) - 2) = arcSegment
            End If
            isClosed = False
            If AreClose(endX, contourStartX, 0.0001) And AreClose(endY, contourStartY, 0.0001) And AreClose(endZ, contourStartZ, 0.0001) Then
                isClosed = True
            ElseIf curveIndex = curves.Size AndAlso (IsApproximatelyEqual(endX, contourStartX) And IsApproximatelyEqual(endY, contourStartY) And IsApproximatelyEqual(endZ, contourStartZ)) Then
                isClosed = True
            End If
            If isClosed Then
                contourClosed = True
                contourIndex += 1
                isMain = False
                ' Only the contour whose index matched the first pass's largest one is main. Its
                ' number comes from ResolveElementNumber; every other contour takes the next
                ' BarCount number and is recorded in RobotUids.
                If Not secondaryOnly AndAlso contourIndex = largestContourIndex Then
                    isMain = True
                End If
                objectNumber = BarCount + 1
                If isMain Then
                    objectNumber = ResolveElementNumber(revitElement)
                Else
                    BarCount += 1
                End If
                robotObject = ObjectServer.Create(objectNumber)
                If isMain Then
                    mainObjectNumber = robotObject.Number
                Else
                    RobotUids.Add(robotObject.UniqueId)
                End If
                ' Only the first segmentCount buffer entries belong to this contour, because the
                ' buffer is restarted each time a new contour begins.
                For i = 0 To segmentCount - 1
                    segment = segments(i)
                    contour.Add(segment)
                Next
                contour.Initialize()
                robotObject.Main.Geometry = contour
                ' Meshing is off while the geometry is assigned and initialized.
                ' FinalizeRobotObject later sets Meshed to -1 for the main object.
                robotObject.Main.Attribs.Meshed = 0
                robotObject.Initialize()
                firstContour = False
            Else
                ' An open contour gains a segment starting at this curve's end, which becomes the
                ' start of the next curve's edge, and the bounding box grows to include that
                ' point.
                lineSegment = New RobotOM.RobotGeoSegmentLine
                segment = lineSegment
                segments(UBound(segments) - 1) = segment
                ReDim Preserve segments(UBound(segments) + 1)
                segment.P1.Set(endX, endY, endZ)
                REX.DRevit2Robot.Revit2Any.UpdateMinMax(endX, minX, maxX)
                REX.DRevit2Robot.Revit2Any.UpdateMinMax(endY, minY, maxY)
                REX.DRevit2Robot.Revit2Any.UpdateMinMax(endZ, minZ, maxZ)
                segmentCount += 1
            End If
        End While
        contour = Nothing
        ' mainObjectNumber stays 0 when no contour was closed as main, and FinalizeRobotObject
        ' ignores 0.
        If Not secondaryOnly Then
            FinalizeRobotObject(mainObjectNumber, revitElement, uniqueId, minX, minY, minZ, maxX, maxY, maxZ)
        End If
    End Sub

    ''' <summary>
    ''' Applies naming, labels, object type and mesh settings to an already-created Robot object,
    ''' then folds its box into the shared export extent. A zero number or a missing object leaves
    ''' everything, including uniqueId, untouched.
    ''' </summary>
    Public Sub FinalizeRobotObject(objectNumber As Integer, revitElement As Element, ByRef uniqueId As Integer, minX As Double, minY As Double, minZ As Double, maxX As Double, maxY As Double, maxZ As Double)
        If objectNumber <> 0 Then
            Dim robotObject As RobotOM.RobotObjObject = ObjectServer.Get(objectNumber)
            If robotObject IsNot Nothing Then
                Dim objectUid As Integer = robotObject.UniqueId
                ' Names from Mark are applied only above Robot version 21.8. A non-blank mark
                ' becomes the name template, while a blank one only fills an empty template with
                ' "%s_%n".
                If RobotVersionChecks.RobotVersionCache.GetVersionNumber() > 21.8 Then
                    Logger.Trace("Mark")
                    Dim markParameter As Parameter = RevitParameters.GetParameterByEnum(revitElement, BuiltInParameter.ALL_MODEL_MARK)
                    If markParameter Is Nothing Then
                        markParameter = RevitParameters.GetParameterByDefinitionName(revitElement, "Mark")
                    End If
                    If markParameter IsNot Nothing Then
                        Dim mark As String = Trim(markParameter.AsString())
                        If mark <> "" Then
                            robotObject.NameTemplate = mark
                        ElseIf robotObject.NameTemplate = "" Then
                            robotObject.NameTemplate = "%s_%n"
                        End If
                    End If
                End If
                uniqueId = objectUid
                ' Meshed is set to -1 before the thickness label and the part-level label are
                ' attached and before Update commits the changes.
                robotObject.Main.Attribs.Meshed = -1
                CreateThicknessLabel(ThicknessLabelName, PanelThickness, GroupName, revitElement.Category)
                If TypeOf revitElement Is Wall Then
                    If RevitFamilyTools.RevitFamilyUtils.IsCurtainWall(CType(revitElement, Wall)) AndAlso RobotVersionChecks.RobotVersionCache.GetVersionNumber() >= 22.8 Then
                        Dim labelName As String = "RevitCurtainWall"
                        If Trim(revitElement.Name) <> "" Then
                            labelName = labelName & " " & revitElement.Name
                        End If
                        BarSyncHost.CurtainWallRegistry.AssignLabel(robotObject, labelName)
                    End If
                    If RobotVersionChecks.RobotVersionCache.GetVersionNumber() > 22.5 Then
                        SetOtherObjectType(robotObject)
                    End If
                ElseIf TypeOf revitElement Is Floor AndAlso RobotVersionChecks.RobotVersionCache.GetVersionNumber() > 22.5 Then
                    SetFloorObjectType(robotObject)
                End If
                ' The panel thickness label goes on part 1 only when the object reports at least
                ' one part.
                If robotObject.PartsCount <> 0 Then
                    robotObject.GetPart(1).Attribs.SetLabel(RobotOM.IRobotLabelType.I_LT_PANEL_THICKNESS, ThicknessLabelName)
                End If
                robotObject.Update()
                ' The object is fetched again after Update before mesh parameters from the element
                ' are applied.
                If RevitRobotBridge.ParameterSync.HasMeshGenerationValue(revitElement) Then
                    robotObject = ObjectServer.Get(objectNumber)
                    RevitRobotBridge.ParameterSync.ApplyMeshParamsFromElement(robotObject, revitElement)
                End If
                RevitRobotBridge.ParameterSync.ApplyObjectLabel(robotObject, revitElement)
                ' The first finalized object seeds the shared extent directly. Later ones extend
                ' it with both corners of their own box, one axis per pair of shared fields.
                If Not BarChangeSeen Then
                    BarChangeSeen = True
                    MinSpan = minX
                    CurrentPointX = maxX
                    MaxSpan = minY
                    CurrentPointY = maxY
                    OffsetX = minZ
                    CurrentPointZ = maxZ
                Else
                    REX.DRevit2Robot.Revit2Any.UpdateMinMax(minX, MinSpan, CurrentPointX)
                    REX.DRevit2Robot.Revit2Any.UpdateMinMax(minY, MaxSpan, CurrentPointY)
                    REX.DRevit2Robot.Revit2Any.UpdateMinMax(minZ, OffsetX, CurrentPointZ)
                    REX.DRevit2Robot.Revit2Any.UpdateMinMax(maxX, MinSpan, CurrentPointX)
                    REX.DRevit2Robot.Revit2Any.UpdateMinMax(maxY, MaxSpan, CurrentPointY)
                    REX.DRevit2Robot.Revit2Any.UpdateMinMax(maxZ, OffsetX, CurrentPointZ)
                End If
                ' Revit ID parameters are written back only when no filter is active or the whole
                ' project is being sent.
                If Filter.NoFilter Or SendOptions.Selection = REX.DRevit2Robot.clSendOptions.SelectionEnum.EntireProject Then
                    RevitParameters.SetIDParameters(revitElement, objectNumber, objectUid)
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' Returns 0 before any object has been finalized.
    ''' </summary>
    Public Function GetMeshStepSize() As Double
        Dim stepSize As Double = 0
        If BarChangeSeen Then
            Dim diagonal As Double
            Dim dx As Double = CurrentPointX - MinSpan
            Dim dy As Double = CurrentPointY - MaxSpan
            Dim dz As Double = CurrentPointZ - OffsetX
            diagonal = Math.Sqrt(dx * dx + dy * dy + dz * dz)
            ' The diagonal of the shared extent divided by 40 is snapped to a rounded step.
            ' Example: an extent of 20 x 10 x 0 gives a diagonal of about 22.36, a ratio of 0.559,
            ' and falls under 0.85, giving 0.5. Values below 0.05 or at least 85 are kept
            ' unrounded.
            Dim meshSize As Double = diagonal / 40
            If meshSize < 0.05 Then
            ElseIf meshSize < 0.15 Then
                meshSize = 0.1
            ElseIf meshSize < 0.4 Then
                meshSize = 0.2
            ElseIf meshSize < 0.85 Then
                meshSize = 0.5
            ElseIf meshSize < 1.5 Then
                meshSize = 1
            ElseIf meshSize < 4 Then
                meshSize = 2
            ElseIf meshSize < 8.5 Then
                meshSize = 5
            ElseIf meshSize < 15 Then
                meshSize = 10
            ElseIf meshSize < 40 Then
                meshSize = 20
            ElseIf meshSize < 85 Then
                meshSize = 50
            End If
            stepSize = meshSize
        End If
        Return stepSize
    End Function

    ''' <summary>
    ''' A non-blank SUPPORT string parameter overrides the family symbol name.
    ''' </summary>
    Public Function GetSupportName(instance As FamilyInstance) As String
        Dim supportName As String = instance.Symbol.Name
        Dim parameterValue As String = RevitRobotBridge.ParameterSync.GetStringParameter(instance, "SUPPORT")
        If Trim(parameterValue) <> "" Then
            supportName = parameterValue
        End If
        Return supportName
    End Function

End Module
End Namespace
