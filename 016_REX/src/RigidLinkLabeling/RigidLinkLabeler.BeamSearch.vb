Option Compare Text
Imports REX.DRevit2Robot

Namespace RigidLinkLabeling
Partial Module RigidLinkLabeler

    ''' <summary>
    ''' Searches the active curves of the beam's analytical model (its axis and rigid links).
    ''' </summary>
    Private Function Search_Beam_Through_Nodes(Column As clRigidLinkColumn, beam As clRigidLinkBeam) As Integer
        Dim model As Autodesk.Revit.DB.Structure.AnalyticalModel = RevitFamilyTools.RevitFamilyUtils.GetAnalyticalModel(beam.RSElement)
        If model Is Nothing Then Return 0
        Dim beamEdges As Autodesk.Revit.DB.CurveArray = RevitFamilyTools.RevitFamilyUtils.GetAnalyticalCurveArray(model, Autodesk.Revit.DB.Structure.AnalyticalCurveType.ActiveCurves)
        Return Search_Beam_Through_Nodes(Column, beam, beamEdges)
    End Function

End Module
End Namespace
