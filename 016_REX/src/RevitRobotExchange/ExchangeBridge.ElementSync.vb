' Pulls Robot model data back into Revit element by element: it updates levels, labels, materials,
' releases, rotation and section types on the matching Revit elements, and logs each change.
' SyncElements walks the given element ids and resolves each element's Robot id, either from a
' paired-id lookup or from the element's stored unique-ID parameter. It turns that id into a
' current Robot object or bar number, then runs the panel branch for floors and walls or the bar
' branch for beams, columns and braces. Module state (BarCount, ErrorCount, BarRotation, failure
' lists, ElementMap) is reset or updated per element. RemoveInvalidElements runs afterwards on the
' bars collected during the sync. Text comparison mode makes every `=` string test here
' case-insensitive, which the section-name matching relies on.
Option Compare Text

Imports REX.DRevit2Robot
Imports RobotOM
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.DB.Structure
Imports RevitRobotLogging
Imports RevitRobotBridge
Imports ProgressState
Imports RobotVersionChecks
Imports App.RevitRobot
Imports Localization
Imports ReinforcementAreas
Imports LevelSync
Imports App.BarAlignment
Imports RevitFamilyTools
Imports RobotSectionMapping
Imports RevitRobotMaterials
Imports RevitRobotSteelDesign
Imports RevitSections
Imports App.IdMapping
Imports ProjectStorage


Namespace RevitRobotExchange
Partial Module ExchangeBridge

    ''' <summary>
    ''' Consulted only when the update option is CurrentRobotSelection, so it must be assigned
    ''' before SyncElements runs in that mode; elements whose Robot number is not in it are treated
    ''' as not found.
    ''' </summary>
    Public RobotSelectionSet As RobotSelection

    ''' <summary>
    ''' modifiedCount is incremented once per successful section swap and is never reset here, so
    ''' callers can accumulate across calls. The loop runs elementCount times over elementIds, which
    ''' must hold at least that many ids. When theoretical reinforcement is on, barElements receives
    ''' bar number to element pairs for later result saving.
    ''' </summary>
    Private Sub SyncElements(ByRef modifiedCount As Int32, ByRef elementCount As Int32, ByRef elementIds As ElementId(), ByVal barElements As Dictionary(Of Int32, Element), ByVal resolveIds As Boolean)
        Dim stringUtil As New REX.DRevit2Robot.clStringUtl()

        Dim floorElement As Floor
        Dim wallElement As Wall
        Dim familyInst As FamilyInstance

        Dim isBeam As Boolean
        Dim isColumn As Boolean
        Dim isBrace As Boolean

        Dim sectionData As RobotBarSectionData
        Dim param As Parameter
        Dim robotBar As RobotBar
        Dim barLabel As RobotLabel


        Dim robotObject As IRobotDataObject

        Dim nameText As String

        Dim profileChanged As Boolean

        Dim robotObjectNumber As Int32
        Dim robotBarNumber As Int32


        ' Progress is reported once for the whole pass, then per element with the element id; the
        ' maximum is cleared again after the loop.
        ProgressContext.ReportProgress(LocalizedStrings.ProgUpdateElems(), 0, True)
        ProgressContext.SetMaximum(elementCount)


        For x As Int32 = 0 To elementCount - 1
            Dim currentElt As Element = SectionLoader.ActiveDocument.Element(elementIds(x))

            ' CurrentElement is shared module state, so helpers called below can see which element
            ' is being processed.
            CurrentElement = currentElt
            If (currentElt IsNot Nothing) AndAlso (currentElt.Category IsNot Nothing) Then ProgressContext.ReportProgress(LocalizedStrings.ProgUpdateElem() + ": " + Format(modifiedCount + 1, "") + " - " + currentElt.Category.Name, currentElt.Id.IntegerValue, False)

            floorElement = Nothing
            wallElement = Nothing
            familyInst = Nothing

            isBeam = False
            isColumn = False
            isBrace = False

            ' Rotation and the per-element flags are reset each iteration so that values from the
            ' previous element never leak into this one.
            BarRotation = 0

            ' Floors and walls go to the panel branch, and structural family instances to the bar
            ' branch. Any other element type sets no flag and is skipped after its id has been
            ' resolved.
            If TypeOf currentElt Is Floor Then
                floorElement = currentElt
            ElseIf TypeOf currentElt Is Wall Then
                wallElement = currentElt
            ElseIf TypeOf currentElt Is FamilyInstance Then
                familyInst = currentElt
                If familyInst.StructuralType = StructuralType.Beam Then isBeam = True
                If familyInst.StructuralType = StructuralType.Column Then isColumn = True
                If familyInst.StructuralType = StructuralType.Brace Then isBrace = True
            End If

            BarCount = 0

            ' BarCount holds the Robot user number stored on the Revit element; a missing
            ' parameter marks the model for recalculation instead.
            param = RevitParameters.GetUserNumberParameterByGUID(currentElt)
            If param IsNot Nothing Then
                BarCount = param.AsInteger

                ' The parameter may be stored as a double, in which case AsInteger yields 0; for
                ' example, 12.0 falls back through AsDouble and CInt to 12.
                If BarCount = 0 Then BarCount = CInt(param.AsDouble)
            Else
                IsRecalcPending = True
            End If

            ErrorCount = 0
            ' ErrorCount carries the Robot id for this element. With resolveIds it comes from the
            ' paired-id lookup; otherwise it comes from the element's own unique-ID parameter.
            If (resolveIds = True) Then
                ErrorCount = ElementIdResolver.GetPairedId(currentElt)
                If ErrorCount > 0 Then
                    ' Str gives positive numbers a leading space (12 becomes " 12"), so every
                    ' ElementMap key and value uses that form. Only the first element seen for an
                    ' id is mapped.
                    If ElementMap.Exists(Str(ErrorCount)) = False Then
                        ElementMap.Add(Str(ErrorCount), Str(BarCount))
                        BarElementMap.TryAddPair(ErrorCount, currentElt.Id.IntegerValue)
                    End If
                End If
            Else
                param = Nothing

                ' Copied elements are not allowed to reuse the id parameter of their source, so
                ' they keep ErrorCount 0 and skip all Robot updates below.
                If Not RevitParameters.IsCopiedRevitElement(currentElt) Then
                    param = RevitParameters.GetUniqueIDParameterByGUID(currentElt)
                End If

                If param IsNot Nothing Then
                    ErrorCount = param.AsInteger

                    If ErrorCount = 0 Then ErrorCount = CInt(param.AsDouble)
                    If ErrorCount > 0 Then
                        If ElementMap.Exists(Str(ErrorCount)) = False Then
                            ElementMap.Add(Str(ErrorCount), Str(BarCount))
                            BarElementMap.TryAddPair(ErrorCount, currentElt.Id.IntegerValue)
                            RevitParameters.RegisterIDParameters(currentElt)
                        End If
                    End If
                End If
            End If

            ' Zero means no Robot counterpart was found, so the element is neither updated nor
            ' counted as failed.
            If ErrorCount <> 0 Then
                If floorElement IsNot Nothing Or wallElement IsNot Nothing Then
                    robotObject = Nothing
                    robotObjectNumber = 0
                    ' From Robot 19.5 on, the stored id is mapped to the object's current number;
                    ' earlier versions treat the id itself as the number.
                    If RobotVersionCache.IsVersion19Point5Plus() Then
                        robotObjectNumber = ObjectServer.FindWithId(ErrorCount)
                    Else
                        robotObjectNumber = ErrorCount
                    End If

                    ' Without resolveIds, a renumbered Robot object is logged as old -> new and
                    ' the new number is written back to the element's id parameters.
                    If resolveIds = False Then

                        If robotObjectNumber <> BarCount Then
                            ErrorLog.WriteEntry(LocalizedStrings.InfoObjUserNumberChanged() + ": " + Trim$(Str(BarCount)) + " -> " + Trim$(Str(robotObjectNumber)), currentElt.Id.IntegerValue, False, False, True)
                            BarCount = robotObjectNumber
                            RevitParameters.SetIDParameters(currentElt, BarCount, ErrorCount)
                        End If
                    Else
                        BarCount = robotObjectNumber
                    End If


                    ' Objects outside the current Robot selection get number 0 after the renumber
                    ' check, so no spurious renumber is logged, and the existence check below is
                    ' run with 0 instead of the real number.
                    If UpdateOptions.Selection = clUpdateOptions.SelectionEnum.CurrentRobotSelection Then
                        If RobotSelectionSet.Contains(BarCount) = False Then BarCount = 0
                    End If


                    If ObjectServer.Exist(BarCount) <> 0 Then
                        robotObject = ObjectServer.Get(BarCount)
                    Else
                        ' Unmatched panels are appended to the failure list and their id is
                        ' dropped from BarRuids.
                        FailedCount += 1
                        ReDim Preserve FailedElementIds(FailedCount)
                        FailedElementIds(FailedCount - 1) = currentElt.Id

                        BarRuids.Remove(ErrorCount)
                    End If
                    If robotObject IsNot Nothing Then
                        If floorElement IsNot Nothing Then
                            LevelTable.SetFloorLevel(CType(robotObject, RobotObjObject), floorElement)
                        ElseIf wallElement IsNot Nothing Then
                            LevelTable.SetWallHeights(CType(robotObject, RobotObjObject), wallElement)
                        End If

                        ' The storey name is looked up from the Robot object number and handed to
                        ' the change collector alongside the element and object.
                        nameText = LevelTable.GetStoreyName(robotObject.Number)

                        ChangesCollector.CompareElementsAndRegisterPanelChanges(currentElt, CType(robotObject, RobotObjObject), nameText)

                        ParameterSync.WriteObjectLabelToElement(CType(robotObject, RobotObjObject), currentElt)
                        ' The element is selected in Revit only when the slab reinforcement export
                        ' reports success.
                        If UpdateOptions.TheoreticalReinforcement = True Then
                            If ReinforcementAreaExport.ExportSlabMesh(currentElt, CType(robotObject, RobotObjObject)) = True Then
                                RevitFamilyUtils.AddToSelection(currentElt)
                            End If
                        End If
                    End If
                End If

                ' The bar branch mirrors the panel branch but resolves numbers through BarServer.
                If isBeam Or isColumn Or isBrace Then
                    profileChanged = False
                    barLabel = Nothing
                    robotBar = Nothing
                    robotBarNumber = 0
                    If RobotVersionCache.IsVersion19Point5Plus() Then
                        robotBarNumber = BarServer.FindWithId(ErrorCount)
                    Else
                        robotBarNumber = ErrorCount
                    End If

                    If UpdateOptions.Selection = clUpdateOptions.SelectionEnum.CurrentRobotSelection Then
                        ' Both numbers are zeroed so the renumber check below sees 0 = 0 and logs
                        ' nothing for bars outside the selection.
                        If RobotSelectionSet.Contains(robotBarNumber) = False Then
                            robotBarNumber = 0
                            BarCount = 0
                        End If
                    End If


                    If resolveIds = False Then
                        If robotBarNumber <> BarCount Then
                            ErrorLog.WriteEntry(LocalizedStrings.InfoBarUserNumberChanged() + ": " + Trim$(Str(BarCount)) + " -> " + Trim$(Str(robotBarNumber)), currentElt.Id.IntegerValue, False, False, True)
                            BarCount = robotBarNumber
                            RevitParameters.SetIDParameters(currentElt, BarCount, ErrorCount)
                        End If
                    Else
                        BarCount = robotBarNumber
                    End If

                    If BarServer.Exist(BarCount) <> 0 Then robotBar = BarServer.Get(BarCount)

                    If robotBar IsNot Nothing Then
                        nameText = LevelTable.GetStoreyName(robotBar.Number)
                        ' End nodes are converted from Robot to Revit coordinates before
                        ' comparison, and the comparison is skipped when either node is missing.
                        Dim StartId As Int32 = robotBar.Start.Node
                        Dim EndId As Int32 = robotBar.End.Node

                        If NodeServer.Exist(StartId) And NodeServer.Exist(EndId) Then
                            Dim StartPointRST(3), EndPointRST(3) As Double

                            Dim startNode As RobotNode = NodeServer.Get(StartId)
                            REX.DRevit2Robot.clTransform.Instance.PointRSA2RST(startNode.X, startNode.Y, startNode.Z, StartPointRST(0), StartPointRST(1), StartPointRST(2))

                            Dim endNode As RobotNode = NodeServer.Get(EndId)
                            REX.DRevit2Robot.clTransform.Instance.PointRSA2RST(endNode.X, endNode.Y, endNode.Z, EndPointRST(0), EndPointRST(1), EndPointRST(2))

                            ChangesCollector.CompareElementsAndRegisterBarChanges(familyInst, robotBar.Number, nameText, StartPointRST, EndPointRST)
                        End If

                        ParameterSync.WriteBarLabelToElement(robotBar, currentElt)

                        ' The section label is captured here, and it is reused both for the
                        ' tapered-concrete test and for the section-name comparison further down.
                        If robotBar.HasLabel(IRobotLabelType.I_LT_BAR_SECTION) Then barLabel = robotBar.GetLabel(IRobotLabelType.I_LT_BAR_SECTION)

                        If robotBar.HasLabel(IRobotLabelType.I_LT_MEMBER_TYPE) Then
                            Dim FamilyFromRobotStructureType As StructuralType = StructuralType.NonStructural
                            Dim FamilyFromRobotStructureUsage As StructuralInstanceUsage = StructuralInstanceUsage.Undefined
                            Dim FamilyFromRobotAnalyzeAs As Int32 = -1

                            RevitRobotDesignHelpers.ParseFamilyName(robotBar.GetLabelName(IRobotLabelType.I_LT_MEMBER_TYPE), FamilyFromRobotStructureType, FamilyFromRobotStructureUsage, FamilyFromRobotAnalyzeAs)

                            ' Structural usage and analyze-as are pushed only when the Robot
                            ' member type parses to the same structural type as the Revit
                            ' instance, so a beam is never rewritten from a column member type.
                            If FamilyFromRobotStructureType = familyInst.StructuralType Then

                                Dim RevitStructuralInstanceUsage As StructuralInstanceUsage = StructuralInstanceUsage.Column
                                ' The actual usage on the instance replaces the Column default
                                ' before it is compared.
                                RevitStructuralInstanceUsage = SectionLoader.GetActualStructuralUsage(familyInst)

                                ' Undefined and Other usages from Robot are ignored, so they never
                                ' overwrite a Revit value.
                                If (FamilyFromRobotStructureUsage <> StructuralInstanceUsage.Undefined) And (FamilyFromRobotStructureUsage <> StructuralInstanceUsage.Other) Then
                                    If FamilyFromRobotStructureUsage <> RevitStructuralInstanceUsage Then
                                        ErrorLog.WriteEntry(LocalizedStrings.InfoStructuralUsageChanged() + " " + Trim(Str(BarCount)), currentElt.Id.IntegerValue, False, False, True)

                                        ' The parameter is found by built-in enum value with a
                                        ' display name passed alongside.
                                        param = RevitParameters.GetParameterByEnum(familyInst, CType(-1001335, BuiltInParameter), "Structural usage")
                                        If param IsNot Nothing Then
                                            Dim ivin As Int32 = CInt(FamilyFromRobotStructureUsage)

                                            If Not param.IsReadOnly Then
                                                param.Set(ivin)

                                                ' The value is read back after Set, and the element
                                                ' is selected only if Revit actually kept it.
                                                If param.AsInteger = ivin Then RevitFamilyUtils.AddToSelection(currentElt)
                                            End If
                                        End If
                                    End If
                                End If

                                ' A negative analyze-as value (the -1 default) means the member
                                ' type name carried none, so the parameter is left alone.
                                If FamilyFromRobotAnalyzeAs >= 0 Then
                                    param = RevitParameters.GetParameterByEnum(familyInst, CType(-1001576, BuiltInParameter), "Analyze as")
                                    If param IsNot Nothing Then
                                        If Not (param.AsInteger = FamilyFromRobotAnalyzeAs) Then
                                            ErrorLog.WriteEntry((LocalizedStrings.InfoAnalyzeAsChanged() + " " + Trim(Str(BarCount))), currentElt.Id.IntegerValue, False, False, True)
                                            If Not param.IsReadOnly Then
                                                param.Set(FamilyFromRobotAnalyzeAs)

                                                If param.AsInteger = FamilyFromRobotAnalyzeAs Then RevitFamilyUtils.AddToSelection(currentElt)
                                            End If
                                        End If
                                    End If
                                End If
                            End If
                        End If

                        ' Material and releases are applied for every found bar, whether or not
                        ' the member type matched.
                        MaterialLibrary.AssignBarMaterial(robotBar, familyInst)
                        BarReleaseHelper.PullReleasesFromRobot(robotBar, familyInst)

                        Dim isVertical As Boolean
                        isVertical = RotationUtils.IsVerticalBar(robotBar)

                        Dim CreAngleMax As Double = 0.0#

                        Dim CreAngleMaxExist As Boolean = False

                        If barLabel IsNot Nothing Then
                            sectionData = CType(barLabel.Data, RobotBarSectionData)
                            If sectionData IsNot Nothing Then
                                CreAngleMaxExist = SectionMapper.IsTaperedConcrete(sectionData)
                            End If
                        End If

                        ' A tapered concrete section allows a rotation limit of 180; every other
                        ' section passes 0 to the rotation alignment.
                        If CreAngleMaxExist Then CreAngleMax = 180

                        RotationUtils.AlignBarRotation(robotBar, familyInst, CreAngleMax, False)

                        If UpdateOptions.TheoreticalReinforcement Then
                            ' Dictionary.Add throws on a duplicate key, so two elements resolving
                            ' to the same bar number within one run would raise an exception here.
                            barElements.Add(robotBar.Number, currentElt)
                        End If

                        If isBeam Or isColumn Then
                            LevelTable.SetBeamLevels(robotBar, familyInst)
                        End If
                    Else
                        ' Unmatched bars are appended to the failure list and their id is dropped
                        ' from BarIds.
                        FailedCount += 1
                        ReDim Preserve FailedElementIds(FailedCount)
                        FailedElementIds(FailedCount - 1) = currentElt.Id

                        BarIds.Remove(ErrorCount)
                    End If

                    Dim sectionDiffers As Boolean

                    ' barLabel is set only for a found bar with a section label, so the section
                    ' check never runs for failed bars.
                    If barLabel IsNot Nothing Then
                        sectionDiffers = False

                        Dim BarLabelName As Object = SectionMapper.StripLabelPrefix(barLabel.Name)

                        ' Label and type names are compared without spaces and case-insensitively,
                        ' so "HEA 200" matches "hea200".
                        nameText = stringUtil.NoSpaces(CStr(BarLabelName))

                        If Not nameText = stringUtil.NoSpaces(familyInst.Name) Then

                            sectionDiffers = True

                            If RobotVersionCache.IsVersion18Point1OrLater() Then
                                sectionData = CType(barLabel.Data, RobotBarSectionData)

                                If sectionData IsNot Nothing Then
                                    Dim AliasRevit As String = ""


                                    ' Newer Robot versions first try the section's Revit alias; if
                                    ' that does not match, the 1-based alias list is scanned.
                                    ' Aliases are compared as stored, without removing spaces.
                                    If RobotVersionCache.IsVersionAbove19() Then
                                        If REX.DRevit2Robot.SectionsCommon.FindRevitAlias(sectionData, AliasRevit) = True Then

                                            nameText = AliasRevit

                                            If nameText = stringUtil.NoSpaces(familyInst.Name) Then sectionDiffers = False
                                        End If
                                    End If
                                    If sectionDiffers Then
                                        For j As Int32 = 1 To sectionData.AliasCount
                                            nameText = sectionData.GetAlias(j)
                                            If Not nameText = "" Then
                                                If nameText = stringUtil.NoSpaces(familyInst.Name) Then
                                                    sectionDiffers = False
                                                    Exit For
                                                End If
                                            End If
                                        Next
                                    End If

                                End If
                            End If
                        End If
                        ' The Revit type is swapped only when no form of the name matched. On
                        ' success, modifiedCount grows and the change is logged and recorded; on
                        ' failure, a warning is written and HasMissingBars is set.
                        If sectionDiffers Then
                            Dim oldName As String = familyInst.Name
                            nameText = CStr(BarLabelName)

                            profileChanged = SectionLoader.AssignBarSymbol(robotBar, familyInst)
                            If profileChanged Then

                                RevitFamilyUtils.AddToSelection(familyInst)

                                ErrorLog.WriteEntry((LocalizedStrings.InfoSectionChanged() + " " + Trim(Str(BarCount)) + ": " + oldName + " -> " + nameText), currentElt.Id.IntegerValue, False, False, True)

                                REX.DRevit2Robot.SectionsCommon.SectionsAddName(BarCount, familyInst.Id, nameText, nameText, oldName, True, False)

                                modifiedCount = modifiedCount + 1
                            Else
                                ' The recorded entry keeps the label name with a False success
                                ' flag, so unresolved sections stay listed.
                                ErrorLog.WriteWarning(CStr(LocalizedStrings.WarnSectionChangeFailed() + " " + Trim(Str(BarCount)) + ". " + LocalizedStrings.SectionName() & ": " + BarLabelName), currentElt.Id.IntegerValue)
                                HasMissingBars = True
                                REX.DRevit2Robot.SectionsCommon.SectionsAddName(BarCount, familyInst.Id, CStr(BarLabelName), nameText, "", False, False)
                            End If
                        End If
                    End If
                End If
            End If

        Next

        ProgressContext.SetMaximum(0)

    End Sub

    ''' <summary>
    ''' Walks the bars collected during SyncElements (only filled when theoretical reinforcement is
    ''' on), saves each bar's results onto its family instance, and selects every element whose save
    ''' succeeds.
    ''' </summary>
    Private Sub RemoveInvalidElements(ByVal barElements As Dictionary(Of Int32, Element))
        For Each KeyValue As KeyValuePair(Of Int32, Element) In barElements
            If ReinforcementAreaExport.SaveBarResults(CType(KeyValue.Value, FamilyInstance), KeyValue.Key) = True Then
                RevitFamilyUtils.AddToSelection(KeyValue.Value)
            End If
        Next
    End Sub
End Module
End Namespace
