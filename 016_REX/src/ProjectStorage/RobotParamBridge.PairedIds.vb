Option Compare Text

Namespace ProjectStorage
Partial Friend Class RobotParamBridge

    ''' <summary>
    ''' The Robot reference stored with the sent selection for a Revit element id; 0 when the id
    ''' was not sent.
    ''' </summary>
    Private Function FindPairedId(ByVal revitId As Integer) As Integer
        LoadSelectionPairs()
        Dim robotId As Integer = 0
        If selectionPairs.TryGetValue(revitId, robotId) Then
            Return robotId
        End If
        Return 0
    End Function

End Class
End Namespace
