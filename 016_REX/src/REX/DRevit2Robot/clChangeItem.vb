' Classifies how a structural element differs between two copies of its geometry, the RST points
' and the RSA points, and records the kind of change with its largest point offset. A caller fills
' the identifiers and either the two end points (nPoints = 0, used for columns and beams) or
' per-axis vertex arrays (nPoints > 0, used for walls, floors and foundations), then calls
' CompareModelElements. That method stops when IdenticalElements finds the copies coincide within
' 1e-6. Otherwise it picks a chain of tests by category; each test runs only while CMPType is
' still CMPNoChange, so the first match wins and the last test of each chain assigns a type
' unconditionally. Every match goes through DefineChange, and in polygon mode RSAPoint1 and
' RSTPoint1 double as scratch buffers, so after most calls they hold the last vertex visited
' rather than an input.
Option Compare Text
Imports Autodesk.Revit
Namespace REX.DRevit2Robot
Public Class clChangeItem
    'constants
    Public Enum CMPTypes
        CMPNoChange = 0
        'columns
        CMPColumn2Slanted = 1
        CMPColumnBottom = 2
        CMPColumnTop = 3
        CMPColumnBottomAndTop = 4
        CMPColumnMoved = 5
        CMPColumnChanged = 6
        'slanted columns
        CMPSlantedColumn2Vertical = 7
        CMPSlantedColumnBottom = 8
        CMPSlantedColumnTop = 9
        CMPSlantedColumnBottomAndTop = 10
        CMPSlantedColumnMoved = 11
        CMPSlantedColumnChanged = 12
        'beams
        CMPBeamLength = 13
        CMPBeamVerticalOffset = 14
        CMPBeamMoved = 15
        CMPBeamOneEndMoved = 16
        CMPBeamChanged = 17
        'walls
        CMPWallMovedVertically = 18
        CMPWallMovedHorizontally = 19
        CMPWallMoved = 20
        CMPWallTop = 21
        CMPWallBottom = 22
        CMPWallBottomAndTop = 23
        CMPWallSides = 24
        CMPWallChanged = 25
        'floors
        CMPFloorMovedVertically = 26
        CMPFloorMovedHorizontally = 27
        CMPFloorMoved = 28
        CMPFloorOneEdge = 29
        CMPFloorOneVertex = 30
        CMPFloorChanged = 31
    End Enum

    ''' <summary>
    ''' Ordered from largest change (0) to none (3), so a smaller numeric value means a bigger
    ''' change.
    ''' </summary>
    Public Enum CMPRanges
        CMPBigChange = 0
        CMPMediumChange = 1
        CMPSmallChange = 2
        CMPNoChange = 3
    End Enum

    Public Enum CMPActions
        CMPNotSet = 0
        CMPNone = 1
        CMPAnalyticalModelChange = 2
        CMPPhysicalModelChange = 3
        CMPInvalidChange = 4
    End Enum


    'features
    'stored data
    Public RSAId As Integer
    Public RSAStorey As String
    Public RSTId As Integer
    Public RSTType As String
    ''' <summary>
    ''' Compared in CompareModelElements against BuiltInCategory values, so it holds a category id;
    ''' a category not listed there leaves the item unclassified.
    ''' </summary>
    Public RSTTypeId As Integer
    ''' <summary>
    ''' Only read when the category is structural columns, where it picks the slanted chain instead
    ''' of the vertical one.
    ''' </summary>
    Public RSTIsSlantedColumn As Boolean
    Public RSTFamily As String
    ''' <summary>
    ''' Within this class only DefineChange writes it.
    ''' </summary>
    Public CMPType As CMPTypes
    Public CMPRange As CMPRanges
    ''' <summary>
    ''' Largest offset between matching RST and RSA points, as computed by DefineChange.
    ''' </summary>
    Public CMPRangeValue As Double
    Public CMPAction As CMPActions
    Public CMPActionProposed As CMPActions

    ''' <summary>
    ''' Each point array has four slots because VB array bounds are inclusive; only indices 0 to 2
    ''' (x, y, z) are used. The column labels treat Point1 as the bottom end and Point2 as the top
    ''' end.
    ''' </summary>
    Public RSTPoint1(3) As Double
    Public RSTPoint2(3) As Double
    Public RSAPoint1(3) As Double
    Public RSAPoint2(3) As Double

    ''' <summary>
    ''' Zero selects two-point mode with the Point1 and Point2 fields; a positive count selects
    ''' polygon mode with RSAPoints and RSTPoints.
    ''' </summary>
    Public nPoints As Integer
    ''' <summary>
    ''' Axis-major jagged arrays, read as RSAPoints(axis)(vertex) with axis 0 to 2 for x, y, z and
    ''' vertex 0 to nPoints - 1; RSA and RST vertices are matched by index.
    ''' </summary>
    Public RSAPoints(3)() As Double
    Public RSTPoints(3)() As Double

    'methods
    Private jr As New clRBCT_Geom

    ''' <summary>
    ''' Protected, so new instances come only from this class, as in Clone, or from derived classes.
    ''' </summary>
    Protected Sub New()
    End Sub

    Public Function Clone() As clChangeItem
        Dim ch As New clChangeItem
        ch.RSAId = Me.RSAId
        ch.RSAStorey = Me.RSAStorey
        ch.RSTId = Me.RSTId
        ch.RSTType = Me.RSTType
        ch.RSTTypeId = Me.RSTTypeId
        ch.RSTIsSlantedColumn = Me.RSTIsSlantedColumn
        ch.RSTFamily = Me.RSTFamily
        ch.CMPType = Me.CMPType
        ch.CMPRange = Me.CMPRange
        ch.CMPRangeValue = Me.CMPRangeValue
        ch.CMPAction = Me.CMPAction
        ch.CMPActionProposed = Me.CMPActionProposed

        ' The fourth slot of each point is not copied, since nothing here uses it.
        ch.RSTPoint1(0) = Me.RSTPoint1(0)
        ch.RSTPoint1(1) = Me.RSTPoint1(1)
        ch.RSTPoint1(2) = Me.RSTPoint1(2)
        ch.RSTPoint2(0) = Me.RSTPoint2(0)
        ch.RSTPoint2(1) = Me.RSTPoint2(1)
        ch.RSTPoint2(2) = Me.RSTPoint2(2)

        ch.RSAPoint1(0) = Me.RSAPoint1(0)
        ch.RSAPoint1(1) = Me.RSAPoint1(1)
        ch.RSAPoint1(2) = Me.RSAPoint1(2)
        ch.RSAPoint2(0) = Me.RSAPoint2(0)
        ch.RSAPoint2(1) = Me.RSAPoint2(1)
        ch.RSAPoint2(2) = Me.RSAPoint2(2)

        ch.nPoints = Me.nPoints
        ' Array.Clone is shallow: the copy gets a new outer array holding the same per-axis
        ' coordinate arrays, so writing RSAPoints(0)(i) on either object shows in both, while
        ' replacing a whole axis array does not.
        ch.RSAPoints = Me.RSAPoints.Clone()
        ch.RSTPoints = Me.RSTPoints.Clone()

        Return ch
    End Function

    ''' <summary>
    ''' When the copies coincide nothing is classified and CMPType keeps its prior value; in
    ''' two-point mode the identity check may first swap the RSA ends, and every later test relies
    ''' on that orientation.
    ''' </summary>
    Public Sub CompareModelElements()
        If IdenticalElements() = False Then
            Select Case RSTTypeId
                Case Autodesk.Revit.DB.BuiltInCategory.OST_StructuralColumns
                    If RSTIsSlantedColumn Then
                        CompareSlantedColumn()
                    Else
                        CompareColumn()
                    End If
                Case Autodesk.Revit.DB.BuiltInCategory.OST_StructuralFraming
                    CompareBeam()
                Case Autodesk.Revit.DB.BuiltInCategory.OST_Walls
                    CompareWall()
                Case Autodesk.Revit.DB.BuiltInCategory.OST_Floors
                    CompareFloor()
                ' Foundations run the floor chain and so receive CMPFloor types.
                Case Autodesk.Revit.DB.BuiltInCategory.OST_StructuralFoundation
                    CompareFloor()
            End Select
        End If
    End Sub

    ''' <summary>
    ''' True when the jr.PointsDistance result is below 1e-6, the tolerance used throughout the
    ''' class.
    ''' </summary>
    Public Function IdenticalPoints(ByVal point1 As Object, ByVal point2 As Object) As Boolean
        Dim b As Boolean = False
        Dim len As Double = jr.PointsDistance(point1, point2)
        If len < 0.000001 Then b = True
        Return b
    End Function

    Public Function IdenticalElements() As Boolean
        Dim b As Boolean = False
        ' Two-point mode compares ends; polygon mode compares vertices by index, so the same
        ' outline listed from a different starting vertex counts as different.
        If nPoints = 0 Then
            ' If either RSA end coincides with the opposite RST end, the RSA ends are exchanged
            ' through jr.Swap before comparing, so RST (0,0,0)-(0,0,3) against RSA (0,0,3)-(0,0,0)
            ' counts as identical.
            Dim len1 As Double = jr.PointsDistance(RSAPoint1, RSTPoint2)
            If len1 < 0.000001 Then
                'reverse point 1 and point 2 coordinates
                jr.Swap(RSAPoint1(0), RSAPoint2(0))
                jr.Swap(RSAPoint1(1), RSAPoint2(1))
                jr.Swap(RSAPoint1(2), RSAPoint2(2))
            Else
                Dim len2 As Double = jr.PointsDistance(RSAPoint2, RSTPoint1)
                If len2 < 0.000001 Then
                    'reverse point 1 and point 2 coordinates
                    jr.Swap(RSAPoint1(0), RSAPoint2(0))
                    jr.Swap(RSAPoint1(1), RSAPoint2(1))
                    jr.Swap(RSAPoint1(2), RSAPoint2(2))
                End If
            End If
            ' Both ends must match after the possible swap.
            Dim len3 As Double = jr.PointsDistance(RSAPoint1, RSTPoint1)
            If len3 < 0.000001 Then
                Dim len4 As Double = jr.PointsDistance(RSAPoint2, RSTPoint2)
                If len4 < 0.000001 Then
                    b = True
                End If
            End If
        Else
            ' Stops at the first vertex off by more than 1e-6; a gap of exactly 1e-6 passes here
            ' but fails IdenticalPoints, which uses a strict less-than.
            For i As Integer = 0 To nPoints - 1
                RSAPoint1(0) = RSAPoints(0)(i)
                RSAPoint1(1) = RSAPoints(1)(i)
                RSAPoint1(2) = RSAPoints(2)(i)
                RSTPoint1(0) = RSTPoints(0)(i)
                RSTPoint1(1) = RSTPoints(1)(i)
                RSTPoint1(2) = RSTPoints(2)(i)
                Dim len1 As Double = jr.PointsDistance(RSAPoint1, RSTPoint1)
                If len1 > 0.000001 Then
                    b = False
                    Return b
                End If
            Next
            b = True
        End If
        Return b
    End Function

    ''' <summary>
    ''' Tests in priority order for a vertical column; each guard skips the rest once one has called
    ''' DefineChange, and CompareColumnChanged matches unconditionally as the fallback.
    ''' </summary>
    Private Sub CompareColumn()
        If CMPType = CMPTypes.CMPNoChange Then CompareColumn2Slanted()
        If CMPType = CMPTypes.CMPNoChange Then CompareColumnBottom()
        If CMPType = CMPTypes.CMPNoChange Then CompareColumnTop()
        If CMPType = CMPTypes.CMPNoChange Then CompareColumnBottomAndTop()
        If CMPType = CMPTypes.CMPNoChange Then CompareColumnMoved()
        If CMPType = CMPTypes.CMPNoChange Then CompareColumnChanged()
    End Sub

    ''' <summary>
    ''' Same first-match pattern for a column that is slanted in RST.
    ''' </summary>
    Private Sub CompareSlantedColumn()
        If CMPType = CMPTypes.CMPNoChange Then CompareSlantedColumn2Vertical()
        If CMPType = CMPTypes.CMPNoChange Then CompareSlantedColumnBottom()
        If CMPType = CMPTypes.CMPNoChange Then CompareSlantedColumnTop()
        If CMPType = CMPTypes.CMPNoChange Then CompareSlantedColumnBottomAndTop()
        If CMPType = CMPTypes.CMPNoChange Then CompareSlantedColumnMoved()
        If CMPType = CMPTypes.CMPNoChange Then CompareSlantedColumnChanged()
    End Sub


    ''' <summary>
    ''' A shift along the beam's own axis is caught as CMPBeamLength and a purely vertical shift as
    ''' CMPBeamVerticalOffset, so CMPBeamMoved receives the remaining uniform translations.
    ''' </summary>
    Private Sub CompareBeam()
        If CMPType = CMPTypes.CMPNoChange Then CompareBeamLength()
        If CMPType = CMPTypes.CMPNoChange Then CompareBeamVerticalOffset()
        If CMPType = CMPTypes.CMPNoChange Then CompareBeamMoved()
        If CMPType = CMPTypes.CMPNoChange Then CompareBeamOneEndMoved()
        If CMPType = CMPTypes.CMPNoChange Then CompareBeamChanged()
    End Sub

    ''' <summary>
    ''' The vertical and horizontal translation tests come before the general one, so a purely
    ''' vertical shift is reported as CMPWallMovedVertically rather than CMPWallMoved.
    ''' </summary>
    Private Sub CompareWall()
        If CMPType = CMPTypes.CMPNoChange Then CompareWallMovedVertically()
        If CMPType = CMPTypes.CMPNoChange Then CompareWallMovedHorizontally()
        If CMPType = CMPTypes.CMPNoChange Then CompareWallMoved()
        If CMPType = CMPTypes.CMPNoChange Then CompareWallTop()
        If CMPType = CMPTypes.CMPNoChange Then CompareWallBottom()
        If CMPType = CMPTypes.CMPNoChange Then CompareWallBottomAndTop()
        If CMPType = CMPTypes.CMPNoChange Then CompareWallSides()
        If CMPType = CMPTypes.CMPNoChange Then CompareWallChanged()
    End Sub

    ''' <summary>
    ''' Translations are tried before the edge and vertex counts, so a floor whose vertices all
    ''' moved by one vector is never reported as an edge or vertex change.
    ''' </summary>
    Private Sub CompareFloor()
        If CMPType = CMPTypes.CMPNoChange Then CompareFloorMovedVertically()
        If CMPType = CMPTypes.CMPNoChange Then CompareFloorMovedHorizontally()
        If CMPType = CMPTypes.CMPNoChange Then CompareFloorMoved()
        If CMPType = CMPTypes.CMPNoChange Then CompareFloorOneEdge()
        If CMPType = CMPTypes.CMPNoChange Then CompareFloorOneVertex()
        If CMPType = CMPTypes.CMPNoChange Then CompareFloorChanged()

    End Sub

    ''' <summary>
    ''' The parameter shadows the field, hence Me.CMPType. CMPRangeValue becomes the largest offset
    ''' between matching points: in two-point mode the larger end gap, so gaps 0.2 and 0.5 give 0.5;
    ''' in polygon mode the maximum over all vertices, seeded from vertex 0.
    ''' </summary>
    Public Sub DefineChange(ByVal CMPType As CMPTypes)
        Me.CMPType = CMPType
        Dim var As Double
        If nPoints = 0 Then
            Me.CMPRangeValue = jr.PointsDistance(RSTPoint1, RSAPoint1)
            var = jr.PointsDistance(RSTPoint2, RSAPoint2)
            If var > CMPRangeValue Then
                CMPRangeValue = var
            End If
        Else
            ' Overwrites RSAPoint1 and RSTPoint1, leaving the last vertex in them.
            For i As Integer = 0 To nPoints - 1
                'consider the difference between points of analytical and physical model
                RSAPoint1(0) = RSAPoints(0)(i)
                RSAPoint1(1) = RSAPoints(1)(i)
                RSAPoint1(2) = RSAPoints(2)(i)
                RSTPoint1(0) = RSTPoints(0)(i)
                RSTPoint1(1) = RSTPoints(1)(i)
                RSTPoint1(2) = RSTPoints(2)(i)
                var = jr.PointsDistance(RSTPoint1, RSAPoint1)
                If i = 0 Then
                    CMPRangeValue = var
                Else
                    If var > CMPRangeValue Then
                        CMPRangeValue = var
                    End If
                End If
            Next
        End If
    End Sub

    ''' <summary>
    ''' The RSA axis is built with z forced to 0, so only its plan extent counts: RSA
    ''' (0,0,0)-(0.5,0,3) gives 0.5, above 1e-6, so the vertical RST column becomes
    ''' CMPColumn2Slanted.
    ''' </summary>
    Private Sub CompareColumn2Slanted()
        Dim rsa_v(3) As Double
        jr.InitVect(rsa_v, RSAPoint2(0) - RSAPoint1(0), RSAPoint2(1) - RSAPoint1(1), 0)
        Dim rsa_vl As Double = jr.VectorLength(rsa_v)

        If rsa_vl > 0.000001 Then
            DefineChange(CMPTypes.CMPColumn2Slanted)
            Exit Sub
        End If
    End Sub

    ''' <summary>
    ''' Runs only after CompareColumn2Slanted failed, so the RSA ends share x and y; with matching
    ''' tops, the RSA bottom lies on the vertical through the shared top.
    ''' </summary>
    Private Sub CompareColumnBottom()
        If IdenticalPoints(RSAPoint2, RSTPoint2) Then
            Dim col As Double = jr.PointsDistance(RSAPoint1, RSTPoint1)
            DefineChange(CMPTypes.CMPColumnBottom)
        End If

    End Sub

    ''' <summary>
    ''' Mirror of CompareColumnBottom: matching bottoms mean only the top end changed.
    ''' </summary>
    Private Sub CompareColumnTop()
        If IdenticalPoints(RSAPoint1, RSTPoint1) Then
            Dim col As Double = jr.PointsDistance(RSAPoint2, RSTPoint2)
            DefineChange(CMPTypes.CMPColumnTop)
        End If

    End Sub

    Private Sub CompareColumnBottomAndTop()
        CompareEdgeBottomAndTop(CMPTypes.CMPColumnBottomAndTop)
    End Sub

    Private Sub CompareColumnMoved()
        CompareElementMoved(CMPTypes.CMPColumnMoved)
    End Sub

    Private Sub CompareColumnChanged()
        CompareElementChanged(CMPTypes.CMPColumnChanged)
    End Sub

    ''' <summary>
    ''' Opposite of CompareColumn2Slanted: an RSA axis with no plan extent means the slanted RST
    ''' column became vertical.
    ''' </summary>
    Private Sub CompareSlantedColumn2Vertical()
        Dim rsa_v(3) As Double
        jr.InitVect(rsa_v, RSAPoint2(0) - RSAPoint1(0), RSAPoint2(1) - RSAPoint1(1), 0)
        Dim rsa_vl As Double = jr.VectorLength(rsa_v)

        If rsa_vl < 0.000001 Then
            DefineChange(CMPTypes.CMPSlantedColumn2Vertical)
            Exit Sub
        End If
    End Sub

    Private Sub CompareSlantedColumnBottom()
        CompareEdgeBottom(CMPTypes.CMPSlantedColumnBottom)
    End Sub

    Private Sub CompareSlantedColumnTop()
        CompareEdgeTop(CMPTypes.CMPSlantedColumnTop)
    End Sub

    Private Sub CompareSlantedColumnBottomAndTop()
        CompareEdgeBottomAndTop(CMPTypes.CMPSlantedColumnBottomAndTop)
    End Sub

    Private Sub CompareSlantedColumnMoved()
        CompareElementMoved(CMPTypes.CMPSlantedColumnMoved)
    End Sub

    Private Sub CompareSlantedColumnChanged()
        CompareElementChanged(CMPTypes.CMPSlantedColumnChanged)
    End Sub

    ''' <summary>
    ''' Both RSA ends on the line through the RST ends, which also covers a beam slid along its own
    ''' axis.
    ''' </summary>
    Private Sub CompareBeamLength()
        CompareEdgeBottomAndTop(CMPTypes.CMPBeamLength)
    End Sub

    ''' <summary>
    ''' Only the plan (x, y) offset of each end is measured, z forced to 0, so any mix of height
    ''' changes passes: RST (0,0,3)-(5,0,3) against RSA (0,0,3.2)-(5,0,3.5) has zero plan offsets
    ''' and becomes CMPBeamVerticalOffset.
    ''' </summary>
    Private Sub CompareBeamVerticalOffset()

        Dim rsa_rst1(3), rsa_rst2(3) As Double
        Dim rsa_rst1_vl, rsa_rst2_vl As Double

        jr.InitVect(rsa_rst1, RSAPoint1(0) - RSTPoint1(0), RSAPoint1(1) - RSTPoint1(1), 0)
        jr.InitVect(rsa_rst2, RSAPoint2(0) - RSTPoint2(0), RSAPoint2(1) - RSTPoint2(1), 0)

        rsa_rst1_vl = jr.VectorLength(rsa_rst1)
        rsa_rst2_vl = jr.VectorLength(rsa_rst2)
        If rsa_rst1_vl < 0.000001 And rsa_rst2_vl < 0.000001 Then
            DefineChange(CMPTypes.CMPBeamVerticalOffset)
        End If
    End Sub

    Private Sub CompareBeamMoved()
        CompareElementMoved(CMPTypes.CMPBeamMoved)
    End Sub

    ''' <summary>
    ''' Runs after CompareBeamMoved, so the ends did not share a common offset; one matching end,
    ''' checked at Point1 first, is enough.
    ''' </summary>
    Private Sub CompareBeamOneEndMoved()
        If IdenticalPoints(RSAPoint1, RSTPoint1) Then
            Dim col As Double = jr.PointsDistance(RSAPoint2, RSTPoint2)
            DefineChange(CMPTypes.CMPBeamOneEndMoved)
            Exit Sub
        End If

        If IdenticalPoints(RSAPoint2, RSTPoint2) Then
            Dim col As Double = jr.PointsDistance(RSAPoint1, RSTPoint1)
            DefineChange(CMPTypes.CMPBeamOneEndMoved)
            Exit Sub
        End If
    End Sub

    Private Sub CompareBeamChanged()
        CompareElementChanged(CMPTypes.CMPBeamChanged)
    End Sub

    ''' <summary>
    ''' Two collinearity checks: the unnormalized vector product of the RST axis with the vector
    ''' from an RST end to an RSA end has near-zero length when that RSA end lies on the RST line.
    ''' Being unnormalized, the 1e-6 limit scales with both vector lengths, so longer elements are
    ''' held to a tighter angle.
    ''' </summary>
    Private Sub CompareEdgeBottomAndTop(ByVal CMPType As CMPTypes)
        Dim rst_v1_vl As Double
        Dim rsa_v1, rsa_v2, prod_vect As Object

        ' First RSAPoint1 measured from RSTPoint2; the second check takes RSAPoint2 measured from
        ' RSTPoint1.
        rsa_v1 = jr.def_vector(RSTPoint2, RSTPoint1)
        rsa_v2 = jr.def_vector(RSTPoint2, RSAPoint1)
        prod_vect = jr.Prod_vect_unnormalized(rsa_v1, rsa_v2)
        rst_v1_vl = jr.VectorLength(prod_vect)
        If rst_v1_vl < 0.000001 Then
            rsa_v1 = jr.def_vector(RSTPoint1, RSTPoint2)
            rsa_v2 = jr.def_vector(RSTPoint1, RSAPoint2)
            prod_vect = jr.Prod_vect_unnormalized(rsa_v1, rsa_v2)
            rst_v1_vl = jr.VectorLength(prod_vect)
            If rst_v1_vl < 0.000001 Then
                DefineChange(CMPType)
            End If
        End If

    End Sub

    ''' <summary>
    ''' Each end's offset (RSA minus RST) is computed and the two offsets compared; equal offsets
    ''' mean a rigid translation, e.g. RST (0,0,0)-(0,0,3) and RSA (1,0,0)-(1,0,3) both give
    ''' (1,0,0). A zero common offset never gets here through CompareModelElements, since
    ''' IdenticalElements catches it.
    ''' </summary>
    Private Sub CompareElementMoved(ByVal CMPType As CMPTypes)
        Dim v1(3) As Double, v2(3) As Object, vt() As Double

        Dim dx As Double = Me.RSAPoint1(0) - Me.RSTPoint1(0)
        Dim dy As Double = Me.RSAPoint1(1) - Me.RSTPoint1(1)
        Dim dz As Double = Me.RSAPoint1(2) - Me.RSTPoint1(2)
        jr.InitVect(v1, dx, dy, dz)

        dx = Me.RSAPoint2(0) - Me.RSTPoint2(0)
        dy = Me.RSAPoint2(1) - Me.RSTPoint2(1)
        dz = Me.RSAPoint2(2) - Me.RSTPoint2(2)
        jr.InitVect(v2, dx, dy, dz)
        ReDim vt(3)
        vt(0) = v1(0) - v2(0)
        vt(1) = v1(1) - v2(1)
        vt(2) = v1(2) - v2(2)

        Dim vl As Double = jr.VectorLength(vt)

        If vl < 0.000001 Then
            DefineChange(CMPType)
            Exit Sub
        End If

    End Sub

    ''' <summary>
    ''' Matching tops plus RSAPoint1 on the RST line mean the bottom moved along the element's own
    ''' axis.
    ''' </summary>
    Private Sub CompareEdgeBottom(ByVal CMPType As CMPTypes)
        If IdenticalPoints(RSAPoint2, RSTPoint2) Then
            Dim rst_v1, rst_v2, prod_vect As Object
            Dim len1 As Double

            rst_v1 = jr.def_vector(RSTPoint1, RSTPoint2)
            rst_v2 = jr.def_vector(RSTPoint1, RSAPoint1)
            prod_vect = jr.Prod_vect_unnormalized(rst_v1, rst_v2)
            len1 = jr.VectorLength(prod_vect)
            If len1 < 0.000001 Then
                DefineChange(CMPType)
                Exit Sub
            End If
        End If
    End Sub

    ''' <summary>
    ''' Mirror of CompareEdgeBottom: matching bottoms and RSAPoint2 on the RST line mean the top
    ''' moved along the axis.
    ''' </summary>
    Private Sub CompareEdgeTop(ByVal CMPType As CMPTypes)
        If IdenticalPoints(RSAPoint1, RSTPoint1) Then
            Dim rst_v1, rst_v2, prod_vect As Object
            Dim len1 As Double
            rst_v1 = jr.def_vector(RSTPoint2, RSTPoint1)
            rst_v2 = jr.def_vector(RSTPoint2, RSAPoint2)
            prod_vect = jr.Prod_vect_unnormalized(rst_v1, rst_v2)
            len1 = jr.VectorLength(prod_vect)
            If len1 < 0.000001 Then
                DefineChange(CMPType)
                Exit Sub
            End If
        End If
    End Sub


    ''' <summary>
    ''' Unconditional match, the last step of the column and beam chains.
    ''' </summary>
    Private Sub CompareElementChanged(ByVal CMPType As CMPTypes)
        DefineChange(CMPType)
    End Sub

    Private Sub CompareWallMovedVertically()
        Dim cmptype As CMPTypes = CMPTypes.CMPWallMovedVertically
        CompareElementMovedVertically(cmptype)
    End Sub

    Private Sub CompareWallMovedHorizontally()
        Dim cmptype As CMPTypes = CMPTypes.CMPWallMovedHorizontally
        CompareElementMovedHorizontally(cmptype)
    End Sub

    Private Sub CompareWallMoved()
        Dim cmptype As CMPTypes = CMPTypes.CMPWallMoved
        CompareElementTranslated(cmptype)
    End Sub

    ''' <summary>
    ''' The top and bottom tests share CompareElementTopBottom; its two flags choose which edges may
    ''' move vertically.
    ''' </summary>
    Private Sub CompareWallTop()
        Dim cmptype As CMPTypes = CMPTypes.CMPWallTop
        CompareElementTopBottom(cmptype, True, False)
    End Sub

    Private Sub CompareWallBottom()
        Dim cmptype As CMPTypes = CMPTypes.CMPWallBottom
        CompareElementTopBottom(cmptype, False, True)
    End Sub

    Private Sub CompareWallBottomAndTop()
        Dim cmptype As CMPTypes = CMPTypes.CMPWallBottomAndTop
        CompareElementTopBottom(cmptype, True, True)
    End Sub

    ''' <summary>
    ''' Sets no type, so the chain continues to CompareWallChanged.
    ''' </summary>
    Private Sub CompareWallSides()
        Dim cmptype As CMPTypes = CMPTypes.CMPWallSides
        'The change of wall sides are ignored
    End Sub

    Private Sub CompareWallChanged()
        Dim cmptype As CMPTypes = CMPTypes.CMPWallChanged
        DefineChange(cmptype)
    End Sub

    Private Sub CompareFloorMovedVertically()
        Dim cmptype As CMPTypes = CMPTypes.CMPFloorMovedVertically
        CompareElementMovedVertically(cmptype)
    End Sub

    Private Sub CompareFloorMovedHorizontally()
        Dim cmptype As CMPTypes = CMPTypes.CMPFloorMovedHorizontally
        CompareElementMovedHorizontally(cmptype)
    End Sub

    Private Sub CompareFloorMoved()
        Dim cmptype As CMPTypes = CMPTypes.CMPFloorMoved
        CompareElementTranslated(cmptype)
    End Sub

    ''' <summary>
    ''' Matches exactly two moved vertices that are neighbours in vertex order. ip1 is the lower
    ''' moved index; if ip1 + 1 also moved they share an edge, and when ip1 is 0 the wrap-around
    ''' edge to the last vertex is tried too. With four vertices, moved 0 and 3 match; moved 1 and 3
    ''' do not and end as CMPFloorChanged.
    ''' </summary>
    Private Sub CompareFloorOneEdge()
        Dim cmptype As CMPTypes = CMPTypes.CMPFloorOneEdge
        Select Case CountMovedFloorVertices()
            Case 2
                Dim ip1 As Integer = FloorFirstVertexIndex()
                Dim ip2 As Integer = ip1 + 1
                If CompareFloorVertex(ip2) = True Then
                    DefineChange(cmptype)
                Else
                    If ip1 = 0 Then
                        ip2 = nPoints - 1
                        If CompareFloorVertex(ip2) Then DefineChange(cmptype)
                    End If
                End If
        End Select
    End Sub

    ''' <summary>
    ''' Exactly one vertex off by more than 1e-6; the edge test needs two, so the two tests never
    ''' compete.
    ''' </summary>
    Private Sub CompareFloorOneVertex()
        Dim cmptype As CMPTypes = CMPTypes.CMPFloorOneVertex
        Select Case CountMovedFloorVertices()
            Case 1
                DefineChange(cmptype)
        End Select
    End Sub

    Private Sub CompareFloorChanged()
        Dim cmptype As CMPTypes = CMPTypes.CMPFloorChanged
        DefineChange(cmptype)
    End Sub

    ''' <summary>
    ''' Vertical requires the common offset to have no x or y part, horizontal no z part, and
    ''' translated allows any direction.
    ''' </summary>
    Private Sub CompareElementMovedVertically(ByVal CMPType As CMPTypes)
        CompareElementDirection(CMPType, True, False)
    End Sub

    Private Sub CompareElementMovedHorizontally(ByVal CMPType As CMPTypes)
        CompareElementDirection(CMPType, False, True)
    End Sub

    Private Sub CompareElementTranslated(ByVal CMPType As CMPTypes)
        CompareElementDirection(CMPType, False, False)
    End Sub

    ''' <summary>
    ''' Vertex 0's offset is the reference: if it is zero the test ends, otherwise the flags
    ''' restrict its direction and every other vertex must share it within 1e-6. All vertices raised
    ''' by (0,0,0.3) pass the vertical test; one vertex shifted differently fails all three. Needs
    ''' nPoints of at least 1 with both vertex arrays filled, as vertex 0 is read unguarded.
    ''' </summary>
    Private Sub CompareElementDirection(ByVal CMPType As CMPTypes, ByVal bVert As Boolean, ByVal bHor As Boolean)
        Dim deltav(3), v(3), vt(3) As Double

        RSAPoint1(0) = RSAPoints(0)(0)
        RSAPoint1(1) = RSAPoints(1)(0)
        RSAPoint1(2) = RSAPoints(2)(0)
        RSTPoint1(0) = RSTPoints(0)(0)
        RSTPoint1(1) = RSTPoints(1)(0)
        RSTPoint1(2) = RSTPoints(2)(0)

        Dim dx As Double = Me.RSAPoint1(0) - Me.RSTPoint1(0)
        Dim dy As Double = Me.RSAPoint1(1) - Me.RSTPoint1(1)
        Dim dz As Double = Me.RSAPoint1(2) - Me.RSTPoint1(2)
        jr.InitVect(deltav, dx, dy, dz)
        Dim vl As Double = jr.VectorLength(deltav)
        If vl < 0.000001 Then Exit Sub

        If bVert = True Then
            If Math.Abs(deltav(0)) > 0.000001 Then Exit Sub
            If Math.Abs(deltav(1)) > 0.000001 Then Exit Sub
        End If

        If bHor = True Then
            If Math.Abs(deltav(2)) > 0.000001 Then Exit Sub
        End If

        For i As Integer = 1 To nPoints - 1
            RSAPoint1(0) = RSAPoints(0)(i)
            RSAPoint1(1) = RSAPoints(1)(i)
            RSAPoint1(2) = RSAPoints(2)(i)
            RSTPoint1(0) = RSTPoints(0)(i)
            RSTPoint1(1) = RSTPoints(1)(i)
            RSTPoint1(2) = RSTPoints(2)(i)
            jr.InitVect(v, RSAPoint1(0) - RSTPoint1(0), RSAPoint1(1) - RSTPoint1(1), RSAPoint1(2) - RSTPoint1(2))
            jr.InitVect(vt, v(0) - deltav(0), v(1) - deltav(1), v(2) - deltav(2))
            vl = jr.VectorLength(vt)
            If vl > 0.000001 Then Exit Sub
        Next
        DefineChange(CMPType)

    End Sub

    ''' <summary>
    ''' Finds the RST top edge, bottom edge or both, requires their vertices to keep their plan
    ''' position so they can only rise or fall, then requires every other vertex unchanged. Unused
    ''' slots stay -1, which no loop index equals. A wall with RST vertices (0,0,0), (5,0,0),
    ''' (5,0,3), (0,0,3) has top edge 2 and 3; raising both to z 3.5 in RSA gives CMPWallTop.
    ''' </summary>
    Private Sub CompareElementTopBottom(ByVal CMPType As CMPTypes, ByVal bTop As Boolean, ByVal bBottom As Boolean)

        Dim ip1 As Integer = -1
        Dim ip2 As Integer = -1
        Dim ip3 As Integer = -1
        Dim ip4 As Integer = -1
        If bTop Then
            ElementTopBottomIndex(True, ip1, ip2)
            If ip1 >= 0 And ip2 >= 0 Then
                If IsFloorVertexKeptInPlan(ip1) = False Then Exit Sub
                If IsFloorVertexKeptInPlan(ip2) = False Then Exit Sub
            End If
        End If
        If bBottom Then
            ElementTopBottomIndex(False, ip3, ip4)
            If ip3 >= 0 And ip4 >= 0 Then
                If IsFloorVertexKeptInPlan(ip3) = False Then Exit Sub
                If IsFloorVertexKeptInPlan(ip4) = False Then Exit Sub
            End If
        End If

        For i As Integer = 0 To nPoints - 1
            If i <> ip1 And i <> ip2 And i <> ip3 And i <> ip4 Then
                RSAPoint1(0) = RSAPoints(0)(i)
                RSAPoint1(1) = RSAPoints(1)(i)
                RSAPoint1(2) = RSAPoints(2)(i)
                RSTPoint1(0) = RSTPoints(0)(i)
                RSTPoint1(1) = RSTPoints(1)(i)
                RSTPoint1(2) = RSTPoints(2)(i)
                Dim len1 As Double = jr.PointsDistance(RSAPoint1, RSTPoint1)
                If len1 > 0.000001 Then Exit Sub
            End If
        Next
        DefineChange(CMPType)
    End Sub

    ''' <summary>
    ''' Returns in i the extreme vertex and in j whichever neighbour is higher (top) or lower
    ''' (bottom), wrapping at both ends of the list; ties pick i + 1, and i must come in as -1. For
    ''' the wall above, the bottom search gives vertex 0 with neighbours 1 (z 0) and 3 (z 3), so j
    ''' is 1.
    ''' </summary>
    Private Sub ElementTopBottomIndex(ByVal bTop As Boolean, ByRef i As Integer, ByRef j As Integer)
        FloorTopBottomVertexIndex(bTop, i)
        If i >= 0 Then
            Dim k As Integer
            Dim zmin, zmax As Double
            k = i + 1
            If k >= nPoints Then k = 0
            ' zmax holds the next vertex's z and zmin the previous one's, whichever is larger.
            zmax = RSTPoints(2)(k)
            j = k
            k = i - 1
            If k < 0 Then k = nPoints - 1
            zmin = RSTPoints(2)(k)
            If bTop Then
                If zmin > zmax Then j = k
            Else
                If zmin < zmax Then j = k
            End If
        Else
            j = -1
        End If
    End Sub

    ''' <summary>
    ''' Scans RST z values and returns the first highest (bTop) or first lowest vertex, as
    ''' comparisons are strict. i must come in as -1 so vertex 0 seeds ztm; any other value skips
    ''' seeding and compares against 0. With no vertices i stays -1.
    ''' </summary>
    Private Sub FloorTopBottomVertexIndex(ByVal bTop As Boolean, ByRef i As Integer)
        Dim z As Double
        Dim ztm As Double = 0
        For j As Integer = 0 To nPoints - 1
            z = RSTPoints(2)(j)
            Dim b As Boolean = False
            If i < 0 Then
                b = True
            Else
                If bTop Then
                    If z > ztm Then b = True
                Else
                    If z < ztm Then b = True

                End If
            End If
            If b = True Then
                ztm = z
                i = j
            End If
        Next
    End Sub

    ''' <summary>
    ''' Counts vertices whose RSA and RST positions differ by more than 1e-6, for the floor edge and
    ''' vertex tests.
    ''' </summary>
    Private Function CountMovedFloorVertices() As Integer
        Dim rv As Integer

        Dim n1 As Integer = 0
        For i As Integer = 0 To nPoints - 1
            RSAPoint1(0) = RSAPoints(0)(i)
            RSAPoint1(1) = RSAPoints(1)(i)
            RSAPoint1(2) = RSAPoints(2)(i)
            RSTPoint1(0) = RSTPoints(0)(i)
            RSTPoint1(1) = RSTPoints(1)(i)
            RSTPoint1(2) = RSTPoints(2)(i)
            Dim len1 As Double = jr.PointsDistance(RSAPoint1, RSTPoint1)
            If len1 > 0.000001 Then
                n1 += 1
            End If
        Next

        rv = n1
        Return rv
    End Function

    ''' <summary>
    ''' Returns True when the vertex differs, the opposite sense to IsFloorVertexKeptInPlan. An index
    ''' outside 0 to nPoints - 1 returns False, so ip1 + 1 = nPoints simply fails.
    ''' </summary>
    Private Function CompareFloorVertex(ByVal i As Object) As Boolean
        Dim rv As Boolean = False
        If i >= 0 And i < nPoints Then
            RSAPoint1(0) = RSAPoints(0)(i)
            RSAPoint1(1) = RSAPoints(1)(i)
            RSAPoint1(2) = RSAPoints(2)(i)
            RSTPoint1(0) = RSTPoints(0)(i)
            RSTPoint1(1) = RSTPoints(1)(i)
            RSTPoint1(2) = RSTPoints(2)(i)
            If IdenticalPoints(RSAPoint1, RSTPoint1) = False Then rv = True
        End If
        Return rv
    End Function

    ''' <summary>
    ''' True when the vertex keeps x and y within 1e-6 whatever its z does; a negative index gives
    ''' False, and the upper bound is not checked against nPoints.
    ''' </summary>
    Private Function IsFloorVertexKeptInPlan(ByVal i As Object) As Boolean
        Dim rv As Boolean = False
        If i >= 0 Then
            RSAPoint1(0) = RSAPoints(0)(i)
            RSAPoint1(1) = RSAPoints(1)(i)
            RSAPoint1(2) = RSAPoints(2)(i)
            RSTPoint1(0) = RSTPoints(0)(i)
            RSTPoint1(1) = RSTPoints(1)(i)
            RSTPoint1(2) = RSTPoints(2)(i)

            Dim deltav(3) As Double
            jr.InitVect(deltav, RSAPoint1(0) - RSTPoint1(0), RSAPoint1(1) - RSTPoint1(1), RSAPoint1(2) - RSTPoint1(2))
            If Math.Abs(deltav(0)) < 0.000001 And Math.Abs(deltav(1)) < 0.000001 Then rv = True
        End If
        Return rv
    End Function


    ''' <summary>
    ''' Lowest index of a vertex off by more than 1e-6, or -1 when none is.
    ''' </summary>
    Private Function FloorFirstVertexIndex() As Integer
        Dim rv As Integer
        Dim n As Integer = -1
        For i As Integer = 0 To nPoints - 1
            RSAPoint1(0) = RSAPoints(0)(i)
            RSAPoint1(1) = RSAPoints(1)(i)
            RSAPoint1(2) = RSAPoints(2)(i)
            RSTPoint1(0) = RSTPoints(0)(i)
            RSTPoint1(1) = RSTPoints(1)(i)
            RSTPoint1(2) = RSTPoints(2)(i)
            Dim len1 As Double = jr.PointsDistance(RSAPoint1, RSTPoint1)
            If len1 > 0.000001 Then
                n = i
                Exit For
            End If
        Next
        rv = n

        Return rv
    End Function

End Class
End Namespace
