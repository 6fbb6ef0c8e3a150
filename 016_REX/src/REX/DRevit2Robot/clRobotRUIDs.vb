' Set of Robot unique ids held in a keyed Collection whose key is the id's trimmed text, so 42 is
' keyed as "42". Add and Remove check the key first, so duplicates and absent ids are ignored, and
' RUIDsCollection returns the same Collection instance.
Imports REX.Foundation
Imports REX.Geometry

Namespace REX.DRevit2Robot
Public Class clRobotRUIDs
	Private mcolRUIDs As New Collection

	Public Sub Add(RobotUniqueId As Integer)
		If mcolRUIDs.Contains(Trim(Str(RobotUniqueId))) = False Then
			mcolRUIDs.Add(RobotUniqueId, Trim(Str(RobotUniqueId)))
		End If
	End Sub
	Public Sub Remove(RobotUniqueId As Integer)
		If mcolRUIDs.Contains(Trim(Str(RobotUniqueId))) = True Then
			mcolRUIDs.Remove(Trim(Str(RobotUniqueId)))
		End If
	End Sub
	Public Sub Clear()
		mcolRUIDs.Clear()
	End Sub
	Public ReadOnly Property RUIDsCollection() As Collection
		Get
			RUIDsCollection = mcolRUIDs
		End Get
	End Property
End Class
End Namespace
