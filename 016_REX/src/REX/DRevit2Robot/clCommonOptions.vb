' Holds two on/off flags, reinforcement and connections, and moves them between parameters of the
' selected element and a journal entry stored under "CommonOptions", using the helpers inherited
' from clOptions. FromParams and FromJournal fill the flags, and ToParams and ToJournal write them
' out. FromJournal also calls ToParams at the end.
Namespace REX.DRevit2Robot
Public Class clCommonOptions
    Inherits clOptions
    Public Enum SelectionEnum
        EntireProject
        CurrentRobotSelection
        CurrentRevitSelection
    End Enum
    Public Reinforcement As Boolean
    Public Connections As Boolean

    Public Const MyName As String = "CommonOptions"

    Public Const ReinforcementParamName As String = "UOptReinforcement"
    Public Const ConnectionsParamName As String = "UOptConnections"


    ' Sub From Params()
    ' --------------------------------------------------------------------
    Public Sub FromParams()
        ' Any nonzero stored integer means True, and a missing parameter reads as the default 0,
        ' so False.
        Reinforcement = (GetIntegerParam(ReinforcementParamName, 0) <> 0)
        Connections = (GetIntegerParam(ConnectionsParamName, 0) <> 0)
    End Sub

    ' Sub To Params()
    ' --------------------------------------------------------------------
    Public Sub ToParams()
        ' Runs before the writes, because SetParam writes nothing for a parameter the selected
        ' element does not have.
        RevitRobotBridge.ParameterSync.CreateUserReinforcementBindings()
        SetParam(ReinforcementParamName, Reinforcement)
        SetParam(ConnectionsParamName, Connections)
    End Sub

    ' Sub From Journal
    ' --------------------------------------------------------------------
    Public Sub FromJournal()
        Reinforcement = (GetIntegerFromJournal(MyName, ReinforcementParamName, 0) <> 0)
        Connections = (GetIntegerFromJournal(MyName, ConnectionsParamName, 0) <> 0)
        ' Pushes the values just read from the journal onto the element's parameters, so both
        ' stores agree afterwards.
        ToParams()
    End Sub

    ' Sub To Journal
    ' --------------------------------------------------------------------
    Public Sub ToJournal()
        RevitRobotBridge.ParameterSync.CreateUserReinforcementBindings()
        SetJournal(MyName, ReinforcementParamName, Reinforcement)
        SetJournal(MyName, ConnectionsParamName, Connections)
    End Sub

End Class
End Namespace
