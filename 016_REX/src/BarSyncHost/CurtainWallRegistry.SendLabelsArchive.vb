Imports Autodesk.Revit.DB
Imports REX.DRevit2Robot
Imports RevitRobotExchange
Imports RobotUtilities
Imports R_o = RobotOM

Namespace BarSyncHost
    Partial Module CurtainWallRegistry

        ''' <summary>
        ''' Version of the curtain wall archive written by SerializeCurtainWalls.
        ''' </summary>
        Private Const ArchiveVersion As Integer = 1

#Region "Curtain walls of a send"
        ''' <summary>
        ''' A detailed curtain wall is kept in the cache; its mullions and panels are sent by
        ''' ExportCurtainWall.
        ''' </summary>
        Public Sub RegisterCurtainWall(ByVal revWall As Wall)
            If CurtainWallCache Is Nothing Then InitializeCache()
            GetCurtainWall(revWall)
        End Sub

        ''' <summary>
        ''' Sends the mullions of the curtain wall as bars (section of the mullion type, the default
        ''' material) and records them, under their bar numbers, with the wall.
        ''' </summary>
        Public Sub ExportCurtainWall(ByVal revWall As Wall, ByRef exportedCount As Integer, ByRef barCount As Integer, ByRef objectCount As Integer, _
                                     ByVal cache As R_o.RobotStructureCache, ByVal options As Options, _
                                     ByVal concreteLabel As String, ByVal defaultLabel As String, ByVal alternateLabel As String)
            If CurtainWallCache Is Nothing Then InitializeCache()
            Dim curtainWall As clCurtainWall = GetCurtainWall(revWall)
            If revWall.CurtainGrid Is Nothing Then Exit Sub
            Dim mullionElement As Element
            For Each mullionElement In revWall.CurtainGrid.Mullions
                Dim mullion As Mullion = TryCast(mullionElement, Mullion)
                If mullion Is Nothing Then Continue For
                Dim location As LocationCurve = TryCast(mullion.Location, LocationCurve)
                If location Is Nothing OrElse location.Curve Is Nothing Then Continue For
                Dim isArc As Object = False
                Dim x1 As Object = 0.0, y1 As Object = 0.0, z1 As Object = 0.0, x2 As Object = 0.0, y2 As Object = 0.0, z2 As Object = 0.0
                Dim cx As Object = 0.0, cy As Object = 0.0, cz As Object = 0.0, nx As Object = 0.0, ny As Object = 0.0, nz As Object = 0.0
                ExchangeBridge.TransformCurve(location.Curve, isArc, x1, y1, z1, x2, y2, z2, cx, cy, cz, nx, ny, nz)
                Dim startNode As Integer, endNode As Integer, barNumber As Integer
                Dim sectionName As String = ""
                If mullion.Symbol IsNot Nothing Then sectionName = mullion.Symbol.Name
                ExchangeBridge.AddMember(mullion, x1, y1, z1, x2, y2, z2, Nothing, options, sectionName, RevitRobotMaterials.MaterialLibrary.Steel, defaultLabel, _
                                            0, 0, 0, False, cache, startNode, endNode, barNumber, mullion)
                curtainWall.AddMullion(mullion, barNumber)
                barCount += 1
                exportedCount += 1
            Next
        End Sub
#End Region

#Region "Robot labels"
        ''' <summary>
        ''' The bars sent as mullions carry the mullion label, so that they are known again on an
        ''' update.
        ''' </summary>
        Private Sub LabelMullionBars()
            If CurtainWallCache Is Nothing Then Exit Sub
            For Each curtainWall As clCurtainWall In CurtainWallCache
                For Each barNumber As Integer In curtainWall.RMMullions.Keys
                    If ExchangeBridge.BarServer.Exist(barNumber) <> 0 Then
                        AssignBarLabel(ExchangeBridge.BarServer.Get(barNumber), WallLabelMullions)
                    End If
                Next
            Next
        End Sub

        ''' <summary>
        ''' The objects sent as panels get the panels' calculation model label.
        ''' </summary>
        Private Sub LabelPanelObjects()
            If CurtainWallCache Is Nothing Then Exit Sub
            For Each curtainWall As clCurtainWall In CurtainWallCache
                For Each objectNumber As Integer In curtainWall.RMPanels.Keys
                    If ExchangeBridge.ObjectServer.Exist(objectNumber) <> 0 Then
                        AssignLabel(CType(ExchangeBridge.ObjectServer.Get(objectNumber), R_o.RobotObjObject), WallLabelPanels)
                    End If
                Next
            Next
        End Sub

        ''' <summary>
        ''' Gives the bar the calculation model label of that name, made when missing, as
        ''' AssignLabel does for objects.
        ''' </summary>
        Private Sub AssignBarLabel(ByVal robotBar As R_o.RobotBar, ByVal labelName As String)
            If Not ExchangeBridge.LabelServer.IsAvailable(CType(22, R_o.IRobotLabelType), labelName) Then
                Dim label As R_o.RobotLabel = ExchangeBridge.LabelServer.Create(CType(22, R_o.IRobotLabelType), labelName)
                If Not label Is Nothing Then ExchangeBridge.LabelServer.Store(label)
            End If
            robotBar.SetLabel(CType(22, R_o.IRobotLabelType), labelName)
        End Sub
#End Region

#Region "Archive"
        ''' <summary>
        ''' Appends the version and a record of every cached curtain wall.
        ''' </summary>
        Private Sub SerializeCurtainWalls(ByRef data As String)
            data = data & Trim(Str(ArchiveVersion)) & "|"
            If CurtainWallCache Is Nothing Then Exit Sub
            For Each curtainWall As clCurtainWall In CurtainWallCache
                curtainWall.Store(data)
            Next
        End Sub

        ''' <summary>
        ''' Fills the cache with the curtain walls of an archive written by SerializeCurtainWalls;
        ''' records whose wall is gone from the document are left out.
        ''' </summary>
        Private Sub DeserializeCurtainWalls(ByVal data As String)
            InitializeCache()
            If data Is Nothing OrElse Len(data) = 0 Then Exit Sub
            Dim pos As Integer = InStr(data, "|")
            If pos <= 0 Then Exit Sub
            Dim version As Integer = CInt(Val(Left(data, pos - 1)))
            pos += 1
            Do While pos <= Len(data)
                Dim curtainWall As New clCurtainWall(Nothing)
                If Not curtainWall.Retrieve(data, pos, version) Then Exit Do
                If curtainWall.RSTHostWall IsNot Nothing AndAlso Not CurtainWallCache.Contains(curtainWall.RSTHostWall.Id.IntegerValue.ToString) Then
                    CurtainWallCache.Add(curtainWall, curtainWall.RSTHostWall.Id.IntegerValue.ToString)
                End If
            Loop
        End Sub
#End Region

    End Module
End Namespace
