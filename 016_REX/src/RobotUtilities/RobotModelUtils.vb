Imports R_o = RobotOM
Imports REX.DRevit2Robot
Imports RevitRobotExchange


Namespace RobotUtilities
    Module RobotModelUtils

#Region "Private"

        ''' <summary>
        ''' Finds the index of the non empty point list from collection, which contains the selection
        ''' </summary>
        ''' <param name="selection">Selection object</param>
        ''' <param name="listcollection">Collection of selection objects</param>
        ''' <returns>Key of selection object in collection(coincides with number of non empty point)</returns>
        ''' <remarks></remarks>
        Private Function AddLoad_FindIndex(ByVal selection As R_o.RobotSelection, ByVal listCollection As Generic.Dictionary(Of Integer, R_o.RobotSelection)) As Integer
            ' When several selections match, the key of the last one wins; 0 means none matched.
            Dim lvl As Generic.KeyValuePair(Of Integer, R_o.RobotSelection)
            Dim iDx As Integer = 0
            For Each lvl In listCollection
                If AddLoad_CompareSelections(selection, lvl.Value) Then
                    iDx = Val(lvl.Key)
                End If
            Next
            AddLoad_FindIndex = iDx
        End Function

        ''' <summary>
        ''' Compares 2 selection objects
        ''' </summary>
        ''' <param name="SelectionList1">Selection reference</param>
        ''' <param name="SelectionList2">Selection refered</param>
        ''' <returns>TRUE=same selection: if cursorList1 is contained in cursorList2</returns>
        ''' <remarks></remarks>
        Private Function AddLoad_CompareSelections(ByVal SelectionList1 As R_o.RobotSelection, ByVal SelectionList2 As R_o.RobotSelection) As Boolean
            Dim CursorList1 As Integer
            Dim CursorList2 As Integer

            AddLoad_CompareSelections = False
            ' Counts must agree and every item of the first must be in the second. Order is
            ' ignored, and two empty selections compare equal.
            If SelectionList1.Count = SelectionList2.Count Then
                For CursorList1 = 1 To SelectionList1.Count
                    CursorList2 = SelectionList1.Get(CursorList1)
                    If Not SelectionList2.Contains(CursorList2) Then
                        Exit Function
                    End If
                Next
                AddLoad_CompareSelections = True
            End If

        End Function


#End Region

        ''' <summary>
        ''' Corrects Robot project
        ''' </summary>
        ''' <remarks></remarks>
        Public Sub CorrectGeometry(ByVal CorrectionStrategy As String, Optional ByVal Precision As Double = 0)
            Dim ver As String = ExchangeBridge.RobotApp.ProgramVersion
            ' Val reads the leading numeric part of the version string. At 15 or below, or when
            ' the string does not start with a number, the model is left unchanged without error.
            If Val(ver) > 15 Then
                Dim geoAnaly As R_o.RobotStructureGeoAnalyser = CType(ExchangeBridge.RobotApp.CmpntFactory.Create(R_o.IRobotComponentType.I_CT_GEOMETRY_ANALYSER), R_o.RobotStructureGeoAnalyser)
                ' Bars may be extended to close gaps, but no rigid links are added.
                geoAnaly.CanExtendBars = True
                geoAnaly.CanUseRigidLinks = False
                ' A precision of zero or less keeps the analyser's own value.
                If Precision > 0 Then geoAnaly.Precision = Precision
                geoAnaly.Correct(CorrectionStrategy)
            End If

        End Sub

        ''' <summary>
        ''' Creates string with node numbers lined in support points
        ''' </summary>
        ''' <param name="nOfPnts">Number of points</param>
        ''' <param name="loadTypes">Load types</param>
        ''' <param name="prec">Precisions</param>
        ''' <param name="xP">X coordinates of points</param>
        ''' <param name="yP">Y coordinates of points</param>
        ''' <param name="zP">Z coordinates of points</param>
        ''' <param name="nlist">List of nodes related to points</param>
        ''' <remarks></remarks>
        Public Sub AssignNodeLabels(ByVal nOfPnts As Integer, ByVal loadTypes() As Long, ByVal prec() As Double, ByVal xP() As Double, ByVal yP() As Double, ByVal zP() As Double, ByVal nlist() As String)
            Dim i As Integer
            Dim nodeColl As R_o.IRobotCollection
            Dim node As R_o.RobotNode
            Dim fDist As Double
            ' All nOfPnts entries of nlist are reset first; every array passed must hold at least
            ' nOfPnts items.
            For i = 0 To nOfPnts - 1
                nlist(i) = ""
            Next

            Dim rgc As New clRBCT_Geom
            Dim nodpos As Double()
            Dim pntpos As Double()
            ReDim nodpos(3)
            ReDim pntpos(3)
            nodeColl = ExchangeBridge.NodeServer.GetAll
            Dim iNode As Integer
            For iNode = 1 To nodeColl.Count
                node = nodeColl.Get(iNode)
                nodpos(0) = node.X
                nodpos(1) = node.Y
                nodpos(2) = node.Z
                Dim iPoint As Integer
                For iPoint = 0 To nOfPnts - 1
                    pntpos(0) = xP(iPoint)
                    pntpos(1) = yP(iPoint)
                    pntpos(2) = zP(iPoint)
                    fDist = rgc.PointsDistance(nodpos, pntpos)
                    ' A node is taken when it lies within prec of the point and not higher than
                    ' the point by more than prec/100. For prec 0.5, a node 0.004 above still
                    ' qualifies and one 0.006 above does not.
                    If pntpos(2) + prec(iPoint) / 100 > nodpos(2) And fDist <= prec(iPoint) Then
                        nlist(iPoint) = nlist(iPoint) & " " & Format(node.Number, "")
                        ' Each node goes to the first matching point only. Entries build up as "
                        ' 12 15", with a leading space.
                        Exit For
                    End If
                Next
            Next

        End Sub

#Region "Calculation"

        ''' <summary>
        ''' Calls Robot calculation of the active model
        ''' </summary>
        ''' <returns>TRUE=Success</returns>
        ''' <remarks></remarks>
        Public Function CalculateModel() As Boolean
            ' Any exception from the calculation is caught and reported only as False.
            CalculateModel = True
            Try
                ExchangeBridge.RobotApp.Project.CalcEngine.Calculate()
            Catch ex As Exception
                CalculateModel = False
            End Try
        End Function

        ''' <summary>
        ''' Calls Robot Calculation Model of the active model
        ''' </summary>
        ''' <returns>TRUE=Success</returns>
        ''' <remarks></remarks>
        Public Function TryGenerateModel() As Boolean
            TryGenerateModel = True
            Try
                ExchangeBridge.RobotApp.Project.CalcEngine.GenerateModel()
            Catch ex As Exception
                TryGenerateModel = False
            End Try
        End Function


#End Region

    End Module
End Namespace
