' Reads and writes string key/value items in the journal data of Revit external command data.
' SetCommandData must be called first. Before that, the store methods do nothing and the retrieve
' methods return "", 0 or False. If the journal already holds entries when it is set,
' UserInteraction reports False. Otherwise a marker entry is inserted. Integers and booleans are
' kept as text and parsed back with Val.
Option Compare Text
Option Explicit On
Option Strict On

Namespace REX.DRevit2Robot
    Public Class clRevitJournal
        Private mrCommandData As Autodesk.Revit.UI.ExternalCommandData = Nothing
        Private mbUserInteraction As Boolean = True

        Public Function UserInteraction() As Boolean
            Return mbUserInteraction
        End Function
        Public Sub StoreJournalItem(ByVal sId As String, ByVal sValue As String)
            If Not mrCommandData Is Nothing Then
                If Not mrCommandData.Data Is Nothing Then
                    ' The existing key is erased before the insert, so storing the same id twice
                    ' replaces its value.
                    If mrCommandData.Data.Contains(sId) Then
                        mrCommandData.Data.Erase(sId)
                    End If
                    mrCommandData.Data.Insert(sId, sValue)
                End If
            End If
        End Sub
        Public Sub StoreJournalItem(ByVal sId As String, ByVal Value As Integer)
            If Not mrCommandData Is Nothing Then
                If Not mrCommandData.Data Is Nothing Then
                    ' Str puts a leading space before non-negative numbers, and Trim removes it.
                    ' For example, 5 becomes " 5", which is stored as "5".
                    StoreJournalItem(sId, Trim(Str(Value)))
                End If
            End If
        End Sub
        Public Sub StoreJournalItem(ByVal sId As String, ByVal Value As Boolean)
            If Not mrCommandData Is Nothing Then
                If Not mrCommandData.Data Is Nothing Then
                    If Value Then
                        ' Booleans are stored as "1" or "0", which RetrieveJournalBooleanItem
                        ' reads back through Val.
                        StoreJournalItem(sId, "1")
                    Else
                        StoreJournalItem(sId, "0")
                    End If
                End If
            End If
        End Sub
        Public Sub RetrieveJournalItem(ByVal sId As String, ByRef sValue As String)
            sValue = ""
            If Not mrCommandData Is Nothing Then
                If Not mrCommandData.Data Is Nothing Then
                    If mrCommandData.Data.Contains(sId) Then
                        sValue = mrCommandData.Data.Item(sId)
                    End If
                End If
            End If
        End Sub
        Public Sub RetrieveJournalIntegerItem(ByVal sId As String, ByRef Value As Integer)
            Dim sValue As String = ""

            Call RetrieveJournalItem(sId, sValue)
            Value = 0
            If sValue <> "" Then
                ' Val parses only the leading numeric part, so empty or non-numeric text yields 0.
                ' CInt rounds to the nearest even integer, so "2.5" gives 2.
                If (Val(sValue) <> 0) Then
                    Value = CInt(Val(sValue))
                End If
            End If
        End Sub
        Public Sub RetrieveJournalBooleanItem(ByVal sId As String, ByRef Value As Boolean)
            Dim sValue As String = ""

            Call RetrieveJournalItem(sId, sValue)
            Value = False
            If sValue <> "" Then
                ' Any text that parses to a non-zero number is True, so "-1" is True while "abc"
                ' and "0" are False.
                If (Val(sValue) <> 0) Then
                    Value = True
                End If
            End If
        End Sub

        Public Sub SetCommandData(ByVal commandData As Autodesk.Revit.UI.ExternalCommandData)
            mrCommandData = commandData
            ' commandData must not be Nothing, because its Data is read without a check.
            If Not mrCommandData.Data.IsEmpty Then
                mbUserInteraction = False
            Else
                mrCommandData.Data.Insert("RevitToRobot", "RevitToRobot")
            End If
        End Sub

    End Class
End Namespace
