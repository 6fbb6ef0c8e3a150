' Updates the open Revit model from a Robot model, either the running Robot session or a model
' file opened without the user, and `Option Compare Text` makes every string comparison in this
' file case-insensitive. TransferAction first resets the module-level state and the per-subsystem
' registries, then attaches to or starts Robot. It scans every Revit element once to register
' types, materials, levels, loads and boundary conditions and to collect the ids of walls, floors
' and family instances. If the update dialog is accepted, it pairs walls and floors with Robot
' panels, synchronises elements, levels and axes, and applies changes confirmed in the change
' dialog. It then deletes failed elements, creates missing Revit elements from Robot objects, bars
' and nodes, and deletes unmatched footings. Reactions, beam systems, reinforcement, connections
' and stored preferences follow, and the run ends by handing back or releasing the Robot session
' and restoring groups.
Option Compare Text

Imports Autodesk.Revit.DB
Imports Autodesk.Revit.DB.Structure
Imports System.Windows.Forms
Imports REX.Common.Revit.Geometry
Imports REX.DRevit2Robot
Imports RobotOM
Imports ProgressState
Imports Localization
Imports RobotVersionChecks
Imports RevitSections


Namespace RevitRobotExchange
Partial Module ExchangeBridge

#Region " Transfer functionality "
    ''' <summary>
    ''' Updates the Revit model from the Robot model
    ''' </summary>
    ''' <param name="strModelToOpen">Robot model to open; empty to use the running Robot session</param>
    Public Sub TransferAction(Optional ByVal strModelToOpen As String = "")

        ' Clears cached version answers so that the RobotVersionCache checks below, which choose
        ' between UniqueId and Number keys, are evaluated again for this run.
        RobotVersionCache.ResetVersionCache()
        ' update statistics
        Statistics = New clRevitStatistics()

        ' Module fields keep their values between calls, so these mode flags must be reset at the
        ' start of every run.
        IsRevitSelectionMode = False
        IsNoActiveModel = False
        IsHeadless = False

        ' Len returns 0 for both an empty string and Nothing, so either one means interactive
        ' mode; any path turns on headless mode, which controls the file open, the extra saving at
        ' the end and the final cleanup.
        If Len(strModelToOpen) <> 0 Then
            IsHeadless = True
        End If

        ' Status calls pass a text, a progress position and a flag; position 0 is used for every
        ' phase heading.
        ProgressContext.ReportStatus(LocalizedStrings.DRevit2RobotReadableShort() & " - " & LocalizedStrings.Update1(), 0, True)

        ' parameters
        UpdateOptions = New clUpdateOptions
        ' Fresh option objects are created on every run; later branches read
        ' UpdateOptions.Selection, Reactions and ShowModified, plus CommonOptions.Reinforcement
        ' and Connections.
        CommonOptions = New clCommonOptions

        ' initializes revit parameters - should be called when parameters changed
        RevitParameters.RevitParametersInit()
        ' The resolver is used in the compare loop, but only when IsSynced is True, to find the
        ' Robot id paired with a wall or floor.
        ElementIdResolver = New ProjectStorage.RobotParamBridge

        RevitRobotSync.RobotUpdater.ResetUpdatePending()

        Dim allElements As IList(Of Element)
        Dim createDoc As Autodesk.Revit.Creation.Document

        Dim elementDictionary As Dictionary(Of Integer, Element)
        Dim collector As FilteredElementCollector
        Dim revitElement As Element
        Dim revitInstance As FamilyInstance
        Dim revitSymbol As FamilySymbol
        Dim revitFloor As Floor
        Dim revitFloorType As FloorType
        Dim revitGrid As Grid

        Dim nItem As Integer
        Dim isBeam, isBrace, isColumn As Boolean
        Dim createdCount, myPaintRestoreOption, modelIdModelCount, resultIdCount, elementCounter, changeCount As Integer
        Dim robotObject As RobotObjObject
        Dim modelPaintRestoreAction As Boolean

        Dim uniqueIdParameter As Parameter

        Dim eventsScope As New RevitEventsScope()

        ' initialization of revit parameters from shared parameters file
        RevitParameters.AssignSharedParameterFile(RevitParameters.GetREXParamsName())
        ' get parameters GUID from shared parameters file
        RevitParameters.GetExtensionsParameterGUID()

        ' GUIDs are read while the REX parameter file is assigned; the definition file is then
        ' cleared before RMParams.txt becomes the shared parameter file for the rest of the run.
        RevitParameters.DefinitionFile = Nothing

        RevitParameters.AssignSharedParameterFile("RMParams.txt")

        ' end of parameter initialization.

        Dim tstring As String
        Dim elLevel As Autodesk.Revit.DB.Level
        Dim stringUtl As New clStringUtl

        ' Running totals: elementCounter drives the progress text, changeCount is passed by
        ' reference to the sync and creation routines, and createdCount counts new elements.
        elementCounter = 0
        changeCount = 0
        createdCount = 0
        ' Despite its name, myPaintRestoreOption holds the number of elements deleted, and that
        ' number is added to changeCount.
        myPaintRestoreOption = 0
        modelPaintRestoreAction = False

        ' Each subsystem registry is emptied here and refilled during the element scan, so no
        ' entries from an earlier run can leak into this one.
        ResetState()
        RevitAxisSync.AxisGridSyncTool.InitializeElementSets()
        ' initialization of material dictionary
        RevitRobotMaterials.MaterialLibrary.Initialize()
        SectionsCommon.SectionsInit()
        LevelSync.LevelTable.Initialize()
        RevitRobotSteelDesign.RevitRobotDesignHelpers.CreateDictionaries()
        SectionLoader.ResetJournal()
        ' BCs initialization - cleanup
        BoundaryConditionSync.BoundaryConditionRegistry.ResetCounts()
        ' init rigid links
        RigidLinkLabeling.RigidLinkLabeler.InitializeCollections()
        RobotLoadExport.RobotLoadExporter.ResetCounters()
        StructureGroups.StructureGroupScan.CreateElementSet()
        BarSyncHost.CurtainWallRegistry.InitializeCache()
        RebarDesignBridge.ReinforcementBridge.InitializeState()
        ConnectionSyncHost.ConnectionSyncState.Initialize()
        ReinforcementAreas.ReinforcementAreaExport.ClearReinfAreas()

        ' end of initialization
        EngineLoader = New REXEngineLoader()
        ' result as array of elements id's for all structural objects
        Dim resultModelArrayId(0) As ElementId
        ' Id arrays start with one slot and are grown with ReDim Preserve to the current count,
        ' which leaves one spare slot at the end; after three ids, for example, the array has
        ' indices 0 to 3 and only 0 to 2 are filled.
        modelIdModelCount = 0

        ' result as array of elements id's
        Dim resultArrayId(0) As ElementId
        resultIdCount = 0

        ' Filled during synchronisation, then handed with FailedCount to ClearRemovedIds and
        ' ProcessElementIds for deletion; it is reset again after the run.
        ReDim FailedElementIds(0)
        FailedCount = 0

        ' Parallel footing arrays share one index per footing: position, radius, Revit id and a
        ' processed flag; the flag decides which footings are deleted at the end.
        ReDim FootingX(0)
        ReDim FootingY(0)
        ReDim FootingZ(0)
        ReDim FootingRadii(0)
        ReDim FootingIds(0)
        ReDim FootingProcessed(0)

        FootingCount = 0
        ' StoredFootingCount is a snapshot of FootingCount taken before the node loop, and it
        ' bounds the footing-deletion scan.
        StoredFootingCount = 0

        ' set SI parameter binding
        RevitParameters.SetRMUserNumberInstanceBinding()

        RevitParameters.SetGeneralInstanceBindings()

        ' The creation document is used to create levels, axes, bars and objects; it is taken from
        ' the active UI document.
        createDoc = SectionLoader.ExternalCommandData.Application.ActiveUIDocument.Document.Create

        ' A late-bound COM dictionary; IsKeyMissing looks up keys in it to decide whether a Robot
        ' object or bar already has a Revit counterpart.
        ElementMap = CType(CreateObject("Scripting.Dictionary"), Scripting.Dictionary)

        RevitFamilyTools.RevitFamilyUtils.InitSelectionSet()

        ' Stays False until LoadProjectName returns the sync state; several later branches run
        ' only when it is False.
        IsSynced = False

        ' grids support
        elementDictionary = New Dictionary(Of Integer, Element)

        ' Per-run flags are reset so that results from a previous call cannot affect this one.
        DialogLog = ""
        HasMissingBars = False
        IsRecalcPending = False
        IsReleaseSet = False
        IsCalculating = False
        IsExtendedAnalysis = False
        IsModelOpen = True
        IsProjectLoaded = False
        ' stop processing flag
        IsCancelRequested = False

        ' A new session is started only when none is attached; with an existing session the given
        ' model path is not opened, and only IsHeadless reflects it.
        If RobotApp Is Nothing Then

            ProgressContext.ReportStatus(LocalizedStrings.ProgRMLoad(), 0, True)

            ' initializes robot application
            StartRobot()

            If RobotApp IsNot Nothing Then
                ' open model
                If IsHeadless Then
                    RobotApp.Project.Open(strModelToOpen)
                End If

                InitRobotMessaging()

                ' Without a structure object, the session is closed and its objects are released
                ' before the check below.
                If RobotStructure Is Nothing Then
                    ModelLockHost.RobotSessionManager.CloseRobotSession(RobotApp)
                    ReleaseRobotObjects()
                End If

            End If


            SectionLoader.RefreshRevitWindow()

            ' With no session available, the status is resolved with zero changes, and the method
            ' returns before touching Revit.
            If RobotApp Is Nothing Then
                ResolveExportStatus(changeCount, False)
                Return
            End If
        End If

        ' The project-information element is looked up first; if none is found, the scan below
        ' picks one by category.
        SectionLoader.SelectedElement = Nothing

        SectionLoader.SelectedElement = SectionLoader.GetProjectInfoElement()

        If SectionLoader.SelectedElement IsNot Nothing Then
            ' The same element is handed to the regression tester each time one is chosen, here or
            ' during the scan.
            RegressionTester.SetTestModel(SectionLoader.SelectedElement)
        End If

        ' -----------------------------------------------------
        ' group objects
        GroupsScope = New clRevitGroupsScope

        ' super bars
        RobotSuperBars = New clRobotSuperBars
        ' Super-bar containers on both sides; the bar passes later skip any Robot bar that
        ' RevitSuperBars already maps.
        RevitSuperBars = New clRevitSuperBars

        ' creation of the loads
        Loads = New clRevitLoads()

        ' Symbol id lists are cleared so that section lookups in this run start empty.
        SectionLoader.SectionSymbolIds.Clear()
        SectionLoader.InstanceSymbolIds.Clear()

        ' robot RUIDs initialization
        BarIds = New clRobotRUIDs()
        ' Both RUID containers are recreated per run.
        BarRuids = New clRobotRUIDs()

        RevitRobotBridge.ParameterSync.CreateRsSuperBarsBinding()
        RevitRobotBridge.ParameterSync.CreateRuidBindings()

        RuidSynchronizer = Nothing

        ' Maps each Robot node to the unique ids of the bars that use it; it is filled during the
        ' first bar pass.
        BarElementMap = New App.IdMapping.IdMap()
        ' initialization of the model changes collector
        ChangesCollector = New clChangesCollector()

        ' Axis synchronisation starts disabled; the scan turns it on as soon as it meets a Grid.
        RevitAxisSync.AxisGridSyncTool.EnabledFlag(0)

        ' new collector
        collector = New FilteredElementCollector(SectionLoader.ActiveDocument)
        ' initialize criteria
        InitFilterCriteria()

        ' get all elements
        allElements = REXGeomUtility.GetAllElements(SectionLoader.ActiveDocument)

        Dim revitWall As Wall
        Dim revitWallType As WallType
        Dim conditionId As Long
        Dim shouldRunAutodeposit As Boolean
        Dim myModelSynchronizerDlg As clChangesSynchronizerDialog
        Dim dr As DialogResult
        Dim toleranceValue As Double
        Dim barLabels As RobotLabelCollection
        Dim isUpdateCurrentSelection, bUpdate As Boolean
        Dim deletedObj As Object
        Dim bThirdPassCount, selectionCount As Integer
        Dim objectLabels As RobotLabelCollection
        Dim currentBar As RobotBar
        Dim robNode As RobotNode
        Dim objectItem As RobotObjObject
        Dim nSelectAll As RobotSelection
        Dim removedIds() As ElementId
        Dim bars() As RobotBar
        Dim deferredObjects As Collection
        Dim keyMissing, isVertical As Boolean
        Dim barLabelCount, objectCount, pass As Integer
        Dim processed() As Boolean
        Dim footingElement As Element
        Dim levelName As String
        Dim levelId As ElementId
        Dim levelElevation As Double

        ' The scan, the compare loop and every creation or deletion step run only while a Robot
        ' session exists.
        If RobotApp IsNot Nothing Then

            ' convert structural elements
            For Each revitElement In allElements
                ' update element counter
                elementCounter = elementCounter + 1
                ' Progress text is refreshed every 100 elements (100, 200, …), and the exact final
                ' count is reported once after the loop.
                If elementCounter Mod 100 = 0 Then
                    ProgressContext.ReportStatus(LocalizedStrings.ProgScanElems() & ": " & Format(elementCounter, ""), 0, False)
                End If

                ' These references and flags are reset for each element so that a wall or floor
                ' from the previous iteration is not collected again.
                revitFloor = Nothing
                revitWall = Nothing
                revitInstance = Nothing
                revitWallType = Nothing
                revitFloorType = Nothing
                isBeam = False
                isColumn = False
                isBrace = False

                ' project information element
                If SectionLoader.SelectedElement Is Nothing Then
                    If revitElement.Category IsNot Nothing Then
                        ' Fallback for the project-information element: the first element in this
                        ' category is taken only when no element was found before the scan.
                        If App.Constants.CategoryConstants.IsCategory(revitElement.Category, -2003101L) Then
                            SectionLoader.SelectedElement = revitElement
                            RegressionTester.SetTestModel(SectionLoader.SelectedElement)
                        End If
                    End If
                End If

                ' The If/ElseIf chain means only the first matching type is handled; load cases
                ' and combinations are tested before the general LoadBase branch, although both do
                ' the same thing.
                If TypeOf revitElement Is Floor Then
                    ' floor
                    revitFloor = CType(revitElement, Floor)

                ElseIf TypeOf revitElement Is Wall Then
                    ' wall
                    revitWall = CType(revitElement, Wall)

                ElseIf TypeOf revitElement Is Group Then
                    GroupsScope.Backup(CType(revitElement, Group))

                ElseIf TypeOf revitElement Is FamilyInstance Then

                    revitInstance = CType(revitElement, FamilyInstance)

                    If revitInstance.StructuralType = StructuralType.Beam Then
                        isBeam = True
                    End If

                    If revitInstance.StructuralType = StructuralType.Column Then
                        isColumn = True
                    End If

                    If revitInstance.StructuralType = StructuralType.Brace Then
                        isBrace = True
                    End If

                    If revitInstance.StructuralType = StructuralType.Footing Then
                        ' Footing instances get their analytical location applied while they are
                        ' scanned.
                        ApplyAnalyticalLocation(revitInstance)
                    End If

                ElseIf TypeOf revitElement Is Autodesk.Revit.DB.BoundaryConditions Then
                    ' Defaults to 0 when the element has no unique-id parameter, and the condition
                    ' is registered with that id.
                    conditionId = 0
                    uniqueIdParameter = RevitParameters.GetUniqueIDParameterByGUID(revitElement)
                    ' get unique id
                    If uniqueIdParameter IsNot Nothing Then conditionId = uniqueIdParameter.AsInteger()

                    BoundaryConditionSync.BoundaryConditionRegistry.AddNodeCondition(revitElement, 0, conditionId)

                ElseIf TypeOf revitElement Is FamilySymbol Then
                    revitSymbol = DirectCast(revitElement, FamilySymbol)
                    SectionsCommon.AddFamilySymbol(revitSymbol)
                ElseIf TypeOf revitElement Is Material Then
                    RevitRobotMaterials.MaterialLibrary.AddMaterialRecord(CType(revitElement, Material))
                ElseIf TypeOf revitElement Is WallType Then
                    ' wall types
                    revitWallType = DirectCast(revitElement, WallType)
                    SectionsCommon.AddWallType(revitWallType)

                ElseIf TypeOf revitElement Is FloorType Then
                    ' floor types
                    revitFloorType = CType(revitElement, FloorType)
                    SectionsCommon.AddFloorType(revitFloorType)

                ElseIf TypeOf revitElement Is Autodesk.Revit.DB.Level Then
                    elLevel = DirectCast(revitElement, Autodesk.Revit.DB.Level)
                    levelName = elLevel.Name
                    levelId = revitElement.Id
                    levelElevation = elLevel.Elevation
                    LevelSync.LevelTable.AddLevel( _
                        levelName, _
                        levelId, _
                        levelElevation)
                ElseIf TypeOf revitElement Is BeamSystem Then
                    ' Beam systems are collected here and processed later by
                    ' StructureGroupScan.Execute.
                    StructureGroups.StructureGroupScan.SharedElementSet.Insert(revitElement)
                ElseIf TypeOf revitElement Is Autodesk.Revit.DB.Structure.LoadCase Or _
                    TypeOf revitElement Is Autodesk.Revit.DB.Structure.LoadCombination Then
                    RobotLoadExport.RobotLoadExporter.AddElementId(revitElement)
                ElseIf TypeOf revitElement Is Autodesk.Revit.DB.Structure.LoadBase Then
                    RobotLoadExport.RobotLoadExporter.AddElementId(revitElement)
                ElseIf TypeOf revitElement Is Grid Then
                    ' One Grid is enough to enable axis creation after synchronisation.
                    RevitAxisSync.AxisGridSyncTool.EnabledFlag(1)
                    revitGrid = DirectCast(revitElement, Grid)
                End If


                ' Only walls, floors and family instances become candidates, whatever the
                ' instance's structural type; types, levels, loads and other elements are only
                ' registered.
                If Not (revitWall Is Nothing) Or _
                    Not (revitFloor Is Nothing) Or _
                    Not (revitInstance Is Nothing) Then
                    modelIdModelCount += 1

                    ' The array keeps one spare slot at its end, so the newest id goes into index
                    ' count-1.
                    ReDim Preserve resultModelArrayId(modelIdModelCount)
                    resultModelArrayId(modelIdModelCount - 1) = revitElement.Id
                End If

            Next

            ' set final initial counter
            ProgressContext.ReportStatus(LocalizedStrings.ProgScanElems() & ": " & Format(elementCounter, ""), 0, False)

            ' Statistics are logged after the scan and before any modelling decision.
            Statistics.WriteToLog()

            ' LoadProjectName sets IsModelOpen and reports the sync state through IsSynced; it is
            ' called only when at least one candidate was found.
            If modelIdModelCount > 0 Then
                IsModelOpen = LoadProjectName(IsSynced)
            Else
                ReportNoChanges()
            End If

            ' If the model is not open or the update dialog is declined, the run is marked
            ' cancelled, and only the status and session cleanup follow.
            If IsModelOpen = True Then

                ' do synchronization only when dialog in not shown or
                ' shown and approved
                If ShowUpdateDialog() = True Then

                    ' The selection mode narrows the candidate list: Revit selection filters the
                    ' ids, and Robot selection clears them; both calls receive the array together
                    ' with its count.
                    Select Case UpdateOptions.Selection
                        Case clUpdateOptions.SelectionEnum.CurrentRevitSelection
                            FilterRevitSelection(resultModelArrayId, modelIdModelCount)
                        Case clUpdateOptions.SelectionEnum.CurrentRobotSelection
                            ClearIds(resultModelArrayId, modelIdModelCount)
                    End Select

                    RegressionTester.BeforeUpdateAction()

                    ' groups are restoring partly
                    GroupsScope.Ungroup()

                    ' reset initial counter
                    elementCounter = 0

                    ProgressContext.ReportStatus(LocalizedStrings.ProgCompareElems(), 0, True)

                    ' The loop stops at count-1, which skips the spare slot at the end of the
                    ' array.
                    ProgressContext.SetProgressRange(modelIdModelCount)
                    For nItem = 0 To modelIdModelCount - 1

                        ' Elements are fetched again by id, so each candidate is read from the
                        ' document as it stands now.
                        revitElement = SectionLoader.ActiveDocument.Element(resultModelArrayId(nItem))

                        ' increment progressbar position
                        elementCounter = elementCounter + 1

                        ' The element's integer id is passed as the progress position.
                        ProgressContext.ReportStatus(LocalizedStrings.ProgCompareElem() & ": " & Format(elementCounter, ""), _
                                            revitElement.Id.IntegerValue, True)

                        tstring = Str(elementCounter) & " - " & revitElement.Name & "/" & Str(revitElement.Id.IntegerValue) & _
                            "/" & revitElement.ToString()

                        revitFloor = Nothing
                        revitWall = Nothing
                        revitInstance = Nothing
                        revitWallType = Nothing
                        revitFloorType = Nothing
                        isBeam = False
                        isColumn = False
                        isBrace = False

                        If TypeOf revitElement Is Floor Then
                            ' floor
                            revitFloor = CType(revitElement, Floor)

                        ElseIf TypeOf revitElement Is Wall Then
                            ' wall
                            revitWall = CType(revitElement, Wall)

                        ElseIf TypeOf revitElement Is FamilyInstance Then

                            revitInstance = CType(revitElement, FamilyInstance)

                            If revitInstance.StructuralType = StructuralType.Beam Then
                                isBeam = True
                            End If

                            If revitInstance.StructuralType = StructuralType.Column Then
                                isColumn = True
                            End If

                            If revitInstance.StructuralType = StructuralType.Brace Then
                                isBrace = True
                            End If
                        End If


                        ' Walls and floors are paired with a Robot object: ErrorCount holds the
                        ' Robot id read from Revit, and BarCount holds the resolved Robot object
                        ' number.
                        If Not (revitWall Is Nothing) Or _
                            Not (revitFloor Is Nothing) Then
                            ' for walls and floors
                            BarCount = 0
                            ErrorCount = 0

                            ' try to get robot element reference by Revit element
                            uniqueIdParameter = Nothing

                            ' In a synced project the resolver supplies the paired id; otherwise
                            ' the id comes from the unique-id parameter, which is skipped for
                            ' copied elements so that a copy does not update the original's Robot
                            ' object.
                            If IsSynced Then
                                ErrorCount = ElementIdResolver.GetPairedId(revitElement)
                            Else
                                ' robot reference is skipped for copied elements
                                If (Not RevitParameters.IsCopiedRevitElement(revitElement)) Then
                                    uniqueIdParameter = RevitParameters.GetUniqueIDParameterByGUID(revitElement)
                                End If

                                If uniqueIdParameter IsNot Nothing Then
                                    ErrorCount = uniqueIdParameter.AsInteger()
                                    ' When the integer read gives 0, the value is read as a double
                                    ' and converted with CInt, which rounds; 12.6, for example,
                                    ' becomes 13.
                                    If ErrorCount = 0 Then
                                        ErrorCount = CInt(uniqueIdParameter.AsDouble())
                                    End If
                                End If
                            End If

                            ' Only positive ids are followed. When the RobotVersionCache check
                            ' passes, the id is a unique id and is resolved with FindWithId;
                            ' otherwise the id is used directly as the object number.
                            If ErrorCount > 0 Then

                                If RobotVersionCache.IsVersion19Point5Plus() Then
                                    BarCount = ObjectServer.FindWithId(ErrorCount)
                                Else
                                    BarCount = ErrorCount
                                End If

                                ' update only elements which are in robot selection
                                If UpdateOptions.Selection = clUpdateOptions.SelectionEnum.CurrentRobotSelection Then
                                    ' In Robot-selection mode, an object outside the current
                                    ' selection has its number set to 0 before the existence
                                    ' check.
                                    If Not ObjectSelection.Contains(BarCount) Then
                                        BarCount = 0
                                    End If
                                End If

                                ' A non-zero result from Exist means the object is present, and
                                ' only then is it fetched and cast.
                                If ObjectServer.Exist(BarCount) <> 0 Then
                                    ' get element from robot
                                    robotObject = _
                                        CType(ObjectServer.Get(BarCount), _
                                            RobotObjObject)

                                    If robotObject IsNot Nothing Then
                                        ' Mesh parameters are written onto the Revit element
                                        ' before the panel geometry is updated from the same
                                        ' object.
                                        RevitRobotBridge.ParameterSync.WriteMeshParamsToElement(robotObject, revitElement)
                                        UpdateRobotPanel(robotObject, revitFloor, revitWall)
                                    End If
                                End If
                            End If

                            ' increase counter
                            resultIdCount += 1

                            ' allocate array
                            ReDim Preserve resultArrayId(resultIdCount)

                            ' store id
                            resultArrayId(resultIdCount - 1) = revitElement.Id

                        ElseIf isBeam Or isColumn Or isBrace Or _
                            Not (revitWall Is Nothing) Or _
                            Not (revitFloor Is Nothing) Then
                            ' increase counter
                            resultIdCount += 1

                            ' allocate array
                            ReDim Preserve resultArrayId(resultIdCount)

                            ' store id
                            resultArrayId(resultIdCount - 1) = revitElement.Id

                        End If
                    Next
                    ' A range of 0 resets the progress bar between phases.
                    ProgressContext.SetProgressRange(0)

                    ' The order matters: storey objects are mapped before SyncElements, levels are
                    ' synchronised after it, and axes are created last.
                    LevelSync.LevelTable.MapAllStoreyObjects()

                    ' Receives the collected ids and their count, and the element dictionary is
                    ' filled along the way; changeCount is updated by reference.
                    SyncElements(changeCount, resultIdCount, resultArrayId, elementDictionary, IsSynced)

                    LevelSync.LevelTable.SyncLevels(createDoc)

                    RevitAxisSync.AxisGridSyncTool.CreateAxesIfSupported(createDoc)

                    ' apply model changes
                    If ChangesCollector.dChanges.Count > 0 Then
                        myModelSynchronizerDlg = New clChangesSynchronizerDialog()

                        ' if there is tolerance given from Robot setting then
                        ' use this value as input
                        toleranceValue = RobotApp.Project.CalcEngine.GenerationParams.ToleranceValue
                        ' Robot's generation tolerance replaces the dialog's default only when it
                        ' is positive.
                        If toleranceValue > 0 Then
                            myModelSynchronizerDlg.RSA_ModelGenerationEpsilon = toleranceValue
                        End If

                        ' Progress reporting is suspended while the modal dialog is shown and
                        ' resumed after it closes.
                        ProgressContext.SuspendProgress()

                        SectionLoader.RefreshRevitWindow()

                        dr = myModelSynchronizerDlg.ShowDialog(SectionLoader.RevitWindow)
                        ProgressContext.ResumeProgress()

                        ' Changes are applied only after OK and only if any remain; applying them
                        ' sets modelPaintRestoreAction, which is passed to node processing,
                        ' reactions, reinforcement, connections and the final status.
                        If dr = DialogResult.OK Then
                            If ChangesCollector.AnyModelChanges() Then
                                ChangesCollector.ApplyModelChanges()
                                modelPaintRestoreAction = True
                            End If
                        End If
                    End If

                    ' The failed-id list is passed with its count before the deletion step uses
                    ' it.
                    SectionLoader.ClearRemovedIds(FailedElementIds, FailedCount)

                    ' The curtain-wall cache is loaded before bar creation, which asks it whether
                    ' a bar is a mullion.
                    BarSyncHost.CurtainWallRegistry.LoadCache()

                    ' Deletion runs in every selection mode except CurrentRobotSelection.
                    If UpdateOptions.Selection <> clUpdateOptions.SelectionEnum.CurrentRobotSelection Then
                        ProgressContext.ReportStatus(LocalizedStrings.ProgDelElems(), 0, True)

                        ProgressContext.SetProgressRange(FailedCount)
                        ' delete removed elements
                        myPaintRestoreOption = SectionLoader.ProcessElementIds(FailedElementIds, FailedCount)

                        ProgressContext.SetProgressRange(0)
                        changeCount += myPaintRestoreOption

                        If myPaintRestoreOption <> 0 Then
                            ProgressContext.ReportStatus(LocalizedStrings.ProgDelElems() & ": " & _
                                String.Format(LocalizedStrings.ProgElemsDel(), Format(myPaintRestoreOption, "")), 0, True)
                        End If

                    End If

                    ProgressContext.SetProgressRange(0)

                    ' Creating elements from Robot runs in every selection mode except
                    ' CurrentRevitSelection.
                    If UpdateOptions.Selection <> clUpdateOptions.SelectionEnum.CurrentRevitSelection Then
                        ProgressContext.ReportStatus(LocalizedStrings.ProgCreateElems(), 0, True)
                        ' ====================================================================
                        ' update results
                        If createDoc IsNot Nothing Then
                            deferredObjects = New Collection()

                            ' Robot label collections are 1-based, so the loop runs from 1 to
                            ' Count.
                            objectLabels = CType(ObjectServer.GetAll(), RobotLabelCollection)
                            objectCount = objectLabels.Count

                            ProgressContext.SetProgressRange(objectCount)

                            For nItem = 1 To objectCount
                                objectItem = GetRobotObject(nItem, objectLabels)

                                If objectItem IsNot Nothing Then
                                    ' When the RobotVersionCache check passes, objects are keyed
                                    ' by UniqueId; otherwise they are keyed by Number, and the
                                    ' same rule applies to bars below.
                                    If RobotVersionCache.IsVersion19Point5Plus() Then
                                        keyMissing = IsKeyMissing(ElementMap, objectItem.UniqueId)
                                    Else
                                        keyMissing = IsKeyMissing(ElementMap, objectItem.Number)
                                    End If

                                    ' Objects that already have a key in ElementMap are skipped,
                                    ' but progress still steps, so the bar reaches its range.
                                    If keyMissing Then
                                        CreateElementsFromObject(createDoc, IsSynced, objectItem, changeCount, createdCount, nItem, objectCount, 0)
                                    Else
                                        ProgressContext.StepProgress()
                                    End If
                                Else
                                    ProgressContext.StepProgress()
                                End If
                            Next

                            For Each objectItem In deferredObjects
                                CreateElementsFromObject(createDoc, IsSynced, objectItem, changeCount, createdCount, nItem, objectCount, -1)
                            Next

                            deferredObjects.Clear()
                            deferredObjects = Nothing

                            ProgressContext.SetProgressRange(0)

                            ' If the level table reports a count of 0 here, a level with an empty
                            ' name at elevation 0 is ensured.
                            If LevelSync.LevelTable.ClearAndGetCount() = 0 Then
                                LevelSync.LevelTable.EnsureLevel("", 0, createDoc)
                            End If

                            ' get all bars
                            barLabels = CType(BarServer.GetAll(), RobotLabelCollection)
                            barLabelCount = barLabels.Count

                            ProgressContext.SetProgressRange(barLabelCount)

                            ' Both arrays get barLabelCount+1 slots and are indexed from 1, so
                            ' index 0 is never used.
                            ReDim bars(barLabelCount)
                            ReDim processed(barLabelCount)

                            ' Bars are handled in three passes over the same labels: pass 1 reads
                            ' each bar, records its nodes and creates the missing vertical bars;
                            ' pass 2 handles the remaining missing bars; pass 3 looks only at
                            ' super bars still unprocessed. Entries marked processed are skipped
                            ' in later passes.
                            For pass = 1 To 3
                                For nItem = 1 To barLabelCount
                                    If Not processed(nItem) Then

                                        If pass = 1 Then
                                            bars(nItem) = GetRobotBar(nItem, barLabels)
                                        End If

                                        currentBar = bars(nItem)

                                        If currentBar IsNot Nothing Then
                                            If pass = 1 Then
                                                ' Node-to-bar links are recorded only in pass 1, so
                                                ' each bar is added once for its start node and once
                                                ' for its end node.
                                                BarElementMap.TryAddId(currentBar.StartNode, currentBar.UniqueId)
                                                BarElementMap.TryAddId(currentBar.EndNode, currentBar.UniqueId)
                                            End If

                                            If RobotVersionCache.IsVersion19Point5Plus() Then
                                                keyMissing = IsKeyMissing(ElementMap, currentBar.UniqueId)
                                            Else
                                                keyMissing = IsKeyMissing(ElementMap, currentBar.Number)
                                            End If

                                            If keyMissing Then
                                                If pass = 3 Then
                                                    If currentBar.IsSuperBar Then
                                                        CollectBarElements(createDoc, currentBar, changeCount, createdCount, _
                                                           nItem, barLabelCount)
                                                        processed(nItem) = True
                                                    End If
                                                Else
                                                    isVertical = False
                                                    If pass = 1 Then
                                                        ' Verticality is computed only in pass 1, so in pass
                                                        ' 2 isVertical is False and every remaining bar
                                                        ' qualifies.
                                                        isVertical = IsVerticalBar(currentBar)
                                                    End If

                                                    If pass = 1 And isVertical Or _
                                                        pass = 2 And Not isVertical Then
                                                        If keyMissing Then
                                                            ' A bar already represented by a Revit super bar or
                                                            ' by a curtain-wall mullion is marked processed
                                                            ' without creating a Revit element.
                                                            If RevitSuperBars.Item4RobotBar(currentBar.UniqueId) IsNot Nothing Then
                                                                keyMissing = False
                                                                processed(nItem) = True
                                                            ElseIf BarSyncHost.CurtainWallRegistry.HasMullion(currentBar.UniqueId) Then
                                                                keyMissing = False
                                                                processed(nItem) = True
                                                            End If
                                                        End If

                                                        If keyMissing Then
                                                            CreateRevitBar(createDoc, IsSynced, currentBar, changeCount, _
                                                                                 createdCount, nItem, _
                                                                                 barLabelCount, elementDictionary, Nothing)
                                                            ' The bar is marked processed right after creation,
                                                            ' so later passes cannot create it again.
                                                            processed(nItem) = True
                                                        End If
                                                    End If

                                                End If
                                            Else
                                                ' mark this element as processed
                                                processed(nItem) = True

                                                ProgressContext.StepProgress()
                                            End If
                                        Else
                                            ' mark this element as processed
                                            processed(nItem) = True

                                            ' A label that yields no bar is also marked processed,
                                            ' so it is not read again.
                                            ProgressContext.StepProgress()
                                        End If
                                    End If
                                Next
                            Next
                            ProgressContext.SetProgressRange(0)
                        End If

                        ' The footing snapshot is taken before nodes are processed, and the
                        ' deletion scan below uses it as its bound.
                        StoredFootingCount = FootingCount

                        ProgressContext.ReportStatus(LocalizedStrings.ProgUpdateFootings(), 0, True)

                        ' Each entry of this predefined selection is used as a node number for
                        ' NodeServer.Get.
                        nSelectAll = RobotStructure.Selections.CreatePredefined(CType(23, IRobotPredefinedSelection))

                        selectionCount = nSelectAll.Count

                        ProgressContext.SetProgressRange(selectionCount)

                        isUpdateCurrentSelection = False

                        ' In Robot-selection mode, nodes outside AllSelection are skipped, and
                        ' progress steps only for nodes that are processed.
                        If UpdateOptions.Selection = clUpdateOptions.SelectionEnum.CurrentRobotSelection Then
                            isUpdateCurrentSelection = True
                        End If

                        For nItem = 1 To selectionCount
                            bUpdate = True
                            If isUpdateCurrentSelection Then
                                If Not AllSelection.Contains(nSelectAll.Get(nItem)) Then
                                    bUpdate = False
                                End If
                            End If

                            If bUpdate Then
                                robNode = _
                                    CType(NodeServer.Get( _
                                        nSelectAll.Get(nItem)), RobotNode)

                                ProcessNodeLabel(createDoc, robNode, modelPaintRestoreAction)
                                ProgressContext.StepProgress()
                            End If

                        Next

                        ProgressContext.SetProgressRange(0)

                        ' do processing only entire project
                        bThirdPassCount = 0
                        ' Footing deletion runs only for an unsynced, entire-project update; a
                        ' footing is removed when its processed flag is False, it still exists,
                        ' and it is not marked as a new Revit element.
                        If IsSynced = False Then
                            If UpdateOptions.Selection = clUpdateOptions.SelectionEnum.EntireProject Then

                                For nItem = 0 To StoredFootingCount - 1

                                    If FootingProcessed(nItem) = False Then
                                        footingElement = SectionLoader.ActiveDocument.Element(FootingIds(nItem))

                                        If Not footingElement Is Nothing Then
                                            If Not RevitParameters.IsNewRevitElement(footingElement) Then
                                                bThirdPassCount += 1

                                                ' allocate array
                                                ReDim Preserve removedIds(bThirdPassCount)

                                                ' store id
                                                removedIds(bThirdPassCount - 1) = FootingIds(nItem)

                                            End If
                                        End If
                                    End If
                                Next
                            End If
                        End If

                        ' The deleted count is added both to the deleted total and to changeCount.
                        deletedObj = SectionLoader.ProcessElementIds(removedIds, bThirdPassCount)

                        myPaintRestoreOption += deletedObj
                        changeCount += deletedObj

                        ' The document is regenerated after the creations and deletions, before
                        ' reactions are exported.
                        SectionLoader.ActiveDocument.Regenerate()

                        ' reactions
                        If UpdateOptions.Reactions Then
                            ProgressContext.ReportStatus(LocalizedStrings.ProgResults(), 0, True)

                            RobotLoadExport.RobotLoadExporter.ExportReactions(barLabels, bars, modelPaintRestoreAction)
                        End If

                        ReDim bars(0)
                        bars = Nothing
                    End If

                    ProgressContext.ReportStatus(LocalizedStrings.ProgBeamSystem(), 0, True)

                    ' Beam systems collected during the scan are processed in every selection
                    ' mode.
                    StructureGroups.StructureGroupScan.Execute()

                    ' Mullion bars are relabelled after every bar has been created.
                    BarSyncHost.CurtainWallRegistry.RelabelMullionBars()

                    ' reinforcement
                    If CommonOptions.Reinforcement Then
                        ProgressContext.ReportStatus(LocalizedStrings.ProgRC(), 0, True)
                        ' Both the reinforcement and connection steps receive
                        ' modelPaintRestoreAction, the flag set when model changes were applied.
                        RebarDesignBridge.ReinforcementBridge.ProcessAllKinds(modelPaintRestoreAction)
                    End If

                    ' connections
                    If CommonOptions.Connections Then
                        ProgressContext.ReportStatus(LocalizedStrings.ProgConnections(), 0, True)

                        ConnectionSyncHost.ConnectionSyncState.ProcessConnections(modelPaintRestoreAction)

                    End If

                    ' Invalid entries are removed from the dictionary that SyncElements and
                    ' CreateRevitBar received.
                    RemoveInvalidElements(elementDictionary)

                    ProgressContext.ReportStatus(LocalizedStrings.ProgStorePrjInfo(), 0, True)

                    ' Preferences are written when none are stored yet; if some are stored, they
                    ' are overwritten only for an unsynced entire-project update. With stored
                    ' preferences in a synced project, for example, nothing is written.
                    shouldRunAutodeposit = True

                    If RevitRobotBridge.ParameterSync.HasStoredPreferences(SectionLoader.SelectedElement) Then
                        shouldRunAutodeposit = False
                        If Not IsSynced Then
                            If UpdateOptions.Selection = clUpdateOptions.SelectionEnum.EntireProject Then
                                shouldRunAutodeposit = True
                            End If
                        End If
                    End If

                    ' store project preferences
                    If shouldRunAutodeposit Then
                        RevitRobotBridge.ParameterSync.WriteProjectPreferencesToElement(SectionLoader.SelectedElement)
                    End If
                Else
                    ' The update dialog was declined, so the run is marked cancelled.
                    IsCancelRequested = True
                End If
            Else
                ' no changes or the update was cancelled
                IsCancelRequested = True
            End If
        End If

        ' Reached on every path except the early return when no session exists; it reports
        ' changeCount together with modelPaintRestoreAction.
        ResolveExportStatus(changeCount, modelPaintRestoreAction)

        If RobotApp IsNot Nothing Then

            If IsHeadless Then
                ' Headless runs save super bars to the project and, for an unsynced entire-project
                ' update, refresh the RUID mappings.
                RevitRobotBridge.ParameterSync.SaveSuperBarsToProject()

                If IsSynced = False Then
                    If UpdateOptions.Selection = clUpdateOptions.SelectionEnum.EntireProject Then
                        App.RuidMapping.RuidMapper.UpdateRuidMappings()
                    End If
                End If

                ' The modified elements are selected in the UI only in headless runs with
                ' ShowModified set.
                If UpdateOptions.ShowModified Then
                    RevitFamilyTools.RevitFamilyUtils.SelectElementsInUi()
                End If

            End If

            RegressionTester.AfterUpdateAction()

            ' The session is closed first; user control is then handed back for interactive runs
            ' or when Robot was visible, and otherwise the Robot objects are released.
            ModelLockHost.RobotSessionManager.CloseRobotSession(RobotApp)

            If IsHeadless = False Or (IsHeadless And RobotWasVisible = True) Then
                RobotApp.UserControl = True
            Else
                ReleaseRobotObjects()
            End If

            If IsHeadless = False Then
                ' Only interactive runs finish the pending-update cycle that was reset at the
                ' start.
                RevitRobotSync.RobotUpdater.FinishUpdate()
            End If
            ' --------------------------------------------------
        End If

        ' clean result array
        ReDim FailedElementIds(0)

        ' Groups ungrouped before the compare loop are restored here, in every run; the rest of
        ' the cleanup runs only in headless runs.
        GroupsScope.Restore()
        If IsHeadless Then
            LevelSync.LevelTable.ResetElevations()
            RevitAxisSync.AxisGridSyncTool.ClearAll()
            RobotLoadExport.RobotLoadExporter.InitializeArrays()
            StructureGroups.StructureGroupScan.DisposeElementSet()
            BarSyncHost.CurtainWallRegistry.ClearCache()
            RevitRobotSteelDesign.RevitRobotDesignHelpers.ReleaseResources()
        End If


        If DialogLog.Length > 0 Then

        End If

    End Sub
#End Region

End Module
End Namespace
