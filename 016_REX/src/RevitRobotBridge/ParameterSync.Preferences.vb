Option Compare Text

Imports Autodesk.Revit.DB
Imports RevitRobotExchange

Namespace RevitRobotBridge
Partial Module ParameterSync

    ''' <summary>
    ''' True when the element holds project preferences written by WriteProjectPreferencesToElement:
    ''' their list of active section databases is never blank.
    ''' </summary>
    Public Function HasStoredPreferences(ByVal element As Element) As Boolean
        If element Is Nothing Then Return False
        Return Trim(GetStringParameter(element, SectionsActiveKey)) <> ""
    End Function

    Public Function HasPreferences(ByVal element As Element) As Boolean
        Return HasStoredPreferences(element)
    End Function

    ''' <summary>
    ''' The text of the element's parameter of that name; "" when it has none or it holds no text.
    ''' </summary>
    Public Function GetStringParameter(ByVal element As Element, ByVal name As String) As String
        Dim opr As Autodesk.Revit.DB.Parameter = ExchangeBridge.RevitParameters.GetParameterByDefinitionName(element, name)
        If opr Is Nothing Then Return ""
        If opr.StorageType <> Autodesk.Revit.DB.StorageType.String Then Return ""
        Dim value As String = opr.AsString
        If value Is Nothing Then Return ""
        Return value
    End Function

End Module
End Namespace
