' Rigid-link record for a beam: the Revit element plus the Robot start and end node numbers, all
' set together by SetElem.
Imports REX.Foundation
Imports REX.Geometry

Namespace REX.DRevit2Robot
Public Class clRigidLinkBeam
	Inherits clRigidLinkElement

	Public RMStartNode As Integer
	Public RMEndNode As Integer
	Public Sub SetElem(RSElement As Autodesk.Revit.DB.Element, RMStartNode As Integer, RMEndNode As Integer)
		Me.RSElement = RSElement
		Me.RMStartNode = RMStartNode
		Me.RMEndNode = RMEndNode
	End Sub
End Class
End Namespace
