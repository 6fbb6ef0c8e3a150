' Works with the section lists in the Robot project preferences. It fills a list control from the
' found sections or from a custom set of names, and converts the active list to and from names
' carrying a Pro or Jst suffix. It also adds missing entries and reorders active entries. The
' active and found collections are read through ExchangeBridge.ProjectPreferences on each call and
' are indexed from 1, while CustomItems is indexed from 0. The override fields are shared module
' state that the next PopulateItems call consumes.
Option Compare Text

Imports System.Windows.Forms
Imports RobotOM

Namespace RobotSectionTools

    Friend Module SectionListHelper

        Public Function GetProgramVersion() As String
            ' Reads the version string from the Robot application held by ExchangeBridge.
            Dim S As String = RevitRobotExchange.ExchangeBridge.RobotApp.ProgramVersion
            Return S
        End Function

        ''' <summary>
        ''' Set IsListOverridden together with CustomCount and CustomItems before calling
        ''' PopulateItems; CustomItems needs at least CustomCount entries.
        ''' </summary>
        Public IsListOverridden As Boolean = False
        Public CustomCount As Integer = 0
        Public CustomItems() As String

        ' Routine for Lists
        Public Sub PopulateItems(ByRef ctlList As Object)
            ' ctlList is late-bound, so any object whose Items collection offers Clear and Add can
            ' be filled.
            Dim nItems As Integer
            Dim sText As String
            Dim i As Integer
            ctlList.Items.Clear

            ' The custom names replace the found sections for this fill only, because the flag is
            ' reset at the end on both paths.
            If IsListOverridden Then
                For i = 0 To CustomCount - 1
                    sText = CustomItems(i)
                    ctlList.Items.Add(sText)
                Next i
            Else
                nItems = CType(RevitRobotExchange.ExchangeBridge.ProjectPreferences, IRobotProjectPreferences).SectionsFound.Count
                ' SectionsFound runs from 1 to Count.
                For i = 1 To nItems
                    sText = CType(RevitRobotExchange.ExchangeBridge.ProjectPreferences, IRobotProjectPreferences).SectionsFound.Get(i)
                    ctlList.Items.Add(sText)
                Next i
            End If
            IsListOverridden = False
        End Sub

        ' Get List of Active Sections (Selected materials check)
        Public Function GetActiveSectionNames() As List(Of String)
            Dim sText As String = ""
            Dim nIndex As Integer
            Dim i As Integer
            Dim lSelectedMaterials As New List(Of String)

            nIndex = CType(RevitRobotExchange.ExchangeBridge.ProjectPreferences, IRobotProjectPreferences).SectionsActive.Count
            sText = ""

            ' Each non-empty active name gets a three-letter suffix, and empty names are dropped.
            For i = 1 To nIndex
                sText = CType(RevitRobotExchange.ExchangeBridge.ProjectPreferences, IRobotProjectPreferences).SectionsActive.[Get](i)
                ' SJI becomes SJIJst, and any other name, say AISC, becomes AISCPro. Option
                ' Compare Text makes this test case-insensitive.
                If sText = "SJI" Then
                    sText = sText & "Jst"
                ElseIf (sText <> "") Then
                    sText = sText & "Pro"
                End If
                If sText <> "" Then
                    lSelectedMaterials.Add(sText)
                End If
            Next i

            Return lSelectedMaterials
        End Function

        Public Sub AddSectionsFromNames(ByVal lSelectedMaterials As List(Of String))
            Dim nCount As Integer = lSelectedMaterials.Count
            Dim sActiveSection As String = ""
            Dim sRefAbbreviation As String = ""

            For Each sActiveSection In lSelectedMaterials

                ' Reverses GetActiveSectionNames: AISCPro is uppercased to AISCPRO and trimmed to
                ' AISC. Names without a suffix are kept, uppercased.
                sRefAbbreviation = sActiveSection
                sRefAbbreviation = sRefAbbreviation.ToUpper
                If sRefAbbreviation.EndsWith("PRO") = True Or sRefAbbreviation.EndsWith("JST") = True Then
                    sRefAbbreviation = Left(sRefAbbreviation, Len(sRefAbbreviation) - 3)
                End If
                ' A name that ends up empty, such as Pro alone, stops the loop and skips all later
                ' names.
                If sRefAbbreviation = "" Then
                    Exit For
                End If
                AddSectionIfMissing(sRefAbbreviation)

            Next

        End Sub

        ''' <summary>
        ''' Returns True only when the name was not already active and Add returned a positive
        ''' index. An existing name leaves the list unchanged and returns False.
        ''' </summary>
        Public Function AddSectionIfMissing(ByVal sRefAbbreviation As String) As Boolean
            Dim bReturn As Boolean = False

            If Not CType(RevitRobotExchange.ExchangeBridge.ProjectPreferences, IRobotProjectPreferences).SectionsActive.Find(sRefAbbreviation) Then
                Dim j As Integer = 0
                j = CType(RevitRobotExchange.ExchangeBridge.ProjectPreferences, IRobotProjectPreferences).SectionsActive.Add(sRefAbbreviation)

                If j > 0 Then
                    bReturn = True
                End If
            End If

            Return bReturn
        End Function

        Public Function MoveSectionUp(ByVal nStartIndex As Integer) As Boolean
            Dim bReturn As Boolean = False

            ' Index 1 is already first, so the call returns False there.
            If nStartIndex > 1 Then
                CType(RevitRobotExchange.ExchangeBridge.ProjectPreferences, IRobotProjectPreferences).SectionsActive.ChangeIndex(nStartIndex, nStartIndex - 1)
                bReturn = True

            End If

            Return bReturn

        End Function

        Public Function MoveSectionDown(ByVal nStartIndex As Integer) As Boolean
            Dim bReturn As Boolean = False

            ' Moves only while the index is below Count, so the last entry returns False.
            If nStartIndex < CType(RevitRobotExchange.ExchangeBridge.ProjectPreferences, IRobotProjectPreferences).SectionsActive.Count Then
                CType(RevitRobotExchange.ExchangeBridge.ProjectPreferences, IRobotProjectPreferences).SectionsActive.ChangeIndex(nStartIndex, nStartIndex + 1)
                bReturn = True

            End If

            Return bReturn

        End Function

        Public Function MoveSectionToStart(ByVal nStartIndex As Integer) As Boolean
            Dim bReturn As Boolean = False
            ' Repeats single steps while the entry still moves. From 4 it goes to 3, 2 and 1, then
            ' stops and returns True; starting at 1 returns False.
            While MoveSectionUp(nStartIndex)

                nStartIndex = nStartIndex - 1
                bReturn = True
            End While

            Return bReturn

        End Function

        Public Function MoveSectionToEnd(ByVal nStartIndex As Integer) As Boolean
            Dim bReturn As Boolean = False
            ' Mirrors MoveSectionToStart: with Count 5, an entry at 3 moves to 4 then 5 and stops.
            ' Starting at the end returns False.
            While MoveSectionDown(nStartIndex)

                nStartIndex = nStartIndex + 1
                bReturn = True
            End While

            Return bReturn

        End Function

    End Module

End Namespace
