' Sends the active Revit model, or only the current selection, to a Robot structural project in
' one long pass. SendModelToRobot resets module-level state and the per-run helpers, then scans
' every document element once to collect members, panels, other elements, levels, grids, views,
' materials, load cases and groups. It then asks the user whether to send and what to send.
' Accepted members and panels go through two export stages, followed in fixed order by sections,
' loads, storeys, axes, beam systems, curtain walls, supports, reinforcement, views and
' connections. Paired local and project RUID collections are swapped into module fields only
' around specific reads and writes, and most helpers initialized at the start have a matching
' release near the end. Option Compare Text makes string comparisons in this file
' case-insensitive.
Option Compare Text

Imports Autodesk.Revit.DB
Imports Autodesk.Revit.DB.Structure
Imports App.Constants
Imports App.ElementHandlers
Imports App.IdMapping
Imports App.RuidMapping
Imports BackgroundExport
Imports BoundaryConditionSync
Imports LevelSync
Imports Localization
Imports ProgressState
Imports RebarDesignBridge
Imports RevitAxisSync
Imports RevitRobotBridge
Imports RevitRobotMaterials
Imports RevitRobotSteelDesign
Imports RevitRobotSync
Imports RevitSections
Imports RigidLinkLabeling
Imports RobotLoadExport
Imports RobotSectionMapping
Imports RobotVersionChecks
Imports StructureGroups

Namespace RevitRobotExchange
    Partial Friend Module ExchangeBridge

#Region "Send"

        ''' <summary>
        ''' Entry point for a send. A non-empty savePath switches to headless mode: no Robot view is
        ''' shown at the end, and the project is saved to that path instead of being handed to the
        ''' user.
        ''' </summary>
        Public Sub SendModelToRobot(Optional ByVal savePath As String = "")
            ' Clears cached version and selection state from any earlier send, so checks such as
            ' IsVersion20OrLater are evaluated again for this run.
            RobotVersionCache.ResetVersionCache()
            Statistics = New REX.DRevit2Robot.clRevitStatistics()
            IsRevitSelectionMode = True
            IsNoActiveModel = False

            IsHeadless = False
            If Len(savePath) <> 0 Then
                IsHeadless = True
            End If

            ' Fresh option objects for every run, so values chosen in an earlier send dialog do
            ' not carry over until ShowSendDialog sets them again.
            SendOptions = New REX.DRevit2Robot.clSendOptions()
            CommonOptions = New REX.DRevit2Robot.clCommonOptions()
            ProgressContext.ReportProgress(LocalizedStrings.DRevit2RobotReadableShort() & " - " & LocalizedStrings.Send1(), 0, True)
            RevitParameters.RevitParametersInit()
            RevitParameters.SetGeneralInstanceBindings()

            ElementIdResolver = New ProjectStorage.RobotParamBridge()

            RobotUpdater.ResetUpdatePending()

            Dim allElements As IList(Of Element)

            Dim localRuidsB As REX.DRevit2Robot.clRobotRUIDs
            Dim projectRuidsB As REX.DRevit2Robot.clRobotRUIDs
            Dim collector As FilteredElementCollector
            Dim elem As Element
            Dim revitGrid As Grid
            Dim hasStructuralElements As Boolean
            Dim oldInteractiveMode As Boolean
            Dim localObjectRuids As REX.DRevit2Robot.clRobotRUIDs
            Dim projectObjectRuids As REX.DRevit2Robot.clRobotRUIDs
            Dim concreteName As String
            Dim steelName As String
            Dim woodName As String
            Dim saveOldProjectInfoOnce As Boolean
            Dim memberCount As Integer
            Dim elementIndex As Integer
            Dim gridCount As Integer
            Dim otherCount As Integer
            Dim panelCount As Integer
            Dim footingCount As Integer
            Dim exportedCount As Integer
            Dim planViewCount As Integer
            Dim rebuildRobot As Boolean
            Dim localRobotUids As REX.DRevit2Robot.clRobotRUIDs
            Dim projectRobotUids As REX.DRevit2Robot.clRobotRUIDs
            Dim displayLocalAxes As Boolean
            Dim displayGlobalAxes As Boolean
            Dim robotDisplay As Boolean

            Dim eventsScope As New REX.DRevit2Robot.RevitEventsScope()

            If RevitParameters.PAR_Debug Then
                SectionLoader.InitializeEmpty()
            End If

            IsSynced = False
            ProgressContext.ReportProgress(LocalizedStrings.ProgSharedParameterFile(), 0, True)

            ' The extension parameter GUID is read while the REX parameter file is assigned,
            ' before the shared parameter file is switched to RMParams.txt for the RUID and
            ' preference parameters used later.
            RevitParameters.AssignSharedParameterFile(RevitParameters.GetREXParamsName())
            RevitParameters.DefinitionFile = Nothing
            RevitParameters.GetExtensionsParameterGUID()

            RevitParameters.AssignSharedParameterFile("RMParams.txt")
            RevitParameters.DefinitionFile = Nothing

            robotDisplay = False
            elementIndex = 0
            exportedCount = 0

            ResetState()

            oldInteractiveMode = True
            hasStructuralElements = False

            ' Per-run helper initialization. Most of these calls are paired with a release in the
            ' cleanup block after the export, which only runs when a Robot application exists.
            RevitParameters.SetRMUserNumberInstanceBinding()
            AxisGridSyncTool.InitializeElementSets()
            MaterialLibrary.Initialize()
            RobotLoadExporter.ResetCounters()
            StructureGroupScan.CreateElementSet()
            BarSyncHost.CurtainWallRegistry.InitializeCache()
            LevelTable.Initialize()
            RevitRobotDesignHelpers.CreateDictionaries()
            RigidLinkLabeler.InitializeCollections()
            ReinforcementBridge.InitializeState()
            ConnectionSyncHost.ConnectionSyncState.Initialize()

            EngineLoader = New REX.DRevit2Robot.REXEngineLoader()

            ' Default material names, overwritten by GetDefaultMaterialNames before member export
            ' when members or panels are sent.
            concreteName = "CONCR"
            steelName = "STEEL"
            woodName = "WOOD"

            Dim elementText As String
            Dim revitLevel As Level

            ' ReDim (0) gives each array one slot with upper bound 0, while its count stays 0.
            ' CollectElements and ExportElements grow the arrays as they add entries.
            Dim memberIds(0) As ElementId
            Dim memberResults() As Integer
            Dim memberKinds(0) As Integer
            ReDim memberResults(0)

            memberCount = 0
            gridCount = 0
            planViewCount = 0
            ElementCount = 0

            ReDim ElementIds(0)
            ReDim ElementKinds(0)
            ReDim MemberX(0)
            ReDim MemberY(0)
            ReDim MemberZ(0)
            ReDim Lengths(0)
            ReDim MemberEndY(0)
            ReDim Heights(0)

            BoundaryConditionRegistry.ResetCounts()

            Dim robotView As RobotOM.RobotView = Nothing

            Dim otherElements() As Element
            Dim panelIds() As ElementId
            Dim panelResults() As Integer
            Dim footingLevelIds() As ElementId
            Dim footingNames() As String
            Dim footingX() As Double
            Dim footingY() As Double
            Dim footingZ() As Double
            Dim footingNumbers(0) As Long
            ReDim footingLevelIds(0)
            ReDim footingNames(0)
            Dim footingValues(0) As Double
            ReDim footingX(0)
            ReDim footingY(0)
            ReDim footingZ(0)

            footingCount = 0

            ReDim panelIds(0)
            ReDim panelResults(0)
            panelCount = 0

            DialogLog = ""

            ReDim otherElements(0)
            otherCount = 0

            ' Starts from whether version info already exists. It is passed to CollectElements
            ' together with rebuildRobot, and the send dialog receives the conjunction of the two.
            saveOldProjectInfoOnce = SectionLoader.HasVersionInfo()
            rebuildRobot = False

            ' The test-model element is looked up first. If none is found, the scan loop below
            ' adopts the first element of a given category instead.
            SectionLoader.SelectedElement = Nothing
            SectionLoader.SelectedElement = SectionLoader.GetTestModelElement()
            If SectionLoader.SelectedElement IsNot Nothing Then
                RegressionTester.SetTestModel(SectionLoader.SelectedElement)
            End If

            GroupsScope = New REX.DRevit2Robot.clRevitGroupsScope()
            RobotSuperBars = New REX.DRevit2Robot.clRobotSuperBars()
            RevitSuperBars = New REX.DRevit2Robot.clRevitSuperBars()

            Loads = New REX.DRevit2Robot.clRevitLoads()

            BarIds = New REX.DRevit2Robot.clRobotRUIDs()
            BarRuids = New REX.DRevit2Robot.clRobotRUIDs()
            LabelRuids = New REX.DRevit2Robot.clRobotRUIDs()
            CaseRuids = New REX.DRevit2Robot.clRobotRUIDs()

            ' Each RUID kind has a local and a project collection. The module-level field points
            ' at the local one by default, and the project one is swapped in only around the reads
            ' and writes that must address the whole project.
            projectObjectRuids = New REX.DRevit2Robot.clRobotRUIDs()
            localObjectRuids = New REX.DRevit2Robot.clRobotRUIDs()
            ObjectRuids = localObjectRuids

            projectRobotUids = New REX.DRevit2Robot.clRobotRUIDs()
            localRobotUids = New REX.DRevit2Robot.clRobotRUIDs()
            RobotUids = localRobotUids

            projectRuidsB = New REX.DRevit2Robot.clRobotRUIDs()
            localRuidsB = New REX.DRevit2Robot.clRobotRUIDs()
            RuidsB = localRuidsB

            ParameterSync.CreateRsSuperBarsBinding()
            ParameterSync.CreateRuidBindings()

            RuidSynchronizer = New REX.DRevit2Robot.clRobotRUIDSynchronizer()

            BarElementMap = New IdMap()

            ChangesCollector = Nothing

            BarCount = 0

            ProgressContext.ReportProgress(LocalizedStrings.ProgReadElems(), 0, True)
            collector = New FilteredElementCollector(SectionLoader.ActiveDocument)

            ' Every element is gathered once. The origin offset is established from this full set
            ' before any geometry is exported and is saved again with SaveOriginOffset near the
            ' end.
            allElements = REX.Common.Revit.Geometry.REXGeomUtility.GetAllElements(SectionLoader.ActiveDocument)

            EnsureOriginOffset(allElements)

            Dim planView As View
            Dim proceed As Boolean
            Dim connectionsReady As Boolean
            Dim reinforcementReady As Boolean
            Dim modelCalculated As Boolean
            Dim calculationTried As Boolean
            Dim levelName As String
            Dim levelId As ElementId
            Dim levelElevation As Double

            For Each elem In allElements
                elementIndex = elementIndex + 1
                ReleaseElement(elem)

                elementText = elem.ToString()

                ' Progress is reported every 100 elements to limit UI traffic. For example, with
                ' 250 elements it reports at 100 and 200, and the final count of 250 is reported
                ' after the loop.
                If elementIndex Mod 100 = 0 Then
                    ProgressContext.ReportProgress(LocalizedStrings.ProgElements() & ": " & Format(elementIndex, ""), 0, False)
                End If

                ' Fallback for the test-model element: the first element whose category matches is
                ' taken and registered with the regression tester, and later elements are ignored
                ' for this purpose.
                If SectionLoader.SelectedElement Is Nothing Then
                    If elem.Category IsNot Nothing AndAlso CategoryConstants.IsCategory(elem.Category, -2003101L) Then
                        SectionLoader.SelectedElement = elem
                        RegressionTester.SetTestModel(SectionLoader.SelectedElement)
                    End If
                End If

                ' Every element goes through CollectElements first, which sorts members, panels
                ' and other elements into the arrays. The type checks below then route it to at
                ' most one additional registry.
                CollectElements(elem, panelCount, panelIds, memberCount, memberIds, memberKinds, otherCount, otherElements, saveOldProjectInfoOnce, rebuildRobot, hasStructuralElements)

                If TypeOf elem Is LoadCase Or TypeOf elem Is LoadCombination Then
                    RobotLoadExporter.AddElementId(elem)
                ElseIf TypeOf elem Is Level Then
                    revitLevel = CType(elem, Level)
                    levelName = revitLevel.Name
                    levelId = elem.Id
                    levelElevation = revitLevel.Elevation
                    LevelTable.AddLevel(levelName, levelId, levelElevation)
                ElseIf TypeOf elem Is BeamSystem Then
                    StructureGroupScan.SharedElementSet.Insert(elem)
                ElseIf TypeOf elem Is Group Then
                    GroupsScope.Backup(CType(elem, Group))
                ElseIf TypeOf elem Is Grid Then
                    revitGrid = CType(elem, Grid)
                    AxisGridSyncTool.AddGrid(revitGrid)
                    gridCount += 1
                ElseIf TypeOf elem Is View Then
                    AxisGridSyncTool.AddView(CType(elem, View))
                    planView = CType(elem, View)
                    ' Every view is given to the axis tool, but only engineering and floor plans
                    ' count toward planViewCount, which decides whether there is anything to send.
                    If planView.ViewType = ViewType.EngineeringPlan Or planView.ViewType = ViewType.FloorPlan Then
                        planViewCount += 1
                    End If
                ElseIf TypeOf elem Is Material Then
                    MaterialLibrary.AddMaterialRecord(CType(elem, Material))
                End If

            Next

            ProgressContext.ReportProgress(LocalizedStrings.ProgElements() & ": " & Format(elementIndex, ""), 0, False)
            Statistics.WriteToLog()

            ' Nothing happens unless at least one member, panel, grid or counted plan view was
            ' found. In that case the cancel flag stays unset and only the status is resolved.
            If memberCount > 0 Or panelCount > 0 Or gridCount > 0 Or planViewCount > 0 Then
                proceed = True
                ' Bitwise Or of the two counts is non-zero exactly when either count is non-zero,
                ' so the full send dialog appears whenever members or panels exist.
                If (memberCount Or panelCount) <> 0 Then
                    proceed = ShowSendDialog(saveOldProjectInfoOnce And rebuildRobot)
                ElseIf MsgBox(LocalizedStrings.GridsAndViewsOnly(), MsgBoxStyle.YesNo, LocalizedStrings.Title()) = MsgBoxResult.Yes Then
                    proceed = True
                    SendOptions.Views = True
                Else
                    ' Declining zeroes the grid and view counts, so they are not added to the
                    ' status total passed to ResolveExportStatus.
                    proceed = False
                    gridCount = 0
                    planViewCount = 0
                End If

                If Not proceed Then

                    IsCancelRequested = True

                Else
                    saveOldProjectInfoOnce = False
                    ' When a filter is active and the selection is not the entire project, the
                    ' RUID synchronizer is dropped for this run.
                    If Not (Filter.NoFilter Or SendOptions.Selection = REX.DRevit2Robot.clSendOptions.SelectionEnum.EntireProject) Then
                        RuidSynchronizer = Nothing
                    End If
                    If Not Filter.NoFilter Then

                        If SendOptions.Selection = REX.DRevit2Robot.clSendOptions.SelectionEnum.CurrentSelection Then

                            ' For the current selection, the counts from the full scan are
                            ' discarded and the arrays shrunk back to one slot, so only selected
                            ' elements are collected. Each selected element passes through the
                            ' change and create hooks first.
                            panelCount = 0
                            ReDim panelIds(panelCount)
                            memberCount = 0
                            ReDim memberIds(memberCount)
                            ReDim memberKinds(memberCount)
                            otherCount = 0
                            ReDim otherElements(otherCount)
                            hasStructuralElements = False

                            For Each elem In Filter.Selection

                                ElementEventHooks.HandleElementChanged(elem)
                                ElementEventHooks.HandleElementCreated(elem)

                                CollectElements(elem, panelCount, panelIds, memberCount, memberIds, memberKinds, otherCount, otherElements, saveOldProjectInfoOnce, rebuildRobot, hasStructuralElements)
                            Next
                        End If
                    End If
                    If memberCount > 0 Or panelCount > 0 Or gridCount > 0 Or planViewCount > 0 Then

                        ' Groups are ungrouped only when members or panels will be exported. Each
                        ' later Restore uses the same condition so that it undoes exactly this
                        ' ungroup.
                        If memberCount > 0 Or panelCount > 0 Then
                            GroupsScope.Ungroup()
                        End If

                        ProgressContext.ReportProgress(LocalizedStrings.ProgConnect(), 0, True)

                        RobotLoadExporter.FlushElements(otherCount, otherElements)

                        ' If the Robot views cannot be opened, the ungroup is undone and the send
                        ' ends here, skipping every later stage including status resolution.
                        If Not OpenRobotViews(robotView, oldInteractiveMode, robotDisplay, displayLocalAxes, displayGlobalAxes) Then
                            If memberCount > 0 Or panelCount > 0 Then
                                GroupsScope.Restore()
                            End If
                            Exit Sub
                        End If

                        RegressionTester.BeforeSendAction()

                        If memberCount > 0 Or panelCount > 0 Then

                            If ParameterSync.HasPreferences(SectionLoader.SelectedElement) Then
                                ParameterSync.ReadPreferencesFromElement(SectionLoader.SelectedElement)
                            End If

                            MaterialLibrary.GetDefaultMaterialNames(steelName, concreteName, woodName)

                            ' RUID parameters are read before member export, which can then reuse
                            ' existing Robot identifiers.
                            ParameterSync.ReadRuidParameters()

                            ProgressContext.ReportProgress(LocalizedStrings.ProgCreateElems(), 0, True)

                            ExportElements(exportedCount, _
                                           memberCount, _
                                           memberIds, _
                                           memberKinds, _
                                           footingCount, _
                                           footingNumbers, _
                                           footingX, _
                                           footingY, _
                                           footingZ, _
                                           footingLevelIds, _
                                           footingNames, _
                                           footingValues, _
                                           steelName, _
                                           concreteName, _
                                           woodName)

                            ProgressContext.ReportProgress(LocalizedStrings.ProgAttrElems(), 0, True)

                            ' Attributes are assigned in a separate pass after all members exist.
                            ' Robot versions before 20 get a second identical pass over the same
                            ' arrays and results.
                            ProcessElements(memberCount, memberIds, memberKinds, memberResults)

                            If Not RobotVersionCache.IsVersion20OrLater() Then
                                ProcessElements(memberCount, memberIds, memberKinds, memberResults)
                            End If

                            ' The view is redrawn only when more than five panels are sent: six
                            ' panels trigger a redraw, five do not.
                            If panelCount > 5 Then

                                RedrawView(robotView)

                            End If

                            ProgressContext.ReportProgress(LocalizedStrings.ProgCreateObjs(), 0, True)

                            ' For a whole-project send, the opening RUIDs are read into the
                            ' project collection by swapping RobotUids around the call, and the
                            ' field is restored to the local set before panel export.
                            If Filter.NoFilter Or SendOptions.Selection = REX.DRevit2Robot.clSendOptions.SelectionEnum.EntireProject Then
                                RobotUids = projectRobotUids
                                ParameterSync.ReadOpeningRuidParameter()
                                RobotUids = localRobotUids
                            End If

                            ' Panels are exported after members, so exportedCount accumulates
                            ' both, with concrete as the panel material.
                            ExportElements(exportedCount, panelCount, panelIds, panelResults, concreteName)

                            ' For a current-selection send, the Robot structure is built here
                            ' unless RuidMapper reports a newer version.
                            If Not Filter.NoFilter AndAlso SendOptions.Selection = REX.DRevit2Robot.clSendOptions.SelectionEnum.CurrentSelection Then
                                If Not RuidMapper.HasNewerVersion() Then
                                    Logger.Trace("RM_CreateSuperBars")
                                    CreateRobotStructure()
                                End If
                            End If

                            ' Preferences are read from the project element again if it still
                            ' lacks a mesh generation value after the export.
                            If Not ParameterSync.HasMeshGenerationValue(SectionLoader.SelectedElement) Then
                                Logger.Trace("RetrieveRobotProjectInfo")
                                ParameterSync.ReadPreferencesFromElement(SectionLoader.SelectedElement)
                            End If

                        End If

                    End If
                End If
            End If

            ' The status total is members and panels exported plus grids and plan views. For
            ' example, 10 exported, 2 grids and 3 plan views give 15.
            ResolveExportStatus(exportedCount + gridCount + planViewCount, False)

            ' All remaining stages, including cleanup and closing the Robot session, run only when
            ' a Robot application object is present.
            If RobotApp IsNot Nothing Then
                ProgressContext.ReportProgress(LocalizedStrings.ProgAttrSec(), 0, True)
                ' Sections and rigid-link labels are synchronized after all bars and labels exist
                ' on the Robot side.
                SectionMapper.SynchronizeSections(BarServer, LabelServer)
                RigidLinkLabeler.UpdateRigidLinks()

                ProgressContext.ReportProgress(LocalizedStrings.ProgAttrLoad(), 0, True)
                If Filter.NoFilter Or SendOptions.Selection = REX.DRevit2Robot.clSendOptions.SelectionEnum.EntireProject Then
                    ObjectRuids = projectObjectRuids
                    ParameterSync.ReadLoadRuidParameter()
                    ObjectRuids = localObjectRuids
                End If
                RobotLoadExporter.ExportLoads(CaseServer)

                ProgressContext.ReportProgress(LocalizedStrings.ProgAttrStor(), 0, True)
                LevelTable.SendLevels()

                ProgressContext.ReportProgress(LocalizedStrings.ProgAttrGrids(), 0, True)
                AxisGridSyncTool.SyncAxesIfSupported()

                ProgressContext.ReportProgress(LocalizedStrings.ProgBeamSystem(), 0, True)
                StructureGroupScan.ProcessGroups()

                ' The curtain-wall RUID read always targets the project collection, whatever the
                ' selection mode, before panels are relabelled.
                RuidsB = projectRuidsB
                ParameterSync.ReadCurtainWallRuidParameter()
                RuidsB = localRuidsB

                BarSyncHost.CurtainWallRegistry.RelabelPanelObjects()

                ' A whole-project send writes the opening and load RUIDs back and maps the project
                ' RUIDs, using the project collections. The local ones are restored afterwards, so
                ' later code sees the default fields again.
                If Filter.NoFilter Or SendOptions.Selection = REX.DRevit2Robot.clSendOptions.SelectionEnum.EntireProject Then

                    ProgressContext.ReportProgress(LocalizedStrings.ProgMerge(), 0, True)
                    ParameterSync.WriteOpeningRuidParameter()

                    RobotUids = projectRobotUids
                    ParameterSync.WriteOpeningRuidParameter()
                    RuidsB = projectRuidsB
                    ParameterSync.WriteLoadRuidParameter()
                    ObjectRuids = projectObjectRuids
                    RuidMapper.MapProjectRuids()

                    RobotUids = localRobotUids
                    RuidsB = localRuidsB
                    ObjectRuids = localObjectRuids

                    ElementIdResolver.StoreSendSelection(False)

                Else

                    ' A partial send stores the explicit member and panel lists with their
                    ' results, instead of the whole-project selection.
                    ElementIdResolver.StoreSelectionLists(True, memberCount, memberIds, memberResults, panelCount, panelIds, panelResults)

                End If

                Logger.Trace("RM_PrepareSupports")

                ' Supports are labelled from the footing arrays filled during member export.
                CreateFootingLabels(footingCount, _
                                    footingNumbers, _
                                    footingValues, _
                                    footingLevelIds, _
                                    footingNames, _
                                    footingX, _
                                    footingY, _
                                    footingZ, _
                                    hasStructuralElements)

                ' The model calculation is shared between reinforcement and connections. It is
                ' tried at most once, and success marks both exports as ready.
                connectionsReady = False
                reinforcementReady = False
                modelCalculated = False
                calculationTried = False

                If CommonOptions.Reinforcement Then
                    ProgressContext.ReportProgress(LocalizedStrings.ProgRC(), 0, True)
                    If Not calculationTried Then
                        If RobotUtilities.RobotModelUtils.CalculateModel() Then
                            modelCalculated = True
                            connectionsReady = True
                            reinforcementReady = True
                        End If
                        calculationTried = True
                    End If

                    If reinforcementReady Then
                        ReinforcementBridge.ExportAllKinds()
                    End If
                End If

                If SendOptions.Views Then
                    ProgressContext.ReportProgress(LocalizedStrings.ProgAttrViews(), 0, True)
                    BackgroundExporter.Run()
                End If

                If CommonOptions.Connections Then
                    ProgressContext.ReportProgress(LocalizedStrings.ProgConnections(), 0, True)

                    ' Connections skip generation when the reinforcement step already calculated
                    ' the model. Otherwise they try model generation: when reinforcement is off,
                    ' or when the calculation failed and modelCalculated was left false,
                    ' TryGenerateModel decides whether connections are exported.
                    If Not modelCalculated Then
                        If RobotUtilities.RobotModelUtils.TryGenerateModel() Then
                            connectionsReady = True
                        End If
                        modelCalculated = True
                    End If

                    If connectionsReady Then
                        ConnectionSyncHost.ConnectionSyncState.ExportConnections()
                    End If

                End If

                ' Saves the origin offset used during export, then clears the temporary RUID
                ' parameters and releases the per-run helpers set up at the start.
                SaveOriginOffset()

                ParameterSync.ClearLoadRuids()
                ParameterSync.ClearOpeningRuids()
                ParameterSync.ClearCurtainWallRuids()

                REX.DRevit2Robot.SectionsCommon.SectionsEnd()

                RobotLoadExporter.InitializeArrays()
                StructureGroupScan.DisposeElementSet()
                BarSyncHost.CurtainWallRegistry.ClearCache()
                MaterialLibrary.Reset()
                LevelTable.ResetElevations()
                AxisGridSyncTool.ClearAll()
                RevitRobotDesignHelpers.ReleaseResources()
                BoundaryConditionRegistry.Release()
                ReinforcementBridge.ReleaseDesigners()
                ConnectionSyncHost.ConnectionSyncState.Release()

                ' Restores the groups ungrouped before export, under the same member-or-panel
                ' condition as the ungroup.
                If memberCount > 0 Or panelCount > 0 Then
                    GroupsScope.Restore()
                End If

                ObjectServer.AutoRecalcHoles = True

                RobotStructure.Storeys.FilterStorey = Nothing

                ' Geometry correction runs only when it is enabled in the send options, after all
                ' elements and supports exist.
                If SendOptions.Correction Then
                    ProgressContext.ReportProgress(LocalizedStrings.ProgCorrect(), 0, True)
                    AnalyseGeometry(footingCount, footingNumbers, footingValues)
                End If

                ' Headless runs never fetch a Robot view, so the display block below is skipped.
                If Not IsHeadless Then
                    robotView = RobotApp.Project.ViewMngr.GetView(GetViewIndex())
                Else
                    robotView = Nothing
                End If

                If robotView IsNot Nothing Then
                    robotView.Visible = -1
                    robotView.Projection = RobotOM.IRobotViewProjection.I_VP_3DXYZ
                    ' The two display flags captured by OpenRobotViews are applied only when that
                    ' call set robotDisplay.
                    If robotDisplay Then
                        robotView.ParamsDisplay.Set(CType(34, RobotOM.IRobotViewDisplayAttributes), displayLocalAxes)
                        robotView.ParamsDisplay.Set(CType(35, RobotOM.IRobotViewDisplayAttributes), displayGlobalAxes)
                    End If

                    ProgressContext.ReportProgress(LocalizedStrings.ProgRedraw(), 0, True)

                    RobotApp.Interactive = -1

                    RobotStructure.Storeys.FilterStorey = Nothing
                    robotView.Redraw(1)

                End If

                ProgressContext.ReportProgress(LocalizedStrings.ProgEnd(), 0, True)

                RegressionTester.AfterSendAction()

                ' A headless send saves the Robot project to the given path. An interactive send
                ' returns Robot to interactive mode.
                If IsHeadless Then
                    RobotApp.Project.SaveAs(savePath)
                Else
                    RobotApp.Interactive = -1
                End If

                ' And binds tighter than Or, so this reads as not headless, or headless with Robot
                ' already visible. In those cases the session ends but Robot stays under user
                ' control. Otherwise the project is closed and the Robot objects are released.
                If Not IsHeadless Or IsHeadless And RobotWasVisible Then

                    ModelLockHost.RobotSessionManager.CloseRobotSession(RobotApp)

                    RobotApp.UserControl = True

                Else

                    RobotApp.Project.Close()
                    ModelLockHost.RobotSessionManager.CloseRobotSession(RobotApp)

                    ReleaseRobotObjects()

                End If

                SectionLoader.EndSend()

                ' The update-pending mark, cleared at the start of the send, is set again only for
                ' interactive sends.
                If Not IsHeadless Then
                    RobotUpdater.MarkUpdatePending()
                End If

            End If

            If DialogLog.Length > 0 Then
            End If

        End Sub

#End Region

    End Module
End Namespace
