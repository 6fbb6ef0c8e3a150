Option Compare Text

Namespace ElementMapping
Partial Class ElementIdMapper

    ''' <summary>
    ''' The number of the Robot bar sent from this Revit element id (the map keeps the bar's unique
    ''' id); 0 when none was sent.
    ''' </summary>
    Private Function RobotIdOf(ByVal revitId As Integer) As Integer
        Dim map As App.IdMapping.IdMap = RevitRobotExchange.ExchangeBridge.BarElementMap
        If map Is Nothing Then Return 0
        If Not map._reverseMap.Exists(revitId) Then Return 0
        Return Bars().FindWithId(CInt(map._reverseMap.Item(revitId)))
    End Function

    ''' <summary>
    ''' The Revit element id of the element sent as this Robot bar (by its number; the map keeps its
    ''' unique id); 0 when none.
    ''' </summary>
    Private Function RevitIdOf(ByVal robotId As Integer) As Integer
        Dim map As App.IdMapping.IdMap = RevitRobotExchange.ExchangeBridge.BarElementMap
        If map Is Nothing OrElse Bars().Exist(robotId) = 0 Then Return 0
        Dim uniqueId As Integer = Bars().Get(robotId).UniqueId
        If Not map._forwardMap.Exists(uniqueId) Then Return 0
        Return CInt(map._forwardMap.Item(uniqueId))
    End Function

    ''' <summary>
    ''' The bars of the structure of the running Robot.
    ''' </summary>
    Private Function Bars() As RobotOM.RobotBarServer
        Return New RobotOM.RobotApplicationClass().Project.Structure.Bars
    End Function

End Class
End Namespace
