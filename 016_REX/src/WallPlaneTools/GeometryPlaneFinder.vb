' Walks a Revit geometry tree to answer one of several queries: the transform of the first
' geometry instance met, how far solid edges extend along a given segment, or which face edge loop
' lies in the vertical plane of a wall's location line. Each public search sets `searchMode` and
' clears `found`, calls `ProcessGeometry`, then resets the mode to `ModeNone`. Handlers for
' curves, instances, solids, faces and edges read that mode to decide what to do. Instances push
' their transform while their symbol geometry is visited and pop it afterwards. Results come back
' through module-level fields, so one search must finish before another starts.
Namespace WallPlaneTools

    Module GeometryPlaneFinder
        Public UnitScale As Double
#Region "Search state"
        ''' <summary>
        ''' Holds the transforms of the instances currently being visited. Nothing means the
        ''' traversal is at top level, which `ProcessGeometry` uses both to reset the curve and
        ''' origin flags and to skip solids.
        ''' </summary>
        Dim transformStack As Autodesk.Revit.Collections.Array 'transformations of the nested geometry instances
        ''' <summary>
        ''' Set only in `ModeTransform`, by the first instance whose `Transform` is not Nothing.
        ''' </summary>
        Dim foundTransform As Autodesk.Revit.DB.Transform 'transformation of the geometry instance found
        ''' <summary>
        ''' Points to the caller's list passed to `CollectWallFaceHits`, so the edge-loop scan fills
        ''' and clears that list directly.
        ''' </summary>
        Dim cutPoints As List(Of Autodesk.Revit.DB.XYZ) 'points of the section found in a face
        Dim geometryOptions As Autodesk.Revit.DB.Options 'options for geometry
        ''' <summary>
        ''' Filled by `ProcessCurve` with the last curve visited and by `ComputeHitRange` with its
        ''' input segment; `ShiftSegmentToOrigin` moves them in place.
        ''' </summary>
        Dim startX As Double, startY As Double, startZ As Double, endX As Double, endY As Double, endZ As Double 'vertices of the segment
        Dim originX As Double, originY As Double, originZ As Double 'origin of the instance transformation
        ''' <summary>
        ''' True only when the shift chosen in `ShiftSegmentToOrigin` is the one towards the end
        ''' vertex.
        ''' </summary>
        Dim nearEndPoint As Boolean 'shift is taken from the end point of the segment
        ''' <summary>
        ''' Each public search clears this flag first; handlers set it, and `ProcessGeometry` uses
        ''' it to stop early in `ModeCurve` and `ModeTransform`.
        ''' </summary>
        Dim found As Boolean 'flag of success for searching
        Dim curveFound As Boolean 'flag that a Curve is available
        Dim originFound As Boolean 'flag that the origin of a transformation is known
        ''' <summary>
        ''' Read in `ModeCurve` after the top-level scan; the segment is shifted only when this is
        ''' True and an instance origin was seen.
        ''' </summary>
        Dim shiftEnabled As Boolean = True 'enable shift of the segment to the origin
#End Region
#Region "Search modes"
        ''' <summary>
        ''' `ProcessGeometry`, `ProcessInstance`, `ProcessSolid` and `ProcessFace` branch on these
        ''' values; a mode with no matching branch only records curve vertices and instance origins.
        ''' </summary>
        Const ModeNone As Integer = 0, ModeCurve As Integer = 1, ModeScan As Integer = 2
        Const ModeTransform As Integer = 3, ModeRange As Integer = 4, ModeWallFace As Integer = 5
        Dim searchMode As Integer = ModeNone
        ''' <summary>
        ''' Lengths and plane distances within this value count as equal: segment length checks, and
        ''' the planarity test in `ProcessEdgeLoop`.
        ''' </summary>
        Const Tolerance As Double = 0.001 'significant length
#End Region
#Region "Work arrays"
        Dim buffer01() As Double, buffer02() As Double, buffer03() As Double, buffer04() As Double
        Dim buffer05() As Double, buffer06() As Double, buffer07() As Double, buffer08() As Double, buffer09() As Double
        Dim buffer10() As Double, buffer11() As Double, buffer12() As Double, buffer13() As Double, buffer14() As Double, buffer15() As Double
        Dim indexBuffer01() As Integer
        Dim indexBuffer02() As Integer
#End Region
#Region "Cut plane"
        ''' <summary>
        ''' Plane whose distances are measured by `ProcessEdge` and `ProcessEdgeLoop`. It is set by
        ''' `ComputeHitRange` as normal to the segment, or by `CollectWallFaceHits` as the wall's
        ''' vertical plane.
        ''' </summary>
        Dim cutPlane(3) As Double
        ''' <summary>
        ''' Together with `maxDistance`, seeded from the segment ends and only ever widened by
        ''' `ProcessEdge`.
        ''' </summary>
        Dim minDistance As Double 'smallest distance from the cut plane
        Dim maxDistance As Double 'largest distance from the cut plane
        ''' <summary>
        ''' Shared helper reused by the range and wall-face searches; other methods create their own
        ''' local instance.
        ''' </summary>
        Dim geom As New REX.DRevit2Robot.clRBCT_Geom()
        ''' <summary>
        ''' 1 ft = 12 in = 0.3048 m, so 0.3048 / 12 gives the 0.0254 m per inch below.
        ''' </summary>
        Const FeetToMeters As Double = 0.3048
        Const InchesPerFoot As Double = 12.0
        Const InchToMeters As Double = 0.025400000000000002
#End Region

#Region "Public searches"
        ''' <summary>
        ''' Runs a traversal in which solids are not examined. Afterwards the segment fields hold
        ''' the last curve visited, and the origin fields hold the last instance origin visited.
        ''' </summary>
        Public Sub ScanGeometry(ByVal geometry As Autodesk.Revit.DB.GeometryElement)
            found = False
            searchMode = ModeScan
            ProcessGeometry(geometry)
            searchMode = ModeNone
        End Sub

        ''' <summary>
        ''' Traversal stops at the first instance with a non-null transform, without entering its
        ''' symbol geometry. Returns Nothing when no instance sets `found`.
        ''' </summary>
        Public Function FindInstanceTransform(ByVal geometry As Autodesk.Revit.DB.GeometryElement) As Autodesk.Revit.DB.Transform 'transformation of the first geometry instance
            found = False
            searchMode = ModeTransform
            ProcessGeometry(geometry)
            searchMode = ModeNone
            Dim instanceTransform As Autodesk.Revit.DB.Transform = Nothing
            If found Then
                instanceTransform = foundTransform
            End If
            FindInstanceTransform = instanceTransform
        End Function

        ''' <summary>
        ''' Widens the segment to cover the solid edges found inside instances. Both ByRef points
        ''' are left unchanged when the segment is shorter than `Tolerance` or no edge point lies
        ''' outside the segment's own range.
        ''' </summary>
        Public Sub ComputeHitRange(ByVal geometry As Autodesk.Revit.DB.GeometryElement, _
                ByRef startPoint As Autodesk.Revit.DB.XYZ, ByRef endPoint As Autodesk.Revit.DB.XYZ) 'extent of the geometry along the segment
            Dim startPnt As Double() = New Double(3) {} 'array for convert XYZ
            Dim endPnt As Double() = New Double(3) {} 'array for convert XYZ
            startX = startPoint.X : startY = startPoint.Y : startZ = startPoint.Z
            endX = endPoint.X : endY = endPoint.Y : endZ = endPoint.Z
            geom.InitPoint(startPnt, startX, startY, startZ)
            geom.InitPoint(endPnt, endX, endY, endZ)
            Dim segmentVector(3) As Double 'vector of the segment
            geom.InitVect(segmentVector, endPnt(0) - startPnt(0), endPnt(1) - startPnt(1), endPnt(2) - startPnt(2))
            ' A zero-length segment has no direction to build the plane from, so the inputs are
            ' returned as given.
            If geom.VectorLength(segmentVector) < Tolerance Then
                Exit Sub
            End If
            'cut plane normal to the segment
            cutPlane = geom.def_plan_by_vector(startPnt, segmentVector)
            ' Distances of the two ends seed the range, so edge points between them change nothing
            ' and leave `found` False.
            minDistance = geom.dist_to_plan(cutPlane, startPnt)
            maxDistance = geom.dist_to_plan(cutPlane, endPnt)
            found = False
            searchMode = ModeRange
            ProcessGeometry(geometry)
            searchMode = ModeNone
            ' Both new points lie on the segment's line, measured from the input start along the
            ' unit direction. For a segment (0,0,0)–(10,0,0) ending with `minDistance` 0 and
            ' `maxDistance` 12, the results are (0,0,0) and (12,0,0).
            If found Then
                Dim unitVector(3) As Double
                geom.InitVect(unitVector, segmentVector(0), segmentVector(1), segmentVector(2))
                geom.Unit_vector(unitVector)
                startPoint = New Autodesk.Revit.DB.XYZ(startPnt(0) + minDistance * unitVector(0), _
                    startPnt(1) + minDistance * unitVector(1), startPnt(2) + minDistance * unitVector(2))
                endPoint = New Autodesk.Revit.DB.XYZ(startPnt(0) + maxDistance * unitVector(0), _
                    startPnt(1) + maxDistance * unitVector(1), startPnt(2) + maxDistance * unitVector(2))
            End If
        End Sub

        ''' <summary>
        ''' Fills `points` with an edge loop found on the wall's faces. If the wall has no location
        ''' curve, the list is left as given. If no loop is found, it is emptied.
        ''' </summary>
        Public Sub CollectWallFaceHits(ByVal geometry As Autodesk.Revit.DB.GeometryElement, ByVal wall As Autodesk.Revit.DB.Wall, ByVal points As Generic.List(Of Autodesk.Revit.DB.XYZ))
            'section of the wall by the vertical plane through its location line
            Dim startPoint As Autodesk.Revit.DB.XYZ = New Autodesk.Revit.DB.XYZ(0.0, 0.0, 0.0), endPoint As Autodesk.Revit.DB.XYZ = New Autodesk.Revit.DB.XYZ(1.0, 0.0, 0.0)
            ' Aliasing the caller's list lets `ProcessEdgeLoop` write its result straight into it.
            cutPoints = points
            If TypeOf wall.Location Is Autodesk.Revit.DB.LocationCurve Then
                Dim LocCurve As Autodesk.Revit.DB.LocationCurve
                LocCurve = DirectCast(wall.Location, Autodesk.Revit.DB.LocationCurve)
                startPoint = LocCurve.Curve.EndPoint(0)
                endPoint = LocCurve.Curve.EndPoint(1)
                Dim pt1(3), pt2(3), upperPoint(3) As Double
                geom.InitPoint(pt1, startPoint.X, startPoint.Y, startPoint.Z)
                geom.InitPoint(pt2, endPoint.X, endPoint.Y, endPoint.Z)
                ' A third point one unit straight above the start makes the plane through the
                ' location line vertical. Here (0,0,0) and (5,0,0) plus (0,0,1) give the XZ plane.
                geom.InitPoint(upperPoint, pt1(0), pt1(1), pt1(2) + 1.0)
                cutPlane = geom.def_plan_3points(pt1, pt2, upperPoint)
                found = False
                searchMode = ModeWallFace
                ProcessGeometry(geometry)
                searchMode = ModeNone
                ' The scan may have left partial points in the list, so a failed search clears it.
                If Not found Then
                    cutPoints.Clear()
                End If
            End If
        End Sub

        ''' <summary>
        ''' For first (0,0,0), second (3,0,0) and input (5,0,0), distance 3 &lt; 5, so the second
        ''' vertex becomes (5,0,0). With equal distances nothing changes.
        ''' </summary>
        Public Sub PickNearerPoint(ByRef firstX As Double, ByRef firstY As Double, ByRef firstZ As Double, ByRef secondX As Double, ByRef secondY As Double, ByRef secondZ As Double, _
                    ByVal pointX As Double, ByVal pointY As Double, ByVal pointZ As Double)
            'replace the second vertex of the segment by the input point if the input point lies farther from the first vertex
            Dim calc As New REX.DRevit2Robot.clRBCT_Geom()
            Dim firstPnt(3) As Double 'vector for the first vertex
            Dim secondPnt(3) As Double 'vector for the second vertex
            Dim inputPnt(3) As Double 'vector for input point
            calc.InitPoint(firstPnt, firstX, firstY, firstZ)
            calc.InitPoint(secondPnt, secondX, secondY, secondZ)
            calc.InitPoint(inputPnt, pointX, pointY, pointZ)
            If calc.PointsDistance(firstPnt, secondPnt) < calc.PointsDistance(firstPnt, inputPnt) Then
                secondX = pointX : secondY = pointY : secondZ = pointZ
            End If
        End Sub
#End Region

#Region "Segment checks"
        ''' <summary>
        ''' Used at the end of a top-level `ModeCurve` traversal to accept the recorded curve. A
        ''' segment of length 0.001 or less leaves `found` False.
        ''' </summary>
        Private Sub CheckSegmentLength() 'the segment is found if it is longer than the significant length
            Dim calc As New REX.DRevit2Robot.clRBCT_Geom()
            Dim segmentVector(3) As Double 'vector of cut segment
            calc.InitVect(segmentVector, endX - startX, endY - startY, endZ - startZ)
            If calc.VectorLength(segmentVector) > Tolerance Then
                found = True
            End If
        End Sub

        ''' <summary>
        ''' Vectors run from each candidate point to the origin, so adding the chosen one moves that
        ''' point onto the origin and carries the whole segment with it.
        ''' </summary>
        Private Sub ShiftSegmentToOrigin()
            'move the segment to the origin of the instance if the shift is small compared to the segment
            Dim calc As New REX.DRevit2Robot.clRBCT_Geom()
            Dim toStart(3) As Double 'vector from the origin to the first point
            calc.InitVect(toStart, originX - startX, originY - startY, originZ - startZ)
            Dim toEnd(3) As Double 'vector from the origin to the second point
            calc.InitVect(toEnd, originX - endX, originY - endY, originZ - endZ)
            Dim toMiddle(3) As Double 'vector from the origin to the middle of the segment
            calc.InitVect(toMiddle, originX - (startX + endX) / 2.0, originY - (startY + endY) / 2.0, originZ - (startZ + endZ) / 2.0)
            nearEndPoint = False
            Dim shift(3) As Double
            ' On a tie the end-point shift wins. It is then replaced by the midpoint shift only if
            ' that one is strictly shorter.
            If calc.VectorLength(toStart) < calc.VectorLength(toEnd) Then
                shift = toStart
            Else
                shift = toEnd
                nearEndPoint = True
            End If
            If calc.VectorLength(toMiddle) < calc.VectorLength(shift) Then
                shift = toMiddle
                nearEndPoint = False
            End If
            Dim segmentVector(3) As Double 'vector of the segment
            calc.InitVect(segmentVector, endX - startX, endY - startY, endZ - startZ)
            ' Example: segment (0,0,0)–(10,0,0), origin (5,1,0). Start and end are both about 5.10
            ' away and the midpoint is 1 away, so the midpoint shift (0,1,0) is chosen. Since 1 <
            ' 0.2 × 10, the segment becomes (0,1,0)–(10,1,0).
            If calc.VectorLength(shift) < 0.2 * calc.VectorLength(segmentVector) Then
                startX += shift(0) : startY += shift(1) : startZ += shift(2) 'begin of cutting segment
                endX += shift(0) : endY += shift(1) : endZ += shift(2) 'end of cutting segment
            End If
        End Sub
#End Region

#Region "Transformations"
        ''' <summary>
        ''' The array is created lazily through `SectionLoader`'s application object, which must be
        ''' available before any instance is visited.
        ''' </summary>
        Private Sub PushTransform(instanceTransform As Autodesk.Revit.DB.Transform) 'add transformation to the list
            If transformStack Is Nothing Then
                transformStack = RevitSections.SectionLoader.RevitApplication.Create.NewArray()
            End If
            transformStack.Append(instanceTransform)
        End Sub

        ''' <summary>
        ''' Removes the last transform by copying all earlier entries into a new array.
        ''' </summary>
        Private Sub PopTransform() 'delete the last transformation from the list
            If transformStack Is Nothing Then Exit Sub
            ' Dropping the final entry sets the stack back to Nothing, restoring the top-level
            ' state that `ProcessGeometry` and the edge handlers test for.
            If transformStack.Size = 1 Then
                transformStack = Nothing
                Exit Sub
            End If
            Dim index As Integer
            Dim NewArray As Autodesk.Revit.Collections.Array = RevitSections.SectionLoader.RevitApplication.Create.NewArray()
            For index = 0 To transformStack.Size - 2
                NewArray.Append(transformStack.Item(index))
            Next
            transformStack = NewArray
        End Sub
#End Region

#Region "Geometry traversal"
        ''' <summary>
        ''' Recursive entry for both top-level geometry and instance symbol geometry. The per-object
        ''' handlers read `searchMode`; the post-loop block runs only for `ModeCurve`.
        ''' </summary>
        Private Sub ProcessGeometry(ByVal geometry As Autodesk.Revit.DB.GeometryElement) 'search the geometry due to the search mode
            If geometry Is Nothing Then Exit Sub
            ' Flags are reset only at top level, so values found in nested instances survive back
            ' to the outer call's final check.
            If transformStack Is Nothing Then
                curveFound = False 'no Curve items searched
                originFound = False 'no origin of transformation
            End If
            Dim index As Integer
            For index = 0 To geometry.Objects.Size - 1
                Dim geometryObject As Autodesk.Revit.DB.GeometryObject = geometry.Objects.Item(index)
                If TypeOf geometryObject Is Autodesk.Revit.DB.Curve Then
                    ProcessCurve(DirectCast(geometryObject, Autodesk.Revit.DB.Curve))
                Else
                    If TypeOf geometryObject Is Autodesk.Revit.DB.GeometryInstance Then 'transformation for instance
                        ProcessInstance(DirectCast(geometryObject, Autodesk.Revit.DB.GeometryInstance))
                    Else
                        If TypeOf geometryObject Is Autodesk.Revit.DB.Mesh Then
                            ProcessMesh(DirectCast(geometryObject, Autodesk.Revit.DB.Mesh))
                        Else
                            If TypeOf geometryObject Is Autodesk.Revit.DB.Solid Then
                                ' Solids are examined only inside at least one instance, because
                                ' the edge handlers map points through the stacked transform.
                                If transformStack IsNot Nothing Then
                                    If transformStack.Size > 0 Then
                                        ProcessSolid(DirectCast(geometryObject, Autodesk.Revit.DB.Solid))
                                    End If
                                End If
                            End If
                        End If
                    End If
                End If
                ' Only these two modes stop at the first success; range and wall-face searches
                ' keep visiting later objects.
                If searchMode = ModeCurve Or searchMode = ModeTransform Then
                    If found Then
                        Exit For
                    End If
                End If
            Next
            ' Runs only at top level, after all nested instances have been visited, so the last
            ' recorded curve and origin are the ones tested.
            If searchMode = ModeCurve Then
                If transformStack Is Nothing Then
                    If Not found Then
                        If curveFound Then
                            CheckSegmentLength()
                            If found And shiftEnabled Then
                                If originFound Then
                                    ShiftSegmentToOrigin()
                                End If
                            End If
                        End If
                    End If
                End If
            End If
        End Sub

        ''' <summary>
        ''' Later curves overwrite earlier ones, so only the last curve visited is kept.
        ''' </summary>
        Private Sub ProcessCurve(ByVal geometryCurve As Autodesk.Revit.DB.Curve) 'vertices of the curve
            startX = geometryCurve.EndPoint(0).X : startY = geometryCurve.EndPoint(0).Y : startZ = geometryCurve.EndPoint(0).Z 'vertex 1
            endX = geometryCurve.EndPoint(1).X : endY = geometryCurve.EndPoint(1).Y : endZ = geometryCurve.EndPoint(1).Z 'vertex 2
            curveFound = True
        End Sub

        ''' <summary>
        ''' Outside `ModeTransform`, and in that mode when the transform is Nothing or the search
        ''' has already succeeded, the instance is entered. Its transform stays stacked for the
        ''' whole visit of its symbol geometry.
        ''' </summary>
        Private Sub ProcessInstance(instance As Autodesk.Revit.DB.GeometryInstance) 'search in the geometry of an instance
            Dim instanceTransform As Autodesk.Revit.DB.Transform 'transformation buffer matrix 4x4
            If searchMode = ModeTransform Then
                If Not found Then
                    foundTransform = instance.Transform
                    If foundTransform IsNot Nothing Then
                        found = True
                        Exit Sub
                    End If
                End If
            End If
            PushTransform(instance.Transform) 'add transformation matrix
            Dim symbolGeometry As Autodesk.Revit.DB.GeometryElement 'buffer variable for geometry instance
            instanceTransform = instance.Transform
            ' Recorded for `ShiftSegmentToOrigin`; nested instances overwrite it, leaving the last
            ' origin visited.
            originX = instanceTransform.Origin.X : originY = instanceTransform.Origin.Y : originZ = instanceTransform.Origin.Z 'origin of the transformation
            originFound = True
            symbolGeometry = instance.SymbolGeometry
            If symbolGeometry IsNot Nothing Then
                ProcessGeometry(symbolGeometry)
            End If
            'cancel last transformation
            PopTransform()
        End Sub

        Private Sub ProcessMesh(geometryMesh As Autodesk.Revit.DB.Mesh)
        End Sub

        ''' <summary>
        ''' Faces are scanned only in `ModeWallFace` and edges only in `ModeRange`; other modes do
        ''' nothing here.
        ''' </summary>
        Private Sub ProcessSolid(geometrySolid As Autodesk.Revit.DB.Solid) 'search in the faces or edges of a solid
            Dim solidFace As Autodesk.Revit.DB.Face
            Dim solidEdge As Autodesk.Revit.DB.Edge
            Dim firstAttempt As Boolean = True
            Try
                firstAttempt = False
                If searchMode = ModeWallFace Then
                    For Each solidFace In geometrySolid.Faces
                        ProcessFace(solidFace)
                        If found Then
                            Exit For
                        End If
                    Next
                End If
                If searchMode = ModeRange Then
                    For Each solidEdge In geometrySolid.Edges
                        ProcessEdge(solidEdge)
                    Next
                End If
            Catch ex As Exception
                ' After an exception the same scan runs again from the start. An exception here
                ' propagates to the caller of the search.
                If searchMode = ModeWallFace Then
                    For Each solidFace In geometrySolid.Faces
                        ProcessFace(solidFace)
                        If found Then
                            Exit For
                        End If
                    Next
                End If
                If searchMode = ModeRange Then
                    For Each solidEdge In geometrySolid.Edges
                        ProcessEdge(solidEdge)
                    Next
                End If
            End Try
        End Sub

        ''' <summary>
        ''' In wall-face mode each loop is tested as a whole and the first success stops the face.
        ''' Otherwise every edge of every loop feeds the distance range.
        ''' </summary>
        Private Sub ProcessFace(solidFace As Autodesk.Revit.DB.Face) 'scan the edge loops of the face
            Dim edgeLoop As Autodesk.Revit.DB.EdgeArray
            Dim loopEdge As Autodesk.Revit.DB.Edge
            For Each edgeLoop In solidFace.EdgeLoops
                If searchMode = ModeWallFace Then
                    ProcessEdgeLoop(edgeLoop)
                    If found Then
                        Exit Sub
                    End If
                Else
                    For Each loopEdge In edgeLoop
                        ProcessEdge(loopEdge)
                    Next
                End If
            Next
        End Sub

        ''' <summary>
        ''' `found` becomes True only when a point lies outside the current range. That is how
        ''' `ComputeHitRange` tells whether its endpoints must move.
        ''' </summary>
        Private Sub ProcessEdge(solidEdge As Autodesk.Revit.DB.Edge) 'process one Edge: widen the range of distances from the cut plane
            Dim edgePoints As List(Of Autodesk.Revit.DB.XYZ) = RevitFamilyTools.RevitFamilyUtils.ToPointList(solidEdge.Tessellate)
            Dim pt1(3) As Double 'vertex for the distance calculation
            Dim currentPoint As Autodesk.Revit.DB.XYZ, edgePoint As Autodesk.Revit.DB.XYZ
            Dim topTransform As Autodesk.Revit.DB.Transform
            Dim distance As Double 'distance of the vertex from the cut plane
            For Each edgePoint In edgePoints
                currentPoint = edgePoint
                ' Only the transform at index 0 is applied, which is the one pushed by the
                ' outermost instance being visited.
                If Not transformStack Is Nothing Then 'apply transformation of the instance
                    topTransform = transformStack.Item(0)
                    currentPoint = topTransform.OfPoint(currentPoint)
                End If
                geom.InitPoint(pt1, currentPoint.X, currentPoint.Y, currentPoint.Z)
                distance = geom.dist_to_plan(cutPlane, pt1)
                If minDistance > distance Then
                    minDistance = distance
                    found = True
                End If
                If maxDistance < distance Then
                    maxDistance = distance
                    found = True
                End If
            Next
        End Sub

        ''' <summary>
        ''' A loop is accepted when every tessellated point has the same plane distance as its first
        ''' point, within `Tolerance`. The loop can sit in any plane parallel to the cut plane, not
        ''' only in the cut plane itself.
        ''' </summary>
        Private Sub ProcessEdgeLoop(edgeLoop As Autodesk.Revit.DB.EdgeArray) 'collect the points of an edge loop lying in the cut plane
            Dim f_length As Double
            Dim This_Edge As Autodesk.Revit.DB.Edge
            Dim isFirstPoint As Boolean = True
            ' Each loop starts from an empty list, so the list holds only the loop currently being
            ' tested.
            cutPoints.Clear() 'reset array
            f_length = 0.0
            Dim pointIndex As Integer
            Dim isLastPoint As Boolean
            Dim pointCount As Integer
            Dim currentPoint As Autodesk.Revit.DB.XYZ
            Dim edgePoints As List(Of Autodesk.Revit.DB.XYZ)
            Dim topTransform As Autodesk.Revit.DB.Transform
            Dim Cur_length As Double
            For Each This_Edge In edgeLoop
                edgePoints = RevitFamilyTools.RevitFamilyUtils.ToPointList(This_Edge.Tessellate)
                Dim edge_pnt As Double() = New Double(3) {}
                isLastPoint = False
                pointCount = edgePoints.Count
                pointIndex = 0
                For Each cur_xyz_pnt As Autodesk.Revit.DB.XYZ In edgePoints
                    pointIndex = pointIndex + 1
                    ' Flags the final tessellated point of each edge, which is the start of the
                    ' next edge in the loop.
                    If pointIndex >= pointCount Then
                        isLastPoint = True
                    End If
                    currentPoint = cur_xyz_pnt
                    If transformStack IsNot Nothing Then 'apply transformation of the instance
                        topTransform = transformStack.Item(0)
                        currentPoint = topTransform.OfPoint(currentPoint)
                    End If
                    geom.InitPoint(edge_pnt, currentPoint.X, currentPoint.Y, currentPoint.Z)
                    Cur_length = geom.dist_to_plan(cutPlane, edge_pnt)
                    ' The very first point of the loop is always kept and sets the reference
                    ' distance.
                    If isFirstPoint Then
                        f_length = Cur_length
                        isFirstPoint = False
                        cutPoints.Add(currentPoint)
                    Else
                        ' One point off the reference distance rejects the whole loop, and the
                        ' list is emptied.
                        If Math.Abs(Cur_length - f_length) > Tolerance Then
                            'the loop does not lie in the cut plane
                            cutPoints.Clear()
                            Exit Sub
                        End If
                        ' Skipping each edge's last point avoids duplicates. Edges A–B and B–C add
                        ' A and B only, since C is added as the first point of the next edge.
                        If Not isLastPoint Then
                            cutPoints.Add(currentPoint)
                        End If
                    End If
                Next 'cur_xyz_pnt
            Next 'This_Edge
            ' Any accepted loop has at least its first point, so `found` is set for every loop
            ' that passes.
            If cutPoints.Count <> 0 Then
                found = True
            End If
        End Sub
#End Region
    End Module

End Namespace
