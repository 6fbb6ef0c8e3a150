' Links the top node of each recorded column to new Robot nodes placed at the far end of beams
' that meet that column top, all under a single rigid-link label. Callers run
' InitializeCollections, fill ColumnLinks and BeamLinks, and then call UpdateRigidLinks, which
' runs ArrangeRigidLink. That routine gets or creates the label once, builds a space-separated
' node list for each column from the beam search, and passes the list with the column's
' TopRMUserNumber to the rigid-link server. Geometry matching compares endpoints against the
' column top within a small distance.
Option Compare Text
Imports LabelGrouping
Imports System
Imports REX.DRevit2Robot
Imports RevitRobotExchange
Imports RobotVersionChecks

Namespace RigidLinkLabeling
Partial Module RigidLinkLabeler
    ''' <summary>
    ''' Name of the label fetched or created by GetOrCreateRigidLinkLabel and used for every link
    ''' set here.
    ''' </summary>
    Public Const RigidLinkLabelName = "RevitRigidLink"

    Public ColumnLinks As Collection
    Public BeamLinks As Collection


    ''' <summary>
    ''' Must run before UpdateRigidLinks, because For Each over an unset collection fails.
    ''' </summary>
    Public Sub InitializeCollections()
        ColumnLinks = New Collection
        BeamLinks = New Collection
    End Sub

    Public Sub ApplyToDocument(adoc As Autodesk.Revit.Creation.Document)
        Create_RigidLink(adoc)
    End Sub

    Public Sub UpdateRigidLinks()
        ArrangeRigidLink()
    End Sub

    ''' <summary>
    ''' Reuses the label when the server reports it available, and otherwise creates and stores it;
    ''' returns Nothing if creation fails, which callers check.
    ''' </summary>
    Public Function GetOrCreateRigidLinkLabel(rLabel As RobotOM.RobotLabelServer) As RobotOM.RobotLabel
        Dim rLabelStore As RobotOM.RobotLabel
        rLabelStore = Nothing
        If rLabel.IsAvailable(RobotOM.IRobotLabelType.I_LT_NODE_RIGID_LINK, RigidLinkLabelName) Then

            rLabelStore = rLabel.Get(RobotOM.IRobotLabelType.I_LT_NODE_RIGID_LINK, RigidLinkLabelName)

        End If


        If rLabelStore Is Nothing Then
            rLabelStore = rLabel.Create(RobotOM.IRobotLabelType.I_LT_NODE_RIGID_LINK, RigidLinkLabelName)
            If rLabelStore IsNot Nothing Then

                rLabel.Store(rLabelStore)

            End If

        End If
        Return rLabelStore
    End Function


    Private Sub Create_RigidLink(adoc As Autodesk.Revit.Creation.Document)

    End Sub


    Private Sub ArrangeRigidLink()
        ' rigid link

        Dim RigidLinkServer As RobotOM.RobotNodeRigidLinkServer
        Dim rLabelStore As RobotOM.RobotLabel
        Dim rLabel As RobotOM.RobotLabelServer
        Dim iLink As Integer
        Dim kToString As String

        ' The whole step is skipped unless the cached Robot version number exceeds 21.8.
        If Not RobotVersionCache.GetVersionNumber() > 21.8 Then GoTo P99

        RigidLinkServer = ExchangeBridge.RobotStructure.Nodes.RigidLinks
        If RigidLinkServer Is Nothing Then GoTo P99
        rLabel = ExchangeBridge.RobotStructure.Labels
        rLabelStore = Nothing

        For Each Column As clRigidLinkColumn In ColumnLinks
            kToString = ""
            For Each beam As clRigidLinkBeam In BeamLinks
                iLink = Search_Beam_Through_Nodes(Column, beam)
                If iLink > 0 Then
                    ' Node numbers are joined with single spaces, so new nodes 12 and 15 give "12
                    ' 15".
                    If kToString <> "" Then kToString = kToString & " "
                    kToString = kToString & Trim(Str(iLink))
                End If
            Next
            ' Columns with no matching beam are skipped before any label is requested.
            If kToString = "" Then GoTo P90
            ' The label is looked up at most once per run and reused for later columns.
            If rLabelStore Is Nothing Then
                rLabelStore = GetOrCreateRigidLinkLabel(rLabel)
            End If
            If rLabelStore Is Nothing Then GoTo P90
            Dim n As Integer
            n = Column.TopRMUserNumber
            RigidLinkServer.Set(n, kToString, rLabelStore.Name)
P90:
        Next

P99:

    End Sub

    ''' <summary>
    ''' Returns LinkNr when either endpoint of any curve lies within 0.01 of the column top, and 0
    ''' otherwise; a missing curve array also gives 0.
    ''' </summary>
    Private Function Search_Beam_Through_Edges(Column As clRigidLinkColumn, beam As Autodesk.Revit.DB.CurveArray, LinkNr As Integer) As Integer
        Dim rpp As Autodesk.Revit.DB.XYZ
        Dim ra As Autodesk.Revit.DB.Curve
        Dim Lvalue As Double
        Search_Beam_Through_Edges = 0

        If beam Is Nothing Then GoTo P99

        Lvalue = 0.01
        For Each ra In beam

            rpp = ra.EndPoint(0)
            If Search_PointsDistance(Column.TopX, Column.TopY, Column.TopZ, rpp.X, rpp.Y, rpp.Z, Lvalue) Then
                Search_Beam_Through_Edges = LinkNr
                Exit For
            End If

            rpp = ra.EndPoint(1)
            If Search_PointsDistance(Column.TopX, Column.TopY, Column.TopZ, rpp.X, rpp.Y, rpp.Z, Lvalue) Then
                Search_Beam_Through_Edges = LinkNr
                Exit For
            End If

        Next

P99:
    End Function

    ''' <summary>
    ''' Finds the first edge with an endpoint within 0.001 of the column top and takes that edge's
    ''' opposite endpoint, testing start points before end points. Only then is a node created at
    ''' the first free number, at the point converted by PointRST2RSA, and its number returned;
    ''' otherwise the result is 0.
    ''' </summary>
    Private Function Search_Beam_Through_Nodes(Column As clRigidLinkColumn, beam As clRigidLinkBeam, beamEdges As Autodesk.Revit.DB.CurveArray) As Integer
        Dim FindEnd As Autodesk.Revit.DB.XYZ = Nothing
        Dim rpp As Autodesk.Revit.DB.XYZ
        Dim ra As Autodesk.Revit.DB.Curve
        Dim PointColumn As Autodesk.Revit.DB.XYZ
        Dim raColumn As Autodesk.Revit.DB.XYZ
        Dim FindStart As Boolean
        Dim Lvalue As Double
        Search_Beam_Through_Nodes = 0

        If beamEdges Is Nothing Then GoTo P99

        Lvalue = 0.001
        raColumn = New Autodesk.Revit.DB.XYZ(Column.TopX, Column.TopY, Column.TopZ)
        FindStart = False

        For Each ra In beamEdges

            PointColumn = ra.EndPoint(0)
            rpp = ra.EndPoint(1)

            Dim Ldistance1 As Double = raColumn.DistanceTo(PointColumn)
            Dim Ldistance2 As Double = raColumn.DistanceTo(rpp)

            If Ldistance1 < Lvalue Then
                FindStart = True
                FindEnd = rpp
                Exit For

            ElseIf Ldistance2 < Lvalue Then
                FindStart = True
                FindEnd = PointColumn
                Exit For
            End If

        Next

        If FindStart Then

            Dim NN As Integer
            NN = ExchangeBridge.NodeServer.FreeNumber

            Dim OBJECTrr As Object = clTransform.Instance.PointRST2RSA(FindEnd)
            ExchangeBridge.NodeServer.Create(NN, OBJECTrr.X, OBJECTrr.Y, OBJECTrr.Z)
            Search_Beam_Through_Nodes = NN

        End If

P99:

    End Function

    ''' <summary>
    ''' Returns true only when the distance is strictly below tolerance, so a point exactly at the
    ''' tolerance does not match.
    ''' </summary>
    Private Function Search_PointsDistance(x1 As Double, y1 As Double, z1 As Double, x2 As Double, y2 As Double, z2 As Double, tolerance As Double) As Boolean
        Dim rBase As REX.DRevit2Robot.clRBCT_Geom = New REX.DRevit2Robot.clRBCT_Geom
        Dim pole1(3) As Double, pole2(3) As Double
        Dim ss As Double
        Search_PointsDistance = False

        rBase.InitPoint(pole1, x1, y1, z1)
        rBase.InitPoint(pole2, x2, y2, z2)

        ss = rBase.PointsDistance(pole1, pole2)

        If ss < tolerance Then Search_PointsDistance = True

    End Function

End Module
End Namespace
