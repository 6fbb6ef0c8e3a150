' Holds the shared state for moving a Revit model into Robot through the Robot COM object model:
' the application handle, cached structure servers, counters, options, logs and id maps. The usual
' start is OpenRobotViews: it calls StartRobot when RobotApp is Nothing, then CreateRobotProject,
' which fills the server fields. RefreshRobotStructure fills the same fields again from the
' project already open, and ReleaseRobotObjects clears them. The server fields are therefore
' usable only after one of those two calls and until the next release. The geometry helpers pass
' Revit curves and boundary-condition points through clTransform, and Option Compare Text makes
' every string "=" in the module ignore case.
Option Compare Text
Option Explicit On

Imports REX.DRevit2Robot
Imports REX.DRevit2Robot.REX.Common
Imports REX.DRevit2Robot.Revit2Any
Imports Autodesk.Revit.DB
Imports REX.DRevit2Robot.SectionsCommon
Imports REX.Common
Imports System.Runtime.InteropServices
Imports System.Windows.Forms
Imports Autodesk.Revit.DB.Structure
Imports Autodesk.Revit.UI.Events
Imports Autodesk.Revit.UI
Imports Autodesk.Revit.DB.Electrical
Imports Autodesk.Revit.DB.Mechanical
Imports Autodesk.Revit.DB.Architecture
Imports REX.ContentGenerator.Converters


Namespace RevitRobotExchange
Partial Module ExchangeBridge
    Public Const MajorVersion = 23
    Public Const MinorVersion = 0
    Public Const BuildDate = "20100330"
    Public Const Tolerance As Double = 0.000001
    ''' <summary>
    ''' Str puts a leading space before a non-negative number and Trim removes it, so the result is
    ''' the two version numbers and BuildDate joined by dots with no blanks.
    ''' </summary>
    Public ReadOnly VersionString As String = Trim(Str(MajorVersion)) & "." & Trim(Str(MinorVersion)) & "." & BuildDate
    ''' <summary>
    ''' GetExecutionResult returns this unchanged.
    ''' </summary>
    Public ExecutionResult As Autodesk.Revit.UI.Result

    ''' <summary>
    ''' GetProjectName returns this value.
    ''' </summary>
    Public LastMessage As String
    ''' <summary>
    ''' StartRobot sets this from ProbeRobot; when it ends True, StartRobot closes the session and
    ''' releases the Robot objects.
    ''' </summary>
    Public IsCalculating As Boolean
    ' RobotApp already existed or not
    Public RobotWasVisible As Boolean
    ''' <summary>
    ''' In non-headless StartRobot this lets the start continue even when the Robot window is
    ''' hidden.
    ''' </summary>
    Public IsRevitSelectionMode As Boolean
    ''' <summary>
    ''' When True, StartRobot and CreateRobotProject skip ShutdownRobot, StartRobot neither probes
    ''' nor shows the application, and OpenRobotViews works without a view.
    ''' </summary>
    Public IsHeadless As Boolean
    Public IsExtendedAnalysis As Boolean
    Public HasMissingBars As Boolean
    Public IsRecalcPending As Boolean
    Public IsReleaseSet As Boolean
    Public IsNoActiveModel As Boolean
    Public IsModelOpen As Boolean
    Public IsProjectLoaded As Boolean
    Public IsSynced As Boolean
    Public IsCancelRequested As Boolean
    Public DialogLog As String = ""
    Public Const LargeValueLimit As Double = 10000.0
    Public Const BeamType = StructuralType.Beam
    Public Const BraceType = StructuralType.Brace
    Public Const ColumnType = StructuralType.Column
    Public Const FootingType = StructuralType.Footing
    Public Const NonStructuralType = StructuralType.NonStructural
    Public Const IntegerParameterType = ParameterType.Integer
    Public Const NumberParameterType = ParameterType.Number
    Public Const TextParameterType = ParameterType.Text
    Public Journal As New clRevitJournal
    Public RegressionTester As New clRegressionTest
    Public ReportLog As String = ""


    Public CurrentElement As Autodesk.Revit.DB.Element
    Public RevitParameters As New clRevitParameters

    Public MinSpan As Double
    Public Filter As clFilter
    Public MaxSpan As Double
    Public ErrorLog As RevitRobotLogging.ErrorLogger
    Public Logger As REX.DRevit2Robot.REX.Common.REXLogger
    Public ElementCount As Integer

    Public Statistics As clRevitStatistics



    Public OffsetX As Double

    Public ElementIds() As Autodesk.Revit.DB.ElementId
    Public ElementNumbers() As Integer

    Public MemberX() As Double
    Public MemberY() As Double
    Public MemberZ() As Double
    Public Lengths() As Double
    Public MemberEndY() As Double
    Public Heights() As Double
    Public CurrentPointX As Double
    Public CurrentPointY As Double
    Public CurrentPointZ As Double

    Public SendOptions As clSendOptions
    Public UpdateOptions As clUpdateOptions
    Public CommonOptions As clCommonOptions

    Public GroupsScope As clRevitGroupsScope
    Public ElementIdResolver As ProjectStorage.RobotParamBridge
    Public RobotSuperBars As clRobotSuperBars
    Public RevitSuperBars As clRevitSuperBars


    Public Loads As clRevitLoads
    Public FamilyConverter As REXFamilyConverter
    Public IsConverterConfigured As Boolean
    Public ContentConverter As RVTFamilyConverter
    Public IsGlobalInitialized As Boolean

    Public BarIds As clRobotRUIDs
    Public BarRuids As clRobotRUIDs
    Public LabelRuids As clRobotRUIDs
    Public CaseRuids As clRobotRUIDs
    Public ObjectRuids As clRobotRUIDs
    Public ElemNodeRuids As clRobotElemRUIDs
    Public ElemContourRuids As clRobotElemRUIDs
    Public ElemLabelRuids As clRobotElemRUIDs
    Public ElemCaseRuids As clRobotElemRUIDs
    Public ElemObjectRuids As clRobotElemRUIDs
    Public ElemRuids As clRobotElemRUIDs
    Public RobotUids As clRobotRUIDs
    Public RuidsB As clRobotRUIDs
    Public RuidSynchronizer As clRobotRUIDSynchronizer
    Public BarElementMap As App.IdMapping.IdMap
    Public ChangesCollector As clChangesCollector

    Public EngineLoader As REX.DRevit2Robot.REXEngineLoader

    Public ComSession As Object

    Public RobotApp As RobotOM.RobotApplication
    Public RobotStructure As RobotOM.RobotStructure
    Public ProjectPreferences As RobotOM.RobotProjectPreferences

    Public ObjectSelection As RobotOM.RobotSelection
    Public AllSelection As RobotOM.RobotSelection

    Public IsNewProjectFromTemplate As Boolean = False
    Public ObjectServer As RobotOM.RobotObjObjectServer
    Public NodeServer As RobotOM.RobotNodeServer
    Public BarServer As RobotOM.RobotBarServer
    Public LabelServer As RobotOM.RobotLabelServer
    Public CaseServer As RobotOM.RobotCaseServer

    Public PointsArray As RobotOM.RobotPointsArray

    Public EndPoints As RobotOM.RobotPointsArray
    Public PanelThickness As Double
    Public BarRotation As Double
    Public BarChangeSeen As Boolean

    Public CurrentIndex As Integer
    Public NodeCount As Integer
    Public BarCount As Integer
    Public ErrorCount As Integer

    Dim FailedElementIds() As Autodesk.Revit.DB.ElementId
    Dim FailedCount As Integer
    Dim PendingTypes() As Integer
    Dim PendingCount As Integer


    Public ThicknessLabelName As String
    Public GroupName As String


    Dim ElementMap As Scripting.Dictionary

    Public Const FootingLabel As String = "Revit footing"
    Public Const ThicknessLabelPrefix As String = "Revit TH_"
    ''' <summary>
    ''' Exact foot-to-metre factor; for example 10 ft times this is 3.048 m.
    ''' </summary>
    Public Const FeetToMeters As Double = 0.3048
    ''' <summary>
    ''' 12 in times this gives 0.3048 m, which matches FeetToMeters.
    ''' </summary>
    Public Const InchToMetres As Double = 0.025400000000000002
    Public Const PiValue As Double = 3.14159265358979
    Public Const DefaultWidth As Double = 40.0


    Dim FootingX() As Double
    Dim FootingY() As Double
    Dim FootingZ() As Double
    Dim FootingRadii() As Double
    Dim FootingIds() As Autodesk.Revit.DB.ElementId

    Dim FootingProcessed() As Boolean
    Dim StoredFootingCount As Integer
    Dim FootingCount As Integer

    Public Declare Function GetCurrentProcessId Lib "kernel32" () As Long


#Region "RobotUUID"
    Private Sub ClearComSession()
        ComSession = Nothing
    End Sub
#End Region


    ''' <summary>
    ''' zaregistrovani plug-inu
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub InitializeConverters()
        ' Each of the two guarded blocks runs once per session because its own flag is set inside
        ' it, so later calls do nothing. ContentConverter and FamilyConverter must already be
        ' assigned before the first call.
        If (IsGlobalInitialized = False) Then
            ContentConverter.InitGlobal()
            ContentConverter.Settings.MakeCopy4GeomAnalyzing = True
            IsGlobalInitialized = True
        End If
        If (IsConverterConfigured = False) Then
            FamilyConverter.Settings.DatabaseAccess = EDBAccess.DBAuto
            FamilyConverter.Settings.MultiSearch = False
            FamilyConverter.Settings.MultiThread = True
            FamilyConverter.Settings.ReleaseDBAfterEachAction = True

            IsConverterConfigured = True

            ' FamilyConverter is handed to the mapper only after its settings are filled in, so
            ' the mapper gets the configured instance.
            ContentConverter.ContentMapper.SetREXConverter(FamilyConverter)
        End If
    End Sub


    Public Function GetProjectName() As String
        GetProjectName = LastMessage
    End Function

    Public Function GetExecutionResult() As Autodesk.Revit.UI.Result
        GetExecutionResult = ExecutionResult
    End Function

    Private Sub ShutdownRobot()
        ' When RobotApp is Nothing, the version is not queried, the flag stays False and the
        ' release branch runs.
        Dim isRecentVersion As Boolean = False
        If IsNothing(RobotApp) = False Then
            isRecentVersion = RobotVersionChecks.RobotVersionCache.IsVersion19Point3OrLater()
        End If
        If isRecentVersion = True Then
            RevitRobotSync.RobotUpdater.CloseRobotApplication(RobotApp)
        Else
            RevitRobotSync.RobotUpdater.ReleaseRobotObjects()
        End If
    End Sub


    Public Function ProbeRobot() As Boolean
        ' On Error Resume Next keeps an error here from reaching StartRobot.
        On Error Resume Next
        ProbeRobot = True
    End Function


    ''' <summary>
    ''' Inicializuje Robota
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub StartRobot()

        IsNoActiveModel = True
        ' Session and options are set up before RobotApp is used; outside headless mode,
        ' ShutdownRobot then acts on whatever application exists at that point.
        InitializeSession()
        InitializeOptions()

        If IsHeadless = False Then
            ShutdownRobot()
        End If

        ' Without an application the start ends here, so callers such as OpenRobotViews must test
        ' RobotApp for Nothing afterward.
        If IsNothing(RobotApp) = True Then
            Exit Sub
        End If

        ' The session is opened before any checks, so each early exit below first closes it and
        ' then releases the Robot objects.
        ModelLockHost.RobotSessionManager.OpenRobotSession(RobotApp)

        '' IF APPLICATION ALREADY EXISTED -> we check whether it is running

        If IsHeadless = False Then

            IsCalculating = True
            ' The first assignment is replaced by the negated probe result, so a probe that
            ' returns True leaves IsCalculating False and the start continues.
            IsCalculating = Not ProbeRobot()
            If IsCalculating = True Then
                ModelLockHost.RobotSessionManager.CloseRobotSession(RobotApp)
                ReleaseRobotObjects()
                Exit Sub
            End If
        Else
            IsCalculating = False
        End If

        RobotWasVisible = False
        If IsHeadless = False Then
            ' Any nonzero Visible counts as shown; a hidden application is rejected unless
            ' IsRevitSelectionMode is set.
            If (RobotApp.Visible = 0) And (IsRevitSelectionMode = False) Then
                ModelLockHost.RobotSessionManager.CloseRobotSession(RobotApp)
                ReleaseRobotObjects()
                Exit Sub
            End If
        Else
            If (RobotApp.Visible <> 0) Then
                RobotWasVisible = True  'tento program si nebude Robota zavirat. Toto plati jen pokud je IsHeadless = True
            End If
        End If

        ' Interactive mode is turned off in both modes before the point arrays are created.
        RobotApp.Interactive = False
        If IsHeadless = False Then
            RobotApp.Visible = True 'zobrazim Robot
        End If

        ' Both arrays come from the same factory call; ReleaseRobotObjects sets them back to
        ' Nothing.
        PointsArray = RobotApp.CmpntFactory.Create(41)
        EndPoints = RobotApp.CmpntFactory.Create(41)

    End Sub

    Public Sub ReleaseRobotObjects()
        ' The servers are cleared first, so the SetLabelServer call below receives Nothing and the
        ' design helpers no longer hold the old label server.
        ObjectServer = Nothing
        NodeServer = Nothing
        BarServer = Nothing
        LabelServer = Nothing
        CaseServer = Nothing
        PointsArray = Nothing
        EndPoints = Nothing
        RobotStructure = Nothing
        ProjectPreferences = Nothing
        RevitRobotSteelDesign.RevitRobotDesignHelpers.SetLabelServer(LabelServer)
        ' Only a COM wrapper is released (an in-process program object is not one).
        If IsNothing(RobotApp) = False AndAlso Marshal.IsComObject(RobotApp) Then
            Call Marshal.ReleaseComObject(RobotApp)
        End If
        ' RobotApp is cleared even when it was not a COM object, so StartRobot and OpenRobotViews
        ' then see no application.
        RobotApp = Nothing
    End Sub

    Public Sub CreateRobotProject()
        Dim templateName As String
        Dim templatePath As String
        Dim documentPath As String
        Dim documentTitle As String = RevitSections.SectionLoader.ActiveDocument.Title
        documentPath = RevitSections.SectionLoader.ActiveDocument.PathName
        IsNewProjectFromTemplate = False
        templateName = "building.rtt"
        ' The file name is appended straight to the directory returned by GetDirectory(5), with no
        ' separator added.
        templatePath = RobotApp.Preferences.GetDirectory(5) & templateName
        ' The template is used only when both tests pass; a version number of exactly 22.2 fails
        ' the strict comparison and falls back to a plain new project.
        If RobotVersionChecks.RobotVersionCache.GetVersionNumber() > 22.2 AndAlso FileChecks.FilePathHelper.GetFileSystem().FileExists(templatePath) Then
            RobotApp.Project.NewFromTemplate(templateName)
            IsNewProjectFromTemplate = True
        End If
        If IsNewProjectFromTemplate = False Then
            ' This runs whenever the template branch was skipped.
            RobotApp.Project.[New](7)
        End If
        ' The server handles are taken only after the new project exists. They belong to that
        ' project until RefreshRobotStructure replaces them or ReleaseRobotObjects clears them.
        RobotStructure = RobotApp.Project.Structure
        ProjectPreferences = RobotApp.Project.Preferences
        ObjectServer = RobotStructure.Objects
        NodeServer = RobotStructure.Nodes
        BarServer = RobotStructure.Bars
        LabelServer = RobotStructure.Labels
        CaseServer = RobotStructure.Cases
        RevitRobotSteelDesign.RevitRobotDesignHelpers.SetLabelServer(LabelServer)
        ' Counters restart for the new project: NodeCount starts at 1, while CurrentIndex and
        ' ErrorCount start at 0.
        CurrentIndex = 0
        NodeCount = 1
        ErrorCount = 0
        BarChangeSeen = False
        ' ShutdownRobot runs only after the servers are cached, and only outside headless mode.
        If IsHeadless = False Then
            ShutdownRobot()
        End If
    End Sub

    ''' <summary>
    ''' Aktualizuje objekt RobotStructure (structure) a nastavuje vychozi hodnoty promennych
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub RefreshRobotStructure()

        ' Unlike CreateRobotProject, this reuses the project already open; if no structure comes
        ' back, the server and selection fields keep their previous values.
        RobotStructure = RobotApp.Project.Structure

        If Not (RobotStructure Is Nothing) Then
            ObjectServer = RobotStructure.Objects
            NodeServer = RobotStructure.Nodes
            BarServer = RobotStructure.Bars
            LabelServer = RobotStructure.Labels
            CaseServer = RobotStructure.Cases
            Call RevitRobotSteelDesign.RevitRobotDesignHelpers.SetLabelServer(LabelServer)

            ' The two selections are fetched with the servers, so they are refreshed only when a
            ' structure exists.
            ObjectSelection = RobotStructure.Selections.Get(-2)
            AllSelection = RobotStructure.Selections.Get(0)
        End If

        ' The counters are reset even when no structure was found.
        CurrentIndex = 0

        NodeCount = 1
        BarCount = 0
        ErrorCount = 0
        BarChangeSeen = False 'cislovani nodu
    End Sub

#Region "Functions for unioning views at the end of data sending"

#Region "Unioning views"
    ''' <summary>
    ''' Starts Robot on demand and creates a project only when createProject is True, then clears
    ''' that flag so later calls reuse the project. It returns True on reaching the end; if Robot
    ''' cannot be started it reports through ResolveExportStatus and returns False.
    ''' </summary>
    Public Function OpenRobotViews(ByRef view As RobotOM.RobotView, ByRef createProject As Boolean, ByRef displaySaved As Boolean, ByRef loadsShown As Boolean, ByRef surfacesShown As Boolean) As Boolean

        If IsNothing(RobotApp) = True Then
            ProgressState.ProgressContext.BeginProgress(Localization.LocalizedStrings.ProgRMLoad(), 0, True)

            StartRobot()

            If IsNothing(RobotApp) = True Then
                ResolveExportStatus(0, False)
                Exit Function
            End If
        End If

        If (createProject) Then
            ProgressState.ProgressContext.BeginProgress(Localization.LocalizedStrings.ProgRMCreateProject(), 0, True)
            CreateRobotProject() 'otevreni projektu v Robotovi
            If IsHeadless = False Then
                ' Headless runs get no view, so the display settings are left alone and
                ' displaySaved keeps its incoming value.
                view = RobotApp.Project.ViewMngr.GetView(GetViewIndex())
            Else
                view = Nothing
            End If

            If Not view Is Nothing Then
                ' displaySaved is set only when a view exists, which tells the caller that
                ' loadsShown and surfacesShown were read from that view.
                displaySaved = True
                ' Flags 34 and 35 are read before they are switched off, so their earlier state
                ' goes back through the ByRef arguments; flags 36 and 27 are switched off without
                ' being saved.
                loadsShown = view.ParamsDisplay.IsOn(34)
                surfacesShown = view.ParamsDisplay.IsOn(35)

                view.ParamsDisplay.Set(34, False)
                view.ParamsDisplay.Set(35, False)

                view.ParamsDisplay.Set(36, False)
                view.ParamsDisplay.Set(27, False)
            End If
            ' Clearing the caller's flag stops the next call from creating another project.
            createProject = False

            REX.DRevit2Robot.SectionsCommon.SectionsInit()
            ' ObjectServer is valid here only because CreateRobotProject has just assigned it.
            ObjectServer.AutoRecalcHoles = False
        End If

        ' Sections are reset on every call, whether or not a project was created.
        RevitSections.SectionLoader.ResetSections()
        OpenRobotViews = True
    End Function

    Public Function GetViewIndex() As Integer

        ' Always returns view 1.
        GetViewIndex = 1
    End Function

    Public Function LoadProjectName(ByRef selectionPairsFound As Boolean) As Boolean
        Dim result As Boolean = False
        IsProjectLoaded = False
        selectionPairsFound = False
        ' IsProjectLoaded only records that sending a selection is enabled; selectionPairsFound
        ' adds whether pairs already exist.
        If (ElementIdResolver.IsSendSelectionEnabled() = True) Then
            IsProjectLoaded = True
            If (ElementIdResolver.HasSelectionPairs()) Then
                selectionPairsFound = True
            End If
        End If

        ' The stored-name check runs when selection sending is off or when pairs were found. With
        ' sending on and no pairs it is skipped and the function returns False; for example
        ' enabled True and pairs False gives Not (True And True), which is False.
        If Not (IsProjectLoaded And Not selectionPairsFound) Then
            Dim projectName As String = ElementIdResolver.GetStringParam("Revit Project Name")
            result = True

            ' A blank or empty stored name needs no confirmation, and the result stays True.
            If Not (Trim(projectName) = "") Then
                ' The prompt appears only when the stored file exists and differs from the active
                ' document's path. Under Option Compare Text the comparison ignores case, so paths
                ' that differ only in letter case count as the same file.
                If (FileChecks.FilePathHelper.GetFileSystem().FileExists(projectName) = True AndAlso Not projectName = RevitSections.SectionLoader.ActiveDocument.PathName) Then
                    Dim message As String
                    message = Localization.LocalizedStrings.WarnUpdateToDifferentFile()
                    message = message & vbCr
                    message = message & Localization.LocalizedStrings.WarnUpdateToDifferentFileAlt()
                    message = message & " "
                    message = message & projectName
                    message = message & vbCr
                    message = message & Localization.LocalizedStrings.AskContinue()
                    ' Yes rewrites the stored name to the active document's path, so the next
                    ' check passes without a prompt; No makes the result False.
                    If (MsgBox(message, vbYesNo, Localization.LocalizedStrings.Title()) = vbYes) Then
                        ElementIdResolver.SetStringParam("Revit Project Name", RevitSections.SectionLoader.ActiveDocument.PathName)
                    Else
                        result = False
                    End If
                End If
            End If
        End If
        Return result
    End Function

#End Region
#End Region

    ''' <summary>
    ''' Converts the curve's start and end, and for an arc its centre and normal, through
    ''' clTransform and writes the results into the ByRef arguments. Each incoming ByRef value is
    ''' copied into resultX to resultZ before the transform call. BarRotation is subtracted from
    ''' every Z coordinate before transforming.
    ''' </summary>
    Public Sub TransformCurve(ByVal curve As Autodesk.Revit.DB.Curve, ByRef isArc As Object, ByRef startX As Object,
                  ByRef startY As Object, ByRef startZ As Object, ByRef endX As Object,
                  ByRef endY As Object, ByRef endZ As Object, ByRef centerX As Object,
                  ByRef centerY As Object, ByRef centerZ As Object, ByRef normalX As Object,
                  ByRef normalY As Object, ByRef normalZ As Object)

        Dim startTransform As clTransform = clTransform.Instance
        Dim pointX As Double
        Dim pointY As Double
        Dim pointZ As Double
        Dim resultX As Double
        Dim resultY As Double
        Dim resultZ As Double

        Dim curveArc As Autodesk.Revit.DB.Arc


        pointX = curve.EndPoint(0).X
        pointY = curve.EndPoint(0).Y
        pointZ = curve.EndPoint(0).Z - BarRotation
        resultX = startX
        resultY = startY
        resultZ = startZ
        startTransform.PointRST2RSA(pointX, pointY, pointZ, resultX, resultY, resultZ)
        startZ = resultZ
        startY = resultY
        startX = resultX

        ' The shared Revit2Any bounds restart from this start point, so after the call they
        ' reflect only this curve's two end points; the arc centre never feeds them.
        Revit2Any.MinX = startX
        Revit2Any.MinY = startY
        Revit2Any.MinZ = startZ

        Revit2Any.MaxX = startX
        Revit2Any.MaxY = startY
        Revit2Any.MaxZ = startZ

        Dim endTransform As clTransform = clTransform.Instance
        Dim endPointX As Double
        Dim endPointY As Double
        Dim endPointZ As Double

        endPointX = curve.EndPoint(1).X
        endPointY = curve.EndPoint(1).Y
        endPointZ = curve.EndPoint(1).Z - BarRotation
        resultX = endX
        resultY = endY
        resultZ = endZ
        endTransform.PointRST2RSA(endPointX, endPointY, endPointZ, resultX, resultY, resultZ)
        endZ = resultZ
        endY = resultY
        endX = resultX

        ' The end coordinates go to UpdateMinMax against bounds that were just reset from the
        ' start point.
        Revit2Any.UpdateMinMax(endX, Revit2Any.MinX, Revit2Any.MaxX)
        Revit2Any.UpdateMinMax(endY, Revit2Any.MinY, Revit2Any.MaxY)
        Revit2Any.UpdateMinMax(endZ, Revit2Any.MinZ, Revit2Any.MaxZ)

        ' For any curve type other than Arc, isArc stays False and the centre and normal arguments
        ' are left as passed in.
        isArc = False
        If (TypeOf curve Is Autodesk.Revit.DB.Arc) Then
            curveArc = curve
            isArc = True

            Dim centerTransform As clTransform = clTransform.Instance
            Dim centerPointX As Double
            Dim centerPointY As Double
            Dim centerPointZ As Double

            centerPointX = curveArc.Center.X
            centerPointY = curveArc.Center.Y
            ' The centre gets the same Z shift as the end points, so all three positions stay
            ' consistent.
            centerPointZ = curveArc.Center.Z - BarRotation
            resultX = centerX
            resultY = centerY
            resultZ = centerZ
            centerTransform.PointRST2RSA(centerPointX, centerPointY, centerPointZ, resultX, resultY, resultZ)
            centerZ = resultZ
            centerY = resultY
            centerX = resultX

            Dim normalTransform As clTransform = clTransform.Instance
            Dim arcNormal As XYZ

            arcNormal = curveArc.Normal

            resultX = normalX
            resultY = normalY
            resultZ = normalZ


            ' The normal is a direction, so it goes through DirectionRST2RSA and gets no
            ' BarRotation shift.
            normalTransform.DirectionRST2RSA(arcNormal, resultX, resultY, resultZ)
            normalZ = resultZ
            normalY = resultY
            normalX = resultX
        End If

    End Sub

    'pomocna funkce predavajici boolean hodnotu v jake presne je rovnaji vstupni cisla.
    ' velikost rozdilu, pri kterem jsou cisla pokladany za stejna je dodana nebo
    ' implicitne tolerance = 0.0001
    Private Function AreClose(ByVal a As Double, ByVal b As Double, Optional ByVal tolerance As Double = 0.0001) As Boolean

        ' The test is strictly less-than, so a difference equal to the tolerance is not close.
        ' With the default 0.0001, AreClose(1.0, 1.00005) is True and AreClose(1.0, 1.0002) is
        ' False.
        If (Math.Abs(a - b) < tolerance) Then
            AreClose = True
        Else : AreClose = False
        End If
    End Function

    Private Function IsApproximatelyEqual(ByVal a As Double, ByVal b As Double) As Boolean
        ' This is a looser test: 2.0 and 2.0005 count as equal here, while 2.0 and 2.002 do not.
        IsApproximatelyEqual = AreClose(a, b, 0.001)
    End Function


    Public Function TryGetPoint(conditions As Autodesk.Revit.DB.BoundaryConditions, ByRef x As Double, ByRef y As Double, ByRef z As Double) As Boolean
        Dim succeeded As Boolean = False

        ' On an error, control jumps to ErrorHandler with succeeded still False; on success,
        ' execution falls through the same label and returns True.
        On Error GoTo ErrorHandler

        Dim transform As clTransform = clTransform.Instance
        transform.PointRST2RSA(conditions.Point, x, y, z)
        succeeded = True

ErrorHandler:
        Return succeeded
    End Function

    Public Function IsFixedSupport(conditions As Autodesk.Revit.DB.BoundaryConditions) As Boolean
        Dim isFixed As Boolean = False

        On Error GoTo ErrorHandler

        ' The parameter is looked up by a built-in parameter enum value given as a number. Only an
        ' integer-stored value of 2 counts as fixed; a missing parameter, another storage type or
        ' any error leaves the result False.
        Dim boundaryParam As Autodesk.Revit.DB.Parameter = RevitParameters.GetParameterByEnum(conditions, CType(-1140500, BuiltInParameter))
        If Not boundaryParam Is Nothing Then
            If boundaryParam.StorageType = StorageType.Integer Then
                Dim paramValue As Integer = boundaryParam.AsInteger
                If paramValue = 2 Then
                    isFixed = True
                End If
            End If
        End If

' Both normal fall-through and the error jump reach this line.
ErrorHandler:
        Return isFixed
    End Function


    Public Sub ExportElement(ByVal element As Autodesk.Revit.DB.Element, ByVal curves As Autodesk.Revit.DB.CurveArray _
       , ByVal hostElement As Autodesk.Revit.DB.Element, ByVal conditions As Autodesk.Revit.DB.BoundaryConditions)
        ' ContainsArc runs after ReplaceArcsInCurves, so the choice between the two footing
        ' builders depends on the curve array as that call leaves it.
        RevitSections.SectionLoader.ReplaceArcsInCurves(curves)
        If Revit2Any.ContainsArc(curves) = True Then
            ' Both builders receive the same element, curves, host element and boundary
            ' conditions; only the arc test decides which one runs.
            CreateFootingWithArcs(element, curves, hostElement, conditions)
        Else
            CreateFootingFromCurves(element, curves, hostElement, conditions)
        End If
    End Sub


End Module
End Namespace
