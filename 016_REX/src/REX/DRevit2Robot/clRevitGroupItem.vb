' Holds one backed-up Revit group's id, type and member elements.
Namespace REX.DRevit2Robot
    Public Class clRevitGroupItem
        Public Id As Autodesk.Revit.DB.ElementId
        Public Elements As Autodesk.Revit.DB.ElementSet
        Public GroupType As Autodesk.Revit.DB.GroupType
    End Class
End Namespace
