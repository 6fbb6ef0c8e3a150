' Rigid-link record for a column: the Revit element plus the top node's user number and its X, Y
' and Z coordinates, all assigned in one SetElem call.
Imports REX.Foundation
Imports REX.Geometry

Namespace REX.DRevit2Robot
Public Class clRigidLinkColumn
	Inherits clRigidLinkElement

	Public TopRMUserNumber As Integer
	Public TopX As Double
	Public TopY As Double
	Public TopZ As Double
	Public Sub SetElem(RSElement As Autodesk.Revit.DB.Element, TopRMUserNumber As Integer, TopX As Double, TopY As Double, TopZ As Double)
		Me.RSElement = RSElement
		Me.TopRMUserNumber = TopRMUserNumber
		Me.TopX = TopX
		Me.TopY = TopY
		Me.TopZ = TopZ
	End Sub
End Class
End Namespace
