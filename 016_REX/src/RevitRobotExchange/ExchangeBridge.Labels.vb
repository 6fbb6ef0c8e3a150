' Transfers Revit structural elements into a Robot model as labels, and names Robot thickness
' labels from element data. ProcessElements walks parallel arrays of Revit element ids and Robot
' bar numbers, setting CurrentElement on each step. For each element it records reinforced beams
' and columns, writes or collects bar ids, sets names, releases and offsets, and queues
' member-type and structural-type assignments that are applied in bulk after the loop. Support
' labels are built from clBoundaryCondition values and assigned to nodes given as text lists;
' CreateFootingLabels groups footing nodes by label name unless the boundary-condition registry
' claims them. Thickness labels are created, read back, or named from PanelThickness. Option
' Compare Text makes every = and <> between strings here case-insensitive, including label-name
' grouping and blank checks.
Option Compare Text

Imports Autodesk.Revit.DB
Imports REX.DRevit2Robot

Imports RobotOM

Namespace RevitRobotExchange
Partial Module ExchangeBridge

#Region "M Global Variables and Constants"

#Region "Run Time Variables"

#End Region

#Region "Filter"

#End Region

#Region "SendOptions"
#End Region

#Region "RevitParameters"
#End Region

    '-----------
#Region "Global Variables for RobotOM"
    '-----------
    '  DESCRIPTION:  Robot objects
    '-----------
#End Region ' Global Variables for RobotOM

    ''' <summary>
    ''' Label name of the all-free support that CreateFootingSupportLabel creates for footings.
    ''' </summary>
    Public Const ASW_FOOTING_BEAMS_NAME As String = "Revit footing"

#End Region ' M Global Variables and Constants

    ''' <summary>
    ''' Entries 0 to count-1 of elementIds and barNumbers are parallel, and a bar number of zero or
    ''' less means the element has no Robot bar. barUniqueIds is filled only when a filter is active
    ''' and the whole project is not being sent; otherwise the ids go into Revit parameters instead.
    ''' </summary>
    Private Sub ProcessElements(ByRef count As Integer, ByRef elementIds() As Autodesk.Revit.DB.ElementId, ByRef barNumbers() As Integer, ByRef barUniqueIds() As Integer)

        Dim element As Autodesk.Revit.DB.Element
        Dim famElement As Autodesk.Revit.DB.FamilyInstance
        Dim analitcalModel As Autodesk.Revit.DB.Structure.AnalyticalModel
        Dim i As Integer
        Dim excludeAnalModel As Boolean
        Dim r2 As Integer
        Dim hOn As Autodesk.Revit.DB.Parameter
        Dim objbar As RobotBar
        Dim labelGroup As LabelGrouping.RobotLabelGroup
        Dim typeSelector As New StructuralTypeAssignment.StructuralTypeSelector
        labelGroup = New LabelGrouping.RobotLabelGroup(RobotOM.IRobotLabelType.I_LT_MEMBER_TYPE)

        ' ReDim Preserve to count gives indices 0..count, so every loop index up to count-1 fits
        ' while values already collected are kept.
        If Filter.NoFilter = False And SendOptions.Selection = clSendOptions.SelectionEnum.CurrentSelection Then
            ' in this case the Array's were built before filtering
            ' so we extend it
            ReDim Preserve barUniqueIds(count)
        End If

        ' The range matches the loop length and is set back to 0 once all elements are handled.
        ProgressState.ProgressContext.SetProgressRange(count)

        For i = 0 To count - 1
            element = RevitSections.SectionLoader.ActiveDocument.Element(elementIds(i))

            ' Stored in module state so that GetElementLabel and other calls made during this
            ' iteration can read the element being sent.
            CurrentElement = element

            ' ----------------
            If Not (element Is Nothing) AndAlso Not (element.Category Is Nothing) Then
                ' Builds text such as "<prefix>: 3/10 - <category>" and is skipped when the
                ' element or its category is missing, since the category name is read.
                ProgressState.ProgressContext.UpdateProgress(Localization.LocalizedStrings.ProgAttrElem() & ": " & Format(i + 1) & "/" & Format(count) & " - " & element.Category.Name, element.Id.IntegerValue, True)
            End If
            ' ---------------

            famElement = Nothing
            ' Cleared on every pass so an analytical model from the previous element can't carry
            ' over to one that is not a family instance.
            analitcalModel = Nothing
            excludeAnalModel = False

            If TypeOf element Is Autodesk.Revit.DB.FamilyInstance Then
                famElement = DirectCast(element, Autodesk.Revit.DB.FamilyInstance)
                analitcalModel = famElement.GetAnalyticalModel

                ' Footings drop their analytical model, so they never reach the bar handling
                ' below; their ID parameters are reset only when the whole project is sent.
                If famElement.StructuralType = Autodesk.Revit.DB.Structure.StructuralType.Footing Then
                    excludeAnalModel = True
                    analitcalModel = Nothing
                    ' The analytical model is not reliable in this case
                    ' if the footing is attached to other bars
                    If Filter.NoFilter = True Or SendOptions.Selection = clSendOptions.SelectionEnum.EntireProject Then
                        RevitParameters.ResetIDParameters(element)
                    End If

                End If
            End If

            ' Reached only by family instances other than footings that have an analytical model,
            ' so famElement is set inside this block.
            If Not (analitcalModel Is Nothing) Then
                r2 = barNumbers(i)
                ' Elements without a Robot bar are skipped here.
                If r2 > 0 Then
                    objbar = DirectCast(BarServer.Get(r2), RobotOM.RobotBar)
                    If Not (objbar Is Nothing) Then

                        If famElement.StructuralType = Autodesk.Revit.DB.Structure.StructuralType.Beam Then
                            If RebarDesignBridge.ReinforcementBridge.IsBeamReinforced(famElement) = True Then
                                ' Append pattern: the count is raised, the arrays are resized to
                                ' upper bound count (one spare slot), and the new entry goes at
                                ' count-1; from 0 the count becomes 1, bounds become 0..1 and
                                ' index 0 is written.
                                RebarDesignBridge.ReinforcementBridge._beamCount = RebarDesignBridge.ReinforcementBridge._beamCount + 1
                                ReDim Preserve RebarDesignBridge.ReinforcementBridge._beamIds(RebarDesignBridge.ReinforcementBridge._beamCount)
                                RebarDesignBridge.ReinforcementBridge._beamIds(RebarDesignBridge.ReinforcementBridge._beamCount - 1) = element.Id ' Beam (old)
                                ReDim Preserve RebarDesignBridge.ReinforcementBridge._beamNumbers(RebarDesignBridge.ReinforcementBridge._beamCount)
                                RebarDesignBridge.ReinforcementBridge._beamNumbers(RebarDesignBridge.ReinforcementBridge._beamCount - 1) = r2
                            End If
                        ElseIf famElement.StructuralType = Autodesk.Revit.DB.Structure.StructuralType.Column Then
                            ' Same append pattern as for beams, kept in separate column arrays.
                            If RebarDesignBridge.ReinforcementBridge.IsColumnReinforced(famElement) = True Then
                                RebarDesignBridge.ReinforcementBridge._columnCount = RebarDesignBridge.ReinforcementBridge._columnCount + 1

                                ReDim Preserve RebarDesignBridge.ReinforcementBridge._columnIds(RebarDesignBridge.ReinforcementBridge._columnCount)
                                RebarDesignBridge.ReinforcementBridge._columnIds(RebarDesignBridge.ReinforcementBridge._columnCount - 1) = element.Id
                                ReDim Preserve RebarDesignBridge.ReinforcementBridge._columnNumbers(RebarDesignBridge.ReinforcementBridge._columnCount)
                                RebarDesignBridge.ReinforcementBridge._columnNumbers(RebarDesignBridge.ReinforcementBridge._columnCount - 1) = r2
                            End If

                        End If

                        ' Sending everything or with no filter writes the bar number and unique id
                        ' into Revit parameters; a filtered selection instead keeps the unique id
                        ' at index i for sorting by mark, and storing is skipped when the array
                        ' has no elements.
                        If (Filter.NoFilter = True Or SendOptions.Selection = clSendOptions.SelectionEnum.EntireProject) Then
                            RevitParameters.SetIDParameters(element, r2, objbar.UniqueId)
                        ElseIf barUniqueIds.Length >= 1 Then
                            barUniqueIds(i) = objbar.UniqueId ' storing to sort selected set by mark
                        End If

                        ' Records the link between the Robot bar's unique id and the Revit
                        ' element's integer id.
                        BarElementMap.TryAddPair(objbar.UniqueId, element.Id.IntegerValue)

                        ' Defaults to 1 when the parameter is absent or not stored as an integer;
                        ' the value then selects the label text in both naming helpers.
                        hOn = RevitParameters.GetParameterByEnum(element, CType(-1001576, Autodesk.Revit.DB.BuiltInParameter), "Analyze As")
                        Dim indexAnalyseAs As Integer = 1
                        If Not (hOn Is Nothing) Then
                            Select Case hOn.StorageType
                                Case StorageType.Integer
                                    indexAnalyseAs = hOn.AsInteger
                                Case Else
                            End Select
                        End If

                        Dim materialType As Integer
                        ' Material types 2 and 5 are sent down the concrete naming path; every
                        ' other value uses the steel naming.
                        materialType = RevitRobotMaterials.MaterialLibrary.GetMaterialType(famElement)
                        Dim designLabel As String = ""
                        ' Initial value is replaced at once by the usage read from the family
                        ' instance.
                        Dim usage As Autodesk.Revit.DB.Structure.StructuralInstanceUsage = CType(2, Autodesk.Revit.DB.Structure.StructuralInstanceUsage)

                        usage = RevitSections.SectionLoader.GetStructuralUsage(famElement)

                        If materialType = 2 Or materialType = 5 Then
                            ' CONCRETE
                            Logger.Trace("RDim Concrete")
                            designLabel = RevitRobotSteelDesign.RevitRobotDesignHelpers.StructuralTypeToString(famElement.StructuralType, usage, indexAnalyseAs)
                        Else
                            Logger.Trace("RDim Steel")
                            ' STEEL
                            designLabel = RevitRobotSteelDesign.RevitRobotDesignHelpers.SteelStructuralTypeToString(famElement.StructuralType, usage, indexAnalyseAs)

                        End If
                        If Trim(CStr(designLabel <> "")) Then
                            ' Pairs are collected and only applied to Robot after the loop, in one
                            ' call.
                            labelGroup.AddNumberedName(objbar.Number, designLabel)
                        End If

                        ' Version gates: structural-type registration needs a version above 22.5,
                        ' while offset labels and mark naming need one above 21.8.
                        If RobotVersionChecks.RobotVersionCache.GetVersionNumber() > 22.5 Then
                            ' Queues the bar in typeSelector, which is applied once after the
                            ' loop.
                            RegisterBarByType(objbar, famElement, typeSelector)
                        End If

                        Logger.Trace("Labels")
                        RevitRobotBridge.ParameterSync.ApplyBarLabel(objbar, element)

                        Logger.Trace("Release")
                        App.RevitRobot.BarReleaseHelper.PushReleasesToRobot(objbar, famElement)

                        ' Offset labels need both the send option and a recent enough Robot
                        ' version.
                        If SendOptions.Offsets = True Then
                            If RobotVersionChecks.RobotVersionCache.GetVersionNumber() > 21.8 Then
                                Logger.Trace("Offset")
                                RevitRobotOffsets.BarOffsetLabels.ApplyOffsetLabel(objbar, famElement)
                            End If
                        End If

                        If RobotVersionChecks.RobotVersionCache.GetVersionNumber() > 21.8 Then
                            Logger.Trace("Mark")

                            ' Mark parameter, else the parameter named Mark
                            hOn = RevitParameters.GetParameterByEnum(famElement, BuiltInParameter.ALL_MODEL_MARK)
                            ' Falls back to a parameter named "Mark" when the built-in mark
                            ' parameter is not found.
                            If hOn Is Nothing Then
                                hOn = RevitParameters.GetParameterByDefinitionName(famElement, "Mark")
                            End If

                            If Not IsNothing(hOn) Then

                                Dim markValue As String = Trim(hOn.AsString) 'Mark
                                ' A non-blank mark becomes the bar name; a blank mark sets the
                                ' "%t_%n" template only when the bar has no template yet, so a
                                ' name already set in Robot is kept.
                                If markValue <> "" Then
                                    objbar.NameTemplate = markValue
                                Else
                                    'set a default if blank and not yet set
                                    If objbar.NameTemplate = "" Then
                                        ' bar name in Robot
                                        objbar.NameTemplate = "%t_%n"
                                    End If
                                End If
                            End If

                        End If

                    End If
                End If
            End If
        Next i
        ' Both bulk applies must follow the loop so that they include every bar gathered above.
        labelGroup.ApplySelectionLabels()
        typeSelector.ApplyStructuralTypes()
        ProgressState.ProgressContext.SetProgressRange(0)
    End Sub
    ''' <summary>
    ''' Creates a support label, unless that name already exists, with all six fixing states set to
    ''' 0 after Clear, then converted through ConvertFixingState.
    ''' </summary>
    Public Sub CreateDefaultSupportLabel(labelName As String)
        Dim BC As clBoundaryCondition
        BC = New clBoundaryCondition
        With BC
            .Clear()
            .RXState = 0
            .RYState = 0
            .RZState = 0
            .UXState = 0
            .UYState = 0
            .UZState = 0
        End With
        CreateSupportLabel(labelName, BC, RobotOM.IRobotLabelType.I_LT_SUPPORT)
    End Sub
    ''' <summary>
    ''' Delegates to the boundary-condition registry to map a stored fixing state to the flag passed
    ''' to Robot's SetFixed.
    ''' </summary>
    Private Function ConvertFixingState(state As Integer) As Integer
        Dim ret As Integer
        ret = BoundaryConditionSync.BoundaryConditionRegistry.GetPositiveFlag(state)
        ConvertFixingState = ret
    End Function
    ''' <summary>
    ''' Does nothing when a label of this type and name already exists, so an existing label is
    ''' never overwritten. Otherwise the six fixings are set, the translation stiffnesses KX..KZ
    ''' take UX..UZ and the rotation stiffnesses HX..HZ take RX..RZ. Type 2 makes the support an
    ''' elastic surface and Type 1 an elastic line, both in local coordinates; other types leave
    ''' those settings as created.
    ''' </summary>
    Public Sub CreateSupportLabel(labelName As String, ByRef BC As clBoundaryCondition, Optional labelType As RobotOM.IRobotLabelType = RobotOM.IRobotLabelType.I_LT_SUPPORT)
        Dim labelManager As RobotOM.RobotLabelServer
        Dim rlabel As RobotOM.RobotLabel
        Dim supportData As RobotOM.RobotNodeSupportData
        labelManager = LabelServer
        ' Operate only if the label is not yet defined
        If Not labelManager.IsAvailable(labelType, labelName) Then

            rlabel = labelManager.Create(labelType, labelName)
            If Not (rlabel Is Nothing) Then
                supportData = DirectCast(rlabel.Data, RobotOM.RobotNodeSupportData)
                With supportData
                    .SetFixed(RobotOM.IRobotNodeSupportFixingDirection.I_NSFD_RX, ConvertFixingState(BC.RXState))
                    .SetFixed(RobotOM.IRobotNodeSupportFixingDirection.I_NSFD_RY, ConvertFixingState(BC.RYState))
                    .SetFixed(RobotOM.IRobotNodeSupportFixingDirection.I_NSFD_RZ, ConvertFixingState(BC.RZState))
                    .SetFixed(RobotOM.IRobotNodeSupportFixingDirection.I_NSFD_UX, ConvertFixingState(BC.UXState))
                    .SetFixed(RobotOM.IRobotNodeSupportFixingDirection.I_NSFD_UY, ConvertFixingState(BC.UYState))
                    .SetFixed(RobotOM.IRobotNodeSupportFixingDirection.I_NSFD_UZ, ConvertFixingState(BC.UZState))

                    .KX = BC.UX
                    .KY = BC.UY
                    .KZ = BC.UZ

                    .HX = BC.RX
                    .HY = BC.RY
                    .HZ = BC.RZ

                    If BC.Type = 2 Then
                        .ElasticSurface = True
                        .GlobalCoordSystem = False
                    ElseIf BC.Type = 1 Then
                        .ElasticLinear = True
                        .GlobalCoordSystem = False
                    End If
                End With

                ' Store writes the filled-in data back to the label server; the edits above are
                ' not saved without it.
                labelManager.Store(rlabel)
            End If
        End If

    End Sub
    Public Sub CreateFootingSupportLabel()
        CreateDefaultSupportLabel(ASW_FOOTING_BEAMS_NAME)
    End Sub
    ''' <summary>
    ''' nodeList is Robot selection text, for example "4 9"; it is parsed into a node selection that
    ''' gets the named support label, which should already exist.
    ''' </summary>
    Public Sub SetNodeLabel(labelName As String, nodeList As String)

        Dim selectionFactory As RobotSelectionFactory
        Dim Selections As RobotSelection
        selectionFactory = RobotStructure.Selections
        Selections = selectionFactory.Create(IRobotObjectType.I_OT_NODE)
        Selections.Clear()
        Selections.FromText(nodeList)
        NodeServer.SetLabel(Selections, IRobotLabelType.I_LT_SUPPORT, labelName)

    End Sub
    ''' <summary>
    ''' Handles entries 0 to count-1 of the parallel node arrays. Nodes sharing a label name are
    ''' gathered into one selection and given one default support label, while nodes matched by the
    ''' boundary-condition registry are left to it and their RSID parameter is reset. Nothing runs
    ''' when there are no nodes and the registry has no node conditions.
    ''' </summary>
    Public Sub CreateFootingLabels(ByRef count As Integer, ByRef nodeNumbers() As Long, ByRef nodeSizes As Double(), ByRef elementIds() As Autodesk.Revit.DB.ElementId, ByRef labelNames() As String, ByRef pointsX() As Double,
    ByRef pointsY() As Double, ByRef pointsZ() As Double, ByRef createFootingLabel As Boolean)

        Dim i As Integer, m As Integer
        Dim point() As Double
        Dim nodeList As String
        Dim robotName As String
        Dim done() As Boolean
        Dim NamesRobot() As String
        If createFootingLabel = True Then
            CreateFootingSupportLabel()
        End If

        If count > 0 Or BoundaryConditionSync.BoundaryConditionRegistry.NodeConditionCount > 0 Then
            ProgressState.ProgressContext.UpdateProgress(Localization.LocalizedStrings.ProgDefSupports(), 0, True)
            ' done has count+1 entries, all False; an entry becomes True once its node has been
            ' labeled or handed to the registry, so no node is handled twice.
            ReDim done(count)

            ReDim NamesRobot(count)

            ' Fills NamesRobot with a Robot name per node; blank names are simply left out of the
            ' node lists.
            RobotUtilities.RobotModelUtils.AssignNodeLabels(count, nodeNumbers, nodeSizes, pointsX, pointsY, pointsZ, NamesRobot)
            ReDim point(3)
            ' Registry labels are grouped before the loop; nodes it matches below are then
            ' skipped.
            BoundaryConditionSync.BoundaryConditionRegistry.GroupLabels(NodeServer, LabelServer)

            ProgressState.ProgressContext.SetProgressRange(count)

            For i = 0 To count - 1

                If done(i) = False Then
                    done(i) = True

                    point(0) = pointsX(i)
                    point(1) = pointsY(i)
                    point(2) = pointsZ(i)

                    ' A node the registry matches, by its position and node size, keeps the
                    ' registry's support, and only its RSID parameter is reset.
                    Dim condition As clBoundaryCondition = BoundaryConditionSync.BoundaryConditionRegistry.FindNearestCondition(point, nodeSizes(i))

                    If IsNothing(condition) Then

                        ' Starts the selection with this node, e.g. node 4 with a blank Robot name
                        ' gives "4"; a non-blank name is appended after its number.
                        nodeList = Format(nodeNumbers(i))
                        robotName = Trim(NamesRobot(i))
                        If robotName <> "" Then nodeList = nodeList + " " + robotName

                        ' Later entries with the same label name, compared case-insensitively,
                        ' join this selection; they are marked done even when the registry claims
                        ' them, so they are not visited again.
                        For m = i + 1 To count - 1
                            If labelNames(i) = labelNames(m) Then

                                done(m) = True
                                point(0) = pointsX(m)
                                point(1) = pointsY(m)
                                point(2) = pointsZ(m)

                                Dim otherCondition As clBoundaryCondition = BoundaryConditionSync.BoundaryConditionRegistry.FindNearestCondition(point, nodeSizes(m))
                                If IsNothing(otherCondition) Then

                                    nodeList = nodeList + " " + Format(nodeNumbers(m))
                                    robotName = Trim(NamesRobot(m))
                                    If robotName <> "" Then nodeList = nodeList + " " + robotName

                                Else
                                    RevitParameters.ResetRSIDParameter(elementIds(m))
                                End If

                            End If
                        Next

                        ' The label is created first (skipped if the name exists) so the
                        ' assignment has a label to refer to.
                        CreateDefaultSupportLabel(labelNames(i))
                        SetNodeLabel(labelNames(i), nodeList)
                    Else
                        RevitParameters.ResetRSIDParameter(elementIds(i))

                    End If

                End If
            Next
            ProgressState.ProgressContext.SetProgressRange(0)
        End If
    End Sub
    ''' <summary>
    ''' Returns the index of the last footing whose center is within 1.5 × radius / FeetToMeters of
    ''' target, or -1 if none is. Every footing within range is flagged as processed, not only the
    ''' one returned. With FeetToMeters at 0.3048 and a radius of 0.3, the limit is 0.9 / 0.3048 ≈
    ''' 2.95.
    ''' </summary>
    Public Function FindNearestNode(ByRef target() As Double) As Integer
        Dim footingPoint() As Double, i As Integer
        Dim retval As Integer
        Dim geometry As New clRBCT_Geom
        retval = -1
        ' Points and vectors are sized 0..3, but only the first three entries are used.
        ReDim footingPoint(3)
        Dim offsetVector(3) As Double
        For i = 0 To FootingCount - 1

            geometry.InitPoint(footingPoint, FootingX(i), FootingY(i), FootingZ(i))
            geometry.InitVect(offsetVector, footingPoint(0) - target(0),
                footingPoint(1) - target(1), footingPoint(2) - target(2))
            If geometry.VectorLength(offsetVector) <= 1.5 * FootingRadii(i) / FeetToMeters Then
                retval = i
                FootingProcessed(i) = True
            End If
        Next
        FindNearestNode = retval
    End Function
    ''' <summary>
    ''' Creates a homogeneous constant-thickness panel label, skipping names that already exist.
    ''' Uplift is set to 0; the structural foundation category gets LargeValueLimit as elastic
    ''' foundation and every other category gets 0.
    ''' </summary>
    Public Sub CreateThicknessLabel(labelName As String, thickness As Double, materialName As String, targetCategory As Autodesk.Revit.DB.Category)
        Dim homoData As RobotThicknessHomoData
        Dim thicknessLabel As RobotLabel
        Dim thicknessData As RobotThicknessData
        If Not LabelServer.IsAvailable(RobotOM.IRobotLabelType.I_LT_PANEL_THICKNESS, labelName) Then

            thicknessLabel = LabelServer.Create(RobotOM.IRobotLabelType.I_LT_PANEL_THICKNESS, labelName)
            If Not (thicknessLabel Is Nothing) Then

                thicknessData = thicknessLabel.Data
                With thicknessData 'RobotThicknessData

                    .MaterialName = materialName
                    .ThicknessType = RobotOM.IRobotThicknessType.I_TT_HOMOGENEOUS
                    .Uplift = CType(0, RobotOM.IRobotThicknessUpliftType)

                    If App.Constants.CategoryConstants.IsCategory(targetCategory, BuiltInCategory.OST_StructuralFoundation) = True Then
                        .ElasticFoundation = LargeValueLimit
                    Else
                        .ElasticFoundation = 0.0
                    End If
                    homoData = .Data
                    homoData.ThickConst = thickness
                    homoData.Type = IRobotThicknessHomoType.I_THT_CONSTANT

                End With

                ' Persists the label; without Store the data set above is not saved.
                LabelServer.Store(thicknessLabel)
            End If
        End If
    End Sub
    ''' <summary>
    ''' Returns an empty string when the object has no panel thickness label.
    ''' </summary>
    Public Function GetThicknessLabelName(attributes As RobotObjAttributes) As String
        Dim retval As String
        retval = ""
        If attributes.HasLabel(IRobotLabelType.I_LT_PANEL_THICKNESS) Then

            retval = attributes.GetLabelName(IRobotLabelType.I_LT_PANEL_THICKNESS)

        End If
        GetThicknessLabelName = retval
    End Function

    Public Function GetThicknessOf(attributes As RobotObjAttributes) As Double
        Dim retval As Double
        Dim labelName As String
        ' A missing label gives "" here, which GetThicknessByLabel turns into 0.0.
        labelName = GetThicknessLabelName(attributes)
        retval = GetThicknessByLabel(labelName)
        GetThicknessOf = retval
    End Function

    ''' <summary>
    ''' Returns 0.0 for a blank name, an unknown label, a homogeneous thickness that is not
    ''' constant, or any other thickness type. Homogeneous constant labels give ThickConst, and
    ''' orthotropic labels give their first thickness.
    ''' </summary>
    Public Function GetThicknessByLabel(labelName As String) As Double
        Dim retval As Double
        Dim thicknessLabel As RobotLabel
        Dim thicknessData As RobotThicknessData
        Dim homoData As RobotThicknessHomoData
        Dim orthoData As RobotThicknessOrthoData
        retval = 0.0
        If labelName <> "" Then

            thicknessLabel = LabelServer.Get(IRobotLabelType.I_LT_PANEL_THICKNESS, labelName)
            If Not (thicknessLabel Is Nothing) Then

                thicknessData = thicknessLabel.Data
                If thicknessData.ThicknessType = IRobotThicknessType.I_TT_HOMOGENEOUS Then

                    homoData = thicknessData.Data
                    If homoData.Type = IRobotThicknessHomoType.I_THT_CONSTANT Then

                        retval = homoData.ThickConst

                    End If
                ElseIf thicknessData.ThicknessType = RobotOM.IRobotThicknessType.I_TT_ORTHOTROPIC Then
                    orthoData = thicknessData.Data
                    retval = orthoData.Thick1
                End If
            End If
        End If
        GetThicknessByLabel = retval
    End Function

    ''' <summary>
    ''' Reads CurrentElement, which ProcessElements sets for each element. Floors and walls use
    ''' their type name. Otherwise, or when the name is blank, a thickness label is built from
    ''' PanelThickness.
    ''' </summary>
    Public Function GetElementLabel() As String
        Dim retval As String
        retval = ""
        ' TypeOf on Nothing is False, so a missing element simply keeps the blank result.
        If Not (CurrentElement Is Nothing) AndAlso TypeOf CurrentElement Is Autodesk.Revit.DB.Floor Then

            Dim f3 As Autodesk.Revit.DB.Floor
            f3 = DirectCast(CurrentElement, Autodesk.Revit.DB.Floor)
            retval = f3.FloorType.Name

        End If

        ' A wall's type name replaces any earlier value, which can only be blank here since an
        ' element is not both a floor and a wall.
        If TypeOf CurrentElement Is Autodesk.Revit.DB.Wall Then

            Dim w3 As Autodesk.Revit.DB.Wall
            w3 = DirectCast(CurrentElement, Autodesk.Revit.DB.Wall)
            retval = w3.WallType.Name

        End If
        ' A blank type name, or any element that is neither a floor nor a wall, falls through to a
        ' thickness label.
        If Trim(retval) = "" Then

            Dim useInches As Boolean = True
            Dim coeff As Double
            Dim unitName As String
            coeff = 1.0

            ' Without a Robot application the coefficient stays 1 and imperial formatting is used.
            If Not RobotApp Is Nothing Then

                unitName = ProjectPreferences.Units.Get(CType(2, IRobotUnitType)).Name
                coeff = ProjectPreferences.Units.GetCoeff(CType(2, IRobotUnitType))
                useInches = False
                ' A length coefficient within 0.001 of the feet or inch factor selects feet/inch
                ' text; any other unit formats the thickness in that unit.
                If Math.Abs(coeff - FeetToMeters) < 0.001 Then
                    useInches = True
                ElseIf Math.Abs(coeff - InchToMetres) < 0.001 Then
                    useInches = True

                End If
            End If

            If useInches = True Then
                retval = FormatThicknessInches()
            Else
                retval = FormatThicknessByUnit(coeff)
            End If

        End If
        GetElementLabel = retval

    End Function

#Region "feet"
    ''' <summary>
    ''' Formats PanelThickness (feet) as feet and as inches with one or two decimals, drops a
    ''' trailing ".0", and keeps the shorter text. 0.5 ft gives "0.5" and "6"; the feet text is
    ''' longer, so the label ends in 6". 2 ft gives "2" and "24", so the feet text "2" is used, with
    ''' no unit mark.
    ''' </summary>
    Public Function FormatThicknessInches() As String
        Dim retval As String
        Dim labelText As String

        Dim thicknessFeet As Double = PanelThickness

        Dim feetText As String, inchText As String

        Dim zeroText As String = Format(0.0, "#0.0#")

        feetText = Format(thicknessFeet, "#0.0#")
        inchText = Format(thicknessFeet * 12.0, "#0.0#")

        ' zeroText is "0.0" in the current culture, so its last two characters are the decimal
        ' separator and "0"; when the text ends with them they are removed, e.g. "2.0" becomes
        ' "2".
        If Right(feetText,
            Len(zeroText) - 1) = Right(zeroText, Len(zeroText) - 1) Then
            feetText = Left(feetText, Len(feetText) - Len(zeroText) + 1)
        End If

        If Right(inchText,
            Len(zeroText) - 1) = Right(zeroText, Len(zeroText) - 1) Then
            inchText = Left(inchText, Len(inchText) - Len(zeroText) + 1)
        End If
        If Len(feetText) >= Len(inchText) Then

            labelText = ThicknessLabelPrefix + inchText + """"
        Else
            labelText = ThicknessLabelPrefix + feetText

        End If
        retval = labelText
        FormatThicknessInches = retval
    End Function
#End Region

#Region "meters"
    Public Function FormatThicknessByUnit(unitCoeff As Double) As String
        Dim retval As String
        Dim labelText As String

        ' PanelThickness is in feet. It is converted to metres and divided by metres per display
        ' unit. For example, 0.5 ft is 0.1524 m, which with a coefficient of 0.01 gives Revit
        ' TH_15.24.
        Dim thicknessMeters As Double = PanelThickness * FeetToMeters

        Dim unitText As String

        Dim zeroText As String = Format(0.0, "#0.0#")

        ' Uses the same one-or-two-decimal pattern as the feet/inch form.
        unitText = Format(thicknessMeters / unitCoeff, "#0.0#")

        ' Drops a trailing ".0" just as the feet/inch form does, e.g. 0.2 m with a coefficient of
        ' 0.01 gives "20.0", which becomes "20".
        If Right(unitText,
            Len(zeroText) - 1) = Right(zeroText, Len(zeroText) - 1) Then
            unitText = Left(unitText, Len(unitText) - Len(zeroText) + 1)
        End If

        labelText = ThicknessLabelPrefix + unitText

        retval = labelText
        FormatThicknessByUnit = retval
    End Function
#End Region

    ''' <summary>
    ''' Only runs for Robot versions above 15, read from the version text with Val. It allows bar
    ''' extension and rigid links; above version 18 it also sets the size of each node that has a
    ''' positive number and size. ConfigureGeoAnalyser is applied last, and Correct then works on
    ''' the whole structure.
    ''' </summary>
    Public Sub AnalyseGeometry(nodeCount As Long, ByRef nodeNumbers() As Long, ByRef nodeSizes() As Double)
        Dim programVersion As String
        Dim geoAnalyser As RobotStructureGeoAnalyser
        Dim s As String
        Dim m As Integer

        programVersion = RobotApp.ProgramVersion

        If Val(programVersion) > 15 Then
            geoAnalyser = RobotApp.CmpntFactory.Create(
                IRobotComponentType.I_CT_GEOMETRY_ANALYSER)
            With geoAnalyser

                .CanExtendBars = True
                .CanUseRigidLinks = True
                If Val(programVersion) > 18 Then
                    .StartCollectInfo()
                    ' Entries 0 to nodeCount-1 of the parallel node arrays are read; nodes with no
                    ' number or no size are skipped.
                    For m = 0 To CInt(nodeCount - 1)

                        If nodeNumbers(m) > 0 And nodeSizes(m) > 0.0 Then
                            .SetNodeSize(CInt(nodeNumbers(m)), nodeSizes(m))
                        End If
                    Next
                    ' Node sizes are set only between StartCollectInfo and StopCollectInfo.
                    .StopCollectInfo()
                End If

                s = "all"

                ConfigureGeoAnalyser(geoAnalyser, True)

                .Correct(s)
            End With

        End If

    End Sub

    ''' <summary>
    ''' Resets the run flags and messages. The result is set to Failed until a later run sets
    ''' another value, and the engine's error collection is cleared.
    ''' </summary>
    Public Sub ResetState()
        LastMessage = ""
        ExecutionResult = Autodesk.Revit.UI.Result.Failed
        LastMessage = ""
        IsCancelRequested = False
        IsCalculating = False
        IsNoActiveModel = False
        IsExtendedAnalysis = False
        HasMissingBars = False
        IsRecalcPending = False
        IsReleaseSet = False
        ProgressState.ProgressContext.Context.Engine.System.Errors.Clear()
    End Sub

End Module
End Namespace
