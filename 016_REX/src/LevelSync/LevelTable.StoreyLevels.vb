Option Compare Text

Namespace LevelSync
Partial Module LevelTable

    ''' <summary>
    ''' Tolerance (meters) under which two elevations are the same level.
    ''' </summary>
    Private Const SameElevation As Double = 0.000001

    ''' <summary>
    ''' The elevation (meters) of the bottom of the Robot storey with the given index (1-based).
    ''' </summary>
    Private Function GetStoreyBase(ByVal storeyIndex As Integer) As Double
        Return RevitRobotExchange.ExchangeBridge.RobotStructure.Storeys.Get(storeyIndex).Level
    End Function

    ''' <summary>
    ''' The elevation (meters) of the top of the Robot storey: its bottom plus its height. The
    ''' level named after the storey stands there.
    ''' </summary>
    Private Function GetStoreyTop(ByVal storeyIndex As Integer) As Double
        Dim storey As RobotOM.RobotStorey = RevitRobotExchange.ExchangeBridge.RobotStructure.Storeys.Get(storeyIndex)
        Return storey.Level + storey.Height
    End Function

    ''' <summary>
    ''' Sets the flag of every storey slot that a level with its name already holds at its
    ''' elevation (slot 0: "---" at the bottom of storey 1); those storeys need nothing.
    ''' </summary>
    Private Sub MarkMatchedStoreys(ByVal storeyFlags() As Integer)
        Dim storeyTotal As Integer = RevitRobotExchange.ExchangeBridge.RobotStructure.Storeys.Count
        Dim s As Integer, i As Integer
        For s = 0 To storeyTotal
            Dim name As String
            Dim elevation As Double
            If s = 0 Then
                If storeyTotal < 1 Then Exit For
                name = "---"
                elevation = GetStoreyBase(1)
            Else
                name = RevitRobotExchange.ExchangeBridge.RobotStructure.Storeys.Get(s).Name
                elevation = GetStoreyTop(s)
            End If
            For i = 0 To levelCount - 1
                If levelNames(i) = name AndAlso System.Math.Abs(levelElevations(i) - elevation) < SameElevation Then
                    storeyFlags(s) = 1
                    Exit For
                End If
            Next i
        Next s
    End Sub

    ''' <summary>
    ''' A level can move to the elevation when no other level stands there.
    ''' </summary>
    Private Function CanMoveLevel(ByVal levelIndex As Integer, ByVal elevation As Double) As Boolean
        Dim i As Integer
        For i = 0 To levelCount - 1
            If i <> levelIndex AndAlso System.Math.Abs(levelElevations(i) - elevation) < SameElevation Then
                Return False
            End If
        Next
        Return True
    End Function

    ''' <summary>
    ''' Moves the Revit level and its entry to the elevation (meters).
    ''' </summary>
    Private Sub MoveLevel(ByVal levelIndex As Integer, ByVal elevation As Double)
        Dim level As Autodesk.Revit.DB.Level = TryCast(RevitSections.SectionLoader.GetElement(levelIds(levelIndex)), Autodesk.Revit.DB.Level)
        If level Is Nothing Then Return
        level.Elevation = elevation / FeetToMeters
        levelElevations(levelIndex) = elevation
        RevitRobotExchange.ExchangeBridge.ErrorLog.WriteEntry(Localization.LocalizedStrings.LevelMoved() & " '" & levelNames(levelIndex) & "': " & Trim(Str(elevation)), -1, False, False, True)
    End Sub

    ''' <summary>
    ''' The level that an element refers to follows the element's elevation (meters) from the
    ''' analysis model, unless another level stands there already.
    ''' </summary>
    Private Sub UpdateLevelElevation(ByVal level As Autodesk.Revit.DB.Level, ByVal elevation As Double)
        Dim i As Integer
        For i = 0 To levelCount - 1
            If levelIds(i) IsNot Nothing AndAlso levelIds(i).IntegerValue = level.Id.IntegerValue Then
                If System.Math.Abs(levelElevations(i) - elevation) >= SameElevation AndAlso CanMoveLevel(i, elevation) Then
                    MoveLevel(i, elevation)
                End If
                Return
            End If
        Next
    End Sub

    ''' <summary>
    ''' A level made by the update gets its structural plan view, as a level drawn by hand does.
    ''' </summary>
    Private Sub CreateLevelPlan(ByVal document As Autodesk.Revit.Creation.Document, ByVal level As Autodesk.Revit.DB.Level)
        If level Is Nothing Then Return
        Try
            document.NewViewPlan(Nothing, level, Autodesk.Revit.DB.ViewType.EngineeringPlan)
        Catch ex As System.Exception
            ' A plan of that name exists already: the level keeps it.
        End Try
    End Sub

    ''' <summary>
    ''' The levels of the table, sorted, become the Robot storeys as the update reads them back
    ''' (GetStoreyElevation): each level above the lowest names the storey that ends at it, from
    ''' the level below; the lowest level is the bottom of the first storey (the "---" slot).
    ''' </summary>
    Public Sub SendLevels()
        If levelCount = 0 Then Return
        SortLevels()
        Dim i As Integer
        For i = 1 To levelCount - 1
            Dim storey As RobotOM.RobotStorey = RevitRobotExchange.ExchangeBridge.RobotStructure.Storeys.Create(levelNames(i))
            If storey IsNot Nothing Then
                storey.Level = levelElevations(i - 1)
                storey.Height = levelElevations(i) - levelElevations(i - 1)
            End If
        Next
    End Sub

End Module
End Namespace
