Imports System.Collections.Generic
Imports System.Linq
Imports RobotOM
Imports Xunit

' 016: the exchange between the BIM host and the analysis program, each job from its start
' (RevitToRobotCmd) over the sample building, read back from the stand-ins after the run.
Public Class ExchangeTests

    Private Shared ReadOnly Folder As String = IO.Path.Combine(IO.Path.GetTempPath(), "exchange-tests")

    ''' <summary>The sample building sent live into a newly started analysis program.</summary>
    Private Shared Function SendLive(ByVal ui As Autodesk.Revit.UI.UIApplication, ByVal answered As List(Of String)) As RobotApplicationClass
        RobotHost.Start() ' the running program (the exchange keeps its attachment between commands)
        Dim robot As RobotApplicationClass = RobotHost.Start()
        Assert.Equal(Autodesk.Revit.UI.Result.Succeeded, ExchangeUser.Run(ui, False, False, Nothing, answered))
        Return robot
    End Function

    ''' <summary>The sample building without the analysis program's lines, each line edited, saved under the name and loaded into the BIM host.</summary>
    Private Shared Function LoadEditedSample(ByVal name As String, ByVal edit As Func(Of String, String)) As Autodesk.Revit.UI.UIApplication
        IO.Directory.CreateDirectory(Folder)
        Dim path As String = IO.Path.Combine(Folder, name)
        Dim sample As String = IO.Path.Combine(IO.Path.GetDirectoryName(GetType(ExchangeUser).Assembly.Location), "../../../../stubs/Host/samples/exchange.model")
        IO.File.WriteAllLines(path, IO.File.ReadAllLines(sample).Where(Function(l) Not l.StartsWith("robot.")).Select(edit))
        Return Host.BimHost.Load(Host.ModelFile.Read(path))
    End Function

    <Fact>
    Public Sub SendLiveBuildsTheStructureInTheAnalysisProgram()
        Dim answered As New List(Of String)
        Dim robot As RobotApplicationClass = SendLive(ExchangeUser.LoadBuilding(), answered)
        Assert.Contains("SendOptions", answered)
        Dim model As RobotStructure = robot.Project.Structure
        ' two columns, the beam and the brace, each with the section of its type: the concrete ones built from
        ' the type's shape and sizes, the steel one taken from the program's section database
        Assert.Equal(4, model.Bars.GetAll().Count)
        Assert.Equal(4, model.Nodes.GetAll().Count)
        Dim sections As String() = Enumerable.Range(1, 4).Select(Function(i) CType(model.Bars.Get(i), RobotBar).GetLabelName(IRobotLabelType.I_LT_BAR_SECTION)).ToArray()
        Assert.Equal({"400x400", "400x400", "300x500", "HEA200"}, sections)
        Assert.Equal(IRobotBarSectionShapeType.I_BSST_IPE, CType(model.Labels.Get(IRobotLabelType.I_LT_BAR_SECTION, "HEA200").Data, RobotBarSectionData).ShapeType)
        ' the sections of the materials of the elements, which the send made in the program
        Assert.Equal("C30", CType(model.Labels.Get(IRobotLabelType.I_LT_BAR_SECTION, "400x400").Data, RobotBarSectionData).MaterialName)
        Assert.Equal("S235", CType(model.Labels.Get(IRobotLabelType.I_LT_BAR_SECTION, "HEA200").Data, RobotBarSectionData).MaterialName)
        Assert.True(model.Labels.IsAvailable(IRobotLabelType.I_LT_MATERIAL, "C30") AndAlso model.Labels.IsAvailable(IRobotLabelType.I_LT_MATERIAL, "S235"))
        ' the wall and the floor, each a panel with the thickness of its type
        Assert.Equal(2, model.Objects.GetAll().Count)
        Dim wall As RobotObjObject = CType(model.Objects.GetAll().Get(1), RobotObjObject)
        Dim thickness As RobotLabel = model.Labels.Get(IRobotLabelType.I_LT_PANEL_THICKNESS, wall.Main.Attribs.GetLabelName(IRobotLabelType.I_LT_PANEL_THICKNESS))
        Assert.Equal(0.82 * 0.3048, CType(CType(thickness.Data, RobotThicknessData).Data, RobotThicknessHomoData).ThickConst, 3)
        ' the materials with the properties of the BIM host's materials
        Assert.Equal(210000000000.0, CType(model.Labels.Get(IRobotLabelType.I_LT_MATERIAL, "S235").Data, RobotMaterialData).E, 0)
    End Sub

    ''' <summary>A concrete column type of sizes and a material but no shape code is sent as a concrete section.</summary>
    <Fact>
    Public Sub SendMakesAConcreteSectionOfAConcreteTypeOfSizes()
        Dim robot As RobotApplicationClass = SendLive(LoadEditedSample("sizes.model", Function(l) l.Replace("type.Shape_Type=-108", "type.MATERIAL_ID_PARAM=C30")), New List(Of String))
        Dim column As RobotBarSectionData = CType(robot.Project.Structure.Labels.Get(IRobotLabelType.I_LT_BAR_SECTION, "400x400").Data, RobotBarSectionData)
        Assert.True(column.IsConcrete)
        Assert.Equal(-108, CInt(column.ShapeType))
    End Sub

    ''' <summary>
    ''' An area load on the floor, its second edge drawn backwards (from the third corner to the second, where
    ''' the first edge ends): the load's contour goes round the area, through each corner once.
    ''' </summary>
    <Fact>
    Public Sub SendWritesAnAreaLoadsContourRoundItsCorners()
        Dim ui As Autodesk.Revit.UI.UIApplication = ExchangeUser.LoadBuilding()
        Dim doc As Autodesk.Revit.DB.Document = ui.ActiveUIDocument.Document
        Dim loadCase As Autodesk.Revit.DB.Structure.LoadCase = doc.AddElement(New Autodesk.Revit.DB.Structure.LoadCase With {.Name = "LL1", .Number = 1})
        Dim corners As Autodesk.Revit.DB.XYZ() = {New Autodesk.Revit.DB.XYZ(2, 2, 11.48), New Autodesk.Revit.DB.XYZ(12, 2, 11.48), New Autodesk.Revit.DB.XYZ(12, 8, 11.48), New Autodesk.Revit.DB.XYZ(2, 8, 11.48)}
        Dim load As New Autodesk.Revit.DB.Structure.AreaLoad With {.LoadCase = loadCase}
        load.AddLoop({New Autodesk.Revit.DB.Line(corners(0), corners(1), True), New Autodesk.Revit.DB.Line(corners(2), corners(1), True), New Autodesk.Revit.DB.Line(corners(2), corners(3), True), New Autodesk.Revit.DB.Line(corners(3), corners(0), True)})
        load.AddRefPoint(corners(0), New Autodesk.Revit.DB.XYZ(0, 0, -1000))
        doc.AddElement(load)
        Dim cases As RobotCaseServer = SendLive(ui, New List(Of String)).Project.Structure.Cases
        Dim record As RobotLoadRecordInContour = Nothing
        For number As Integer = 1 To cases.FreeNumber - 1
            Dim simple As RobotSimpleCase = TryCast(cases.Get(number), RobotSimpleCase)
            For i As Integer = 1 To If(simple Is Nothing, 0, simple.Records.Count)
                If TypeOf simple.Records.Get(i) Is RobotLoadRecordInContour Then record = CType(simple.Records.Get(i), RobotLoadRecordInContour)
            Next
        Next
        Assert.NotNull(record)
        Dim walked As New List(Of String)
        For i As Integer = 1 To 4
            Dim x, y, z As Double
            record.GetContourPoint(i, x, y, z)
            walked.Add(Math.Round(x / 0.3048, 2) & "," & Math.Round(y / 0.3048, 2))
        Next
        Assert.Equal({"12,2", "12,8", "2,8", "2,2"}, walked)
    End Sub

    ''' <summary>
    ''' The floor with its second edge a half ellipse drawn backwards (from the third corner to the second,
    ''' where the first edge ends): the panel's outline runs up the curve from the second corner to the third.
    ''' </summary>
    <Fact>
    Public Sub SendMakesAPanelOfACurvedEdgeDrawnBackwards()
        Dim ui As Autodesk.Revit.UI.UIApplication = ExchangeUser.LoadBuilding()
        Dim floor As Autodesk.Revit.DB.Floor = ui.ActiveUIDocument.Document.AllElements.OfType(Of Autodesk.Revit.DB.Floor)().First()
        Dim outline As New Autodesk.Revit.DB.CurveArray
        outline.Append(New Autodesk.Revit.DB.Line(New Autodesk.Revit.DB.XYZ(0, 0, 0), New Autodesk.Revit.DB.XYZ(19.68, 0, 0), True))
        outline.Append(New Autodesk.Revit.DB.Ellipse(New Autodesk.Revit.DB.XYZ(19.68, 4.92, 0), 3, 4.92, New Autodesk.Revit.DB.XYZ(1, 0, 0), New Autodesk.Revit.DB.XYZ(0, 1, 0), Math.PI / 2, -Math.PI / 2))
        outline.Append(New Autodesk.Revit.DB.Line(New Autodesk.Revit.DB.XYZ(19.68, 9.84, 0), New Autodesk.Revit.DB.XYZ(0, 9.84, 0), True))
        outline.Append(New Autodesk.Revit.DB.Line(New Autodesk.Revit.DB.XYZ(0, 9.84, 0), New Autodesk.Revit.DB.XYZ(0, 0, 0), True))
        floor.Profile = outline
        Dim panels As IRobotCollection = SendLive(ui, New List(Of String)).Project.Structure.Objects.GetAll()
        Dim segments As RobotGeoSegmentCollection = Enumerable.Range(1, panels.Count).Select(Function(i) CType(CType(panels.Get(i), RobotObjObject).Main.Geometry, RobotGeoContour).Segments).First(Function(s) s.Count > 4)
        Dim corners As List(Of RobotGeoPoint3D) = Enumerable.Range(1, segments.Count).Select(Function(i) CType(segments.Get(i), RobotGeoSegment).P1).ToList()
        ' the first and second corner, the curve's inner points going up, the third and fourth corner
        Assert.Equal(19.68 * 0.3048, corners(1).X, 3)
        Assert.Equal(0, corners(1).Y, 3)
        For i As Integer = 2 To corners.Count - 2
            Assert.True(corners(i).Y > corners(i - 1).Y, "point " & i & " at y " & corners(i).Y & " after " & corners(i - 1).Y)
        Next
        Assert.Equal(9.84 * 0.3048, corners(corners.Count - 2).Y, 3)
        Assert.Equal(0, corners(corners.Count - 1).X, 3)
    End Sub

    ''' <summary>The sample's beam turned by 12.3451 degrees: its bar's gamma goes to the nearest thousandth of a degree.</summary>
    <Fact>
    Public Sub SendRoundsABeamsRotationToTheNearestThousandth()
        Dim angle As String = (-12.3451 * Math.PI / 180).ToString("R", Globalization.CultureInfo.InvariantCulture)
        Dim robot As RobotApplicationClass = SendLive(LoadEditedSample("turned.model", Function(l) If(l.StartsWith("beam "), l & " STRUCTURAL_BEND_DIR_ANGLE=" & angle, l)), New List(Of String))
        Assert.Equal(12.345, CType(robot.Project.Structure.Bars.Get(3), RobotBar).Gamma, 9) ' the beam, between the upper nodes
    End Sub

    <Fact>
    Public Sub SendToFileWritesTheAnalysisModelFile()
        IO.Directory.CreateDirectory(Folder)
        Dim file As String = IO.Path.Combine(Folder, "building.rtd")
        If IO.File.Exists(file) Then IO.File.Delete(file)
        RobotHost.Start() ' the running program (the exchange keeps its attachment between commands)
        Dim answered As New List(Of String)
        Dim result = ExchangeUser.Run(ExchangeUser.LoadBuilding(), False, True, file, answered)
        Assert.True(result = Autodesk.Revit.UI.Result.Succeeded, "result " & result.ToString() & " (windows: " & String.Join(", ", answered) & ")")
        Assert.True(IO.File.Exists(file), "the file " & file & " (windows: " & String.Join(", ", answered) & ")")
        ' the file opens in the analysis program with the structure in it
        Dim robot As RobotApplicationClass = RobotHost.Start()
        robot.Project.Open(file)
        Assert.Equal(4, robot.Project.Structure.Bars.GetAll().Count)
        Assert.Equal("HEA200", CType(robot.Project.Structure.Bars.Get(4), RobotBar).GetLabelName(IRobotLabelType.I_LT_BAR_SECTION))
    End Sub

    ''' <summary>The analysis program's user raises the storey, nodes and panel points above the ground by one metre.</summary>
    Private Shared Sub RaiseTop(ByVal robot As RobotApplicationClass)
        Dim storeys As RobotStoreyMngr = robot.Project.Structure.Storeys
        For i As Integer = 1 To storeys.Count
            Dim storey As RobotStorey = storeys.Get(i)
            If storey.Level + storey.Height > 1 Then storey.Height = storey.Height + 1
        Next
        Dim nodes As IRobotCollection = robot.Project.Structure.Nodes.GetAll()
        For i As Integer = 1 To nodes.Count
            Dim node As RobotNode = CType(nodes.Get(i), RobotNode)
            If node.Z > 1 Then node.Z = node.Z + 1
        Next
        Dim panels As IRobotCollection = robot.Project.Structure.Objects.GetAll()
        For i As Integer = 1 To panels.Count
            Dim points As RobotPointsArray = CType(panels.Get(i), RobotObjObject).Main.DefPoints
            For j As Integer = 1 To points.Count
                Dim x, y, z As Double
                points.Get(j, x, y, z)
                If z > 1 Then points.Set(j, x, y, z + 1)
            Next
        Next
    End Sub

    ''' <summary>
    ''' The analysis program's user moves the nodes of the second column half a metre along X and gives
    ''' the beam (the bar between the two upper nodes) the steel section and material of the brace,
    ''' which the send put in the program.
    ''' </summary>
    Private Shared Sub ChangeFrame(ByVal robot As RobotApplicationClass)
        Dim model As RobotStructure = robot.Project.Structure
        Dim nodes As IRobotCollection = model.Nodes.GetAll()
        For i As Integer = 1 To nodes.Count
            Dim node As RobotNode = CType(nodes.Get(i), RobotNode)
            If node.X > 1 Then node.X = node.X + 0.5
        Next
        Dim bars As IRobotCollection = model.Bars.GetAll()
        For i As Integer = 1 To bars.Count
            Dim bar As RobotBar = CType(bars.Get(i), RobotBar)
            If CType(model.Nodes.Get(bar.StartNode), RobotNode).Z > 1 AndAlso CType(model.Nodes.Get(bar.EndNode), RobotNode).Z > 1 Then
                bar.SetLabel(IRobotLabelType.I_LT_BAR_SECTION, "HEA200")
                bar.SetLabel(IRobotLabelType.I_LT_MATERIAL, "S235")
            End If
        Next
    End Sub

    ''' <summary>
    ''' The changes of ChangeFrame in the BIM host, after the changes dialog was answered: the second
    ''' column and the beam's end moved by the half metre (1.64 feet), the beam of the new type and material.
    ''' </summary>
    Private Shared Sub AssertFrameChanged(ByVal ui As Autodesk.Revit.UI.UIApplication, ByVal answered As List(Of String))
        Assert.Contains("clChangesSynchronizerDialog", answered)
        ' the wall, whose top went up with the storey, listed among the changes by its type
        Assert.Contains(answered, Function(a) a.StartsWith("row ") AndAlso a.Contains("Concrete-250"))
        Dim doc As Autodesk.Revit.DB.Document = ui.ActiveUIDocument.Document
        Dim column As Autodesk.Revit.DB.FamilyInstance = Marked(ui, "C2")
        Assert.Equal(19.68 + 0.5 / 0.3048, CType(column.Location, Autodesk.Revit.DB.LocationPoint).Point.X, 2)
        Dim beam As Autodesk.Revit.DB.FamilyInstance = Marked(ui, "B1")
        Assert.Equal(19.68 + 0.5 / 0.3048, CType(beam.Location, Autodesk.Revit.DB.LocationCurve).Curve.EndPoint(1).X, 2)
        Assert.Equal("HEA200", beam.Symbol.Name)
        Assert.Equal("HEA", beam.Symbol.Family.Name) ' the brace's type of that name in the project, not a second one loaded
        Assert.Equal("S235", doc.Element(beam.Parameter(Autodesk.Revit.DB.BuiltInParameter.MATERIAL_ID_PARAM).AsElementId()).Name)
    End Sub

    ''' <summary>The family instance of the Mark (the sample's name of the instance) in the BIM host, or Nothing.</summary>
    Private Shared Function Marked(ByVal ui As Autodesk.Revit.UI.UIApplication, ByVal mark As String) As Autodesk.Revit.DB.FamilyInstance
        Return ui.ActiveUIDocument.Document.AllElements.OfType(Of Autodesk.Revit.DB.FamilyInstance)().FirstOrDefault(Function(e) e.Parameter(Autodesk.Revit.DB.BuiltInParameter.ALL_MODEL_MARK) IsNot Nothing AndAlso e.Parameter(Autodesk.Revit.DB.BuiltInParameter.ALL_MODEL_MARK).AsString() = mark)
    End Function

    ''' <summary>The elevation (feet) of the upper level in the BIM host, where the floor stands.</summary>
    Private Shared Function UpperLevel(ByVal ui As Autodesk.Revit.UI.UIApplication) As Double
        Return ui.ActiveUIDocument.Document.AllElements.OfType(Of Autodesk.Revit.DB.Level)().First(Function(l) l.Name = "Level2").Elevation
    End Function

    <Fact>
    Public Sub UpdateLiveBringsTheAnalysisProgramsChangesBack()
        Dim ui As Autodesk.Revit.UI.UIApplication = ExchangeUser.LoadBuilding()
        Dim robot As RobotApplicationClass = SendLive(ui, New List(Of String))
        ' the analysis program's user raises the top of the frame and the floor by one metre, moves the second column, changes the beam
        RaiseTop(robot)
        ChangeFrame(robot)
        Dim answered As New List(Of String)
        Dim result = ExchangeUser.Run(ui, True, False, Nothing, answered)
        Assert.True(result = Autodesk.Revit.UI.Result.Succeeded, "result " & result.ToString() & " (windows: " & String.Join(", ", answered) & ")")
        Assert.Contains("UpdateOptions", answered)
        ' the raised storey and floor take their level up by the metre (3.28 feet); the footing, a support there, stays
        Assert.Equal(11.48 + 1 / 0.3048, UpperLevel(ui), 2)
        Assert.NotNull(Marked(ui, "F1"))
        AssertFrameChanged(ui, answered)
    End Sub

    ''' <summary>The two columns grouped in the BIM host, the beam's end raised in the analysis program: after the live update the columns are a group again.</summary>
    <Fact>
    Public Sub UpdateLiveKeepsTheBuildingsGroups()
        Dim ui As Autodesk.Revit.UI.UIApplication = ExchangeUser.LoadBuilding()
        Dim columns As New Autodesk.Revit.DB.ElementSet
        columns.Insert(Marked(ui, "C1"))
        columns.Insert(Marked(ui, "C2"))
        ui.ActiveUIDocument.Document.Create.NewGroup(columns)
        Dim node As RobotNode = CType(SendLive(ui, New List(Of String)).Project.Structure.Nodes.Get(4), RobotNode)
        node.Z = node.Z + 0.5
        Assert.Equal(Autodesk.Revit.UI.Result.Succeeded, ExchangeUser.Run(ui, True, False, Nothing, New List(Of String)))
        Dim group As Autodesk.Revit.DB.Group = ui.ActiveUIDocument.Document.AllElements.OfType(Of Autodesk.Revit.DB.Group)().Single()
        Assert.Equal({"C1", "C2"}, group.Members.Cast(Of Autodesk.Revit.DB.Element)().Select(Function(e) e.Parameter(Autodesk.Revit.DB.BuiltInParameter.ALL_MODEL_MARK).AsString()).OrderBy(Function(m) m).ToArray())
    End Sub

    ''' <summary>The beam's end raised half a metre in the analysis program: the update writes its end level offset (1.64 feet), and the end goes up by it.</summary>
    <Fact>
    Public Sub UpdateWritesARaisedBeamEndsLevelOffset()
        Dim ui As Autodesk.Revit.UI.UIApplication = ExchangeUser.LoadBuilding()
        Dim node As RobotNode = CType(SendLive(ui, New List(Of String)).Project.Structure.Nodes.Get(4), RobotNode) ' the beam's end
        node.Z = node.Z + 0.5
        Assert.Equal(Autodesk.Revit.UI.Result.Succeeded, ExchangeUser.Run(ui, True, False, Nothing, New List(Of String)))
        Assert.Equal(0.5 / 0.3048, Marked(ui, "B1").Parameter(Autodesk.Revit.DB.BuiltInParameter.STRUCTURAL_BEAM_END1_ELEVATION).AsDouble(), 2)
        Assert.Equal(11.48 + 0.5 / 0.3048, CType(Marked(ui, "B1").Location, Autodesk.Revit.DB.LocationCurve).Curve.EndPoint(1).Z, 2)
    End Sub

    ''' <summary>
    ''' An update binds the node labels' parameter to both categories of its set (the footings' and -2005301),
    ''' the elements that it writes a support's node labels to.
    ''' </summary>
    <Fact>
    Public Sub UpdateBindsTheNodeLabelsToBothCategoriesOfTheirSet()
        Dim ui As Autodesk.Revit.UI.UIApplication = ExchangeUser.LoadBuilding()
        Dim doc As Autodesk.Revit.DB.Document = ui.ActiveUIDocument.Document
        doc.Settings.Categories.get_Item(CType(-2005301, Autodesk.Revit.DB.BuiltInCategory)) ' the host holds every category, the stand-in those it has been asked for
        SendLive(ui, New List(Of String))
        Assert.Equal(Autodesk.Revit.UI.Result.Succeeded, ExchangeUser.Run(ui, True, False, Nothing, New List(Of String)))
        Dim bound As New List(Of Integer)
        Dim bindings As Autodesk.Revit.DB.DefinitionBindingMapIterator = doc.ParameterBindings.ForwardIterator()
        While bindings.MoveNext()
            If bindings.Key.Name = "RMNode_Labels" Then
                For Each category As Autodesk.Revit.DB.Category In CType(bindings.Current, Autodesk.Revit.DB.ElementBinding).Categories
                    bound.Add(category.Id.IntegerValue)
                Next
            End If
        End While
        bound.Sort()
        Assert.Equal({-2005301, -2001300}, bound)
    End Sub

    ''' <summary>
    ''' The floor meshed in the analysis program into two elements, a node of the second without
    ''' reinforcement areas (its last, or one before a node with them): the update reading them back keeps
    ''' none of the floor's, not a part of its mesh.
    ''' </summary>
    <Theory>
    <InlineData(104)>
    <InlineData(103)>
    Public Sub UpdateKeepsNoFloorAreasWhenAMeshNodeHasNone(ByVal without As Integer)
        Dim ui As Autodesk.Revit.UI.UIApplication = ExchangeUser.LoadBuilding()
        Dim model As RobotStructure = SendLive(ui, New List(Of String)).Project.Structure
        Dim panel As RobotObjObject = model.Objects.Get(6) ' the floor
        For n As Integer = 1 To 4
            CType(model.Nodes, RobotNodeServerClass).Create(100 + n, n Mod 2, n \ 2, 3.5)
            If 100 + n <> without Then RobotHost.AddResult(581, 100 + n, 0, 6, 0, 0, 0.0005)
        Next
        CType(model.FiniteElems, RobotFiniteElementServerClass).Add(1, 101, 102)
        CType(model.FiniteElems, RobotFiniteElementServerClass).Add(2, 102, 103, 104)
        panel.FiniteElems = "1 2"
        Assert.Equal(Autodesk.Revit.UI.Result.Succeeded, ExchangeUser.Run(ui, True, False, Nothing, New List(Of String), True))
        Dim floor As Autodesk.Revit.DB.Floor = ui.ActiveUIDocument.Document.AllElements.OfType(Of Autodesk.Revit.DB.Floor)().Single()
        Dim areas As New REX.Reinforcement.ReinfAreas.REXReinfAreaSlab(ui.Application)
        areas.LoadFromHost(floor)
        Assert.Equal(0, areas.Structure.FiniteElems.Count)
    End Sub

    ''' <summary>
    ''' Steel beams of a building of one level (the analysis program gets no storey), or of no level, the end
    ''' of the first moved half a metre in the analysis program: the update ends well.
    ''' </summary>
    <Theory>
    <InlineData("level Level1 elevation=0", " level=Level1")>
    <InlineData("", "")>
    Public Sub UpdateOfABuildingOfOneLevelOrNoneSucceeds(ByVal levelLine As String, ByVal onLevel As String)
        IO.Directory.CreateDirectory(Folder)
        Dim path As String = IO.Path.Combine(Folder, "levels.model")
        IO.File.WriteAllLines(path, {
            levelLine,
            "material S235 class=steel -1140300=6.4008e10 -1140303=0.3 -1140306=2.46888e10 -1140310=1.2e-5 -1140309=7153.534 -1140318=7.1628e7",
            "beam B1 family=HEA type=HEA200 family.FAMILY_STRUCT_MATERIAL_TYPE=1 type.b=0.656 type.h=0.623 from=0,0,0 to=19.68,0,0 material=S235 ALL_MODEL_MARK=B1 selected" & onLevel,
            "beam B2 family=HEA type=HEA200 type.b=0.656 type.h=0.623 from=19.68,0,0 to=19.68,13,0 material=S235 ALL_MODEL_MARK=B2" & onLevel})
        Dim ui As Autodesk.Revit.UI.UIApplication = Host.BimHost.Load(Host.ModelFile.Read(path))
        Dim robot As RobotApplicationClass = SendLive(ui, New List(Of String))
        Assert.Equal(0, robot.Project.Structure.Storeys.Count)
        Dim node As RobotNode = CType(robot.Project.Structure.Nodes.Get(1), RobotNode)
        node.X = node.X - 0.5
        Dim answered As New List(Of String)
        Dim result = ExchangeUser.Run(ui, True, False, Nothing, answered)
        Assert.True(result = Autodesk.Revit.UI.Result.Succeeded, "result " & result.ToString() & " (windows: " & String.Join(", ", answered) & ")")
    End Sub

    <Fact>
    Public Sub UpdateFromFileReadsTheAnalysisModelFile()
        IO.Directory.CreateDirectory(Folder)
        Dim file As String = IO.Path.Combine(Folder, "update.rtd")
        If IO.File.Exists(file) Then IO.File.Delete(file)
        Dim ui As Autodesk.Revit.UI.UIApplication = ExchangeUser.LoadBuilding()
        RobotHost.Start() ' the running program (the exchange keeps its attachment between commands)
        Assert.Equal(Autodesk.Revit.UI.Result.Succeeded, ExchangeUser.Run(ui, False, True, file, New List(Of String)))
        ' the file changed in the analysis program: the top of the frame and the floor one metre higher, the second column moved, the beam changed
        Dim robot As RobotApplicationClass = RobotHost.Start()
        robot.Project.Open(file)
        RaiseTop(robot)
        ChangeFrame(robot)
        robot.Project.SaveAs(file)
        Dim answered As New List(Of String)
        Dim result = ExchangeUser.Run(ui, True, True, file, answered)
        Assert.True(result = Autodesk.Revit.UI.Result.Succeeded, "result " & result.ToString() & " (windows: " & String.Join(", ", answered) & ")")
        Assert.Contains("UpdateOptions", answered)
        ' the raised storey and floor take their level up by the metre (3.28 feet); the footing, a support there, stays
        Assert.Equal(11.48 + 1 / 0.3048, UpperLevel(ui), 2)
        Assert.NotNull(Marked(ui, "F1"))
        AssertFrameChanged(ui, answered)
    End Sub

    ''' <summary>
    ''' The tester's dump from the start console's send: the registry value Revit2RobotDump names the folder of
    ''' the dispatcher file and the queries. The value is set, and the send run, in a home of the test's own,
    ''' where Mono keeps the user's registry, so that the user's own registry stays as it is.
    ''' </summary>
    <Fact>
    Public Sub SendWritesTheRegressionDumpWhenItsDispatcherIsThere()
        Dim home As String = IO.Path.Combine(Folder, "home")
        Dim dir As String = IO.Path.Combine(Folder, "dump")
        For Each made As String In {home, dir}
            If IO.Directory.Exists(made) Then IO.Directory.Delete(made, True)
            IO.Directory.CreateDirectory(made)
        Next
        IO.File.WriteAllText(IO.Path.Combine(dir, "RevitXmlDumpDispatcher.txt"), "")
        IO.File.WriteAllText(IO.Path.Combine(dir, "levels_query.xml"), "<allLevels/>")
        IO.File.WriteAllText(IO.Path.Combine(dir, "columns_query.xml"), "<allColumns/>")
        Dim script As String = IO.Path.Combine(home, "dump.cs")
        IO.File.WriteAllText(script, "Microsoft.Win32.Registry.SetValue(@""HKEY_CURRENT_USER\Software\Autodesk\REX\2011.0"", ""Revit2RobotDump"", @""" & dir & "/"");")
        RunAtHome(home, "csharp", """" & script & """")
        Dim hostExe As String = GetType(Host.ExchangeHost).Assembly.Location
        Dim model As String = IO.Path.GetFullPath(IO.Path.Combine(IO.Path.GetDirectoryName(hostExe), "../../../../stubs/Host/samples/exchange.model"))
        RunAtHome(home, "mono", """" & hostExe & """ exchange """ & model & """ REX.DRevit2Robot.RevitToRobotCmd send")
        Dim levels As String = IO.File.ReadAllText(IO.Path.Combine(dir, "levels_result.xml"))
        Assert.Contains("Level1", levels)
        Assert.Contains("Level2", levels)
        ' both columns whole, with their shared parameters named as the host names them
        Dim columns As String = IO.File.ReadAllText(IO.Path.Combine(dir, "columns_result.xml"))
        Assert.Contains("<ALL_MODEL_MARK>C2</ALL_MODEL_MARK>", columns)
        Assert.Contains("<RM_User_Number>", columns)
        Assert.EndsWith("</TheLog>", columns)
    End Sub

    ''' <summary>Runs the program with HOME at the folder (there Mono keeps the user's registry) and waits for its end; returns what it printed.</summary>
    Private Shared Function RunAtHome(ByVal home As String, ByVal program As String, ByVal arguments As String) As String
        Dim start As New ProcessStartInfo(program, arguments) With {.UseShellExecute = False, .RedirectStandardOutput = True, .WorkingDirectory = home}
        start.EnvironmentVariables("HOME") = home
        Using child As Process = Process.Start(start)
            Dim output As String = child.StandardOutput.ReadToEnd()
            Assert.True(child.WaitForExit(300000), program & " did not end")
            Assert.True(child.ExitCode = 0, program & " " & arguments & " ended with " & child.ExitCode & ": " & output)
            Return output
        End Using
    End Function

    ''' <summary>
    ''' The start console's update from a file (README), in a home without a Desktop folder whose file window opens
    ''' there (Mono's last folder is gone), over the sample with the wall's height a whole number and the user's
    ''' edit giving the beam a catalogue section the model lacks: the window takes the file's name, the wall is a
    ''' panel, the beam comes back of that section.
    ''' </summary>
    <Fact>
    Public Sub UpdateFileFromTheConsoleInAHomeWithoutDesktop()
        Dim home As String = IO.Path.Combine(Folder, "fresh")
        If IO.Directory.Exists(home) Then IO.Directory.Delete(home, True)
        IO.Directory.CreateDirectory(IO.Path.Combine(home, ".mono"))
        IO.File.WriteAllText(IO.Path.Combine(home, ".mono/mwf_config"), "<MWFConfig><FileDialog><value name=""LastFolder"" type=""string"">" & IO.Path.Combine(home, "gone") & "</value></FileDialog></MWFConfig>")
        Dim hostExe As String = GetType(Host.ExchangeHost).Assembly.Location
        Dim model As String = IO.Path.Combine(home, "building.model")
        IO.File.WriteAllLines(model, IO.File.ReadAllLines(IO.Path.Combine(IO.Path.GetDirectoryName(hostExe), "../../../../stubs/Host/samples/exchange.model")).Select(Function(l) l.Replace("HEIGHT_PARAM=11.48", "HEIGHT_PARAM=11").Replace("section=HEA200", "section=IPE300")))
        Dim output As String = RunAtHome(home, "timeout", "60 mono """ & hostExe & """ exchange """ & model & """ REX.DRevit2Robot.RevitToRobotCmd updatefile """ & IO.Path.Combine(home, "building.rtd") & """")
        Assert.Contains("updatefile: Succeeded", output)
        Assert.Equal(2, output.Split(ControlChars.Lf).Count(Function(l) l.StartsWith("analysis panel ")))
        Assert.Matches("updated: FamilyInstance .*'300x500'.* -> .*type 'IPE300'", output)
    End Sub

End Class
