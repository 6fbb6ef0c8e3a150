' Aligns a Revit family instance's cross-section rotation with the gamma angle of its matching
' Robot bar, and supplies the angle helpers it uses. AlignBarRotation converts the bar's gamma to
' radians through DegreesToRadians. It then writes that angle into a rotation parameter or, when
' no parameter is found, rotates the instance's point location about the bar's axis. Both paths
' compare angles with AnglesEqual, so only real changes are written and the element is added to
' the selection. IsVerticalBar adds a correction on the second path by reading both end nodes and
' testing them with IsAlignedInPlan.
Option Compare Text

Imports Autodesk.Revit.DB
Imports REX.DRevit2Robot

Namespace App.BarAlignment

    Module RotationUtils

        ''' <summary>
        ''' Angle tolerance used by AnglesEqual; the angles compared in this module are radians, so
        ''' 0.01 is a little over half a degree.
        ''' </summary>
        Public Const Tolerance As Double = 0.01

        ''' <summary>
        ''' The target angle is the bar's gamma plus the offset from GetBarAngleOffset plus
        ''' lrOffset, all in degrees. With lbCheckMirror False, a mirrored instance loses a half
        ''' turn; with True that step is skipped, and the location rotation runs only when the
        ''' adjusted angle exceeds 0.1 rad.
        ''' </summary>
        Public Sub AlignBarRotation(ByVal loBar As RobotOM.RobotBar, _
                             ByVal loElement As Autodesk.Revit.DB.FamilyInstance, _
                             Optional ByVal lrOffset As Double = 0, _
                             Optional ByVal lbCheckMirror As Boolean = False)

            Dim lrGammaRad As Double
            Dim loAngleOffset As Object = GetBarAngleOffset(loBar)
            ' Example: gamma 30 with both offsets 0 gives DegreesToRadians(30) ≈ 0.5236; on a
            ' mirrored instance with lbCheckMirror False this becomes ≈ -2.618, and the parameter
            ' path later writes ≈ 2.618.
            lrGammaRad = DegreesToRadians(CDbl(loBar.Gamma + loAngleOffset + lrOffset))

            If lbCheckMirror = False Then
                If loElement.Mirrored = True Then
                    lrGammaRad = lrGammaRad - Math.PI
                End If
            End If

            Dim lbSingleParameter As Boolean

            Dim loParameter As Parameter
            Dim lrValue As Double
            ' The lookup falls back in three steps: the built-in bend-direction angle, then a
            ' parameter named Angle, then a type angle parameter; lbSingleParameter is True only
            ' when the first step succeeded.
            loParameter = RevitRobotExchange.ExchangeBridge.RevitParameters.GetParameterByEnum(loElement, BuiltInParameter.STRUCTURAL_BEND_DIR_ANGLE, "Cross-Section Rotation")
            lbSingleParameter = False
            If loParameter Is Nothing Then
                loParameter = RevitRobotExchange.ExchangeBridge.RevitParameters.GetParameterByDefinitionName(loElement, "Angle")
            Else
                lbSingleParameter = True
            End If

            If loParameter Is Nothing Then
                loParameter = RevitRobotExchange.ExchangeBridge.RevitParameters.GetParameterByTypeAngle(loElement, "Cross-Section Rotation")
            End If

            ' Any exception inside the block is caught and discarded, so changes made before it
            ' remain and the caller receives no error.
            Try
                If loParameter IsNot Nothing Then
                    lrValue = loParameter.AsDouble
                    ' The parameter stores the negated gamma, so equality is tested against
                    ' -lrGammaRad; a read-only parameter that differs is left as it is and the
                    ' element is not selected.
                    If AnglesEqual(lrValue, -lrGammaRad) = False Then
                        If Not (loParameter.IsReadOnly) Then
                            loParameter.Set(-lrGammaRad)
                            RevitFamilyTools.RevitFamilyUtils.AddToSelection(loElement)
                        End If
                    End If

                    ' When the match came from the Angle or type-angle lookup, that parameter
                    ' alone carries the rotation and the method ends here.
                    If lbSingleParameter = False Then
                        Exit Sub
                    End If

                    ' With the built-in parameter holding the rotation, a separate Angle parameter
                    ' is reset to 0 so only the built-in one carries it.
                    loParameter = RevitRobotExchange.ExchangeBridge.RevitParameters.GetParameterByDefinitionName(loElement, "Angle")
                    If Not (loParameter Is Nothing) Then
                        lrValue = loParameter.AsDouble
                        If AnglesEqual(lrValue, 0) = False Then
                            loParameter.Set(0)
                            RevitFamilyTools.RevitFamilyUtils.AddToSelection(loElement)
                        End If
                    End If

                    Exit Sub
                End If

                ' Reached only when no parameter was found: vertical bars shift by -3×PiValue/2,
                ' elements whose structural type code is 2 or 5 shift by +PiValue/2, and all
                ' others keep the computed angle.
                If IsVerticalBar(loBar) = True Then
                    lrGammaRad = lrGammaRad - 3 * RevitRobotExchange.ExchangeBridge.PiValue / 2
                ElseIf RevitRobotMaterials.MaterialLibrary.GetStructuralTypeCode(loElement) = 2 Or RevitRobotMaterials.MaterialLibrary.GetStructuralTypeCode(loElement) = 5 Then
                    lrGammaRad = lrGammaRad + RevitRobotExchange.ExchangeBridge.PiValue / 2
                End If

                ' With lbCheckMirror True, angles of 0.1 rad or less are left alone; only
                ' instances placed by a point location are rotated.
                If lbCheckMirror = False Or Math.Abs(lrGammaRad) > 0.1 Then
                    Dim illLocationPoint As LocationPoint
                    Dim illLocation As Location
                    illLocation = loElement.Location

                    If Not (illLocation Is Nothing) Then

                        illLocationPoint = Nothing

                        If TypeOf illLocation Is LocationPoint Then
                            illLocationPoint = illLocation

                            Dim liPoint1 As Integer
                            Dim liPoint2 As Integer

                            Dim lbCurveFlag As Boolean
                            Dim lrPX As Double
                            Dim lrPY As Double
                            Dim lrPZ As Double
                            Dim lrQX As Double
                            Dim lrQY As Double
                            Dim lrQZ As Double
                            Dim lrRX As Double
                            Dim lrRY As Double
                            Dim lrRZ As Double
                            Dim lrSX As Double
                            Dim lrSY As Double
                            Dim lrSZ As Double

                            Dim loRobotNode1 As RobotOM.RobotNode
                            Dim loRobotNode2 As RobotOM.RobotNode

                            Dim loPointEnd As New Autodesk.Revit.DB.XYZ(0, 0, 0)
                            Dim loPointStart As New Autodesk.Revit.DB.XYZ(0, 0, 0)
                            Dim loPointQ As Object

                            liPoint1 = loBar.Start.Node
                            liPoint2 = loBar.End.Node

                            Dim lrT1(3) As Double
                            Dim lrT2(3) As Double

                            ' The default axis runs from the bar's start node toward its end node,
                            ' both converted by PointRSA2RST; if either node is missing from
                            ' NodeServer, nothing is rotated.
                            If RevitRobotExchange.ExchangeBridge.NodeServer.Exist(liPoint1) And RevitRobotExchange.ExchangeBridge.NodeServer.Exist(liPoint2) Then

                                loRobotNode1 = RevitRobotExchange.ExchangeBridge.NodeServer.Get(liPoint1)
                                clTransform.Instance.PointRSA2RST(loRobotNode1.X, loRobotNode1.Y, loRobotNode1.Z, lrT1(0), lrT1(1), lrT1(2))

                                loRobotNode2 = RevitRobotExchange.ExchangeBridge.NodeServer.Get(liPoint2)
                                clTransform.Instance.PointRSA2RST(loRobotNode2.X, loRobotNode2.Y, loRobotNode2.Z, lrT2(0), lrT2(1), lrT2(2))

                                loPointStart = New Autodesk.Revit.DB.XYZ(lrT1(0), lrT1(1), lrT1(2))
                                ' loPointEnd holds a direction (end minus start), not a point,
                                ' because NewLineUnbound takes an origin and a direction.
                                loPointEnd = New Autodesk.Revit.DB.XYZ(lrT2(0) - lrT1(0), lrT2(1) - lrT1(1), lrT2(2) - lrT1(2))

                                Dim loAnalitic As Autodesk.Revit.DB.Structure.AnalyticalModel

                                loAnalitic = loElement.GetAnalyticalModel

                                ' A single straight analytical curve overrides the node-based
                                ' axis: its P and Q points from TransformCurve become the origin
                                ' and, after subtraction, the direction. Curves of any other type
                                ' leave the node axis in place.
                                If Not (loAnalitic Is Nothing) Then
                                    If loAnalitic.IsSingleCurve Then
                                        Dim llcurve As Autodesk.Revit.DB.Curve

                                        llcurve = loAnalitic.GetCurve
                                        If Not (llcurve Is Nothing) Then
                                            If TypeOf llcurve Is Autodesk.Revit.DB.Line Then
                                            Else
                                                llcurve = Nothing
                                            End If
                                        End If

                                        If Not (llcurve Is Nothing) Then

                                            RevitRobotExchange.ExchangeBridge.TransformCurve(llcurve, lbCurveFlag, lrPX, lrPY, lrPZ, lrQX, lrQY, lrQZ, lrRX, lrRY, lrRZ, lrSX, lrSY, lrSZ)

                                            loPointStart = clTransform.Instance.PointRSA2RST(lrPX, lrPY, lrPZ)
                                            loPointQ = clTransform.Instance.PointRSA2RST(lrQX, lrQY, lrQZ)

                                            loPointEnd = CType(loPointQ, Autodesk.Revit.DB.XYZ) - loPointStart
                                        End If
                                    End If
                                End If

                                Dim loLine As Autodesk.Revit.DB.Line
                                loLine = RevitSections.SectionLoader.RevitApplication.Create.NewLineUnbound(loPointStart, loPointEnd)

                                If Not (AnglesEqual(lrGammaRad, illLocationPoint.Rotation)) Then
                                    'Поворот вокруг оси на угол, если есть разница в двух углах
                                    loElement.Location.Rotate(loLine, lrGammaRad - illLocationPoint.Rotation)
                                    RevitFamilyTools.RevitFamilyUtils.AddToSelection(loElement)
                                End If

                            End If
                        End If
                    End If

                End If
            Catch ex As Exception
            End Try
        End Sub

        ''' <summary>
        ''' Two points count as vertically aligned when their horizontal Manhattan distance is below
        ''' 0.001 times their 3D distance. Example: (0,0,0) and (0.001,0,3) give 0.001 &lt; ≈0.003,
        ''' so True; coincident points give 0 &lt; 0, so False.
        ''' </summary>
        Public Function IsAlignedInPlan(ByVal lrX1 As Double, _
                           ByVal lrX2 As Double, _
                           ByVal lrY1 As Double, _
                           ByVal lrY2 As Double, _
                           ByVal lrZ1 As Double, _
                           ByVal lrZ2 As Double) As Boolean

            Dim lbVertical As Boolean
            lbVertical = False

            If Math.Abs(lrX1 - lrX2) + Math.Abs(lrY1 - lrY2) < 0.001 _
            * _
            Math.Sqrt((lrX1 - lrX2) * (lrX1 - lrX2) + (lrY1 - lrY2) * (lrY1 - lrY2) + (lrZ1 - lrZ2) * (lrZ1 - lrZ2)) Then

                lbVertical = True

            End If

            Return lbVertical
        End Function

        ''' <summary>
        ''' Reads the bar's end nodes, converts them with PointRSA2RST and tests them with
        ''' IsAlignedInPlan; returns False when either node is absent from NodeServer.
        ''' </summary>
        Public Function IsVerticalBar(ByVal loBar As RobotOM.RobotBar) As Boolean

            Dim lbVertical As Boolean
            lbVertical = False

            Dim liPoint1 As Integer
            Dim liPoint2 As Integer

            Dim loRobotNode1 As RobotOM.RobotNode
            Dim loRobotNode2 As RobotOM.RobotNode

            'По краям бара
            liPoint1 = loBar.Start.Node
            liPoint2 = loBar.End.Node

            Dim lrT11(3) As Double
            Dim lrT22(3) As Double

            If RevitRobotExchange.ExchangeBridge.NodeServer.Exist(liPoint1) And RevitRobotExchange.ExchangeBridge.NodeServer.Exist(liPoint2) Then

                loRobotNode1 = RevitRobotExchange.ExchangeBridge.NodeServer.Get(liPoint1)
                clTransform.Instance.PointRSA2RST(loRobotNode1.X, loRobotNode1.Y, loRobotNode1.Z, lrT11(0), lrT11(1), lrT11(2))
                loRobotNode2 = RevitRobotExchange.ExchangeBridge.NodeServer.Get(liPoint2)
                clTransform.Instance.PointRSA2RST(loRobotNode2.X, loRobotNode2.Y, loRobotNode2.Z, lrT22(0), lrT22(1), lrT22(2))

                lbVertical = IsAlignedInPlan(lrT11(0), lrT22(0), lrT11(1), lrT22(1), lrT11(2), lrT22(2))

            End If

            Return lbVertical
        End Function

        ''' <summary>
        ''' Example: 12.3456 becomes 12345.6, which CInt rounds to 12346, and then 12.346. CInt throws
        ''' OverflowException once the thousandths leave the Integer range.
        ''' </summary>
        Public Sub RoundToThousandth(ByRef lrValue As Double)
            Dim liValue As Integer

            ' CInt rounds ties to the even integer, so an exact half thousandth can round down.
            liValue = CInt(lrValue * 1000)
            lrValue = liValue
            lrValue = lrValue / 1000
        End Sub

        ''' <summary>
        ''' Degrees are rounded to the thousandth before conversion; ByVal keeps the caller's value
        ''' untouched.
        ''' </summary>
        Public Function DegreesToRadians(ByVal lrAngle As Double) As Double
            RoundToThousandth(lrAngle)

            DegreesToRadians = lrAngle * Math.PI / 180
        End Function

        Public Function RadiansToDegrees(ByVal lrAngle As Double) As Double
            RadiansToDegrees = lrAngle * 180 / Math.PI

            ' Rounds the degree result in place through the ByRef parameter; example: Math.PI / 2
            ' gives 90.
            RoundToThousandth(RadiansToDegrees)
        End Function

        Public Function AnglesEqual(ByVal lrAngle1 As Double,
                                  ByVal lrAngle2 As Double) As Boolean
            Dim lrDif As Double
            lrDif = Math.Abs(lrAngle1 - lrAngle2)

            ' Full turns of 2×PiValue are removed until the difference is at most Tolerance, which
            ' leaves it above Tolerance minus 2×PiValue. The angles match only when that remainder
            ' lies within ±Tolerance, so angles a whole number of turns apart count as equal.
            While (lrDif > Tolerance)
                lrDif = lrDif - 2 * RevitRobotExchange.ExchangeBridge.PiValue
            End While

            AnglesEqual = False

            If Math.Abs(lrDif) <= Tolerance Then
                AnglesEqual = True
            End If
        End Function

        ''' <summary>
        ''' Takes an angle in degrees and checks it against 180 after both pass through the same
        ''' rounding and conversion, so angles a whole number of turns away from 180 also match.
        ''' </summary>
        Public Function IsHalfTurn(ByVal lrAngle As Double) As Boolean
            IsHalfTurn = AnglesEqual(DegreesToRadians(lrAngle), DegreesToRadians(180))

        End Function

    End Module
End Namespace
