' Reads and writes the end-release settings of Revit structural family instances and carries them
' between Revit and Robot bars. Per-component lookups and release-type lookups each try a chain of
' Revit built-in parameters first, then parameters found by definition name. An element exposing
' either the start/end or the bottom/top variants is therefore handled. The Is... predicates
' classify either an integer release code (0, 1, 2, 3, or -1 when missing) or six per-axis Robot
' flags, and the push and pull routines combine them to choose the code to write. Option Compare
' Text makes the string Select Case matches here case-insensitive, so "fx" selects the same branch
' as "Fx".
Option Compare Text

Namespace App.RevitRobot
Partial Module BarReleaseHelper

#Region "Release Revit parameters"

    ''' <summary>
    ''' Returns the start-side parameter for one force or moment component, trying in order: the
    ''' START built-in release, the BOTTOM built-in release, a parameter named "Bottom " plus the
    ''' component, and finally one named "Start " plus the component. The first non-Nothing hit
    ''' wins. A component outside Fx, Fy, Fz, Mx, My, Mz skips both built-in switches and goes
    ''' straight to the name lookups. Nothing comes back when every step misses.
    ''' </summary>
    Function FindStartParameter(ByVal element As Autodesk.Revit.DB.Element, ByVal component As String) As Autodesk.Revit.DB.Parameter

        Dim oParam As Autodesk.Revit.DB.Parameter = Nothing
        ' oParam has just been set to Nothing, so this first lookup always runs.
        If oParam Is Nothing Then
            Select Case component
                Case "Fx"
                    oParam = RevitRobotExchange.ExchangeBridge.RevitParameters.GetParameterByEnum(element, Autodesk.Revit.DB.BuiltInParameter.STRUCTURAL_START_RELEASE_FX)
                Case "Fy"
                    oParam = RevitRobotExchange.ExchangeBridge.RevitParameters.GetParameterByEnum(element, Autodesk.Revit.DB.BuiltInParameter.STRUCTURAL_START_RELEASE_FY)
                Case "Fz"
                    oParam = RevitRobotExchange.ExchangeBridge.RevitParameters.GetParameterByEnum(element, Autodesk.Revit.DB.BuiltInParameter.STRUCTURAL_START_RELEASE_FZ)
                Case "Mx"
                    oParam = RevitRobotExchange.ExchangeBridge.RevitParameters.GetParameterByEnum(element, Autodesk.Revit.DB.BuiltInParameter.STRUCTURAL_START_RELEASE_MX)
                Case "My"
                    oParam = RevitRobotExchange.ExchangeBridge.RevitParameters.GetParameterByEnum(element, Autodesk.Revit.DB.BuiltInParameter.STRUCTURAL_START_RELEASE_MY)
                Case "Mz"
                    oParam = RevitRobotExchange.ExchangeBridge.RevitParameters.GetParameterByEnum(element, Autodesk.Revit.DB.BuiltInParameter.STRUCTURAL_START_RELEASE_MZ)
            End Select
        End If
        ' The BOTTOM built-ins are tried only when the element has no START parameter for this
        ' component.
        If oParam Is Nothing Then
            Select Case component
                Case "Fx"
                    oParam = RevitRobotExchange.ExchangeBridge.RevitParameters.GetParameterByEnum(element, Autodesk.Revit.DB.BuiltInParameter.STRUCTURAL_BOTTOM_RELEASE_FX)
                Case "Fy"
                    oParam = RevitRobotExchange.ExchangeBridge.RevitParameters.GetParameterByEnum(element, Autodesk.Revit.DB.BuiltInParameter.STRUCTURAL_BOTTOM_RELEASE_FY)
                Case "Fz"
                    oParam = RevitRobotExchange.ExchangeBridge.RevitParameters.GetParameterByEnum(element, Autodesk.Revit.DB.BuiltInParameter.STRUCTURAL_BOTTOM_RELEASE_FZ)
                Case "Mx"
                    oParam = RevitRobotExchange.ExchangeBridge.RevitParameters.GetParameterByEnum(element, Autodesk.Revit.DB.BuiltInParameter.STRUCTURAL_BOTTOM_RELEASE_MX)
                Case "My"
                    oParam = RevitRobotExchange.ExchangeBridge.RevitParameters.GetParameterByEnum(element, Autodesk.Revit.DB.BuiltInParameter.STRUCTURAL_BOTTOM_RELEASE_MY)
                Case "Mz"
                    oParam = RevitRobotExchange.ExchangeBridge.RevitParameters.GetParameterByEnum(element, Autodesk.Revit.DB.BuiltInParameter.STRUCTURAL_BOTTOM_RELEASE_MZ)
            End Select
        End If
        ' Name lookups use the component exactly as passed, e.g. "My" gives "Bottom My". The
        ' bottom name is tried before the start name, the reverse of the built-in order above.
        If oParam Is Nothing Then
            oParam = RevitRobotExchange.ExchangeBridge.RevitParameters.GetParameterByDefinitionName(element, "Bottom " & component)
        End If
        If oParam Is Nothing Then
            oParam = RevitRobotExchange.ExchangeBridge.RevitParameters.GetParameterByDefinitionName(element, "Start " & component)
        End If
        FindStartParameter = oParam

    End Function

    ''' <summary>
    ''' Mirror of FindStartParameter for the far end: the END built-in, then the TOP built-in, then
    ''' the name "Top " plus the component, then "End " plus the component, returning Nothing if
    ''' none exists.
    ''' </summary>
    Function FindEndParameter(ByVal element As Autodesk.Revit.DB.Element, ByVal component As String) As Autodesk.Revit.DB.Parameter

        Dim oParam As Autodesk.Revit.DB.Parameter = Nothing
        If oParam Is Nothing Then
            Select Case component
                Case "Fx"
                    oParam = RevitRobotExchange.ExchangeBridge.RevitParameters.GetParameterByEnum(element, Autodesk.Revit.DB.BuiltInParameter.STRUCTURAL_END_RELEASE_FX)
                Case "Fy"
                    oParam = RevitRobotExchange.ExchangeBridge.RevitParameters.GetParameterByEnum(element, Autodesk.Revit.DB.BuiltInParameter.STRUCTURAL_END_RELEASE_FY)
                Case "Fz"
                    oParam = RevitRobotExchange.ExchangeBridge.RevitParameters.GetParameterByEnum(element, Autodesk.Revit.DB.BuiltInParameter.STRUCTURAL_END_RELEASE_FZ)
                Case "Mx"
                    oParam = RevitRobotExchange.ExchangeBridge.RevitParameters.GetParameterByEnum(element, Autodesk.Revit.DB.BuiltInParameter.STRUCTURAL_END_RELEASE_MX)
                Case "My"
                    oParam = RevitRobotExchange.ExchangeBridge.RevitParameters.GetParameterByEnum(element, Autodesk.Revit.DB.BuiltInParameter.STRUCTURAL_END_RELEASE_MY)
                Case "Mz"
                    oParam = RevitRobotExchange.ExchangeBridge.RevitParameters.GetParameterByEnum(element, Autodesk.Revit.DB.BuiltInParameter.STRUCTURAL_END_RELEASE_MZ)
            End Select
        End If
        ' The TOP built-ins are consulted only when no END parameter exists for this component.
        If oParam Is Nothing Then
            Select Case component
                Case "Fx"
                    oParam = RevitRobotExchange.ExchangeBridge.RevitParameters.GetParameterByEnum(element, Autodesk.Revit.DB.BuiltInParameter.STRUCTURAL_TOP_RELEASE_FX)
                Case "Fy"
                    oParam = RevitRobotExchange.ExchangeBridge.RevitParameters.GetParameterByEnum(element, Autodesk.Revit.DB.BuiltInParameter.STRUCTURAL_TOP_RELEASE_FY)
                Case "Fz"
                    oParam = RevitRobotExchange.ExchangeBridge.RevitParameters.GetParameterByEnum(element, Autodesk.Revit.DB.BuiltInParameter.STRUCTURAL_TOP_RELEASE_FZ)
                Case "Mx"
                    oParam = RevitRobotExchange.ExchangeBridge.RevitParameters.GetParameterByEnum(element, Autodesk.Revit.DB.BuiltInParameter.STRUCTURAL_TOP_RELEASE_MX)
                Case "My"
                    oParam = RevitRobotExchange.ExchangeBridge.RevitParameters.GetParameterByEnum(element, Autodesk.Revit.DB.BuiltInParameter.STRUCTURAL_TOP_RELEASE_MY)
                Case "Mz"
                    oParam = RevitRobotExchange.ExchangeBridge.RevitParameters.GetParameterByEnum(element, Autodesk.Revit.DB.BuiltInParameter.STRUCTURAL_TOP_RELEASE_MZ)
            End Select
        End If
        If oParam Is Nothing Then
            oParam = RevitRobotExchange.ExchangeBridge.RevitParameters.GetParameterByDefinitionName(element, "Top " & component)
        End If
        If oParam Is Nothing Then
            oParam = RevitRobotExchange.ExchangeBridge.RevitParameters.GetParameterByDefinitionName(element, "End " & component)
        End If
        FindEndParameter = oParam

    End Function

    ''' <summary>
    ''' Returns the start-side integer for a component, or 0 when no parameter is found, so a
    ''' missing parameter reads the same as a stored 0.
    ''' </summary>
    Function GetStartValue(ByVal instance As Autodesk.Revit.DB.FamilyInstance, ByVal component As String) As Integer

        GetStartValue = 0
        Dim currentParameter As Autodesk.Revit.DB.Parameter = FindStartParameter(instance, component)
        If Not currentParameter Is Nothing Then
            GetStartValue = currentParameter.AsInteger
        End If

    End Function

    ''' <summary>
    ''' End-side counterpart of GetStartValue, also returning 0 when FindEndParameter finds nothing.
    ''' </summary>
    Function GetEndValue(ByVal instance As Autodesk.Revit.DB.FamilyInstance, ByVal component As String) As Integer

        GetEndValue = 0
        Dim currentParameter As Autodesk.Revit.DB.Parameter = FindEndParameter(instance, component)
        If Not currentParameter Is Nothing Then
            GetEndValue = currentParameter.AsInteger
        End If

    End Function

    ''' <summary>
    ''' Writes a start-side component value only when a parameter is found, the new value differs
    ''' from the current one and the parameter is writable. In every other case the call does
    ''' nothing and reports nothing. Changing a Revit parameter needs an open transaction, which the
    ''' caller has to provide.
    ''' </summary>
    Sub SetStartValue(ByVal instance As Autodesk.Revit.DB.FamilyInstance, ByVal component As String, ByVal value As Integer)

        Dim currentParameter As Autodesk.Revit.DB.Parameter = FindStartParameter(instance, component)
        If Not currentParameter Is Nothing Then
            Dim currentValue As Integer = currentParameter.AsInteger
            If value <> currentValue Then
                If Not currentParameter.IsReadOnly Then
                    currentParameter.Set(value)
                End If
            End If
        End If

    End Sub

    ''' <summary>
    ''' Same guarded write as SetStartValue, but through FindEndParameter.
    ''' </summary>
    Sub SetEndValue(ByVal instance As Autodesk.Revit.DB.FamilyInstance, ByVal component As String, ByVal value As Integer)

        Dim currentParameter As Autodesk.Revit.DB.Parameter = FindEndParameter(instance, component)
        If Not currentParameter Is Nothing Then
            Dim currentValue As Integer = currentParameter.AsInteger
            If value <> currentValue Then
                If Not currentParameter.IsReadOnly Then
                    currentParameter.Set(value)
                End If
            End If
        End If

    End Sub

    ''' <summary>
    ''' Returns the start-side release-type code, looking first at the START and then the BOTTOM
    ''' built-in release type, then at parameters named "Bottom Release" and "Start Release". It
    ''' returns -1 when none is found, which IsUnknownCode counts as unknown and IsPinnedCode does
    ''' not count as pinned.
    ''' </summary>
    Function GetBottomRelease(ByVal instance As Autodesk.Revit.DB.FamilyInstance) As Integer

        GetBottomRelease = -1
        Dim DocEl As Autodesk.Revit.DB.Element = instance
        ' Declared without a value, so it starts as Nothing and the first lookup always runs.
        Dim RlsBC As Autodesk.Revit.DB.Parameter

        If RlsBC Is Nothing Then
            RlsBC = RevitRobotExchange.ExchangeBridge.RevitParameters.GetParameterByEnum(DocEl, Autodesk.Revit.DB.BuiltInParameter.STRUCTURAL_START_RELEASE_TYPE)
        End If

        If RlsBC Is Nothing Then
            RlsBC = RevitRobotExchange.ExchangeBridge.RevitParameters.GetParameterByEnum(DocEl, Autodesk.Revit.DB.BuiltInParameter.STRUCTURAL_BOTTOM_RELEASE_TYPE)
        End If

        If RlsBC Is Nothing Then
            RlsBC = RevitRobotExchange.ExchangeBridge.RevitParameters.GetParameterByDefinitionName(DocEl, "Bottom Release")

        End If
        If RlsBC Is Nothing Then
            RlsBC = RevitRobotExchange.ExchangeBridge.RevitParameters.GetParameterByDefinitionName(DocEl, "Start Release")

        End If

        If Not RlsBC Is Nothing Then
            GetBottomRelease = RlsBC.AsInteger
        End If

    End Function

    ''' <summary>
    ''' End-side counterpart of GetBottomRelease: the END then the TOP built-in release type, then
    ''' "Top Release" and "End Release" by name, with -1 when nothing matches.
    ''' </summary>
    Function GetTopRelease(ByVal instance As Autodesk.Revit.DB.FamilyInstance) As Integer

        GetTopRelease = -1
        Dim DocEl As Autodesk.Revit.DB.Element = instance
        Dim RlsEC As Autodesk.Revit.DB.Parameter

        If RlsEC Is Nothing Then
            RlsEC = RevitRobotExchange.ExchangeBridge.RevitParameters.GetParameterByEnum(DocEl, Autodesk.Revit.DB.BuiltInParameter.STRUCTURAL_END_RELEASE_TYPE)
        End If

        If RlsEC Is Nothing Then
            RlsEC = RevitRobotExchange.ExchangeBridge.RevitParameters.GetParameterByEnum(DocEl, Autodesk.Revit.DB.BuiltInParameter.STRUCTURAL_TOP_RELEASE_TYPE)
        End If

        If RlsEC Is Nothing Then
            RlsEC = RevitRobotExchange.ExchangeBridge.RevitParameters.GetParameterByDefinitionName(DocEl, "Top Release")

        End If
        If RlsEC Is Nothing Then
            RlsEC = RevitRobotExchange.ExchangeBridge.RevitParameters.GetParameterByDefinitionName(DocEl, "End Release")

        End If


        If Not RlsEC Is Nothing Then
            GetTopRelease = RlsEC.AsInteger
        End If

    End Function

    ''' <summary>
    ''' Writes a release-type code to the start side, found through the same four-step chain as
    ''' GetBottomRelease. The write is skipped when no parameter exists, the code already matches or
    ''' the parameter is read-only.
    ''' </summary>
    Sub SetBottomRelease(ByVal instance As Autodesk.Revit.DB.FamilyInstance, ByVal releaseType As Integer)

        Dim DocEl As Autodesk.Revit.DB.Element = instance
        Dim RlsBC As Autodesk.Revit.DB.Parameter

        If RlsBC Is Nothing Then
            RlsBC = RevitRobotExchange.ExchangeBridge.RevitParameters.GetParameterByEnum(DocEl, Autodesk.Revit.DB.BuiltInParameter.STRUCTURAL_START_RELEASE_TYPE)
        End If

        If RlsBC Is Nothing Then
            RlsBC = RevitRobotExchange.ExchangeBridge.RevitParameters.GetParameterByEnum(DocEl, Autodesk.Revit.DB.BuiltInParameter.STRUCTURAL_BOTTOM_RELEASE_TYPE)
        End If

        If RlsBC Is Nothing Then
            RlsBC = RevitRobotExchange.ExchangeBridge.RevitParameters.GetParameterByDefinitionName(DocEl, "Bottom Release")

        End If
        If RlsBC Is Nothing Then
            RlsBC = RevitRobotExchange.ExchangeBridge.RevitParameters.GetParameterByDefinitionName(DocEl, "Start Release")

        End If

        If Not RlsBC Is Nothing Then
            Dim currentValue As Integer = RlsBC.AsInteger
            If releaseType <> currentValue Then
                If Not RlsBC.IsReadOnly Then
                    RlsBC.Set(releaseType)
                End If
            End If
        End If

    End Sub

    ''' <summary>
    ''' End-side counterpart of SetBottomRelease, using the lookup chain of GetTopRelease.
    ''' </summary>
    Sub SetTopRelease(ByVal instance As Autodesk.Revit.DB.FamilyInstance, ByVal releaseType As Integer)

        Dim DocEl As Autodesk.Revit.DB.Element = instance
        Dim RlsEC As Autodesk.Revit.DB.Parameter

        If RlsEC Is Nothing Then
            RlsEC = RevitRobotExchange.ExchangeBridge.RevitParameters.GetParameterByEnum(DocEl, Autodesk.Revit.DB.BuiltInParameter.STRUCTURAL_END_RELEASE_TYPE)
        End If

        If RlsEC Is Nothing Then
            RlsEC = RevitRobotExchange.ExchangeBridge.RevitParameters.GetParameterByEnum(DocEl, Autodesk.Revit.DB.BuiltInParameter.STRUCTURAL_TOP_RELEASE_TYPE)
        End If

        If RlsEC Is Nothing Then
            RlsEC = RevitRobotExchange.ExchangeBridge.RevitParameters.GetParameterByDefinitionName(DocEl, "Top Release")

        End If
        If RlsEC Is Nothing Then
            RlsEC = RevitRobotExchange.ExchangeBridge.RevitParameters.GetParameterByDefinitionName(DocEl, "End Release")

        End If


        If Not RlsEC Is Nothing Then
            Dim currentValue As Integer = RlsEC.AsInteger
            If releaseType <> currentValue Then
                If Not RlsEC.IsReadOnly Then
                    RlsEC.Set(releaseType)
                End If
            End If
        End If

    End Sub

#End Region

#Region "Release comparing functions - Revit parameters"

    ''' <summary>
    ''' True only when all three translation flags and the X rotation flag are 0 while both the Y
    ''' and Z rotation flags are nonzero. For example, 0,0,0,0,1,1 is true and 0,0,0,1,1,1 is false.
    ''' PullReleasesFromRobot maps a true result at the start to code 1.
    ''' </summary>
    Function IsOnlyRotationsReleased(ByVal ux As Integer, ByVal uy As Integer, ByVal uz As Integer, ByVal rx As Integer, ByVal ry As Integer, ByVal rz As Integer) As Boolean

        IsOnlyRotationsReleased = False
        If (ux = 0 And uy = 0 And uz = 0) And (rx = 0 And ry <> 0 And rz <> 0) Then
            IsOnlyRotationsReleased = True
        End If

    End Function

    ''' <summary>
    ''' Gives exactly the result of IsPartialRotationReleased for the same six flags.
    ''' </summary>
    Function IsSingleRotationReleased(ByVal ux As Integer, ByVal uy As Integer, ByVal uz As Integer, ByVal rx As Integer, ByVal ry As Integer, ByVal rz As Integer) As Boolean

        IsSingleRotationReleased = IsPartialRotationReleased(ux, uy, uz, rx, ry, rz)

    End Function

    ''' <summary>
    ''' True only when all translations are 0 and all three rotation flags are nonzero, e.g.
    ''' 0,0,0,1,1,1. A single free rotation such as 0,0,0,0,0,1 gives false.
    ''' </summary>
    Function IsPartialRotationReleased(ByVal ux As Integer, ByVal uy As Integer, ByVal uz As Integer, ByVal rx As Integer, ByVal ry As Integer, ByVal rz As Integer) As Boolean

        IsPartialRotationReleased = False
        If (ux = 0 And uy = 0 And uz = 0) And (rx <> 0 And ry <> 0 And rz <> 0) Then
            IsPartialRotationReleased = True
        End If

    End Function

    ''' <summary>
    ''' IsStartPinned and IsEndPinned both just apply IsPinnedCode, so a code means the same at
    ''' either end.
    ''' </summary>
    Function IsStartPinned(ByVal releaseType As Integer) As Boolean

        Return IsPinnedCode(releaseType)

    End Function

    Function IsEndPinned(ByVal releaseType As Integer) As Boolean

        Return IsPinnedCode(releaseType)

    End Function

    ''' <summary>
    ''' True only for code 1, the value PullReleasesFromRobot writes as sBeg. Codes 0, 2 and 3, and
    ''' the -1 for a missing parameter, all give false.
    ''' </summary>
    Function IsPinnedCode(ByVal releaseType As Integer) As Boolean

        IsPinnedCode = True
        If releaseType = 1 Then
            IsPinnedCode = True
        Else
            IsPinnedCode = False
        End If

    End Function

    ''' <summary>
    ''' True only when all six flags are 0, that is, when no component at the node is flagged.
    ''' </summary>
    Function IsNothingReleased(ByVal ux As Integer, ByVal uy As Integer, ByVal uz As Integer, ByVal rx As Integer, ByVal ry As Integer, ByVal rz As Integer) As Boolean

        IsNothingReleased = False
        If (ux = 0 And uy = 0 And uz = 0) And (rx = 0 And ry = 0 And rz = 0) Then
            IsNothingReleased = True
        End If

    End Function

    ''' <summary>
    ''' True only for code 2, the value written as sEnd when Robot reports a moment-only release.
    ''' </summary>
    Function IsBendingMomentCode(ByVal releaseType As Integer) As Boolean

        IsBendingMomentCode = True
        If releaseType = 2 Then
            IsBendingMomentCode = True
        Else
            IsBendingMomentCode = False
        End If

    End Function

    ''' <summary>
    ''' Works bitwise on the integers, not as a logical test. Not 0 is -1 (all bits set), so with
    ''' the first four flags at 0 the expression reduces to ry And rz. For 0,0,0,0,1,1 that is 1, so
    ''' the result is True; for 0,0,0,0,1,2 it is 1 And 2 = 0, giving False. A nonzero value in any
    ''' of the first four flags clears exactly the bits it has set.
    ''' </summary>
    Function IsMomentOnlyReleased(ByVal ux As Integer, ByVal uy As Integer, ByVal uz As Integer, ByVal rx As Integer, ByVal ry As Integer, ByVal rz As Integer) As Boolean

        IsMomentOnlyReleased = False
        If (Not ux And Not uy And Not uz And Not rx And ry And rz) <> 0 Then
            IsMomentOnlyReleased = True
        End If

    End Function

    ''' <summary>
    ''' True only for code 0, the value the pull routine writes when an end reports no release and
    ''' the value the push routine writes over a pinned pair.
    ''' </summary>
    Function IsFreeCode(ByVal releaseType As Integer) As Boolean

        IsFreeCode = True
        If releaseType = 0 Then
            IsFreeCode = True
        Else
            IsFreeCode = False
        End If

    End Function

    ''' <summary>
    ''' True for code 3, which the pull routine writes alongside per-component values, and for any
    ''' negative code, such as the -1 returned when no release-type parameter is found.
    ''' </summary>
    Function IsUnknownCode(ByVal releaseType As Integer) As Boolean

        IsUnknownCode = True
        If releaseType = 3 Or releaseType < 0 Then
            IsUnknownCode = True
        Else
            IsUnknownCode = False
        End If

    End Function

    ''' <summary>
    ''' True only when both the start and end release types read as code 1. The end is read only
    ''' after the start passes, and a missing parameter (-1) on either side gives false.
    ''' </summary>
    Function IsPinnedBothEnds(ByVal instance As Autodesk.Revit.DB.FamilyInstance) As Boolean

        IsPinnedBothEnds = False
        Dim startRelease As Integer = GetBottomRelease(instance)
        If IsStartPinned(startRelease) Then
            Dim endRelease As Integer = GetTopRelease(instance)
            If IsEndPinned(endRelease) Then
                IsPinnedBothEnds = True
            End If
        End If

    End Function

#End Region

    ''' <summary>
    ''' Maps a code onto the Robot end-release enum through the ByRef argument: 0 gives I_BERV_NONE,
    ''' and any other value, including 3 or -1, gives I_BERV_STD.
    ''' </summary>
    Private Sub SetReleaseValue(ByRef releaseValue As RobotOM.IRobotBarEndReleaseValue, ByVal releaseCode As Integer)
        If releaseCode <> 0 Then
            releaseValue = RobotOM.IRobotBarEndReleaseValue.I_BERV_STD
        Else
            releaseValue = RobotOM.IRobotBarEndReleaseValue.I_BERV_NONE
        End If
    End Sub

    ''' <summary>
    ''' Names codes 0, 1 and 2; any other code, such as 3, leaves the initial value unchanged.
    ''' </summary>
    Private Function GetReleaseTypeName(ByVal releaseType As Integer) As String
        Dim releaseName As String = ""
        If releaseType = 0 Then
            releaseName = "Fixed"
        ElseIf releaseType = 1 Then
            releaseName = "Pinned"
        ElseIf releaseType = 2 Then
            releaseName = "Bending moment"
        End If
        GetReleaseTypeName = releaseName
    End Function

#Region "Functions to change releases type depends on options settings"

    ''' <summary>
    ''' Sends an instance's releases to a Robot bar. It may first rewrite the Revit instance itself.
    ''' It then leaves the Robot bar untouched unless the Releases option is ReleasesUseRevit and
    ''' the bar does not yet carry a release label.
    ''' </summary>
    Sub PushReleasesToRobot(ByVal robotBar As RobotOM.RobotBar, ByVal instance As Autodesk.Revit.DB.FamilyInstance)

        Dim revitReleasesFromBuiltInParams As Boolean = RevitSections.SectionLoader.HasVersionInfo()
        ' Both operands are Boolean and And evaluates both. When both are true and the instance is
        ' pinned at both ends, both Revit release types are reset to code 0 before anything is
        ' sent, so the Revit model changes during a push.
        If (revitReleasesFromBuiltInParams And RevitRobotExchange.ExchangeBridge.SendOptions.ReleasesConvert) Then
            If IsPinnedBothEnds(instance) Then
                SetBottomRelease(instance, 0)
                SetTopRelease(instance, 0)
            End If
        End If
        ' Exits for every other Releases setting, after the Revit reset above has already been
        ' applied.
        If RevitRobotExchange.ExchangeBridge.SendOptions.Releases <> REX.DRevit2Robot.clSendOptions.ReleasesEnum.ReleasesUseRevit Then Exit Sub

        Dim hasReleaseLabel As Integer = robotBar.HasLabel(RobotOM.IRobotLabelType.I_LT_BAR_RELEASE)
        ' Not is bitwise on this Integer: a Boolean True stored as Integer is -1 and Not -1 = 0,
        ' so a bar that already has a release label exits here and keeps it. A value of 0 becomes
        ' -1, and the code goes on.
        If (Not hasReleaseLabel) = 0 Then Exit Sub

        Dim RBbegin As String = GetReleaseLabelName(instance)

        If RBbegin <> "" Then
            robotBar.SetLabel(RobotOM.IRobotLabelType.I_LT_BAR_RELEASE, RBbegin)
        End If

    End Sub

    ''' <summary>
    ''' Reads the release label of a Robot bar and writes matching release codes onto the Revit
    ''' instance, plus per-component values for code 3. Each side that no branch claims is reset to
    ''' code 0 at the end. A bar without a label, without label data, or with no released component
    ''' therefore leaves both Revit ends at 0.
    ''' </summary>
    Sub PullReleasesFromRobot(ByVal robotBar As RobotOM.RobotBar, ByVal instance As Autodesk.Revit.DB.FamilyInstance)

        ' Both constants are release codes, not end selectors: sBeg is 1 (pinned in IsPinnedCode)
        ' and sEnd is 2 (bending moment in IsBendingMomentCode). Each is written to either end
        ' below.
        Const sBeg As Integer = 1
        Const sEnd As Integer = 2

        ' These record whether the start and end were given a code, so the final reset to 0
        ' touches only unclaimed sides.
        Dim hasBeg As Boolean = False
        Dim hasEnd As Boolean = False

        '1. Check release in Robot
        If robotBar.HasLabel(RobotOM.IRobotLabelType.I_LT_BAR_RELEASE) Then
            Dim RL As RobotOM.RobotLabel = robotBar.GetLabel(RobotOM.IRobotLabelType.I_LT_BAR_RELEASE)
            If Not RL Is Nothing Then
                Dim RD As RobotOM.RobotBarReleaseData = RL.Data
                If Not RD Is Nothing Then

                    ' The three translations feed the Fx, Fy, Fz components and the three
                    ' rotations feed Mx, My, Mz when values are copied to Revit below.
                    Dim startFX As Integer = RD.StartNode.UX
                    Dim startFY As Integer = RD.StartNode.UY
                    Dim startFZ As Integer = RD.StartNode.UZ
                    Dim startMX As Integer = RD.StartNode.RX
                    Dim startMY As Integer = RD.StartNode.RY
                    Dim startMZ As Integer = RD.StartNode.RZ

                    Dim endFX As Integer = RD.EndNode.UX
                    Dim endFY As Integer = RD.EndNode.UY
                    Dim endFZ As Integer = RD.EndNode.UZ
                    Dim endMX As Integer = RD.EndNode.RX
                    Dim endMY As Integer = RD.EndNode.RY
                    Dim endMZ As Integer = RD.EndNode.RZ


                    ' A moment-only end is written as code 2 first. If the start is moment-only
                    ' too, the start also gets 2 and the sub returns at once, skipping the later
                    ' checks and the final reset. Example: both nodes at 0,0,0,0,1,1 give 2 at
                    ' both ends. With only the end at those flags, the start falls through to step
                    ' 2, where the same 0,0,0,0,1,1 gives code 1.
                    If (IsMomentOnlyReleased(endFX, endFY, endFZ, endMX, endMY, endMZ)) Then
                        SetTopRelease(instance, sEnd)

                        If (IsMomentOnlyReleased(startFX, startFY, startFZ, startMX, startMY, startMZ)) Then
                            SetBottomRelease(instance, sEnd)
                            Exit Sub
                        End If
                    End If

                    '2. check start
                    If IsOnlyRotationsReleased(startFX, startFY, startFZ, startMX, startMY, startMZ) Then
                        ' Reached when the start has its translations and X rotation at 0 with the
                        ' Y and Z rotations nonzero; it is written as code 1.
                        SetBottomRelease(instance, sBeg)
                        hasBeg = True
                    ElseIf Not IsNothingReleased(startFX, startFY, startFZ, startMX, startMY, startMZ) Then
                        ' Any other start with at least one nonzero flag becomes code 3, and each
                        ' of the six flags is copied into its matching start component parameter.
                        ' Each copy skips parameters that are missing, read-only or already equal.
                        SetBottomRelease(instance, 3)
                        SetStartValue(instance, "Fx", startFX)
                        SetStartValue(instance, "Fy", startFY)
                        SetStartValue(instance, "Fz", startFZ)
                        SetStartValue(instance, "Mx", startMX)
                        SetStartValue(instance, "My", startMY)
                        SetStartValue(instance, "Mz", startMZ)
                        hasBeg = True
                    End If
                    '3. check end 
                    If IsSingleRotationReleased(endFX, endFY, endFZ, endMX, endMY, endMZ) Then
                        ' End flags with all translations 0 and all three rotations nonzero give
                        ' code 1. This test comes first, so 0,0,0,1,1,1 ends as 1, while
                        ' 0,0,0,0,1,1 fails it and reaches the moment-only branch.
                        SetTopRelease(instance, sBeg)
                        hasEnd = True
                    ElseIf IsMomentOnlyReleased(endFX, endFY, endFZ, endMX, endMY, endMZ) Then
                        ' Code 2 was already written in step 1 for this case, so SetTopRelease
                        ' sees an equal value and changes nothing.
                        SetTopRelease(instance, sEnd)
                        hasEnd = True
                    ElseIf Not IsNothingReleased(endFX, endFY, endFZ, endMX, endMY, endMZ) Then
                        ' Any other end with a nonzero flag becomes code 3, with its six flags
                        ' copied into the end component parameters.
                        SetTopRelease(instance, 3)
                        SetEndValue(instance, "Fx", endFX)
                        SetEndValue(instance, "Fy", endFY)
                        SetEndValue(instance, "Fz", endFZ)
                        SetEndValue(instance, "Mx", endMX)
                        SetEndValue(instance, "My", endMY)
                        SetEndValue(instance, "Mz", endMZ)
                        hasEnd = True
                    End If

                End If
            End If
        End If

        ' Sides left unclaimed are reset to code 0, whether nothing was released or the label or
        ' its data was missing.
        If Not hasBeg Then
            SetBottomRelease(instance, 0)
        End If
        If Not hasEnd Then
            SetTopRelease(instance, 0)
        End If


    End Sub

#End Region

End Module

End Namespace
