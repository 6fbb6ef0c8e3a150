Option Compare Text

Namespace App.RuidMapping

    ''' <summary>
    ''' The Robot unique ids stored with the Revit project follow a renumbered Robot model: each
    ''' old id of the bar, label and case sets becomes the new one paired with it by the
    ''' synchronizer, as MapAllRuids does for a Robot numbers dictionary; the object, opening and
    ''' curtain wall sets are emptied.
    ''' </summary>
    Partial Module RuidMapper

        ''' <summary>
        ''' True when the project element carries the unique ids of an earlier send.
        ''' </summary>
        Public Function NeedsProjectInformation() As Boolean
            Dim element As Autodesk.Revit.DB.Element = RevitSections.SectionLoader.SelectedElement
            If element Is Nothing Then element = RevitSections.SectionLoader.GetProjectInfoElement()
            If element Is Nothing Then Return False
            Return Trim(RevitRobotBridge.ParameterSync.GetStringParameter(element, RevitRobotBridge.ParameterSync.RuidBarsKey)) <> ""
        End Function

        ''' <summary>
        ''' Mapping runs when a synchronizer pairs old and new ids and the ids are kept per project.
        ''' Before the analysis program is attached its version is unknown: no mapping then.
        ''' </summary>
        Public Function IsMappingActive() As Boolean
            Return RevitRobotBridge2.RevitRobotBridge3.RuidSynchronizer IsNot Nothing AndAlso RevitRobotBridge2.RevitRobotBridge3.RobotApp IsNot Nothing AndAlso HasNewerVersion()
        End Function

        Public Sub MapProjectRuids()
            If RevitRobotBridge2.RevitRobotBridge3.RuidSynchronizer Is Nothing Then Exit Sub
            RevitRobotBridge2.RevitRobotBridge3.BarIds = MappedRuids(RevitRobotBridge2.RevitRobotBridge3.BarIds)
            RevitRobotBridge2.RevitRobotBridge3.BarRuids = MappedRuids(RevitRobotBridge2.RevitRobotBridge3.BarRuids)
            RevitRobotBridge2.RevitRobotBridge3.LabelRuids = MappedRuids(RevitRobotBridge2.RevitRobotBridge3.LabelRuids)
            RevitRobotBridge2.RevitRobotBridge3.CaseRuids = MappedRuids(RevitRobotBridge2.RevitRobotBridge3.CaseRuids)
            If RevitRobotBridge2.RevitRobotBridge3.ObjectRuids IsNot Nothing Then RevitRobotBridge2.RevitRobotBridge3.ObjectRuids.Clear()
            If RevitRobotBridge2.RevitRobotBridge3.RobotUids IsNot Nothing Then RevitRobotBridge2.RevitRobotBridge3.RobotUids.Clear()
            If RevitRobotBridge2.RevitRobotBridge3.RuidsB IsNot Nothing Then RevitRobotBridge2.RevitRobotBridge3.RuidsB.Clear()
        End Sub

        Public Sub MapEntireProject()
            MapProjectRuids()
        End Sub

        ''' <summary>
        ''' Maps the ids and writes them back to the project element.
        ''' </summary>
        Public Sub UpdateRuidMappings()
            MapProjectRuids()
            If RevitRobotBridge2.RevitRobotBridge3.BarIds IsNot Nothing AndAlso RevitRobotBridge2.RevitRobotBridge3.BarRuids IsNot Nothing Then
                RevitRobotBridge.ParameterSync.WriteRuidParameters()
            End If
        End Sub

        Private Function MappedRuids(ByVal ruids As REX.DRevit2Robot.clRobotRUIDs) As REX.DRevit2Robot.clRobotRUIDs
            If ruids Is Nothing Then Return Nothing
            Dim mapped As New REX.DRevit2Robot.clRobotRUIDs
            Dim id As Object
            For Each id In ruids.RUIDsCollection
                mapped.Add(RevitRobotBridge2.RevitRobotBridge3.RuidSynchronizer.Old2New(CInt(id)))
            Next
            Return mapped
        End Function

    End Module
End Namespace
