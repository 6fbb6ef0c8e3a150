Option Compare Text
Imports REX.DRevit2Robot.CMainDTM

Namespace REX.DRevit2Robot

''' <summary>
''' Update options, kept both as REX parameters and in the journal under the section named MyName.
''' </summary>
Public Class clUpdateOptions
  Inherits clOptions

  Public Selection As SelectionEnum  'Selection Mode
  Public ShowModified As Boolean     '=True to show modified members
  Public Reactions As Boolean        'Recalculate reactions
  Public TheoreticalReinforcement As Boolean  'Theoretical reinforcement

  Public Sub FromParams() 'Copy values from REX parameters
    Selection = GetIntegerParam(SelectionParamName, SelectionEnum.EntireProject)
    ' The Boolean default goes through an Integer, so True is stored as -1; any nonzero value read
    ' back gives True.
    ShowModified = GetIntegerParam(ShowModifiedParamName, True)
    Reactions = GetIntegerParam(ReactionsParamName, False)
    TheoreticalReinforcement = GetIntegerParam(TheoreticalReinforcementParamName, False)
  End Sub

  Public Sub ToParams() 'Copy values to REX parameters
    SetParam(SelectionParamName, Selection)
    SetParam(ShowModifiedParamName, ShowModified)
    SetParam(ReactionsParamName, Reactions)
    SetParam(TheoreticalReinforcementParamName, TheoreticalReinforcement)
  End Sub

  Public Sub FromJournal() 'Copy values from the journal
    Selection = GetIntegerFromJournal(MyName, SelectionParamName, SelectionEnum.EntireProject)
    ShowModified = GetIntegerFromJournal(MyName, ShowModifiedParamName, True)
    Reactions = GetIntegerFromJournal(MyName, ReactionsParamName, False)
    TheoreticalReinforcement = GetIntegerFromJournal(MyName, TheoreticalReinforcementParamName, False)
    ' Journal values are copied on to the REX parameters, so a later FromParams sees the same
    ' options.
    ToParams()
  End Sub

  Public Sub ToJournal() 'Copy values to the journal
    SetJournal(MyName, SelectionParamName, Selection)
    SetJournal(MyName, ShowModifiedParamName, ShowModified)
    SetJournal(MyName, ReactionsParamName,  Reactions)
    SetJournal(MyName,  TheoreticalReinforcementParamName, TheoreticalReinforcement)
  End Sub

  ''' <summary>
  ''' These numbers are what gets stored, so renumbering changes the meaning of saved parameters and
  ''' journals.
  ''' </summary>
  Public Enum SelectionEnum
    EntireProject          = 0        'Take entire project
    CurrentRobotSelection  = 1        'Take only current ROBOT selection
    CurrentRevitSelection  = 2        'Take only Revit selection set
  End Enum

  ''' <summary>
  ''' These names are the storage keys; renaming one loses the value saved under the old key.
  ''' </summary>
  Public Const MyName As String                    = "UpdateOptions"
  Public Const SelectionParamName As String        = "UOptSelection"
  Public Const ShowModifiedParamName As String     = "UOptShowModified"
  Public Const ReactionsParamName As String        = "UOptReactions"
  Public Const TheoreticalReinforcementParamName As String = "UOptTheoreticalReinforcement"

End Class

End Namespace
