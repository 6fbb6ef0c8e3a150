Option Compare Text

Namespace BoundaryConditionSync
Partial Module BoundaryConditionRegistry

    ''' <summary>
    ''' At the end of a send the three caches go, with their counts.
    ''' </summary>
    Sub Release()
        ResetCounts()
        NodeConditions = Nothing
        LabelConditions = Nothing
        SupportConditions = Nothing
    End Sub

End Module
End Namespace
