Option Compare Text

Imports Autodesk.Revit.DB
Imports Autodesk.Revit.DB.Structure
Imports RobotOM
Imports REX.DRevit2Robot
Imports RevitRobotExchange
Imports RevitSections

Namespace RobotLoadExport
    Partial Module RobotLoadExporter

        ''' <summary>
        ''' Value of an in-contour record after the three reference forces (indexes 0 to 8): the
        ''' position of the contour load on its panels.
        ''' </summary>
        Private Const ContourPositionValue As Integer = 9

        ''' <summary>
        ''' Sends one Revit load into the Robot case of its load case: a point load on the bar it
        ''' lies on (else at its point), a line load split on the bars it lies along, an area load
        ''' as one in-contour record per boundary loop. Loads of a case not sent are skipped.
        ''' </summary>
        Private Sub ExportLoad(ByVal load As LoadBase)
            Dim caseIndex As Integer = FindCaseIndex(load.LoadCaseName)
            If caseIndex < 0 Then Exit Sub
            Dim simpleCase As RobotSimpleCase = TryCast(caseServer.Get(caseNumbers(caseIndex)), RobotSimpleCase)
            If simpleCase Is Nothing Then Exit Sub
            Dim loadName As String = load.Name
            Dim geom As New clRBCT_Geom

            If TypeOf load Is PointLoad Then
                Dim pointLoad As PointLoad = CType(load, PointLoad)
                Dim barNumber As Integer = 0
                Dim distance As Double = 0
                If FindBarForPoint(pointLoad, barNumber, distance, geom) Then
                    SetBarPointLoad(simpleCase, pointLoad, loadName, barNumber, distance)
                Else
                    SetNodePointLoad(simpleCase, pointLoad, loadName)
                End If
            ElseIf TypeOf load Is LineLoad Then
                SplitLineLoadOnBars(simpleCase, CType(load, LineLoad), loadName, geom)
            ElseIf TypeOf load Is AreaLoad Then
                Dim areaLoad As AreaLoad = CType(load, AreaLoad)
                Dim loopIndex As Integer
                Dim loadIndex As Integer = 0
                For loopIndex = 0 To areaLoad.NumLoops - 1
                    Dim recordIndex As Integer = simpleCase.Records.New(InContourRecordType())
                    Dim record As RobotLoadRecordInContour = TryCast(simpleCase.Records.Get(recordIndex), RobotLoadRecordInContour)
                    If record IsNot Nothing Then SetContourLoad(loadIndex, record, areaLoad, loopIndex, geom)
                Next
            End If
        End Sub

        ''' <summary>
        ''' Every case is sent as a case of use; the self-weight record marks the dead load case
        ''' (SendOptions.DeadLoadCase) on its own.
        ''' </summary>
        ''' <summary>
        ''' The record type of a load on a contour, I_LRT_IN_CONTOUR of the analysis program's type
        ''' library, found by its name.
        ''' </summary>
        Private Function InContourRecordType() As IRobotLoadRecordType
            Return CType([Enum].Parse(GetType(IRobotLoadRecordType), "I_LRT_IN_CONTOUR"), IRobotLoadRecordType)
        End Function

        Private Function GetCaseNature(ByVal casePosition As Integer, ByVal exportedCase As LoadCase) As IRobotCaseNature
            Return IRobotCaseNature.I_CN_EXPLOATATION
        End Function

        Private Sub SetContourPosition(ByVal record As RobotLoadRecordInContour, ByVal position As Double)
            record.SetValue(ContourPositionValue, position)
        End Sub

        ''' <summary>
        ''' The end forces of the bars sent from Revit become point loads at the bar ends, one per
        ''' Revit load case whose number is a Robot case; earlier loads of this kind go first.
        ''' changed is set when a load was made.
        ''' </summary>
        Public Sub ExportReactions(ByVal barLabels As RobotLabelCollection, ByVal bars() As RobotBar, ByRef changed As Boolean)
            If bars Is Nothing OrElse ExchangeBridge.BarElementMap Is Nothing Then Exit Sub
            DeleteExportedPointLoads()

            Dim loadCases As New List(Of LoadCase)
            Dim collector As New FilteredElementCollector(SectionLoader.ActiveDocument)
            collector.WhereElementIsNotElementType()
            Dim vEnum As IEnumerator(Of Element) = collector.GetEnumerator
            While vEnum.MoveNext
                If TypeOf vEnum.Current Is LoadCase Then loadCases.Add(CType(vEnum.Current, LoadCase))
            End While

            Dim createdLoads As New ElementSet
            Dim i As Integer
            For i = 0 To UBound(bars)
                Dim bar As RobotBar = bars(i)
                If bar Is Nothing Then Continue For
                If Not ExchangeBridge.BarElementMap._forwardMap.Exists(bar.UniqueId) Then Continue For
                Dim instance As FamilyInstance = TryCast(SectionLoader.GetElement(New ElementId(CInt(ExchangeBridge.BarElementMap._forwardMap.Item(bar.UniqueId)))), FamilyInstance)
                If instance Is Nothing Then Continue For
                For Each revitCase As LoadCase In loadCases
                    If ExchangeBridge.CaseServer.Get(revitCase.Number) Is Nothing Then Continue For
                    CreatePointLoadsFromBarForces(instance, bar, 0, revitCase, revitCase.Number, createdLoads)
                    CreatePointLoadsFromBarForces(instance, bar, 1, revitCase, revitCase.Number, createdLoads)
                Next
            Next
            If createdLoads.Size > 0 Then changed = True
        End Sub

    End Module
End Namespace
