' Remembers the Revit groups that contain walls, floors or family instances, ungroups them, and
' later rebuilds groups from their former members. Call Backup once for each group, then Ungroup,
' then Restore. Ungroup stores each group's released elements, and Restore needs those element
' sets to build new groups through CreateGroup. Both passes report their progress as "i/n".
Option Explicit On
Option Strict On

Namespace REX.DRevit2Robot
    Partial Public Class clRevitGroupsScope

        ''' <summary>
        ''' The array always has one more slot than miGroupNumber, and only indices 0 to
        ''' miGroupNumber-1 are filled. For example, after two backups the array has length 3, with
        ''' items at 0 and 1.
        ''' </summary>
        Private mstRevitGroups() As clRevitGroupItem
        Private miGroupNumber As Integer = 0

        Public Sub New()
            ReDim mstRevitGroups(miGroupNumber)
        End Sub

        Public Function IsGroupWithStructuralElements(ByVal group As Autodesk.Revit.DB.Group) As Boolean
            Dim oActMemb As Autodesk.Revit.DB.Element
            Dim boIsStrGroup As Boolean = False

            For Each oActMemb In group.Members
                ' A single wall, floor or family instance is enough to make the group count as
                ' structural, and null members are skipped.
                If Not oActMemb Is Nothing AndAlso ((TypeOf oActMemb Is Autodesk.Revit.DB.Wall) Or _
                                      (TypeOf oActMemb Is Autodesk.Revit.DB.Floor) Or _
                                      (TypeOf oActMemb Is Autodesk.Revit.DB.FamilyInstance)) Then
                    boIsStrGroup = True
                    Exit For
                End If
            Next
            Return boIsStrGroup
        End Function

        Public Sub Backup(ByVal group As Autodesk.Revit.DB.Group)
            If IsGroupWithStructuralElements(group) Then
                miGroupNumber = miGroupNumber + 1
                ReDim Preserve mstRevitGroups(miGroupNumber)
                mstRevitGroups(miGroupNumber - 1) = New clRevitGroupItem
                If Not mstRevitGroups(miGroupNumber - 1) Is Nothing Then
                    mstRevitGroups(miGroupNumber - 1).Id = group.Id
                    mstRevitGroups(miGroupNumber - 1).GroupType = group.GroupType
                    ' Elements stays Nothing until Ungroup fills it. Restore therefore skips any
                    ' group that was never ungrouped.
                    mstRevitGroups(miGroupNumber - 1).Elements = Nothing
                End If
            End If
        End Sub

        Public Sub Ungroup()
            Dim grGroup As Autodesk.Revit.DB.Group
            Dim i As Integer

            For i = 0 To miGroupNumber - 1
                ProgressState.ProgressContext.SetProgressBar(Localization.LocalizedStrings.ProgUngroup() & " " & Str(i + 1) & "/" & Str(miGroupNumber), -1, True)
                ' The group is looked up again by its stored id. If that id no longer yields a
                ' group, the result is Nothing and the entry keeps no elements.
                grGroup = CType(RevitSections.SectionLoader.ActiveDocument.Element(mstRevitGroups(i).Id), Autodesk.Revit.DB.Group)
                If Not grGroup Is Nothing Then
                    mstRevitGroups(i).Elements = grGroup.Ungroup
                End If
            Next

        End Sub

        Public Sub Restore()
            Dim grGroup As Autodesk.Revit.DB.Group
            Dim i As Integer

            ' The progress step is set to the group count for the loop and reset to 0 afterwards.
            ProgressState.ProgressContext.SetProgressBarDefaultStepValue(miGroupNumber)
            For i = 0 To miGroupNumber - 1
                ProgressState.ProgressContext.SetProgressBar(Localization.LocalizedStrings.ProgRegroup() & " " & Str(i + 1) & "/" & Str(miGroupNumber), -1, True)
                If Not mstRevitGroups(i) Is Nothing Then
                    If Not mstRevitGroups(i).Elements Is Nothing Then
                        ' Only non-empty element sets are regrouped, so a group that released
                        ' nothing is not recreated.
                        If Not mstRevitGroups(i).Elements.IsEmpty Then
                            grGroup = CreateGroup(mstRevitGroups(i).Elements)
                        End If
                    End If
                End If
            Next
            ProgressState.ProgressContext.SetProgressBarDefaultStepValue(0)
        End Sub

    End Class
End Namespace
