' Maps each Revit element's integer id to a Robot unique id; the first id recorded for an element
' is kept and later ones are ignored, and Clear empties the map.
Imports REX.Foundation
Imports REX.Geometry

Namespace REX.DRevit2Robot
Public Class clRobotElemRUIDs
	Private mdicElems As Scripting.Dictionary

	Public Sub New()
		mdicElems = CreateObject("Scripting.Dictionary")
	End Sub
	Public Sub Add(Elem As Autodesk.Revit.DB.Element, RobotUniqueId As Integer)
		If mdicElems.Exists(Elem.Id.IntegerValue) = False Then
			mdicElems.Add(Elem.Id.IntegerValue, RobotUniqueId)
		End If
	End Sub
	Public Sub Clear()
		mdicElems.RemoveAll()
	End Sub
End Class
End Namespace
