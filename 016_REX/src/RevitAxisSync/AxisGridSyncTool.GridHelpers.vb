Option Compare Text
Imports Autodesk.Revit.DB
Imports REX.DRevit2Robot
Imports RobotOM
Imports LevelSync
Imports RevitSections

Namespace RevitAxisSync
Partial Module AxisGridSyncTool

    ''' <summary>
    ''' Extent of the grid as the view shows it; Nothing when the view does not show it.
    ''' </summary>
    Private Function GetGridExtents(ByVal grid As Grid, ByVal view As View) As BoundingBoxXYZ
        Try
            Return grid.BoundingBox(view)
        Catch ex As System.Exception
            Return Nothing
        End Try
    End Function

    ''' <summary>
    ''' Name of the Robot axis grid made for a group of Revit grids: "Revit" and the names of the
    ''' group's lowest and highest levels (one name when they are the same level), else the group
    ''' key. The name is remembered, so that the grid is not turned into levels again.
    ''' </summary>
    Private Function BuildAxisGridName(ByVal axisManager As RobotStructuralAxisGridMngr, ByVal groupKey As String, ByVal groupElements As ElementSet, _
                                       ByVal lowerIndex As Integer, ByVal upperIndex As Integer) As String
        Dim lowerName As String = Trim(LevelTable.GetLevelName(lowerIndex))
        Dim upperName As String = Trim(LevelTable.GetLevelName(upperIndex))
        Dim gridName As String
        If lowerName = "" And upperName = "" Then
            gridName = "Revit " & groupKey
        ElseIf lowerIndex = upperIndex Or upperName = "" Then
            gridName = "Revit " & lowerName
        Else
            gridName = "Revit " & lowerName & " - " & upperName
        End If
        gridNameMap(groupKey) = gridName
        Return gridName
    End Function

    ''' <summary>
    ''' A grid that this tool made from Revit grids gives no levels back.
    ''' </summary>
    Private Function ShouldSkipLevels(ByVal axisGrid As RobotStructuralAxisGridCartesian) As Boolean
        Return gridNameMap.ContainsValue(axisGrid.Name)
    End Function

    ''' <summary>
    ''' A new axis grid starts unrotated unless it is to keep a rotation.
    ''' </summary>
    Private Sub InitializeAxisGrid(ByVal axisGrid As RobotStructuralAxisGridCartesian, ByVal keepRotation As Boolean)
        If keepRotation Then Exit Sub
        axisGrid.RotationAxis = IRobotGeoCoordinateAxis.I_GCA_NONE
        axisGrid.RotationAngle = 0
    End Sub

    ''' <summary>
    ''' A Revit grid line of that name between two points of the axis grid (meters), turned about
    ''' Z by the grid's angle when it is rotated and moved by its origin.
    ''' </summary>
    Private Sub CreateRevitGrid(ByVal CreDoc As Autodesk.Revit.Creation.Document, ByVal axisName As String, _
                                ByVal x1 As Double, ByVal y1 As Double, ByVal z1 As Double, ByVal x2 As Double, ByVal y2 As Double, ByVal z2 As Double, _
                                ByVal originX As Double, ByVal originY As Double, ByVal originZ As Double, ByVal rotateAboutZ As Boolean, ByVal rotationAngle As Double)
        If rotateAboutZ Then
            RotateInPlane(x1, y1, rotationAngle)
            RotateInPlane(x2, y2, rotationAngle)
        End If
        Dim startPoint As XYZ = clTransform.Instance.PointRSA2RST(x1 + originX, y1 + originY, z1 + originZ)
        Dim endPoint As XYZ = clTransform.Instance.PointRSA2RST(x2 + originX, y2 + originY, z2 + originZ)
        If startPoint.DistanceTo(endPoint) < Tolerance Then Exit Sub
        Try
            Dim gridLine As Line = SectionLoader.RevitApplication.Create.NewLineBound(startPoint, endPoint)
            Dim newGrid As Grid = CreDoc.NewGrid(gridLine)
            If newGrid IsNot Nothing AndAlso Trim(axisName) <> "" Then newGrid.Name = axisName
        Catch ex As System.Exception
            ' A grid of that name exists already: the new grid keeps the name the host gave it.
        End Try
    End Sub

End Module
End Namespace
