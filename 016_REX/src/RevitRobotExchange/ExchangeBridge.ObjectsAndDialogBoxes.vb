' Converts Robot model data into Revit elements and keeps the module-level bookkeeping that the
' import relies on. Single-part meshed Robot objects become floors or walls, and support nodes
' become boundary conditions or footings. Footings are recorded in parallel arrays so that later
' nodes can be matched to them by position. BarCount carries the highest Robot number seen, which
' is used when numbering elements. The remaining routines redraw the Robot view, gather the Revit
' elements to export, and answer Revit dialogs automatically so the run is not blocked. String
' comparisons here are case-insensitive because of Option Compare Text.
Option Compare Text

Imports Autodesk.Revit.DB
Imports REX.DRevit2Robot.clBarPropertiesEx


Imports Autodesk.Revit.DB.Structure
Imports Autodesk.Revit.ApplicationServices
Imports REX.AutodeskRevitCommon

Imports REX.DRevit2Robot
Imports Autodesk.Revit.UI.Events
Imports REX.Foundation
Imports REX.Foundation.Geometry

Namespace RevitRobotExchange
    Partial Module ExchangeBridge

        '~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~
        '' Global objects, used in different modules in the project
        '~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~

        ''======================================================================================
        'internal class for element filtering

        '~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~
        '' Global constants
        '~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~

#Region "Techological functions"

        ''' <summary>
        ''' Builds at most one Revit element from a Robot object and updates the caller's counters.
        ''' nCreated and nProgress grow only when an element is produced. nCurrent and nTotal are
        ''' used only in progress and log text. Openings are considered only when nCreateOpenings is
        ''' nonzero and the object is not meshed.
        ''' </summary>
        Public Sub CreateElementsFromObject(ByVal doc As Autodesk.Revit.Creation.Document, ByVal skipIdParameters As Boolean, ByVal robotObj As RobotOM.RobotObjObject, ByRef nCreated As Integer, ByRef nProgress As Integer, ByVal nCurrent As Integer, ByVal nTotal As Integer, Optional ByVal nCreateOpenings As Integer = 0)

            Dim bProgressShown As Boolean = False
            Dim mainPart As RobotOM.RobotObjPartMain
            Dim newElement As Autodesk.Revit.DB.Element
            Dim bFloorWarning As Boolean
            Dim bValid As Boolean
            Dim bIsOpening As Boolean
            Dim bWallWarning As Boolean
            Dim sLabelName As String
            Dim contour As Autodesk.Revit.DB.CurveArray = Nothing
            Dim thickness As Double
            Dim height As Double
            Dim baseZ As Double
            Dim topOffset As Double
            Dim baseOffset As Double
            Dim newFloor As Autodesk.Revit.DB.Floor
            Dim newWall As Autodesk.Revit.DB.Wall
            Dim openingContour As Autodesk.Revit.DB.CurveArray = Nothing
            Dim openingBase As Double
            Dim openingHeight As Double

            ' Objects made of several parts are skipped, but they still advance the progress bar
            ' through the check at the end of the method.
            If robotObj.PartsCount = 1 Then
                mainPart = robotObj.Main
                If mainPart IsNot Nothing Then
                    newElement = Nothing
                    bValid = True
                    bWallWarning = False
                    bFloorWarning = False
                    bIsOpening = False
                    Dim newOpening As Autodesk.Revit.DB.Opening

                    ' A meshed object needs a thickness label. Without one it is marked invalid,
                    ' so no log entry is written for it.
                    If mainPart.Attribs.Meshed <> 0 Then
                        sLabelName = GetThicknessLabelName(mainPart.Attribs)
                        If Trim(sLabelName) <> "" Then
                            thickness = GetThicknessByLabel(sLabelName)
                            ' The floor contour is tried before the wall contour, so an object
                            ' that fits both becomes a floor.
                            If GetFloorContour(robotObj, mainPart, contour) Then
                                ' Makes sure a level exists at the elevation of the first contour
                                ' curve's end point, scaled by FeetToMeters, before the floor is
                                ' placed.
                                LevelSync.LevelTable.EnsureLevel("", contour(0).EndPoint(0).Z * FeetToMeters, doc)
                                ProgressState.ProgressContext.ReportProgress(Localization.LocalizedStrings.ProgCreateElem() & ": " & Format(nProgress + 1, "") & " (" & Localization.LocalizedStrings.RMObjectNumber() & " " & Trim(Format(robotObj.Number, "")) & "). " & Localization.LocalizedStrings.Item() & " " & Trim(Format(nCurrent, "")) & "/" & Trim(Format(nTotal, "")) & " - " & Localization.LocalizedStrings.Floor() & " - " & sLabelName, 0, False)
                                bProgressShown = True
                                newFloor = RevitSections.SectionLoader.CreateFloor(doc, contour, thickness, sLabelName)
                                newElement = newFloor
                                If newFloor IsNot Nothing Then
                                    RevitFamilyTools.RevitFamilyUtils.AddToSelection(newFloor)
                                    If Not skipIdParameters Then
                                        RevitParameters.SetIDParameters(newElement, robotObj.Number, robotObj.UniqueId)
                                    End If
                                    ErrorLog.SetContext(Localization.LocalizedStrings.ProgCreateElem() & ": " & Format(nProgress + 1, "") & " (" & Localization.LocalizedStrings.RMObjectNumber() & " " & Trim(Format(robotObj.Number, "")) & "). " & Localization.LocalizedStrings.Item() & " " & Trim(Format(nCurrent, "")) & "/" & Trim(Format(nTotal, "")) & " - " & Localization.LocalizedStrings.Floor() & " - " & sLabelName, newElement.Id.IntegerValue)
                                End If
                            ElseIf GetWallContour(robotObj, mainPart, contour, baseZ, height, baseOffset, topOffset) Then
                                ' A wall needs a level at its base and another at base plus
                                ' height. For example, baseZ 3 and height 4 ensure levels at 3 and
                                ' 7, each scaled by FeetToMeters.
                                LevelSync.LevelTable.EnsureLevel("", baseZ * FeetToMeters, doc)
                                LevelSync.LevelTable.EnsureLevel("", (baseZ + height) * FeetToMeters, doc)
                                ProgressState.ProgressContext.ReportProgress(Localization.LocalizedStrings.ProgCreateElem() & ": " & Format(nProgress + 1, "") & " (" & Localization.LocalizedStrings.RMObjectNumber() & " " & Trim(Format(robotObj.Number, "")) & "). " & Localization.LocalizedStrings.Item() & " " & Trim(Format(nCurrent, "")) & "/" & Trim(Format(nTotal, "")) & " - " & Localization.LocalizedStrings.Wall() & " - " & sLabelName, 0, False)
                                bProgressShown = True
                                newWall = RevitSections.SectionLoader.CreateWall(doc, contour, baseZ, height, baseOffset, topOffset, thickness, sLabelName)
                                newElement = newWall
                                If newWall IsNot Nothing Then
                                    RevitFamilyTools.RevitFamilyUtils.AddToSelection(newWall)
                                    If Not skipIdParameters Then
                                        RevitParameters.SetIDParameters(newElement, robotObj.Number, robotObj.UniqueId)
                                    End If
                                    ErrorLog.SetContext(Localization.LocalizedStrings.ProgCreateElem() & ": " & Format(nProgress + 1, "") & " (" & Localization.LocalizedStrings.RMObjectNumber() & " " & Trim(Format(robotObj.Number, "")) & "). " & Localization.LocalizedStrings.Item() & " " & Trim(Format(nCurrent, "")) & "/" & Trim(Format(nTotal, "")) & " - " & Localization.LocalizedStrings.Wall() & " - " & sLabelName, newElement.Id.IntegerValue)
                                End If
                            End If
                        Else
                            bValid = False
                        End If
                    ElseIf nCreateOpenings <> 0 Then
                        ' Only the progress text and the opening flag are set on this path. The
                        ' flag stops mesh and label parameters from being written later.
                        If GetOpeningContour(robotObj, mainPart, openingContour, openingHeight, openingBase) Then
                            ProgressState.ProgressContext.ReportProgress(Localization.LocalizedStrings.ProgCreateElem() & ": " & Format(nProgress + 1, "") & " (" & Localization.LocalizedStrings.RMObjectNumber() & " " & Trim(Format(robotObj.Number, "")) & "). " & Localization.LocalizedStrings.Item() & " " & Trim(Format(nCurrent, "")) & "/" & Trim(Format(nTotal, "")) & " - " & Localization.LocalizedStrings.Opening(), 0, False)
                            bProgressShown = True
                            newOpening = Nothing
                            newElement = newOpening
                            bIsOpening = True
                        End If
                    Else
                        ' An unmeshed object with openings disabled is invalid and is skipped
                        ' without a log entry.
                        bValid = False
                    End If

                    ' This block is shared by the floor and wall paths. It runs only when Revit
                    ' actually returned an element.
                    If newElement IsNot Nothing Then
                        ' BarCount is overwritten with this object's number, not raised to a
                        ' maximum as UpdateMaxNumber does.
                        BarCount = robotObj.Number
                        ' Records the Robot unique id against the new Revit element id so the pair
                        ' can be looked up in later steps of the exchange.
                        BarElementMap.TryAddPair(robotObj.UniqueId, newElement.Id.IntegerValue)
                        ' Mesh and label parameters are written only for numbered objects that are
                        ' not openings.
                        If Not bIsOpening AndAlso BarCount > 0 Then
                            RevitRobotBridge.ParameterSync.WriteMeshParamsToElement(robotObj, newElement)
                            RevitRobotBridge.ParameterSync.WriteObjectLabelToElement(robotObj, newElement)
                            ' The element is added to the selection a second time only when
                            ' theoretical reinforcement is enabled and the slab mesh export
                            ' reports success.
                            If UpdateOptions.TheoreticalReinforcement AndAlso ReinforcementAreas.ReinforcementAreaExport.ExportSlabMesh(newElement, robotObj) Then
                                RevitFamilyTools.RevitFamilyUtils.AddToSelection(newElement)
                            End If
                        End If
                        nCreated = nCreated + 1
                        nProgress = nProgress + 1
                    ElseIf bValid Then
                        ' A valid object that produced no element gets a log entry. The specific
                        ' floor or wall warning is used if one of the flags is set, otherwise the
                        ' generic message.
                        If bFloorWarning Then
                            ErrorLog.WriteError(Localization.LocalizedStrings.RMObjectNumber() & " " & Trim(Str(robotObj.Number)) & ": " & Localization.LocalizedStrings.WarnCreateFloorAlt(), -1)
                        ElseIf bWallWarning Then
                            ErrorLog.WriteError(Localization.LocalizedStrings.RMObjectNumber() & " " & Trim(Str(robotObj.Number)) & ": " & Localization.LocalizedStrings.WarnCreateWall(), -1)
                        Else
                            ErrorLog.WriteEntry(String.Format(Localization.LocalizedStrings.NotFloorNotWall(), Trim(Str(robotObj.Number))), -1, False, False, True)
                        End If
                    End If
                End If
            End If

            ' Any object that did not report its own progress still advances the bar by one step
            ' when steps remain. This keeps the bar in step with the number of objects.
            If Not bProgressShown And ProgressState.ProgressContext.SafeSteps() > 0 Then
                ProgressState.ProgressContext.AdvanceStep()
            End If

        End Sub

        ''' <summary>
        ''' Appends a footing to the parallel footing arrays. FootingCount is the number of entries,
        ''' and the new data goes in slot FootingCount - 1.
        ''' </summary>
        Public Sub AddFooting(x As Double, y As Double, z As Double, ByVal fi As FamilyInstance)

            FootingCount = FootingCount + 1

            ' ReDim uses an upper bound, so each array holds FootingCount + 1 slots. On the first
            ' call the count goes from 0 to 1, the arrays get slots 0 and 1, and slot 0 is filled.
            ReDim Preserve FootingX(FootingCount)
            ReDim Preserve FootingY(FootingCount)
            ReDim Preserve FootingZ(FootingCount)
            ReDim Preserve FootingRadii(FootingCount)

            ReDim Preserve FootingIds(FootingCount)
            ReDim Preserve FootingProcessed(FootingCount)

            FootingX(FootingCount - 1) = x
            FootingY(FootingCount - 1) = y
            FootingZ(FootingCount - 1) = z
            ' The radius read from the family instance is scaled by FeetToMeters. The x, y and z
            ' coordinates are stored exactly as passed in.
            FootingRadii(FootingCount - 1) = RevitParameters.GetFootingRadius(fi) * FeetToMeters

            'Add element id
            FootingIds(FootingCount - 1) = fi.Id
            ' New footings start unprocessed. The flag is kept alongside the id for other routines
            ' to update.
            FootingProcessed(FootingCount - 1) = False

        End Sub

        ''' <summary>
        ''' Brings a Robot support node into Revit. An existing boundary condition is updated, an
        ''' existing footing is relabelled, or a new boundary condition or footing is created.
        ''' bRevitChanged is set when something is created or the label sync reports a change.
        ''' </summary>
        Public Sub ProcessNodeLabel(ByVal doc As Autodesk.Revit.Creation.Document, ByVal nodeRobot As RobotOM.RobotNode, ByRef bRevitChanged As Boolean)

            ' Nodes without a support label are ignored.
            If nodeRobot.HasLabel(RobotOM.IRobotLabelType.I_LT_SUPPORT) = 0 Then Exit Sub

            ' Nodes lying on a panel are skipped, since such a support sits on a bearing wall.
            If IsNodeAtPanel(nodeRobot) Then Exit Sub 'support on bearing wall 

            ' The registry is searched by the node's unique id first and then by its coordinates,
            ' so a boundary condition that was moved can still be found by position.
            Dim FIConnectionType As clBoundaryCondition = BoundaryConditionSync.BoundaryConditionRegistry.FindByRobotNumber(nodeRobot.UniqueId)

            If FIConnectionType Is Nothing Then
                FIConnectionType = BoundaryConditionSync.BoundaryConditionRegistry.FindAtPoint(nodeRobot.X, nodeRobot.Y, nodeRobot.Z)
            End If

            ' The array is declared with upper bound 3, giving four slots. The conversion fills
            ' only the first three with Revit coordinates.
            Dim cXYZ(3) As Double
            clTransform.Instance.PointRSA2RST(nodeRobot.X, nodeRobot.Y, nodeRobot.Z, _
                    cXYZ(0), cXYZ(1), cXYZ(2))

            If Not FIConnectionType Is Nothing Then
                Dim el As Autodesk.Revit.DB.Element = RevitSections.SectionLoader.GetElement(FIConnectionType.RevitElemId)

                If Not el Is Nothing Then
                    RevitRobotBridge.ParameterSync.WriteNodeLabelToElement(nodeRobot, el)
                    ' The Revit element's parameters are written from the node first, then the
                    ' registry entry is synced with the node's support label.
                    BoundaryConditionSync.BoundaryConditionRegistry.SyncSupportLabel(FIConnectionType, nodeRobot.GetLabel(RobotOM.IRobotLabelType.I_LT_SUPPORT), bRevitChanged)

                    Dim nSupport As Integer = FindNearestNode(cXYZ)
                End If
            Else
                ' With no boundary condition found, the converted point is matched against the
                ' recorded footings. A negative result means none was found near enough.
                Dim nSupport As Integer = FindNearestNode(cXYZ)

                If nSupport < 0 Then ' new support

                    bRevitChanged = True
                    ' A boundary condition is attempted first. A footing is created only if that
                    ' returns Nothing.
                    Dim bc As Autodesk.Revit.DB.BoundaryConditions = RevitSections.SectionLoader.CreateBoundaryConditions(doc, nodeRobot, cXYZ)

                    If Not bc Is Nothing Then
                        RevitFamilyTools.RevitFamilyUtils.AddToSelection(bc)
                    Else

                        Dim fi As Autodesk.Revit.DB.FamilyInstance = RevitSections.SectionLoader.CreateFooting(doc, nodeRobot, cXYZ)
                        If fi IsNot Nothing Then
                            RevitFamilyTools.RevitFamilyUtils.AddToSelection(fi)
                            ' The new footing is recorded so later nodes at the same point find it
                            ' instead of creating a duplicate.
                            Call AddFooting(cXYZ(0), cXYZ(1), cXYZ(2), fi)
                        End If

                    End If

                ElseIf nSupport < StoredFootingCount Then ' modified support
                    ' Only footings below StoredFootingCount are relabelled here. Footings
                    ' appended during this run have higher indices and are left unchanged.
                    Dim fi As Autodesk.Revit.DB.Element = RevitSections.SectionLoader.ActiveDocument.Element(FootingIds(nSupport))
                    RevitRobotBridge.ParameterSync.WriteNodeLabelToElement(nodeRobot, fi)
                    'for update support parameters from Robot

                    RevitParameters.ResetIDParameters(fi)
                End If
            End If

        End Sub

        ''' <summary>
        ''' Returns the footing at a node's position and creates one if none is found near it. The
        ''' result is Nothing when creation fails.
        ''' </summary>
        Public Function GetNodeElement(ByVal doc As Autodesk.Revit.Creation.Document, ByVal nodeRobot As RobotOM.RobotNode) As Autodesk.Revit.DB.Element

            Dim fiFoundation As Autodesk.Revit.DB.Element = Nothing

            Dim cXYZ(3) As Double
            clTransform.Instance.PointRSA2RST(nodeRobot.X, nodeRobot.Y, nodeRobot.Z, _
                    cXYZ(0), cXYZ(1), cXYZ(2))

            ' The nearest-node index points into FootingIds, so it is valid only while the footing
            ' arrays are kept in step by AddFooting.
            Dim nSupport As Integer = FindNearestNode(cXYZ)

            If nSupport < 0 Then ' new support


                Dim fi As Autodesk.Revit.DB.FamilyInstance = RevitSections.SectionLoader.CreateFooting(doc, nodeRobot, cXYZ)
                If fi IsNot Nothing Then
                    RevitFamilyTools.RevitFamilyUtils.AddToSelection(fi)
                    Call AddFooting(cXYZ(0), cXYZ(1), cXYZ(2), fi)
                End If

                ' Holds the new footing, or Nothing if CreateFooting failed.
                fiFoundation = fi ' return last added foendation

            Else
                'found
                fiFoundation = RevitSections.SectionLoader.ActiveDocument.Element(FootingIds(nSupport))


            End If

            Return fiFoundation
        End Function

        ''' <summary>
        ''' Shows the whole Robot model in a 3D view. All storeys are activated and the storey
        ''' filter is cleared before redrawing.
        ''' </summary>
        Public Sub RedrawView(ByVal actView As RobotOM.RobotView)

            ' Skipped entirely in headless runs.
            If IsHeadless Then Return


            If Not actView Is Nothing Then
                ActivateAllStoreys()

                actView.Projection = RobotOM.IRobotViewProjection.I_VP_3DXYZ
                ' Interactive is forced to -1 for the redraw only when it held another value.
                ' Afterwards it is set to 0, not back to the value it had before.
                Dim nInteractive As Integer = -1
                If RobotApp.Interactive <> -1 Then
                    nInteractive = 0
                    RobotApp.Interactive = -1
                End If

                RobotStructure.Storeys.FilterStorey = Nothing

                actView.Redraw(1)  'I_RRT_ONLY_CURRENT_STOREY or I_RRT_ALL_VIEWS                

                ' The pause lets the redraw finish before Interactive is changed again.
                InputHooks.NativeMethods.Sleep(500)
                If nInteractive <> -1 Then RobotApp.Interactive = nInteractive

            End If
        End Sub

        ''' <summary>
        ''' Replaces the module filter with a new one. It copies the current Revit selection into
        ''' the filter only when the selection is not empty.
        ''' </summary>
        Public Sub CaptureSelection()
            Dim mySelectedElements As ElementSet = RevitSections.SectionLoader.ExternalCommandData.Application.ActiveUIDocument.Selection.Elements
            Filter = New clFilter(False)
            If mySelectedElements.Size > 0 Then
                Filter.Selection = mySelectedElements
            End If

        End Sub

        ''' <summary>
        ''' Collects the ids of the floors, walls and family instances in Filter.Selection, so
        ''' CaptureSelection must have created Filter first. Other element types are skipped.
        ''' </summary>
        Private Sub GetElementsInActiveView(ByRef arrRevitSetIDs() As ElementId, ByRef nRevitSetCount As Integer)
            nRevitSetCount = 0

            ' The array starts with two slots so it is never Nothing, even when nothing matches
            ' and the count stays 0.
            arrRevitSetIDs = New ElementId(1) {}

            Dim el As Autodesk.Revit.DB.Element
            Dim fi As FamilyInstance
            Dim ff As Autodesk.Revit.DB.Floor

            Dim myEnum As System.Collections.IEnumerator = Filter.Selection.GetEnumerator()
            myEnum.Reset()


            Dim nCount As Integer = 0

            Do While myEnum.MoveNext()
                el = myEnum.Current

                nCount = nCount + 1
                ' Progress is reported every 100 elements read, whether or not they match, to
                ' limit UI updates on large selections.
                If nCount Mod 100 = 0 Then
                    ProgressState.ProgressContext.ReportProgress(Localization.LocalizedStrings.ProgReadElements() & ": " & Format(nCount, ""), 0, False)
                End If

                ff = Nothing
                Dim ww As Wall = Nothing
                fi = Nothing

                ' Floor is tested before FamilyInstance, and only one of ff, ww or fi is set for
                ' each element.
                If TypeOf el Is Autodesk.Revit.DB.Floor Then
                    'solid floor
                    'solid floor can be also a foundation slab

                    ff = CType(el, Autodesk.Revit.DB.Floor)

                ElseIf TypeOf el Is Wall Then

                    ww = CType(el, Wall)

                ElseIf TypeOf el Is FamilyInstance Then ' load or beam

                    fi = CType(el, FamilyInstance)

                End If

                If Not ww Is Nothing Or Not ff Is Nothing Or Not fi Is Nothing Then ' filter floors and FamilyInstance (load, structural connection, column/beams)
                    nRevitSetCount = nRevitSetCount + 1
                    ' Like the footing arrays, this keeps one spare slot past the count. The id
                    ' goes in slot nRevitSetCount - 1.
                    ReDim Preserve arrRevitSetIDs(nRevitSetCount)
                    arrRevitSetIDs(nRevitSetCount - 1) = el.Id

                End If

            Loop
        End Sub

        Private Sub ClearIds(ByRef sets() As ElementId, ByRef nCount As Integer)

        End Sub

#End Region
#Region "Dialog box automatic processing"

        ''' <summary>
        ''' Answers the listed dialog help ids with a fixed result code so the dialog does not wait
        ''' for the user. Every help id, handled or not, is added to DialogLog.
        ''' </summary>
        Public Sub HandleDialogBox(ByVal args As DialogBoxData)

            DialogLog = DialogLog & (args.HelpId.ToString & " ")
            Select Case args.HelpId
                Case 3181 'Certain types of elements are not supported yet
                    args.OverrideResult(6)
                Case 1145 '  Some aspects of this element are not supported yet
                    args.OverrideResult(6)
                Case -1
                    args.OverrideResult(6)
            End Select

        End Sub

        ''' <summary>
        ''' Event version of HandleDialogBox. Task dialogs are answered with 1001 whatever their
        ''' help id, and other dialogs with the listed ids get 6.
        ''' </summary>
        Public Sub OnDialogShowing(ByVal sender As Object, ByVal e As DialogBoxShowingEventArgs)
            DialogLog = DialogLog & (e.HelpId.ToString & " ")

            Dim nOverrideResult As Integer = 6

            Dim done As Boolean = False

            ' The task-dialog check runs first and sets done, so the help-id switch below applies
            ' only to classic dialogs.
            If TypeOf e Is Autodesk.Revit.UI.Events.TaskDialogShowingEventArgs Then

                Dim te As Autodesk.Revit.UI.Events.TaskDialogShowingEventArgs
                te = CType(e, Autodesk.Revit.UI.Events.TaskDialogShowingEventArgs)

                nOverrideResult = 1001
                te.OverrideResult(nOverrideResult)
                done = True

            End If

            If Not done Then
                Select Case e.HelpId
                    Case 3181 'Certain types of elements are not supported yet
                        e.OverrideResult((nOverrideResult))
                    Case 1145 '  Some aspects of this element are not supported yet
                        e.OverrideResult(nOverrideResult)
                    Case -1
                        e.OverrideResult(nOverrideResult)
                End Select
            End If


        End Sub

#End Region

        Public Sub ReleaseElement(ByVal el As Autodesk.Revit.DB.Element)
        End Sub

        ''' <summary>
        ''' Raises BarCount to the element's user number when that number is larger, so numbers
        ''' allocated later come after it.
        ''' </summary>
        Private Sub UpdateMaxNumber(ByVal el As Autodesk.Revit.DB.Element)

            Dim p As Autodesk.Revit.DB.Parameter = RevitParameters.GetUserNumberParameterByGUID(el)
            If p IsNot Nothing Then
                Dim rebarAutomationID As Integer = 0

                ' The number may be stored as an integer or as a double. A zero integer value
                ' falls back to the double read, truncated by CInt.
                rebarAutomationID = p.AsInteger
                If rebarAutomationID = 0 Then
                    rebarAutomationID = CInt(p.AsDouble)
                End If

                If BarCount < rebarAutomationID Then BarCount = rebarAutomationID
            End If
        End Sub

        ''' <summary>
        ''' Returns the Robot number to use for an element. Its stored user number is kept unless a
        ''' new one is needed, in which case BarCount is increased and used.
        ''' </summary>
        Private Function ResolveElementNumber(ByVal el As Autodesk.Revit.DB.Element) As Integer

            Dim nRobotId As Integer = CInt(RevitParameters.GetElementUserNumber(el))
            ' A positive number on an element that is not a copy is dropped when Robot already has
            ' an object with that number. A copied element keeps its number.
            If (nRobotId > 0 AndAlso Not RevitParameters.IsCopiedRevitElement(el)) AndAlso ObjectServer.Exist(nRobotId) <> 0 Then
                nRobotId = 0
            End If

            ' For example, with BarCount at 10 and a discarded or missing number, BarCount becomes
            ' 11 and 11 is returned.
            If nRobotId <= 0 Then 'not defined
                BarCount = (BarCount + 1)
                nRobotId = BarCount
            End If
            Return nRobotId
        End Function


    End Module
End Namespace
