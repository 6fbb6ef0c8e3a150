' Ties a curtain wall host to two maps from integer numbers to the integer element ids of its
' mullions and panels, and writes them to or reads them from a text archive. Store appends the
' host id, then the mullion map, then the panel map, for example "1234 (1,501 2,502)() ". Retrieve
' reads the same layout in the same order from a 1-based position, moves that position past what
' it consumed, refills both maps and looks up the host wall in the active document. Tolerance and
' GridPnts are not part of the archive.
Imports Autodesk.Revit
Imports Autodesk.Revit.DB
Namespace REX.DRevit2Robot
Public Class clCurtainWall
    Public RSTHostWall As Autodesk.Revit.DB.Element = Nothing
    ''' <summary>
    ''' Key is the number passed to AddMullion and the value is the mullion's integer element id.
    ''' RMPanels has the same layout for panels.
    ''' </summary>
    Public RMMullions As Dictionary(Of Integer, Integer) = Nothing
    Public RMPanels As Dictionary(Of Integer, Integer) = Nothing
    Public Tolerance As Double = 0
    Public GridPnts As List(Of Autodesk.Revit.DB.XYZ)

    ' New class instance...
    Public Sub New(ByVal HostWall As Wall)
        RSTHostWall = HostWall
        RMMullions = New System.Collections.Generic.Dictionary(Of Integer, Integer)
        RMPanels = New System.Collections.Generic.Dictionary(Of Integer, Integer)
        GridPnts = New List(Of XYZ)
    End Sub

    ' Add Mullion...
    ' ------------------------------------------------------------------------------------------------------------
    Public Sub AddMullion(ByVal Element As Autodesk.Revit.DB.Element, ByVal RMUNum As Integer)

        ' The first element added for a number is kept, and later elements with the same number
        ' are ignored.
        If RMMullions.ContainsKey(RMUNum) = False Then
            RMMullions.Add(RMUNum, Element.Id.IntegerValue)
        End If

    End Sub

    ' Add Panel...
    ' ------------------------------------------------------------------------------------------------------------
    Public Sub AddPanel(ByVal Element As Autodesk.Revit.DB.Element, ByVal RMUNum As Integer)

        If RMPanels.ContainsKey(RMUNum) = False Then
            RMPanels.Add(RMUNum, Element.Id.IntegerValue)
        End If

    End Sub

    ' Sub Store()
    ' -----------------------------------------------------------------
    Public Sub Store(ByRef archive As String)

        ' The host id comes first, followed by a space; Retrieve reads everything up to that space
        ' as the id.
        archive += RSTHostWall.Id.IntegerValue.ToString
        archive += " "

        ' RM Mullions [<key>,<value>]
        ' ---------------------------
        clDictionaryToString(archive, RMMullions)
        ' Panels must come after mullions because Retrieve parses the two maps in that order.
        clDictionaryToString(archive, RMPanels)

        ' The trailing space separates this record from whatever is appended to the archive next.
        archive += " "

    End Sub

    ' Function Retrieve() As Boolean 
    ' -----------------------------------------------------------------
    Public Function Retrieve(ByRef archive As String, ByRef pos As Integer, _
                             ByVal version As Integer) As Boolean

        Dim StartPos, NewPos As Integer
        Dim temp As String

        ' Any format error returns False, but pos and the dictionaries may already have changed by
        ' then.
        Retrieve = False
        StartPos = pos
        NewPos = pos
        ' InStr is 1-based and returns 0 when there is no space, which makes the whole retrieval
        ' fail.
        NewPos = InStr(StartPos, archive, " ", CompareMethod.Text)

        If NewPos > 0 Then

            temp = Mid(archive, StartPos, NewPos - StartPos)
            ' pos now points at the "(" that opens the mullion map.
            pos = NewPos + 1

            ' RMU Identificator 
            ' ---------------------------------------------------------------
            If clDictionaryFromString(archive, pos, version, RMMullions) Then
                If clDictionaryFromString(archive, pos, version, RMPanels) Then

                    ' Skips the separating space only if it is exactly at pos, so an archive that
                    ' ends here still parses.
                    If InStr(pos, archive, " ", CompareMethod.Text) = pos Then
                        pos = pos + 1
                    End If

                    ' Val turns non-numeric text into 0, and an id of 0 leaves the result False
                    ' even though both maps were filled.
                    NewPos = Val(temp)
                    If NewPos <> 0 Then

                        ' Get Element from it's Id
                        ' ----------------------------------------------------------------------
                        Retrieve = True
                        ' The result is set to True before the lookup, so it does not depend on
                        ' the element actually being found.
                        Dim elemId As ElementId = New ElementId(NewPos)
                        RSTHostWall = RevitSections.SectionLoader.ActiveDocument.GetElement(elemId)

                    End If
                End If
            End If
        End If

    End Function

    ' Sub clDictionaryToString()
    ' -----------------------------------------------------------------
    Private Sub clDictionaryToString(ByRef archive As String, ByVal dict As Dictionary(Of Integer, Integer))

        ' Writes pairs as "key,value" separated by single spaces inside parentheses, in the
        ' dictionary's enumeration order; an empty map gives "()".
        archive += "("
        Dim First As Boolean = True
        Dim Item As KeyValuePair(Of Integer, Integer)
        For Each Item In dict
            If Not First Then
                archive += " "
            End If
            archive += Item.Key.ToString
            archive += ","
            archive += Item.Value.ToString
            First = False
        Next Item
        archive += ")"

    End Sub

    ' Function clDictionaryFromString() As Boolean
    ' -----------------------------------------------------------------
    Private Function clDictionaryFromString(ByRef archive As String, ByRef pos As Integer, _
                                            ByVal version As Integer, ByVal dict As Dictionary(Of Integer, Integer)) As Boolean

        Dim Done As Boolean
        Dim Key, StartPos, NewPos As Integer

        clDictionaryFromString = False
        StartPos = pos
        NewPos = pos
        NewPos = InStr(pos, archive, "(", CompareMethod.Text)

        ' The "(" must sit exactly at pos; if it does not, the function returns False and pos is
        ' left unchanged.
        If NewPos = pos Then

            pos = pos + 1
            StartPos = pos
            ' The first ")" after pos ends the map, which works because keys and values are plain
            ' integers.
            NewPos = InStr(pos, archive, ")", CompareMethod.Text)

            If NewPos > 0 Then

                pos = NewPos
                Dim KeyStr As String
                Dim Items As String = Mid(archive, StartPos, NewPos - StartPos)
                StartPos = 1
                Done = False
                ' The map is emptied before parsing, so a failure later on leaves it holding only
                ' the pairs read so far.
                dict.Clear()

                If Len(Items) > 0 Then
                    Do While Not Done
                        ' A pair without a comma stops the parse and returns False.
                        NewPos = InStr(StartPos, Items, ",", CompareMethod.Text)
                        If NewPos <= 0 Then
                            Exit Function
                        End If
                        KeyStr = Mid(Items, StartPos, NewPos - StartPos)
                        StartPos = NewPos + 1
                        ' A space ends the value; with no space left, the value runs to the end
                        ' and this pair is the last. For "1,501 2,502": key "1", value "501", then
                        ' key "2" and value "502" with Done set.
                        NewPos = InStr(StartPos, Items, " ", CompareMethod.Text)
                        If NewPos <= 0 Then
                            NewPos = Len(Items) + 1
                            Done = True
                        End If
                        Dim ValueStr As String = Mid(Items, StartPos, NewPos - StartPos)
                        Key = Val(KeyStr)
                        Dim Value As Integer = Val(ValueStr)
                        ' A zero or non-numeric key or value rejects the whole map.
                        If Key = 0 Or Value = 0 Then
                            Exit Function
                        End If
                        ' A key that repeats inside the same map makes Dictionary.Add throw
                        ' ArgumentException.
                        dict.Add(Key, Value)
                        StartPos = NewPos + 1
                    Loop
                End If

                ' Moves pos past the ")" so the caller continues right after the map.
                pos = pos + 1
                clDictionaryFromString = True

            End If
        End If

    End Function

End Class
End Namespace
