' Geometry helpers: a comparison of two segment lengths, a check for arcs in a curve array, and a
' routine that places a point at radius distance from a centre along the bisector of two points on
' the circle. That routine returns the point through ByRef arguments. It then passes each
' coordinate to UpdateMinMax against the shared MinX..MaxZ fields, so repeated calls accumulate a
' bounding box of every point produced.
Option Compare Text

Imports System

Imports Autodesk.Revit
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.UI
Imports Autodesk.Revit.ApplicationServices

Imports System.Collections
Imports System.Windows.Forms

Imports REX.Geometry
Imports REX.ContentGenerator
Imports REX.Foundation
Imports REX.Common.Steel.Connections
Imports REX.Reinforcement

Imports REX.DRevit2Robot.REX.Common

Namespace REX.DRevit2Robot
Public Module Revit2Any

    ''' <summary>
    ''' Shared bounds. Within this module they change only through ComputeArcMidpoint's UpdateMinMax
    ''' calls, which only ever widen them.
    ''' </summary>
    Friend MinY As Double, MinX As Double, MinZ As Double, MaxX As Double, MaxY As Double, MaxZ As Double


    ''' <summary>
    ''' xt is the value, yt the running minimum and zt the running maximum. Example: value 5 with
    ''' bounds 2 and 4 leaves the minimum at 2 and raises the maximum to 5.
    ''' </summary>
    Friend Sub UpdateMinMax(ByRef xt As Object, ByRef yt As Object, ByRef zt As Object)

        If yt > xt Then yt = xt
        If zt < xt Then zt = xt

    End Sub


    ''' <summary>
    ''' Compares Euclidean lengths and is True only when d1-d2 is strictly longer than h1-h2.
    ''' Example: (0,0,0)-(3,4,0) has length 5 and (0,0,0)-(0,0,4) has length 4, giving True; equal
    ''' lengths give False.
    ''' </summary>
    Friend Function IsDiagonalLonger(ByRef d1x As Object, ByRef d1y As Object, ByRef d1z As Object, ByRef d2x As Object, ByRef d2y As Object, ByRef d2z As Object, ByRef h1x As Object, ByRef h1y As Object, ByRef h1z As Object, ByRef h2x As Object, ByRef h2y As Object, ByRef h2z As Object) As Boolean

        Dim md, nl As Double


        md = System.Math.Sqrt(((d2x - d1x) * (d2x - d1x)) + (d2y - d1y) * (d2y - d1y) + _
        (d2z - d1z) * (d2z - d1z))

        nl = System.Math.Sqrt(((h2x - h1x) * (h2x - h1x)) + (h2y - h1y) * (h2y - h1y) + _
        (h2z - h1z) * (h2z - h1z))

        IsDiagonalLonger = False

        If md > nl Then
            IsDiagonalLonger = True
        End If

    End Function
    ''' <summary>
    ''' h1 serves as the centre, d1 and d2 as points on the circle, and h2 only as an orientation
    ''' vector, which is negated when plusmaly is True. The radius ns is the d1-h1 distance. All
    ''' work is centre-relative until h1 is added back at the end.
    ''' </summary>
    Friend Sub ComputeArcMidpoint(ByVal d1x As Double, ByVal d1y As Double, ByVal d1z As Double, ByVal d2x As Double, ByVal d2y As Double, ByVal d2z As Double, ByVal h1x As Double, ByVal h1y As Double, ByVal h1z As Double, ByVal h2x As Double, ByVal h2y As Double, ByVal h2z As Double, ByRef x_tres As Object, ByRef y_tres As Object, ByRef z_tres As Object, Optional ByVal plusmaly As Boolean = False)
        Dim R2A_Geom As New clRBCT_Geom
        Dim i As Double
        Dim va_pocet(3) As Object
        Dim v_pocet As Object, ns As Double, Pom_pole(3) As Object, v_kontrola(3) As Double
        Dim nlx As Object, v_pomoc(3) As Double

        ' otocit smer => aby se todle priratalo
        Dim p_Pom As Double = 1
        ' otocit smer => aby se todle priratalo
        If plusmaly = True Then
            p_Pom = -1
        End If

        Dim v_normala As Object
        Dim Pom_yu() As Double

        R2A_Geom.InitPoint(va_pocet, ((-h1x) + (d1x + d2x) / 2), ((-h1y) + (d1y + d2y) / 2), (-h1z) + (d1z + d2z) / 2)
        R2A_Geom.InitPoint(Pom_pole, (d1x - h1x), (d1y - h1y), (d1z - h1z))
        R2A_Geom.InitPoint(v_kontrola, (d2x - h1x), (d2y - h1y), (d2z - h1z))
        R2A_Geom.InitPoint(v_pomoc, (p_Pom * h2x), (p_Pom * h2y), (p_Pom * h2z))

        ' prvni smerovy vektor
        nlx = R2A_Geom.Unit_vector(v_pomoc)

        v_normala = R2A_Geom.Prod_vect(Pom_pole, v_kontrola)

        ' delka vektoru
        ns = R2A_Geom.VectorLength(Pom_pole)
        i = R2A_Geom.VectorLength(va_pocet)

        ReDim Pom_yu(3)


        ' A chord midpoint closer to the centre than 0.1% of the radius means d1 and d2 are nearly
        ' opposite, so its direction is unusable. Example: centre at origin, d1=(1,0,0),
        ' d2=(0,1,0) gives a midpoint of length 0.707 > 0.001, rescaled to (0.707,0.707,0) before
        ' the orientation check.
        If i > (0.001) * ns Then

            ' normalizace
            v_pocet = R2A_Geom.Unit_vector(va_pocet)

            va_pocet(0) = v_pocet(0) * ns
            va_pocet(1) = v_pocet(1) * ns
            va_pocet(2) = v_pocet(2) * ns

            R2A_Geom.InitPoint(Pom_yu, (nlx(0) - v_normala(0)), (nlx(1) - v_normala(1)), (nlx(2) - v_normala(2)))

            ' Compares unit h2 with the unit cross product of the two radius vectors. A
            ' difference longer than 1 reverses the result.
            If R2A_Geom.VectorLength(Pom_yu) > 1 Then
                va_pocet(0) = -va_pocet(0)
                va_pocet(1) = -va_pocet(1)
                va_pocet(2) = -va_pocet(2)
            End If
        Else

            ' Nearly opposite ends, e.g. d1=(1,0,0) and d2=(-1,0,0), land here. The direction then
            ' comes from the product of unit h2 with the first radius vector instead.
            v_pocet = R2A_Geom.Prod_vect(nlx, Pom_pole)

            va_pocet(0) = v_pocet(0) * ns
            va_pocet(1) = v_pocet(1) * ns
            va_pocet(2) = v_pocet(2) * ns
        End If

        x_tres = va_pocet(0) + h1x
        y_tres = va_pocet(1) + h1y
        z_tres = va_pocet(2) + h1z


        UpdateMinMax(x_tres, MinX, MaxX)
        UpdateMinMax(y_tres, MinY, MaxY)
        UpdateMinMax(z_tres, MinZ, MaxZ)


    End Sub
    ''' <summary>
    ''' Stops at the first Arc found by the forward iterator; an empty array or one without arcs
    ''' returns False.
    ''' </summary>
    Friend Function ContainsArc(ByVal vstupni_path_pocet As Autodesk.Revit.DB.CurveArray) As Boolean
        ContainsArc = False
        Dim m_paric2 As System.Collections.IEnumerator = vstupni_path_pocet.ForwardIterator
        m_paric2.Reset()
        Do While m_paric2.MoveNext
            If TypeOf m_paric2.Current Is Autodesk.Revit.DB.Arc Then
                ContainsArc = True
                Exit Do
            End If
        Loop


    End Function
End Module
End Namespace
