' Rewrites id mappings in a Robot numbers dictionary and checks a Robot version condition.
' MapAllRuids walks several id collections from ExchangeBridge. In four of them, each id is set to
' the number RuidSynchronizer.Old2New gives for it; in the other three, each id is set to 0. The
' clearing passes run after the mapping passes, so they are the last Set calls for any id that
' also appears in a mapped collection.
Option Compare Text

Imports Autodesk.Revit.DB

Namespace App.RuidMapping


    Module RuidMapper


        ''' <summary>
        ''' True only when the cached Robot version number is above 20 and NeedsProjectInformation
        ''' also returns True; NeedsProjectInformation is not called otherwise.
        ''' </summary>
        Public Function HasNewerVersion() As Boolean

            HasNewerVersion = False
            If RobotVersionChecks.RobotVersionCache.GetVersionNumber() > 20 Then
                HasNewerVersion = NeedsProjectInformation()
            End If

        End Function


        Public Sub MapAllRuids(ByVal loRobotDictionary As RobotOM.RobotNumbersDictionary)
            MapRuids(RevitRobotExchange.ExchangeBridge.BarIds, loRobotDictionary)

            MapRuids(RevitRobotExchange.ExchangeBridge.BarRuids, loRobotDictionary)

            MapRuids(RevitRobotExchange.ExchangeBridge.LabelRuids, loRobotDictionary)

            MapRuids(RevitRobotExchange.ExchangeBridge.CaseRuids, loRobotDictionary)

            ClearRuids(RevitRobotExchange.ExchangeBridge.ObjectRuids, loRobotDictionary)

            ClearRuids(RevitRobotExchange.ExchangeBridge.RobotUids, loRobotDictionary)

            ClearRuids(RevitRobotExchange.ExchangeBridge.RuidsB, loRobotDictionary)
        End Sub


        Private Sub MapRuids(ByVal loRobotRUIDs As REX.DRevit2Robot.clRobotRUIDs, _
                              ByVal loRobotDictionary As RobotOM.RobotNumbersDictionary)
            Dim liIndex As Integer
            Dim liID As Integer

            Dim liRobotia1 As Integer

            ' RUIDsCollection is indexed from 1 to Count; an empty collection makes no Set calls.
            For liIndex = 1 To loRobotRUIDs.RUIDsCollection.Count
                liID = loRobotRUIDs.RUIDsCollection.Item(liIndex)
                liRobotia1 = RevitRobotExchange.ExchangeBridge.RuidSynchronizer.Old2New(liID)
                loRobotDictionary.Set(liID, liRobotia1)
            Next
        End Sub

        Private Sub ClearRuids(ByVal loRobotRUIDsCorrespond As REX.DRevit2Robot.clRobotRUIDs, _
                              ByVal loRobotDictionary As RobotOM.RobotNumbersDictionary)
            Dim liIndex As Integer
            Dim liID As Integer

            Dim liRobotia1 As Integer

            For liIndex = 1 To loRobotRUIDsCorrespond.RUIDsCollection.Count
                liID = loRobotRUIDsCorrespond.RUIDsCollection.Item(liIndex)
                ' Every id in these collections is paired with 0 instead of a mapped number.
                liRobotia1 = 0
                loRobotDictionary.Set(liID, liRobotia1)
            Next

        End Sub


    End Module
End Namespace
