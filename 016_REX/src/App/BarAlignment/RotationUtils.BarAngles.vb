Option Compare Text

Imports Autodesk.Revit.DB

Namespace App.BarAlignment

    Partial Module RotationUtils

        ''' <summary>
        ''' The rotation (degrees) that the bar's section brings: the angle of an inverted concrete
        ''' section (about 180), else 0.
        ''' </summary>
        Public Function GetBarGamma(ByVal loBar As RobotOM.RobotBar) As Double
            If loBar Is Nothing Then Return 0
            If Not loBar.HasLabel(RobotOM.IRobotLabelType.I_LT_BAR_SECTION) Then Return 0
            Dim loLabel As RobotOM.RobotLabel = loBar.GetLabel(RobotOM.IRobotLabelType.I_LT_BAR_SECTION)
            If loLabel Is Nothing Then Return 0
            Dim loData As RobotOM.RobotBarSectionData = loLabel.Data
            If loData Is Nothing OrElse Not RobotSectionMapping.SectionMapper.IsTaperedConcrete(loData) Then Return 0
            Return loData.GetValue(24)
        End Function

        Public Function GetBarAngleOffset(ByVal loBar As RobotOM.RobotBar) As Double
            Return GetBarGamma(loBar)
        End Function

        ''' <summary>
        ''' The gamma angle (degrees) of the bar sent for the instance: the inverse of
        ''' AlignBarRotation. From the cross-section rotation parameter when there is one (mirrored
        ''' instances a half turn more), else from the rotation of a point-placed instance with the
        ''' quarter turns of vertical and concrete members taken back. Mullions without a parameter
        ''' keep 0.
        ''' </summary>
        Public Function ComputeBarAngle(ByVal loElement As FamilyInstance, ByVal lbVertical As Boolean, ByVal liMaterialType As Integer, _
                                        Optional ByVal loMullion As Object = Nothing) As Double
            Dim lrGammaRad As Double = 0
            Dim loParameter As Parameter = RevitRobotExchange.ExchangeBridge.RevitParameters.GetParameterByEnum(loElement, BuiltInParameter.STRUCTURAL_BEND_DIR_ANGLE, "Cross-Section Rotation")
            If loParameter Is Nothing Then
                loParameter = RevitRobotExchange.ExchangeBridge.RevitParameters.GetParameterByDefinitionName(loElement, "Angle")
            End If
            If loParameter IsNot Nothing AndAlso loParameter.StorageType = StorageType.Double Then
                lrGammaRad = -loParameter.AsDouble
                If loElement.Mirrored Then lrGammaRad = lrGammaRad + Math.PI
            ElseIf loMullion Is Nothing AndAlso TypeOf loElement.Location Is LocationPoint Then
                lrGammaRad = CType(loElement.Location, LocationPoint).Rotation
                If lbVertical Then
                    lrGammaRad = lrGammaRad + 3 * Math.PI / 2
                ElseIf liMaterialType = 2 Or liMaterialType = 5 Then
                    lrGammaRad = lrGammaRad - Math.PI / 2
                End If
                If loElement.Mirrored Then lrGammaRad = lrGammaRad + Math.PI
            End If
            Dim lrGamma As Double = RadiansToDegrees(lrGammaRad)
            ' Kept within one turn, as the analysis program shows it.
            While lrGamma > 180.0
                lrGamma -= 360.0
            End While
            While lrGamma <= -180.0
                lrGamma += 360.0
            End While
            RoundToThousandth(lrGamma)
            Return lrGamma
        End Function

    End Module
End Namespace
