Option Compare Text

Imports RevitRobotExchange

Namespace RobotSectionMapping
    Partial Module SectionMapper

        ''' <summary>
        ''' Every label of the type goes into the mapping dialog.
        ''' </summary>
        Private Sub AddLabelsOfType(ByVal labelType As RobotOM.IRobotLabelType, ByVal isCable As Boolean)
            ' Without a names array for this label type there is nothing to add, so the dialog
            ' gets no entries from it.
            Dim names As RobotOM.IRobotNamesArray = ExchangeBridge.LabelServer.GetAvailableNames(labelType)
            If names Is Nothing Then Exit Sub
            Dim i As Integer
            ' The names array is 1-based, so the loop runs from 1 to Count; an empty array adds
            ' nothing.
            For i = 1 To names.Count
                Dim label As RobotOM.RobotLabel = ExchangeBridge.LabelServer.Get(labelType, names.Get(i))
                ' Names whose label cannot be fetched are skipped rather than ending the loop.
                If label IsNot Nothing Then AddLabelToMapper(label, isCable)
            Next
        End Sub

        ''' <summary>
        ''' A section whose shape is known: read from a database, defined by its dimensions, or
        ''' concrete.
        ''' </summary>
        Private Function IsSectionDataValid(ByVal sectionData As RobotOM.RobotBarSectionData) As Boolean
            If sectionData Is Nothing Then Return False
            ' A ShapeType of 0 counts as an unknown shape, but concrete sections pass whatever
            ' their shape type.
            Return sectionData.IsConcrete OrElse sectionData.ShapeType <> 0
        End Function

        ''' <summary>
        ''' The dimensions of a section defined by them go to the family symbol, in the parameter
        ''' names CreateSteelSection reads (feet): plain for a constant section, "Start"/"End" for a
        ''' tapered one. Concrete sections write b and h.
        ''' </summary>
        Public Sub ExportSectionParams(ByVal symbol As Autodesk.Revit.DB.FamilySymbol, ByVal sectionData As RobotOM.RobotBarSectionData)
            If symbol Is Nothing OrElse sectionData Is Nothing Then Exit Sub
            ' Concrete sections take h from value 0 and b from value 1 of the concrete data, and
            ' skip the shape table below.
            If sectionData.IsConcrete Then
                Dim concrete As Object = sectionData.Concrete
                REX.DRevit2Robot.SectionsCommon.SetSectionDimension(symbol, "h", concrete.GetValue(0) / ExchangeBridge.FeetToMeters)
                REX.DRevit2Robot.SectionsCommon.SetSectionDimension(symbol, "b", concrete.GetValue(1) / ExchangeBridge.FeetToMeters)
                Exit Sub
            End If
            ' A section without non-standard data, such as one read from a database, writes no
            ' parameters.
            If sectionData.NonstdCount < 1 Then Exit Sub
            Dim names() As String
            Dim values() As Integer
            ' The shape type picks the parameter names, and values(i) is the index of the value
            ' written to names(i). Shape types not listed write nothing.
            Select Case CInt(sectionData.ShapeType)
                Case 91, 94, 96, 97
                    names = New String() {"h", "b", "tf", "tw"} : values = New Integer() {0, 1, 2, 3}
                Case 102
                    names = New String() {"h", "b", "b1", "tf", "tw"} : values = New Integer() {0, 1, 2, 3, 4}
                Case 101
                    names = New String() {"d"} : values = New Integer() {0}
                Case 95
                    names = New String() {"h", "tw", "tf1", "tf2", "b1", "b2"} : values = New Integer() {0, 1, 2, 3, 4, 5}
                Case 93
                    names = New String() {"d", "t"} : values = New Integer() {0, 1}
                Case 92
                    names = New String() {"b", "h", "t"} : values = New Integer() {0, 1, 2}
                Case Else
                    Exit Sub
            End Select
            ' Only the first and last non-standard data are read, so any data between them is
            ' ignored. The end data exists only when there are at least two.
            Dim startData As Object = sectionData.GetNonstd(1)
            Dim endData As Object = Nothing
            If sectionData.NonstdCount > 1 Then endData = sectionData.GetNonstd(sectionData.NonstdCount)
            Dim i As Integer
            For i = 0 To names.Length - 1
                ' For example, shape 93 with one data set writes "d" and "t". With two or more, it
                ' writes "Start d", "End d", "Start t" and "End t".
                If endData Is Nothing Then
                    REX.DRevit2Robot.SectionsCommon.SetSectionDimension(symbol, names(i), startData.GetValue(values(i)) / ExchangeBridge.FeetToMeters)
                Else
                    REX.DRevit2Robot.SectionsCommon.SetSectionDimension(symbol, "Start " & names(i), startData.GetValue(values(i)) / ExchangeBridge.FeetToMeters)
                    REX.DRevit2Robot.SectionsCommon.SetSectionDimension(symbol, "End " & names(i), endData.GetValue(values(i)) / ExchangeBridge.FeetToMeters)
                End If
            Next
        End Sub

    End Module
End Namespace
