' Stores and reads string values in the Robot parameter server so that data written while sending
' from Revit can be read back later. The schema connection is made lazily by EnsureParamServer and
' ConnectParamServer. Writes go through TrySetParam and AddStringParam, and reads go through
' GetParam and ReadParam. When Robot is too old or has no server, writes return False and reads
' return an empty string. A selection is stored as two space-separated lists, Revit element ids
' and Robot ids in matching positions. LoadSelectionPairs parses these once into a cached
' dictionary that HasSelectionPairs and GetPairedId use.
Option Compare Text

Imports RobotOM

Namespace ProjectStorage
'Parameter connection port to Robot program
Partial Friend Class RobotParamBridge

    'Message channel specific strings
    Public Const SchemaName = "www.tordelix.com/DRevit2Robot"

    ''' <summary>
    ''' These keys are the parameter names inside the one schema. The two selection list keys are
    ''' written together and read together.
    ''' </summary>
    Public Const ProjectNameKey = "Revit Project Name"
    Public Const SendSelectionKey = "Send Selection"
    Public Const SelectionIdListKey = "Send Selection Id List"
    Public Const SelectionRuidListKey = "Send Selection Ruid List"
    Public Const CurtainWallsKey = "Revit Curtain Walls"
    Public Const SuperBarsKey = "Revit Super Bars"
    Public Const OriginOffsetKey = "R2R Origin Offset"


    ''' <summary>
    ''' Both fields stay Nothing until EnsureParamServer succeeds. Every read and write checks
    ''' ParamSchema before touching the server.
    ''' </summary>
    Public ParamServer As RobotOM.IRobotParamServer = Nothing
    Public ParamSchema As RobotOM.IRobotParamSchema = Nothing
    ''' <summary>
    ''' This flag is set before parsing, so the stored lists are parsed at most once per instance.
    ''' Lists written later are not picked up.
    ''' </summary>
    Private pairsLoaded As Boolean = False
    ''' <summary>
    ''' Maps a Revit element id to a Robot id. The first pair stored for a Revit id is kept.
    ''' </summary>
    Private selectionPairs As New Dictionary(Of Integer, Integer)

    '========================== Region COM communication ====================
    Public Sub EnsureParamServer()
        ' The connection is retried on every call while ParamServer is still Nothing. Until it
        ' succeeds, reads stay empty and writes return False.
        If Me.ParamServer Is Nothing Then
            If RobotVersionChecks.RobotVersionCache.IsVersion20Point6OrLater() Then
                ConnectParamServer()
            End If
        End If
    End Sub

    Private Sub ConnectParamServer()
        Me.ParamServer = RevitRobotExchange.ExchangeBridge.RobotStructure.ExtParams

        If Not Me.ParamServer Is Nothing Then
            ' The schema is created by name each time the server is obtained.
            Me.ParamSchema = ParamServer.Schemas.Create(SchemaName)

        End If
    End Sub

    'Set Parameter in Robot  Param. Server
    Public Function SetStringParam(ByVal myKeyWord As String, _
      ByVal myStringVal As String) As Boolean

        ' Object id 0 is the slot that GetStringParam reads, so values written here can be read
        ' back there.
        Dim my_out_Bool As Boolean = TrySetParam(0, myKeyWord, myStringVal)

        Return my_out_Bool
    End Function

    'Set Parameter in Robot  Param. Server
    Public Function TrySetParam(ByVal myObjectId As Integer, _
      ByVal myKeyWord As String, _
      ByVal myStringVal As String) As Boolean

        EnsureParamServer()

        Dim my_out_Bool As Boolean = False

        ' The result only says whether a schema was available. It does not report whether SetParam
        ' succeeded.
        If Not ParamSchema Is Nothing Then

            AddStringParam(myObjectId, myKeyWord, myStringVal)
            my_out_Bool = True
        End If
        Return my_out_Bool
    End Function

    Private Sub AddStringParam(ByVal myObjectId As Integer, _
      ByVal myKeyWord As String, _
      ByVal myStringVal As String)


        Dim new_PrmDef As RobotOM.IRobotParamDef
        ' Each call registers a string definition for the key before setting the value. The
        ' definition is read-only but visible in the interface.
        new_PrmDef = New RobotOM.RobotParamDefClass
        new_PrmDef.Name = myKeyWord
        new_PrmDef.ValueType = RobotOM.IRobotParamValueType.I_PVT_STRING
        new_PrmDef.GuiReadOnly = True
        new_PrmDef.GuiVisible = True

        ParamSchema.Def.AddParam(new_PrmDef)

        ParamSchema.SetParam(myObjectId, myKeyWord, myStringVal)


    End Sub

    Public Function GetStringParam(ByVal myKeyWord As String) As String
        Dim my_return_Str As String = GetParam(0, myKeyWord)

        Return my_return_Str
    End Function

    Public Function GetParam(ByVal myObjectId As Integer, ByVal myKeyWord As String) As String
        EnsureParamServer()

        ' An empty result can mean either no server or no stored value; callers cannot tell which.
        Dim my_return_Str As String = ""

        If Not ParamSchema Is Nothing Then
            my_return_Str = ReadParam(myObjectId, myKeyWord)
        End If

        Return my_return_Str
    End Function


    Private Function ReadParam(ByVal myObjectId As Integer, ByVal myKeyWord As String) As String
        Dim myParamStr As String = ""
        Try
            ' Both a False return and any exception give an empty string, so a key that was never
            ' written reads as empty.
            If Not ParamSchema.GetParam(myObjectId, myKeyWord, myParamStr) Then
                myParamStr = "???"
                myParamStr = ""
            End If
        Catch ex As Exception
            myParamStr = "???"
            myParamStr = ""

        End Try

        Return myParamStr
    End Function


    Public Sub StoreSendSelection(ByVal sendSelection As Boolean)
        SetStringParam(ProjectNameKey, RevitSections.SectionLoader.ActiveDocument.PathName)

        ' CStr of a Boolean gives "True" or "False", which is the text IsSendSelectionEnabled
        ' compares against.
        Dim sendValue As String = CStr(False)
        If sendSelection Then
            sendValue = CStr(True)
        End If
        SetStringParam(SendSelectionKey, sendValue)
    End Sub

    Public Sub StoreSelectionLists(ByVal sendSelection As Boolean, ByRef firstCount As Integer, ByRef firstIds() As Autodesk.Revit.[DB].ElementId, _
                         ByRef firstRuids As Integer(), ByRef secondCount As Integer, _
                         ByRef secondIds() As Autodesk.Revit.[DB].ElementId, _
                         ByRef secondRuids As Integer())

        StoreSendSelection(sendSelection)
        Dim idList As String
        ' Both groups are appended to the same two strings in matching order, so position k in the
        ' id list pairs with position k in the Robot id list. Each count limits how many array
        ' entries are used.
        AppendElementIds(idList, firstCount, firstIds)

        Dim ruidList As String
        AppendIntegers(ruidList, firstCount, firstRuids)

        AppendElementIds(idList, secondCount, secondIds)
        AppendIntegers(ruidList, secondCount, secondRuids)

        ' The lists are written only when both are non-empty, so an empty selection leaves any
        ' earlier lists in place.
        If Len(idList) > 0 And Len(ruidList) > 0 Then
            SetStringParam(SelectionIdListKey, idList)
            SetStringParam(SelectionRuidListKey, ruidList)
        End If
    End Sub

    Public Function IsSendSelectionEnabled() As Boolean

        Dim sendValue As String = GetStringParam(SendSelectionKey)

        IsSendSelectionEnabled = False
        ' Option Compare Text makes this match case-insensitive. An empty or missing value gives
        ' False.
        If sendValue = "True" Then
            IsSendSelectionEnabled = True
        End If
    End Function

    Private Sub AppendElementIds(ByRef text As String, ByVal count As Integer, ByRef values() As Autodesk.Revit.[DB].ElementId)

        Dim j As Integer
        ' The starting length decides whether the first new entry needs a leading space. Appending
        ' [101, 102] to "" gives "101 102", and then appending [7] gives "101 102 7".
        Dim startLength As Integer = Len(text)

        For j = 0 To count - 1
            If j > 0 Or startLength > 0 Then
                text = text + " "
            End If
            ' Str puts a leading space before non-negative numbers, and Trim removes it, so
            ' entries are separated by single spaces only.
            text = text + Trim(Str(values(j).IntegerValue))

        Next
    End Sub

    Private Sub AppendIntegers(ByRef text As String, ByVal count As Integer, ByRef values() As Integer)

        Dim j As Integer
        Dim startLength As Integer = Len(text)

        For j = 0 To count - 1
            If j > 0 Or startLength > 0 Then
                text = text + " "
            End If
            text = text + Trim(Str(values(j)))

        Next
    End Sub

    ''' <summary>
    ''' Walks both lists in parallel with 1-based InStr and Mid, taking one token from each list per
    ''' pass. For example, "12 34" and "5 6" add 12→5 and 34→6.
    ''' </summary>
    Private Sub ParseSelectionPairs(ByVal pairs As Dictionary(Of Integer, Integer), _
                          ByVal idList As String, ByVal ruidList As String)

        Dim revitId As Integer
        Dim robotId As Integer
        Dim isLast As Boolean
        Dim idText As String
        Dim ruidText As String

        Dim idLength As Integer = Len(idList)
        Dim ruidLength As Integer = Len(ruidList)

        Dim start0 As Integer = 1
        Dim start1 As Integer = 1
        Dim pos0 As Integer = 0
        Dim pos1 As Integer = 0
        isLast = False

        Do
            pos0 = InStr(start0, idList, " ")
            ' When no further space is found, this is the last token. The loop stops after this
            ' pass, so extra entries in the longer list are ignored.
            If pos0 <= 0 Then
                pos0 = idLength + 1
                isLast = True
            End If
            idText = Mid(idList, start0, pos0 - start0)
            start0 = pos0 + 1

            pos1 = InStr(start1, ruidList, " ")
            If pos1 <= 0 Then
                pos1 = ruidLength + 1
                isLast = True
            End If
            ruidText = Mid(ruidList, start1, pos1 - start1)
            start1 = pos1 + 1

            ' Val gives 0 for empty or non-numeric text, and the check below drops pairs with
            ' non-positive ids. An empty list therefore adds nothing.
            revitId = CInt(Val(idText))
            robotId = CInt(Val(ruidText))

            If revitId > 0 And robotId > 0 Then
                If Not pairs.ContainsKey(revitId) Then
                    pairs.Add(revitId, robotId)
                End If

            End If
            If isLast Then Exit Do

        Loop

    End Sub

    Public Sub LoadSelectionPairs()

        If Not pairsLoaded Then
            pairsLoaded = True
            If Not selectionPairs Is Nothing Then
                Dim idList = GetStringParam(SelectionIdListKey)
                Dim ruidList = GetStringParam(SelectionRuidListKey)

                ParseSelectionPairs(selectionPairs, idList, ruidList)

            End If

        End If
    End Sub

    Public Function HasSelectionPairs() As Boolean
        Dim my_out_Bool As Boolean = False
        ' The first call reads and parses the stored lists from the server.
        LoadSelectionPairs()

        If selectionPairs.Count > 0 Then
            my_out_Bool = True
        End If

        Return my_out_Bool
    End Function

    Public Function GetPairedId(ByVal element As Autodesk.Revit.[DB].Element) As Integer
        Dim my_int As Integer = FindPairedId(element.Id.IntegerValue)

        Return my_int
    End Function

End Class
End Namespace
