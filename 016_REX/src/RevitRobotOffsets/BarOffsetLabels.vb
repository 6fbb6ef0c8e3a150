' Builds and assigns Robot bar offset labels from the offsets and justifications of Revit columns,
' beams and braces. ApplyOffsetLabel asks BuildOffsetLabel for a label name. BuildOffsetLabel
' branches on structural type, reads the Revit values in feet and builds the name with
' BuildColumnLabel, BuildFramingLabel or BuildBeamLabel. It creates and stores a new label only
' when the label server has no label of that name. The module-level offsetLabel and offsetData
' carry the created label from creation to the final Store. Values are converted to meters with
' FeetToMeters, and the numbers in a name match the values written to its data.
Option Compare Text

Imports RobotOM

Namespace RevitRobotOffsets
Module BarOffsetLabels
    '===============================================================
    '=====================  D2R_Label  ==================================
    '===============================================================

    Private Const LabelName As String = "RevitOffset"  'Label Name
    Private Const LocalSuffix As String = "Loc" 'General offset
    ''' <summary>
    ''' Marks names whose justification differs from z justification 1 with lateral justification 0.
    ''' </summary>
    Private Const RelativeSuffix As String = "Rel"


    ''' <summary>
    ''' Holds the label created in the current call until it is stored. It is set to Nothing when a
    ''' label with that name already exists, so nothing new is stored. It is not cleared at the
    ''' start of a call, but a call that yields an empty name never reaches Store.
    ''' </summary>
    Private offsetLabel As RobotOM.RobotLabel = Nothing

    ''' <summary>
    ''' Typed view of offsetLabel.Data; each branch fills it in before the label is stored.
    ''' </summary>
    Private offsetData As RobotOM.RobotBarOffsetData = Nothing

    Public Sub ApplyOffsetLabel(ByVal bar As RobotOM.RobotBar, ByVal instance As Autodesk.Revit.DB.FamilyInstance)

        ' A bar that already has an offset label keeps it. An unlabelled bar gets a label only
        ' when a non-empty name is built.
        If Not bar.HasLabel(CType(RobotOM.IRobotLabelType.I_LT_BAR_OFFSET, RobotOM.IRobotLabelType)) Then

            Dim labelText As String = BuildOffsetLabel(instance)
            If labelText <> "" Then
                bar.SetLabel(CType(RobotOM.IRobotLabelType.I_LT_BAR_OFFSET, RobotOM.IRobotLabelType), labelText)
            End If
        End If
    End Sub

    Public Function BuildOffsetLabel(ByVal instance As Autodesk.Revit.DB.FamilyInstance) As String

        Dim my_out_txt As String = ""

        ' 3.  Column
        If instance.StructuralType = Autodesk.Revit.[DB].Structure.StructuralType.Column Then
            ' Column offsets go along global Z. If FeetToMeters is 0.3048, offsets of 1 and 0 feet
            ' give the name "RevitOffset .3048/0", because Str drops the leading zero. The UZ
            ' values are then .3048 and 0.
            Dim XOffset As Double = 0.0
            Dim YOffset As Double = 0.0
            RevitSections.SectionLoader.GetColumnOffsets(instance, XOffset, YOffset)
            my_out_txt = BuildColumnLabel(XOffset, YOffset)
            If my_out_txt <> "" Then

                ' An existing label is reused by name only: offsetLabel becomes Nothing, its data
                ' is not rewritten, and the name is still returned for the bar. A failed Create
                ' clears the name so no label is assigned.
                If Not (RevitRobotExchange.ExchangeBridge.LabelServer.IsAvailable(DirectCast(RobotOM.IRobotLabelType.I_LT_BAR_OFFSET, RobotOM.IRobotLabelType), my_out_txt)) Then
                    offsetLabel = RevitRobotExchange.ExchangeBridge.LabelServer.Create(DirectCast(RobotOM.IRobotLabelType.I_LT_BAR_OFFSET, RobotOM.IRobotLabelType), my_out_txt)
                    If offsetLabel Is Nothing Then
                        my_out_txt = ""
                    End If
                Else
                    offsetLabel = Nothing
                End If


                If Not offsetLabel Is Nothing Then
                    ' If the offset data is missing, the name is also cleared, so a bar never gets
                    ' a label whose values were not set.
                    offsetData = DirectCast(offsetLabel.Data, RobotOM.RobotBarOffsetData)

                    If Not offsetData Is Nothing Then
                        offsetData.CoordinateSystem = RobotOM.IRobotGeoCoordinateSystem.I_GCS_GLOBAL
                        offsetData.Start.UZ = XOffset * RevitRobotExchange.ExchangeBridge.FeetToMeters
                        offsetData.[End].UZ = YOffset * RevitRobotExchange.ExchangeBridge.FeetToMeters
                    Else
                        my_out_txt = ""
                    End If
                End If
            End If

            ' end 3.
            '=======================================
        ElseIf instance.StructuralType = Autodesk.Revit.[DB].Structure.StructuralType.Beam Then

            Dim param As Autodesk.Revit.[DB].Parameter

            Dim XOffset As Double = 0.0
            Dim YOffset As Double = 0.0

            ' These defaults apply when a parameter is absent or has an unexpected storage type.
            Dim ZJustification As Integer = 1  'Start
            Dim ZOffset As Double = 0.0
            Dim LatJustification As Integer = 0 'Center (Left to Right). Without subclause
            Dim verticalProjection As Integer = -1

            Dim analyticalCurve As Autodesk.Revit.[DB].Curve = Nothing 'Auxiliary curve (beam or wall)
            Dim hostCurve As Autodesk.Revit.[DB].Curve = Nothing 'hosted element curve

            'z-Direction Justification
            param = RevitRobotExchange.ExchangeBridge.RevitParameters.GetParameterByEnum(instance, CType(-1013413, Autodesk.Revit.[DB].BuiltInParameter), "z-Direction Justification")
            ' Each parameter is fetched by built-in id together with its display name. It is used
            ' only when its storage type matches.
            If Not param Is Nothing Then
                If param.StorageType = Autodesk.Revit.[DB].StorageType.Integer Then
                    ZJustification = param.AsInteger
                End If
            End If
            'z-Direction Offset Value:
            param = RevitRobotExchange.ExchangeBridge.RevitParameters.GetParameterByEnum(instance, CType(-1001574, Autodesk.Revit.[DB].BuiltInParameter), "z-Direction Offset Value")

            If Not param Is Nothing Then
                If param.StorageType = Autodesk.Revit.[DB].StorageType.[Double] Then
                    ZOffset = param.AsDouble

                End If
            End If
            'Lateral Justification:
            param = RevitRobotExchange.ExchangeBridge.RevitParameters.GetParameterByEnum(instance, CType(-1013414, Autodesk.Revit.[DB].BuiltInParameter), "Lateral Justification")
            If Not param Is Nothing Then
                If param.StorageType = Autodesk.Revit.[DB].StorageType.Integer Then
                    LatJustification = param.AsInteger

                End If
            End If

            'Vertical Projection 1
            param = RevitRobotExchange.ExchangeBridge.RevitParameters.GetParameterByEnum(instance, CType(-1001508, Autodesk.Revit.[DB].BuiltInParameter), "Vertical Projection 1")
            If Not param Is Nothing Then
                If param.StorageType = Autodesk.Revit.[DB].StorageType.ElementId Then
                    verticalProjection = param.AsElementId.IntegerValue
                    ' A projection element id of -3 resets justification to 1 with no z offset.
                    If verticalProjection = -3 Then '<Structural Framing Top/Bottom>
                        ZJustification = 1
                        ZOffset = 0.0

                    Else
                        verticalProjection = -2 '<Structural Framing Centerline>
                        If verticalProjection = -2 Then
                            ZJustification = 0
                            ZOffset = 0.0
                        End If
                    End If

                End If
            End If

            hostCurve = Nothing
            analyticalCurve = Nothing
            ' Curves are fetched only for these two projection values. The analytical curve is
            ' used only when the analytical model is a single curve.
            If verticalProjection = -2 Or verticalProjection = -3 Then
                hostCurve = RevitFamilyTools.RevitFamilyUtils.GetHostCurve(instance)
                Dim analyticalModel As Autodesk.Revit.[DB].Structure.AnalyticalModel = RevitFamilyTools.RevitFamilyUtils.GetAnalyticalModel(instance)
                If Not analyticalModel Is Nothing Then
                    If analyticalModel.IsSingleCurve Then
                        analyticalCurve = analyticalModel.GetCurve()
                    End If
                End If
            End If

            ' XOffset and YOffset are not read from the beam and stay 0.0. The name therefore
            ' comes only from the justification and the z offset.
            my_out_txt = BuildFramingLabel(XOffset, YOffset, analyticalCurve, hostCurve, ZJustification, ZOffset, LatJustification)
            If my_out_txt <> "" Then

                If Not (RevitRobotExchange.ExchangeBridge.LabelServer.IsAvailable(DirectCast(RobotOM.IRobotLabelType.I_LT_BAR_OFFSET, RobotOM.IRobotLabelType), my_out_txt)) Then
                    offsetLabel = RevitRobotExchange.ExchangeBridge.LabelServer.Create(DirectCast(RobotOM.IRobotLabelType.I_LT_BAR_OFFSET, RobotOM.IRobotLabelType), my_out_txt)
                    If offsetLabel Is Nothing Then
                        my_out_txt = ""
                    End If
                Else
                    offsetLabel = Nothing

                End If


                If Not offsetLabel Is Nothing Then
                    offsetData = DirectCast(offsetLabel.Data, RobotOM.RobotBarOffsetData)


                    If Not offsetData Is Nothing Then
                        ' Beam offsets use the bar's local system, with X along the bar and the
                        ' end value negated as in the name. SetAutoPosition then sets the position
                        ' and the Z values.
                        offsetData.CoordinateSystem = RobotOM.IRobotGeoCoordinateSystem.I_GCS_LOCAL
                        offsetData.Start.UX = XOffset * RevitRobotExchange.ExchangeBridge.FeetToMeters
                        offsetData.[End].UX = -YOffset * RevitRobotExchange.ExchangeBridge.FeetToMeters

                        SetAutoPosition(offsetData, analyticalCurve, hostCurve, ZJustification, ZOffset, LatJustification)
                    Else
                        my_out_txt = ""
                    End If
                End If
            End If

            ' end 3.
            '=======================================
        ElseIf instance.StructuralType = Autodesk.Revit.[DB].Structure.StructuralType.Brace Then
            Dim param As Autodesk.Revit.[DB].Parameter

            Dim XOffset As Double = 0.0 'Start.Ux
            Dim YOffset As Double = 0.0 'End.Ux

            Dim ZJustification As Integer = 1  'Start
            Dim ZOffset As Double = 0.0
            Dim LatJustification As Integer = 0 'Center (Left to Right). Without subclause
            'Start Extension
            param = RevitRobotExchange.ExchangeBridge.RevitParameters.GetParameterByDefinitionName(instance, "Start Extension")
            ' Start and End Extension are read by parameter name. A missing or non-Double
            ' parameter leaves the extension at 0.
            If Not param Is Nothing Then
                If param.StorageType = Autodesk.Revit.[DB].StorageType.[Double] Then
                    XOffset = param.AsDouble
                End If
            End If
            'End Extension
            param = RevitRobotExchange.ExchangeBridge.RevitParameters.GetParameterByDefinitionName(instance, "End Extension")
            If Not param Is Nothing Then
                If param.StorageType = Autodesk.Revit.[DB].StorageType.[Double] Then
                    YOffset = param.AsDouble
                End If
            End If

            ' BuildBeamLabel names only the X extensions, so a brace with no extensions gets no
            ' label.
            my_out_txt = BuildBeamLabel(XOffset, YOffset)
            If my_out_txt <> "" Then

                If Not (RevitRobotExchange.ExchangeBridge.LabelServer.IsAvailable(DirectCast(RobotOM.IRobotLabelType.I_LT_BAR_OFFSET, RobotOM.IRobotLabelType), my_out_txt)) Then
                    offsetLabel = RevitRobotExchange.ExchangeBridge.LabelServer.Create(DirectCast(RobotOM.IRobotLabelType.I_LT_BAR_OFFSET, RobotOM.IRobotLabelType), my_out_txt)
                    If offsetLabel Is Nothing Then
                        my_out_txt = ""
                    End If
                Else
                    offsetLabel = Nothing

                End If


                If Not offsetLabel Is Nothing Then
                    offsetData = DirectCast(offsetLabel.Data, RobotOM.RobotBarOffsetData)


                    If Not offsetData Is Nothing Then
                        ' Local X is set at both ends, with the end extension negated to match the
                        ' "/-end" in the name.
                        offsetData.CoordinateSystem = RobotOM.IRobotGeoCoordinateSystem.I_GCS_LOCAL
                        offsetData.Start.UX = XOffset * RevitRobotExchange.ExchangeBridge.FeetToMeters
                        offsetData.[End].UX = -YOffset * RevitRobotExchange.ExchangeBridge.FeetToMeters
                    Else
                        my_out_txt = ""
                    End If
                End If
            End If



        End If

        ' Only a label created in this call is stored. Reused names and cleared names skip Store.
        If my_out_txt <> "" Then
            If Not offsetLabel Is Nothing Then
                RevitRobotExchange.ExchangeBridge.LabelServer.[Store](offsetLabel)

            End If
        End If

        Return my_out_txt
    End Function

    Private Sub SetAutoPosition(ByVal data As RobotOM.RobotBarOffsetData, ByVal analyticalCurve As Autodesk.Revit.[DB].Curve, ByVal hostCurve As Autodesk.Revit.[DB].Curve, ByVal zJustification As Integer, ByVal zOffset As Double, ByVal lateralJustification As Integer)

        ' Maps lateral justification (1, 2 or other) crossed with z justification (2, 1 or other)
        ' to one of nine auto positions, 0 to 8. For example, lateral 0 with z 1 gives position 0.
        ' Values above 2 fall to the centerline cases, matching how BuildFramingLabel treats them
        ' as 0.
        Select Case lateralJustification
            Case 1
                Select Case zJustification
                    Case 2 'Bottom
                        data.Position = CType(1, RobotOM.IRobotBarOffsetAutoPosition)
                    Case 1 '<Top>
                        data.Position = CType(4, RobotOM.IRobotBarOffsetAutoPosition)
                    Case Else   '(0) Centerline
                        data.Position = CType(6, RobotOM.IRobotBarOffsetAutoPosition)
                End Select
            Case 2
                Select Case zJustification
                    Case 2 'Bottom
                        data.Position = CType(3, RobotOM.IRobotBarOffsetAutoPosition)
                    Case 1 '<Top>
                        data.Position = CType(5, RobotOM.IRobotBarOffsetAutoPosition)
                    Case Else   '(0) Centerline
                        data.Position = CType(8, RobotOM.IRobotBarOffsetAutoPosition)
                End Select
            Case Else
                Select Case zJustification
                    Case 2 'Bottom
                        data.Position = CType(2, RobotOM.IRobotBarOffsetAutoPosition)
                    Case 1 '<Top>
                        data.Position = CType(0, RobotOM.IRobotBarOffsetAutoPosition)
                    Case Else   '(0) Centerline
                        data.Position = CType(7, RobotOM.IRobotBarOffsetAutoPosition)
                End Select
        End Select



        ' Both ends get the same negated z offset in meters, the value the name shows as Z=.
        data.Start.UZ = -zOffset * RevitRobotExchange.ExchangeBridge.FeetToMeters
        data.[End].UZ = -zOffset * RevitRobotExchange.ExchangeBridge.FeetToMeters
    End Sub

    Private Function BuildColumnLabel(ByVal startOffset As Double, ByVal endOffset As Double) As String

        Dim my_out_text As String = ""

        ' When both offsets are zero the name is empty, so the caller creates no label.
        If startOffset <> 0.0 Or endOffset <> 0.0 Then

            my_out_text = "RevitOffset " + Trim(Str(startOffset * RevitRobotExchange.ExchangeBridge.FeetToMeters)) + "/" + Trim(Str(endOffset * RevitRobotExchange.ExchangeBridge.FeetToMeters))

        End If

        Return my_out_text
    End Function

    Private Function BuildFramingLabel(ByVal startOffset As Double, ByVal endOffset As Double, ByVal analyticalCurve As Autodesk.Revit.[DB].Curve, _
                        ByVal hostCurve As Autodesk.Revit.[DB].Curve, ByVal zJustification As Integer, ByVal zOffset As Double, _
                        ByVal lateralJustification As Integer) As String

        Dim myLabelName As String = ""

        ' Because the parameter is ByVal, this clamp affects only the name and not the caller's
        ' value.
        If zJustification > 2 Then
            zJustification = 0
        End If
        Dim hasLocal As Boolean
        If Not hostCurve Is Nothing And Not analyticalCurve Is Nothing Then
            Dim geom As New REX.DRevit2Robot.clRBCT_Geom
        End If

        ' The relative part is added unless justification is z 1 with lateral 0. For example,
        ' lateral 1 with z 2 gives "RevitOffset Rel 1_2".
        If zJustification <> 1 Or lateralJustification <> 0 Then
            myLabelName = "RevitOffset " & RelativeSuffix & " "
            myLabelName = myLabelName + Trim(Str(lateralJustification)) + "_" + Trim(Str(zJustification))
        End If

        ' hasLocal puts " Loc" once before the first local value and a comma before any later one.
        ' X and Z parts together read "RevitOffset Loc X=a/b, Z=c".
        hasLocal = False
        If startOffset <> 0.0 Or endOffset <> 0.0 Then
            ' When there is no relative part, the name starts with LabelName.
            If myLabelName = "" Then
                myLabelName = LabelName
            End If

            If Not hasLocal Then
                hasLocal = True
                myLabelName = myLabelName + " Loc"
            Else
                myLabelName = myLabelName + ","
            End If

            myLabelName = myLabelName + " X=" + Trim(Str(startOffset * RevitRobotExchange.ExchangeBridge.FeetToMeters)) + "/" _
                        + Trim(Str(-endOffset * RevitRobotExchange.ExchangeBridge.FeetToMeters))
        End If

        ' If FeetToMeters is 0.3048 and only a 0.5 ft z offset is present, the name is
        ' "RevitOffset Loc Z=-.1524".
        If zOffset <> 0.0 Then
            If myLabelName = "" Then
                myLabelName = LabelName
            End If

            If Not hasLocal Then
                hasLocal = True
                myLabelName = myLabelName + " Loc"
            Else
                myLabelName += ","
            End If

            myLabelName += " Z=" + Trim(Str(-zOffset * RevitRobotExchange.ExchangeBridge.FeetToMeters))
        End If


        Return myLabelName
    End Function


    Private Function BuildBeamLabel(ByVal startOffset As Double, ByVal endOffset As Double) As String
        Dim myLabelName As String = ""
        Dim hasLocal As Boolean
        hasLocal = False

        ' Any non-empty name here has the form "RevitOffset Loc X=start/-end". For example,
        ' extensions of 1 and 2 ft give "RevitOffset Loc X=.3048/-.6096" when FeetToMeters is
        ' 0.3048.
        If startOffset <> 0.0 Or endOffset <> 0.0 Then
            If myLabelName = "" Then
                myLabelName = LabelName
            End If

            If Not hasLocal Then
                hasLocal = True
                myLabelName = myLabelName + " Loc"
            Else
                myLabelName += ","

            End If

            myLabelName += " X=" + Trim(Str(startOffset * RevitRobotExchange.ExchangeBridge.FeetToMeters)) + "/" + Trim(Str(-endOffset * RevitRobotExchange.ExchangeBridge.FeetToMeters))


        End If


        Return myLabelName

    End Function

End Module
End Namespace
