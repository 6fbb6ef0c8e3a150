Option Compare Text

Imports RobotOM

Namespace RebarDesignBridge
Partial Module ReinforcementBridge

    ''' <summary>
    ''' The component type (in the project's component manager) of each kind of RC template, as
    ''' CreateTemplate makes them.
    ''' </summary>
    Private Function GetComponentType(ByVal kind As ElementKind) As IRobotProjectComponentType
        Select Case kind
            Case ElementKind.Beam : Return IRobotProjectComponentType.I_PCT_RCBEAM
            Case ElementKind.Column : Return IRobotProjectComponentType.I_PCT_RCCOLUMN
            Case ElementKind.Foot : Return IRobotProjectComponentType.I_PCT_RCFOOT
            Case Else : Return CType(9, IRobotProjectComponentType)
        End Select
    End Function

    ''' <summary>
    ''' Reads the RC templates of the kind from the project, level by level, into the template
    ''' lists. A template named after its element (base name, a space, the number) lists that
    ''' number; other templates list none.
    ''' </summary>
    Private Sub LoadTemplates(ByVal kind As ElementKind)
        _templates.Clear()
        _templateLevels.Clear()
        _templateNumbers.Clear()
        _templateCounts.Clear()
        Dim manager As RobotProjectComponentMngr = RevitRobotExchange.ExchangeBridge.RobotApp.Project.ComponentMngr
        Dim baseName As String = GetTemplateBaseName(kind)
        Dim level As Integer
        For level = 1 To manager.LevelCount
            Dim levelName As String = manager.GetLevelName(level)
            Dim components As IRobotCollection = manager.Get(GetComponentType(kind), levelName)
            If components Is Nothing Then Continue For
            Dim i As Integer
            For i = 1 To components.Count
                Dim component As IRobotProjectComponent = CType(components.Get(i), IRobotProjectComponent)
                If component Is Nothing OrElse component.Data Is Nothing Then Continue For
                Dim numberList As String = ""
                Dim total As Integer = 0
                If component.Name.StartsWith(baseName & " ") Then
                    Dim number As Integer = CInt(Val(component.Name.Substring(baseName.Length + 1)))
                    If number > 0 Then
                        AppendNumber(numberList, number)
                        total = 1
                    End If
                End If
                If total = 0 Then Continue For
                _templates.Add(component)
                _templateLevels.Add(levelName)
                _templateCounts.Add(total)
                _templateNumbers.Add(numberList)
            Next
        Next
    End Sub

    ''' <summary>
    ''' The Revit element sent as the Robot element of that unique id; Nothing when none was.
    ''' </summary>
    Private Function GetElementByRobotId(ByVal robotId As Integer) As Autodesk.Revit.DB.Element
        Dim map As App.IdMapping.IdMap = RevitRobotExchange.ExchangeBridge.BarElementMap
        If map Is Nothing OrElse Not map._forwardMap.Exists(robotId) Then Return Nothing
        Return RevitSections.SectionLoader.GetElement(New Autodesk.Revit.DB.ElementId(CInt(map._forwardMap.Item(robotId))))
    End Function

    ''' <summary>
    ''' For an element without a level: the level of its host, else of its level parameter; the
    ''' name stays as given when none is found.
    ''' </summary>
    Private Sub FindLevelName(ByVal revitElement As Autodesk.Revit.DB.Element, ByRef levelName As String)
        Dim level As Autodesk.Revit.DB.Level = Nothing
        Dim instance As Autodesk.Revit.DB.FamilyInstance = TryCast(revitElement, Autodesk.Revit.DB.FamilyInstance)
        If instance IsNot Nothing AndAlso instance.Host IsNot Nothing Then level = instance.Host.Level
        If level Is Nothing Then level = RevitSections.SectionLoader.GetParameterLevel(revitElement, Autodesk.Revit.DB.BuiltInParameter.INSTANCE_REFERENCE_LEVEL_PARAM)
        If level Is Nothing Then level = RevitSections.SectionLoader.GetParameterLevel(revitElement, Autodesk.Revit.DB.BuiltInParameter.FAMILY_BASE_LEVEL_PARAM)
        If level IsNot Nothing Then levelName = level.Name
    End Sub

End Module
End Namespace
