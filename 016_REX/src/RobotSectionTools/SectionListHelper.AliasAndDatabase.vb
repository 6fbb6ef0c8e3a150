Imports RobotOM

Namespace RobotSectionTools
    Partial Friend Module SectionListHelper

        ''' <summary>
        ''' The first alias of the section; "" when it has none.
        ''' </summary>
        Public Function GetSectionAlias(ByVal secData As RobotBarSectionData) As String
            If secData Is Nothing OrElse secData.AliasCount < 1 Then Return ""
            Return secData.GetAlias(1)
        End Function

        ''' <summary>
        ''' The database a standard section is read from: the first active section database, where
        ''' the analysis program looks a section name up first. "" for a section of its own
        ''' (non-standard) or without active databases.
        ''' </summary>
        Public Function GetDatabaseName(ByVal secData As RobotBarSectionData) As String
            If secData Is Nothing OrElse secData.NonstdCount > 0 Then Return ""
            Dim active As Object = CType(RevitRobotExchange.ExchangeBridge.ProjectPreferences, IRobotProjectPreferences).SectionsActive
            If active.Count < 1 Then Return ""
            Return CStr(active.Get(1))
        End Function

    End Module
End Namespace
