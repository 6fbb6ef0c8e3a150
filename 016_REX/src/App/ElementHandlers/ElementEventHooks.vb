' Declares hook procedures for element creation, element change, wall change and session reset;
' each receives its argument ByRef and returns no value.
Option Compare Text

Imports Autodesk.Revit.DB

Namespace App.ElementHandlers
    Module ElementEventHooks
        Public Sub HandleElementCreated(ByRef loElm As Autodesk.Revit.DB.Element)
        End Sub

        Public Sub HandleElementChanged(ByRef loElm As Autodesk.Revit.DB.Element)
        End Sub

        Public Sub HandleWallChanged(ByRef loWall As Autodesk.Revit.DB.Wall)
        End Sub

        Public Sub HandleSessionReset()
        End Sub
    End Module
End Namespace
