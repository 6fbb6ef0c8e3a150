' Implements the REX steel content converter interface. Log messages are forwarded to the exchange
' logger. Content descriptions are turned into a pair of (name, file data). For Revit material
' content, the description is replaced by the material name that ResolveLabelMaterial returns, if
' that name is not blank. Every other case echoes the description unchanged.
Option Compare Text

Namespace SteelContentConversion

    Friend Partial Class SteelContentConverter
        Implements REX.API.Steel.IContentConverter

        Sub New()
            MyBase.New()
        End Sub

        Public Sub AddConversionInfo(ByVal _level As Integer, ByVal _Mess As System.String) Implements REX.API.Steel.IContentConverter.AddConversionInfo
            ' The integer level is cast straight to the logger's level enum, so callers must pass
            ' values that exist in that enum.
            RevitRobotExchange.ExchangeBridge.Logger.Log(CType(_level, REX.DRevit2Robot.REX.Common.REXLogger.Level), _Mess)
        End Sub

        Public Function ConvertContextToGeneral(ByVal contextOfContent As REX.API.Steel.ESteelConnectionContext, ByVal contentType As REX.API.Steel.EContentType, ByVal contentDescription As System.String, ByVal contentFileData As System.String) As System.Object Implements REX.API.Steel.IContentConverter.ConvertContextToGeneral
            Select Case contextOfContent
                Case REX.API.Steel.ESteelConnectionContext.Revit
                    Select Case contentType
                        Case REX.API.Steel.EContentType.Material
                            ' rename material Name<-> Id
                            Dim mt As Autodesk.Revit.DB.Material = Nothing
                            Dim name As String = RevitRobotMaterials.MaterialLibrary.ResolveLabelMaterial(contentDescription, mt)
                            ' A blank or whitespace-only name falls through to the unchanged pair
                            ' below.
                            If Trim(name) <> "" Then
                                ' change value to registered material name in Revit
                                Dim res As New KeyValuePair(Of String, String)(name, contentFileData)
                                Return res
                            End If
                    End Select
            End Select

            ' Reached by non-Revit contexts, by non-material content, and by materials whose name
            ' could not be resolved.
            Dim res1 As New KeyValuePair(Of String, String)(contentDescription, contentFileData)
            Return res1

        End Function

    End Class

End Namespace
