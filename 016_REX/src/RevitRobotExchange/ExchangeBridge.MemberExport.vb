' Walks a list of Revit element ids and writes their structural content into a Robot structure
' through a shared cache. Boundary conditions become nodes, curtain walls go to a separate
' curtain-wall exporter, and family instances with an analytical model become straight bars,
' footing entries or bars built from their active curves. Counters, member numbers and footing
' arrays are passed ByRef, so the caller gets the totals and per-element results back. The cache
' is applied only after the loop, followed by super-bar renumbering and saving, so the loop's
' nodes and bars reach the structure only then.
Option Compare Text

Imports RobotOM
Imports REX.DRevit2Robot
Imports REX.Geometry
Imports Autodesk.Revit.DB.Structure
Imports REX.Common.Steel.Connections

Namespace RevitRobotExchange
Partial Friend Module ExchangeBridge

    ''' <summary>
    ''' memberNumbers(n) lines up with elementIds(n) and is written only when a straight beam,
    ''' column or brace is added, so other slots keep whatever they held. exportedCount grows for
    ''' each boundary with a point and each instance with an analytical model, and the curtain-wall
    ''' exporter may add to it too.
    ''' </summary>
    Public Sub ExportElements(ByRef exportedCount As Integer, ByRef elementCount As Integer, ByRef elementIds() As Autodesk.Revit.DB.ElementId, ByRef memberNumbers() As Integer, ByRef footingCount As Integer, ByRef footingNodes() As Long, ByRef footingX() As Double, ByRef footingY() As Double, ByRef footingZ() As Double, ByRef footingIds() As Autodesk.Revit.DB.ElementId, ByRef footingNames() As String, ByRef footingValues() As Double, ByRef defaultLabel As String, ByRef concreteLabel As String, ByRef alternateLabel As String)
        Dim analyticalModel As Autodesk.Revit.DB.Structure.AnalyticalModel
        Dim boundary As Autodesk.Revit.DB.BoundaryConditions
        Dim cache As RobotOM.RobotStructureCache
        Dim wall As Autodesk.Revit.DB.Wall
        Dim curve As Autodesk.Revit.DB.Curve
        Dim elem As Autodesk.Revit.DB.Element
        Dim instance As Autodesk.Revit.DB.FamilyInstance
        Dim options As Autodesk.Revit.DB.Options
        Dim elementSet As Autodesk.Revit.DB.ElementSet
        Dim isBeam As Boolean
        Dim isColumn As Boolean
        Dim isBrace As Boolean
        Dim isFooting As Boolean
        Dim badMatrix As Boolean
        Dim barCount As Integer
        Dim objectCount As Integer
        Dim label As String
        Dim materialType As Integer
        Dim memberNumber As Integer
        Dim pointX, pointY, pointZ As Double
        Dim x1, x2 As Double
        Dim y1, y2 As Double
        Dim z1, z2 As Double
        Dim value1, value2, value3, value4, value5, value6 As Double
        ' One set of Fine-detail geometry options is shared by the curtain-wall exporter,
        ' AddMember and ExportCurveBars.
        options = RevitSections.SectionLoader.RevitApplication.Create.NewGeometryOptions
        options.DetailLevel = Autodesk.Revit.DB.DetailLevels.Fine
        ' The cache collects nodes and bars for the whole run and is applied once, after the loop.
        cache = RobotStructure.CreateCache

        ' The progress count matches elementCount here and is set back to 0 once the loop ends.
        ProgressState.ProgressContext.SetProgressCount(elementCount)

        For n As Integer = 0 To elementCount - 1
            ' If the id resolves to Nothing, no TypeOf test below matches and analyticalModel
            ' stays Nothing, so the element is skipped.
            elem = RevitSections.SectionLoader.ActiveDocument.Element(elementIds(n))
            CurrentElement = elem
            If Not elem Is Nothing Then
                If Not elem.Category Is Nothing Then ProgressState.ProgressContext.ReportProgress(Localization.LocalizedStrings.ProgCreateElem() & ": " & Format(exportedCount + 1) & " (" & Format(n + 1) & "/" & Format(elementCount) & ") - " & elem.Category.Name, elem.Id.IntegerValue, True)
            End If
            ' Per-element state is cleared on each pass so flags and the analytical model from the
            ' previous element can't carry over. Because analyticalModel stays Nothing for
            ' boundaries and walls, they skip the member export block.
            instance = Nothing
            analyticalModel = Nothing
            boundary = Nothing
            elementSet = Nothing
            isBeam = False
            isColumn = False
            isBrace = False
            isFooting = False
            If TypeOf elem Is Autodesk.Revit.DB.BoundaryConditions Then
                boundary = elem
                If TryGetPoint(boundary, pointX, pointY, pointZ) = True Then
                    exportedCount = exportedCount + 1
                    ' EnsureNodeExist returns the node index, and NodeCount is kept as the highest
                    ' index plus one. For example, index 7 with NodeCount 5 makes NodeCount 8,
                    ' while index 3 leaves it at 5.
                    CurrentIndex = cache.EnsureNodeExist(pointX, pointY, pointZ)
                    If NodeCount <= CurrentIndex Then NodeCount = CurrentIndex + 1

                    BoundaryConditionSync.BoundaryConditionRegistry.AddNodeCondition(elem, CurrentIndex, 0)
                End If
            ElseIf TypeOf elem Is Autodesk.Revit.DB.Wall Then
                ' With the Simplified curtain-wall option, wall elements produce nothing in this
                ' loop.
                If SendOptions.CurtainWalls <> clSendOptions.CurtainWallsEnum.Simplified Then
                    If RevitFamilyTools.RevitFamilyUtils.IsCurtainWall(elem) Then
                        wall = elem
                        BarSyncHost.CurtainWallRegistry.ExportCurtainWall(wall, exportedCount, barCount, objectCount, cache, options, concreteLabel, defaultLabel, alternateLabel)
                    End If
                End If
            ElseIf TypeOf elem Is Autodesk.Revit.DB.FamilyInstance Then
                instance = elem
                analyticalModel = instance.GetAnalyticalModel
                If instance.StructuralType = Autodesk.Revit.DB.Structure.StructuralType.Beam Then
                    isBeam = True
                End If
                If instance.StructuralType = Autodesk.Revit.DB.Structure.StructuralType.Column Then
                    isColumn = True
                End If
                If instance.StructuralType = Autodesk.Revit.DB.Structure.StructuralType.Brace Then
                    isBrace = True
                End If
                If instance.StructuralType = Autodesk.Revit.DB.Structure.StructuralType.Footing Then
                    isFooting = True
                End If
                ' ID parameters are reset only when there is no filter or the entire project is
                ' being sent.
                If Filter.NoFilter Or SendOptions.Selection = clSendOptions.SelectionEnum.EntireProject Then
                    RevitParameters.ResetIDParameters(elem)
                End If
            End If
            If Not (analyticalModel Is Nothing) Then
                exportedCount = exportedCount + 1
                ' The material type picks the label: concrete types get concreteLabel, type 3 gets
                ' alternateLabel, and any other type gets defaultLabel.
                materialType = RevitRobotMaterials.MaterialLibrary.GetMaterialType(instance)

                If RevitRobotMaterials.MaterialLibrary.IsConcreteType(materialType) = True Then
                    label = concreteLabel
                ElseIf materialType = 3 Then
                    label = alternateLabel
                Else
                    label = defaultLabel
                End If

                ' Single-point analytical models only matter for footings. A single-point instance
                ' of any other type is counted but adds nothing.
                If analyticalModel.IsSinglePoint = True Then
                    If TryGetAnalyticalPoint(analyticalModel, pointX, pointY, pointZ) Then
                        If isFooting = True Then
                            AddFootingMember(instance, cache, pointX, pointY, pointZ, footingCount, footingNodes, footingX, footingY, footingZ, footingIds, footingNames, footingValues)
                        End If
                    End If
                ElseIf isBeam Or isColumn Or isBrace Then
                    curve = RevitFamilyTools.RevitFamilyUtils.GetAnalyticalCurve(analyticalModel)
                    If Not (curve Is Nothing) Then
                        ' A curve that is not a Line is still accepted when tessellating it gives
                        ' exactly two points. Otherwise it is cleared, so the member falls through
                        ' to the active-curve export or to the warning.
                        If Not (TypeOf curve Is Autodesk.Revit.DB.Line) Then
                            If curve.Tessellate.Count <> 2 Then
                                curve = Nothing
                            End If
                        End If
                    End If

                    If Not curve Is Nothing Then

                        ' TransformCurve supplies both end coordinates and six further values.
                        ' badMatrix is not consulted after this call.
                        TransformCurve(curve, badMatrix, x1, y1, z1, x2, y2, z2, value1, value2, value3, value4, value5, value6)

                        If isFooting = True Then
                            AddFootingMember(instance, cache, x1, y1, z1, footingCount, footingNodes, footingX, footingY, footingZ, footingIds, footingNames, footingValues)
                        End If


                        If isBeam Or isColumn Or isBrace Then
                            Dim reversed As Boolean = False

                            ' A column whose reversed parameter is nonzero has its end points
                            ' swapped, so the bar runs from the second end to the first. The
                            ' reversed flag is also passed to AddMember.
                            If isColumn = True Then
                                Dim reversedParam As Autodesk.Revit.DB.Parameter
                                reversedParam = RevitParameters.GetRMIsReversedParameterByGUID(instance)
                                If Not reversedParam Is Nothing Then
                                    If reversedParam.AsInteger <> 0 Then
                                        reversed = True
                                        Dim temp As Double
                                        temp = x1 : x1 = x2 : x2 = temp
                                        temp = y1 : y1 = y2 : y2 = temp

                                        temp = z1 : z1 = z2 : z2 = temp
                                    End If
                                End If
                            End If

                            ' AddMember hands the new member number back through memberNumber, and
                            ' it is stored at the same index as the element id.
                            AddMember(instance, x1, y1, z1, x2, y2, z2, analyticalModel, options, "", materialType, label, isColumn, isBeam, isBrace, reversed, cache, barCount, objectCount, memberNumber, Nothing)
                            memberNumbers(n) = memberNumber
                        End If
                    ElseIf Not RevitFamilyTools.RevitFamilyUtils.GetAnalyticalCurveArray(analyticalModel, Autodesk.Revit.DB.Structure.AnalyticalCurveType.ActiveCurves) Is Nothing Then
                        ExportCurveBars(elem, options, materialType, label, RevitFamilyTools.RevitFamilyUtils.GetAnalyticalCurveArray(analyticalModel, Autodesk.Revit.DB.Structure.AnalyticalCurveType.ActiveCurves), cache, barCount, objectCount)
                    Else
                        ' This warning is written only when a beam, column or brace has neither a
                        ' usable curve nor an active curve array.
                        Dim logger As RevitRobotLogging.ErrorLogger
                        logger = ErrorLog
                        logger.WriteEntry(Localization.LocalizedStrings.RSElemId() & ": " & Trim(Str(instance.Id.IntegerValue)) & ". " & Localization.LocalizedStrings.WarnNoModelCurve(), instance.Id.IntegerValue, False, False, True)
                    End If
                ElseIf Not RevitFamilyTools.RevitFamilyUtils.GetAnalyticalCurveArray(analyticalModel, Autodesk.Revit.DB.Structure.AnalyticalCurveType.ActiveCurves) Is Nothing Then
                    ExportCurveBars(elem, options, materialType, label, RevitFamilyTools.RevitFamilyUtils.GetAnalyticalCurveArray(analyticalModel, Autodesk.Revit.DB.Structure.AnalyticalCurveType.ActiveCurves), cache, barCount, objectCount)
                End If
            End If
        Next

        ProgressState.ProgressContext.SetProgressCount(0)

        ' Applying the cache sends the queued nodes and bars in one pass. Renumbering and saving
        ' the super-bar setting come after it, so they act on the finished structure.
        RobotStructure.ApplyCache(cache)
        RevitSuperBars.ChangeUserNumbersToRuids()

        RevitRobotBridge.ParameterSync.SaveSuperBarsSetting()
        options = Nothing
    End Sub

    ''' <summary>
    ''' Super bars are loaded from the project, created in the Robot model, and then saved back to
    ''' the project, in that order.
    ''' </summary>
    Private Sub CreateRobotStructure()
        RevitRobotBridge.ParameterSync.LoadSuperBarsFromProject()
        RobotSuperBars.CreateInRM()
        RevitRobotBridge.ParameterSync.SaveSuperBarsToProject()
    End Sub
End Module
End Namespace
