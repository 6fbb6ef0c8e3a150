' Base rigid-link record holding a Revit element; Reset clears it to Nothing.
Imports REX.Foundation
Imports REX.Geometry

Namespace REX.DRevit2Robot
Public Class clRigidLinkElement
	Public RSElement As Autodesk.Revit.DB.Element = Nothing

	Public Sub Reset()
		Me.RSElement = Nothing
	End Sub
End Class
End Namespace
