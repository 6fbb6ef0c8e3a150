' Pushes Revit structural elements into a Robot model: footings become nodes, floors and walls go
' to panel processing, boundary conditions and continuous footings go to element export, and
' members or arbitrary curves become bars between cached nodes. Nodes are created through
' RobotStructureCache.EnsureNodeExist, after which the shared NodeCount is raised to one past the
' returned index, so it tracks the highest node index seen. Results are collected in module-level
' and ReinforcementBridge arrays that grow by one slot per entry, so entry i sits at index i and
' the trailing slot is unused. Material names are adjusted according to the send options before
' sections are registered.
Option Compare Text

Imports Autodesk.Revit.DB
Imports Autodesk.Revit.DB.Structure
Imports RobotOM
Imports REX.DRevit2Robot
Imports RevitRobotLogging
Imports ProgressState
Imports StructuralTypeAssignment
Imports Localization
Imports App.BarAlignment
Imports RevitFamilyTools
Imports RobotSectionMapping
Imports RevitRobotMaterials
Imports RigidLinkLabeling
Imports RebarDesignBridge
Imports RevitSections
Imports App.IdMapping
Imports BarSyncHost

Namespace RevitRobotExchange
Partial Module ExchangeBridge


#Region "Declarations"
#End Region

#Region "Footings"
    ''' <summary>
    ''' Creates the footing node in Robot and puts its data to the given arrays
    ''' </summary>
    Public Sub AddFootingMember(ByVal ElemFamInst As FamilyInstance _
            , ByVal RobCache As RobotStructureCache _
            , ByVal pntXUse As Double, ByVal pntYUse As Double, ByVal pntZUse As Double _
            , ByRef fcount As Integer _
            , ByRef farr() As Long, ByRef xpos() As Double, ByRef ypos() As Double, ByRef zpos() As Double _
            , ByRef elcoll() As ElementId _
            , ByRef famarr() As String, ByRef redrarr() As Double)

        ' Nested family instances (those with a SuperComponent) are skipped, so only the top-level
        ' instance produces a footing node.
        If Not ElemFamInst.SuperComponent Is Nothing Then
            Exit Sub
        End If
        ' The radius is read in Revit feet and converted; a zero or negative result adds no node
        ' and no array entries and leaves fcount unchanged.
        Dim curRad As Double = RevitParameters.GetFootingRadius(ElemFamInst) * FeetToMeters

        If curRad > 0 Then

            CurrentIndex = RobCache.EnsureNodeExist(pntXUse, pntYUse, pntZUse)

            ' Keeps NodeCount one past the highest node index seen: if the cache returns index 7
            ' while NodeCount is 5, NodeCount becomes 8, and a lower index leaves it untouched.
            If NodeCount <= CurrentIndex Then
                NodeCount = CurrentIndex + 1
            End If

            ' Each array is regrown to fcount + 1 slots and the new footing is written at fcount -
            ' 1, so after three footings the arrays have four slots and slots 0 to 2 hold data.
            ' All seven ByRef arrays are indexed together and must stay in step.
            fcount = fcount + 1
            ReDim Preserve farr(0 To fcount)
            ReDim Preserve elcoll(0 To fcount)
            ReDim Preserve famarr(0 To fcount)
            ReDim Preserve xpos(0 To fcount)
            ReDim Preserve ypos(0 To fcount)
            ReDim Preserve zpos(0 To fcount)
            ReDim Preserve redrarr(0 To fcount)

            farr(fcount - 1) = CurrentIndex
            elcoll(fcount - 1) = ElemFamInst.Id
            famarr(fcount - 1) = GetFamilyName(ElemFamInst)
            redrarr(fcount - 1) = curRad

            xpos(fcount - 1) = pntXUse
            ypos(fcount - 1) = pntYUse
            zpos(fcount - 1) = pntZUse
            ' Reinforced footings are also recorded in ReinforcementBridge's id and node lists
            ' with the same grow-then-write-at-count-minus-one pattern, keeping _footIds and
            ' _footNumbers aligned.
            If ReinforcementBridge.IsFootReinforced(ElemFamInst) Then
                ReinforcementBridge._footCount += 1
                ReDim Preserve ReinforcementBridge._footIds(0 To ReinforcementBridge._footCount)
                ReinforcementBridge._footIds(ReinforcementBridge._footCount - 1) = ElemFamInst.Id
                ReDim Preserve ReinforcementBridge._footNumbers(0 To ReinforcementBridge._footCount)
                ReinforcementBridge._footNumbers(ReinforcementBridge._footCount - 1) = CurrentIndex
            End If

        End If

    End Sub

#End Region

#Region "Process Elements"

    ''' <summary>
    ''' Exports floors, walls, openings, continuous footings and boundary conditions of the given elements
    ''' </summary>
    Public Sub ExportElements(ByRef exportedCount As Integer, ByRef elemCount As Integer, ByRef elemIds() As ElementId, ByRef objNumbers() As Integer, ByRef groupLabel As String)
        Dim analModel As AnalyticalModel
        Dim floorarea As Double
        Dim boundary As BoundaryConditions
        Dim footingElem As ContFooting
        Dim elem As Element
        Dim floorElem As Floor
        Dim elemIndex As Integer
        Dim isOpening As Boolean = False
        Dim objNumber As Integer
        Dim prm As Parameter
        Dim floorvolume As Double
        Dim wallElem As Wall
        Dim curtreato As Boolean
        Dim boundaryCurves As CurveArray
        Dim curveIndex As Integer
        Dim slabObjNumber As Integer

        ' Not binds tighter than And, so this reads as (not NoFilter) and current selection; only
        ' then is objNumbers sized to elemCount + 1 slots, so every elemIndex written later is in
        ' range.
        If Not Filter.NoFilter And SendOptions.Selection = clSendOptions.SelectionEnum.CurrentSelection Then
            ReDim Preserve objNumbers(elemCount)
        End If
        ProgressContext.SetProgressTotal(elemCount)

        ' elemIds is read for indices 0 to elemCount - 1, so elemCount must not exceed its length.
        For elemIndex = 0 To elemCount - 1
            elem = SectionLoader.ActiveDocument.Element(elemIds(elemIndex))
            CurrentElement = elem
            ' Progress text is shown only for elements that have a category; the counter displays
            ' exportedCount + 1 because the count is incremented only after the element qualifies.
            If elem IsNot Nothing AndAlso elem.Category IsNot Nothing Then
                ProgressContext.ShowProgress(LocalizedStrings.ProgExportElem & ": " & Format(exportedCount + 1, "") & " (" & Format(elemIndex + 1, "") & "/" & Format(elemCount, "") & ") - " & elem.Category.Name, elem.Id.IntegerValue, True)
            End If

            ' Per-element state and the shared BarRotation are reset on each pass so values from
            ' the previous element cannot leak into the type checks below.
            floorElem = Nothing
            wallElem = Nothing
            footingElem = Nothing
            boundary = Nothing
            analModel = Nothing
            isOpening = False
            BarRotation = 0

            If TypeOf elem Is Floor Then
                floorElem = DirectCast(elem, Floor)
                analModel = floorElem.GetAnalyticalModel()
                ' When no thickness is reported, it is derived as volume divided by area from the
                ' element parameters: a volume of 10 and an area of 20 give 0.5 ft before
                ' conversion. A missing or zero area leaves the thickness at zero.
                PanelThickness = RevitFamilyUtils.GetFloorThickness(floorElem)
                If PanelThickness = 0 Then
                    floorvolume = 0
                    prm = RevitParameters.GetParameterByDefinitionName(floorElem, "Volume")
                    If Not prm Is Nothing Then
                        floorvolume = prm.AsDouble
                    End If
                    floorarea = 0
                    prm = RevitParameters.GetParameterByDefinitionName(floorElem, "Area")
                    If Not prm Is Nothing Then
                        floorarea = prm.AsDouble
                    End If
                    If floorarea <> 0 Then PanelThickness = floorvolume / floorarea
                End If
                ThicknessLabelName = GetElementLabel()
                ' The conversion to meters happens after the label is taken, so GetElementLabel
                ' sees whatever PanelThickness holds at that moment.
                PanelThickness = PanelThickness * FeetToMeters
                GroupName = groupLabel
                ' ID parameters are reset only for unfiltered or whole-project sends.
                If Filter.NoFilter Or SendOptions.Selection = clSendOptions.SelectionEnum.EntireProject Then
                    RevitParameters.ResetIDParameters(elem)
                End If
            ElseIf TypeOf elem Is Wall Then
                wallElem = DirectCast(elem, Wall)
                curtreato = False
                ' In detailed mode, curtain walls are registered and get no analytical model here,
                ' so this loop neither counts nor exports them.
                If SendOptions.CurtainWalls = clSendOptions.CurtainWallsEnum.Detailed AndAlso RevitFamilyUtils.IsCurtainWall(wallElem) Then
                    curtreato = True
                End If
                If curtreato Then
                    CurtainWallRegistry.RegisterCurtainWall(wallElem)
                Else
                    analModel = wallElem.GetAnalyticalModel()
                    PanelThickness = RevitFamilyUtils.GetWallThickness(wallElem)
                    ' The wall width is the fallback when the thickness lookup returns zero.
                    If PanelThickness = 0 Then
                        PanelThickness = wallElem.Width
                    End If
                    ThicknessLabelName = GetElementLabel()
                    PanelThickness = PanelThickness * FeetToMeters
                    GroupName = groupLabel
                    If Filter.NoFilter Or SendOptions.Selection = clSendOptions.SelectionEnum.EntireProject Then
                        RevitParameters.ResetIDParameters(elem)
                    End If
                End If
            ElseIf TypeOf elem Is Opening Then
                isOpening = True
            ElseIf TypeOf elem Is ContFooting Then
                footingElem = DirectCast(elem, ContFooting)
                analModel = footingElem.GetAnalyticalModel()
            ElseIf TypeOf elem Is BoundaryConditions Then
                boundary = DirectCast(elem, BoundaryConditions)
            End If

            ' Only elements with an analytical model, openings, or boundary conditions are counted
            ' in exportedCount; elements of other types pass through untouched.
            If analModel IsNot Nothing Or isOpening Or boundary IsNot Nothing Then
                exportedCount = exportedCount + 1
                ' objNumber is reset to zero for every element, so it stays zero unless
                ' ProcessPanel sets it, and only positive values are paired with the element id
                ' and stored.
                objNumber = 0
                If isOpening Then
                ElseIf boundary IsNot Nothing Then
                    ' The boundary curves are copied into a new CurveArray and exported together
                    ' with the boundary's host element.
                    boundaryCurves = New CurveArray()
                    For curveIndex = 0 To boundary.NumCurves - 1
                        boundaryCurves.Append(boundary.Curve(curveIndex))
                    Next
                    ExportElement(elem, boundaryCurves, boundary.HostElement, boundary)
                ElseIf TypeOf elem Is Floor Then
                    ProcessPanel(elem, RevitFamilyUtils.GetAnalyticalCurveArray(analModel, CType(3, AnalyticalCurveType)), objNumber, False)
                    ' For a reinforced slab, the Robot object number found for objNumber is stored
                    ' beside the element id in ReinforcementBridge, with the arrays again one slot
                    ' larger than the count.
                    If ReinforcementBridge.IsSlabReinforced(floorElem) Then
                        ReinforcementBridge._slabCount += 1
                        ReDim Preserve ReinforcementBridge._slabIds(ReinforcementBridge._slabCount)
                        ReinforcementBridge._slabIds(ReinforcementBridge._slabCount - 1) = elem.Id
                        ReDim Preserve ReinforcementBridge._slabNumbers(ReinforcementBridge._slabCount)
                        slabObjNumber = ObjectServer.FindWithId(objNumber)
                        ReinforcementBridge._slabNumbers(ReinforcementBridge._slabCount - 1) = slabObjNumber
                    End If
                ElseIf TypeOf elem Is Wall Then
                    ProcessPanel(elem, RevitFamilyUtils.GetAnalyticalCurveArray(analModel, CType(3, AnalyticalCurveType)), objNumber, False)
                ElseIf footingElem IsNot Nothing Then
                    ExportElement(elem, RevitFamilyUtils.GetAnalyticalCurveArray(analModel, CType(3, AnalyticalCurveType)), Nothing, Nothing)
                End If
                If objNumber > 0 Then
                    BarElementMap.TryAddPair(objNumber, elem.Id.IntegerValue)
                End If
                ' This is the same condition that sized objNumbers, so writes here stay within the
                ' array; elements that do not qualify keep their earlier slot value.
                If Not Filter.NoFilter And SendOptions.Selection = clSendOptions.SelectionEnum.CurrentSelection Then
                    objNumbers(elemIndex) = objNumber
                End If
            End If
        Next

        ' Clearing the total ends the progress display for this pass.
        ProgressContext.SetProgressTotal(0)
    End Sub

#End Region

#Region "Materials"

    ''' <summary>
    ''' In default-material mode nothing changes. Otherwise the instance material is resolved by the
    ''' match or create rule, and materialName is overwritten only when that produces a non-empty
    ''' name, so the caller's value remains as a fallback.
    ''' </summary>
    Private Sub ApplyMaterialName(ByRef materialName As String, ByVal materialType As Integer, ByVal famInst As FamilyInstance, ByVal geomOptions As Options)
        If SendOptions.Materials <> clSendOptions.MaterialsEnum.MaterialsDefault Then
            Dim mat As Material = MaterialLibrary.GetInstanceMaterial(famInst, geomOptions)
            If mat IsNot Nothing Then
                Dim matName As String = ""
                If SendOptions.Materials = clSendOptions.MaterialsEnum.MaterialsMatch Then
                    matName = MaterialLibrary.ResolveMatchingName(mat, materialType)
                ElseIf SendOptions.Materials = clSendOptions.MaterialsEnum.MaterialsCreate Then
                    matName = MaterialLibrary.ResolveMaterialName(mat, materialType)
                End If
                If matName <> "" Then
                    materialName = matName
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' Looks the material up by name and type, then falls back to the project default for concrete,
    ''' steel or aluminium when default mode is on, the material is not found, or the name resolves
    ''' empty. A type that is none of these three yields an empty string.
    ''' </summary>
    Public Function ResolveMaterialName(ByVal materialName As String, ByVal materialType As Integer) As String
        Dim result As String = ""
        Dim useDefault As Boolean = True
        If SendOptions.Materials <> clSendOptions.MaterialsEnum.MaterialsDefault Then
            useDefault = False
            Dim mat As Material = MaterialLibrary.FindMaterial(materialName, materialType)
            If mat IsNot Nothing Then
                If SendOptions.Materials = clSendOptions.MaterialsEnum.MaterialsMatch Then
                    result = MaterialLibrary.ResolveMatchingName(mat, materialType)
                ElseIf SendOptions.Materials = clSendOptions.MaterialsEnum.MaterialsCreate Then
                    result = MaterialLibrary.ResolveMaterialName(mat, materialType)
                End If
                If result = "" Then
                    useDefault = True
                End If
            Else
                useDefault = True
            End If
        End If
        If useDefault Then
            If MaterialLibrary.IsConcreteType(materialType) Then
                result = ProjectPreferences.Materials.GetDefault(IRobotMaterialType.I_MT_CONCRETE)
            ElseIf MaterialLibrary.IsSteelType(materialType) Then
                result = ProjectPreferences.Materials.GetDefault(IRobotMaterialType.I_MT_STEEL)
            ElseIf MaterialLibrary.IsAluminiumType(materialType) Then
                result = ProjectPreferences.Materials.GetDefault(IRobotMaterialType.I_MT_ALUMINIUM)
            End If
        End If
        Return result
    End Function

#End Region

#Region "Bars"

    ''' <summary>
    ''' Creates Robot bars along the tessellated curves of an element
    ''' </summary>
    Public Sub ExportCurveBars(ByVal elem As Element, ByVal geomOptions As Options, ByRef materialType As Integer, ByRef materialName As String, ByVal curves As CurveArray, ByVal robCache As RobotStructureCache, ByRef startNode As Integer, ByRef endNode As Integer)
        ' Each curve is tessellated and every consecutive point pair becomes one bar, so a curve
        ' tessellated into 5 points yields 4 bars. Bar numbers come from incrementing the shared
        ' BarCount, and startNode and endNode are left holding the nodes of the last segment
        ' created.
        Dim crv As Curve
        Dim famInst As FamilyInstance
        Dim curveIndex As Integer
        Dim barList As New Collection()
        famInst = Nothing
        If TypeOf elem Is FamilyInstance Then
            famInst = DirectCast(elem, FamilyInstance)
            ' The material name is adjusted only for family instances; other elements keep the
            ' passed materialName.
            ApplyMaterialName(materialName, materialType, famInst, geomOptions)
        End If

        Dim endX As Double, startX As Double, endY As Double, startY As Double, endZ As Double, startZ As Double
        Dim pts As List(Of XYZ)
        Dim pointIndex As Integer, pointCount As Integer
        Dim familyName As String

        For curveIndex = 0 To curves.Size - 1
            crv = curves.Item(curveIndex)
            If crv IsNot Nothing Then
                pts = RevitFamilyUtils.ToPointList(crv.Tessellate())
                If pts IsNot Nothing Then
                    pointCount = pts.Count
                    For pointIndex = 1 To pointCount - 1
                        ' Both ends are converted to Robot coordinates before the node lookup, so
                        ' adjacent segments sharing a point resolve to the same cached node.
                        clTransform.Instance.PointRST2RSA(pts(pointIndex - 1), startX, startY, startZ)
                        clTransform.Instance.PointRST2RSA(pts(pointIndex), endX, endY, endZ)
                        CurrentIndex = robCache.EnsureNodeExist(startX, startY, startZ)
                        If NodeCount <= CurrentIndex Then
                            NodeCount = CurrentIndex + 1
                        End If
                        startNode = CurrentIndex
                        CurrentIndex = robCache.EnsureNodeExist(endX, endY, endZ)
                        If NodeCount <= CurrentIndex Then
                            NodeCount = CurrentIndex + 1
                        End If
                        endNode = CurrentIndex
                        BarCount += 1
                        ' A section is registered only for family instances, keyed by the new bar
                        ' number and built from the instance name and, when available, its family
                        ' name.
                        If famInst IsNot Nothing Then
                            familyName = ""
                            If famInst.Symbol IsNot Nothing AndAlso famInst.Symbol.Family IsNot Nothing Then
                                familyName = famInst.Symbol.Family.Name
                            End If
                            SectionMapper.RegisterSectionElement(BarCount, elem.Id, New SectionsCommon.SecRSFullDesc(famInst.Name, familyName), materialType, materialName)
                        End If
                        robCache.AddBar(BarCount, startNode, endNode, "", "", 0)
                        barList.Add(BarCount)
                    Next
                End If
            End If
        Next

        ' The collected bar numbers are attached to the element only when at least one bar was
        ' created.
        If barList.Count > 0 Then
            SectionLoader.AddElementItem(barList, elem)
        End If
        barList = Nothing
    End Sub

    ''' <summary>
    ''' Only column and beam types are mapped; any other structural type leaves the bar's current
    ''' type unchanged.
    ''' </summary>
    Public Sub SetBarStructuralType(ByVal bar As RobotBar, ByVal famInst As FamilyInstance)
        If famInst.StructuralType = StructuralType.Column Then
            bar.StructuralType = IRobotObjectStructuralType.I_OST_COLUMN
        ElseIf famInst.StructuralType = StructuralType.Beam Then
            bar.StructuralType = IRobotObjectStructuralType.I_OST_BEAM
        End If
    End Sub

    ''' <summary>
    ''' structType is ByRef and keeps the caller's value when the bar is neither a column nor a
    ''' beam.
    ''' </summary>
    Public Sub GetStructuralType(ByRef structType As StructuralType, ByVal bar As RobotBar)
        If bar.StructuralType = IRobotObjectStructuralType.I_OST_COLUMN Then
            structType = StructuralType.Column
        ElseIf bar.StructuralType = IRobotObjectStructuralType.I_OST_BEAM Then
            structType = StructuralType.Beam
        End If
    End Sub

    ''' <summary>
    ''' Bars of other structural types are not added to the selector.
    ''' </summary>
    Public Sub RegisterBarByType(ByVal bar As RobotBar, ByVal famInst As FamilyInstance, ByVal typeSelector As StructuralTypeSelector)
        If famInst.StructuralType = StructuralType.Column Then
            typeSelector.AddColumnType(bar.Number)
        ElseIf famInst.StructuralType = StructuralType.Beam Then
            typeSelector.AddBeamType(bar.Number)
        End If
    End Sub

    ''' <summary>
    ''' Compares against the same raw value that SetConstraintObjectType writes, so an object set
    ''' there reports True here and one set by SetOtherObjectType reports False.
    ''' </summary>
    Public Function IsConstraintObject(ByVal robObj As RobotObjObject) As Boolean
        Dim result As Boolean = False
        If robObj.StructuralType = CType(4, IRobotObjectStructuralType) Then
            result = True
        End If
        Return result
    End Function

    Public Sub SetConstraintObjectType(ByVal robObj As RobotObjObject)
        robObj.StructuralType = CType(4, IRobotObjectStructuralType)
    End Sub

    Public Sub SetOtherObjectType(ByVal robObj As RobotObjObject)
        robObj.StructuralType = CType(5, IRobotObjectStructuralType)
    End Sub

    ''' <summary>
    ''' Creates the nodes and the bar of a member in Robot and stores its data
    ''' </summary>
    Public Sub AddMember(ByVal famInst As FamilyInstance, ByVal startX As Double, ByVal startY As Double, ByVal startZ As Double, _
                         ByVal endX As Double, ByVal endY As Double, ByVal endZ As Double, _
                         ByVal analModel As AnalyticalModel, ByVal geomOptions As Options, _
                         ByVal sectionName As String, ByVal materialType As Integer, ByVal materialName As String, _
                         ByVal columnFlag As Integer, ByVal rigidStartFlag As Integer, ByVal rigidEndFlag As Integer, ByVal isReversed As Boolean, _
                         ByVal robCache As RobotStructureCache, ByRef startNode As Integer, ByRef endNode As Integer, ByRef barNumber As Integer, _
                         Optional ByVal mullionElem As Mullion = Nothing)
        ' Both ends are ensured as nodes first, and NodeCount is raised as in the footing path.
        CurrentIndex = robCache.EnsureNodeExist(startX, startY, startZ)
        If NodeCount <= CurrentIndex Then
            NodeCount = CurrentIndex + 1
        End If
        startNode = CurrentIndex
        CurrentIndex = robCache.EnsureNodeExist(endX, endY, endZ)
        If NodeCount <= CurrentIndex Then
            NodeCount = CurrentIndex + 1
        End If
        endNode = CurrentIndex

        Dim familyName As String
        Dim rotation As Double
        Dim isAligned As Boolean
        Dim linkParam As Parameter
        Dim topNode As Integer
        Dim linkPoint As Object
        Dim columnLink As clRigidLinkColumn
        Dim beamLink As clRigidLinkBeam

        ' Identical start and end nodes mean both points resolved to one cached node; this is
        ' logged as a warning, but the bar is still added.
        If endNode = startNode Then
            ErrorLog.WriteWarning(LocalizedStrings.RSElemId & ": " & Trim(Str(famInst.Id.IntegerValue)) & ". " & LocalizedStrings.WarnDegeneratedAnalyticalModel, famInst.Id.IntegerValue)
        End If

        linkParam = Nothing
        ' Column handling takes precedence: when columnFlag is nonzero, the beam link branch is
        ' not considered. The top node is the end node, or the start node when the member is
        ' reversed.
        If columnFlag <> 0 Then
            topNode = endNode
            If isReversed Then
                topNode = startNode
            End If
            If analModel IsNot Nothing Then
                ' A column rigid link is created only with an analytical model and a nonzero value
                ' in this parameter. The point passed is the top end converted back to Revit
                ' coordinates, read late-bound through X, Y and Z.
                linkParam = RevitParameters.GetParameterByEnum(famInst, CType(-1001551, BuiltInParameter))
                If linkParam IsNot Nothing AndAlso linkParam.AsInteger() <> 0 Then
                    columnLink = New clRigidLinkColumn()
                    linkPoint = clTransform.Instance.PointRSA2RST(If(isReversed, startX, endX), If(isReversed, startY, endY), If(isReversed, startZ, endZ))
                    columnLink.SetElem(famInst, topNode, CDbl(linkPoint.X), CDbl(linkPoint.Y), CDbl(linkPoint.Z))
                    RigidLinkLabeler.ColumnLinks.Add(columnLink)
                End If
            End If
        ElseIf (rigidStartFlag Or rigidEndFlag) <> 0 AndAlso analModel IsNot Nothing Then
            linkParam = RevitParameters.GetParameterByEnum(famInst, CType(-1001595, BuiltInParameter))
            If linkParam IsNot Nothing AndAlso linkParam.AsInteger() <> 2 Then
                beamLink = New clRigidLinkBeam()
                beamLink.SetElem(famInst, startNode, endNode)
                RigidLinkLabeler.BeamLinks.Add(beamLink)
            End If
        End If

        ' The member is recorded in the shared arrays at index ElementCount - 1, each regrown to
        ' ElementCount + 1 slots, holding its id, number, start point and end coordinates.
        barNumber = ResolveElementNumber(famInst)
        ElementCount += 1
        ReDim Preserve ElementIds(ElementCount)
        ElementIds(ElementCount - 1) = famInst.Id
        ReDim Preserve ElementNumbers(ElementCount)
        ElementNumbers(ElementCount - 1) = barNumber
        ReDim Preserve MemberX(ElementCount)
        MemberX(ElementCount - 1) = startX
        ReDim Preserve MemberY(ElementCount)
        MemberY(ElementCount - 1) = startY
        ReDim Preserve MemberZ(ElementCount)
        MemberZ(ElementCount - 1) = startZ
        ReDim Preserve Lengths(ElementCount)
        Lengths(ElementCount - 1) = endX
        ReDim Preserve MemberEndY(ElementCount)
        MemberEndY(ElementCount - 1) = endY
        ReDim Preserve Heights(ElementCount)
        Heights(ElementCount - 1) = endZ

        ' Material and section are resolved after recording; an empty sectionName falls back to
        ' the instance name before the section is registered under barNumber.
        ApplyMaterialName(materialName, materialType, famInst, geomOptions)
        If sectionName = "" Then
            sectionName = famInst.Name
        End If
        familyName = ""
        If famInst.Symbol IsNot Nothing AndAlso famInst.Symbol.Family IsNot Nothing Then
            familyName = famInst.Symbol.Family.Name
        End If
        SectionMapper.RegisterSectionElement(barNumber, famInst.Id, New SectionsCommon.SecRSFullDesc(sectionName, familyName), materialType, materialName)
        ' The bar rotation depends on whether the member is aligned in plan, its material type and
        ' the optional mullion, and it is passed to the cache along with the bar.
        isAligned = RotationUtils.IsAlignedInPlan(startX, endX, startY, endY, startZ, endZ)
        rotation = RotationUtils.ComputeBarAngle(famInst, isAligned, materialType, mullionElem)
        robCache.AddBar(barNumber, startNode, endNode, "", "", rotation)
    End Sub

#End Region

End Module
End Namespace
