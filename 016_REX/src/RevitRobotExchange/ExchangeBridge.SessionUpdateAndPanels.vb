Option Compare Text

Imports Autodesk.Revit.DB
Imports Autodesk.Revit.DB.Structure
Imports REX.DRevit2Robot

Namespace RevitRobotExchange
Partial Module ExchangeBridge

#Region "Session"
    ''' <summary>
    ''' Combination ids per element: while the parameters are read it shares the case map, before
    ''' the write the element map (see RobotLoadExporter).
    ''' </summary>
    Public ElemCombinationRuids As clRobotElemRUIDs

    ''' <summary>
    ''' Kinds of the sent elements, parallel to ElementIds.
    ''' </summary>
    Public ElementKinds() As Integer

    ''' <summary>
    ''' The command's host: its data, application, active document and window.
    ''' </summary>
    Public Sub SetCommandData(ByVal commandData As Autodesk.Revit.UI.ExternalCommandData)
        RevitSections.SectionLoader.ExternalCommandData = commandData
        RevitSections.SectionLoader.RevitApplication = commandData.Application.Application
        RevitSections.SectionLoader.ActiveDocument = commandData.Application.ActiveUIDocument.Document
        RevitSections.SectionLoader.UpdateRevitWindow()
        If ProgressState.ProgressContext.Context Is Nothing Then StartEngine(commandData)
        ' The content converters of the host's document (InitializeConverters sets them up).
        ContentConverter = New REX.ContentGenerator.Converters.RVTFamilyConverter(commandData, True)
        FamilyConverter = New REX.ContentGenerator.Converters.REXFamilyConverter()
        IsGlobalInitialized = False
        IsConverterConfigured = False
        ' Each command attaches anew to the analysis program that runs now (StartRobot), with its
        ' structure, servers and current selection; an earlier command's attachment is let go.
        ReleaseRobotObjects()
    End Sub

    ''' <summary>
    ''' A command that the host starts itself (not through the extension's Application) gets the
    ''' engine's context as DirectRevitAccess makes it: the host's objects in it and the engine
    ''' loaded, so progress, errors and the analysis program's engine work as under the extension.
    ''' </summary>
    Private Sub StartEngine(ByVal commandData As Autodesk.Revit.UI.ExternalCommandData)
        Dim context As New Autodesk.REX.Common.REXContext
        context.Control.Parent = RevitSections.SectionLoader.RevitWindow
        context.Product.Type = Autodesk.REX.Common.REXInterfaceType.Revit
        context.Product.Objects("ExternalCommandData") = commandData
        Dim environment As New Autodesk.REX.Common.REXEnvironment("2011")
        If environment.LoadEngine(context) Then ProgressState.ProgressContext.Initialize(context)
    End Sub

    ''' <summary>
    ''' Attaches RobotApp to the running analysis program (a new application object shares the
    ''' running instance). RobotApp stays Nothing when the program cannot be reached.
    ''' </summary>
    Private Sub InitializeSession()
        ClearComSession()
        If RobotApp Is Nothing Then
            Try
                RobotApp = New RobotOM.RobotApplicationClass
            Catch ex As System.Exception
                RobotApp = Nothing
                If ErrorLog IsNot Nothing Then ErrorLog.WriteError(Localization.LocalizedStrings.GP() & " " & ex.Message, -1)
            End Try
        End If
        If RobotApp IsNot Nothing Then
            IsNoActiveModel = (RobotApp.Project Is Nothing)
        End If
    End Sub

    ''' <summary>
    ''' The options of the run exist before the analysis program is started: send options unless an
    ''' update runs, and the common options.
    ''' </summary>
    Private Sub InitializeOptions()
        If SendOptions Is Nothing AndAlso UpdateOptions Is Nothing Then SendOptions = New clSendOptions()
        If CommonOptions Is Nothing Then CommonOptions = New clCommonOptions()
    End Sub

    ''' <summary>
    ''' The structure, its servers and the project preferences of the model open in the analysis
    ''' program; its current selection is the one the update may be limited to.
    ''' </summary>
    Private Sub InitRobotMessaging()
        RefreshRobotStructure()
        RobotSelection = ObjectSelection
        If RobotApp IsNot Nothing AndAlso RobotApp.Project IsNot Nothing Then
            ProjectPreferences = RobotApp.Project.Preferences
        End If
    End Sub

    ''' <summary>
    ''' Ends a successful send: the engine contexts loaded for the analysis program go.
    ''' </summary>
    Public Sub RexFinish()
        EngineLoader = Nothing
    End Sub

    ''' <summary>
    ''' Shows the analysis program, so that the user sees the selection just made there.
    ''' </summary>
    Public Sub ShowSelection()
        If RobotApp Is Nothing Then Return
        If RobotApp.Visible = 0 Then RobotApp.Visible = 1
    End Sub

    ''' <summary>
    ''' Every storey is shown again: the storey filter goes.
    ''' </summary>
    Private Sub ActivateAllStoreys()
        If RobotStructure Is Nothing Then Return
        RobotStructure.Storeys.FilterStorey = Nothing
    End Sub

    ''' <summary>
    ''' The geometry analyser may extend bars and add rigid links when corrections are allowed.
    ''' </summary>
    Private Sub ConfigureGeoAnalyser(ByVal analyser As Object, ByVal allowCorrections As Boolean)
        analyser.CanExtendBars = allowCorrections
        analyser.CanUseRigidLinks = allowCorrections
    End Sub
#End Region

#Region "Update"
    ''' <summary>
    ''' Without a filter of its own the update takes every element (the selection captured at the
    ''' start stays in place).
    ''' </summary>
    Private Sub InitFilterCriteria()
        If Filter Is Nothing Then Filter = New clFilter(False)
    End Sub

    Private Sub ReportNoChanges()
        If ErrorLog IsNot Nothing Then ErrorLog.WriteNote(Localization.LocalizedStrings.LogInfoNoUpdate(), -1)
    End Sub

    ''' <summary>
    ''' Keeps only the ids of elements in the captured Revit selection; count follows.
    ''' </summary>
    Private Sub FilterRevitSelection(ByRef ids() As ElementId, ByRef count As Integer)
        If Filter Is Nothing OrElse Filter.NoFilter Then Return
        Dim kept As Integer = 0
        Dim i As Integer
        For i = 0 To count - 1
            Dim element As Element = RevitSections.SectionLoader.ActiveDocument.Element(ids(i))
            If element IsNot Nothing AndAlso Filter.exist(element) Then
                ids(kept) = ids(i)
                kept += 1
            End If
        Next
        count = kept
    End Sub

    Private Function GetRobotObject(ByVal index As Integer, ByVal objects As RobotOM.RobotLabelCollection) As RobotOM.RobotObjObject
        Return TryCast(objects.Get(index), RobotOM.RobotObjObject)
    End Function

    Private Function GetRobotBar(ByVal index As Integer, ByVal bars As RobotOM.RobotLabelCollection) As RobotOM.RobotBar
        Return TryCast(bars.Get(index), RobotOM.RobotBar)
    End Function

    ''' <summary>
    ''' The panel's label goes back to the floor or wall it came from.
    ''' </summary>
    Private Sub UpdateRobotPanel(ByVal robotObject As RobotOM.RobotObjObject, ByVal floor As Floor, ByVal wall As Wall)
        If floor IsNot Nothing Then
            RevitRobotBridge.ParameterSync.WriteObjectLabelToElement(robotObject, floor)
        ElseIf wall IsNot Nothing Then
            RevitRobotBridge.ParameterSync.WriteObjectLabelToElement(robotObject, wall)
        End If
    End Sub
#End Region

#Region "Panels"
    ''' <summary>
    ''' A straight-edged panel goes out as a contour like any other.
    ''' </summary>
    Private Sub ExportSimplePanel(ByVal element As Element, ByVal curves As CurveArray, ByRef index As Integer, ByVal mode As Boolean)
        ExportCurves(element, curves, index, mode)
    End Sub

    Private Sub SetFloorObjectType(ByVal robObj As RobotOM.RobotObjObject)
        SetConstraintObjectType(robObj)
    End Sub

    ''' <summary>
    ''' Rounds the arc's points to a micrometre, so that its ends meet the neighbouring segments.
    ''' </summary>
    Private Sub AdjustArcSegment(ByVal arc As RobotOM.RobotGeoSegmentArc, ByVal roundPoints As Boolean)
        If Not roundPoints Then Return
        arc.P1.Set(Math.Round(arc.P1.X, 6), Math.Round(arc.P1.Y, 6), Math.Round(arc.P1.Z, 6))
        arc.P2.Set(Math.Round(arc.P2.X, 6), Math.Round(arc.P2.Y, 6), Math.Round(arc.P2.Z, 6))
    End Sub

    ''' <summary>
    ''' The panel sent for the host element and its edges; both Nothing when the host was not sent.
    ''' </summary>
    Private Sub GetEdgePath(ByVal hostElement As Element, ByRef robotObject As RobotOM.RobotObjObject, ByRef edges As RobotOM.IRobotCollection)
        robotObject = Nothing
        edges = Nothing
        If hostElement Is Nothing OrElse BarElementMap Is Nothing Then Return
        If Not BarElementMap._reverseMap.Exists(hostElement.Id.IntegerValue) Then Return
        Dim objectNumber As Integer = ObjectServer.FindWithId(CInt(BarElementMap._reverseMap.Item(hostElement.Id.IntegerValue)))
        If objectNumber <= 0 OrElse ObjectServer.Exist(objectNumber) = 0 Then Return
        robotObject = TryCast(ObjectServer.Get(objectNumber), RobotOM.RobotObjObject)
        If robotObject IsNot Nothing Then edges = robotObject.Main.Edges
    End Sub

    ''' <summary>
    ''' True when the node lies on an edge of a panel (a support on a bearing wall).
    ''' </summary>
    Private Function IsNodeAtPanel(ByVal node As RobotOM.RobotNode) As Boolean
        Dim geom As New clRBCT_Geom
        Dim nodePoint() As Double = New Double(3) {node.X, node.Y, node.Z, 0.0}
        Dim objects As RobotOM.RobotLabelCollection = CType(ObjectServer.GetAll(), RobotOM.RobotLabelCollection)
        Dim i As Integer, j As Integer
        For i = 1 To objects.Count
            Dim robotObject As RobotOM.RobotObjObject = TryCast(objects.Get(i), RobotOM.RobotObjObject)
            If robotObject Is Nothing OrElse robotObject.Main Is Nothing Then Continue For
            If robotObject.Main.Attribs.Meshed = 0 Then Continue For
            Dim points As RobotOM.IRobotCollection = robotObject.Main.DefPoints
            For j = 1 To points.Count
                Dim p1 As RobotOM.RobotGeoPoint3D = points.Get(j)
                Dim p2 As RobotOM.RobotGeoPoint3D = points.Get(If(j = points.Count, 1, j + 1))
                If geom.test_point_on_segment(New Double(3) {p1.X, p1.Y, p1.Z, 0.0}, New Double(3) {p2.X, p2.Y, p2.Z, 0.0}, nodePoint, Tolerance) Then
                    Return True
                End If
            Next
        Next
        Return False
    End Function

    ''' <summary>
    ''' The defining points of the panel in Revit coordinates (feet).
    ''' </summary>
    Private Function GetPanelPoints(ByVal mainPart As RobotOM.RobotObjPartMain) As List(Of XYZ)
        Dim result As New List(Of XYZ)
        Dim points As RobotOM.IRobotCollection = mainPart.DefPoints
        Dim i As Integer
        For i = 1 To points.Count
            Dim p As RobotOM.RobotGeoPoint3D = points.Get(i)
            If p IsNot Nothing Then result.Add(clTransform.Instance.PointRSA2RST(p.X, p.Y, p.Z))
        Next
        Return result
    End Function

    Private Function NewLine(ByVal p1 As XYZ, ByVal p2 As XYZ) As Line
        Return RevitSections.SectionLoader.RevitApplication.Create.NewLineBound(p1, p2)
    End Function

    ''' <summary>
    ''' The closed outline of a horizontal panel: False when it has fewer than three points or is
    ''' not horizontal.
    ''' </summary>
    Private Function GetFloorContour(ByVal robotObj As RobotOM.RobotObjObject, ByVal mainPart As RobotOM.RobotObjPartMain, ByRef contour As CurveArray) As Boolean
        Dim points As List(Of XYZ) = GetPanelPoints(mainPart)
        If points.Count < 3 Then Return False
        Dim i As Integer
        For i = 1 To points.Count - 1
            If Math.Abs(points(i).Z - points(0).Z) > Tolerance / FeetToMeters Then Return False
        Next
        contour = New CurveArray
        For i = 0 To points.Count - 1
            Dim p1 As XYZ = points(i), p2 As XYZ = points((i + 1) Mod points.Count)
            If p1.DistanceTo(p2) > Tolerance / FeetToMeters Then contour.Append(NewLine(p1, p2))
        Next
        Return contour.Size >= 3
    End Function

    ''' <summary>
    ''' A vertical panel as a wall: its base line at the lowest point, between the two points
    ''' farthest apart in plan, its base elevation and height (feet) and no offsets.
    ''' </summary>
    Private Function GetWallContour(ByVal robotObj As RobotOM.RobotObjObject, ByVal mainPart As RobotOM.RobotObjPartMain, ByRef contour As CurveArray, _
                                    ByRef baseZ As Double, ByRef height As Double, ByRef baseOffset As Double, ByRef topOffset As Double) As Boolean
        Dim points As List(Of XYZ) = GetPanelPoints(mainPart)
        If points.Count < 3 Then Return False
        Dim minZ As Double = points(0).Z, maxZ As Double = points(0).Z
        Dim first As XYZ = Nothing, second As XYZ = Nothing, longest As Double = -1.0
        For Each p As XYZ In points
            minZ = Math.Min(minZ, p.Z)
            maxZ = Math.Max(maxZ, p.Z)
            For Each q As XYZ In points
                Dim d As Double = Math.Sqrt((p.X - q.X) ^ 2 + (p.Y - q.Y) ^ 2)
                If d > longest Then
                    longest = d
                    first = p
                    second = q
                End If
            Next
        Next
        If longest <= Tolerance / FeetToMeters OrElse maxZ - minZ <= Tolerance / FeetToMeters Then Return False
        ' A vertical panel: every point lies on the plan line between the two far points.
        Dim ux As Double = (second.X - first.X) / longest, uy As Double = (second.Y - first.Y) / longest
        For Each p As XYZ In points
            If Math.Abs((p.X - first.X) * uy - (p.Y - first.Y) * ux) > Tolerance / FeetToMeters Then Return False
        Next
        contour = New CurveArray
        contour.Append(NewLine(New XYZ(first.X, first.Y, minZ), New XYZ(second.X, second.Y, minZ)))
        baseZ = minZ
        height = maxZ - minZ
        baseOffset = 0.0
        topOffset = 0.0
        Return True
    End Function

    ''' <summary>
    ''' The outline of an opening: horizontal (no height) or vertical (its base and height).
    ''' </summary>
    Private Function GetOpeningContour(ByVal robotObj As RobotOM.RobotObjObject, ByVal mainPart As RobotOM.RobotObjPartMain, ByRef contour As CurveArray, _
                                       ByRef openingHeight As Double, ByRef openingBase As Double) As Boolean
        If GetFloorContour(robotObj, mainPart, contour) Then
            openingHeight = 0.0
            openingBase = contour(0).EndPoint(0).Z
            Return True
        End If
        Dim baseOffset As Double, topOffset As Double
        Return GetWallContour(robotObj, mainPart, contour, openingBase, openingHeight, baseOffset, topOffset)
    End Function

    ''' <summary>
    ''' The single point of an analytical model in analysis-program coordinates.
    ''' </summary>
    Private Function TryGetAnalyticalPoint(ByVal analyticalModel As AnalyticalModel, ByRef x As Double, ByRef y As Double, ByRef z As Double) As Boolean
        If analyticalModel Is Nothing OrElse Not analyticalModel.IsSinglePoint Then Return False
        Dim p As XYZ = analyticalModel.GetPoint
        If p Is Nothing Then Return False
        clTransform.Instance.PointRST2RSA(p.X, p.Y, p.Z, x, y, z)
        Return True
    End Function
#End Region

End Module
End Namespace
