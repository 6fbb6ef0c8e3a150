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
            Return RevitRobotExchange.ExchangeBridge.RuidSynchronizer IsNot Nothing AndAlso RevitRobotExchange.ExchangeBridge.RobotApp IsNot Nothing AndAlso HasNewerVersion()
        End Function

        Public Sub MapProjectRuids()
            If RevitRobotExchange.ExchangeBridge.RuidSynchronizer Is Nothing Then Exit Sub
            RevitRobotExchange.ExchangeBridge.BarIds = MappedRuids(RevitRobotExchange.ExchangeBridge.BarIds)
            RevitRobotExchange.ExchangeBridge.BarRuids = MappedRuids(RevitRobotExchange.ExchangeBridge.BarRuids)
            RevitRobotExchange.ExchangeBridge.LabelRuids = MappedRuids(RevitRobotExchange.ExchangeBridge.LabelRuids)
            RevitRobotExchange.ExchangeBridge.CaseRuids = MappedRuids(RevitRobotExchange.ExchangeBridge.CaseRuids)
            If RevitRobotExchange.ExchangeBridge.ObjectRuids IsNot Nothing Then RevitRobotExchange.ExchangeBridge.ObjectRuids.Clear()
            If RevitRobotExchange.ExchangeBridge.RobotUids IsNot Nothing Then RevitRobotExchange.ExchangeBridge.RobotUids.Clear()
            If RevitRobotExchange.ExchangeBridge.RuidsB IsNot Nothing Then RevitRobotExchange.ExchangeBridge.RuidsB.Clear()
        End Sub

        Public Sub MapEntireProject()
            MapProjectRuids()
        End Sub

        ''' <summary>
        ''' Maps the ids and writes them back to the project element.
        ''' </summary>
        Public Sub UpdateRuidMappings()
            MapProjectRuids()
            If RevitRobotExchange.ExchangeBridge.BarIds IsNot Nothing AndAlso RevitRobotExchange.ExchangeBridge.BarRuids IsNot Nothing Then
                RevitRobotBridge.ParameterSync.WriteRuidParameters()
            End If
        End Sub

        Private Function MappedRuids(ByVal ruids As REX.DRevit2Robot.clRobotRUIDs) As REX.DRevit2Robot.clRobotRUIDs
            If ruids Is Nothing Then Return Nothing
            Dim mapped As New REX.DRevit2Robot.clRobotRUIDs
            Dim id As Object
            For Each id In ruids.RUIDsCollection
                mapped.Add(RevitRobotExchange.ExchangeBridge.RuidSynchronizer.Old2New(CInt(id)))
            Next
            Return mapped
        End Function

    End Module
End Namespace
