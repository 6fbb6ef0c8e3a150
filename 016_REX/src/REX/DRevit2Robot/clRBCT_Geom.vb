Option Strict Off

Namespace REX.DRevit2Robot
''' <summary>
''' Plain 3D geometry on points and vectors held as arrays of Double (x, y, z at 0, 1, 2; the
''' arrays may be longer), and on planes held as (a, b, c, d) with a unit normal (a, b, c), so that
''' a*x + b*y + c*z + d is the signed distance of a point from the plane.
''' </summary>
Public Class clRBCT_Geom

    Private Const ZeroLength As Double = 0.000000001

    ''' <summary>
    ''' Puts x, y, z into the point, making the array first when it is missing or too short (an
    ''' array of another element type, as Object, is kept and filled).
    ''' </summary>
    Public Sub InitPoint(ByRef p As Object, ByVal x As Double, ByVal y As Double, ByVal z As Double)
        If p Is Nothing OrElse Not TypeOf p Is Array OrElse CType(p, Array).Length < 3 Then
            p = New Double(3) {}
        End If
        p(0) = x
        p(1) = y
        p(2) = z
    End Sub

    Public Sub InitVect(ByRef v As Object, ByVal x As Double, ByVal y As Double, ByVal z As Double)
        InitPoint(v, x, y, z)
    End Sub

    Public Function PointsDistance(ByVal p1 As Object, ByVal p2 As Object) As Double
        Dim dx As Double = p2(0) - p1(0), dy As Double = p2(1) - p1(1), dz As Double = p2(2) - p1(2)
        Return Math.Sqrt(dx * dx + dy * dy + dz * dz)
    End Function

    Public Function VectorLength(ByVal v As Object) As Double
        Return Math.Sqrt(v(0) * v(0) + v(1) * v(1) + v(2) * v(2))
    End Function

    ''' <summary>
    ''' The vector from p1 to p2.
    ''' </summary>
    Public Function def_vector(ByVal p1 As Object, ByVal p2 As Object) As Double()
        Return New Double(3) {p2(0) - p1(0), p2(1) - p1(1), p2(2) - p1(2), 0.0}
    End Function

    Public Function scalar_prod(ByVal v1 As Object, ByVal v2 As Object) As Double
        Return v1(0) * v2(0) + v1(1) * v2(1) + v1(2) * v2(2)
    End Function

    Public Function Prod_vect_unnormalized(ByVal v1 As Object, ByVal v2 As Object) As Double()
        Return New Double(3) {v1(1) * v2(2) - v1(2) * v2(1), _
                              v1(2) * v2(0) - v1(0) * v2(2), _
                              v1(0) * v2(1) - v1(1) * v2(0), 0.0}
    End Function

    ''' <summary>
    ''' The unit vector normal to both; the zero vector for parallel vectors.
    ''' </summary>
    Public Function Prod_vect(ByVal v1 As Object, ByVal v2 As Object) As Double()
        Dim n As Object = Prod_vect_unnormalized(v1, v2)
        Return Unit_vector(n)
    End Function

    ''' <summary>
    ''' Makes the vector one long (a zero vector stays zero) and returns it.
    ''' </summary>
    Public Function Unit_vector(ByRef v As Object) As Double()
        Dim length As Double = VectorLength(v)
        Dim u As Double() = New Double(3) {v(0), v(1), v(2), 0.0}
        If length > ZeroLength Then
            u(0) /= length
            u(1) /= length
            u(2) /= length
        End If
        v(0) = u(0)
        v(1) = u(1)
        v(2) = u(2)
        Return u
    End Function

    ''' <summary>
    ''' The plane through the point, normal to the vector.
    ''' </summary>
    Public Function def_plan_by_vector(ByVal p As Object, ByVal normal As Object) As Double()
        Dim n As Object = New Double(3) {normal(0), normal(1), normal(2), 0.0}
        Unit_vector(n)
        Return New Double(3) {n(0), n(1), n(2), -(n(0) * p(0) + n(1) * p(1) + n(2) * p(2))}
    End Function

    ''' <summary>
    ''' The plane through three points; its normal is (p2 - p1) x (p3 - p1).
    ''' </summary>
    Public Function def_plan_3points(ByVal p1 As Object, ByVal p2 As Object, ByVal p3 As Object) As Double()
        Dim normal As Double() = Prod_vect_unnormalized(def_vector(p1, p2), def_vector(p1, p3))
        Return def_plan_by_vector(p1, normal)
    End Function

    ''' <summary>
    ''' The signed distance of the point from the plane (positive on the side the normal points to).
    ''' </summary>
    Public Function dist_to_plan(ByVal plane As Object, ByVal p As Object) As Double
        Return plane(0) * p(0) + plane(1) * p(1) + plane(2) * p(2) + plane(3)
    End Function

    ''' <summary>
    ''' True when the point lies on the segment from a to b within the tolerance.
    ''' </summary>
    Public Function test_point_on_segment(ByVal a As Object, ByVal b As Object, ByVal p As Object, ByVal tolerance As Double) As Boolean
        Dim length As Double = PointsDistance(a, b)
        If length < tolerance Then Return PointsDistance(a, p) < tolerance
        Return Math.Abs(PointsDistance(a, p) + PointsDistance(p, b) - length) < tolerance
    End Function

    Public Sub Swap(ByRef a As Double, ByRef b As Double)
        Dim t As Double = a
        a = b
        b = t
    End Sub

    ''' <summary>
    ''' Appends the point to the three coordinate lists, whose upper bound is then the point count
    ''' (point i at index i - 1). With skipRepeated a point within the tolerance of the last one on
    ''' every axis is not appended.
    ''' </summary>
    Public Sub PushPoint(ByVal x As Double, ByVal y As Double, ByVal z As Double, _
                         ByRef pointsX() As Double, ByRef pointsY() As Double, ByRef pointsZ() As Double, _
                         ByVal tolerance As Double, ByVal skipRepeated As Boolean)
        Dim count As Integer = 0
        If pointsX IsNot Nothing Then count = UBound(pointsX)
        If skipRepeated AndAlso count > 0 Then
            If Math.Abs(pointsX(count - 1) - x) < tolerance AndAlso Math.Abs(pointsY(count - 1) - y) < tolerance _
                AndAlso Math.Abs(pointsZ(count - 1) - z) < tolerance Then
                Return
            End If
        End If
        count += 1
        ReDim Preserve pointsX(count)
        ReDim Preserve pointsY(count)
        ReDim Preserve pointsZ(count)
        pointsX(count - 1) = x
        pointsY(count - 1) = y
        pointsZ(count - 1) = z
    End Sub

End Class
End Namespace
