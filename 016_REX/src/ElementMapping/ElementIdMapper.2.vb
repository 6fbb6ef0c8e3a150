Option Compare Text

Namespace ElementMapping
Partial Class ElementIdMapper

    ''' <summary>
    ''' The Robot unique id of the bar sent from this Revit element id; 0 when none was sent.
    ''' </summary>
    Private Function RobotIdOf(ByVal revitId As Integer) As Integer
        Dim map As App.IdMapping.IdMap = RevitRobotBridge2.RevitRobotBridge3.BarElementMap
        If map Is Nothing Then Return 0
        If Not map._reverseMap.Exists(revitId) Then Return 0
        Return CInt(map._reverseMap.Item(revitId))
    End Function

    ''' <summary>
    ''' The Revit element id of the element sent as this Robot bar; 0 when none.
    ''' </summary>
    Private Function RevitIdOf(ByVal robotId As Integer) As Integer
        Dim map As App.IdMapping.IdMap = RevitRobotBridge2.RevitRobotBridge3.BarElementMap
        If map Is Nothing Then Return 0
        If Not map._forwardMap.Exists(robotId) Then Return 0
        Return CInt(map._forwardMap.Item(robotId))
    End Function

End Class
End Namespace
