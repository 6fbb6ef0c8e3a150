' Turns a Revit element's boundary curves into Robot contour objects, and for a panel also builds
' the panel object itself. Each curve is tessellated and converted into Robot coordinates. Its
' points are appended to the current contour until the last point returns to the contour's start.
' Closed contours go to ObjectServer.CreateContour. The one with the largest extent is held back
' in EndPoints as the outer boundary. The created object numbers are collected in tabObj so that
' their unique ids can be added to RobotUids at the end.
Option Compare Text
Option Strict Off
Option Explicit On

Namespace RevitRobotExchange
Partial Module ExchangeBridge

    ''' <summary>
    ''' With contoursOnly set, every closed contour becomes a plain contour and FinalizeRobotObject
    ''' is not called. objectNumber is passed by reference straight to FinalizeRobotObject.
    ''' </summary>
    Public Sub CreatePanelContours(ByVal element As Autodesk.Revit.DB.Element, ByVal curves As Autodesk.Revit.DB.CurveArray, ByRef objectNumber As Integer, Optional ByVal contoursOnly As Boolean = False)
        Dim elementNumber As Integer = 0
        Dim curveIterator As System.Collections.IEnumerator
        curveIterator = curves.ForwardIterator
        curveIterator.Reset()

        Dim contourClosed As Boolean
        Dim points As List(Of Autodesk.Revit.DB.XYZ)
        Dim isNewContour As Boolean = True

        Dim i As Integer
        Dim isClosed As Boolean
        Dim isOuter As Boolean
        Dim firstContour As Boolean = True
        Dim objectCnt As Integer = 0
        ' Holds the number of each created Robot object. It is regrown so that it always has one
        ' slot beyond objectCnt.
        Dim tabObj(1) As Integer
        Dim iPntInCnt As Short = 0
        Dim startZ As Double
        Dim startX, startY As Double
        Dim hasOuterContour As Boolean = False
        ' These arrays keep one spare slot at the end. The next point goes at UBound - 1, and
        ' after each write the array grows by one.
        Dim pointsX(), pointsY(), pointsZ() As Double

        ' EndPoints holds the current outer-contour candidate. Clearing it makes the first outer
        ' contour skip the code that emits a previous candidate.
        EndPoints.SetSize(0)

        Dim curveIndex As Integer = 0
        Dim outerMinY, outerMinZ, maxZ, outerMinX, minZ, maxY, minY As Double
        Dim outerMaxZ, outerMaxX, outerMaxY As Double
        Dim firstX, firstZ, firstY, minX, maxX As Double
        Dim curZ, curX, curY As Double
        While curveIterator.MoveNext
            If curveIterator.Current Is Nothing Then Exit While
            curveIndex += 1

            ' The previous curve closed a contour, so this curve starts a new one, whether or not
            ' that contour was kept.
            If contourClosed Then
                isNewContour = True
                contourClosed = False
            End If

            points = Nothing
            points = RevitFamilyTools.RevitFamilyUtils.ToPointList(curveIterator.Current.Tessellate)
            ' A failed tessellation abandons the whole element. Nothing is finalized and no ids
            ' are added to RobotUids.
            If points Is Nothing Then Exit Sub
            ' A curve with fewer than two points is skipped, but it still counts toward
            ' curveIndex.
            If points.Count >= 2 Then
                ' The first point of a later curve in a contour equals the previous curve's end,
                ' which was already stored, so it is only recorded in the start variables here.
                REX.DRevit2Robot.clTransform.Instance.PointRST2RSA(points.Item(0), firstX, firstY, firstZ)
                REX.DRevit2Robot.clTransform.Instance.PointRST2RSA(points.Item(1), curX, curY, curZ)
                ' The start point goes in slot 0 and the array grows to UBound 2, so the next
                ' write goes to slot 1 and iPntInCnt is 1.
                If isNewContour Then
                    startX = firstX
                    startY = firstY
                    startZ = firstZ
                    iPntInCnt = 0
                    ' The bounding box starts from the Revit2Any values. It is passed to
                    ' UpdateMinMax with each point added after the start.
                    ReDim pointsX(1)
                    pointsX(UBound(pointsX) - 1) = firstX
                    ReDim pointsY(1)
                    pointsY(UBound(pointsY) - 1) = firstY
                    ReDim pointsZ(1)
                    pointsZ(UBound(pointsZ) - 1) = firstZ
                    ReDim Preserve pointsX(UBound(pointsX) + 1)
                    ReDim Preserve pointsY(UBound(pointsY) + 1)
                    ReDim Preserve pointsZ(UBound(pointsZ) + 1)
                    minX = REX.DRevit2Robot.Revit2Any.MinX
                    maxX = REX.DRevit2Robot.Revit2Any.MaxX
                    minY = REX.DRevit2Robot.Revit2Any.MinY
                    maxY = REX.DRevit2Robot.Revit2Any.MaxY
                    minZ = REX.DRevit2Robot.Revit2Any.MinZ
                    maxZ = REX.DRevit2Robot.Revit2Any.MaxZ
                    iPntInCnt = 1
                    isNewContour = False
                End If
                ' Each pass stores the point held in cur and then loads the next one. When the
                ' loop ends, cur holds the curve's last point, not yet stored. For example, a
                ' four-point polyline stores items 1 and 2 here.
                For i = 1 To points.Count - 2
                    pointsX(UBound(pointsX) - 1) = curX
                    ReDim Preserve pointsX(UBound(pointsX) + 1)
                    pointsY(UBound(pointsY) - 1) = curY
                    ReDim Preserve pointsY(UBound(pointsY) + 1)
                    pointsZ(UBound(pointsZ) - 1) = curZ
                    ReDim Preserve pointsZ(UBound(pointsZ) + 1)
                    REX.DRevit2Robot.Revit2Any.UpdateMinMax(curX, minX, maxX)
                    REX.DRevit2Robot.Revit2Any.UpdateMinMax(curY, minY, maxY)
                    REX.DRevit2Robot.Revit2Any.UpdateMinMax(curZ, minZ, maxZ)
                    iPntInCnt += 1
                    REX.DRevit2Robot.clTransform.Instance.PointRST2RSA(points.Item(i + 1), curX, curY, curZ)
                Next
                isClosed = False
                ' A last point within 0.0001 of the start on every axis closes the contour and is
                ' not stored, so the start point is not duplicated.
                If AreClose(curX, startX, 0.0001) And AreClose(curY, startY, 0.0001) And AreClose(curZ, startZ, 0.0001) Then
                    isClosed = True
                ElseIf (curveIndex = curves.Size) Then
                    If IsApproximatelyEqual(curX, startX) And IsApproximatelyEqual(curY, startY) And IsApproximatelyEqual(curZ, startZ) Then
                        isClosed = True
                    End If
                End If
                If isClosed Then
                    contourClosed = True
                    ' Contours with fewer than three stored points are dropped without creating
                    ' anything.
                    If iPntInCnt > 2 Then
                        isOuter = firstContour
                        If contoursOnly Then
                            isOuter = False
                        ElseIf isOuter = False Then
                            ' A later contour replaces the outer candidate when IsDiagonalLonger
                            ' returns true for its box against the stored outer box.
                            isOuter = REX.DRevit2Robot.Revit2Any.IsDiagonalLonger(minX, minY, minZ, maxX, maxY, maxZ, outerMinX, outerMinY, outerMinZ, outerMaxX, outerMaxY, outerMaxZ)
                        End If
                        If isOuter Then
                            outerMinX = minX
                            outerMinY = minY
                            outerMinZ = minZ
                            outerMaxX = maxX
                            outerMaxY = maxY
                            outerMaxZ = maxZ
                            hasOuterContour = True
                            ' The outer candidate being replaced becomes an ordinary contour with
                            ' the next BarCount number.
                            If EndPoints.Count > 2 Then
                                BarCount += 1
                                ObjectServer.CreateContour(BarCount, EndPoints)
                                objectCnt += 1
                                ReDim Preserve tabObj(objectCnt)
                                tabObj(objectCnt - 1) = BarCount
                            End If
                            EndPoints.SetSize(iPntInCnt)
                            For i = 0 To iPntInCnt - 1
                                EndPoints.Set(i + 1, pointsX(i), pointsY(i), pointsZ(i))
                            Next
                        Else
                            ' Inner contours are created at once under a new BarCount number.
                            BarCount += 1
                            PointsArray.SetSize(iPntInCnt)
                            For i = 0 To iPntInCnt - 1
                                PointsArray.Set(i + 1, pointsX(i), pointsY(i), pointsZ(i))
                            Next
                            ObjectServer.CreateContour(BarCount, PointsArray)
                            objectCnt += 1
                            ReDim Preserve tabObj(objectCnt)
                            tabObj(objectCnt - 1) = BarCount
                        End If
                        firstContour = False
                    End If
                Else
                    ' An open contour keeps the curve's last point and waits for the next curve to
                    ' continue it.
                    pointsX(UBound(pointsX) - 1) = curX
                    ReDim Preserve pointsX(UBound(pointsX) + 1)
                    pointsY(UBound(pointsY) - 1) = curY
                    ReDim Preserve pointsY(UBound(pointsY) + 1)
                    pointsZ(UBound(pointsZ) - 1) = curZ
                    ReDim Preserve pointsZ(UBound(pointsZ) + 1)
                    REX.DRevit2Robot.Revit2Any.UpdateMinMax(curX, minX, maxX)
                    REX.DRevit2Robot.Revit2Any.UpdateMinMax(curY, minY, maxY)
                    REX.DRevit2Robot.Revit2Any.UpdateMinMax(curZ, minZ, maxZ)
                    iPntInCnt += 1
                End If
            End If
        End While

        If contoursOnly = False Then
            If hasOuterContour Then
                ' The surviving outer contour is created under the element's own number.
                ' FinalizeRobotObject then gets the outer box instead of the box of the last
                ' contour.
                elementNumber = ResolveElementNumber(element)
                ObjectServer.CreateContour(elementNumber, EndPoints)
                objectCnt += 1
                ReDim Preserve tabObj(objectCnt)
                tabObj(objectCnt - 1) = elementNumber
                minX = outerMinX
                minY = outerMinY
                minZ = outerMinZ
                maxX = outerMaxX
                maxY = outerMaxY
                maxZ = outerMaxZ
            End If
            ' If no outer contour was found, elementNumber is still 0 and the bounds are those
            ' left by the last contour processed.
            FinalizeRobotObject(elementNumber, element, objectNumber, minX, minY, minZ, maxX, maxY, maxZ)
        End If
        Dim robotObject As RobotOM.RobotObjObject
        ' The loop runs through index objectCnt, the spare slot, and any number for which Get
        ' returns Nothing is skipped.
        For i = 0 To objectCnt
            robotObject = ObjectServer.Get(tabObj(i))
            If Not robotObject Is Nothing Then
                ' Unless contoursOnly is set, the object numbered with elementNumber is not added
                ' to RobotUids. All the other created contours are added.
                If (contoursOnly Or (robotObject.Number <> elementNumber)) Then
                    RobotUids.Add(robotObject.UniqueId)
                End If
            End If
        Next
    End Sub

End Module
End Namespace
