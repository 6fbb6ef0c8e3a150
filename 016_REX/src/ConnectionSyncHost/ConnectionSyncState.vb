Option Compare Text

Namespace ConnectionSyncHost
''' <summary>
''' The steel connections (structural connection elements) of an exchange: collected while the
''' model is scanned, their ids kept in the analysis model on a send, and on an update reported for
''' review when the model they join has changed or they are gone.
''' </summary>
Module ConnectionSyncState

    ''' <summary>
    ''' Key of the analysis-program project parameter that lists the sent connection ids.
    ''' </summary>
    Private Const ConnectionsKey As String = "Revit Connections"

    Public ConnectionElements As New List(Of Autodesk.Revit.DB.Element)

    Public Sub Initialize()
        ConnectionElements = New List(Of Autodesk.Revit.DB.Element)
    End Sub

    Public Sub Release()
        ConnectionElements.Clear()
    End Sub

    ''' <summary>
    ''' The ids of the collected connections go to the analysis model, space separated.
    ''' </summary>
    Public Sub ExportConnections()
        Dim ids As New System.Text.StringBuilder()
        For Each connection As Autodesk.Revit.DB.Element In ConnectionElements
            If ids.Length > 0 Then ids.Append(" ")
            ids.Append(connection.Id.IntegerValue)
        Next
        RevitRobotExchange.ExchangeBridge.ElementIdResolver.SetStringParam(ConnectionsKey, ids.ToString())
    End Sub

    ''' <summary>
    ''' Each sent connection is reported in the log: as changed when the model it joins was
    ''' changed by the update, as missing when it is gone from the document.
    ''' </summary>
    Public Sub ProcessConnections(ByVal modelChanged As Boolean)
        Dim stored As String = RevitRobotExchange.ExchangeBridge.ElementIdResolver.GetStringParam(ConnectionsKey)
        If stored Is Nothing OrElse Trim(stored) = "" Then Return
        For Each idText As String In stored.Split(New Char() {" "c}, StringSplitOptions.RemoveEmptyEntries)
            Dim id As Integer = CInt(Val(idText))
            If id <= 0 Then Continue For
            Dim connection As Autodesk.Revit.DB.Element = RevitSections.SectionLoader.GetElement(New Autodesk.Revit.DB.ElementId(id))
            If connection Is Nothing Then
                RevitRobotExchange.ExchangeBridge.ErrorLog.WriteWarning(Localization.LocalizedStrings.ProgConnections() & ": " & idText, -1)
            ElseIf modelChanged Then
                RevitRobotExchange.ExchangeBridge.ErrorLog.WriteMessage(Localization.LocalizedStrings.ProgConnections() & ": " & connection.Name, id)
            End If
        Next
    End Sub

End Module
End Namespace
