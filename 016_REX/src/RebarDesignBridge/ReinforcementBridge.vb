' Links Revit structural elements (columns, beams, footings, slabs) with Robot reinforced-concrete
' components through one reinforcement-designer extension per element kind. InitializeState must
' run first, since it creates the designers and empties the id arrays that the export path reads.
' ProcessAllKinds and ExportAllKinds each run only when the cached Robot version number exceeds
' 22, and each walks the four kinds in the same order. Both paths keep four module-level
' collections in step as parallel, 1-based lists of templates, levels, number strings and counts.
' The Is*Reinforced functions ask the same designers whether a single element already carries
' reinforcement.
Option Compare Text

Imports Autodesk.Revit.DB
Imports Autodesk.Revit.DB.Structure
Imports RobotOM
Imports Autodesk.Revit.DB.ExtensibleStorage
Imports REX.DRevit2Robot
Imports REX.Common

Namespace RebarDesignBridge
Partial Module ReinforcementBridge

    Public Enum ElementKind
        Column
        Beam
        Foot
        Slab
    End Enum

    ''' <summary>
    ''' Element ids per kind, filled position by position with the matching Robot numbers below;
    ''' entry i of an id array pairs with entry i of the same kind's number array.
    ''' </summary>
    Public _columnIds() As ElementId
    Public _beamIds() As ElementId
    Public _footIds() As ElementId
    Public _slabIds() As ElementId

    Public _columnNumbers() As Integer
    Public _beamNumbers() As Integer
    Public _footNumbers() As Integer
    Public _slabNumbers() As Integer
    ''' <summary>
    ''' The counts, not the array lengths, say how many leading entries are valid: InitializeState
    ''' leaves each array with one slot and a count of zero.
    ''' </summary>
    Public _columnCount As Integer
    Public _beamCount As Integer
    Public _footCount As Integer
    Public _slabCount As Integer

    ''' <summary>
    ''' One designer per kind, so each kind keeps its own extension instance, created lazily by
    ''' EnsureDesigner.
    ''' </summary>
    Private _beamDesigner As REX.DRevit2Robot.REXReinforcementDesignerCreator
    Private _columnDesigner As REX.DRevit2Robot.REXReinforcementDesignerCreator
    Private _footDesigner As REX.DRevit2Robot.REXReinforcementDesignerCreator
    Private _slabDesigner As REX.DRevit2Robot.REXReinforcementDesignerCreator

    Private _templates As New Collection ' imported beams, columns, foots, slabs from RC – template
    Private _templateLevels As New Collection ' level names of templates
    ''' <summary>
    ''' Entry p holds the Robot numbers of template p as one space-separated string, for example "12
    ''' 15", which FindTemplate and ImportFromTemplates parse back into integers.
    ''' </summary>
    Private _templateNumbers As New Collection ' list of bar/node numbers
    Private _templateCounts As New Collection ' count of bar/node numbers in template
    ''' <summary>
    ''' Overwritten with the name of whichever template was last matched, created or imported.
    ''' </summary>
    Private _currentTemplateName As String = ""

    ''' <summary>
    ''' Resets all per-kind lists and replaces the designers, so it must run before any import,
    ''' export or reinforcement check, and it drops any extensions created earlier without freeing
    ''' them.
    ''' </summary>
    Public Sub InitializeState()
        ReDim _columnIds(0)
        ReDim _beamIds(0)
        ReDim _footIds(0)
        ReDim _slabIds(0)

        ReDim _columnNumbers(0)
        ReDim _beamNumbers(0)
        ReDim _footNumbers(0)
        ReDim _slabNumbers(0)
        _columnCount = 0
        _beamCount = 0
        _footCount = 0
        _slabCount = 0

        _beamDesigner = New REXReinforcementDesignerCreator
        _columnDesigner = New REXReinforcementDesignerCreator
        _footDesigner = New REXReinforcementDesignerCreator
        _slabDesigner = New REXReinforcementDesignerCreator
    End Sub

    ''' <summary>
    ''' Frees the extension of each of the four designers; it expects InitializeState to have
    ''' created them.
    ''' </summary>
    Public Sub ReleaseDesigners()

        _beamDesigner.FreeExtension()
        _columnDesigner.FreeExtension()
        _footDesigner.FreeExtension()
        _slabDesigner.FreeExtension()

    End Sub

    ''' <summary>
    ''' The changed flag is only ever set to True here, never cleared, so the caller decides its
    ''' starting value.
    ''' </summary>
    Public Sub ProcessAllKinds(ByRef changed As Boolean)
        'import from template

        If RobotVersionChecks.RobotVersionCache.GetVersionNumber() > 22 Then
            ImportFromTemplates(ElementKind.Foot, changed)
            ImportFromTemplates(ElementKind.Column, changed)
            ImportFromTemplates(ElementKind.Beam, changed)
            ImportFromTemplates(ElementKind.Slab, changed)
        End If
    End Sub

    ''' <summary>
    ''' Each kind is exported with its own ids, numbers and count, so a kind with a count of zero is
    ''' skipped inside ExportToTemplates.
    ''' </summary>
    Public Sub ExportAllKinds()
        'export to template

        If RobotVersionChecks.RobotVersionCache.GetVersionNumber() > 22 Then
            ExportToTemplates(ElementKind.Foot, _footIds, _footNumbers, _footCount)
            ExportToTemplates(ElementKind.Column, _columnIds, _columnNumbers, _columnCount)
            ExportToTemplates(ElementKind.Beam, _beamIds, _beamNumbers, _beamCount)
            ExportToTemplates(ElementKind.Slab, _slabIds, _slabNumbers, _slabCount)

        End If
    End Sub

    ''' <summary>
    ''' Maps a kind to its designer field; a value outside the four kinds gives Nothing.
    ''' </summary>
    Private Function GetDesigner(ByVal kind As ElementKind) As REX.DRevit2Robot.REXReinforcementDesignerCreator

        Dim designer As REX.DRevit2Robot.REXReinforcementDesignerCreator = Nothing

        If kind = ElementKind.Beam Then
            designer = _beamDesigner
        ElseIf kind = ElementKind.Column Then
            designer = _columnDesigner
        ElseIf kind = ElementKind.Foot Then
            designer = _footDesigner
        ElseIf kind = ElementKind.Slab Then
            designer = _slabDesigner
        End If

        GetDesigner = designer

    End Function

    Private Sub SetDesigner(ByVal designer As REX.DRevit2Robot.REXReinforcementDesignerCreator, ByVal kind As ElementKind)

        If kind = ElementKind.Beam Then
            _beamDesigner = designer
        ElseIf kind = ElementKind.Column Then
            _columnDesigner = designer
        ElseIf kind = ElementKind.Foot Then
            _footDesigner = designer
        ElseIf kind = ElementKind.Slab Then
            _slabDesigner = designer
        End If

    End Sub

    ''' <summary>
    ''' Creates the designer's extension only once, when its reinforcement-design interface is still
    ''' missing; the progress state is saved and restored around creation so the extension cannot
    ''' disturb the caller's progress display.
    ''' </summary>
    Private Sub EnsureDesigner(ByVal kind As ElementKind)
        Dim designer As REX.DRevit2Robot.REXReinforcementDesignerCreator = GetDesigner(kind)
        If designer.ExtensionCreator.iRnfDesign Is Nothing Then
            ProgressState.ProgressContext.SaveProgressState()
            designer.CreateExtension()
            ProgressState.ProgressContext.RestoreProgressState()
        End If
    End Sub

    ''' <summary>
    ''' Returns False at once when reinforcement exchange is turned off in the common options or the
    ''' section loader rejects the element; otherwise it asks the designer about the element's
    ''' integer id, runs the extension command and reads back the operation status.
    ''' </summary>
    Private Function IsElementReinforced(ByVal revitElement As Element, ByVal kind As ElementKind) As Boolean
        Dim result As Boolean = False
        If RevitRobotExchange.ExchangeBridge.CommonOptions.Reinforcement = False Then
            Return result
        End If
        If RevitSections.SectionLoader.IsReinforcedElement(revitElement) = False Then
            Return result
        End If
        Dim designer As REX.DRevit2Robot.REXReinforcementDesignerCreator = GetDesigner(kind)
        If designer.ExtensionCreator.iRnfDesign Is Nothing Then
            EnsureDesigner(kind)
        End If
        ' EnsureDesigner works on the same designer object fetched above, so this check sees the
        ' newly created interface, and it still guards against creation having failed.
        If Not designer.ExtensionCreator.iRnfDesign Is Nothing Then
            ProgressState.ProgressContext.SaveProgressState()
            designer.ExtensionCreator.iRnfDesign.IsElementWithRexReinf(revitElement.Id.IntegerValue)
            REXController.CommandRun(designer.AppInst.Extension)
            If designer.ExtensionCreator.iRnfDesign.GetOperationStatus = True Then
                result = True
            End If
            ProgressState.ProgressContext.RestoreProgressState()
        End If
        IsElementReinforced = result
    End Function

    ''' <summary>
    ''' The four Is*Reinforced wrappers differ only in the kind passed on, and all return False for
    ''' Robot versions of 22 or lower.
    ''' </summary>
    Public Function IsBeamReinforced(ByVal instance As FamilyInstance) As Boolean
        Dim result As Boolean = False
        If RobotVersionChecks.RobotVersionCache.GetVersionNumber() > 22 Then
            result = IsElementReinforced(instance, ElementKind.Beam)
        End If
        IsBeamReinforced = result
    End Function

    Public Function IsColumnReinforced(ByVal instance As FamilyInstance) As Boolean
        Dim result As Boolean = False
        If RobotVersionChecks.RobotVersionCache.GetVersionNumber() > 22 Then
            result = IsElementReinforced(instance, ElementKind.Column)
        End If
        IsColumnReinforced = result
    End Function

    Public Function IsFootReinforced(ByVal instance As FamilyInstance) As Boolean
        Dim result As Boolean = False
        If RobotVersionChecks.RobotVersionCache.GetVersionNumber() > 22 Then
            result = IsElementReinforced(instance, ElementKind.Foot)
        End If
        IsFootReinforced = result
    End Function

    Public Function IsSlabReinforced(ByVal slabFloor As Floor) As Boolean
        Dim result As Boolean = False
        If RobotVersionChecks.RobotVersionCache.GetVersionNumber() > 22 Then
            result = IsElementReinforced(slabFloor, ElementKind.Slab)
        End If
        IsSlabReinforced = result
    End Function

    ''' <summary>
    ''' For each template, every Robot number it lists is resolved to a Revit element, and the
    ''' template's data is imported into that element through the kind's designer.
    ''' </summary>
    Private Sub ImportFromTemplates(ByVal kind As ElementKind, ByRef changed As Boolean)

        'template
        LoadTemplates(kind)
        Dim beam As bbm.IRCBeam = Nothing
        Dim column As bcl.IRCColumn = Nothing
        Dim foot As bsf.IRCFoot = Nothing
        Dim slab As bsla.IRCSlab = Nothing

        ' Progress steps count templates, not elements, so a template with several numbers reports
        ' one step number for each of them.
        ProgressState.ProgressContext.SetStepCount(_templates.Count)
        For p As Integer = 1 To _templates.Count

            Dim count As Integer = CInt(_templateCounts(p))
            Dim numberText As String = CStr(_templateNumbers(p))
            Dim parts As String() = numberText.Split(" "c)

            'numbers from template group
            Dim numbers = From i As String In parts Select Convert.ToInt32(i)

            For Each number As Integer In numbers

                Dim bar As RobotOM.RobotBar = Nothing
                Dim node As RobotOM.RobotNode = Nothing
                Dim obj As RobotOM.RobotObjObject = Nothing

                ' Beams and columns are looked up among Robot bars, footings among nodes and slabs
                ' among objects, so exactly one of the three variables can be set for a given
                ' kind.
                If kind = ElementKind.Beam Or kind = ElementKind.Column Then
                    bar = CType(CType(RevitRobotExchange.ExchangeBridge.BarServer, RobotOM.IRobotBarServer).Get(number), RobotOM.RobotBar)
                End If
                If kind = ElementKind.Foot Then
                    node = CType(CType(RevitRobotExchange.ExchangeBridge.NodeServer, RobotOM.IRobotNodeServer).Get(number), RobotOM.RobotNode)
                End If
                If kind = ElementKind.Slab Then
                    obj = CType(CType(RevitRobotExchange.ExchangeBridge.ObjectServer, RobotOM.IRobotObjObjectServer).Get(number), RobotOM.RobotObjObject)
                End If

                If Not bar Is Nothing Or Not node Is Nothing Or Not obj Is Nothing Then

                    Dim id As Integer = 0
                    If Not bar Is Nothing Then
                        id = bar.UniqueId
                    ElseIf Not node Is Nothing Then
                        id = node.UniqueId
                    Else
                        id = obj.UniqueId
                    End If

                    Dim revitElement As Autodesk.Revit.DB.Element = Nothing

                    ' Bars and objects are matched back to Revit by their Robot unique id, while
                    ' footings are resolved from the node itself through the exchange bridge.
                    If kind = ElementKind.Beam Or kind = ElementKind.Column Then
                        revitElement = GetElementByRobotId(id)
                    End If

                    If kind = ElementKind.Foot Then
                        revitElement = RevitRobotExchange.ExchangeBridge.GetNodeElement(RevitSections.SectionLoader.ActiveDocument.Create, node)
                    End If
                    If kind = ElementKind.Slab Then
                        revitElement = GetElementByRobotId(id)
                    End If
                    ' The current element is set before the null check because LogErrors and
                    ' CreateTemplate attribute their messages to it.
                    RevitRobotExchange.ExchangeBridge.CurrentElement = revitElement
                    If Not revitElement Is Nothing Then

                        ProgressState.ProgressContext.ReportStep(Localization.LocalizedStrings.ProgRCElem() & ": " & Format(p, "") & "/" & Format(_templates.Count, "") & " - " & revitElement.Category.Name, revitElement.Id.IntegerValue, True)

                        beam = Nothing
                        column = Nothing
                        foot = Nothing

                        Dim bName As String = ""

                        Dim bResult As Boolean = False

                        ' The template's Data is cast to the kind's interface and handed to the
                        ' designer with the Revit element id; bResult records that an import was
                        ' queued so the command runs only in that case.
                        If kind = ElementKind.Beam Then

                            beam = CType(_templates.Item(p).Data, bbm.IRCBeam)
                            If Not beam Is Nothing Then
                                EnsureDesigner(ElementKind.Beam)
                                _beamDesigner.ExtensionCreator.iRnfDesign.ImportFromRSA2RST(revitElement.Id.IntegerValue, beam)
                                bResult = True
                                _currentTemplateName = beam.Name
                            End If

                        ElseIf kind = ElementKind.Column Then

                            column = CType(_templates.Item(p).Data, bcl.IRCColumn)
                            If Not column Is Nothing Then
                                EnsureDesigner(ElementKind.Column)
                                _columnDesigner.ExtensionCreator.iRnfDesign.ImportFromRSA2RST(revitElement.Id.IntegerValue, column)
                                bResult = True
                                _currentTemplateName = column.Name
                            End If

                        ElseIf kind = ElementKind.Slab Then

                            slab = CType(_templates.Item(p).Data, bsla.IRCSlab)
                            If Not slab Is Nothing Then
                                EnsureDesigner(ElementKind.Slab)
                                _slabDesigner.ExtensionCreator.iRnfDesign.ImportFromRSA2RST(revitElement.Id.IntegerValue, slab)
                                bResult = True
                                _currentTemplateName = slab.Name
                            End If

                        ElseIf kind = ElementKind.Foot Then

                            foot = CType(_templates.Item(p).Data, bsf.IRCFoot)
                            If Not foot Is Nothing Then
                                EnsureDesigner(ElementKind.Foot)
                                _footDesigner.ExtensionCreator.iRnfDesign.ImportFromRSA2RST(revitElement.Id.IntegerValue, foot)
                                bResult = True
                                _currentTemplateName = foot.Name
                            End If

                        End If

                        ' The designer command performs the queued import; a True status marks the
                        ' model as changed, and any error messages the designer reports are then
                        ' logged against the current element.
                        If bResult = True Then

                            ProgressState.ProgressContext.SaveProgressState()
                            REXController.CommandRun(GetDesigner(kind).AppInst.Extension)
                            If GetDesigner(kind).ExtensionCreator.iRnfDesign.GetOperationStatus().Equals(True) Then
                                changed = True
                            End If
                            ProgressState.ProgressContext.RestoreProgressState()
                            LogErrors(kind)
                        End If

                    End If

                End If

            Next

        Next

    End Sub

    ''' <summary>
    ''' Exports element i of the given arrays to a one-number template, reusing a template whose
    ''' number list is exactly that element's number and otherwise creating a new one.
    ''' </summary>
    Private Sub ExportToTemplates(ByVal kind As ElementKind, ByVal ids() As ElementId, ByVal numbers() As Integer, ByVal count As Integer)

        If count = 0 Then
            Return
        End If

        LoadTemplates(kind)
        ProgressState.ProgressContext.SetStepCount(count)
        Dim elements As New Collection
        Dim i As Integer
        Dim revitElement As Autodesk.Revit.DB.Element
        Dim elementNumbers As New Collection
        Dim templateIndex As Integer

        For i = 0 To count - 1

            revitElement = RevitSections.SectionLoader.ActiveDocument.Element(ids(i))
            RevitRobotExchange.ExchangeBridge.CurrentElement = revitElement

            ProgressState.ProgressContext.ReportStep(Localization.LocalizedStrings.ProgRCElem() & ": " & Format(i + 1, "") & "/" & Format(count, "") & " - " & revitElement.Category.Name, revitElement.Id.IntegerValue, True)
            '
            elements.Clear()
            elementNumbers.Clear()
            elements.Add(revitElement)
            ' The number is stored with its own text as key, because FindTemplate tests membership
            ' by key.
            elementNumbers.Add(numbers(i), CStr(numbers(i)))
            '

            templateIndex = FindTemplate(elementNumbers, _templateNumbers, _templateCounts)
            ' isLoaded is captured before a new template may be created below, since the two cases
            ' store their template differently in _templates.
            Dim isLoaded As Boolean = templateIndex > 0
            If templateIndex <= 0 Then
                ' A new template is named from the localized base name plus the number, for
                ' example base name and number 12 give the base name followed by " 12".
                Dim templateName As String = GetTemplateBaseName(kind)
                If elementNumbers.Count > 0 Then
                    templateName = templateName & " " & elementNumbers(1).ToString
                End If

                ' The level defaults to the project's standard level name and is replaced by the
                ' element's own level, or by whatever FindLevelName yields when the element has
                ' none.
                Dim levelName As String = RevitRobotExchange.ExchangeBridge.RobotApp.Project.ComponentMngr.StdLevelName

                If (revitElement.Level Is Nothing) = False Then
                    levelName = revitElement.Level.Name
                Else
                    FindLevelName(revitElement, levelName)
                End If

                _currentTemplateName = templateName
                templateIndex = CreateTemplate(kind, templateName, levelName, elementNumbers)
            End If

            If templateIndex > 0 Then

                ProgressState.ProgressContext.SaveProgressState()
                ' Entries appended by CreateTemplate already hold the component data, while a
                ' matched entry is read through its Data property.
                Dim template As Object = _templates.Item(templateIndex)
                If isLoaded Then
                    template = _templates.Item(templateIndex).Data
                End If

                ' The export is queued with the element id and the template, then carried out by
                ' the command run that follows.
                GetDesigner(kind).ExtensionCreator.iRnfDesign.ExportFromRST2RSA(revitElement.Id.IntegerValue, template, False)

                REXController.CommandRun(GetDesigner(kind).AppInst.Extension)

                ' each modifying operation must be followed by data save

                If kind = ElementKind.Beam Then
                    Dim beam As bbm.IRCBeam = CType(template, bbm.IRCBeam)
                    If Not beam Is Nothing Then
                        beam.Save()
                    End If

                ElseIf kind = ElementKind.Column Then
                    Dim column As bcl.IRCColumn = CType(template, bcl.IRCColumn)
                    If Not column Is Nothing Then
                        column.Save()
                    End If
                ElseIf kind = ElementKind.Foot Then
                    Dim foot As bsf.IRCFoot = CType(template, bsf.IRCFoot)
                    If Not foot Is Nothing Then
                        foot.Save()
                    End If
                ElseIf kind = ElementKind.Slab Then
                    Dim slab As bsla.IRCSlab = CType(template, bsla.IRCSlab)
                    If Not slab Is Nothing Then
                        slab.Save()
                    End If
                End If

                ProgressState.ProgressContext.RestoreProgressState()
                LogErrors(kind)
            End If

        Next
        ' Resets the step count once all elements are processed.
        ProgressState.ProgressContext.SetStepCount(0)

    End Sub

    ''' <summary>
    ''' Creates a Robot component of the kind's type on the given level, fills it from the listed
    ''' bar, node or object numbers and appends it to the template collections; returns its new
    ''' 1-based index, or 0 when anything fails.
    ''' </summary>
    Private Function CreateTemplate(ByVal kind As ElementKind, ByVal name As String, ByVal levelName As String, ByVal numbers As Collection) As Integer

        Dim created As Boolean
        Dim result As Integer = 0
        Dim data As Object = Nothing
        If kind = ElementKind.Beam Then
            data = RevitRobotExchange.ExchangeBridge.RobotApp.Project.ComponentMngr.Create(IRobotProjectComponentType.I_PCT_RCBEAM, name, levelName).Data
        ElseIf kind = ElementKind.Column Then
            data = RevitRobotExchange.ExchangeBridge.RobotApp.Project.ComponentMngr.Create(IRobotProjectComponentType.I_PCT_RCCOLUMN, name, levelName).Data
        ElseIf kind = ElementKind.Foot Then
            data = RevitRobotExchange.ExchangeBridge.RobotApp.Project.ComponentMngr.Create(IRobotProjectComponentType.I_PCT_RCFOOT, name, levelName).Data
        ElseIf kind = ElementKind.Slab Then
            data = RevitRobotExchange.ExchangeBridge.RobotApp.Project.ComponentMngr.Create(CType(9, IRobotProjectComponentType), name, levelName).Data
        End If

        created = False
        Dim n As Integer
        Dim numberList As String
        ' created separates "no component returned" from "component returned but could not be
        ' filled", which selects the warning text below.
        If Not data Is Nothing Then
            created = True
            Dim total As Integer = numbers.Count

            ' numberList starts as Nothing, which compares equal to "" here, so numbers 12 and 15
            ' give "12 15" with no leading space.
            For n = 1 To total
                AppendNumber(numberList, CInt(numbers(n)))
            Next
            '
            If kind = ElementKind.Beam Then

                Dim beam As bbm.IRCBeam = CType(data, bbm.IRCBeam)
                ' Save still runs when filling fails; data is cleared so the template is not
                ' registered.
                If Not beam.CreateFromBars(numberList) Then
                    data = Nothing
                End If
                beam.Save()

            ElseIf kind = ElementKind.Column Then

                Dim column As bcl.IRCColumn = CType(data, bcl.IRCColumn)
                If Not column.CreateFromBars(numberList) Then
                    data = Nothing
                End If
                column.Save()

            ElseIf kind = ElementKind.Foot Then

                Dim foot As bsf.IRCFoot = CType(data, bsf.IRCFoot)
                If Not foot.CreateFromNodes(numberList) Then
                    data = Nothing
                End If
                foot.Save()

            ElseIf kind = ElementKind.Slab Then

                Dim slab As bsla.IRCSlab = CType(data, bsla.IRCSlab)
                If Not slab.CreateFromObjects(numberList) Then
                    data = Nothing
                End If
                slab.Save()

            Else
                data = Nothing
            End If
            ' All four collections are appended together so one index p refers to the same
            ' template in each of them.
            If Not data Is Nothing Then
                _templates.Add(data)
                _templateLevels.Add(levelName)
                _templateCounts.Add(total)
                _templateNumbers.Add(numberList)
                result = _templates.Count
            End If
        End If

        If data Is Nothing Then

            '
            If created = True Then
                ' Both warnings use the current element's id, so the caller must set
                ' CurrentElement before calling.
                RevitRobotExchange.ExchangeBridge.ErrorLog.AddMessage(String.Format(Localization.LocalizedStrings.WarnRCProjectdNotCreatedAlt(), name), RevitRobotExchange.ExchangeBridge.CurrentElement.Id.IntegerValue)
            Else
                RevitRobotExchange.ExchangeBridge.ErrorLog.AddMessage(String.Format(Localization.LocalizedStrings.WarnRCProjectdNotCreated(), name), RevitRobotExchange.ExchangeBridge.CurrentElement.Id.IntegerValue)
            End If
        End If
        '
        CreateTemplate = result

    End Function

    ''' <summary>
    ''' Returns the 1-based index of the first template whose count equals the number of keys in
    ''' numbers and whose every listed number is a key there, or 0 when none matches.
    ''' </summary>
    Private Function FindTemplate(ByVal numbers As Collection, ByVal templateNumbers As Collection, ByVal templateCounts As Collection) As Integer
        Dim result As Integer = 0
        ' count o - do vyhledani
        Dim h As Integer
        Dim numberCount As Object
        Dim position As Integer
        Dim spaceIndex As Integer
        Dim number As Integer
        Dim found As Collection = New Collection

        numberCount = numbers.Count
        For h = 1 To templateNumbers.Count
            ' Counts are compared first, so only templates of the same size are parsed.
            If templateCounts.Item(h) = numberCount Then
                found.Clear()
                Dim text As String = CStr(templateNumbers.Item(h))
                Dim textLength As Integer = Len(text)

                position = 1
                ' Walks the space-separated list. For "12 15" with keys "12" and "15": the space
                ' is at 3, so Mid reads "12"; the scan resumes at 4, finds no space and uses 6, so
                ' Mid reads "15"; 7 exceeds the length 5, so the loop ends with spaceIndex 6,
                ' which counts as a match.
                Do
                    spaceIndex = InStr(position, text, " ", CompareMethod.Text)
                    If spaceIndex <= 0 Then
                        spaceIndex = textLength + 1
                    End If
                    number = CInt(Val(Mid(text, position, spaceIndex - position)))
                    ' A number that is not a key sets spaceIndex to 0, the marker the check after
                    ' the loop reads as a mismatch.
                    If numbers.Contains(CStr(number)) = False Then
                        ' number nesouhlasi
                        spaceIndex = 0
                        Exit Do
                    End If

                    If spaceIndex + 1 > textLength Then
                        ' end of line
                        Exit Do
                    End If
                    position = spaceIndex + 1
                Loop

                If spaceIndex > 0 Then

                    _currentTemplateName = CStr(_templates.Item(h).Data.Name)
                    result = h

                    Exit For

                End If
            End If
        Next
        FindTemplate = result
    End Function

    ''' <summary>
    ''' Appends a number's trimmed text, inserting a single space only when text is not empty.
    ''' </summary>
    Private Sub AppendNumber(ByRef text As String, ByVal number As Integer)
        If Not text = "" Then
            text = text & " "
        End If

        text = text & Trim(Str(number))
    End Sub

    ''' <summary>
    ''' Gives the localized base name of a new template; a kind outside the four gives an empty
    ''' string.
    ''' </summary>
    Private Function GetTemplateBaseName(ByVal kind As ElementKind) As String
        Dim result As String = ""
        If kind = ElementKind.Column Then
            result = Localization.LocalizedStrings.RCColumnProjectName()
        ElseIf kind = ElementKind.Beam Then
            result = Localization.LocalizedStrings.RCBeamProjectName()
        ElseIf kind = ElementKind.Foot Then
            result = Localization.LocalizedStrings.RCFootProjectName()
        ElseIf kind = ElementKind.Slab Then
            result = Localization.LocalizedStrings.RCSlabProjectName()
        End If

        GetTemplateBaseName = result
    End Function

    ''' <summary>
    ''' Logs only when the designer's last operation failed, adding each message that is not blank
    ''' against the current element's id.
    ''' </summary>
    Private Sub LogErrors(ByVal kind As ElementKind)
        Dim messages As List(Of String)
        Dim message As String

        If GetDesigner(kind).ExtensionCreator.iRnfDesign.GetOperationStatus().Equals(False) Then

            messages = GetDesigner(kind).ExtensionCreator.iRnfDesign.GetErrorMessages()

            If messages.Count > 0 Then
                For Each message In messages
                    If Not Trim(message) = "" Then
                        RevitRobotExchange.ExchangeBridge.ErrorLog.AddMessage(message, RevitRobotExchange.ExchangeBridge.CurrentElement.Id.IntegerValue)
                    End If
                Next
            End If
        End If

    End Sub

End Module
End Namespace
