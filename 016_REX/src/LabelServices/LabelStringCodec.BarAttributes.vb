Option Compare Text
Imports RobotOM

Namespace LabelServices
Partial Module LabelStringCodec

    ''' <summary>
    ''' Applies one name/value pair written by AppendBarLabels to the bar: a label of that kind, a
    ''' flag (".T." sets it), or the tension/compression type. Unknown names are ignored.
    ''' </summary>
    Public Sub LabelBarSetAttributes(nazev As String, hodnota As String, robotBar As RobotOM.RobotBar)
        Select Case UCase(nazev)
            Case "CABLE" : robotBar.SetLabel(IRobotLabelType.I_LT_BAR_CABLE, hodnota)
            Case "ELASTIC_GROUND" : robotBar.SetLabel(IRobotLabelType.I_LT_BAR_ELASTIC_GROUND, hodnota)
            Case "GEO_IMPERFECTIONS" : robotBar.SetLabel(IRobotLabelType.I_LT_BAR_GEO_IMPERFECTIONS, hodnota)
            Case "NONLINEAR_HINGE" : robotBar.SetLabel(IRobotLabelType.I_LT_BAR_NONLINEAR_HINGE, hodnota)
            Case "OFFSET" : robotBar.SetLabel(IRobotLabelType.I_LT_BAR_OFFSET, hodnota)
            Case "RELEASE" : robotBar.SetLabel(IRobotLabelType.I_LT_BAR_RELEASE, hodnota)
            Case "MEMBER_TYPE" : robotBar.SetLabel(IRobotLabelType.I_LT_MEMBER_TYPE, hodnota)
            Case "BRACKET1" : SetBarEndLabel(robotBar.Start, hodnota)
            Case "BRACKET2" : SetBarEndLabel(robotBar.End, hodnota)
            Case "INACTIVE" : robotBar.InactiveBar = (hodnota = ".T.")
            Case "SHEAR" : robotBar.ShearForces = (hodnota = ".T.")
            Case "TRUSS" : robotBar.TrussBar = (hodnota = ".T.")
            Case "TENCOM"
                Select Case UCase(hodnota)
                    Case "COMPRESSION" : robotBar.TensionCompression = IRobotBarTensionCompression.I_BTC_COMPRESSION_ONLY
                    Case "TENSION" : robotBar.TensionCompression = IRobotBarTensionCompression.I_BTC_TENSION_ONLY
                    Case Else : robotBar.TensionCompression = IRobotBarTensionCompression.I_BTC_TENSION_COMPRESSION
                End Select
        End Select
    End Sub

    ''' <summary>
    ''' The bracket label of a bar end; the end is reached late-bound, as the analysis program's
    ''' object answers it.
    ''' </summary>
    Private Sub SetBarEndLabel(ByVal barEnd As Object, ByVal hodnota As String)
        barEnd.SetLabel(IRobotLabelType.I_LT_BAR_END_BRACKET, hodnota)
    End Sub

End Module
End Namespace
