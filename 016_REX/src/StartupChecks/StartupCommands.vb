' Runs the startup steps in a fixed order: an optional section check, saving super bars to the
' project, mapping the whole project when it is not yet synced and the update scope is the entire
' project, and finally selecting modified elements in the UI when that option is set.
Imports REX.DRevit2Robot
Imports RevitRobotBridge
Imports RevitRobotExchange
Imports App.RuidMapping
Imports RevitFamilyTools

Namespace StartupChecks
    Module StartupCommands

        ''' <summary>
        ''' Checks the sections, saves the settings and shows the modified elements.
        ''' </summary>
        ''' <remarks></remarks>
        Public Sub RunStartupChecks()
            If ExchangeBridge.Journal.UserInteraction() AndAlso IntPtr.Size = 4 Then Call SectionsCommon.AllSectionsFound()

            Call ParameterSync.SaveSuperBarsToProject()

            If Not ExchangeBridge.IsSynced AndAlso ExchangeBridge.UpdateOptions.Selection = clUpdateOptions.SelectionEnum.EntireProject Then
                Call RuidMapper.MapEntireProject()
            End If

            If ExchangeBridge.UpdateOptions.ShowModified Then
                Call RevitFamilyUtils.SelectElementsInUi()
            End If
        End Sub

    End Module
End Namespace
