Option Compare Text

Namespace App.RevitRobot
Partial Module BarReleaseHelper

    ''' <summary>
    ''' Name of the Robot release label of the instance's two end releases, e.g. "Pinned - Fixed";
    ''' user-defined ends read their six components. "" when neither end is released (or no
    ''' release is known). The label is made in Robot when it does not exist yet.
    ''' </summary>
    Function GetReleaseLabelName(ByVal instance As Autodesk.Revit.DB.FamilyInstance) As String
        Dim startType As Integer = GetBottomRelease(instance)
        Dim endType As Integer = GetTopRelease(instance)
        If startType < 0 Or endType < 0 Then Return ""

        Dim startComponents() As Integer = ReleaseComponents(instance, startType, True)
        Dim endComponents() As Integer = ReleaseComponents(instance, endType, False)
        If IsNothingReleased(startComponents(0), startComponents(1), startComponents(2), startComponents(3), startComponents(4), startComponents(5)) _
            And IsNothingReleased(endComponents(0), endComponents(1), endComponents(2), endComponents(3), endComponents(4), endComponents(5)) Then
            Return ""
        End If

        Dim labelName As String = ReleaseEndName(startType, startComponents) & " - " & ReleaseEndName(endType, endComponents)
        Dim labelServer As RobotOM.RobotLabelServer = RevitRobotExchange.ExchangeBridge.LabelServer
        If Not labelServer.IsAvailable(RobotOM.IRobotLabelType.I_LT_BAR_RELEASE, labelName) Then
            Dim label As RobotOM.RobotLabel = labelServer.Create(RobotOM.IRobotLabelType.I_LT_BAR_RELEASE, labelName)
            If label Is Nothing Then Return ""
            Dim data As RobotOM.RobotBarReleaseData = label.Data
            SetEndReleases(data.StartNode, startComponents)
            SetEndReleases(data.EndNode, endComponents)
            labelServer.Store(label)
        End If
        Return labelName
    End Function

    ''' <summary>
    ''' Released components (UX, UY, UZ, RX, RY, RZ; nonzero: released) of a release type: pinned
    ''' frees both bending rotations, bending moment the main one, user-defined reads them.
    ''' </summary>
    Private Function ReleaseComponents(ByVal instance As Autodesk.Revit.DB.FamilyInstance, ByVal releaseType As Integer, ByVal atStart As Boolean) As Integer()
        Dim components(5) As Integer
        If IsPinnedCode(releaseType) Then
            components(4) = 1
            components(5) = 1
        ElseIf IsBendingMomentCode(releaseType) Then
            components(4) = 1
        ElseIf releaseType = 3 Then
            Dim names() As String = {"Fx", "Fy", "Fz", "Mx", "My", "Mz"}
            Dim i As Integer
            For i = 0 To 5
                If atStart Then
                    components(i) = GetStartValue(instance, names(i))
                Else
                    components(i) = GetEndValue(instance, names(i))
                End If
            Next
        End If
        Return components
    End Function

    Private Function ReleaseEndName(ByVal releaseType As Integer, ByVal components() As Integer) As String
        Dim name As String = GetReleaseTypeName(releaseType)
        If name <> "" Then Return name
        Dim codes() As String = {"UX", "UY", "UZ", "RX", "RY", "RZ"}
        Dim i As Integer
        For i = 0 To 5
            If components(i) <> 0 Then name = name & codes(i)
        Next
        If name = "" Then name = GetReleaseTypeName(0)
        Return name
    End Function

    Private Sub SetEndReleases(ByVal endData As RobotOM.RobotBarEndReleaseData, ByVal components() As Integer)
        Dim value As RobotOM.IRobotBarEndReleaseValue
        SetReleaseValue(value, components(0)) : endData.UX = value
        SetReleaseValue(value, components(1)) : endData.UY = value
        SetReleaseValue(value, components(2)) : endData.UZ = value
        SetReleaseValue(value, components(3)) : endData.RX = value
        SetReleaseValue(value, components(4)) : endData.RY = value
        SetReleaseValue(value, components(5)) : endData.RZ = value
    End Sub

End Module
End Namespace
