Namespace REX.DRevit2Robot
''' <summary>
''' mdicNewRUIDs maps an element's old Robot unique id (recorded by SetOldRUID) to its new one.
''' </summary>
Partial Public Class clRobotRUIDSynchronizer
	''' <summary>
	''' Pairs the element's new Robot unique id with the old one recorded for it; an element without
	''' an old id, or an old id already paired, is skipped.
	''' </summary>
	Public Sub SetNewRUID(ByVal ElemId As Autodesk.Revit.DB.ElementId, ByVal RobotUniqueId As Integer)
		If ElemId Is Nothing OrElse RobotUniqueId <= 0 Then Exit Sub
		If mdicOldRUIDs.Exists(ElemId.IntegerValue) = False Then Exit Sub
		Dim oldRuid As Integer = CInt(mdicOldRUIDs.Item(ElemId.IntegerValue))
		If mdicNewRUIDs.Exists(oldRuid) = False Then
			mdicNewRUIDs.Add(oldRuid, RobotUniqueId)
		End If
	End Sub
	''' <summary>
	''' The new unique id paired with the old one; the old id itself when it has none.
	''' </summary>
	Public Function Old2New(ByVal OldRUID As Integer) As Integer
		If mdicNewRUIDs.Exists(OldRUID) Then Return CInt(mdicNewRUIDs.Item(OldRUID))
		Return OldRUID
	End Function
End Class
End Namespace
