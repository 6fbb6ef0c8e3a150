' Exports Revit footing outlines to Robot as support geometry. Each routine walks a CurveArray in
' order and turns every curve into begin and end coordinates with TransformCurve. It collects
' those points or segments into the shared PointsArray. When GetEdgePath returns edges for the
' host object, the support is applied through BoundaryConditionRegistry: to the whole host object
' when IsFixedSupport holds, or else to host edges whose two ends lie on the outline. Otherwise a
' new Robot object numbered by the next BarCount is created and labelled with FootingSupportLabel,
' while ProcessPanel routes panel curves to an arc-aware or a simple exporter.
Option Compare Text

Imports REX.DRevit2Robot.REX.Common
Imports REX.DRevit2Robot
Imports Autodesk.Revit.DB

Namespace RevitRobotExchange
Partial Friend Module ExchangeBridge

        ''' <summary>
        ''' Support label name put on footing objects or edges created here when no host label was
        ''' applied.
        ''' </summary>
        Public Const FootingSupportLabel As String = "Revit footing"
        ''' <summary>
        ''' Builds a straight-segment footing outline. Lvl_s keeps one flag per collected point,
        ''' saying whether the edge starting at that point comes from a Revit curve (True) or only
        ''' bridges a gap between two curves (False). These flags then decide which host edges or
        ''' new polyline edges get the support label.
        ''' </summary>
        Public Sub CreateFootingFromCurves(ByVal element As Element, ByVal curves As CurveArray, ByVal hostElement As Element, ByVal boundary As BoundaryConditions)

            Dim rbct_geom As New clRBCT_Geom

            Dim i As Short
            Dim Lvl_s() As Boolean
            Dim crv_iter As IEnumerator = curves.ForwardIterator
            crv_iter.Reset()
            Dim first_segment As Boolean = True

            ' numofpnt_ini is the running point count, read as UBound(PointsX) after each push;
            ' points sit from index 0 and are later copied as indices 0 to count-1.
            Dim numofpnt_ini As Short = 0
            ' Holds the count before a push, so that the code can tell whether the push added a
            ' point.
            Dim numofpnt_cur As Short
            Dim numofpoly As Integer = 0
            Dim crv_cnt As Integer = 0
            Dim PointsX() As Double
            Dim PointsY() As Double
            Dim PointsZ() As Double
            Dim pt1_x, pt1_y, pt1_z As Double
            Dim seg_begin_x, seg_begin_y, seg_begin_z As Double
            Dim seg_end_x, seg_end_y, seg_end_z As Double
            While crv_iter.MoveNext
                If crv_iter.Current Is Nothing Then Exit While
                crv_cnt += 1

                Dim curPoints As System.Collections.Generic.List(Of XYZ)
                curPoints = Nothing

                ' The previous curve's end is kept so that this curve's begin can be tested for
                ' continuity.
                If Not first_segment Then
                    pt1_x = seg_end_x
                    pt1_y = seg_end_y
                    pt1_z = seg_end_z
                End If

                numofpnt_cur = numofpnt_ini
                Dim crv As Curve = DirectCast(crv_iter.Current, Curve)


                '2018 02 14 arc { 

                Dim isArc As Boolean
                Dim arc_cntr_x As Double
                Dim arc_cntr_y As Double
                Dim arc_cntr_z As Double
                Dim arc_norm_x As Double
                Dim arc_norm_y As Double
                Dim arc_norm_z As Double

                ' TransformCurve returns the curve's begin and end coordinates through the ByRef
                ' variables; only these end points feed the outline here.
                TransformCurve(crv, isArc, seg_begin_x, seg_begin_y, seg_begin_z, seg_end_x, seg_end_y, seg_end_z, arc_cntr_x, arc_cntr_y, arc_cntr_z, arc_norm_x, arc_norm_y, arc_norm_z)

                '2018 02 14 arc }

                If first_segment Then
                    ' Only the first curve pushes its begin point; later curves reuse the previous
                    ' end point unless a gap is found.
                    rbct_geom.PushPoint(seg_begin_x, seg_begin_y, seg_begin_z, PointsX, PointsY, PointsZ, 0.001, True)

                    numofpnt_ini = UBound(PointsX)
                    first_segment = False
                Else
                    Dim seg_connected As Object = False

                    ' Continuity is tested per axis with a tolerance of 0.001, the same tolerance
                    ' passed to PushPoint.
                    If Math.Abs(seg_begin_x - pt1_x) < 0.001 AndAlso Math.Abs(seg_begin_y - pt1_y) < 0.001 _
                    AndAlso Math.Abs(seg_begin_z - pt1_z) < 0.001 Then
                        seg_connected = True
                    End If

                    If Not seg_connected Then
                        ' A gap means the edge from the previous end point to this begin point
                        ' belongs to no curve, so that point's flag is cleared. Example: curves
                        ' A-B, B-C, D-E give points A, B, C, D, E with flags True, True, False,
                        ' True, True, so only edge C-D is left without a label.
                        Lvl_s(numofpnt_ini - 1) = False
                        rbct_geom.PushPoint(seg_begin_x, seg_begin_y, seg_begin_z, PointsX, PointsY, PointsZ, 0.001, True)

                        numofpnt_ini = UBound(PointsX)

                    End If

                End If

                ' Lvl_s grows only when the push really raised the count, and the new point starts
                ' as True.
                If numofpnt_ini > numofpnt_cur Then
                    ReDim Preserve Lvl_s(0 To numofpnt_ini)
                    Lvl_s(numofpnt_ini - 1) = True

                End If

                If Not curPoints Is Nothing AndAlso curPoints.Count > 2 Then
                    ' spline
                    Dim pnt As XYZ
                    For i = 1 To curPoints.Count - 2
                        pnt = clTransform.Instance.PointRST2RSA(curPoints.Item(i))
                        rbct_geom.PushPoint(pnt.X, pnt.Y, pnt.Z, PointsX, PointsY, PointsZ, 0.001, True)
                        BarCount += 1
                        numofpoly = BarCount
                        PointsArray.SetSize(2)
                        numofpnt_ini = UBound(PointsX)
                        PointsArray.Set(1, PointsX(numofpnt_ini - 2), PointsY(numofpnt_ini - 2), PointsZ(numofpnt_ini - 2))
                        PointsArray.Set(2, PointsX(numofpnt_ini - 1), PointsY(numofpnt_ini - 1), PointsZ(numofpnt_ini - 1))
                        ObjectServer.CreatePolyline(BarCount, PointsArray)
                    Next
                End If

                numofpnt_cur = numofpnt_ini

                ' The end point is always pushed and flagged the same way, so a curve's end
                ' becomes the start of the next outline edge.
                rbct_geom.PushPoint(seg_end_x, seg_end_y, seg_end_z, PointsX, PointsY, PointsZ, 0.001, True)

                numofpnt_ini = UBound(PointsX)

                If numofpnt_ini > numofpnt_cur Then
                    ReDim Preserve Lvl_s(0 To numofpnt_ini)
                    Lvl_s(numofpnt_ini - 1) = True

                End If


            End While


            ' With no points collected, nothing is sent to Robot.
            If numofpnt_ini <= 0 Then
                Exit Sub
            End If

            ' PointsArray is 1-based, so local point i goes to slot i+1; FindMatchingPointIndex
            ' later returns these 1-based slots.
            PointsArray.SetSize(numofpnt_ini)
            For i = 0 To numofpnt_ini - 1
                PointsArray.Set(i + 1, PointsX(i), PointsY(i), PointsZ(i))
            Next

            ' The support kind decides both how the host is labelled and whether a contour or a
            ' polyline is created.
            Dim support_cond As Boolean = IsFixedSupport(boundary)

            Dim strupReva As RobotOM.RobotObjObject = Nothing
            Dim revaEls As RobotOM.IRobotCollection = Nothing

            Dim jestPanel As Boolean = False
            Dim jestZid As Boolean = False
            ' GetEdgePath fills the host's Robot object and its edge collection; a null collection
            ' means there is no usable host.
            GetEdgePath(hostElement, strupReva, revaEls)

            If Not revaEls Is Nothing Then
                If support_cond Then
                    ' A fixed support labels the whole host object, which also stops a separate
                    ' footing object from being created.
                    BoundaryConditionSync.BoundaryConditionRegistry.ApplyObjectLabel(boundary, strupReva, strupReva.UniqueId)
                    jestZid = True
                Else

                    Dim ii As Short
                    Dim Strudov_Edge As RobotOM.RobotObjEdge
                    Dim JestVec As Object

                    For ii = 1 To revaEls.Count
                        Strudov_Edge = CType(revaEls.Get(ii), RobotOM.RobotObjEdge)
                        ' JestVec is the 1-based index of the edge's start point in the outline,
                        ' or 0 if either end is off the outline. Lvl_s(JestVec - 1) then tells
                        ' whether the outline edge starting there is a real curve and not a gap.
                        JestVec = CountEdgeEndpointMatches(Strudov_Edge, PointsArray)

                        If JestVec > 0 Then

                            If Lvl_s(JestVec - 1) = True Then
                                BoundaryConditionSync.BoundaryConditionRegistry.ApplyEdgeLabel(boundary, strupReva.Number, strupReva.UniqueId, Strudov_Edge)
                                jestPanel = True
                            End If

                        End If

                    Next ii

                End If


            Else
                ' Clearing the host forces the standalone object below.
                hostElement = Nothing
            End If


            ' And binds tighter than Or, so a new object is made when there is no host, or when
            ' neither the whole host nor any host edge received the label.
            If hostElement Is Nothing Or Not jestPanel And Not jestZid Then
                BarCount += 1
                numofpoly = BarCount

                If numofpoly <> 0 Then

                    If support_cond Then
                        ' A fixed support becomes a closed contour labelled as a whole; otherwise
                        ' a polyline is created and its edges are labelled one by one.
                        ObjectServer.CreateContour(BarCount, PointsArray)
                    Else
                        ObjectServer.CreatePolyline(BarCount, PointsArray)
                    End If

                    ' The created object is fetched back by its number so that labels can be set
                    ' on it.
                    Dim creBase As RobotOM.RobotObjObject = CType(ObjectServer.Get(numofpoly), RobotOM.RobotObjObject)

                    If Not creBase Is Nothing Then

                        If support_cond Then
                            creBase.SetLabel(RobotOM.IRobotLabelType.I_LT_SUPPORT, FootingSupportLabel)
                        Else

                            Dim revenEls As RobotOM.RobotObjEdgeCollection = CType(creBase.Main.Edges, RobotOM.RobotObjEdgeCollection)
                            Dim ii As Short
                            Dim Strudov_Edge As RobotOM.RobotObjEdge

                            For ii = 1 To revenEls.Count
                                Strudov_Edge = CType(revenEls.Get(ii), RobotOM.RobotObjEdge)

                                ' Edge ii of the new polyline is taken to start at point ii, so
                                ' gap edges flagged False stay without a label.
                                If Lvl_s(ii - 1) Then
                                    Strudov_Edge.SetLabel(RobotOM.IRobotLabelType.I_LT_SUPPORT, FootingSupportLabel)
                                End If

                            Next ii
                        End If

                        ' Update is called after labelling so that the changes apply to the
                        ' object.
                        creBase.Update()

                    End If

                End If
            End If

        End Sub

        ''' <summary>
        ''' Arc-aware variant that builds Robot geometry segments instead of point lists, so arcs
        ''' stay as arc segments. Each segment stores only its start P1, plus a midpoint P2 for
        ''' arcs, and its end is the next segment's start. Gap flags are not kept here: any matched
        ''' host edge, or every edge of a new object, gets the label.
        ''' </summary>
        Public Sub CreateFootingWithArcs(ByVal element As Element, ByVal curves As CurveArray, ByVal hostElement As Element, ByVal boundary As BoundaryConditions)

            Dim i As Short
            Dim isArc As Boolean
            Dim crv_iter As IEnumerator = curves.ForwardIterator
            crv_iter.Reset()
            Dim first_segment As Boolean = True

            Dim polyline As RobotOM.RobotGeoPolyline = New RobotOM.RobotGeoPolylineClass
            Dim lineseg As RobotOM.RobotGeoSegmentLine
            Dim s As RobotOM.RobotGeoSegment
            Dim polyseg() As RobotOM.RobotGeoSegment
            Dim numofseg As Short = 0

            Dim numofpoly As Integer = 0

            Dim newBase As RobotOM.RobotObjObject
            Dim edges As RobotOM.RobotObjEdgeCollection
            Dim seg_begin_x, seg_begin_y, seg_begin_z As Double
            Dim seg_end_x, seg_end_y, seg_end_z As Double
            Dim arc_cntr_x, arc_cntr_y, arc_cntr_z As Double
            Dim arc_norm_x, arc_norm_y, arc_norm_z As Double
            Dim mid_x, mid_y, mid_z As Double
            While crv_iter.MoveNext
                If crv_iter.Current Is Nothing Then Exit While
                Call TransformCurve(DirectCast(crv_iter.Current, Curve), isArc, seg_begin_x, seg_begin_y, seg_begin_z, seg_end_x, seg_end_y, seg_end_z, arc_cntr_x, arc_cntr_y, arc_cntr_z, arc_norm_x, arc_norm_y, arc_norm_z)

                ' The first curve seeds a line segment starting at its begin point. polyseg always
                ' carries one spare slot, so the last filled segment is at UBound - 2 and the next
                ' free slot is at UBound - 1.
                If first_segment Then
                    polyline.Clear()
                    numofseg = 0
                    lineseg = New RobotOM.RobotGeoSegmentLineClass
                    s = lineseg
                    ReDim polyseg(0 To 1)

                    polyseg(UBound(polyseg) - 1) = s
                    ReDim Preserve polyseg(0 To UBound(polyseg) + 1)

                    s.P1.Set(seg_begin_x, seg_begin_y, seg_begin_z)

                    numofseg = 1

                    first_segment = False

                End If

                ' For an arc, the segment already starting at this curve's begin point is replaced
                ' by an arc segment through the computed midpoint. Example: on the first curve
                ' polyseg is 0 To 2, so slot 0 becomes the arc; on the second curve it is 0 To 3,
                ' so slot 1 is replaced.
                If isArc Then
                    Call REX.DRevit2Robot.Revit2Any.ComputeArcMidpoint(seg_begin_x, seg_begin_y, seg_begin_z, seg_end_x, seg_end_y, seg_end_z, arc_cntr_x, arc_cntr_y, arc_cntr_z, arc_norm_x, arc_norm_y, arc_norm_z, mid_x, mid_y, mid_z, False)
                    Dim pArc As RobotOM.RobotGeoSegmentArc = New RobotOM.RobotGeoSegmentArcClass
                    s = polyseg(UBound(polyseg) - 2)

                    pArc.P2.Set(mid_x, mid_y, mid_z)
                    pArc.P1.Set(seg_begin_x, seg_begin_y, seg_begin_z)
                    Call AdjustArcSegment(pArc, True)

                    polyseg(UBound(polyseg) - 2) = Nothing

                    polyseg(UBound(polyseg) - 2) = pArc

                End If

                ' Each curve adds a line segment that starts at its end point and serves as the
                ' next curve's start, so a later curve's own begin point is never read. For n
                ' curves, numofseg ends at n+1.
                lineseg = New RobotOM.RobotGeoSegmentLineClass
                s = lineseg

                polyseg(UBound(polyseg) - 1) = s
                ReDim Preserve polyseg(0 To UBound(polyseg) + 1)

                s.P1.Set(seg_end_x, seg_end_y, seg_end_z)


                numofseg += 1

            End While

            ' PointsArray receives the numofseg start points and is used here only to match host
            ' edges. If no curve was read, numofseg stays 0 and the loops over segments do
            ' nothing.
            PointsArray.SetSize(numofseg)
            For i = 0 To numofseg - 1
                PointsArray.Set(i + 1, polyseg(i).P1.X, polyseg(i).P1.Y, polyseg(i).P1.Z)
            Next i

            Dim support_cond As Boolean = IsFixedSupport(boundary)

            Dim strupReva As RobotOM.RobotObjObject = Nothing
            Dim revaEls As RobotOM.IRobotCollection = Nothing

            Dim jestPanel As Boolean = False
            Dim jestZid As Boolean = False
            GetEdgePath(hostElement, strupReva, revaEls)

            If Not revaEls Is Nothing Then
                If support_cond Then
                    BoundaryConditionSync.BoundaryConditionRegistry.ApplyObjectLabel(boundary, strupReva, strupReva.UniqueId)
                    jestZid = True
                Else

                    Dim ii As Short
                    Dim Strudov_Edge As RobotOM.RobotObjEdge
                    Dim JestVec As Object
                    For ii = 1 To revaEls.Count
                        Strudov_Edge = CType(revaEls.Get(ii), RobotOM.RobotObjEdge)
                        ' PointsArray holds the segment start points filled above.
                        JestVec = CountEdgeEndpointMatches(Strudov_Edge, PointsArray)
                        ' Any host edge whose two ends both lie on the outline is labelled.
                        If JestVec > 0 Then
                            BoundaryConditionSync.BoundaryConditionRegistry.ApplyEdgeLabel(boundary, strupReva.Number, strupReva.UniqueId, Strudov_Edge)
                            jestPanel = True

                        End If

                    Next ii

                End If


            Else
                hostElement = Nothing
            End If


            ' Same condition as in CreateFootingFromCurves: a new object is built only when no
            ' host label was applied.
            If hostElement Is Nothing Or Not jestPanel And Not jestZid Then
                BarCount += 1
                numofpoly = BarCount
                newBase = ObjectServer.Create(BarCount)

                If support_cond Then
                    Dim plcont As RobotOM.RobotGeoContour = New RobotOM.RobotGeoContourClass
                    For i = 0 To numofseg - 1

                        s = polyseg(i)
                        plcont.Add(s)


                    Next i
                    plcont.Initialize()

                    newBase.Main.Geometry = plcont
                    ' -1 is the COM True value, so the contour is marked meshed while the polyline
                    ' below gets 0.
                    newBase.Main.Attribs.Meshed = -1
                    newBase.Initialize()

                    plcont = Nothing
                Else
                    For i = 0 To numofseg - 1

                        s = polyseg(i)
                        polyline.Add(s)


                    Next i
                    polyline.Initialize()

                    newBase.Main.Geometry = polyline
                    newBase.Main.Attribs.Meshed = 0
                    newBase.Initialize()
                    polyline = Nothing
                End If

                If numofpoly <> 0 Then
                    ' The object is fetched again by number before labelling.
                    newBase = CType(ObjectServer.[Get](numofpoly), RobotOM.RobotObjObject)

                    If Not newBase Is Nothing Then

                        If support_cond Then
                            newBase.SetLabel(RobotOM.IRobotLabelType.I_LT_SUPPORT, FootingSupportLabel)
                        Else

                            edges = CType(newBase.Main.Edges, RobotOM.RobotObjEdgeCollection)
                            Dim ii As Short
                            Dim Strudov_Edge As RobotOM.RobotObjEdge

                            For ii = 1 To edges.Count
                                Strudov_Edge = CType(edges.Get(ii), RobotOM.RobotObjEdge)

                                ' Every edge gets the support label, because this variant keeps no
                                ' gap flags.
                                Strudov_Edge.SetLabel(RobotOM.IRobotLabelType.I_LT_SUPPORT, FootingSupportLabel)
                            Next ii
                        End If

                        newBase.Update()

                    End If


                End If


            End If

        End Sub


        ''' <summary>
        ''' Returns the 1-based index of the first point whose PointsDistance to point is under
        ''' Tolerance, or 0 if none is that close; when several points qualify, the earliest one
        ''' wins.
        ''' </summary>
        Private Function FindMatchingPointIndex(ByVal point As RobotOM.RobotGeoPoint3D, ByVal points As RobotOM.RobotPointsArray) As Integer

            Dim rit As Integer = 0
            Dim i As Integer
            Dim pt_x_1(0 To 3) As Double
            Dim pt_x_2(0 To 3) As Double

            pt_x_1(0) = point.X
            pt_x_1(1) = point.Y
            pt_x_1(2) = point.Z

            Dim rbct_geom As New clRBCT_Geom

            For i = 1 To points.Count
                points.[Get](i, pt_x_2(0), pt_x_2(1), pt_x_2(2))
                If rbct_geom.PointsDistance(pt_x_1, pt_x_2) < Tolerance Then
                    rit = i
                    Exit For
                End If
            Next i

            Return rit
        End Function

        ''' <summary>
        ''' Returns the outline index matching the start of the edge's path, but only when the
        ''' path's end also matches. It returns 0 for a null edge, for a path with fewer than two
        ''' points, or when either end is unmatched. Callers use the result as the start-point index
        ''' of an outline edge.
        ''' </summary>
        Private Function CountEdgeEndpointMatches(ByVal edge As RobotOM.RobotObjEdge, ByVal points As RobotOM.RobotPointsArray) As Integer
            Dim rit As Integer = 0
            If Not edge Is Nothing Then
                Dim epath As RobotOM.IRobotCollection = edge.Path

                Dim nedges As Integer = epath.Count
                If nedges >= 2 Then
                    Dim start_pt As RobotOM.RobotGeoPoint3D = CType(epath.[Get](1), RobotOM.RobotGeoPoint3D)
                    Dim end_pt As RobotOM.RobotGeoPoint3D = CType(epath.[Get](nedges), RobotOM.RobotGeoPoint3D)
                    Dim ind1 As Object = FindMatchingPointIndex(start_pt, points)
                    Dim ind2 As Object = FindMatchingPointIndex(end_pt, points)
                    If ind1 > 0 And ind2 > 0 Then


                        rit = CInt(ind1)

                    End If

                End If

            End If

            Return rit

        End Function

        ''' <summary>
        ''' Normalises the panel curves and rebuilds arcs before choosing an exporter: curves that
        ''' still contain an arc go to ExportCurves, the rest to ExportSimplePanel. index and mode
        ''' are passed through unchanged to the chosen exporter.
        ''' </summary>
        Public Sub ProcessPanel(ByVal element As Element, ByVal curves As CurveArray, ByRef index As Integer, ByVal mode As Boolean)

            RevitSections.SectionLoader.PrepareCurves(curves)
            Logger.Trace("Panel - Reconstruct Arcs")
            RevitSections.SectionLoader.ReplaceArcsInCurves(curves)

            ' ContainsArc checks the curves as the two calls above left them, so the choice
            ' reflects the rebuilt arcs.
            If REX.DRevit2Robot.Revit2Any.ContainsArc(curves) Then
                Logger.Trace("Panel complex")
                ExportCurves(element, curves, index, mode)
            Else
                Logger.Trace("Panel simple")
                ExportSimplePanel(element, curves, index, mode)
            End If


        End Sub


    End Module
End Namespace
