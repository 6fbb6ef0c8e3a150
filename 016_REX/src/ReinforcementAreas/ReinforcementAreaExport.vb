' Reads design results from the Robot results service and stores them on Revit elements through
' three holders kept in module fields: one for columns, one for beams and one for slabs. Each
' holder is created on first use. SaveBarResults samples every calculation point of one bar and
' fills the column or beam holder. ExportSlabMesh walks the finite elements of a panel and calls
' AddSlabNodeResults for each new node, building nodes, elements and per-node areas in the slab
' holder. Each export clears the holder it uses first, so a holder carries data for one element at
' a time.
Imports Autodesk.Revit.DB
Imports REX.Reinforcement.ReinfAreas
Imports R_o = RobotOM
Imports App.Constants
Imports RevitRobotExchange
Imports RevitSections

Namespace ReinforcementAreas
    ''' <summary>
    ''' Contains tools for handling of reinforcement areas calculated by Robot
    ''' </summary>
    ''' <remarks></remarks>
    Module ReinforcementAreaExport

#Region "Result ids"
        ''' <summary>
        ''' Result ids passed to RobotUniversalResultAccess.ResultId. SaveBarResults uses MomentX
        ''' and MomentY as the two per-point values it stores, BarCount as the number of calculation
        ''' points and SectionArea as the position along the bar.
        ''' </summary>
        Public Const ResultIdMomentX As Integer = 919
        Public Const ResultIdMomentY As Integer = 920
        Public Const ResultIdBarCount As Integer = 1160
        Public Const ResultIdSectionArea As Integer = 1918
        Public Const ResultIdSlabForceA As Integer = 577
        Public Const ResultIdSlabForceB As Integer = 578
        Public Const ResultIdSlabForceC As Integer = 579
        Public Const ResultIdSlabForceD As Integer = 580
        ''' <summary>
        ''' The four ids read per panel node by AddSlabNodeResults.
        ''' </summary>
        Public Const ResultIdTopAX As Integer = 581
        Public Const ResultIdTopAY As Integer = 582
        Public Const ResultIdBottomAX As Integer = 583
        Public Const ResultIdBottomAY As Integer = 584
#End Region

#Region "Members"
        ''' <summary>
        ''' Reinforcement area for beams
        ''' </summary>
        ''' <remarks></remarks>
        Public BeamReinfAreas As REXReinfAreasBeam

        ''' <summary>
        ''' Reinforcement area for columns
        ''' </summary>
        ''' <remarks></remarks>
        Public ColumnReinfAreas As REXReinfAreaColumn

        ''' <summary>
        ''' Reinforcement area for slabs
        ''' </summary>
        ''' <remarks></remarks>
        Public SlabReinfAreas As REXReinfAreaSlab
#End Region


        ''' <summary>
        ''' Gets reinforcement results for linear bar
        ''' </summary>
        ''' <param name="famInst">Revit Family Instance (it should be a column or a beam)</param>
        ''' <param name="barNumber">Bar number</param>
        ''' <returns>Boolean (TRUE=Success)</returns>
        ''' <remarks></remarks>
        Public Function SaveBarResults(ByVal famInst As Autodesk.Revit.DB.FamilyInstance, ByVal barNumber As Integer) As Boolean
            Dim ResAccess As R_o.RobotUniversalResultAccess
            Dim bSucc As Boolean = False
            ResAccess = ExchangeBridge.RobotStructure.Results.Any
            ' Reset clears any bar, point or id left over from an earlier query, so only the bar
            ' and the count id apply here.
            ResAccess.Reset()
            ResAccess.Bar = barNumber
            ResAccess.ResultId = ResultIdBarCount
            ' If the count is unavailable or zero, nothing is cleared or saved and the function
            ' returns False.
            If ResAccess.Available Then
                Dim barCalcPointsCount As Integer = CInt(ResAccess.ResultValue)
                If barCalcPointsCount > 0 Then
                    Dim areaTopHx As Double
                    Dim areaBottomHx As Double
                    Dim barPos As Integer
                    Dim isColumnReinfLoaded As Boolean = False
                    Dim isBeamReinfLoaded As Boolean = False
                    ' The category picks the holder. For an element that is neither a column nor a
                    ' beam, its points are still read, but nothing is stored and the result stays
                    ' False.
                    If CategoryConstants.IsCategory(famInst.Category, BuiltInCategory.OST_StructuralColumns) Then
                        isColumnReinfLoaded = True
                        ' The holder is created once and reused; its list is emptied so points of
                        ' the previously exported bar are not saved with this one.
                        If ColumnReinfAreas Is Nothing Then
                            ColumnReinfAreas = New REXReinfAreaColumn(SectionLoader.ExternalCommandData.Application.Application)
                        End If
                        If (Not ColumnReinfAreas Is Nothing) Then
                            ColumnReinfAreas.ReinfAreasList.Clear()
                        End If
                    ElseIf CategoryConstants.IsCategory(famInst.Category, BuiltInCategory.OST_StructuralFraming) Then
                        isBeamReinfLoaded = True
                        If BeamReinfAreas Is Nothing Then
                            BeamReinfAreas = New REXReinfAreasBeam(SectionLoader.ExternalCommandData.Application.Application)
                        End If
                        If (Not BeamReinfAreas Is Nothing) Then
                            BeamReinfAreas.ReinfAreasList.Clear()
                        End If
                    End If
                    ' Calculation points are numbered from 1; for example, a count of 3 queries
                    ' points 1, 2 and 3.
                    For barPos = 1 To barCalcPointsCount
                        Dim posAlongBar As Double
                        ' Reset is repeated for each point because the accessor still holds the
                        ' previous point and id.
                        ResAccess.Reset()
                        ResAccess.Bar = barNumber
                        ResAccess.CalcPoint = barPos
                        ResAccess.ResultId = ResultIdSectionArea
                        ' A point whose position is unavailable is skipped entirely.
                        If ResAccess.Available Then
                            posAlongBar = ResAccess.ResultValue

                            ' -1 marks a value the service could not give. A point is kept when at
                            ' least one value is zero or more: top 2.5 with bottom unavailable
                            ' stores (position, 2.5, -1), while two unavailable values drop the
                            ' point.
                            areaTopHx = -1.0
                            areaBottomHx = -1.0
                            ResAccess.ResultId = ResultIdMomentX
                            If ResAccess.Available Then areaTopHx = ResAccess.ResultValue
                            ResAccess.ResultId = ResultIdMomentY
                            If ResAccess.Available Then areaBottomHx = ResAccess.ResultValue
                            If areaTopHx >= 0.0 Or areaBottomHx >= 0.0 Then
                                If isColumnReinfLoaded Then
                                    If Not ColumnReinfAreas Is Nothing Then
                                        ColumnReinfAreas.ReinfAreasList.Add(New CalculationPoints.ReinfAreaColumn(posAlongBar, areaTopHx, areaBottomHx))
                                    End If
                                ElseIf isBeamReinfLoaded Then
                                    If Not BeamReinfAreas Is Nothing Then
                                        BeamReinfAreas.ReinfAreasList.Add(New CalculationPoints.ReinfAreaBeam(posAlongBar, areaTopHx, areaBottomHx))
                                    End If
                                End If
                            End If
                        End If
                    Next
                    ' SaveToHost is called only when at least one point was stored, and its return
                    ' value becomes the function result.
                    If isColumnReinfLoaded Then
                        If (Not ColumnReinfAreas Is Nothing) Then
                            If ColumnReinfAreas.ReinfAreasList.Count > 0 Then
                                bSucc = ColumnReinfAreas.SaveToHost(famInst)
                            End If
                        End If
                    ElseIf isBeamReinfLoaded Then
                        If (Not BeamReinfAreas Is Nothing) Then
                            If BeamReinfAreas.ReinfAreasList.Count > 0 Then
                                bSucc = BeamReinfAreas.SaveToHost(famInst)
                            End If
                        End If
                    End If

                End If
            End If
            Return bSucc
        End Function


        ''' <summary>
        ''' Gets reinforcement results for planar element
        ''' </summary>
        ''' <param name="revitElem">Revit element</param>
        ''' <param name="objSurf">Panel</param>
        ''' <returns>Boolean (TRUE=Success)</returns>
        ''' <remarks></remarks>
        Public Function ExportSlabMesh(ByVal revitElem As Autodesk.Revit.DB.Element, ByVal objSurf As R_o.RobotObjObject) As Boolean
            Dim ResAccess As R_o.RobotUniversalResultAccess = ExchangeBridge.RobotStructure.Results.Any
            ' The panel's finite elements come as text, which is turned into a selection to fetch
            ' the element objects.
            Dim nt As String = objSurf.FiniteElems
            Dim sele As R_o.RobotSelection = ExchangeBridge.RobotStructure.Selections.Create(R_o.IRobotObjectType.I_OT_FINITE_ELEMENT)
            sele.FromText(nt)
            Dim feColl As R_o.RobotCollection = ExchangeBridge.RobotStructure.FiniteElems.GetMany(sele)
            Dim nelems As Integer = feColl.Count
            Dim finElem As R_o.RobotFiniteElement
            Dim node As R_o.RobotNode
            Dim eln As Integer
            Dim nodeColl As R_o.IRobotNumbersArray
            Dim nn As Integer
            Dim j As Integer
            Dim bFirstFElem As Boolean = True
            Dim bToBeAdded As Boolean
            Dim bRetVal As Boolean = False
            Dim nodeColFe As New List(Of Integer)
            ' Earlier mesh data is cleared if a holder exists. AddSlabNodeResults clears it again
            ' on the first node, where it may also create the holder.
            If Not SlabReinfAreas Is Nothing Then
                SlabReinfAreas.Structure.ClearFiniteElems()
                SlabReinfAreas.Structure.ClearMeshResults()
                SlabReinfAreas.Structure.ClearNodes()
            End If
            For eln = 1 To nelems
                finElem = feColl.Get(eln)
                nodeColl = finElem.Nodes.GetAll
                nn = nodeColl.Count
                nodeColFe.Clear()
                For j = 1 To nn
                    ' nodeColl holds node numbers; each one is resolved to a node object to get
                    ' its coordinates.
                    node = ExchangeBridge.RobotStructure.Nodes.Get(nodeColl.Get(j))
                    ' The first node of the first element always gets results, since the mesh
                    ' starts empty. Later nodes get results only when their number is not yet
                    ' stored, so a node shared by several elements is read once.
                    bToBeAdded = bFirstFElem
                    If Not bToBeAdded Then
                        If Not SlabReinfAreas.Structure.Nodes.ContainsKey(node.Number) Then
                            bToBeAdded = True
                        End If
                    End If
                    If bToBeAdded Then
                        ' bRetVal is True once a node gave no result.
                        bRetVal = bRetVal Or Not AddSlabNodeResults(objSurf.Number, node, ResAccess, bFirstFElem)
                        ' After the first node, bFirstFElem becomes False whether or not that node
                        ' succeeded. On failure the inner loop stops here, and the check below
                        ' then ends the outer loop as well.
                        If bFirstFElem Then
                            bFirstFElem = False
                            If bRetVal Then
                                Exit For
                            End If
                        End If
                    End If
                    ' Every node number, new or shared, goes into this element's connectivity
                    ' list.
                    nodeColFe.Add(node.Number)
                Next
                ' A failing node stops the walk before its element is added, so the stored mesh
                ' holds only elements whose new nodes all had results.
                If Not bFirstFElem AndAlso bRetVal Then
                    Exit For
                End If
                Dim calcFE As New CalculationPoints.FiniteElement(finElem.Number, nodeColFe)
                ' Elements are keyed by their Robot number.
                SlabReinfAreas.Structure.FiniteElems.Add(finElem.Number, calcFE)
            Next
            ' Returns True only when mesh results exist and were handed to SaveToHost; otherwise
            ' the default False stays. A panel left at a node without results is not saved.
            If Not SlabReinfAreas Is Nothing Then
                If SlabReinfAreas.Structure.MeshResults.Count > 0 AndAlso Not bRetVal Then
                    SlabReinfAreas.SaveToHost(revitElem)
                    ExportSlabMesh = True
                End If
            End If
        End Function


        ''' <summary>
        ''' Load primary target reinforcement areas A, B for panels (Top and Bottom)
        ''' </summary>
        ''' <param name="CurrentPanelNumber"></param>
        ''' <param name="Node"></param>
        ''' <param name="ResAccess"></param>
        ''' <param name="CreateReinfAreaSlabs"></param>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Function AddSlabNodeResults(ByVal CurrentPanelNumber As Integer, ByVal Node As R_o.RobotNode,
                                                ByVal ResAccess As R_o.RobotUniversalResultAccess,
                                                ByVal CreateReinfAreaSlabs As Boolean) As Boolean

            ' Returns True when at least one of the four areas is available for this panel and
            ' node. Each unavailable area is stored as 0.0, so a node with only the top X area
            ' gets zeros for the other three.
            AddSlabNodeResults = False
            Dim bSuccess As Boolean = False
            Dim areaATopSurf As Double = 0.0
            Dim areaBTopSurf As Double = 0.0
            Dim areaABottomSurf As Double = 0.0
            Dim areaBBottomSurf As Double = 0.0

            ' Panel and node are set once; only ResultId changes between the four queries.
            ResAccess.Reset()
            ResAccess.Panel = CurrentPanelNumber
            ResAccess.Node = Node.Number
            ResAccess.ResultId = ResultIdTopAX
            If ResAccess.Available Then
                areaATopSurf = ResAccess.ResultValue
                bSuccess = True
            End If
            ResAccess.ResultId = ResultIdTopAY
            If ResAccess.Available Then
                areaBTopSurf = ResAccess.ResultValue
                bSuccess = True
            End If
            ResAccess.ResultId = ResultIdBottomAX
            If ResAccess.Available Then
                areaABottomSurf = ResAccess.ResultValue
                bSuccess = True
            End If
            ResAccess.ResultId = ResultIdBottomAY
            If ResAccess.Available Then
                areaBBottomSurf = ResAccess.ResultValue
                bSuccess = True
            End If
            If bSuccess Then
                'Check if a target reinforcement area for slabs is initialized in scope of this project using Robot
                If SlabReinfAreas Is Nothing Then SlabReinfAreas = New REXReinfAreaSlab(SectionLoader.ExternalCommandData.Application.Application)
                If Not SlabReinfAreas Is Nothing Then
                    AddSlabNodeResults = True
                    ' ExportSlabMesh passes True only for the first node of a panel, which starts
                    ' a fresh mesh.
                    If CreateReinfAreaSlabs Then
                        SlabReinfAreas.Structure.ClearFiniteElems()
                        SlabReinfAreas.Structure.ClearMeshResults()
                        SlabReinfAreas.Structure.ClearNodes()
                    End If
                    Dim nodeCalc As CalculationPoints.Node
                    ' Robot node coordinates are converted with the shared transform and then
                    ' scaled by FeetToMeters before being stored.
                    Dim nodeRSA As Autodesk.Revit.DB.XYZ = REX.DRevit2Robot.clTransform.Instance.PointRSA2RST(Node.X, Node.Y, Node.Z)
                    nodeRSA *= ExchangeBridge.FeetToMeters
                    nodeCalc = New REX.Reinforcement.ReinfAreas.CalculationPoints.Node(Node.Number, nodeRSA.X, nodeRSA.Y, nodeRSA.Z)
                    SlabReinfAreas.Structure.Nodes.Add(Node.Number, nodeCalc)
                    ' Each area is recorded under the node number, the same key used for the node
                    ' and for element connectivity.
                    SlabReinfAreas.AddAreaBottomAXResult(Node.Number, areaABottomSurf)
                    SlabReinfAreas.AddAreaBottomAYResult(Node.Number, areaBBottomSurf)
                    SlabReinfAreas.AddAreaTopAXResult(Node.Number, areaATopSurf)
                    SlabReinfAreas.AddAreaTopAYResult(Node.Number, areaBTopSurf)
                End If
            End If
        End Function

        ''' <summary>
        ''' Initializes data for reinforcement areas: beams, columns and slabs = Nothing
        ''' </summary>
        ''' <remarks></remarks>
        Public Sub ClearReinfAreas()
            ' Setting all three holders to Nothing makes the next export create new ones from the
            ' Revit application.
            BeamReinfAreas = Nothing
            ColumnReinfAreas = Nothing
            SlabReinfAreas = Nothing
        End Sub

        ''' <summary>
        ''' Releases data for reinforcement areas: beams, columns and slabs = Nothing
        ''' </summary>
        ''' <remarks></remarks>
        Public Sub ResetReinfAreas()
            ' Has the same effect as ClearReinfAreas.
            BeamReinfAreas = Nothing
            ColumnReinfAreas = Nothing
            SlabReinfAreas = Nothing
        End Sub

        Public Enum ExportStep
            Beams
            Update
            Slabs
            Reset2
        End Enum

    End Module
End Namespace
