' Groups element numbers by their recorded label name, then assigns each distinct name to all of
' its numbers at once through one bar selection. Callers fill the dictionary with AddNumberedName
' and then call ApplySelectionLabels.
Option Compare Text

Imports System.Collections.Generic
Imports RobotOM
Imports RevitRobotExchange

Namespace LabelGrouping
Class RobotLabelGroup
    'Class to help save stable label names for elements

    Public _labelType As IRobotLabelType
    Public _numberNames As Dictionary(Of Integer, String)                  'dictionary of elements label names

    Sub New(labelType1 As IRobotLabelType)
        _numberNames = New Dictionary(Of Integer, String)
        _labelType = labelType1
    End Sub

    Public Sub AddNumberedName(at As Integer, imarkName As String)
        ' Adding the same number twice throws.
        _numberNames.Add(at, imarkName)
    End Sub

    Public Sub ApplySelectionLabels()

        Dim maps As Dictionary(Of Integer, Integer) = New Dictionary(Of Integer, Integer)

        For Each el In _numberNames
            ' maps holds the numbers already placed in a selection, so each name is applied only
            ' once; under Option Compare Text the name match ignores case.
            If maps.ContainsKey(el.Key) Then GoTo CONTINUE_F
            Dim s As String = ""

            For Each el0 In _numberNames
                If el0.Value = el.Value Then
                    ' Str pads positive numbers with a leading space that Trim drops, so numbers 3
                    ' and 7 give "3 7 ".
                    s += Trim(Str(el0.Key))
                    s += " "
                    maps.Add(el0.Key, el0.Key)

                End If
            Next
            If s <> "" Then
                If ExchangeBridge.LabelServer.IsAvailable(_labelType, el.Value) Then
                    Dim selection1 As RobotSelection = ExchangeBridge.RobotStructure.Selections.Create(IRobotObjectType.I_OT_BAR)
                    selection1.Clear()
                    selection1.FromText(s)
                    ExchangeBridge.BarServer.SetLabel(selection1, _labelType, el.Value)
                End If
            End If
CONTINUE_F:
        Next
    End Sub

    Private Sub add_numberToString(at As Integer, ByRef s As String)
        s += Trim(Str(at))
    End Sub

End Class
End Namespace
