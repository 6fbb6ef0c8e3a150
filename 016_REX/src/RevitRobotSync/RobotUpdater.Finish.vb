Option Compare Text

Namespace RevitRobotSync
Partial Module RobotUpdater

    ''' <summary>
    ''' The analysis program is left to the user: the updater lets go of it and of its project, and
    ''' no update stays pending for it.
    ''' </summary>
    Public Sub CloseRobotApplication(ByVal application As RobotOM.RobotApplication)
        ReleaseRobotObjects()
        ResetUpdatePending()
    End Sub

    ''' <summary>
    ''' An interactive update has run: nothing is pending any more.
    ''' </summary>
    Public Sub FinishUpdate()
        ResetUpdatePending()
    End Sub

End Module
End Namespace
