' Reads and writes named option values in two stores. The first is the parameters of the currently
' selected element, found by definition name. The second is journal entries keyed by a prefix,
' each holding "name|value|name|value" text. Setters do nothing if no element is selected or the
' parameter is missing or read-only, and getters return the given default in those cases. Option
' Compare Text makes comparisons such as the journal name match case-insensitive.
Option Compare Text
Imports Autodesk.Revit
Namespace REX.DRevit2Robot
Public Class clOptions
    ' set Param()
    Public Sub SetParam(ByVal ParamName As String, ByVal value As Boolean)
        Dim RevitParam As Autodesk.Revit.DB.Parameter = Me.Param(ParamName)
        If Not RevitParam Is Nothing Then
            ' CInt(True) is -1 in Visual Basic, so True is stored as -1; the readers only test for
            ' nonzero.
            Dim Val As Integer = CInt(value)
            If RevitParam.IsReadOnly = False Then RevitParam.Set(Val)
        End If
    End Sub
    Public Sub SetParam(ByVal ParamName As String, ByVal val As Integer)
        Dim RevitParam As Autodesk.Revit.DB.Parameter = Me.Param(ParamName)
        If Not RevitParam Is Nothing Then
            If RevitParam.IsReadOnly = False Then RevitParam.Set(val)
        End If
    End Sub
    Public Sub SetParam(ByVal ParamName As String, ByVal val As String)
        Dim RevitParam As Autodesk.Revit.DB.Parameter = Me.Param(ParamName)
        If Not RevitParam Is Nothing Then
            If RevitParam.IsReadOnly = False Then RevitParam.Set(val)
        End If
    End Sub
    ' Get BoolParam()
    Public Function GetBoolParam(ByVal ParamName As String, ByVal DefaultVal As Boolean) As Boolean
        Dim RevitParam As Autodesk.Revit.DB.Parameter = Me.Param(ParamName)
        GetBoolParam = DefaultVal
        If Not RevitParam Is Nothing Then
            ' Any nonzero integer, including the -1 written for True, reads back as True.
            Dim Val As Integer = RevitParam.AsInteger
            If Val = 0 Then
                GetBoolParam = False
            Else
                GetBoolParam = True
            End If
        End If
    End Function
    ' Get IntegerParam()
    Public Function GetIntegerParam(ByVal ParamName As String, ByVal DefaultVal As Integer) As Integer
        Dim RevitParam As Autodesk.Revit.DB.Parameter = Me.Param(ParamName)
        GetIntegerParam = DefaultVal
        If Not RevitParam Is Nothing Then
            GetIntegerParam = RevitParam.AsInteger
        End If
    End Function

    ' Get TextParam()
    Public Function GetTextParam(ByVal ParamName As String, ByVal DefaultVal As String) As String
        Dim RevitParam As Autodesk.Revit.DB.Parameter = Me.Param(ParamName)
        GetTextParam = DefaultVal
        If Not RevitParam Is Nothing Then
            GetTextParam = RevitParam.AsString
        End If
    End Function

    ' Sub Param()
    Public Function Param(ByVal ParamName As String) As Autodesk.Revit.DB.Parameter
        Param = Nothing
        ' With no selected element this returns Nothing, which sends every getter to its default
        ' and makes every setter skip.
        If Not RevitSections.SectionLoader.SelectedElement Is Nothing Then
            Param = RevitRobotExchange.ExchangeBridge.RevitParameters.GetParameterByDefinitionName(RevitSections.SectionLoader.SelectedElement, ParamName)
        End If
    End Function

    ' Set Journal()
    ' -------------------------------------------------------------------------------------
    Public Sub SetJournal(ByVal PrefixName As String, ByVal ParamName As String, ByVal value As Boolean)
        If value Then
            ' Booleans go into the journal as "1" or "0", which GetBoolFromJournal and
            ' GetIntegerFromJournal both read back through Val.
            SetJournal(PrefixName, ParamName, "1")
        Else
            SetJournal(PrefixName, ParamName, "0")
        End If
    End Sub
    Public Sub SetJournal(ByVal PrefixName As String, ByVal ParamName As String, ByVal val As Integer)
        ' Str puts a leading space before non-negative numbers, for example Str(5) gives " 5", so
        ' Trim removes it before storing.
        SetJournal(PrefixName, ParamName, Trim(Str(val)))
    End Sub
    Public Sub SetJournal(ByVal PrefixName As String, ByVal ParamName As String, ByVal val As String)
        Dim archive As String
        ' archive is filled by reference with the current text stored under PrefixName.
        RevitRobotExchange.ExchangeBridge.Journal.RetrieveJournalItem(PrefixName, archive)
        ' Appends to the existing entry, e.g. "UOptReinforcement|1|UOptConnections|0"; a name
        ' stored again replaces its earlier copy.
        Dim parts() As String = Split(archive, "|")
        archive = ""
        ' Steps through name/value pairs. For "A|1|B|0", storing A=0 gives "B|0|A|0", so the
        ' replaced name moves to the end. An empty entry splits into one empty part and adds no
        ' pairs.
        For i As Integer = 0 To UBound(parts) - 1 Step 2
            If parts(i) <> ParamName Then
                If archive <> "" Then archive += "|"
                archive += parts(i) + "|" + parts(i + 1)
            End If
        Next
        If archive <> "" Then archive += "|"
        archive += ParamName
        archive += "|"
        archive += val
        RevitRobotExchange.ExchangeBridge.Journal.StoreJournalItem(PrefixName, archive)
    End Sub

    ' Get Journal()
    ' -------------------------------------------------------------------------------------
    Public Function GetBoolFromJournal(ByVal PrefixName As String, ByVal ParamName As String, ByVal DefaultVal As Boolean) As Boolean
        Dim DefaultStr As String
        If DefaultVal Then
            DefaultStr = "1"
        Else
            DefaultStr = "0"
        End If

        Dim TextVal As String = GetTextFromJournal(PrefixName, ParamName, DefaultStr)
        GetBoolFromJournal = DefaultVal
        If TextVal <> "" Then
            ' Val reads non-numeric text as 0, so such a stored value gives False.
            Dim IntVal As Integer = Val(TextVal)
            If IntVal = 0 Then
                GetBoolFromJournal = False
            Else
                GetBoolFromJournal = True
            End If
        End If

    End Function
    Public Function GetIntegerFromJournal(ByVal PrefixName As String, ByVal ParamName As String, ByVal DefaultVal As Integer) As Integer
        Dim DefaultStr As String = Trim(Str(DefaultVal))
        Dim TextVal As String = GetTextFromJournal(PrefixName, ParamName, DefaultStr)
        GetIntegerFromJournal = DefaultVal
        If TextVal <> "" Then
            ' Val reads only the leading number, so a stored "12abc" gives 12.
            GetIntegerFromJournal = Val(TextVal)
        End If

    End Function
    Public Function GetTextFromJournal(ByVal PrefixName As String, ByVal ParamName As String, ByVal DefaultVal As String) As String
        GetTextFromJournal = DefaultVal
        Dim archive As String
        RevitRobotExchange.ExchangeBridge.Journal.RetrieveJournalItem(PrefixName, archive)
        Dim TextVal As String
        GetFromString(archive, ParamName, TextVal)
        ' A name that is missing, or stored with an empty value, falls back to the default.
        If TextVal <> "" Then
            GetTextFromJournal = TextVal
        End If
    End Function

    Private Sub GetFromString(ByVal archive As String, ByVal Name As String, ByRef val As String)

        Dim pos As Integer = 1
        ' Finds the first occurrence of Name followed by "|", ignoring case; this relies on
        ' SetJournal keeping each name only once per entry.
        Dim newpos As Integer, fpos As Integer = InStr(archive, Name + "|", CompareMethod.Text)

        val = ""
        If fpos > 0 Then
            ' For "A|1|B|0" and Name "B": fpos is 5, pos is 7, no further "|" is found so newpos
            ' is 8, and val is "0".
            pos = fpos + Len(Name) + 1
            newpos = InStr(pos, archive, "|", CompareMethod.Text)
            If newpos <= 0 Then newpos = Len(archive) + 1
            val = Mid(archive, pos, newpos - pos)
        End If

    End Sub


End Class
End Namespace
