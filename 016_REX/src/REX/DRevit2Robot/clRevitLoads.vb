' Collects Robot unique ids in a Visual Basic Collection. Add appends without checking, so
' duplicate ids are kept.
Namespace REX.DRevit2Robot
    Public Class clRevitLoads

        Private mUniqueIdList As Microsoft.VisualBasic.Collection

        Public Sub New()
            mUniqueIdList = New Microsoft.VisualBasic.Collection
        End Sub

        Public Sub Add(ByVal RobotUniqueId As Integer)
            mUniqueIdList.Add(RobotUniqueId)
        End Sub


    End Class
End Namespace
