' Sorts Revit elements gathered for a Robot exchange into caller-owned arrays. It also runs the
' send and update option dialogs, or replays their results from a journal, and keeps the origin
' offset that shifts Revit coordinates for Robot. CollectElements is called once per element and
' grows the arrays one slot at a time, with the counts carried through ByRef arguments. The dialog
' functions either show a form and record the choice and its options, or read an earlier choice
' back and reload the options. The origin offset is kept as "X;Y" text on the selected element:
' EnsureOriginOffset computes it when missing, SaveOriginOffset copies it to a named string
' parameter, and RestoreOriginOffset loads it into the transform. Option Compare Text makes string
' comparisons here case-insensitive, so a journaled "ok" matches "OK".
Option Compare Text

Imports Autodesk.Revit.DB
Imports Autodesk.Revit.DB.Structure
Imports REX.DRevit2Robot
Imports RobotOM
Imports RevitRobotBridge
Imports ProgressState
Imports RevitSections
Imports RevitFamilyTools
Imports Localization
Imports RobotVersionChecks
Imports App.Constants
Imports App.RevitRobot
Imports App.RuidMapping

Namespace RevitRobotExchange
Partial Module ExchangeBridge

    ''' <summary>
    ''' ShowUpdateDialog reads Count from this when the Robot version is above 21.8, so it must be
    ''' assigned before that call.
    ''' </summary>
    Public RobotSelection As RobotOM.RobotSelection

#Region "EntityCollect And EntityEvaluate"
    ''' <summary>
    ''' Routes one element into one of three lists. ElemIds takes floors, walls, openings,
    ''' continuous footings and curve supports. GTotalIds takes framing, curtain walls and point
    ''' supports, with GTotalNums as a parallel array that starts each entry at 0. LIds takes load
    ''' elements themselves. Each append raises the count and then does ReDim Preserve to that
    ''' count, which gives count+1 slots, and writes at count-1: ElemCnt 0 becomes 1, the array gets
    ''' indices 0..1, and the id lands at 0. fullyModel is only ever set to True here, never
    ''' cleared.
    ''' </summary>
    Private Sub CollectElements(ByVal currElem As Element, _
            ByRef ElemCnt As Integer, ByRef ElemIds As ElementId(), _
            ByRef GTotalCnt As Integer, ByRef GTotalIds As ElementId(), ByRef GTotalNums As Integer(), _
            ByRef LCnt As Integer, ByRef LIds As Element(), _
            ByRef examThisSingle As Boolean, ByRef examLoadSingle As Boolean, ByRef fullyModel As Boolean)

        Dim cColumn As FamilyInstance

        ' True means the element is left out: it has no usable analytical model, or its structural
        ' type is not supported.
        Dim exThisSingle As Boolean
        exThisSingle = False
        ' A floor is counted only with a usable analytical model. UpdateMaxNumber runs for every
        ' counted floor, wall and framing member, but not for openings, footings, supports or
        ' loads.
        If TypeOf (currElem) Is Floor Then
            '1. floor
            exThisSingle = Not RevitFamilyUtils.HasUsableAnalyticalModel(currElem)
            If Not exThisSingle Then
                ElemCnt = ElemCnt + 1
                ReDim Preserve ElemIds(ElemCnt)
                ElemIds(ElemCnt - 1) = currElem.Id
                UpdateMaxNumber(currElem)
            End If
        ElseIf TypeOf (currElem) Is Wall Then
            '2. all walls - basic and curtain
            If Not RevitFamilyUtils.IsCurtainWall(CType(currElem, Wall)) Then
                exThisSingle = Not RevitFamilyUtils.HasUsableAnalyticalModel(currElem)
            End If

            If Not exThisSingle Then
                ElemCnt = ElemCnt + 1
                ReDim Preserve ElemIds(ElemCnt)
                ElemIds(ElemCnt - 1) = currElem.Id
                UpdateMaxNumber(currElem)

                If RevitFamilyUtils.IsCurtainWall(CType(currElem, Wall)) Then
                    'curtain walls are also stored in the second array
                    GTotalCnt = GTotalCnt + 1
                    ReDim Preserve GTotalIds(GTotalCnt)
                    ReDim Preserve GTotalNums(GTotalCnt)
                    GTotalIds(GTotalCnt - 1) = currElem.Id
                    GTotalNums(GTotalCnt - 1) = 0
                End If
            End If
        ElseIf TypeOf (currElem) Is Opening Then
            '3. Opening
            ElemCnt = ElemCnt + 1
            ReDim Preserve ElemIds(ElemCnt)
            ElemIds(ElemCnt - 1) = currElem.Id
        ElseIf TypeOf (currElem) Is ContFooting Then
            '5. Foundation
            ElemCnt = ElemCnt + 1
            ReDim Preserve ElemIds(ElemCnt)
            ElemIds(ElemCnt - 1) = currElem.Id
            fullyModel = True
        ElseIf TypeOf (currElem) Is FamilyInstance Then
            ' Family instances in this category go only to the connection list and get no array
            ' entry.
            If CategoryConstants.IsCategory(currElem.Category, -2009030L) Then
                ConnectionSyncHost.ConnectionSyncState.ConnectionElements.Add(currElem)
            Else

                cColumn = CType(currElem, FamilyInstance)

                ' The empty branches accept these four structural types as they are. Any other
                ' type is excluded before the analytical model is checked.
                Select Case cColumn.StructuralType
                    Case StructuralType.Column

                    Case StructuralType.Beam

                    Case StructuralType.Brace

                    Case StructuralType.Footing

                    Case Else
                        exThisSingle = True
                End Select

                If Not exThisSingle Then
                    exThisSingle = Not RevitFamilyUtils.HasUsableAnalyticalModel(currElem)
                End If

                If Not exThisSingle Then
                    GTotalCnt = GTotalCnt + 1
                    ReDim Preserve GTotalIds(GTotalCnt)
                    ReDim Preserve GTotalNums(GTotalCnt)
                    GTotalIds(GTotalCnt - 1) = currElem.Id
                    GTotalNums(GTotalCnt - 1) = 0
                    ' Runs only while examThisSingle is set and no pinned member has been found
                    ' yet, so after the first True result later members are not checked.
                    If examThisSingle And Not examLoadSingle Then
                        examLoadSingle = BarReleaseHelper.IsPinnedBothEnds(CType(currElem, FamilyInstance))
                    End If
                    UpdateMaxNumber(currElem)
                End If
            End If
        ElseIf TypeOf (currElem) Is BoundaryConditions Then
            '8. Support conditions
            Dim cSupport As BoundaryConditions
            cSupport = CType(currElem, BoundaryConditions)
            ' A support with at least one curve is treated as line or area support and marks
            ' fullyModel. Supports with no curves are point supports and go to the GTotal arrays
            ' instead.
            If cSupport.NumCurves >= 1 Then
                ElemCnt = ElemCnt + 1
                ReDim Preserve ElemIds(ElemCnt)
                ElemIds(ElemCnt - 1) = currElem.Id
                fullyModel = True
            Else
                'support condition on a point
                GTotalCnt = GTotalCnt + 1
                ReDim Preserve GTotalIds(GTotalCnt)
                ReDim Preserve GTotalNums(GTotalCnt)
                GTotalIds(GTotalCnt - 1) = currElem.Id
                GTotalNums(GTotalCnt - 1) = 0
            End If
        ElseIf TypeOf (currElem) Is LoadBase Then
            '10. Load
            LCnt = LCnt + 1
            ReDim Preserve LIds(LCnt)
            LIds(LCnt - 1) = currElem

        ElseIf TypeOf (currElem) Is CeilingAndFloor Then
            'Ceiling - not exported
            Return
        End If

    End Sub

#End Region

    ''' <summary>
    ''' Places a footing at the analytical start point of a single curve, or at the analytical
    ''' point. If the model reports both, the point wins because it is read second. If it reports
    ''' neither, no footing is added.
    ''' </summary>
    Private Sub ApplyAnalyticalLocation(ByVal colInst As FamilyInstance)
        Dim colModel As AnalyticalModel
        Dim Ox, Oy, Oz As Double
        Dim hasLocation As Boolean = False
        colModel = colInst.GetAnalyticalModel
        If colModel.IsSingleCurve Then
            Ox = colModel.GetCurve.EndPoint(0).X
            Oy = colModel.GetCurve.EndPoint(0).Y
            Oz = colModel.GetCurve.EndPoint(0).Z
            hasLocation = True
        End If
        If colModel.IsSinglePoint Then
            Ox = colModel.GetPoint.X
            Oy = colModel.GetPoint.Y
            Oz = colModel.GetPoint.Z
            hasLocation = True
        End If
        If hasLocation Then
            AddFooting(Ox, Oy, Oz, colInst)
        End If
    End Sub
#Region "Dialog Form LogicAfter"
    ''' <summary>
    ''' In interactive mode, options that cannot apply are disabled: selection scope when no filter
    ''' is active, release conversion when the structure has no releases, and the dead load case
    ''' group while RUID mapping is active. Progress is hidden for the modal dialog and then
    ''' restored with the Send caption. Returns True unless the dialog was cancelled.
    ''' </summary>
    Public Function ShowSendDialog(ByVal StructursHasRelease As Boolean) As Boolean
        Dim SndOpt As REX.DRevit2Robot.SendOptions
        Dim DlgResult As String

        If Journal.UserInteraction Then
            SndOpt = New REX.DRevit2Robot.SendOptions()
            If Filter.NoFilter Then
                SndOpt.RadioButtonSelCurrent.Enabled = False
                SndOpt.RadioButtonSelEntire.Enabled = False
            End If

            If Not StructursHasRelease Then
                SndOpt.CheckBoxReleasesConvert.Enabled = False
            End If

            If RuidMapper.IsMappingActive() Then
                SndOpt.GroupBoxDeadLoadCase.Enabled = False
            End If

            ProgressContext.HideProgress()
            SectionLoader.RefreshRevitWindow()
            SndOpt.ShowDialog(CType(SectionLoader.RevitWindow, System.Windows.Forms.IWin32Window))
            ProgressContext.ShowProgress()
            SectionLoader.RefreshRevitWindow()
            ProgressContext.SetCaption(LocalizedStrings.Send())
            ShowSendDialog = (Not SndOpt.Cancelled)
            SndOpt = Nothing
            If ShowSendDialog Then
                ' The result is stored before the options, and the options are written in the same
                ' order the replay branch reads them back.
                Journal.StoreJournalItem("SendOptions.DlgResult", "OK")
                'save all options from dialog to journal
                SendOptions.ToJournal()
                CommonOptions.ToJournal()
            Else
                Journal.StoreJournalItem("SendOptions.DlgResult", "Cancel")
                Exit Function
            End If
        Else
            ' Replay mode: any stored value other than OK, including no value, returns False
            ' without loading any options.
            Journal.RetrieveJournalItem("SendOptions.DlgResult", DlgResult)
            ShowSendDialog = False
            If DlgResult = "OK" Then
                ShowSendDialog = True
                SendOptions.FromJournal()
                CommonOptions.FromJournal()
            Else
                Exit Function
            End If
        End If
    End Function
    Public Function ShowUpdateDialog() As Boolean
        Dim UpdOpt As REX.DRevit2Robot.UpdateOptions
        Dim DlgResult As String

        If Journal.UserInteraction Then
            UpdOpt = New REX.DRevit2Robot.UpdateOptions()
            ' The selection scope buttons are only available above 21.8; a version of exactly 21.8
            ' disables both. The Robot selection button also needs at least one selected Robot
            ' object.
            If RobotVersionCache.GetVersionNumber() > 21.8 Then
                If Filter.NoFilter Then
                    UpdOpt.RadioButtonSelCurrentRevit.Enabled = False
                End If
                Dim nSel As Integer = RobotSelection.Count
                If nSel = 0 Then
                    UpdOpt.RadioButtonSelCurrentRobot.Enabled = False
                End If
            Else
                UpdOpt.RadioButtonSelCurrentRevit.Enabled = False
                UpdOpt.RadioButtonSelCurrentRobot.Enabled = False
            End If

            UpdOpt.ResultsEnabled = True
            ' The results option is turned off when Robot reports no available results.
            If RobotStructure.Results.Available = 0 Then
                UpdOpt.ResultsEnabled = False
            End If

            ProgressContext.HideProgress()
            SectionLoader.RefreshRevitWindow()
            UpdOpt.ShowDialog(CType(SectionLoader.RevitWindow, System.Windows.Forms.IWin32Window))
            ProgressContext.ShowProgress()
            SectionLoader.RefreshRevitWindow()
            ProgressContext.SetCaption(LocalizedStrings.Update())

            ' The journal handling matches ShowSendDialog, using the UpdateOptions key and
            ' loaders.
            ShowUpdateDialog = (Not UpdOpt.Cancelled)
            UpdOpt = Nothing
            If ShowUpdateDialog Then
                Journal.StoreJournalItem("UpdateOptions.DlgResult", "OK")
                'save all options from dialog to journal
                UpdateOptions.ToJournal()
                CommonOptions.ToJournal()
            Else
                Journal.StoreJournalItem("UpdateOptions.DlgResult", "Cancel")
                Exit Function
            End If
        Else
            Journal.RetrieveJournalItem("UpdateOptions.DlgResult", DlgResult)
            ShowUpdateDialog = False
            If DlgResult = "OK" Then
                ShowUpdateDialog = True
                UpdateOptions.FromJournal()
                CommonOptions.FromJournal()
            Else
                Exit Function
            End If
        End If
    End Function

#End Region

#Region "Origin Offset & Levels Elevation"

    ''' <summary>
    ''' Writes only X and Y, in invariant culture with a ";" separator, and drops Z. For example,
    ''' (1.5, -2, 7) becomes "1.5;-2".
    ''' </summary>
    Private Function FormatPoint(ByVal vect As XYZ) As String
        FormatPoint = vect.X.ToString(Globalization.CultureInfo.InvariantCulture) & ";" & vect.Y.ToString(Globalization.CultureInfo.InvariantCulture)
    End Function

    ''' <summary>
    ''' Reverses FormatPoint: "1.5;-2" gives (1.5, -2, 0). Fewer than two fields give the zero
    ''' vector, extra fields are ignored, and Z is always 0. A field that is not a number makes
    ''' Double.Parse throw.
    ''' </summary>
    Private Function ParsePoint(ByVal char_produced As String) As XYZ
        Dim var As String()
        Dim X As Double = 0.0
        Dim Y As Double = 0.0

        var = char_produced.Split(";")
        If var.Length >= 2 Then
            X = Double.Parse(var(0), Globalization.CultureInfo.InvariantCulture)
            Y = Double.Parse(var(1), Globalization.CultureInfo.InvariantCulture)
        End If
        ParsePoint = New XYZ(X, Y, 0.0)
    End Function

    Private Sub EnsureOriginOffset(ByRef elems As IList(Of Element))
        ' Does nothing without a selected element. If an offset is already stored, it is left as
        ' it is and the transform is not set here.
        If SectionLoader.SelectedElement Is Nothing Then Exit Sub

        Dim strName As String = "RM_R2R_OriginOffset"
        Dim strValue As String

        'First try to read the stored offset
        ParameterSync.ReadParameterValue(strName, strValue, SectionLoader.SelectedElement)
        If strValue Is Nothing Then
            'if we do not have any value, the origin offset is calculated from the lowest point of the elements
            Dim originOffset As XYZ = -FindOriginPoint(elems)
            REX.DRevit2Robot.clTransform.Instance.SetRST2RSAOffset(originOffset)
            strValue = FormatPoint(originOffset)
            ParameterSync.WriteParameterValue("RM_R2R_OriginOffset", strValue, SectionLoader.SelectedElement)
        End If
    End Sub
    ''' <summary>
    ''' Copies the stored text to the "R2R Origin Offset" string parameter, which
    ''' RestoreOriginOffset reads. Nothing is copied when no value is stored.
    ''' </summary>
    Private Sub SaveOriginOffset()
        If SectionLoader.SelectedElement Is Nothing Then Exit Sub

        Dim strName As String = "RM_R2R_OriginOffset"
        Dim strValue As String

        ParameterSync.ReadParameterValue(strName, strValue, SectionLoader.SelectedElement)
        If strValue IsNot Nothing Then
            ElementIdResolver.SetStringParam("R2R Origin Offset", strValue)
        End If
    End Sub
    Private Sub RestoreOriginOffset()
        Dim strValue As String
        Dim vect As XYZ
        strValue = ElementIdResolver.GetStringParam("R2R Origin Offset")
        ' In VB, Nothing = "" is True, so a missing parameter also falls back to the zero offset
        ' "0;0".
        If strValue = "" Then
            'if we do not have any value, a zero offset is used
            strValue = FormatPoint(New XYZ(0.0, 0.0, 0.0))
        End If

        vect = ParsePoint(strValue)
        REX.DRevit2Robot.clTransform.Instance.SetRST2RSAOffset(vect)
    End Sub

    ''' <summary>
    ''' "Lower" means the smaller X+Y sum; Z is ignored. The first call with Nothing takes the point
    ''' as given. On a tie the earlier point stays. For example, holding (2, 3) with sum 5, a new
    ''' point (1, 1) with sum 2 replaces it.
    ''' </summary>
    Private Sub KeepLowerPoint(ByVal vect As XYZ, ByRef vOut As XYZ)
        If vOut Is Nothing Then
            vOut = vect
        Else
            If (vect.X + vect.Y) < (vOut.X + vOut.Y) Then
                vOut = vect
            End If
        End If
    End Sub

    ''' <summary>
    ''' Tries three sources in turn and stops at the first that yields a point: column analytical
    ''' ends, then straight grid lines, then every analytical point or curve end. If none yields a
    ''' point, returns (0, 0, 0).
    ''' </summary>
    Private Function FindOriginPoint(ByRef elems As IList(Of Element)) As XYZ
        Dim vectOut As XYZ = New XYZ(0.0, 0.0, 0.0)
        Dim vectMin As XYZ = Nothing
        Dim cColumn As FamilyInstance
        Dim cColumnCrv As Curve
        Dim curElem As Element
        Dim appNodes As AnalyticalModel
        '1. try to find minimum for vertical elements - Columns
        For Each curElem In elems
            If TypeOf (curElem) Is FamilyInstance Then
                cColumn = CType(curElem, FamilyInstance)
                ' Both ends of each column's analytical curve are considered, so the result does
                ' not depend on which end is the base.
                If cColumn.StructuralType = StructuralType.Column Then
                    appNodes = curElem.GetAnalyticalModel
                    cColumnCrv = RevitFamilyUtils.GetAnalyticalCurve(appNodes)
                    If Not cColumnCrv Is Nothing Then
                        KeepLowerPoint(cColumnCrv.EndPoint(0), vectMin)
                        KeepLowerPoint(cColumnCrv.EndPoint(1), vectMin)
                    End If
                End If
            End If
        Next

        '2. if we did not find column, we want to try to find this start of coordinates in the start of grids
        If vectMin Is Nothing Then
            ' 1.0E+20 stands for "not found". Only straight grids aligned with an axis count:
            ' grids running along Y give the smallest start X, and grids running along X give the
            ' smallest start Y. Grids at x=0 and x=5 plus one at y=2 give (0, 2, 0).
            Dim gridMinX As Double = 1.0E+20
            Dim gridMinY As Double = 1.0E+20
            For Each curElem In elems
                If TypeOf (curElem) Is Grid Then
                    Dim gridx As Grid = CType(curElem, Grid)
                    If Not gridx.IsCurved Then
                        Dim gridLine As Line = gridx.Curve
                        Dim gridDirection As XYZ = (gridLine.EndPoint(1) - gridLine.EndPoint(0)).Normalize
                        If Math.Abs(Math.Abs(gridDirection.Y) - 1.0) < Tolerance Then
                            'grid parallel with Y
                            gridMinX = Math.Min(gridMinX, gridLine.EndPoint(0).X)
                        ElseIf Math.Abs(Math.Abs(gridDirection.X) - 1.0) < Tolerance Then
                            'grid parallel with X
                            gridMinY = Math.Min(gridMinY, gridLine.EndPoint(0).Y)
                        End If
                    End If
                End If
            Next
            ' Both axis directions must have a grid. With grids in only one direction, the search
            ' moves on to stage 3.
            If gridMinX < 1.0E+20 And gridMinY < 1.0E+20 Then
                vectMin = New XYZ(gridMinX, gridMinY, 0.0)
            End If
        End If

        '3. if we did not find column, we want to try to find this start of coordinates in the analytical nodes (horizontal and vertical)
        If vectMin Is Nothing Then
            Dim point As Object
            Dim singleCrv As Object
            Dim crv As Curve
            Dim crvs As Object
            ' Every element with an analytical model is used here: a single point, both ends of a
            ' single curve, or both ends of each active curve.
            For Each item As Element In elems
                appNodes = item.GetAnalyticalModel
                If Not appNodes Is Nothing Then
                    If appNodes.IsSinglePoint Then
                        point = appNodes.GetPoint

                        If Not point Is Nothing Then
                            KeepLowerPoint(point, vectMin)
                        End If

                    ElseIf appNodes.IsSingleCurve Then
                        singleCrv = appNodes.GetCurve

                        If Not singleCrv Is Nothing Then
                            KeepLowerPoint(singleCrv.EndPoint(0), vectMin)
                            KeepLowerPoint(singleCrv.EndPoint(1), vectMin)
                        End If
                    Else
                        crvs = appNodes.GetCurves(AnalyticalCurveType.ActiveCurves)
                        If Not crvs Is Nothing Then
                            For Each crv In crvs
                                KeepLowerPoint(crv.EndPoint(0), vectMin)
                                KeepLowerPoint(crv.EndPoint(1), vectMin)
                            Next
                        End If
                    End If
                End If
            Next
        End If

        ' vectOut is returned as is when all three stages found nothing.
        If Not vectMin Is Nothing Then
            vectOut = vectMin
        End If

        FindOriginPoint = vectOut
    End Function

#End Region
End Module
End Namespace
