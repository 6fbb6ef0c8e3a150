' Moves structural axis grids between Revit and Robot in both directions. On the Revit-to-Robot
' path, AddGrid and AddView fill the module-level GridElements and ViewElements sets.
' GroupGridsByRange then sorts the grids into gridGroups by the vertical span they cover, and
' SyncAxisGroup writes each group as a Robot cartesian axis grid whose X and Y come from the grid
' lines and whose Z comes from the levels in that span. On the Robot-to-Revit path, CreateAxes
' reads each cartesian Robot grid, ensures matching levels and draws Revit grids.
' InitializeElementSets must run before the sets are filled or cleared, and both entry points do
' nothing unless the Robot version number exceeds 21.8.
Option Compare Text
Imports Autodesk.Revit.UI
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.Attributes
Imports REX.DRevit2Robot
Imports RobotOM
Imports RevitSections
Imports RevitRobotExchange
Imports RobotVersionChecks
Imports LevelSync

Namespace RevitAxisSync
Partial Module AxisGridSyncTool
    ''' <summary>
    ''' Revit grids queued by AddGrid; it is Nothing until InitializeElementSets runs, and
    ''' GroupGridsByRange reads every grid in it.
    ''' </summary>
    Public GridElements As ElementSet
    ''' <summary>
    ''' Views queued by AddView, limited to elevation, 3D, engineering plan and floor plan views;
    ''' GroupGridsByRange measures each grid's vertical extent in them.
    ''' </summary>
    Public ViewElements As ElementSet
    ''' <summary>
    ''' Backing value for EnabledFlag; InitializeElementSets and ClearAll reset it to False.
    ''' </summary>
    Private enabledFlagValue As Boolean = False
    Private hasAxisGrids As Boolean = False

    ''' <summary>
    ''' Set once the Robot axis manager has been queried; ClearAll does not reset it, so
    ''' HasAxisGridsInProject keeps returning the first cached answer.
    ''' </summary>
    Private axisGridsChecked As Boolean = False
    Private gridNameMap As New Dictionary(Of String, String)

    Private currentEntry As KeyValuePair(Of Double, String)
    ''' <summary>
    ''' Maps a group key (a level name, a level range such as "L1..L3", or a between/below/above
    ''' elevation string) to the pair of LevelTable indices (lower, upper) found for the first grid
    ''' that produced that key, plus the set of Revit grids sharing it.
    ''' </summary>
    Private gridGroups As New Dictionary(Of String, KeyValuePair(Of KeyValuePair(Of Integer, Integer), ElementSet))
    Private Const Tolerance As Double = 0.000001
    ''' <summary>
    ''' Maximum endpoint coordinate difference for a grid line to count as lying along the Y or X
    ''' axis in CollectGridCoordinates; a line whose endpoints differ by less than this in both X
    ''' and Y is skipped.
    ''' </summary>
    Private Const AxisTolerance As Double = 9.999999999999999E-05
    ''' <summary>
    ''' Prefixes for group keys when a grid's extent cannot be bracketed by levels; each is followed
    ''' by the min and max elevations converted with ExchangeBridge.FeetToMeters.
    ''' </summary>
    Private Const RangeBetween As String = "between"
    Private Const RangeBelow As String = "below"
    Private Const RangeAbove As String = "above"

    ''' <summary>
    ''' Creates fresh empty element sets through the Revit application; AddGrid, AddView and
    ''' ClearAll dereference these sets, so this must be called first.
    ''' </summary>
    Public Sub InitializeElementSets()
        enabledFlagValue = False
        GridElements = SectionLoader.RevitApplication.Create.NewElementSet
        ViewElements = SectionLoader.RevitApplication.Create.NewElementSet
    End Sub

    ''' <summary>
    ''' Resets state between runs; gridGroups must be cleared here because GroupGridsByRange only
    ''' ever adds to it.
    ''' </summary>
    Public Sub ClearAll()
        enabledFlagValue = False
        gridNameMap.Clear()
        gridGroups.Clear()
        GridElements.Clear()
        ViewElements.Clear()
    End Sub

    ''' <summary>
    ''' Mode 0 clears the flag, 1 sets it, and any other value, including the default -1, only reads
    ''' it; for example EnabledFlag(1) returns True and a later EnabledFlag() also returns True.
    ''' </summary>
    Public Function EnabledFlag(Optional ByVal mode As Integer = -1) As Boolean
        If mode = 0 Then
            enabledFlagValue = False
        ElseIf mode = 1 Then
            enabledFlagValue = True
        End If
        Return enabledFlagValue
    End Function

    Public Function HasAxisGridsInProject() As Boolean
        If axisGridsChecked = False Then
            Dim axisManager = ExchangeBridge.RobotApp.Project.AxisMngr
            If Not axisManager Is Nothing Then
                Dim axisCount = axisManager.Count
                ' A nonzero count converts to True, so any axis grid at all counts.
                If axisCount Then
                    hasAxisGrids = True
                Else
                    hasAxisGrids = False
                End If
                ' The answer is cached only when the axis manager exists; if it is Nothing, False
                ' is returned and the query is retried on the next call.
                axisGridsChecked = True
            End If
        End If
        Return hasAxisGrids
    End Function

#Region "ImportConstructionGrids"

    ''' <summary>
    ''' Revit grids are created from Robot axes only when the Robot version number is above 21.8;
    ''' 21.8 itself is excluded.
    ''' </summary>
    Public Sub CreateAxesIfSupported(ByVal CreDoc As Autodesk.Revit.Creation.Document)
        If RobotVersionCache.GetVersionNumber() > 21.8 Then CreateAxes(CreDoc)
    End Sub

    ''' <summary>
    ''' Same version gate for the Revit-to-Robot direction.
    ''' </summary>
    Public Sub SyncAxesIfSupported()
        If RobotVersionCache.GetVersionNumber() > 21.8 Then SyncAxes()
    End Sub

    Public Sub AddGrid(ByVal RV_Grid As Grid)
        GridElements.Insert(RV_Grid)
    End Sub

    ''' <summary>
    ''' Other view types are ignored, so they never contribute to grid extents.
    ''' </summary>
    Public Sub AddView(ByVal RV_View As View)
        Dim viewDirection = RV_View.ViewDirection
        Select Case RV_View.ViewType
            Case ViewType.Elevation : ViewElements.Insert(RV_View)
            Case ViewType.ThreeD : ViewElements.Insert(RV_View)
            Case ViewType.EngineeringPlan : ViewElements.Insert(RV_View)
            Case ViewType.FloorPlan : ViewElements.Insert(RV_View)
        End Select
    End Sub

    ''' <summary>
    ''' For each collected grid, finds its lowest and highest elevation across the collected views,
    ''' turns that span into a group key from the level table and adds the grid to the matching
    ''' gridGroups entry. Grids whose extents give no elevation in any view are left out of every
    ''' group.
    ''' </summary>
    Public Sub GroupGridsByRange()
        Dim grid As Grid
        Dim gridEnumerator As System.Collections.IEnumerator
        Dim view As View
        Dim axisIndex As Integer
        Dim viewEnumerator As System.Collections.IEnumerator
        Dim elevation As Double, maxElevation As Double
        Dim hasMin As Boolean, hasMax As Boolean, minElevation As Double
        Dim foundMin As Boolean
        Dim foundMax As Boolean, hasValue As Boolean, groupElements As ElementSet
        gridEnumerator = GridElements.GetEnumerator
        gridEnumerator.Reset()

        Do While gridEnumerator.MoveNext
            grid = gridEnumerator.Current
            foundMin = False
            foundMax = True
            hasMin = False
            hasMax = False
            hasValue = False
            ' Index 2 selects the Z dimension of the extent box queried through MinEnabled and
            ' MaxEnabled.
            axisIndex = 2
            viewEnumerator = ViewElements.GetEnumerator
            viewEnumerator.Reset()
            Do While viewEnumerator.MoveNext
                view = viewEnumerator.Current
                ' First pass: elevation and 3D views only, and only those looking almost exactly
                ' along X or Y.
                If Not view.ViewType = ViewType.EngineeringPlan And Not view.ViewType = ViewType.FloorPlan Then
                    If Math.Abs(view.ViewDirection.X) > 0.9999 Or Math.Abs(view.ViewDirection.Y) > 0.9999 Then
                        Dim box = GetGridExtents(grid, view)
                        If Not box Is Nothing Then
                            hasValue = True
                            ' For the lower bound the box's Min.Z is preferred and Max.Z is the
                            ' fallback when only the maximum is enabled; a box with neither
                            ' enabled contributes nothing.
                            If box.MinEnabled(axisIndex) = True Then
                                elevation = box.Min.Z
                            ElseIf box.MaxEnabled(axisIndex) = True Then
                                elevation = box.Max.Z
                            Else
                                hasValue = False
                            End If
                            If hasValue = True Then
                                foundMin = True
                                If hasMin = False Then
                                    minElevation = elevation
                                    hasMin = True
                                Else
                                    If minElevation > elevation Then minElevation = elevation
                                End If
                            End If
                            ' hasValue is reset because the min branch may have cleared it; the
                            ' upper bound prefers Max.Z and falls back to Min.Z.
                            hasValue = True
                            If box.MaxEnabled(axisIndex) = True Then
                                elevation = box.Max.Z
                            ElseIf box.MinEnabled(axisIndex) = True Then
                                elevation = box.Min.Z
                            Else
                                hasValue = False
                            End If
                            If hasValue = True Then
                                foundMax = True
                                If hasMax = False Then
                                    maxElevation = elevation
                                    hasMax = True
                                Else
                                    If maxElevation < elevation Then maxElevation = elevation
                                End If
                            End If
                        End If
                    End If
                End If
            Loop
            ' Plan views are consulted only when the first pass left a bound unset; they feed the
            ' same running minimum and maximum, so a bound already found can still be widened.
            If hasMin = False Or hasMax = False Then
                viewEnumerator.Reset()
                Do While viewEnumerator.MoveNext
                    view = viewEnumerator.Current
                    If view.ViewType = ViewType.EngineeringPlan Or view.ViewType = ViewType.FloorPlan Then
                        Dim planBox = GetGridExtents(grid, view)
                        If Not planBox Is Nothing Then
                            hasValue = True
                            If planBox.MinEnabled(axisIndex) = True Then
                                elevation = planBox.Min.Z
                            ElseIf planBox.MaxEnabled(axisIndex) = True Then
                                elevation = planBox.Max.Z
                            Else
                                hasValue = False
                            End If
                            If hasValue = True Then
                                foundMin = True
                                If hasMin = False Then
                                    minElevation = elevation
                                    hasMin = True
                                Else
                                    If minElevation > elevation Then minElevation = elevation
                                End If
                            End If
                            hasValue = True
                            If planBox.MaxEnabled(axisIndex) = True Then
                                elevation = planBox.Max.Z
                            ElseIf planBox.MinEnabled(axisIndex) = True Then
                                elevation = planBox.Min.Z
                            Else
                                hasValue = False
                            End If
                            If hasValue = True Then
                                foundMax = True
                                If hasMax = False Then
                                    maxElevation = elevation
                                    hasMax = True
                                Else
                                    If maxElevation < elevation Then maxElevation = elevation
                                End If
                            End If
                        End If
                    End If
                Loop
            End If

            ' A grid is grouped only when both bounds are known.
            If hasMin = True And hasMax = True Then
                Dim hasLowerLevel As Boolean, hasUpperLevel As Boolean, groupKey As String, lowerIndex As Integer, upperIndex As Integer
                ' A negative index from either LevelTable lookup means no usable level, and a
                ' lower index above the upper one means no level lies within the span, which
                ' clears both flags.
                lowerIndex = LevelTable.FindIndexAtOrAbove(minElevation)
                upperIndex = LevelTable.FindIndexAtOrBelow(maxElevation)
                hasLowerLevel = True
                hasUpperLevel = True
                If lowerIndex < 0 Then hasLowerLevel = False
                If upperIndex < 0 Then hasUpperLevel = False
                If lowerIndex > upperIndex Then
                    hasLowerLevel = False
                    hasUpperLevel = False
                End If
                groupKey = ""
                If hasLowerLevel = False And hasUpperLevel = False Then
                    ' No level inside the span gives "between <min>..<max>", a missing upper index
                    ' gives "below ..." and a missing lower index gives "above ...". Str puts a
                    ' leading space before non-negative numbers and always uses a period for
                    ' decimals, hence the Trim calls.
                    groupKey = RangeBetween & " " & Trim(Str(minElevation * ExchangeBridge.FeetToMeters)) & ".." & Trim(Str(maxElevation * ExchangeBridge.FeetToMeters))
                ElseIf hasUpperLevel = False Then
                    groupKey = RangeBelow & " " & Trim(Str(minElevation * ExchangeBridge.FeetToMeters)) & ".." & Trim(Str(maxElevation * ExchangeBridge.FeetToMeters))
                ElseIf hasLowerLevel = False Then
                    groupKey = RangeAbove & " " & Trim(Str(minElevation * ExchangeBridge.FeetToMeters)) & ".." & Trim(Str(maxElevation * ExchangeBridge.FeetToMeters))
                Else
                    ' With both levels found, the key is the lower level's name, or "lower..upper"
                    ' when they differ; for example, indices 1 and 3 named L1 and L3 give
                    ' "L1..L3".
                    groupKey = groupKey & LevelTable.GetLevelName(lowerIndex)
                    If lowerIndex <> upperIndex Then
                        groupKey = groupKey & ".."
                        groupKey = groupKey & LevelTable.GetLevelName(upperIndex)
                    End If
                End If
                If groupKey <> "" Then
                    ' The first grid to produce a key fixes that group's level index pair; later
                    ' grids with the same key are only added to its element set.
                    If gridGroups.ContainsKey(groupKey) = False Then
                        Dim rangeKey As New KeyValuePair(Of Integer, Integer)(lowerIndex, upperIndex)
                        Dim newElements As ElementSet = SectionLoader.RevitApplication.Create.NewElementSet
                        Dim groupEntry As KeyValuePair(Of KeyValuePair(Of Integer, Integer), ElementSet)
                        groupEntry = New KeyValuePair(Of KeyValuePair(Of Integer, Integer), ElementSet)(rangeKey, newElements)
                        gridGroups.Add(groupKey, groupEntry)
                    End If
                    If gridGroups.ContainsKey(groupKey) = True Then
                        groupElements = gridGroups.Item(groupKey).Value
                        If Not groupElements Is Nothing Then
                            groupElements.Insert(grid)
                        End If
                    End If
                End If
            End If
        Loop
    End Sub

    ''' <summary>
    ''' Rotates the point (x, y) in place by angle radians counterclockwise about the origin by
    ''' going through polar form; for example, (1, 0) with angle π/2 becomes about (0, 1). A vector
    ''' of near-zero length is left unchanged because it has no direction.
    ''' </summary>
    Private Sub RotateInPlane(ByRef x As Double, ByRef y As Double, ByVal angle As Double)
        Dim originalX As Double = x, originalY As Double = y, length As Double, geometry As New clRBCT_Geom
        'vytvoreni radial. a cartes. souradnic
        Dim vector(3) As Double
        geometry.InitVect(vector, x, y, 0.0)
        length = geometry.VectorLength(vector)
        If length <= 0.00000000000000000001 Then
            Exit Sub
        End If
        ' Dividing by length does not change the Atan2 result; the angle lies in -π..π before the
        ' rotation is added.
        Dim polarAngle As Double = Math.Atan2(y / length, x / length)
        polarAngle = polarAngle + angle
        x = length * Math.Cos(polarAngle)
        y = length * Math.Sin(polarAngle)
    End Sub

    ''' <summary>
    ''' Walks the Robot axis grids by 1-based index and converts only cartesian ones into Revit
    ''' grids; other grid types are skipped.
    ''' </summary>
    Private Sub CreateAxes(ByVal CreDoc As Autodesk.Revit.Creation.Document)
        Dim axisManager = ExchangeBridge.RobotApp.Project.AxisMngr
        Dim storeys = ExchangeBridge.RobotStructure.Storeys
        Dim gridCount As Integer
        Dim hasStoreys As Boolean = False
        If Not axisManager Is Nothing Then
            If Not storeys Is Nothing Then
                ' When the Robot structure already has storeys, levels are not created from the
                ' grid's Z axes.
                If storeys.Count > 0 Then
                    hasStoreys = True
                End If
            End If
            gridCount = axisManager.Count
            For gridIndex = 1 To gridCount
                Dim axisGrid As IRobotStructuralAxisGrid = axisManager.Get(gridIndex)
                If (Not axisGrid Is Nothing) Then
                    Select Case axisGrid.Type
                        Case IRobotStructuralAxisGridType.I_AGT_CARTESIAN
                            Dim R_Radius_X As RobotStructuralAxisGridCartesian = CType(axisGrid, RobotStructuralAxisGridCartesian)
                            CreateAxesFromGrid(CreDoc, R_Radius_X, hasStoreys)
                    End Select
                End If
            Next
        End If
    End Sub

    ''' <summary>
    ''' Writes one group as a Robot cartesian axis grid: X and Y sequences come from the group's
    ''' straight grids, and the Z sequence comes from the levels between the group's lower and upper
    ''' indices. A group with neither X nor Y lines, or whose generated name is blank, writes
    ''' nothing.
    ''' </summary>
    Private Sub SyncAxisGroup(ByVal axisManager As RobotOM.RobotStructuralAxisGridMngr, ByVal groupKey As String)
        If gridGroups.ContainsKey(groupKey) = True Then
            Dim groupElements As ElementSet
            Dim upperIndex As Integer, lowerIndex As Integer
            Dim xAxes As New Dictionary(Of Double, String)
            Dim yAxes As New Dictionary(Of Double, String)
            Dim zAxes As New Dictionary(Of Double, String)
            lowerIndex = gridGroups.Item(groupKey).Key.Key
            upperIndex = gridGroups.Item(groupKey).Key.Value
            groupElements = gridGroups.Item(groupKey).Value
            CollectGridCoordinates(groupElements, xAxes, yAxes)
            If xAxes.Count <> 0 Or yAxes.Count <> 0 Then
                Dim gridName As String
                Dim existingId As Integer
                Dim RV_Grid As RobotOM.RobotStructuralAxisGridCartesian
                gridName = BuildAxisGridName(axisManager, groupKey, groupElements, lowerIndex, upperIndex)
                If Trim(gridName) <> "" Then
                    ' An existing axis grid with the same name is deleted and replaced rather than
                    ' updated; a FindByName result of 0 is treated as not found.
                    existingId = axisManager.FindByName(gridName)
                    If existingId Then
                        axisManager.Delete(existingId)
                    End If
                    ' The second lookup guards creation: if the old grid is still found after
                    ' Delete, no new grid is made.
                    existingId = axisManager.FindByName(gridName)
                    If existingId = 0 Then
                        RV_Grid = axisManager.Create(RobotOM.IRobotStructuralAxisGridType.I_AGT_CARTESIAN, gridName)
                        InitializeAxisGrid(RV_Grid, False)
                        'vytvoreni jednotlivych os
                        'souradnice X os
                        FillAxisSequence(RV_Grid.X, xAxes)
                        'souradnice Y os
                        FillAxisSequence(RV_Grid.Y, yAxes)
                        'posunuti v Z
                        AddLevelCoordinates(zAxes, groupKey, lowerIndex, upperIndex, groupElements)
                        ' zAxes starts empty for every group, so Z holds only this group's levels;
                        ' when every index in the range is negative or the range is reversed,
                        ' zAxes stays empty and FillAxisSequence leaves Z cleared.
                        FillAxisSequence(RV_Grid.Z, zAxes)
                        RV_Grid.Save()
                    End If
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' Entry point for Revit-to-Robot sync; grouping runs first because SyncAxisGroup reads
    ''' gridGroups. Nothing happens when Robot has no axis manager.
    ''' </summary>
    Private Sub SyncAxes()
        Dim axisManager = ExchangeBridge.RobotApp.Project.AxisMngr
        Dim indexMap As Dictionary(Of Integer, Integer)
        If Not axisManager Is Nothing Then
            GroupGridsByRange()
            indexMap = New Dictionary(Of Integer, Integer)
            For Each groupKey As String In gridGroups.Keys
                SyncAxisGroup(axisManager, groupKey)
            Next
            indexMap.Clear()
        End If
    End Sub

    ''' <summary>
    ''' Converts one Robot cartesian axis grid into Revit content: its Z axes become levels when
    ''' allowed, then its X and Y axes are drawn as Revit grids at a single elevation.
    ''' </summary>
    Private Sub CreateAxesFromGrid(ByVal CreDoc As Autodesk.Revit.Creation.Document, ByVal R_Radius_X As RobotStructuralAxisGridCartesian, ByVal hasStoreys As Boolean)
        Dim rotationAngle As Double = R_Radius_X.RotationAngle
        Dim templateIndex As Integer
        Dim rotateAboutZ As Boolean
        Dim coordinate As Double, axisName As String, rotationAxis As IRobotGeoCoordinateAxis = R_Radius_X.RotationAxis
        Dim origin As New RobotOM.RobotGeoPoint3D
        origin.Set(0, 0, 0)
        Dim levelCount As Integer
        ' Only a rotation about Z is honoured; any other rotation axis is treated as none, so
        ' rotateAboutZ is True only for Z.
        If rotationAxis <> IRobotGeoCoordinateAxis.I_GCA_Z Then
            rotationAxis = IRobotGeoCoordinateAxis.I_GCA_NONE
        End If
        rotateAboutZ = False
        If rotationAxis = IRobotGeoCoordinateAxis.I_GCA_Z Then rotateAboutZ = True
        axisName = R_Radius_X.Name
        Dim zAxisCount As Integer, axisFlag As Boolean
        If ShouldSkipLevels(R_Radius_X) = False Then
            If Not R_Radius_X.Z Is Nothing Then
                zAxisCount = R_Radius_X.Z.AxisCount
                For axisIndex = 1 To zAxisCount
                    R_Radius_X.Z.GetAxis(axisIndex, axisName, coordinate, axisFlag)
                    ' Each Z axis's name and coordinate goes to LevelTable.EnsureLevel, unless
                    ' ShouldSkipLevels returned True or storeys exist.
                    If hasStoreys = False Then LevelTable.EnsureLevel(axisName, coordinate, SectionLoader.ActiveDocument.Create)
                Next
            End If
        End If
        If Not R_Radius_X.X Is Nothing And Not R_Radius_X.Y Is Nothing Then
            levelCount = LevelTable.ClearAndGetCount()
            ' Only level index 0 is read, so all grid lines are drawn at the elevation
            ' LevelTable.GetElevation(0) returns; direction 0 draws the X-axis lines and direction
            ' 1 the Y-axis lines.
            For templateIndex = 0 To 0
                coordinate = LevelTable.GetElevation(templateIndex)
                'kresleni os v jednom rezu X-osa Y-osa
                CreateAxesInDirection(CreDoc, R_Radius_X, coordinate, 0, origin, rotateAboutZ, rotationAngle)
                CreateAxesInDirection(CreDoc, R_Radius_X, coordinate, 1, origin, rotateAboutZ, rotationAngle)
            Next
        End If  'ma nejakou X

    End Sub

    ''' <summary>
    ''' Draws one Revit grid per axis of the main sequence, each spanning from the first to the last
    ''' axis of the crossing sequence at the given elevation. For example, X axes at 0 and 6 with Y
    ''' axes at 0, 4 and 8 give lines (0,0)-(0,8) and (6,0)-(6,8). With fewer than two crossing axes
    ''' there is no span, so nothing is drawn.
    ''' </summary>
    Private Sub CreateAxesInDirection(ByVal CreDoc As Autodesk.Revit.Creation.Document, ByVal R_Radius_X As RobotStructuralAxisGridCartesian, ByVal coordinate As Double, ByVal direction As Integer, ByRef origin As RobotOM.RobotGeoPoint3D, ByVal rotateAboutZ As Boolean, ByVal rotationAngle As Double)
        'koncove body jsou na sousedni strane XY os
        Dim mainAxes As RobotStructuralAxisSequenceList = Nothing, crossAxes As RobotStructuralAxisSequenceList = Nothing
        'pokud mam v obou smerech aspon jednu os
        If direction = 0 Then
            mainAxes = R_Radius_X.X
            crossAxes = R_Radius_X.Y
        Else
            mainAxes = R_Radius_X.Y
            crossAxes = R_Radius_X.X
        End If

        If Not mainAxes Is Nothing And Not crossAxes Is Nothing Then
            If crossAxes.AxisCount > 1 Then
                Dim axisName, crossName As String, crossStart, axisPosition, crossEnd As Double
                Dim axisFlag As Boolean, axisIndex As Integer
                ' kvuli "nasazeni" osy je pozadovano, aby sekvence mela nejmene dve osy
                crossAxes.GetAxis(1, crossName, crossStart, axisFlag)
                crossAxes.GetAxis(crossAxes.AxisCount, crossName, crossEnd, axisFlag)
                Dim axisCount As Integer = mainAxes.AxisCount
                For axisIndex = 1 To axisCount
                    mainAxes.GetAxis(axisIndex, axisName, axisPosition, axisFlag)
                    If direction = 0 Then
                        ' For X axes the axis position is the x coordinate and the crossing span
                        ' runs along y; for Y axes the roles swap.
                        CreateRevitGrid(CreDoc, axisName, axisPosition, crossStart, coordinate, axisPosition, crossEnd, coordinate, origin.X, origin.Y, origin.Z, rotateAboutZ, rotationAngle)
                    Else
                        CreateRevitGrid(CreDoc, axisName, crossStart, axisPosition, coordinate, crossEnd, axisPosition, coordinate, origin.X, origin.Y, origin.Z, rotateAboutZ, rotationAngle)
                    End If
                Next 'v jednom smeru jednotliva osa
            End If  'nejaka osa v kolmem smeru - muzu kreslit
        End If  'nejaka osa v danem smeru - existuje a je aspon nejaka os

    End Sub

    ''' <summary>
    ''' Splits a group's straight grids into two maps keyed by position: lines of constant X go into
    ''' xAxes keyed by transformed X, and lines of constant Y go into yAxes keyed by transformed Y,
    ''' each valued by the grid name. Curved, diagonal and Nothing entries are skipped.
    ''' </summary>
    Private Sub CollectGridCoordinates(ByVal groupElements As ElementSet, ByVal xAxes As Dictionary(Of Double, String), ByVal yAxes As Dictionary(Of Double, String))
        'projde vsechny osy v elementsetu a vrati zpracovane vsechny osy ve dvou Dictionary, zvlast pro osy, ktere jsou orientovany kolmo do osy X, zvlast pro osy ve smeru Y
        xAxes.Clear()
        yAxes.Clear()
        Dim element As Autodesk.Revit.DB.Element
        Dim grid As Grid
        Dim gridCurve As Curve
        Dim startPoint, endPoint As XYZ
        Dim transformedPoint As Object
        For Each element In groupElements
            If Not element Is Nothing Then
                If TypeOf element Is Grid Then
                    grid = CType(element, Grid)
                    If grid.IsCurved = False Then
                        gridCurve = grid.Curve
                        'ma primku a je primka
                        If Not gridCurve Is Nothing Then
                            startPoint = gridCurve.EndPoint(0)
                            endPoint = gridCurve.EndPoint(1)
                            ' Direction is judged on the raw Revit endpoints, but the stored key
                            ' comes from the start point after clTransform.Instance.PointRST2RSA.
                            transformedPoint = clTransform.Instance.PointRST2RSA(startPoint)
                            'porovna se vzdalenost obou bodu v X a Y pro vyber, zda se jedna os v X nebo v Y
                            If Math.Abs(startPoint.X - endPoint.X) < AxisTolerance Then
                                'lezi ve smeru Y
                                If Math.Abs(startPoint.Y - endPoint.Y) >= AxisTolerance Then
                                    ' Keys are compared exactly, without tolerance; when two lines
                                    ' share a position, the first name seen is kept.
                                    If xAxes.ContainsKey(transformedPoint.X) = False Then
                                        xAxes.Add(transformedPoint.X, grid.Name)
                                    End If
                                End If
                            ElseIf Math.Abs(startPoint.Y - endPoint.Y) < AxisTolerance Then
                                If yAxes.ContainsKey(transformedPoint.Y) = False Then
                                    yAxes.Add(transformedPoint.Y, grid.Name)
                                End If
                            End If
                        End If
                    End If
                End If
            End If
        Next
    End Sub

    ''' <summary>
    ''' Returns True when every key of first is in second with an equal name. Extra keys in second
    ''' are not checked, and an empty first gives True. Name comparison follows Option Compare Text,
    ''' so "A1" matches "a1".
    ''' </summary>
    Private Function DictionariesMatch(ByVal first As Dictionary(Of Double, String), ByVal second As Dictionary(Of Double, String)) As Boolean
        Dim result As Boolean, otherValue As String
        result = True
        For Each entry In first
            result = False
            If second.ContainsKey(entry.Key) = True Then
                otherValue = second.Item(entry.Key)
                If entry.Value = otherValue Then result = True
            End If
            If result = False Then Exit For
        Next
        Return result
    End Function

    ' Ve values je dictionary s keys = numericke hodnoty, ktere se zadavaji postupne do prislusne souradnice
    Private Sub FillAxisSequence(ByVal sequence As RobotOM.RobotStructuralAxisSequenceList, ByVal values As Dictionary(Of Double, String))
        ' Builds the sequence from keys sorted ascending: the smallest becomes StartPosition and
        ' each next key adds one axis at the gap from the previous one. For example, keys 0, 3 and
        ' 7.5 give start 0 and then spacings 3 and 4.5. Labels are then set in the same sorted
        ' order starting at 1. An empty map leaves the sequence cleared, and a single key sets the
        ' start and calls AddSequence(-1, -1) without labels.
        Dim isFirst As Boolean = True, position, previousPosition As Double, label As String
        Dim hasSequence As Object = False
        previousPosition = 0.0              ' pomocna promenna
        Dim sortedValues As New System.Collections.SortedList(values)
        sequence.Clear()
        For Each sortedKey In sortedValues.Keys
            position = sortedKey
            If isFirst = True Then
                'prvni prochazka smyckou - startovaci souradnice sekvence
                sequence.StartPosition = position
                isFirst = False
            Else
                'vlozeni sekvence
                sequence.AddSequence(position - previousPosition, 1)
                hasSequence = True
            End If
            previousPosition = position
        Next
        If hasSequence Then
            Dim labelIndex As Integer = 0
            For Each sortedKey In sortedValues.Keys
                position = sortedKey
                label = sortedValues.Item(position)
                sequence.SetAxisLabel(labelIndex + 1, label)
                labelIndex += 1
            Next
        Else
            If isFirst = False Then
                sequence.AddSequence(-1, -1)
            End If
        End If
    End Sub

    'preformatovani hodnot a jmen os
    Private Sub AddLevelCoordinates(ByVal levelAxes As Dictionary(Of Double, String), ByVal groupKey As String, ByVal lowerIndex As Integer, ByVal upperIndex As Integer, ByVal groupElements As ElementSet)
        ' Adds each level from lowerIndex to upperIndex to levelAxes as elevation to name;
        ' negative indices are skipped, a reversed range adds nothing, and a repeated elevation
        ' keeps the first name.
        Dim levelIndex As Integer
        Dim levelElevation As Double, levelName As String
        For levelIndex = lowerIndex To upperIndex
            If levelIndex < 0 Then Continue For
            levelElevation = LevelTable.GetElevation(levelIndex)
            levelName = LevelTable.GetLevelName(levelIndex)
            If levelAxes.ContainsKey(levelElevation) = False Then
                levelAxes.Add(levelElevation, levelName)
            End If
        Next
    End Sub
#End Region

End Module
End Namespace
