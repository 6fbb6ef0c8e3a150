' Moves a structural family instance onto a given analytical segment and rewrites its
' level-related parameters so that Revit places it there. Both endpoints arrive as indexable
' Objects read as X, Y, Z, and each end is matched to its nearest level from LevelSync.LevelTable,
' so heights become offsets above those levels. The instance's StructuralType picks the treatment.
' Point-based columns are moved and get base and top levels plus offsets; beams get a horizontal
' line at one level, with both end heights stored as offsets; braces get the plain start-to-end
' line. Nothing in the element changes unless a level is found for the start point.
Imports REX.DRevit2Robot
Namespace RevitFamilyTools
Partial Module RevitFamilyUtils

    ''' <summary>
    ''' The endpoint arguments are read late-bound at indexes 0 to 2, so each must hold at least
    ''' three numeric items. They are declared ByRef but are never reassigned here. The returned
    ''' flag starts False and no statement in this method sets it.
    ''' </summary>
    Public Function ApplyInstanceGeometry(ByVal revFamInstance As Autodesk.Revit.DB.FamilyInstance, ByRef revStartVal As Object, ByRef revStartOrientation As Object) As Boolean
        'revStartVal - start point of the analytical line
        'revStartOrientation - end point of the analytical line
        Dim ptStartOrientation As Autodesk.Revit.DB.XYZ
        Dim ptEndOrientation As Autodesk.Revit.DB.XYZ

        Dim revStartLevel As Autodesk.Revit.DB.Level
        Dim revEndLevel As Autodesk.Revit.DB.Level
        Dim startLevelOffset As Double
        Dim endLevelOffset As Double
        '
        Dim FamilyCategoryId As Integer
        Dim strucType As Autodesk.Revit.DB.Structure.StructuralType = revFamInstance.StructuralType
        Dim bIsColumn As Boolean
        Dim bIsBeam As Boolean
        Dim bIsKnee As Boolean
        Dim avectUtils As REX.DRevit2Robot.clRBCT_Geom
        Dim vect() As Double
        Dim bIsVerticalOrientation As Boolean = False

        ' XYZ copies of both endpoints, used later for moving the instance and for building
        ' location lines.
        ptStartOrientation = New Autodesk.Revit.DB.XYZ(CType(revStartVal(0), Double), CType(revStartVal(1), Double), CType(revStartVal(2), Double))
        ptEndOrientation = New Autodesk.Revit.DB.XYZ(CType(revStartOrientation(0), Double), CType(revStartOrientation(1), Double), CType(revStartOrientation(2), Double))

        ' Each end is matched to its own nearest level. If no level is found, the raw Z stays as
        ' the offset (see the next two assignments).
        revStartLevel = LevelSync.LevelTable.FindNearestLevel(revStartVal)
        revEndLevel = LevelSync.LevelTable.FindNearestLevel(revStartOrientation)

        startLevelOffset = CType(revStartVal(2), Double)
        endLevelOffset = CType(revStartOrientation(2), Double)

        'remove level elevation
        If Not revStartLevel Is Nothing Then
            ' Worked example: a start Z of 13.0 near a level at elevation 10.0 gives a start
            ' offset of 3.0.
            startLevelOffset = revStartVal(2) - revStartLevel.Elevation
        End If
        If Not revEndLevel Is Nothing Then
            endLevelOffset = revStartOrientation(2) - revEndLevel.Elevation
        End If

        bIsColumn = False
        bIsBeam = False
        bIsKnee = False
        avectUtils = New REX.DRevit2Robot.clRBCT_Geom
        ReDim vect(3)
        avectUtils.InitVect(vect, revStartOrientation(0) - revStartVal(0), revStartOrientation(1) - revStartVal(1), revStartOrientation(2) - revStartVal(2))
        '
        FamilyCategoryId = revFamInstance.Category.Id.IntegerValue
        Select Case strucType
            Case Autodesk.Revit.DB.Structure.StructuralType.Column
                bIsColumn = True
            Case Autodesk.Revit.DB.Structure.StructuralType.Brace
                bIsKnee = True
            Case Autodesk.Revit.DB.Structure.StructuralType.Beam
                bIsBeam = True
                ' Beams measure both ends from the start level. For example, a start at 10.5 near
                ' level 10 and an end at 13.2 nearest level 13 gives an end offset of 3.2, not
                ' 0.2.
                If Not revStartLevel Is Nothing Then endLevelOffset = revStartOrientation(2) - revStartLevel.Elevation
        End Select
        '
        Dim bAlreadyHandledAsVertical As Boolean = False
        '
        'common manipulations
        Dim LevelParameterHost As Autodesk.Revit.DB.Parameter
        Dim LevelParameterRefId As Autodesk.Revit.DB.ElementId
        '
        'calculations for levels (elements bound to the level)
        If Not revStartLevel Is Nothing Then
            Dim connectorLine As Autodesk.Revit.DB.Line
            connectorLine = RevitSections.SectionLoader.RevitApplication.Create.NewLineBound(ptStartOrientation, ptEndOrientation)
            If bIsColumn = True Then
                ' Point-based column: Move shifts the element by the difference between the target
                ' and its current point. For example, a point at (0,0,0) and a start at (5,2,10)
                ' give a move of (5,2,10).
                If TypeOf revFamInstance.Location Is Autodesk.Revit.DB.LocationPoint Then
                    Dim revLocPoint As Autodesk.Revit.DB.LocationPoint = revFamInstance.Location
                    revFamInstance.Location.Move(ptStartOrientation.Subtract(revLocPoint.Point))
                    'base level
                    If Not revStartLevel Is Nothing Then
                        ' The level parameter is fetched by a numeric BuiltInParameter id and set
                        ' to the start point's level. If the instance lacks that parameter, this
                        ' step is silently skipped.
                        LevelParameterHost = revFamInstance.Parameter(CType(-1001350, Autodesk.Revit.DB.BuiltInParameter))
                        If Not LevelParameterHost Is Nothing Then
                            LevelParameterHost.Set(revStartLevel.Id)
                        End If
                        ' The projection parameter is changed only when the offset is larger than
                        ' the 1e-6 tolerance. It is first looked up by definition name and gets
                        ' ElementId(-1); if that lookup fails, GetParameterByEnum is used and the
                        ' value written is ElementId(-2).
                        If Math.Abs(startLevelOffset) > 0.000001 Then
                            ' The write is skipped when the parameter is read-only, so a locked
                            ' projection keeps its current value without an error.
                            LevelParameterHost = RevitRobotExchange.ExchangeBridge.RevitParameters.GetParameterByDefinitionName(revFamInstance, "Analytical Projection Plane Bottom")
                            If Not LevelParameterHost Is Nothing Then
                                LevelParameterRefId = LevelParameterHost.AsElementId
                                LevelParameterRefId = New Autodesk.Revit.DB.ElementId(-1)
                                If LevelParameterHost.IsReadOnly = False Then LevelParameterHost.Set(LevelParameterRefId)
                            Else
                                LevelParameterHost = RevitRobotExchange.ExchangeBridge.RevitParameters.GetParameterByEnum(revFamInstance, CType(-1001535, Autodesk.Revit.DB.BuiltInParameter), "Bottom Vertical Projection")
                                If Not LevelParameterHost Is Nothing Then
                                    LevelParameterRefId = LevelParameterHost.AsElementId
                                    LevelParameterRefId = New Autodesk.Revit.DB.ElementId(-2)
                                    If LevelParameterHost.IsReadOnly = False Then LevelParameterHost.Set(LevelParameterRefId)
                                End If
                            End If
                        End If
                    End If
                    'top level
                    If Not revEndLevel Is Nothing Then
                        ' The top is handled the same way, but uses the level and offset of the
                        ' end point.
                        LevelParameterHost = revFamInstance.Parameter(CType(-1001351, Autodesk.Revit.DB.BuiltInParameter))
                        If Not LevelParameterHost Is Nothing Then
                            LevelParameterHost.Set(revEndLevel.Id)
                        End If
                        If Math.Abs(endLevelOffset) > 0.000001 Then
                            LevelParameterHost = RevitRobotExchange.ExchangeBridge.RevitParameters.GetParameterByDefinitionName(revFamInstance, "Analytical Projection Plane Top")
                            If Not LevelParameterHost Is Nothing Then
                                LevelParameterRefId = LevelParameterHost.AsElementId
                                LevelParameterRefId = New Autodesk.Revit.DB.ElementId(-1)
                                If LevelParameterHost.IsReadOnly = False Then LevelParameterHost.Set(LevelParameterRefId)
                            Else
                                LevelParameterHost = RevitRobotExchange.ExchangeBridge.RevitParameters.GetParameterByEnum(revFamInstance, CType(-1001534, Autodesk.Revit.DB.BuiltInParameter), "Top Vertical Projection")
                                If Not LevelParameterHost Is Nothing Then
                                    LevelParameterRefId = LevelParameterHost.AsElementId
                                    LevelParameterRefId = New Autodesk.Revit.DB.ElementId(-2)
                                    If LevelParameterHost.IsReadOnly = False Then LevelParameterHost.Set(LevelParameterRefId)
                                End If
                            End If
                        End If
                    End If
                    ' Both offsets were computed against the same levels just assigned, so the
                    ' column's bottom and top Z come out equal to the input Z values.
                    LevelParameterHost = RevitRobotExchange.ExchangeBridge.RevitParameters.GetParameterByEnum(revFamInstance, CType(-1001357, Autodesk.Revit.DB.BuiltInParameter), "Base Offset")
                    If Not LevelParameterHost Is Nothing Then
                        If LevelParameterHost.IsReadOnly = False Then LevelParameterHost.Set(startLevelOffset)
                    End If
                    LevelParameterHost = RevitRobotExchange.ExchangeBridge.RevitParameters.GetParameterByEnum(revFamInstance, CType(-1001358, Autodesk.Revit.DB.BuiltInParameter), "Top Offset")
                    If Not LevelParameterHost Is Nothing Then
                        If LevelParameterHost.IsReadOnly = False Then LevelParameterHost.Set(endLevelOffset)
                    End If
                    'Column exactly vertical
                    LevelParameterHost = RevitRobotExchange.ExchangeBridge.RevitParameters.GetRMIsReversedParameterByGUID(revFamInstance)
                    If Not LevelParameterHost Is Nothing Then
                        Dim iisVert As Integer = 0
                        If bIsVerticalOrientation = True Then iisVert = 1
                        LevelParameterHost.Set(iisVert)
                    End If
                    '
                ElseIf TypeOf revFamInstance.Location Is Autodesk.Revit.DB.LocationCurve Then
                    Dim revLine As Autodesk.Revit.DB.Line
                    Dim revLocCurve As Autodesk.Revit.DB.LocationCurve
                    revLocCurve = revFamInstance.Location
                    If Not revLocCurve Is Nothing Then
                        revLine = RevitSections.SectionLoader.RevitApplication.Create.NewLineBound(ptStartOrientation, ptEndOrientation)
                        revLocCurve.Curve = revLine
                    End If
                End If
            End If
            ' The beam's reference level is chosen in order: the instance's own Level; then the
            ' element whose id is stored in the numeric parameter; otherwise the nearest start
            ' level stays.
            If bIsBeam = True Then
                If Not revFamInstance.Level Is Nothing Then
                    revStartLevel = revFamInstance.Level
                Else
                    Dim LevelParameter As Autodesk.Revit.DB.Parameter
                    ' This fallback is used only when the parameter stores an ElementId, and the
                    ' id is resolved through SectionLoader.ActiveDocument.
                    LevelParameter = revFamInstance.Parameter(CType(-1001383, Autodesk.Revit.DB.BuiltInParameter))
                    If Not LevelParameter Is Nothing Then
                        If LevelParameter.StorageType = Autodesk.Revit.DB.StorageType.ElementId Then
                            Dim LevelParameterElementId As Autodesk.Revit.DB.ElementId
                            LevelParameterElementId = LevelParameter.AsElementId
                            revStartLevel = RevitSections.SectionLoader.ActiveDocument.Element(LevelParameterElementId)
                        End If
                    End If
                End If
                ' Both ends are flattened onto the reference level's elevation. For example, a
                ' start (0,0,12) and end (6,0,14) with a level at 10 give a line at Z 10, with
                ' offsets 2 and 4 written below.
                Dim startCurvePoint As Autodesk.Revit.DB.XYZ = New Autodesk.Revit.DB.XYZ(ptStartOrientation.X, ptStartOrientation.Y, revStartLevel.Elevation)
                Dim endCurvePoint As Autodesk.Revit.DB.XYZ = New Autodesk.Revit.DB.XYZ(ptEndOrientation.X, ptEndOrientation.Y, revStartLevel.Elevation)
                Dim revLine2 As Autodesk.Revit.DB.Line

                Dim revLocCurve As Autodesk.Revit.DB.LocationCurve
                revLocCurve = GetLocationCurve(revFamInstance)
                If Not revLocCurve Is Nothing Then
                    revLine2 = RevitSections.SectionLoader.RevitApplication.Create.NewLineBound(startCurvePoint, endCurvePoint)
                    revLocCurve.Curve = revLine2
                End If
                ' The offsets here are recomputed from the possibly replaced revStartLevel, not
                ' from startLevelOffset or endLevelOffset, so they stay consistent with the
                ' flattened line.
                LevelParameterHost = RevitRobotExchange.ExchangeBridge.RevitParameters.GetParameterByEnum(revFamInstance, CType(-1001571, Autodesk.Revit.DB.BuiltInParameter), "Start Level Offset")
                If Not LevelParameterHost Is Nothing Then
                    If LevelParameterHost.IsReadOnly = False Then LevelParameterHost.Set(revStartVal(2) - revStartLevel.Elevation)
                End If
                LevelParameterHost = RevitRobotExchange.ExchangeBridge.RevitParameters.GetParameterByEnum(revFamInstance, CType(-1001572, Autodesk.Revit.DB.BuiltInParameter), "End Level Offset")
                If Not LevelParameterHost Is Nothing Then
                    If LevelParameterHost.IsReadOnly = False Then LevelParameterHost.Set(revStartOrientation(2) - revStartLevel.Elevation)
                End If
                ' The "Geometry Offset" parameter is reset to zero when writable, so the location
                ' line and level offsets alone set the position.
                Dim ExtensionParameterValue As Double = 0#
                LevelParameterHost = RevitRobotExchange.ExchangeBridge.RevitParameters.GetParameterByDefinitionName(revFamInstance, "Geometry Offset")
                If Not LevelParameterHost Is Nothing Then
                    If LevelParameterHost.IsReadOnly = False Then LevelParameterHost.Set(ExtensionParameterValue)
                End If
                '
                'Vertical projection
                LevelParameterHost = RevitRobotExchange.ExchangeBridge.RevitParameters.GetParameterByEnum(revFamInstance, CType(-1001508, Autodesk.Revit.DB.BuiltInParameter), "Vertical Projection")
                If Not LevelParameterHost Is Nothing Then
                    LevelParameterRefId = LevelParameterHost.AsElementId
                    LevelParameterRefId = New Autodesk.Revit.DB.ElementId(-2)
                    If LevelParameterHost.IsReadOnly = False Then LevelParameterHost.Set(LevelParameterRefId)
                End If
            End If

            'braces
            If bIsKnee = True Then
                Dim revLine2 As Autodesk.Revit.DB.Line
                Dim revLocCurve As Autodesk.Revit.DB.LocationCurve
                revLocCurve = GetLocationCurve(revFamInstance)
                If Not revLocCurve Is Nothing Then
                    revLine2 = RevitSections.SectionLoader.RevitApplication.Create.NewLineBound(ptStartOrientation, ptEndOrientation)
                    revLocCurve.Curve = revLine2
                End If
            End If
        End If
        '
        Return bAlreadyHandledAsVertical
    End Function


End Module
End Namespace
