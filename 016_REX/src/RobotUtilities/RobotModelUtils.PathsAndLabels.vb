Imports R_o = RobotOM
Imports RevitRobotExchange

Namespace RobotUtilities
    Partial Module RobotModelUtils

        ''' <summary>
        ''' Label type of the panel calculation models that the exchange gives its own names.
        ''' </summary>
        Private Const PanelCalcModelLabel As Integer = 22

        ''' <summary>
        ''' The analysis program's folder of that kind (ending with a separator); "" before the
        ''' system paths are set up.
        ''' </summary>
        Public Function GetSystemPath(ByVal pathType As syspathsLib.SYSNPathTypeDummy, ByVal path As syspathsLib.SYSNPaths) As String
            If SyspathsSetup.SyspathsBootstrap.RepProxy Is Nothing Then Return ""
            Try
                Return SyspathsSetup.SyspathsBootstrap.RepProxy.GetSystemPath(pathType, path)
            Catch ex As System.Exception
                Return ""
            End Try
        End Function

        ''' <summary>
        ''' Removes the exchange's calculation model label of that name from the model, when it
        ''' exists.
        ''' </summary>
        Public Sub RemoveLabels(ByVal labelName As String, ByVal whenPresent As Boolean)
            If ExchangeBridge.LabelServer Is Nothing Then Exit Sub
            Dim labelType As R_o.IRobotLabelType = CType(PanelCalcModelLabel, R_o.IRobotLabelType)
            If whenPresent AndAlso Not ExchangeBridge.LabelServer.IsAvailable(labelType, labelName) Then Exit Sub
            ' late-bound: the label server's object answers Delete
            Dim labels As Object = ExchangeBridge.LabelServer
            labels.Delete(labelType, labelName)
        End Sub

        ''' <summary>
        ''' Deletes the groups that a module made for its own work (their names start with the
        ''' module code).
        ''' </summary>
        Public Sub DeleteTempGroup(ByVal moduleCode As String, ByVal allGroups As Boolean)
            If ExchangeBridge.RobotStructure Is Nothing Then Exit Sub
            ' late-bound: the group server's object answers Delete
            Dim groups As Object = ExchangeBridge.RobotStructure.GroupObjects
            Dim toDelete As New List(Of Integer)
            Dim number As Integer = groups.FindFirst()
            While number > 0
                Dim name As String = "", objects As String = "", typeName As String = ""
                groups.GetContents(number, name, objects, typeName)
                If name IsNot Nothing AndAlso name.StartsWith(moduleCode, StringComparison.OrdinalIgnoreCase) Then
                    toDelete.Add(number)
                    If Not allGroups Then Exit While
                End If
                Dim nextNumber As Integer = groups.FindNext(number)
                If nextNumber <= number Then Exit While
                number = nextNumber
            End While
            For Each groupNumber As Integer In toDelete
                groups.Delete(groupNumber)
            Next
        End Sub

    End Module
End Namespace
