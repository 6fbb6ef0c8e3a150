Option Compare Text

Imports Autodesk.Revit.DB
Imports Autodesk.Revit.DB.Structure
Imports REX.DRevit2Robot
Imports RevitRobotExchange
Imports Localization

Namespace RevitSections
''' <summary>
''' The host side of the exchange: its window, its elements and levels, and the Revit elements
''' that an update from the analysis program creates (bars, walls, floors, openings, footings).
''' </summary>
Partial Module SectionLoader

#Region "Host window and run state"
    ''' <summary>
    ''' The host's main window becomes the owner of the exchange's dialogs.
    ''' </summary>
    Public Sub UpdateRevitWindow()
        RevitWindow.SetHandle(System.Diagnostics.Process.GetCurrentProcess().MainWindowHandle)
    End Sub

    ''' <summary>
    ''' Around a modal dialog: the owner handle is read again and pending paint messages run.
    ''' </summary>
    Public Sub RefreshRevitWindow()
        UpdateRevitWindow()
        System.Windows.Forms.Application.DoEvents()
    End Sub

    ''' <summary>
    ''' The list of host dialogs answered automatically starts empty.
    ''' </summary>
    Public Sub ResetModalDialogs()
        ExchangeBridge.DialogLog = ""
    End Sub

    ''' <summary>
    ''' The caches of section symbols and of their placed instances go.
    ''' </summary>
    Public Sub ResetSections()
        SectionSymbolIds.Clear()
        InstanceSymbolIds.Clear()
    End Sub

    ''' <summary>
    ''' End of a send: the element that held the project's parameters, the journal and the
    ''' section caches go.
    ''' </summary>
    Public Sub EndSend()
        SelectedElement = Nothing
        ResetJournal()
        ResetSections()
    End Sub
#End Region

#Region "Elements"
    Public Function GetElement(ByVal id As ElementId) As Element
        If id Is Nothing OrElse ActiveDocument Is Nothing Then Return Nothing
        Return ActiveDocument.Element(id)
    End Function

    ''' <summary>
    ''' The family name of the instance, as for its id.
    ''' </summary>
    Public Function GetFamilyName(ByVal instance As FamilyInstance) As String
        If instance Is Nothing Then Return ""
        Return GetFamilyName(instance.Id)
    End Function

    Public Function GetElementById(ByVal id As ElementId) As Element
        Return GetElement(id)
    End Function

    ''' <summary>
    ''' The element that carries the project's exchange parameters: the project information.
    ''' </summary>
    Public Function GetProjectInfoElement() As Element
        If ActiveDocument Is Nothing Then Return Nothing
        Return ActiveDocument.ProjectInformation
    End Function

    ''' <summary>
    ''' A regression test keeps its model data on the same element.
    ''' </summary>
    Public Function GetTestModelElement() As Element
        Return GetProjectInfoElement()
    End Function

    ''' <summary>
    ''' The level that the element's level parameter refers to; Nothing when it has none.
    ''' </summary>
    Public Function GetParameterLevel(ByVal element As Element, ByVal levelParameter As BuiltInParameter) As Level
        Dim param As Parameter = ExchangeBridge.RevitParameters.GetParameterByEnum(element, levelParameter)
        If param Is Nothing OrElse param.StorageType <> StorageType.ElementId Then Return Nothing
        Return TryCast(GetElement(param.AsElementId), Level)
    End Function

    ''' <summary>
    ''' A new level at the elevation (meters) with the name (kept as the host gives it when blank).
    ''' </summary>
    Public Function CreateLevel(ByVal document As Autodesk.Revit.Creation.Document, ByVal elevation As Double, ByVal name As String) As Level
        Dim newLevel As Level = Nothing
        Try
            newLevel = document.NewLevel(elevation / MetersPerFoot)
            If newLevel IsNot Nothing AndAlso Trim(name) <> "" Then newLevel.Name = name
        Catch ex As System.Exception
            ' A level of that name exists already: the level keeps the name the host gave it.
        End Try
        Return newLevel
    End Function

    Public Function GetStructuralUsage(ByVal element As Element) As StructuralInstanceUsage
        Dim instance As FamilyInstance = TryCast(element, FamilyInstance)
        If instance Is Nothing Then Return StructuralInstanceUsage.Column
        Return instance.StructuralUsage
    End Function

    Public Function GetActualStructuralUsage(ByVal instance As FamilyInstance) As StructuralInstanceUsage
        Return GetStructuralUsage(instance)
    End Function

    ''' <summary>
    ''' The base and top offsets of a column (feet).
    ''' </summary>
    Public Sub GetColumnOffsets(ByVal instance As FamilyInstance, ByRef baseOffset As Double, ByRef topOffset As Double)
        Dim param As Parameter
        param = ExchangeBridge.RevitParameters.GetParameterByEnum(instance, BuiltInParameter.FAMILY_BASE_LEVEL_OFFSET_PARAM)
        If param IsNot Nothing AndAlso param.StorageType = StorageType.Double Then baseOffset = param.AsDouble
        param = ExchangeBridge.RevitParameters.GetParameterByEnum(instance, BuiltInParameter.FAMILY_TOP_LEVEL_OFFSET_PARAM)
        If param IsNot Nothing AndAlso param.StorageType = StorageType.Double Then topOffset = param.AsDouble
    End Sub

    ''' <summary>
    ''' The largest plan distance (feet) from the instance's point to a corner of its bounding box:
    ''' the radius of a footing's geometry; 0 without geometry.
    ''' </summary>
    Public Function GetFarthestPointDistance(ByVal instance As FamilyInstance) As Double
        Dim box As BoundingBoxXYZ = instance.BoundingBox(Nothing)
        Dim location As LocationPoint = TryCast(instance.Location, LocationPoint)
        If box Is Nothing OrElse location Is Nothing Then Return 0.0
        Dim center As XYZ = location.Point
        Dim farthest As Double = 0.0
        For Each x As Double In New Double() {box.Min.X, box.Max.X}
            For Each y As Double In New Double() {box.Min.Y, box.Max.Y}
                farthest = Math.Max(farthest, Math.Sqrt((x - center.X) ^ 2 + (y - center.Y) ^ 2))
            Next
        Next
        Return farthest
    End Function

    ''' <summary>
    ''' The axes of the bar (x along it, y horizontal, z up as far as it can) as a transform that
    ''' takes global vectors to the bar's axes. Nothing when its nodes are missing.
    ''' </summary>
    Public Function GetBarTransform(ByVal bar As RobotOM.RobotBar, ByVal instance As FamilyInstance) As Transform
        If bar Is Nothing OrElse ExchangeBridge.NodeServer Is Nothing Then Return Nothing
        Dim n1 As RobotOM.RobotNode = ExchangeBridge.NodeServer.Get(bar.StartNode)
        Dim n2 As RobotOM.RobotNode = ExchangeBridge.NodeServer.Get(bar.EndNode)
        If n1 Is Nothing OrElse n2 Is Nothing Then Return Nothing
        Dim along As New XYZ(n2.X - n1.X, n2.Y - n1.Y, n2.Z - n1.Z)
        If along.GetLength() < eps_mm1 Then Return Nothing
        along = along.Normalize()
        Dim side As XYZ = XYZ.BasisZ.CrossProduct(along)
        If side.GetLength() < eps_mm1 Then side = XYZ.BasisY Else side = side.Normalize()
        Dim up As XYZ = along.CrossProduct(side)
        Dim barAxes As New Transform()
        barAxes.BasisX = along
        barAxes.BasisY = side
        barAxes.BasisZ = up
        barAxes.Origin = XYZ.Zero
        Return barAxes.Inverse
    End Function
#End Region

#Region "Elements made from the analysis model"
    Private Function NearestLevel(ByVal x As Double, ByVal y As Double, ByVal z As Double) As Level
        Dim pt(3) As Double
        pt(0) = x
        pt(1) = y
        pt(2) = z
        Return LevelSync.LevelTable.FindNearestLevel(pt)
    End Function

    ''' <summary>
    ''' A beam, brace or column for the bar between the two points (feet): a column when the bar is
    ''' vertical within 1 % of its length. The symbol is the given one, else the one of its section.
    ''' </summary>
    Public Function CreateBarInstance(ByVal doc As Autodesk.Revit.Creation.Document, ByVal bar As RobotOM.RobotBar, ByVal barNumber As Integer, _
                                      ByVal point1 As Object, ByVal point2 As Object, ByVal sectionName As String, ByVal spliceLevel As Long, _
                                      ByVal symbol As FamilySymbol) As FamilyInstance
        Dim structType As StructuralType = StructuralType.Beam
        Dim length As Double = Math.Sqrt((point2(0) - point1(0)) ^ 2 + (point2(1) - point1(1)) ^ 2 + (point2(2) - point1(2)) ^ 2)
        If length - Math.Abs(point2(2) - point1(2)) < 0.01 * length Then structType = StructuralType.Column
        If symbol Is Nothing Then symbol = ResolveBarSymbol(bar, structType)
        If symbol Is Nothing Then
            ExchangeBridge.ErrorLog.WriteWarning(LocalizedStrings.RMBarNumber() & " " & Trim(Str(barNumber)) & ": " & sectionName & ". " & LocalizedStrings.ErrNoSection(), -1)
            Return Nothing
        End If
        Dim startPoint As New XYZ(point1(0), point1(1), point1(2))
        Dim endPoint As New XYZ(point2(0), point2(1), point2(2))
        ' A column runs upward from its base.
        If structType = StructuralType.Column AndAlso endPoint.Z < startPoint.Z Then
            Dim lower As XYZ = endPoint
            endPoint = startPoint
            startPoint = lower
        End If
        Dim level As Level = NearestLevel(startPoint.X, startPoint.Y, startPoint.Z)
        Try
            Dim axis As Line = RevitApplication.Create.NewLineBound(startPoint, endPoint)
            Return doc.NewFamilyInstance(axis, symbol, level, structType)
        Catch ex As System.Exception
            ExchangeBridge.ErrorLog.WriteWarning(LocalizedStrings.RMBarNumber() & " " & Trim(Str(barNumber)) & ". " & LocalizedStrings.WarnRSElemCantCreate(), -1)
            Return Nothing
        End Try
    End Function

    ''' <summary>
    ''' A point boundary condition, with the fixed and released directions of the node's support
    ''' label, at the end of a member sent from Revit whose bar ends at the node. Nothing when the
    ''' node has no support label or no such member (a footing is made then).
    ''' </summary>
    Public Function CreateBoundaryConditions(ByVal doc As Autodesk.Revit.Creation.Document, ByVal node As RobotOM.RobotNode, ByVal point() As Double) As BoundaryConditions
        If node.HasLabel(RobotOM.IRobotLabelType.I_LT_SUPPORT) = 0 Then Return Nothing
        Dim support As RobotOM.RobotNodeSupportData = TryCast(node.GetLabel(RobotOM.IRobotLabelType.I_LT_SUPPORT).Data, RobotOM.RobotNodeSupportData)
        Dim map As App.IdMapping.IdMap = ExchangeBridge.BarElementMap
        If support Is Nothing OrElse map Is Nothing Then Return Nothing
        Dim uniqueId As Object
        For Each uniqueId In map._forwardMap.Keys
            Dim barNumber As Integer = ExchangeBridge.BarServer.FindWithId(CInt(uniqueId))
            If barNumber <= 0 Then Continue For
            Dim bar As RobotOM.RobotBar = ExchangeBridge.BarServer.Get(barNumber)
            Dim barEnd As Integer
            If bar.StartNode = node.Number Then
                barEnd = 0
            ElseIf bar.EndNode = node.Number Then
                barEnd = 1
            Else
                Continue For
            End If
            Dim member As Element = GetElement(New ElementId(CInt(map._forwardMap.Item(uniqueId))))
            Dim endReference As Reference = RevitFamilyTools.RevitFamilyUtils.GetEndReference(RevitFamilyTools.RevitFamilyUtils.GetAnalyticalModel(member), barEnd)
            If endReference Is Nothing Then Continue For
            Try
                Return doc.NewPointBoundaryConditions(endReference, ToReleaseValue(support.UX), 0, ToReleaseValue(support.UY), 0, ToReleaseValue(support.UZ), 0, _
                                                      ToReleaseValue(support.RX), 0, ToReleaseValue(support.RY), 0, ToReleaseValue(support.RZ), 0)
            Catch ex As System.Exception
                Return Nothing
            End Try
        Next
        Return Nothing
    End Function

    ''' <summary>
    ''' An isolated footing of the default footing type at the point (feet).
    ''' </summary>
    Public Function CreateFooting(ByVal doc As Autodesk.Revit.Creation.Document, ByVal node As RobotOM.RobotNode, ByVal point() As Double) As FamilyInstance
        Dim symbolId As ElementId = Nothing
        If Not SectionsCommon.GetDefaultFootingId(symbolId) Then Return Nothing
        Dim symbol As FamilySymbol = TryCast(GetElement(symbolId), FamilySymbol)
        If symbol Is Nothing Then Return Nothing
        Try
            Return doc.NewFamilyInstance(New XYZ(point(0), point(1), point(2)), symbol, StructuralType.Footing)
        Catch ex As System.Exception
            Return Nothing
        End Try
    End Function

    ''' <summary>
    ''' A structural wall along the first curve of the contour from baseZ (feet) up by height, of
    ''' the wall type of that name, else of the thickness (meters), on the level nearest its base.
    ''' </summary>
    Public Function CreateWall(ByVal doc As Autodesk.Revit.Creation.Document, ByVal contour As CurveArray, ByVal baseZ As Double, ByVal height As Double, _
                               ByVal baseOffset As Double, ByVal topOffset As Double, ByVal thickness As Double, ByVal typeName As String) As Wall
        If contour Is Nothing OrElse contour.Size = 0 Then Return Nothing
        Dim wallType As WallType = SectionsCommon.FindWallTypeByName(typeName)
        If wallType Is Nothing Then wallType = FindWallTypeByThickness(thickness)
        Dim baseCurve As Curve = contour(0)
        Dim level As Level = NearestLevel(baseCurve.EndPoint(0).X, baseCurve.EndPoint(0).Y, baseZ)
        If wallType Is Nothing OrElse level Is Nothing Then
            ExchangeBridge.ErrorLog.WriteWarning(LocalizedStrings.Wall() & " " & typeName & ". " & LocalizedStrings.WarnRSElemCantCreate(), -1)
            Return Nothing
        End If
        Try
            Return doc.NewWall(baseCurve, wallType, level, height - baseOffset + topOffset, baseZ - level.Elevation + baseOffset, False, True)
        Catch ex As System.Exception
            Return Nothing
        End Try
    End Function

    Private Function FindWallTypeByThickness(ByVal thickness As Double) As WallType
        Dim ind As Integer, best As Integer = -1
        Dim bestDistance As Double = Double.MaxValue
        For ind = 0 To SectionsCommon.nWallType - 1
            Dim distance As Double = Math.Abs(SectionsCommon.vWallTypeThickness(ind) - thickness)
            If distance < bestDistance Then
                bestDistance = distance
                best = ind
            End If
        Next
        If best < 0 Then Return Nothing
        Return TryCast(GetElement(SectionsCommon.vWallTypeId(best)), WallType)
    End Function

    Private Function CreateFloorOfType(ByVal doc As Autodesk.Revit.Creation.Document, ByVal curves As CurveArray, ByVal floorType As FloorType, ByVal level As Level) As Floor
        Try
            Return doc.NewFloor(curves, floorType, level, True)
        Catch ex As System.Exception
            Return Nothing
        End Try
    End Function

    Private Function CreateDefaultFloor(ByVal doc As Autodesk.Revit.Creation.Document, ByVal curves As CurveArray) As Floor
        Try
            Return doc.NewFloor(curves, True)
        Catch ex As System.Exception
            Return Nothing
        End Try
    End Function

    Private Function CreateFloorOpening(ByVal doc As Autodesk.Revit.Creation.Document, ByVal host As Element, ByVal curves As CurveArray) As Opening
        Try
            Return doc.NewOpening(host, curves, True)
        Catch ex As System.Exception
            Return Nothing
        End Try
    End Function

    ''' <summary>
    ''' A rectangular wall opening spanning the contour's points.
    ''' </summary>
    Private Function CreateWallOpening(ByVal doc As Autodesk.Revit.Creation.Document, ByVal host As Element, ByVal curves As CurveArray) As Opening
        Dim first As XYZ = curves(0).EndPoint(0)
        Dim minX As Double = first.X, minY As Double = first.Y, minZ As Double = first.Z
        Dim maxX As Double = first.X, maxY As Double = first.Y, maxZ As Double = first.Z
        Dim i As Integer, k As Integer
        For i = 0 To curves.Size - 1
            For k = 0 To 1
                Dim p As XYZ = curves(i).EndPoint(k)
                minX = Math.Min(minX, p.X) : minY = Math.Min(minY, p.Y) : minZ = Math.Min(minZ, p.Z)
                maxX = Math.Max(maxX, p.X) : maxY = Math.Max(maxY, p.Y) : maxZ = Math.Max(maxZ, p.Z)
            Next
        Next
        Try
            Return doc.NewOpening(CType(host, Wall), New XYZ(minX, minY, minZ), New XYZ(maxX, maxY, maxZ))
        Catch ex As System.Exception
            Return Nothing
        End Try
    End Function

    ''' <summary>
    ''' The arc from p1 to p2 through p3.
    ''' </summary>
    Private Function CreateArc(ByVal creator As Autodesk.Revit.Creation.Application, ByVal p1 As Object, ByVal p2 As Object, ByVal p3 As Object) As Arc
        Return creator.NewArc(ToXYZ(p1), ToXYZ(p2), ToXYZ(p3))
    End Function

    Private Function ToXYZ(ByVal p As Object) As XYZ
        If TypeOf p Is XYZ Then Return CType(p, XYZ)
        Return New XYZ(p(0), p(1), p(2))
    End Function

    ''' <summary>
    ''' Drops the degenerate curves (shorter than the host's tolerance) of a panel outline.
    ''' </summary>
    Public Sub PrepareCurves(ByVal curves As CurveArray)
        If curves Is Nothing Then Return
        Dim i As Integer = curves.Size - 1
        While i >= 0
            If curves(i).EndPoint(0).DistanceTo(curves(i).EndPoint(1)) < eps_mm1 / MetersPerFoot Then
                Dim kept As New CurveArray
                Dim j As Integer
                For j = 0 To curves.Size - 1
                    If j <> i Then kept.Append(curves(j))
                Next
                curves.Clear()
                For j = 0 To kept.Size - 1
                    curves.Append(kept(j))
                Next
            End If
            i -= 1
        End While
    End Sub

    ''' <summary>
    ''' A removed element of the update goes from the document; ids already gone are skipped.
    ''' </summary>
    Private Sub ProcessElement(ByVal id As ElementId)
        Dim element As Element = GetElement(id)
        If element Is Nothing Then Return
        Try
            ActiveDocument.Delete(element)
        Catch ex As System.Exception
            ExchangeBridge.ErrorLog.WriteWarning(LocalizedStrings.WarnRSElemCantCreate(), id.IntegerValue)
        End Try
    End Sub

    ''' <summary>
    ''' Keeps the host window painted while the engine's error list, opened after the summary, is
    ''' in front.
    ''' </summary>
    Private Sub OnErrorsReported(ByVal sender As Object, ByVal e As Autodesk.REX.Common.REXErrorsEventArgs)
        System.Windows.Forms.Application.DoEvents()
    End Sub
#End Region

End Module
End Namespace
