Namespace REX.DRevit2Robot
''' <summary>
''' A Robot super bar lists, in ElementIds, the numbers of its member bars.
''' </summary>
Partial Public Class clRobotSuperBars
	Private Const ArchiveVersion As Integer = 1

	''' <summary>
	''' Makes the super bar in Robot again: a polyline object under its number through the nodes of
	''' its member bars (ElementIds holds their numbers), with the labels recorded for it. Members
	''' missing from the structure are left out; without two points nothing is made.
	''' </summary>
	Private Sub importSuperBarToRM(ByVal clsItem As clSuperBarItem)
		Dim points As New List(Of RobotOM.RobotNode)
		Dim barNumber As Object
		For Each barNumber In clsItem.ElementIds
			If RevitRobotExchange.ExchangeBridge.BarServer.Exist(CInt(barNumber)) <> 0 Then
				Dim bar As RobotOM.RobotBar = RevitRobotExchange.ExchangeBridge.BarServer.Get(CInt(barNumber))
				If points.Count = 0 Then points.Add(RevitRobotExchange.ExchangeBridge.NodeServer.Get(bar.StartNode))
				points.Add(RevitRobotExchange.ExchangeBridge.NodeServer.Get(bar.EndNode))
			End If
		Next
		If points.Count < 2 Then Exit Sub
		Dim pointsArray As RobotOM.RobotPointsArray = RevitRobotExchange.ExchangeBridge.PointsArray
		pointsArray.SetSize(points.Count)
		Dim i As Integer
		For i = 0 To points.Count - 1
			pointsArray.Set(i + 1, points(i).X, points(i).Y, points(i).Z)
		Next
		RevitRobotExchange.ExchangeBridge.ObjectServer.CreatePolyline(clsItem.Number, pointsArray)
		If Trim(clsItem.Labels) <> "" Then
			LabelServices.LabelStringCodec.ApplyObjectLabels(RevitRobotExchange.ExchangeBridge.ObjectServer.Get(clsItem.Number), clsItem.Labels)
		End If
	End Sub

	Public Sub Store(ByRef archive As String)
		archive = archive & Trim(Str(ArchiveVersion)) & "|"
		Dim clsItem As clSuperBarItem
		For Each clsItem In mcolSuperBars
			clsItem.Store(archive)
		Next
	End Sub

	Public Sub Retrieve(ByVal archive As String)
		If archive Is Nothing OrElse Len(archive) = 0 Then Exit Sub
		Dim pos As Integer = InStr(archive, "|")
		If pos <= 0 Then Exit Sub
		Dim version As Integer = CInt(Val(Left(archive, pos - 1)))
		pos += 1
		Do While pos <= Len(archive)
			Dim clsItem As New clSuperBarItem
			If Not clsItem.Retrieve(archive, pos, version) Then Exit Do
			mcolSuperBars.Add(clsItem)
		Loop
	End Sub
End Class
End Namespace
