' Collects super-bar items and creates them in Robot. CreateInRM first imports the items whose
' number is in neither the bar server nor the object server. Items whose number clashes are
' deferred, then given BarServer.FreeNumber and imported.
Imports REX.Foundation
Imports REX.Geometry

Namespace REX.DRevit2Robot
Partial Public Class clRobotSuperBars
	Private mcolSuperBars As New Collection
	Const FIRST_ITEM As Integer = 1

	Public Function Add(Optional Number As Integer = 0, Optional UniqueId As Integer = 0) As clSuperBarItem
		Dim newSuperBarItem As New clSuperBarItem
		mcolSuperBars.Add(newSuperBarItem)
		newSuperBarItem.Number = Number
		newSuperBarItem.UniqueId = UniqueId
		Add = newSuperBarItem
	End Function
	Public Sub CreateInRM()
		Dim colNumbers As New Collection
		Dim nItem As Integer
		Dim clsItem As clSuperBarItem
		' colNumbers stores 1-based list positions, not bar numbers. For items numbered 5 and 7
		' where 5 already exists, 7 is imported first and 5 is renumbered afterwards.
		For nItem = FIRST_ITEM To mcolSuperBars.Count
			clsItem = mcolSuperBars(nItem)
			If (RevitRobotExchange.ExchangeBridge.BarServer.Exist(clsItem.Number) Or RevitRobotExchange.ExchangeBridge.ObjectServer.Exist(clsItem.Number)) Then
				colNumbers.Add(nItem)
			Else
				importSuperBarToRM(clsItem)
			End If
		Next
		For nItem = FIRST_ITEM To colNumbers.Count
			clsItem = mcolSuperBars(colNumbers(nItem))
			If Not clsItem Is Nothing Then
				clsItem.Number = RevitRobotExchange.ExchangeBridge.BarServer.FreeNumber
				importSuperBarToRM(clsItem)
			End If
		Next
	End Sub
End Class
End Namespace
