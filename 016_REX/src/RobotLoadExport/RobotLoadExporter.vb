' Exports Revit load cases, load combinations and loads, gathered as a list of element ids, into a
' Robot case server, and can also create Revit point loads from Robot bar results. Callers reset
' the counters and arrays, collect ids with AddElementId or FlushElements, and then call
' ExportLoads. ExportLoads stores the case server in a shared field and walks the ids three times:
' cases, then combinations, then the remaining loads. Cases are kept in parallel name and number
' arrays that combinations look up by name, and Option Compare Text makes that lookup
' case-insensitive. Line loads can be split against the bar geometry held by ExchangeBridge, and
' every created record id is registered with ExchangeBridge.
Option Compare Text

Imports Autodesk.Revit.DB
Imports Autodesk.Revit.DB.Structure
Imports RobotOM
Imports REX.DRevit2Robot
Imports RevitRobotBridge
Imports RevitRobotExchange
Imports RevitSections
Imports RevitFamilyTools
Imports RobotVersionChecks
Imports App.RuidMapping

Namespace RobotLoadExport
    ''' <summary>
    ''' Keeps one export's state in module-level fields that every member reads and writes, so the
    ''' arrays always hold the most recent collection and the most recent case list.
    ''' </summary>
    Module RobotLoadExporter

        ''' <summary>
        ''' Exact metre length of one foot; multiplying by it converts lengths. The area-load
        ''' divisor 0.09290304 used below equals this value squared.
        ''' </summary>
        Const FeetToMeters = 0.3048
        ''' <summary>
        ''' Extra scale applied to every exported force and moment and to the point loads created
        ''' from results; at 1.0 it leaves values unchanged.
        ''' </summary>
        Const ForceFactor = 1.0#
        ''' <summary>
        ''' Serves as the coincidence distance for point-on-segment tests and curve joints, and
        ''' appears squared in the collinearity test of SetContourLoad.
        ''' </summary>
        Const Tolerance = 0.001


        ''' <summary>
        ''' Filled by AddElementId: slots 0 to elementCount-1 hold ids, and each ReDim leaves one
        ''' spare slot past them.
        ''' </summary>
        Dim elementIds As Autodesk.Revit.DB.ElementId() = Nothing
        ''' <summary>
        ''' caseNames and caseNumbers run in parallel, so slot k holds the Revit name and the Robot
        ''' number of the k-th exported case.
        ''' </summary>
        Dim caseNames() As String
        Dim caseNumbers() As Integer
        ''' <summary>
        ''' caseCount counts exported cases and elementCount counts collected ids; every loop in the
        ''' module stops at these counts.
        ''' </summary>
        Dim caseCount, elementCount As Integer
        ''' <summary>
        ''' Set by ExportLoads and used by ExportLoadCase and ExportLoadCombination to reserve
        ''' numbers and create cases; it is Nothing until ExportLoads runs.
        ''' </summary>
        Dim caseServer As RobotOM.RobotCaseServer
        Dim documentCategories As Autodesk.Revit.DB.Categories = Nothing

        ''' <summary>
        ''' Resets only the counts. The arrays are not shrunk, but entries past the counts are never
        ''' read, and the next AddElementId writes from slot 0 again.
        ''' </summary>
        Public Sub ResetCounters()
            caseCount = 0
            elementCount = 0
            documentCategories = Nothing
        End Sub

        Public Sub AddElementId(ByVal newElement As Element)
            ' The count is incremented before the resize. The array then has elementCount+1 slots,
            ' and the new id goes in slot elementCount-1; for example, the first call gives count
            ' 1, an array of slots 0..1, and writes slot 0.
            elementCount = elementCount + 1
            ReDim Preserve elementIds(0 To elementCount)
            elementIds(elementCount - 1) = newElement.Id
        End Sub

        ''' <summary>
        ''' Appends the first count entries of the caller's buffer to the id list. It then empties
        ''' the buffer through the ByRef arguments: count becomes 0 and elements is reallocated with
        ''' a single empty slot.
        ''' </summary>
        Public Sub FlushElements(ByRef count As Integer, ByRef elements() As Element)

            For i As Integer = 0 To count - 1
                AddElementId(elements(i))
            Next
            count = 0
            ReDim elements(0 To count)
        End Sub

        Public Sub ExportLoads(ByVal server As RobotOM.RobotCaseServer)
            ' RUID bookkeeping runs only when there is no filter or the whole project is sent;
            ' filtered exports skip every map update below. Or evaluates both operands.
            If ExchangeBridge.Filter.NoFilter _
                   Or ExchangeBridge.SendOptions.Selection = clSendOptions.SelectionEnum.EntireProject Then
                ExchangeBridge.ElemLabelRuids = New clRobotElemRUIDs
                ExchangeBridge.ElemCaseRuids = New clRobotElemRUIDs
                ExchangeBridge.ElemObjectRuids = New clRobotElemRUIDs
                ExchangeBridge.ElemRuids = New clRobotElemRUIDs

                ' While the stored parameters are read, the node and combination slots point at
                ' the label and case maps. ExportLoadCase and ExportLoadCombination later look old
                ' ids up in those two maps.
                ExchangeBridge.ElemNodeRuids = ExchangeBridge.ElemLabelRuids
                ExchangeBridge.ElemCombinationRuids = ExchangeBridge.ElemCaseRuids
                ParameterSync.ReadElemRuidParameters()
            End If

            ' Must be set before the case and combination passes, because those passes call
            ' caseServer directly.
            caseServer = server

            Dim currentElement As Autodesk.Revit.DB.Element
            ' export the load cases first
            Dim J As Integer
            ' Cases go first because ExportLoadCombination resolves component names through
            ' caseNames and caseNumbers, which only this pass fills.
            For J = 0 To elementCount - 1
                currentElement = SectionLoader.ActiveDocument.Element(elementIds(J))
                If TypeOf currentElement Is LoadCase Then
                    Dim currentCase As LoadCase = currentElement
                    ExportLoadCase(currentCase)
                End If
            Next
            ' then the load combinations
            For J = 0 To elementCount - 1
                ' Combination pass. Each element is fetched from the active document again by id,
                ' as in the other passes.
                currentElement = SectionLoader.ActiveDocument.Element(elementIds(J))
                If TypeOf currentElement Is LoadCombination Then
                    Dim combination As LoadCombination = currentElement
                    ExportLoadCombination(combination)
                End If
            Next

            Dim hiddenParameter As Parameter
            Dim shouldExport As Boolean

            ' Final pass: load cases and combinations are skipped explicitly, and every other
            ' LoadBase is passed to ExportLoad unless its flag parameter says otherwise.
            For J = 0 To elementCount - 1
                currentElement = SectionLoader.ActiveDocument.Element(elementIds(J))
                If TypeOf currentElement Is LoadCase Then Continue For
                If TypeOf currentElement Is LoadCombination Then Continue For
                If TypeOf currentElement Is LoadBase Then
                    Dim load As LoadBase = currentElement

                    ' A nonzero integer in this parameter keeps the load out of the export; when
                    ' the parameter is missing, the load is exported.
                    hiddenParameter = ExchangeBridge.RevitParameters.GetParameterByEnum(load, CType(-1015005, BuiltInParameter))
                    shouldExport = True
                    If hiddenParameter IsNot Nothing Then
                        If hiddenParameter.AsInteger Then
                            shouldExport = False

                        End If
                    End If
                    If shouldExport Then
                        ExportLoad(load)
                    End If
                End If
            Next

            ' Runs once, after all three passes have created their records.
            ParameterSync.WriteRsLoadsParameter()

            ' Same condition as at the start. Before writing, the node and combination slots are
            ' pointed at the maps filled during this export (ElemObjectRuids by cases, ElemRuids
            ' by combinations), and then every map is released.
            If ExchangeBridge.Filter.NoFilter _
                    Or ExchangeBridge.SendOptions.Selection = clSendOptions.SelectionEnum.EntireProject Then
                ExchangeBridge.ElemNodeRuids = ExchangeBridge.ElemObjectRuids
                ExchangeBridge.ElemCombinationRuids = ExchangeBridge.ElemRuids
                ParameterSync.WriteElemRuidParameters()
                ExchangeBridge.ElemObjectRuids = Nothing
                ExchangeBridge.ElemRuids = Nothing
                ExchangeBridge.ElemLabelRuids = Nothing
                ExchangeBridge.ElemCaseRuids = Nothing
                ExchangeBridge.ElemNodeRuids = Nothing
                ExchangeBridge.ElemCombinationRuids = Nothing
            End If

        End Sub

        ''' <summary>
        ''' Gives each array a single slot and clears the server but leaves the counts alone, so it
        ''' is paired with ResetCounters before a new collection.
        ''' </summary>
        Public Sub InitializeArrays()
            ReDim caseNames(0 To 0)
            ReDim caseNumbers(0 To 0)
            ReDim elementIds(0 To 0)
            caseServer = Nothing
        End Sub

        ' export load case data
        Private Sub ExportLoadCase( _
                        ByVal exportedCase As LoadCase)


            Dim number As Integer

            ' The number is reserved before registration, so caseNumbers stores the exact number
            ' passed to CreateSimple.
            number = caseServer.FreeNumber

            '  register each load case
            caseCount = caseCount + 1
            ' Same growth pattern as AddElementId: the new case goes in slot caseCount-1 and one
            ' spare slot follows.
            ReDim Preserve caseNames(0 To caseCount)
            ReDim Preserve caseNumbers(0 To caseCount)
            caseNames(caseCount - 1) = exportedCase.Name
            caseNumbers(caseCount - 1) = number


            ' GetCaseNature receives the 1-based position of this case among the exported cases.
            Dim nature As IRobotCaseNature = GetCaseNature(caseCount, exportedCase)

            Dim simpleCase As RobotSimpleCase = caseServer.CreateSimple(number, exportedCase.Name, nature, _
            IRobotCaseAnalizeType.I_CAT_STATIC_LINEAR)

            ' If CreateSimple returns Nothing, the RUID and dead-load steps are skipped, but the
            ' name and number stay registered, so combinations still map their components to that
            ' number.
            If simpleCase IsNot Nothing Then

                If ExchangeBridge.Filter.NoFilter _
                    Or ExchangeBridge.SendOptions.Selection = clSendOptions.SelectionEnum.EntireProject Then

                    ' The old RUID comes from the label map, or is 0 when that map is absent. Both
                    ' the old RUID and the new Robot unique id are handed to the synchronizer, and
                    ' only positive old ids are added to LabelRuids.
                    If ExchangeBridge.RuidSynchronizer IsNot Nothing Then
                        Dim oldRuid As Integer = 0
                        If ExchangeBridge.ElemLabelRuids IsNot Nothing Then
                            oldRuid = ExchangeBridge.ElemLabelRuids.GetRUID(exportedCase)
                        End If
                        ExchangeBridge.RuidSynchronizer.SetOldRUID(exportedCase, oldRuid)
                        ExchangeBridge.RuidSynchronizer.SetNewRUID(exportedCase.Id, simpleCase.UniqueId)
                        If oldRuid > 0 Then ExchangeBridge.LabelRuids.Add(oldRuid)
                    End If

                    ' Records the new id in ElemObjectRuids, the map that ExportLoads writes back
                    ' to parameters at the end.
                    ExchangeBridge.ElemObjectRuids.Add(exportedCase, simpleCase.UniqueId)
                End If

                ' DeadLoadCase is compared with the 1-based caseCount. With a value of 2, only the
                ' second exported case gets the dead record. The record is skipped entirely when
                ' RuidMapper.HasNewerVersion returns True.
                If ExchangeBridge.SendOptions.DeadLoadCase > 0 Then
                    If Not RuidMapper.HasNewerVersion() Then
                        If caseCount = ExchangeBridge.SendOptions.DeadLoadCase Then
                            Dim recordIndex As Integer = simpleCase.Records.New( _
                            IRobotLoadRecordType.I_LRT_DEAD)

                            Dim record As RobotLoadRecord = simpleCase.Records.Get(recordIndex)

                            If record IsNot Nothing Then

                                ' Fixed values go into the new dead record; nothing is set if Get
                                ' returns Nothing for the new index.
                                record.SetValue(2, -1.0)
                                record.SetValue(3, 1.0)

                                record.SetValue(15, 1.0)
                            End If
                        End If
                    End If
                End If
            End If

        End Sub

        ' export load combination data
        Private Sub ExportLoadCombination( _
                        ByVal combination As LoadCombination)

            ' A combination takes the next free number from the same server as the cases, so case
            ' and combination numbers never collide within one export.
            Dim number As Integer = caseServer.FreeNumber
            Dim state As String
            Dim stateIndex As Integer


            ' A state index of 0 selects SLS and any other index keeps ULS; the nature is
            ' exploitation for every combination.
            Dim combinationType As IRobotCombinationType = IRobotCombinationType.I_CT_ULS
            stateIndex = combination.CombinationStateIndex
            state = combination.CombinationState
            If stateIndex = 0 Then combinationType = IRobotCombinationType.I_CT_SLS

            Dim nature As IRobotCaseNature = IRobotCaseNature.I_CN_EXPLOATATION

            Dim robotCombination As RobotCaseCombination = caseServer.CreateCombination(number, combination.Name, combinationType, _
            nature, _
            IRobotCaseAnalizeType.I_CAT_COMB)

            If robotCombination IsNot Nothing Then
                Dim caseIndex, componentIndex, componentCount As Integer
                ' Mirrors ExportLoadCase but uses the combination maps: the old RUID comes from
                ' ElemCaseRuids, positive old ids go to CaseRuids, and the new id goes to
                ' ElemRuids.
                If ExchangeBridge.Filter.NoFilter _
                         Or ExchangeBridge.SendOptions.Selection = clSendOptions.SelectionEnum.EntireProject Then

                    If ExchangeBridge.RuidSynchronizer IsNot Nothing Then
                        Dim oldRuid As Integer = 0
                        If ExchangeBridge.ElemCaseRuids IsNot Nothing Then
                            oldRuid = ExchangeBridge.ElemCaseRuids.GetRUID(combination)
                        End If
                        ExchangeBridge.RuidSynchronizer.SetOldRUID(combination, oldRuid)
                        ExchangeBridge.RuidSynchronizer.SetNewRUID(combination.Id, robotCombination.UniqueId)
                        If oldRuid > 0 Then ExchangeBridge.CaseRuids.Add(oldRuid)
                    End If

                    ExchangeBridge.ElemRuids.Add(combination, robotCombination.UniqueId)
                End If
                ' Each component name is resolved to the Robot number of an exported case, and
                ' names with no match are dropped silently. For example, a component "LIVE" with
                ' factor 1.5 matches a case "Live" stored at index 1 with number 7, which gives
                ' CaseFactors.New(7, 1.5).
                componentCount = combination.NumberOfComponents
                For componentIndex = 0 To componentCount - 1
                    caseIndex = FindCaseIndex(combination.CombinationCaseName(componentIndex))
                    If caseIndex >= 0 Then
                        caseIndex = caseNumbers(caseIndex)
                        robotCombination.CaseFactors.New(caseIndex, combination.Factor(componentIndex))
                    End If
                Next
            End If

        End Sub

        ' set contour points and values
        Private Function SetContourLoad(ByRef loadIndex As Integer, ByVal record As RobotLoadRecordInContour, _
                                                ByVal load As AreaLoad, ByRef contourIndex As Integer, ByRef geom As clRBCT_Geom) As Boolean

            Dim lastX, lastY, lastZ As Double

            ' Any runtime error jumps to Details2, so the function returns False.
            On Error GoTo Details2

            SetContourLoad = False

            ' The record applies to a full geometry selection, and its id is registered with Loads
            ' and ObjectRuids before any geometry is set.
            record.Objects.Add( _
                    ExchangeBridge.RobotStructure.Selections.CreateFull( _
                        IRobotObjectType.I_OT_GEOMETRY))
            ExchangeBridge.Loads.Add(record.UniqueId)
            ExchangeBridge.ObjectRuids.Add(record.UniqueId)

            Dim currentCurve As Autodesk.Revit.DB.Curve
            Dim curves() As Autodesk.Revit.DB.Curve
            Dim i, j, pointCount, layerPoints, refIndex As Integer
            Dim geoLayer As New RobotGeoLayer

            ' A contour with no curves returns False before any point is written.
            Dim curveCount As Integer = load.NumCurves(contourIndex)
            If curveCount = 0 Then GoTo Details2
            ReDim curves(curveCount + 1)

            pointCount = 0
            Dim points As List(Of Autodesk.Revit.DB.XYZ)
            Dim reversed As Boolean
            ' First pass counts points. Each curve contributes its tessellated points minus one,
            ' because its first point repeats the previous end; curves tessellated into 3 and 2
            ' points give 2+1 = 3 points.
            For i = 0 To curveCount - 1
                currentCurve = load.Curve(contourIndex, i)
                points = RevitFamilyUtils.ToPointList(currentCurve.Tessellate())
                curves(i) = currentCurve
                pointCount = pointCount + points.Count - 1
            Next

            ' The total point count goes into value 13 before SetContourPoint fills points 1..n in
            ' the second pass.
            record.SetValue(13, pointCount)

            pointCount = 0
            layerPoints = 0
            Dim firstVector(0 To 3), secondVector(0 To 3), normal(0 To 3) As Double
            Dim endPoint As Object

            ' Second pass writes the points in contour order and gathers three curve end points to
            ' define the load plane.
            For i = 0 To curveCount - 1

                currentCurve = curves(i)

                points = RevitFamilyUtils.ToPointList(currentCurve.Tessellate())

                reversed = False
                ' If the previous curve ended where this curve's last tessellated point lies,
                ' within Tolerance on each axis, the curve runs backwards and its points are read
                ' in reverse. The first curve is never reversed.
                If i > 0 Then
                    If Math.Abs(lastX - points(points.Count - 1).X) < Tolerance _
                            AndAlso Math.Abs(lastY - points(points.Count - 1).Y) < Tolerance _
                            AndAlso Math.Abs(lastZ - points(points.Count - 1).Z) < Tolerance _
                            Then
                        reversed = True
                    End If
                End If

                ' Forward curves skip index 0 and reversed curves skip the last index, so the
                ' point shared with the previous curve is written only once.
                If Not reversed Then
                    For j = 1 To points.Count - 1
                        pointCount = pointCount + 1
                        Dim robotPoint As Object = clTransform.Instance.PointRST2RSA(points(j))

                        record.SetContourPoint(pointCount, robotPoint.X, robotPoint.Y, robotPoint.Z)
                    Next
                Else
                    For j = points.Count - 2 To 0 Step -1
                        pointCount = pointCount + 1
                        Dim robotPoint As Object = clTransform.Instance.PointRST2RSA(points(j))

                        record.SetContourPoint(pointCount, robotPoint.X, robotPoint.Y, robotPoint.Z)
                    Next
                End If

                ' Remembers where the contour actually ended: the first tessellated point if the
                ' curve was reversed, otherwise the last one. The next curve is tested against
                ' this point.
                Dim lastIndex As Integer = If(reversed, 0, points.Count - 1)
                lastX = points(lastIndex).X
                lastY = points(lastIndex).Y
                lastZ = points(lastIndex).Z

                ' The plane uses each curve's last tessellated point whatever its direction.
                endPoint = clTransform.Instance.PointRST2RSA(points(points.Count - 1))



                ' The checks run in the order 2, 1, 0 so that each curve fills at most one plane
                ' point. Checking 0 first would let a single curve fill P1, P2 and P3 in one
                ' iteration.
                If layerPoints = 2 Then
                    geoLayer.P3.Set(endPoint.X, endPoint.Y, endPoint.Z)

                    firstVector(0) = geoLayer.P2.X - geoLayer.P1.X
                    firstVector(1) = geoLayer.P2.Y - geoLayer.P1.Y
                    firstVector(2) = geoLayer.P2.Z - geoLayer.P1.Z
                    secondVector(0) = geoLayer.P3.X - geoLayer.P1.X
                    secondVector(1) = geoLayer.P3.Y - geoLayer.P1.Y
                    secondVector(2) = geoLayer.P3.Z - geoLayer.P1.Z

                    normal = geom.Prod_vect_unnormalized(firstVector, secondVector)
                    Dim normalLength As Double = geom.VectorLength(normal)
                    Dim firstLength As Double = geom.VectorLength(firstVector)
                    Dim secondLength As Double = geom.VectorLength(secondVector)
                    ' The candidate P3 is accepted only if the cross product is longer than
                    ' |a|·|b|·1e-6, meaning the sine of the angle exceeds 1e-6. A rejected
                    ' candidate leaves its unnormalised product in normal, and a later curve tries
                    ' again.
                    If normalLength > firstLength * secondLength * Tolerance * Tolerance Then
                        normal = geom.Prod_vect(firstVector, secondVector)
                        layerPoints = layerPoints + 1
                    End If
                End If

                ' The second curve end becomes P2 without any test.
                If layerPoints = 1 Then
                    geoLayer.P2.Set(endPoint.X, endPoint.Y, endPoint.Z)
                    layerPoints = layerPoints + 1
                End If
                If layerPoints = 0 Then
                    geoLayer.P1.Set(endPoint.X, endPoint.Y, endPoint.Z)
                    layerPoints = layerPoints + 1
                End If

            Next

            ' Only the first four reference points are used, with forces at values 3k..3k+2 and
            ' points at k+1. Multiplying by FeetToMeters/0.09290304 equals dividing by
            ' FeetToMeters, so 1.0 becomes about 3.281.
            For refIndex = 0 To load.NumRefPoints - 1

                If refIndex <= 3 Then
                    record.SetValue(3 * refIndex + 0, load.Force(refIndex).X * ForceFactor * FeetToMeters / 0.09290304)
                    record.SetValue(3 * refIndex + 1, load.Force(refIndex).Y * ForceFactor * FeetToMeters / 0.09290304)
                    record.SetValue(3 * refIndex + 2, load.Force(refIndex).Z * ForceFactor * FeetToMeters / 0.09290304)

                    Dim refPoint As Object = clTransform.Instance.PointRST2RSA(load.RefPoint(refIndex))
                    record.SetPoint(refIndex + 1, refPoint.X, refPoint.Y, refPoint.Z)
                End If
            Next


            ' Geo Limits

            geoLayer.IsThickDefined = True
            ' The thickness is fixed, and the direction point is P1 shifted by the normal.
            geoLayer.Thickness = 0.030480000000000004
            geoLayer.PDir.Set(geoLayer.P1.X + normal(0), geoLayer.P1.Y + normal(1), geoLayer.P1.Z + normal(2))

            ' With fewer than three curves, normal keeps its all-zero initial value, and a zero
            ' vector is passed here and to PDir.
            record.SetVector(normal(0), normal(1), normal(2))
            record.SetGeoLimits(geoLayer)

            ' Contour position is set only when the Robot version number is at least 20.1.
            If RobotVersionCache.GetVersionNumber() >= 20.1 Then
                SetContourPosition(record, 1.0#)
            End If

            SetContourLoad = True

Details2:
        End Function

        ' set members contour coordinates
        Private Function SetMemberAreaLoad(ByVal memberNumber As Integer, ByRef contourIndex As Integer, ByVal record As RobotLoadRecord, _
                                                    ByVal load As AreaLoad, ByRef geom As clRBCT_Geom) As Boolean

            ' Any runtime error jumps to Details1, so the function returns False.
            On Error GoTo Details1

            SetMemberAreaLoad = False


            ' The record targets one member, identified by the text of its number.
            record.Objects.FromText(Str(memberNumber))
            ExchangeBridge.Loads.Add(record.UniqueId)
            ExchangeBridge.ObjectRuids.Add(record.UniqueId)

            ' Only the first force vector is used, with the same area-load conversion as in
            ' SetContourLoad.
            record.SetValue(0, load.Force(0).X * ForceFactor * FeetToMeters / 0.09290304)
            record.SetValue(1, load.Force(0).Y * ForceFactor * FeetToMeters / 0.09290304)
            record.SetValue(2, load.Force(0).Z * ForceFactor * FeetToMeters / 0.09290304)

            SetMemberAreaLoad = True

Details1:
        End Function

        ' set point load 
        Private Sub SetBarPointLoad( _
                        ByVal simpleCase As RobotSimpleCase, _
                        ByVal load As Autodesk.Revit.DB.Structure.PointLoad, _
                        ByRef loadName As String, _
                        ByVal barNumber As Integer, ByVal distance As Double)

            ' Creates a concentrated bar force record and attaches it to the bar given by its
            ' number.
            Dim recordIndex As Integer = simpleCase.Records.New( _
                                IRobotLoadRecordType.I_LRT_BAR_FORCE_CONCENTRATED)
            Dim record As RobotLoadRecord = simpleCase.Records.Get(recordIndex)

            record.Objects.FromText(Format(barNumber, ""))
            If record IsNot Nothing Then


                ' Forces are multiplied by FeetToMeters and moments by FeetToMeters squared, each
                ' also scaled by ForceFactor.
                ExchangeBridge.Loads.Add(record.UniqueId)
                ExchangeBridge.ObjectRuids.Add(record.UniqueId)

                ' XYZ
                record.SetValue(0, load.Force.X * ForceFactor * FeetToMeters)
                record.SetValue(1, load.Force.Y * ForceFactor * FeetToMeters)
                record.SetValue(2, load.Force.Z * ForceFactor * FeetToMeters)

                ' Moments
                record.SetValue(3, load.Moment.X * FeetToMeters * FeetToMeters * ForceFactor)
                record.SetValue(4, load.Moment.Y * FeetToMeters * FeetToMeters * ForceFactor)
                record.SetValue(5, load.Moment.Z * FeetToMeters * FeetToMeters * ForceFactor)

                ' Value 6 takes the distance exactly as passed; no conversion is applied here.
                record.SetValue(6, distance)
            End If

        End Sub


        ' set line load
        Private Sub SetBarTrapezoidalLoad( _
                        ByVal simpleCase As RobotSimpleCase, _
                        ByVal load As Autodesk.Revit.DB.Structure.LineLoad, _
                        ByRef loadName As String, _
                        ByVal barNumber As Integer, ByVal endPosition As Double, ByVal startPosition As Double)

            Dim recordIndex As Integer = simpleCase.Records.New( _
                   IRobotLoadRecordType.I_LRT_BAR_TRAPEZOIDALE)
            Dim record As RobotLoadRecord = simpleCase.Records.Get(recordIndex)

            record.Objects.FromText(Format(barNumber, ""))

            ' The offsets swap both the force slots and the position slots. When endPosition >
            ' startPosition, Force1 goes to 0..2, Force2 to 3..5, end to 6 and start to 7;
            ' otherwise Force2 goes to 0..2, Force1 to 3..5, start to 6 and end to 7.
            Dim forceOffset As Integer = 0
            Dim positionOffset As Integer = 0

            If endPosition > startPosition Then
                forceOffset = 3
                positionOffset = 1
            End If

            If record IsNot Nothing Then


                ExchangeBridge.Loads.Add(record.UniqueId)
                ExchangeBridge.ObjectRuids.Add(record.UniqueId)


                ' XYZ2  
                record.SetValue(0 + forceOffset, load.Force2.X * ForceFactor * FeetToMeters)
                record.SetValue(1 + forceOffset, load.Force2.Y * ForceFactor * FeetToMeters)
                record.SetValue(2 + forceOffset, load.Force2.Z * ForceFactor * FeetToMeters)

                'XYZ1

                record.SetValue(3 - forceOffset, load.Force1.X * ForceFactor * FeetToMeters)
                record.SetValue(4 - forceOffset, load.Force1.Y * ForceFactor * FeetToMeters)
                record.SetValue(5 - forceOffset, load.Force1.Z * ForceFactor * FeetToMeters)

                ' start point position
                record.SetValue(6 + positionOffset, startPosition)
                'end point position
                record.SetValue(7 - positionOffset, endPosition)
            End If

        End Sub

        ' set point load in node
        Private Sub SetNodePointLoad( _
                        ByVal simpleCase As RobotSimpleCase, _
                        ByVal load As Autodesk.Revit.DB.Structure.PointLoad, _
                        ByRef loadName As String)
            ' Creates an auxiliary point load with forces, moments and an application point, and
            ' attaches it to no bar.
            Dim recordIndex As Integer = simpleCase.Records.New( _
            IRobotLoadRecordType.I_LRT_POINT_AUXILIARY)
            Dim record As RobotLoadRecord = simpleCase.Records.Get(recordIndex)

            If record IsNot Nothing Then


                ExchangeBridge.Loads.Add(record.UniqueId)
                ExchangeBridge.ObjectRuids.Add(record.UniqueId)


                ' XYZ
                record.SetValue(0, load.Force.X * ForceFactor * FeetToMeters)
                record.SetValue(1, load.Force.Y * ForceFactor * FeetToMeters)
                record.SetValue(2, load.Force.Z * ForceFactor * FeetToMeters)

                ' Moments
                record.SetValue(3, load.Moment.X * FeetToMeters * FeetToMeters * ForceFactor)
                record.SetValue(4, load.Moment.Y * FeetToMeters * FeetToMeters * ForceFactor)
                record.SetValue(5, load.Moment.Z * FeetToMeters * FeetToMeters * ForceFactor)

                'Point of application 
                Dim applicationPoint As Object = clTransform.Instance.PointRST2RSA( _
                    load.Point)

                ' The transformed application point goes into values 11..13.
                record.SetValue(11, applicationPoint.X)
                record.SetValue(12, applicationPoint.Y)
                record.SetValue(13, applicationPoint.Z)
            End If

        End Sub

        Private Sub SetLinearLoad( _
                        ByVal simpleCase As RobotSimpleCase, _
                        ByVal load As Autodesk.Revit.DB.Structure.LineLoad, _
                        ByRef loadName As String)

            ' Creates a free 3D linear load on a full geometry selection from the load's two end
            ' points.
            Dim recordIndex As Integer = simpleCase.Records.New( _
            IRobotLoadRecordType.I_LRT_LINEAR_3D)
            Dim linearRecord As RobotLoadRecordLinear3D = simpleCase.Records.Get(recordIndex)

            linearRecord.Objects.Add( _
                   ExchangeBridge.RobotStructure.Selections.CreateFull( _
                       IRobotObjectType.I_OT_GEOMETRY))

            If linearRecord IsNot Nothing Then


                ExchangeBridge.Loads.Add(linearRecord.UniqueId)
                ExchangeBridge.ObjectRuids.Add(linearRecord.UniqueId)

                Dim endPoint As Object

                Dim startPoint As Object = clTransform.Instance.PointRST2RSA( _
                    load.StartPoint)
                endPoint = clTransform.Instance.PointRST2RSA( _
                    load.EndPoint)

                ' The force factors multiply and divide by FeetToMeters, which cancel out, so
                ' forces pass through scaled only by ForceFactor. Moments are multiplied once by
                ' FeetToMeters, with values 0..5 for the start and 6..11 for the end.
                linearRecord.SetPoint(1, startPoint.X, startPoint.Y, startPoint.Z)
                linearRecord.SetPoint(2, endPoint.X, endPoint.Y, endPoint.Z)


                ' XYZ
                linearRecord.SetValue(0, load.Force1.X * ForceFactor * FeetToMeters / FeetToMeters)
                linearRecord.SetValue(1, load.Force1.Y * ForceFactor * FeetToMeters / FeetToMeters)
                linearRecord.SetValue(2, load.Force1.Z * ForceFactor * FeetToMeters / FeetToMeters)

                ' Moments
                linearRecord.SetValue(3, load.Moment1.X * ForceFactor * FeetToMeters)
                linearRecord.SetValue(4, load.Moment1.Y * ForceFactor * FeetToMeters)
                linearRecord.SetValue(5, load.Moment1.Z * ForceFactor * FeetToMeters)

                ' XYZ
                linearRecord.SetValue(6, load.Force2.X * ForceFactor * FeetToMeters / FeetToMeters)
                linearRecord.SetValue(7, load.Force2.Y * ForceFactor * FeetToMeters / FeetToMeters)
                linearRecord.SetValue(8, load.Force2.Z * ForceFactor * FeetToMeters / FeetToMeters)

                ' Moments
                linearRecord.SetValue(9, load.Moment2.X * ForceFactor * FeetToMeters)
                linearRecord.SetValue(10, load.Moment2.Y * ForceFactor * FeetToMeters)
                linearRecord.SetValue(11, load.Moment2.Z * ForceFactor * FeetToMeters)
            End If
        End Sub

        ''' <summary>
        ''' Linear search that returns the index of the first matching case, or -1 when none
        ''' matches. Under Option Compare Text, "dead" matches "Dead".
        ''' </summary>
        Private Function FindCaseIndex(ByVal caseName As String) As Integer

            Dim result As Integer

            For index As Integer = 0 To caseCount - 1
                If caseName = caseNames(index) Then
                    result = index
                    Return result
                End If
            Next
            result = -1
            Return result
        End Function

        ' define distance from the member's start point to the load point
        Private Function FindBarForPoint(ByVal load As Autodesk.Revit.DB.Structure.PointLoad, ByRef barNumber As Integer, ByRef distance As Double, _
                               ByRef geom As clRBCT_Geom) As Boolean

            ' Bars run from (MemberX, MemberY, MemberZ) to (Lengths, MemberEndY, Heights) in
            ' ExchangeBridge; SplitLineLoadOnBars reads the end points the same way.
            Dim barStart(0 To 3), barEnd(0 To 3), loadPoint(0 To 3) As Double

            ' This overload writes the transformed load point into the three array slots.
            clTransform.Instance.PointRST2RSA(load.Point, loadPoint(0), loadPoint(1), loadPoint(2))

            ' loop over the bars
            For idx As Integer = 0 To ExchangeBridge.ElementCount - 1
                'bar start point
                barStart(0) = ExchangeBridge.MemberX(idx)
                barStart(1) = ExchangeBridge.MemberY(idx)
                barStart(2) = ExchangeBridge.MemberZ(idx)
                'bar end point
                barEnd(0) = ExchangeBridge.Lengths(idx)
                barEnd(1) = ExchangeBridge.MemberEndY(idx)
                barEnd(2) = ExchangeBridge.Heights(idx)

                ' The first bar whose segment contains the point within Tolerance wins, and later
                ' bars are not checked.
                If geom.test_point_on_segment(barStart, barEnd, loadPoint, Tolerance) Then
                    barNumber = ExchangeBridge.ElementNumbers(idx)
                    'distance from the start point to the load point
                    Dim barLength As Double = geom.PointsDistance(barStart, barEnd)
                    distance = geom.PointsDistance(barStart, loadPoint)
                    ' The tolerance can place the point slightly past the bar end, so the distance
                    ' is clamped to the bar length.
                    If distance > barLength Then distance = barLength
                    Return True
                End If

            Next

            ' When no bar contains the point, barNumber and distance are left unchanged.
            Return False

        End Function

        ' calculate a point
        Private Function Interpolate(ByVal totalLength As Double, ByVal position As Double, ByVal startValue As Double, _
                                                            ByVal endValue As Double) As Double

            ' Linear interpolation by distance: totalLength 10, position 4, start 2 and end 7 give
            ' 2 + 4·5/10 = 4.
            Return startValue + position * (endValue - startValue) / totalLength

        End Function

        ' split a line load into linear loads and loads on the bars it lies on
        Private Sub SplitLineLoadOnBars( _
                        ByVal simpleCase As RobotSimpleCase, _
                        ByVal load As Autodesk.Revit.DB.Structure.LineLoad, _
                        ByRef loadName As String, _
                        ByRef geom As clRBCT_Geom)

            ' Pieces are intervals of distance from the load start that are not yet on any bar.
            ' Segments record the bar index, bar number, reversed flag and start and end distances
            ' of each part found on a bar.
            Dim barIndices() As Integer
            Dim reversedFlags() As Boolean
            Dim barNumbers() As Integer
            Dim barIndex, pieceIndex, pieceCount As Integer
            Dim segmentCount As Integer = 0
            Dim startDistances(), endDistances() As Double
            Dim loadLength, startDistance, endDistance As Double
            Dim barStart(0 To 3), barEnd(0 To 3), pieceStart(0 To 3), pieceEnd(0 To 3), loadStart(0 To 3), loadEnd(0 To 3) As Double
            ' The load begins as a single piece from 0 to loadLength; both arrays keep a spare
            ' slot past pieceCount.
            pieceCount = 1
            Dim value As Double
            Dim pieceStarts(pieceCount), pieceEnds(pieceCount) As Double

            clTransform.Instance.PointRST2RSA(load.StartPoint, loadStart(0), loadStart(1), loadStart(2))
            clTransform.Instance.PointRST2RSA(load.EndPoint, loadEnd(0), loadEnd(1), loadEnd(2))
            pieceStarts(0) = 0.0#

            Dim barDirection() As Double
            Dim addSegment As Boolean
            Dim startToPieceStart, startToPieceEnd, endToPieceStart, endToPieceEnd As Double
            Dim removePiece As Boolean
            Dim pieceLength As Double
            Dim reversed, barEndOnPiece, barStartOnPiece, pieceEndOnBar, pieceStartOnBar As Boolean
            Dim dotProduct As Double
            Dim pieceDirection() As Double
            Dim remainingLength As Double
            Dim shiftIndex As Integer
            Dim segmentLength, lineLength As Double
            Dim recordIndex As Integer
            Dim linearRecord As RobotLoadRecordLinear3D
            Dim segmentBar As Integer
            Dim loadStartToBarStart, loadEndToBarStart As Double
            Dim barStartPoint(), barEndPoint() As Double
            Dim trapezoidRecordIndex As Integer
            Dim trapezoidRecord As RobotLoadRecord
            Dim forceOffset, positionOffset As Integer
            Dim segmentIndex As Integer

            ' Distances along the load are converted back to points by scaling with this length.
            loadLength = geom.PointsDistance(loadStart, loadEnd)
            pieceEnds(0) = loadLength

            ' Each bar is tested against every remaining piece. What a bar takes is removed from
            ' the pieces, so two bars cannot claim the same stretch.
            For barIndex = 0 To ExchangeBridge.ElementCount - 1
                barStart(0) = ExchangeBridge.MemberX(barIndex)
                barStart(1) = ExchangeBridge.MemberY(barIndex)
                barStart(2) = ExchangeBridge.MemberZ(barIndex)
                barEnd(0) = ExchangeBridge.Lengths(barIndex)
                barEnd(1) = ExchangeBridge.MemberEndY(barIndex)
                barEnd(2) = ExchangeBridge.Heights(barIndex)
                ReDim barDirection(0 To 3)
                geom.InitVect(barDirection, barEnd(0) - barStart(0), barEnd(1) - barStart(1), barEnd(2) - barStart(2))

                ' Do While is used because pieces can be added or removed inside the loop; a piece
                ' appended by a split is visited later in the same bar pass.
                pieceIndex = 0
                Do While pieceIndex < pieceCount
                    removePiece = False
                    ' Rebuilds the 3D end points of the current piece from its distances along the
                    ' load.
                    pieceStart(0) = loadStart(0) + pieceStarts(pieceIndex) * (loadEnd(0) - loadStart(0)) / loadLength
                    pieceStart(1) = loadStart(1) + pieceStarts(pieceIndex) * (loadEnd(1) - loadStart(1)) / loadLength
                    pieceStart(2) = loadStart(2) + pieceStarts(pieceIndex) * (loadEnd(2) - loadStart(2)) / loadLength
                    pieceEnd(0) = loadStart(0) + pieceEnds(pieceIndex) * (loadEnd(0) - loadStart(0)) / loadLength
                    pieceEnd(1) = loadStart(1) + pieceEnds(pieceIndex) * (loadEnd(1) - loadStart(1)) / loadLength
                    pieceEnd(2) = loadStart(2) + pieceEnds(pieceIndex) * (loadEnd(2) - loadStart(2)) / loadLength
                    ReDim pieceDirection(0 To 3)
                    geom.InitVect(pieceDirection, pieceEnd(0) - pieceStart(0), pieceEnd(1) - pieceStart(1), pieceEnd(2) - pieceStart(2))

                    ' a bar running against the load is taken from its end
                    reversed = False
                    ' A bar pointing against the load has its end points swapped. The assignments
                    ' read the bar arrays again rather than swapping in place, so repeating them
                    ' for each piece gives the same result, and all pieces share the load's
                    ' direction.
                    dotProduct = geom.scalar_prod(pieceDirection, barDirection)
                    If dotProduct < 0.0# Then
                        reversed = True
                        barStart(0) = ExchangeBridge.Lengths(barIndex)
                        barStart(1) = ExchangeBridge.MemberEndY(barIndex)
                        barStart(2) = ExchangeBridge.Heights(barIndex)
                        barEnd(0) = ExchangeBridge.MemberX(barIndex)
                        barEnd(1) = ExchangeBridge.MemberY(barIndex)
                        barEnd(2) = ExchangeBridge.MemberZ(barIndex)
                    End If

                    ' The four containment tests decide how the bar and the piece overlap.
                    barStartOnPiece = geom.test_point_on_segment(pieceStart, pieceEnd, barStart, Tolerance)
                    barEndOnPiece = geom.test_point_on_segment(pieceStart, pieceEnd, barEnd, Tolerance)
                    pieceStartOnBar = geom.test_point_on_segment(barStart, barEnd, pieceStart, Tolerance)
                    pieceEndOnBar = geom.test_point_on_segment(barStart, barEnd, pieceEnd, Tolerance)
                    pieceLength = pieceEnds(pieceIndex) - pieceStarts(pieceIndex)

                    startToPieceStart = geom.PointsDistance(barStart, pieceStart)
                    startToPieceEnd = geom.PointsDistance(barStart, pieceEnd)
                    endToPieceStart = geom.PointsDistance(barEnd, pieceStart)
                    endToPieceEnd = geom.PointsDistance(barEnd, pieceEnd)
                    ' Distances under Tolerance are snapped to zero so the tests below can treat
                    ' those points as coincident.
                    If startToPieceStart < Tolerance Then startToPieceStart = 0.0#
                    If startToPieceEnd < Tolerance Then startToPieceEnd = 0.0#
                    If endToPieceStart < Tolerance Then endToPieceStart = 0.0#
                    If endToPieceEnd < Tolerance Then endToPieceEnd = 0.0#

                    addSegment = False
                    ' The piece starts on the bar and not at its end. Either the whole piece lies
                    ' on the bar and is removed, or the bar ends inside the piece and the piece
                    ' start moves to the bar end.
                    If pieceStartOnBar Then
                        startDistance = geom.PointsDistance(loadStart, pieceStart)
                        If endToPieceStart > 0.0# Then
                            If pieceEndOnBar Then
                                addSegment = True
                                endDistance = geom.PointsDistance(loadStart, pieceEnd)
                                removePiece = True
                            ElseIf barEndOnPiece Then
                                addSegment = True
                                endDistance = geom.PointsDistance(loadStart, barEnd)
                                pieceStarts(pieceIndex) = endDistance
                            End If
                        End If
                    Else
                        ' The piece starts before the bar, so the bar start is the first covered
                        ' distance.
                        startDistance = geom.PointsDistance(loadStart, barStart)
                        endDistance = geom.PointsDistance(loadStart, pieceEnd)
                        ' The bar lies strictly inside the piece, which is split. With a load from
                        ' 0 to 10 and a bar from 3 to 5, the segment is 3..5, the piece becomes
                        ' 0..3, and a new piece 5..10 is appended.
                        If barStartOnPiece And barEndOnPiece And Not pieceEndOnBar Then
                            addSegment = True
                            endDistance = geom.PointsDistance(loadStart, barEnd)
                            pieceCount = pieceCount + 1
                            ReDim Preserve pieceStarts(pieceCount)
                            ReDim Preserve pieceEnds(pieceCount)
                            pieceEnds(pieceCount - 1) = pieceEnds(pieceIndex)
                            pieceEnds(pieceIndex) = startDistance
                            pieceStarts(pieceCount - 1) = endDistance
                        ElseIf barStartOnPiece And pieceEndOnBar And startToPieceEnd > 0.0# Then
                            addSegment = True
                            pieceEnds(pieceIndex) = startDistance
                        End If
                    End If

                    ' Records one segment; its index is segmentCount-1, and ReDim Preserve keeps a
                    ' spare slot.
                    If addSegment Then
                        segmentCount = segmentCount + 1
                        ReDim Preserve barIndices(segmentCount)
                        ReDim Preserve barNumbers(segmentCount)
                        ReDim Preserve reversedFlags(segmentCount)
                        ReDim Preserve startDistances(segmentCount)
                        ReDim Preserve endDistances(segmentCount)
                        barIndices(segmentCount - 1) = barIndex
                        barNumbers(segmentCount - 1) = ExchangeBridge.ElementNumbers(barIndex)
                        reversedFlags(segmentCount - 1) = reversed
                        startDistances(segmentCount - 1) = startDistance
                        endDistances(segmentCount - 1) = endDistance
                    End If

                    ' A piece shorter than Tolerance after trimming is dropped as a sliver.
                    If Not removePiece Then
                        remainingLength = pieceEnds(pieceIndex) - pieceStarts(pieceIndex)
                        If remainingLength < Tolerance Then
                            removePiece = True
                        End If
                    End If

                    ' Later pieces shift left, and pieceIndex is decremented so the following
                    ' increment revisits the slot that now holds the next piece.
                    If removePiece Then
                        For shiftIndex = pieceIndex + 1 To pieceCount - 1
                            pieceStarts(shiftIndex - 1) = pieceStarts(shiftIndex)
                            pieceEnds(shiftIndex - 1) = pieceEnds(shiftIndex)
                        Next
                        pieceCount = pieceCount - 1
                        pieceIndex = pieceIndex - 1
                    End If

                    pieceIndex = pieceIndex + 1
                Loop
            Next

            ' the pieces that lie on no bar become linear loads
            For pieceIndex = 0 To pieceCount - 1
                ' Each piece left on no bar becomes a free linear load, with values interpolated
                ' between the load's start and end values.
                lineLength = geom.PointsDistance(loadStart, loadEnd)
                pieceStart(0) = Interpolate(lineLength, pieceStarts(pieceIndex), loadStart(0), loadEnd(0))
                pieceStart(1) = Interpolate(lineLength, pieceStarts(pieceIndex), loadStart(1), loadEnd(1))
                pieceStart(2) = Interpolate(lineLength, pieceStarts(pieceIndex), loadStart(2), loadEnd(2))
                pieceEnd(0) = Interpolate(lineLength, pieceEnds(pieceIndex), loadStart(0), loadEnd(0))
                pieceEnd(1) = Interpolate(lineLength, pieceEnds(pieceIndex), loadStart(1), loadEnd(1))
                pieceEnd(2) = Interpolate(lineLength, pieceEnds(pieceIndex), loadStart(2), loadEnd(2))
                segmentLength = geom.PointsDistance(pieceStart, pieceEnd)

                ' Pieces of 0.01 or shorter produce no record.
                If segmentLength > 0.01 Then
                    recordIndex = simpleCase.Records.New(IRobotLoadRecordType.I_LRT_LINEAR_3D)
                    linearRecord = simpleCase.Records.Get(recordIndex)
                    linearRecord.Objects.Add( _
                           ExchangeBridge.RobotStructure.Selections.CreateFull( _
                               IRobotObjectType.I_OT_GEOMETRY))

                    If linearRecord IsNot Nothing Then
                        ExchangeBridge.Loads.Add(linearRecord.UniqueId)
                        ExchangeBridge.ObjectRuids.Add(linearRecord.UniqueId)

                        linearRecord.SetPoint(1, pieceStart(0), pieceStart(1), pieceStart(2))
                        linearRecord.SetPoint(2, pieceEnd(0), pieceEnd(1), pieceEnd(2))

                        ' Each start value is interpolated at the piece start and each end value
                        ' at the piece end. With Force1.Z -2, Force2.Z -6 and a length of 10, a
                        ' piece from 5 to 10 gets -4 and -6.
                        value = Interpolate(lineLength, pieceStarts(pieceIndex), load.Force1.X * ForceFactor * FeetToMeters / FeetToMeters, load.Force2.X * ForceFactor * FeetToMeters / FeetToMeters)
                        linearRecord.SetValue(0, value)
                        value = Interpolate(lineLength, pieceStarts(pieceIndex), load.Force1.Y * ForceFactor * FeetToMeters / FeetToMeters, load.Force2.Y * ForceFactor * FeetToMeters / FeetToMeters)
                        linearRecord.SetValue(1, value)
                        value = Interpolate(lineLength, pieceStarts(pieceIndex), load.Force1.Z * ForceFactor * FeetToMeters / FeetToMeters, load.Force2.Z * ForceFactor * FeetToMeters / FeetToMeters)
                        linearRecord.SetValue(2, value)
                        value = Interpolate(lineLength, pieceStarts(pieceIndex), load.Moment1.X * ForceFactor * FeetToMeters, load.Moment2.X * ForceFactor * FeetToMeters)
                        linearRecord.SetValue(3, value)
                        value = Interpolate(lineLength, pieceStarts(pieceIndex), load.Moment1.Y * ForceFactor * FeetToMeters, load.Moment2.Y * ForceFactor * FeetToMeters)
                        linearRecord.SetValue(4, value)
                        value = Interpolate(lineLength, pieceStarts(pieceIndex), load.Moment1.Z * ForceFactor * FeetToMeters, load.Moment2.Z * ForceFactor * FeetToMeters)
                        linearRecord.SetValue(5, value)
                        value = Interpolate(lineLength, pieceEnds(pieceIndex), load.Force1.X * ForceFactor * FeetToMeters / FeetToMeters, load.Force2.X * ForceFactor * FeetToMeters / FeetToMeters)
                        linearRecord.SetValue(6, value)
                        value = Interpolate(lineLength, pieceEnds(pieceIndex), load.Force1.Y * ForceFactor * FeetToMeters / FeetToMeters, load.Force2.Y * ForceFactor * FeetToMeters / FeetToMeters)
                        linearRecord.SetValue(7, value)
                        value = Interpolate(lineLength, pieceEnds(pieceIndex), load.Force1.Z * ForceFactor * FeetToMeters / FeetToMeters, load.Force2.Z * ForceFactor * FeetToMeters / FeetToMeters)
                        linearRecord.SetValue(8, value)
                        value = Interpolate(lineLength, pieceEnds(pieceIndex), load.Moment1.X * ForceFactor * FeetToMeters, load.Moment2.X * ForceFactor * FeetToMeters)
                        linearRecord.SetValue(9, value)
                        value = Interpolate(lineLength, pieceEnds(pieceIndex), load.Moment1.Y * ForceFactor * FeetToMeters, load.Moment2.Y * ForceFactor * FeetToMeters)
                        linearRecord.SetValue(10, value)
                        value = Interpolate(lineLength, pieceEnds(pieceIndex), load.Moment1.Z * ForceFactor * FeetToMeters, load.Moment2.Z * ForceFactor * FeetToMeters)
                        linearRecord.SetValue(11, value)
                    End If
                End If
            Next

            ' the pieces on bars become trapezoidal bar loads
            For segmentIndex = 0 To segmentCount - 1
                ' Each segment becomes a trapezoidal load on its bar. Its record id is registered
                ' before the values are set.
                trapezoidRecordIndex = simpleCase.Records.New(IRobotLoadRecordType.I_LRT_BAR_TRAPEZOIDALE)
                trapezoidRecord = simpleCase.Records.Get(trapezoidRecordIndex)
                ExchangeBridge.Loads.Add(trapezoidRecord.UniqueId)
                ExchangeBridge.ObjectRuids.Add(trapezoidRecord.UniqueId)
                trapezoidRecord.Objects.FromText(Format(barNumbers(segmentIndex), ""))

                segmentBar = barIndices(segmentIndex)
                ReDim barStartPoint(0 To 3)
                ReDim barEndPoint(0 To 3)
                geom.InitPoint(barStartPoint, ExchangeBridge.MemberX(segmentBar), ExchangeBridge.MemberY(segmentBar), ExchangeBridge.MemberZ(segmentBar))
                geom.InitPoint(barEndPoint, ExchangeBridge.Lengths(segmentBar), ExchangeBridge.MemberEndY(segmentBar), ExchangeBridge.Heights(segmentBar))
                ' If the bar start lies before the load start, its distance is negated so that
                ' positions become relative to the bar start. For a load from 0 to 10 and a bar
                ' from -2 to 4, the distances are 2 and 12 ≥ 10, so -2 is used and segment 0..4
                ' maps to 2..6; a bar starting at 3 keeps 3, so segment 3..5 maps to 0..2.
                loadStartToBarStart = geom.PointsDistance(loadStart, barStartPoint)
                loadEndToBarStart = geom.PointsDistance(loadEnd, barStartPoint)
                If loadStartToBarStart < loadEndToBarStart And loadEndToBarStart >= loadLength Then
                    loadStartToBarStart = -loadStartToBarStart
                End If

                startDistance = Math.Abs(startDistances(segmentIndex) - loadStartToBarStart)
                endDistance = Math.Abs(endDistances(segmentIndex) - loadStartToBarStart)

                forceOffset = 0
                positionOffset = 0
                ' Reversed bars use the same slot swap as SetBarTrapezoidalLoad.
                If reversedFlags(segmentIndex) Then
                    forceOffset = 3
                    positionOffset = 1
                End If

                If trapezoidRecord IsNot Nothing Then
                    ' Force values are interpolated at distances along the load, while the
                    ' positions written to values 6 and 7 are relative to the bar; no moments are
                    ' exported here.
                    trapezoidRecord.SetValue(0 + forceOffset, Interpolate(loadLength, endDistances(segmentIndex), load.Force1.X * ForceFactor * FeetToMeters / FeetToMeters, load.Force2.X * ForceFactor * FeetToMeters / FeetToMeters))
                    trapezoidRecord.SetValue(1 + forceOffset, Interpolate(loadLength, endDistances(segmentIndex), load.Force1.Y * ForceFactor * FeetToMeters / FeetToMeters, load.Force2.Y * ForceFactor * FeetToMeters / FeetToMeters))
                    trapezoidRecord.SetValue(2 + forceOffset, Interpolate(loadLength, endDistances(segmentIndex), load.Force1.Z * ForceFactor * FeetToMeters / FeetToMeters, load.Force2.Z * ForceFactor * FeetToMeters / FeetToMeters))
                    trapezoidRecord.SetValue(3 - forceOffset, Interpolate(loadLength, startDistances(segmentIndex), load.Force1.X * ForceFactor * FeetToMeters / FeetToMeters, load.Force2.X * ForceFactor * FeetToMeters / FeetToMeters))
                    trapezoidRecord.SetValue(4 - forceOffset, Interpolate(loadLength, startDistances(segmentIndex), load.Force1.Y * ForceFactor * FeetToMeters / FeetToMeters, load.Force2.Y * ForceFactor * FeetToMeters / FeetToMeters))
                    trapezoidRecord.SetValue(5 - forceOffset, Interpolate(loadLength, startDistances(segmentIndex), load.Force1.Z * ForceFactor * FeetToMeters / FeetToMeters, load.Force2.Z * ForceFactor * FeetToMeters / FeetToMeters))
                    trapezoidRecord.SetValue(6 + positionOffset, endDistance)
                    trapezoidRecord.SetValue(7 - positionOffset, startDistance)
                End If
            Next

        End Sub

        ''' <summary>
        ''' Deletes from the active document every collected point load whose flag parameter holds a
        ''' nonzero integer; other element types are left alone.
        ''' </summary>
        Private Sub DeleteExportedPointLoads()
            Dim i As Integer

            For i = 0 To (elementCount - 1)
                Dim currentElement As Autodesk.Revit.DB.Element = SectionLoader.ActiveDocument.Element(elementIds(i))
                If TypeOf currentElement Is PointLoad Then

                    Dim exportedLoad As PointLoad = currentElement
                    Dim hiddenParameter As Parameter = _
                        ExchangeBridge.RevitParameters.GetParameterByEnum(exportedLoad, CType(-1015005, BuiltInParameter))

                    If hiddenParameter IsNot Nothing Then
                        If hiddenParameter.AsInteger Then
                            SectionLoader.ActiveDocument.Delete(exportedLoad)

                        End If
                    End If
                End If

            Next


        End Sub


        ''' <summary>
        ''' Builds one Revit point load from Robot bar forces at one end of a bar for the given
        ''' case, and adds it to createdLoads unless the creation call reports a hosted load.
        ''' </summary>
        Public Sub CreatePointLoadsFromBarForces(ByVal familyInstance As Autodesk.Revit.DB.FamilyInstance, ByVal bar As RobotBar, ByVal barEnd As Integer, _
                                        ByVal targetCase As LoadCase, ByVal caseNumber As Integer, ByVal createdLoads As ElementSet)

            Dim position, sign As Double

            Dim model As AnalyticalModel

            position = 0
            sign = 1.0#

            ' barEnd 0 reads results at relative position 0 with sign +1; any other value reads
            ' them at position 1 with sign -1, so end forces are negated.
            If barEnd <> 0 Then
                position = 1.0#
                sign = -1.0#
            End If

            Dim forceData As RobotBarForceData = ExchangeBridge.RobotStructure.Results.Bars.Forces.Value(bar.Number, caseNumber, position)

            Dim force As New Autodesk.Revit.DB.XYZ(sign * forceData.FX, sign * forceData.FY, sign * forceData.FZ)
            Dim moment As New Autodesk.Revit.DB.XYZ(sign * forceData.MX, sign * forceData.MY, sign * forceData.MZ)


            ' A zero force together with a zero moment creates nothing.
            If force.IsZeroLength _
                And moment.IsZeroLength Then
                Return
            End If

            ' Forces are divided by FeetToMeters; for moments, the divide and multiply by
            ' FeetToMeters cancel, leaving only ForceFactor.
            force = New Autodesk.Revit.DB.XYZ(force.X / FeetToMeters * ForceFactor, force.Y / FeetToMeters * ForceFactor, force.Z / FeetToMeters * ForceFactor)
            moment = New Autodesk.Revit.DB.XYZ(moment.X / FeetToMeters * FeetToMeters * ForceFactor, moment.Y / FeetToMeters * FeetToMeters * ForceFactor, moment.Z / FeetToMeters * FeetToMeters * ForceFactor)
            ' When GetBarTransform returns a transform, both vectors are mapped through it;
            ' otherwise the values are kept as read.
            Dim barTransform As Autodesk.Revit.DB.Transform = SectionLoader.GetBarTransform(bar, familyInstance)
            If barTransform IsNot Nothing Then
                Dim localForce As Autodesk.Revit.DB.XYZ = barTransform.OfVector(force)
                Dim localMoment As Autodesk.Revit.DB.XYZ = barTransform.OfVector(moment)
                force = localForce
                moment = localMoment
            End If

            ' The analytical curve supplies the plane origin, which is its first end point.
            model = familyInstance.GetAnalyticalModel()

            Dim modelCurve As Autodesk.Revit.DB.Curve = model.GetCurve()
            Dim startPoint As Autodesk.Revit.DB.XYZ = modelCurve.EndPoint(0)
            Dim endPoint As Autodesk.Revit.DB.XYZ = modelCurve.EndPoint(1)

            ' The host reference for the chosen end comes from the analytical model.
            Dim hostReference As Autodesk.Revit.DB.Reference = RevitFamilyUtils.GetEndReference(model, barEnd)

            Dim origin As New Autodesk.Revit.DB.XYZ(startPoint.X, startPoint.Y, startPoint.Z)
            Dim xAxis As New Autodesk.Revit.DB.XYZ(1, 0, 0)
            Dim yAxis As New Autodesk.Revit.DB.XYZ(0, 1, 0)
            Dim zAxis As New Autodesk.Revit.DB.XYZ(0, 0, 1)

            ' calculate local devotion
            bar.GetLocalMtx(xAxis.X, xAxis.Y, xAxis.Z, yAxis.X, yAxis.Y, yAxis.Z, zAxis.X, zAxis.Y, zAxis.Z)

            ' The load plane is built from the normalised axes at the curve start, and a sketch
            ' plane for it is created in the active document.
            xAxis = xAxis.Normalize
            yAxis = yAxis.Normalize
            Dim loadPlane As Autodesk.Revit.DB.Plane _
                = SectionLoader.RevitApplication.Create.NewPlane(xAxis, yAxis, origin) ' Plane to map

            Dim sketch As Autodesk.Revit.DB.SketchPlane _
             = SectionLoader.ActiveDocument.Create.NewSketchPlane(loadPlane)

            ' create point load
            Dim loadType As Autodesk.Revit.DB.Structure.PointLoadType = Nothing

            Dim isHosted As Boolean = False

            ' loadType is passed as Nothing and isHosted as False; isHosted is checked again after
            ' the call.
            Dim createdLoad As Autodesk.Revit.DB.Structure.PointLoad = SectionLoader.ActiveDocument.Create.NewPointLoad( _
                hostReference, force, moment, isHosted, loadType, sketch)

            If createdLoad IsNot Nothing Then
                Dim loadParameter As Autodesk.Revit.DB.Parameter
                ' Sets this parameter to the target case id when it is writable; the previous
                ' value is read first.
                loadParameter = ExchangeBridge.RevitParameters.GetParameterByEnum( _
                    createdLoad, CType(-1015000, BuiltInParameter))
                If loadParameter IsNot Nothing Then
                    Dim previousCaseId As Autodesk.Revit.DB.ElementId
                    previousCaseId = loadParameter.AsElementId
                    If Not loadParameter.IsReadOnly Then
                        loadParameter.Set(targetCase.Id)
                    End If
                End If
                ' This flag and the next one are cleared to 0 when they are nonzero and writable.
                loadParameter = ExchangeBridge.RevitParameters.GetParameterByEnum( _
                    createdLoad, CType(-1015001, BuiltInParameter))
                If loadParameter IsNot Nothing Then
                    Dim flagValue As Integer
                    If Not loadParameter.IsReadOnly Then
                        flagValue = loadParameter.AsInteger
                        If flagValue Then
                            loadParameter.Set(0)
                        End If
                    End If
                End If

                loadParameter = ExchangeBridge.RevitParameters.GetParameterByEnum( _
                    createdLoad, CType(-1015002, BuiltInParameter))
                If loadParameter IsNot Nothing Then
                    Dim otherFlagValue As Integer

                    If Not loadParameter.IsReadOnly Then
                        otherFlagValue = loadParameter.AsInteger
                        If otherFlagValue Then
                            loadParameter.Set(0)
                        End If
                    End If

                End If


                ' Only loads for which isHosted is still False after creation are added to the
                ' caller's set.
                If isHosted = False Then
                    createdLoads.Insert(createdLoad)
                End If
            End If
        End Sub

        ' fill a combo box 
        Public Sub PopulateLoadCaseList( _
                ByVal caseList As ComboBox)

            Dim i As Integer

            ' Non-editable and unsorted, so the list keeps the order of the collected ids.
            caseList.DropDownStyle = ComboBoxStyle.DropDownList
            caseList.Sorted = False
            caseList.Items.Clear()

            ' Lists only load case names, skipping combinations and loads; the box stays empty
            ' when no ids have been collected.
            For i = 0 To (elementCount - 1)
                Dim currentElement As Autodesk.Revit.DB.Element = SectionLoader.ActiveDocument.Element(elementIds(i))
                If TypeOf currentElement Is LoadCase Then
                    Dim listedCase As LoadCase = currentElement
                    caseList.Items.Add(listedCase.Name)
                End If
            Next

        End Sub

    End Module
End Namespace
