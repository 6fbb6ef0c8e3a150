Imports Autodesk.Revit.DB
Imports REX.DRevit2Robot
Imports RevitRobotExchange
Imports RobotUtilities
Imports R_o = RobotOM

Namespace BarSyncHost
    ''' <summary>
    ''' Contains procedures for handling of Structure model panels
    ''' </summary>
    ''' <remarks></remarks>
    Partial Module CurtainWallRegistry


#Region "Const"

        ''' <summary>
        ''' Robot label of curtain wall mullions
        ''' </summary>
        ''' <remarks></remarks>
        Public Const WallLabelMullions As String = "RSTCWM"

        ''' <summary>
        ''' Robot label of curtain wall panels
        ''' </summary>
        ''' <remarks></remarks>
        Public Const WallLabelPanels As String = "RSTCWP"

        ''' <summary>
        ''' Farness from center axe for automatic mesh refinement (xi=0; eta=+-0.2)
        ''' </summary>
        ''' <remarks></remarks>
        Const CMeshAutoRafinementFarness As Double = 0.2

        ''' <summary>
        ''' Farness from node for automatic mesh refinement (xi=eta=+-0.08)
        ''' </summary>
        ''' <remarks></remarks>
        Const CMeshAutoRafinementFarnessNode As Double = 0.08

        ''' <summary>
        ''' Type of shape of mesh refinement: 0-rectangular;1-radial
        ''' </summary>
        ''' <remarks></remarks>
        Const CMeshAutoRafinementShape As Integer = 1
#End Region

        ''' <summary>
        ''' Keyed by the Revit element id as a string. It is Nothing until InitializeCache runs and
        ''' again after ClearCache, so every lookup below needs InitializeCache first.
        ''' </summary>
        Public CurtainWallCache As Collection

        ''' <summary>
        ''' Initialization of local data: Revit curtain walls collection
        ''' </summary>
        ''' <remarks></remarks>
        Public Sub InitializeCache()
            CurtainWallCache = New Collection
        End Sub
        ''' <summary>
        ''' Releases the curtain wall collection.
        ''' </summary>
        ''' <remarks></remarks>
        Public Sub ClearCache()
            CurtainWallCache.Clear()
            CurtainWallCache = Nothing
        End Sub

        ''' <summary>
        ''' Get object CurtainWall
        ''' </summary>
        ''' <param name="revWall">Revit wall</param>
        ''' <returns>clCurtainWall</returns>
        ''' <remarks></remarks>
        Public Function GetCurtainWall(ByVal revWall As Wall) As clCurtainWall
            ' Repeated calls for the same wall return the same cached object, so changes made to
            ' it persist until ClearCache.
            If CurtainWallCache.Contains(revWall.Id.IntegerValue.ToString) Then
                GetCurtainWall = CurtainWallCache(revWall.Id.IntegerValue.ToString)
            Else
                GetCurtainWall = New clCurtainWall(revWall)
                CurtainWallCache.Add(GetCurtainWall, revWall.Id.IntegerValue.ToString)
            End If
        End Function

        ''' <summary>
        ''' Determines whether the point list contains the specified point.
        ''' </summary>
        ''' <param name="ptList">The pt list.</param>
        ''' <param name="pt">The pt.</param>
        ''' <returns>
        ''' <c>true</c> if the pt list contains the specified pt; otherwise, <c>false</c>.
        ''' </returns>
        ''' <remarks></remarks>
        Private Function ContainsPoint(ByVal ptList As List(Of XYZ), ByVal pt As XYZ) As Boolean
            ' Two points count as the same when closer than one millionth in the internal units of
            ' XYZ. An empty list gives False.
            ContainsPoint = False
            For Each ptY As XYZ In ptList
                Dim vec = ptY - pt
                If (vec.GetLength < 1 / 1000000) Then
                    ContainsPoint = True
                    Exit For
                End If
            Next
        End Function

        ''' <summary>
        ''' Gets the nearest point.
        ''' </summary>
        ''' <param name="ptList">The pt list.</param>
        ''' <param name="pt">The pt.</param>
        ''' <returns>Point from the list which is the nearest to the refrence point</returns>
        ''' <remarks></remarks>
        Private Function GetNearestPoint(ByVal ptList As List(Of XYZ), ByVal pt As XYZ) As XYZ
            ' With an empty list the reference point itself is returned. On equal distances the
            ' earlier point in the list wins, because a later one must be strictly nearer.
            GetNearestPoint = pt
            Dim d As Double
            Dim dmin As Double = -1
            For Each ptY As XYZ In ptList
                Dim vec = ptY - pt
                d = vec.GetLength
                If dmin < 0 Or dmin > d Then
                    dmin = d
                    GetNearestPoint = ptY
                End If
            Next
        End Function

        ''' <summary>
        ''' Replaces the point by the nearest one.
        ''' </summary>
        ''' <param name="pts">The PTS.</param>
        ''' <param name="templatePts">The template PTS.</param>
        ''' <param name="newPts">The new PTS.</param>
        ''' <remarks></remarks>
        Private Sub ReplacePointByTheNearestOne(ByVal pts As List(Of XYZ), ByVal templatePts As List(Of XYZ), ByVal newPts As List(Of XYZ))
            ' newPts is emptied before the loop, so it must be a different list from pts; passing
            ' the same list would leave it empty. The result keeps the count and order of pts.
            newPts.Clear()
            For Each pt As XYZ In pts
                pt = GetNearestPoint(templatePts, pt)
                newPts.Add(pt)
            Next

        End Sub

#Region "Simplified"
        ''' <summary>
        ''' Gives the bars sent as mullions the mullion label
        ''' </summary>
        ''' <remarks></remarks>
        Public Sub RelabelMullionBars()
            LabelMullionBars()
        End Sub

        ''' <summary>
        ''' Sets the structure panel label calculation model
        ''' </summary>
        ''' <remarks></remarks>
        Public Sub RelabelPanelObjects()
            LabelPanelObjects()
        End Sub

        ''' <summary>
        ''' Saves the curtain wall data into the project
        ''' </summary>
        ''' <remarks></remarks>
        Public Sub SaveCache()
            ' The key must match the one read in LoadCache, or the saved curtain wall data is not
            ' found on load.
            Dim data As String = ""
            SerializeCurtainWalls(data)
            ExchangeBridge.ElementIdResolver.SetStringParam("Revit Curtain Walls", data)
        End Sub

        ''' <summary>
        ''' Loads the curtain wall data from the project
        ''' </summary>
        ''' <remarks></remarks>
        Public Sub LoadCache()
            Dim data As String = ""
            data = ExchangeBridge.ElementIdResolver.GetStringParam("Revit Curtain Walls")
            DeserializeCurtainWalls(data)
        End Sub

        ''' <summary>
        ''' Determines whether the specified mullion or panel label exists.
        ''' </summary>
        ''' <param name="mullionLab">The mullion lab.</param>
        ''' <returns>
        ''' <c>true</c> if the specified mullion lab has label; otherwise, <c>false</c>.
        ''' </returns>
        ''' <remarks></remarks>
        Public Function HasMullionOrPanel(ByVal mullionLab As Integer) As Boolean
            ' Mullions are searched first; panels are searched only when no mullion carries the
            ' label.
            HasMullionOrPanel = HasMullion(mullionLab)
            If Not HasMullionOrPanel Then
                HasMullionOrPanel = HasPanel(mullionLab)
            End If
        End Function

        ''' <summary>
        ''' Determines whether the specified mullion label exists.
        ''' </summary>
        ''' <param name="mullionLab">The mullion lab.</param>
        ''' <returns>
        ''' <c>true</c> if the specified mullion lab has label; otherwise, <c>false</c>.
        ''' </returns>
        ''' <remarks></remarks>
        Public Function HasMullion(ByVal mullionLab As Integer) As Boolean
            HasMullion = False
            ' Linear scan over every cached wall; an empty cache gives False.
            For Each curtainWall As clCurtainWall In CurtainWallCache
                If curtainWall.RMMullions.ContainsKey(mullionLab) Then
                    HasMullion = True
                    Exit For
                End If
            Next
        End Function

        ''' <summary>
        ''' Determines whether the specified label of the panel exists.
        ''' </summary>
        ''' <param name="panelLab">The panel lab.</param>
        ''' <returns>
        ''' <c>true</c> if the specified panel lab has lebel; otherwise, <c>false</c>.
        ''' </returns>
        ''' <remarks></remarks>
        Public Function HasPanel(ByVal panelLab As Integer) As Boolean
            HasPanel = False
            For Each curtainWall As clCurtainWall In CurtainWallCache
                If curtainWall.RMPanels.ContainsKey(panelLab) Then
                    HasPanel = True
                    Exit For
                End If
            Next
        End Function

        ''' <summary>
        ''' Resets the Robot labels of curtain walls
        ''' </summary>
        ''' <remarks></remarks>
        Private Sub ResetLabels()
            RobotModelUtils.RemoveLabels(WallLabelMullions, True)
            RobotModelUtils.RemoveLabels(WallLabelPanels, True)
        End Sub

        ''' <summary>
        ''' Assigns the panel calculation model label to the Robot object, creating the label if needed
        ''' </summary>
        ''' <param name="robotObj">Robot object</param>
        ''' <param name="labelName">Label name</param>
        ''' <remarks></remarks>
        Public Sub AssignLabel(ByVal robotObj As R_o.RobotObjObject, ByVal labelName As String)
            ' The same label type value is used for this check, for the creation and for SetLabel
            ' below; they must stay identical or the object gets a label of another type than the
            ' one configured here.
            If Not ExchangeBridge.LabelServer.IsAvailable(CType(22, R_o.IRobotLabelType), labelName) Then
                Dim label As R_o.RobotLabel = ExchangeBridge.LabelServer.Create(CType(22, R_o.IRobotLabelType), labelName)
                ' Create can return Nothing; then nothing is stored, but SetLabel still runs with
                ' the name.
                If Not label Is Nothing Then
                    ' Settings are written to the label data before Store, so the stored label
                    ' carries them. A label that already exists under this name keeps its own
                    ' settings and is only assigned.
                    Dim calcData As R_o.RobotPanelCalcModelData = label.Data
                    calcData.FinElemType = CType(0, R_o.IRobotPanelCalcModelFinElemType)
                    calcData.Diaphragm = CType(0, R_o.IRobotPanelCalcModelDiaphragm)
                    calcData.LoadTransfer = CType(2, R_o.IRobotPanelCalcModelLoadTransfer)
                    ExchangeBridge.LabelServer.Store(label)
                End If
            End If
            ' Runs in every case, whether the label was just created or already existed.
            robotObj.SetLabel(CType(22, R_o.IRobotLabelType), labelName)
        End Sub

#End Region

    End Module
End Namespace
