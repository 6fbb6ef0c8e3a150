' Drives REXExtensionCreator for the "DReinfDesign" module: CreateExtension builds the extension
' only while no reinforcement definition is held, and FreeExtension releases the stored instance.
Option Compare Text

Namespace REX.DRevit2Robot
    
    Public Class REXReinforcementDesignerCreator
        Public Const RexModuleName As String = "DReinfDesign"
        Public Sub CreateExtension()
            ' A failed creation leaves iRnfDesign Nothing, so a later call tries again.
            If Me.ExtensionCreator.iRnfDesign Is Nothing Then
                Me.AppInst = Me.ExtensionCreator.CreateExtension(RexModuleName)
            End If
        End Sub
        Public Sub FreeExtension()
            Me.ExtensionCreator.FreeExtension(Me.AppInst)
            Me.AppInst = Nothing
        End Sub
        Public AppInst As Autodesk.REX.Common.REXApplicationInstance = Nothing
        Public ExtensionCreator As New REXExtensionCreator()
    End Class
End Namespace
