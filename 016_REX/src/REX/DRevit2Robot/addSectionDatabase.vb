' Lets the user choose which section databases are active in the project preferences, and in what
' order. On load, the form records its width and fills the available-database combo box. It then
' fills two grids from SectionsActive: the visible grid, and a backup grid taken once as an undo
' snapshot. Each add, delete or move edits SectionsActive directly, rebuilds the visible grid from
' it and reselects a row, which sets whether the delete and move buttons are enabled. Undo
' rewrites SectionsActive from the backup grid, and both Apply and Cancel only hide the form.
Namespace REX.DRevit2Robot
Public Class AddSectionDatabase
    ''' <summary>
    ''' Starts False, so the Expand_Collapse call in Load takes the expanding branch and leaves this
    ''' True.
    ''' </summary>
    Public Expanded As Boolean = False
    ''' <summary>
    ''' Width from the designer, captured in Load before any collapse and restored each time the
    ''' panel expands.
    ''' </summary>
    Public OriginalWidth As Integer

    Private Sub AddSectionDatabase_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Global.SharedUtilities.SharedConstants.CenterDialog(Me)
        SaveOriginalWidth()
        ' Expanded is still False here, so the dialog opens with GroupBox2 shown, full width and
        ' the button reading "Hide <<".
        Expand_Collapse()
        InitializeProjectPreferencesComboBox()
        InitProjectPreferencesActiveDatabases(DataGridViewDBActive)
        ' Snapshot of the list as it was at load; only cmdUndo_Click reads it, and no shown code
        ' refreshes it afterwards.
        InitProjectPreferencesActiveDatabases(DataGridViewDBActiveBackup, True)
        SetSelectedDBActive()
        Me.TopMost = True
    End Sub

    Private Sub SaveOriginalWidth()
        OriginalWidth = Me.Width
    End Sub

    Private Sub ReestablishOriginalWidth()
        Me.Width = OriginalWidth
    End Sub

    Private Sub Expand_Collapse()
        If Expanded Then
            GroupBox2.Visible = False
            ' The collapsed width is GroupBox2's left edge plus the gap between cmdMoveUp's right
            ' edge and cmdMoveDown's left edge; e.g. 400 + 320 - (280 + 30) = 410.
            Me.Width = (GroupBox2.Left + cmdMoveDown.Left) - (cmdMoveUp.Left + cmdMoveUp.Width)
            cmdExpand.Text = Localization.LocalizedStrings.ADBShow() & " >>"
            Expanded = False
        Else
            GroupBox2.Visible = True
            ReestablishOriginalWidth()
            cmdExpand.Text = Localization.LocalizedStrings.ADBHide() & " <<"
            Expanded = True
        End If
    End Sub

    Private Sub InitializeProjectPreferencesComboBox()
        RobotSectionTools.SectionListHelper.PopulateItems(ComboBoxDBAvailable)
        ' Setting index 0 selects the first item and raises
        ' ComboBoxDBAvailable_SelectedIndexChanged, which fills TextBoxDBAvailable with that
        ' item's description.
        ComboBoxDBAvailable.SelectedIndex = 0
    End Sub

    ''' <summary>
    ''' SectionsActive is 1-based and grid rows are 0-based. Row headers show the 1-based list
    ''' position. Every entry gets a row; one whose database is Nothing shows its name and no
    ''' description.
    ''' </summary>
    Private Sub InitProjectPreferencesActiveDatabases(ByRef datagridview As DataGridView, Optional Backup As Boolean = False)
        Dim NbSecActives As Integer = RevitRobotExchange.ExchangeBridge.ProjectPreferences.SectionsActive.Count
        Dim iSec As Integer
        Dim VarDatabase As RobotOM.RobotSectionDatabase
        Dim DBRevitInternalName As String
        Dim row As Integer

        If Not Backup Then
            ' Each grid has its own column names, so the backup grid needs its own branch here and
            ' when rows are filled.
            datagridview.Columns("ColumnDBName").HeaderText() = Localization.LocalizedStrings.NameLb()
            datagridview.Columns("ColumnDBDesc").HeaderText() = Localization.LocalizedStrings.ADBDatabaseDsc()
        Else
            datagridview.Columns("ColumnDBNameBackup").HeaderText() = Localization.LocalizedStrings.NameLb()
            datagridview.Columns("ColumnDBDescBackup").HeaderText() = Localization.LocalizedStrings.ADBDatabaseDsc()
        End If
        ' Clearing first lets every edit rebuild the grid from SectionsActive without appending
        ' duplicate rows.
        datagridview.Rows.Clear()

        For iSec = 1 To NbSecActives
            VarDatabase = RevitRobotExchange.ExchangeBridge.ProjectPreferences.SectionsActive.GetDatabase(iSec)
            ' Reset for each entry, so a missing database leaves an empty description instead of
            ' the previous entry's text.
            DBRevitInternalName = ""
            If VarDatabase IsNot Nothing Then
                DBRevitInternalName += VarDatabase.FullName
                If RobotVersionChecks.RobotVersionCache.IsVersion19Point3OrLaterCached() Then
                    ' The description becomes "FullName (Description)" only when the cached Robot
                    ' version check passes; otherwise it is just FullName.
                    DBRevitInternalName += " (" & VarDatabase.Description & ")"
                End If
            End If
            row = datagridview.Rows.Add
            ' Str puts a leading space before positive numbers (Str(3) is " 3"), so Trim is needed
            ' to show "3".
            datagridview.Rows(row).HeaderCell.Value = Trim(Str(iSec))
            If Not Backup Then
                datagridview.Rows(row).Cells("ColumnDBName").Value = RevitRobotExchange.ExchangeBridge.ProjectPreferences.SectionsActive.Get(iSec)
                datagridview.Rows(row).Cells("ColumnDBDesc").Value = DBRevitInternalName
            Else
                datagridview.Rows(row).Cells("ColumnDBNameBackup").Value = RevitRobotExchange.ExchangeBridge.ProjectPreferences.SectionsActive.Get(iSec)
                datagridview.Rows(row).Cells("ColumnDBDescBackup").Value = DBRevitInternalName
            End If
        Next
        If NbSecActives > 0 Then
            datagridview.Rows(0).Selected = True
        End If
        ' ReadOnly makes the buttons the only way to change the list.
        datagridview.ReadOnly = True
        datagridview.SelectionMode = DataGridViewSelectionMode.FullRowSelect
    End Sub

    Private Function GetSelectedDBActiveRow() As Integer
        Dim Sel As Integer = -1

        ' Returns -1 unless exactly one row is selected, so the move and delete handlers do
        ' nothing when zero or several rows are selected.
        If DataGridViewDBActive.SelectedRows.Count = 1 Then
            Sel = DataGridViewDBActive.SelectedRows(0).Index
        End If
        Return Sel
    End Function

    Private Sub SetSelectedDBActive(Optional Sel As Integer = 0)
        Dim dgv As DataGridView = DataGridViewDBActive
        Dim nbRows As Integer = dgv.Rows.Count

        dgv.ClearSelection()
        ' An index outside 0..nbRows-1 leaves nothing selected, for example -1 after deleting the
        ' only row.
        If (Sel >= 0 And Sel < nbRows) Then
            dgv.CurrentCell = Nothing
            dgv.Rows(Sel).Selected = True
        End If
        ' The buttons follow the requested index, not whether a row was actually selected.
        SetEnabledCmdButtons(Sel)
    End Sub

    Private Sub SetEnabledCmdButtons(Sel As Integer)
        Dim dgv As DataGridView = DataGridViewDBActive
        Dim nbRows As Integer = dgv.Rows.Count

        ' All five buttons switch together with no check of position, so Move Up stays enabled on
        ' the top row; the helper's Boolean result decides whether anything moves.
        If nbRows <= 0 Or Sel < 0 Then
            cmdDel.Enabled = False
            cmdMoveBottom.Enabled = False
            cmdMoveUp.Enabled = False
            cmdMoveDown.Enabled = False
            cmdMoveTop.Enabled = False
        Else
            cmdDel.Enabled = True
            cmdMoveBottom.Enabled = True
            cmdMoveUp.Enabled = True
            cmdMoveDown.Enabled = True
            cmdMoveTop.Enabled = True
        End If
    End Sub

    Private Sub cmdApply_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdApply.Click
        ' Edits have already been written to SectionsActive, so Apply and Cancel both just hide
        ' the form; if the same instance is shown again, Load does not rerun and the backup
        ' snapshot is kept.
        Me.Hide()
    End Sub

    Private Sub cmdCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdCancel.Click
        Me.Hide()
    End Sub

    Private Sub cmdMoveTop_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdMoveTop.Click
        Dim SelIndex As Integer

        SelIndex = GetSelectedDBActiveRow()
        If Not SelIndex < 0 Then
            ' Grid rows are 0-based and the list is 1-based, so row 0 is passed as position 1.
            If RobotSectionTools.SectionListHelper.MoveSectionToStart(SelIndex + 1) Then
                InitProjectPreferencesActiveDatabases(DataGridViewDBActive)
                SetSelectedDBActive()
            End If
        End If
    End Sub

    Private Sub cmdMoveUp_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdMoveUp.Click
        Dim SelIndex As Integer

        SelIndex = GetSelectedDBActiveRow()
        If Not SelIndex < 0 Then
            If RobotSectionTools.SectionListHelper.MoveSectionUp(SelIndex + 1) Then
                InitProjectPreferencesActiveDatabases(DataGridViewDBActive)
                ' E.g. row 2 (position 3) moves to position 2, and the selection follows it to row
                ' 1.
                SetSelectedDBActive(SelIndex - 1)
            End If
        End If
    End Sub

    Private Sub cmdMoveDown_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdMoveDown.Click
        Dim SelIndex As Integer

        SelIndex = GetSelectedDBActiveRow()
        If Not SelIndex < 0 Then
            If RobotSectionTools.SectionListHelper.MoveSectionDown(SelIndex + 1) Then
                InitProjectPreferencesActiveDatabases(DataGridViewDBActive)
                SetSelectedDBActive(SelIndex + 1)
            End If
        End If
    End Sub

    Private Sub cmdMoveBottom_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdMoveBottom.Click
        Dim SelIndex As Integer

        SelIndex = GetSelectedDBActiveRow()
        If Not SelIndex < 0 Then
            If RobotSectionTools.SectionListHelper.MoveSectionToEnd(SelIndex + 1) Then
                InitProjectPreferencesActiveDatabases(DataGridViewDBActive)
                ' The moved entry is now last, so the last row is selected.
                SetSelectedDBActive(DataGridViewDBActive.Rows.Count - 1)
            End If
        End If
    End Sub

    Private Sub cmdDel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdDel.Click
        Dim SelIndex As Integer

        SelIndex = GetSelectedDBActiveRow()
        If Not SelIndex < 0 Then
            If RevitRobotExchange.ExchangeBridge.ProjectPreferences.SectionsActive.Count > 0 Then
                RevitRobotExchange.ExchangeBridge.ProjectPreferences.SectionsActive.Remove(SelIndex + 1)
                InitProjectPreferencesActiveDatabases(DataGridViewDBActive)
                ' This selection is immediately replaced by one of the two calls below.
                SetSelectedDBActive(DataGridViewDBActive.Rows.Count - 1)
                ' The same index now holds the entry that followed the deleted one; if the last
                ' row was deleted, the previous row is chosen. With 3 rows, deleting row 2 leaves
                ' 2 rows, so 2 < 2 fails and row 1 is selected.
                If SelIndex < DataGridViewDBActive.Rows.Count Then
                    SetSelectedDBActive(SelIndex)
                Else
                    SetSelectedDBActive(SelIndex - 1)
                End If
            End If
        End If
    End Sub

    Private Sub cmdAdd_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdAdd.Click
        Dim SelecDBComboBox As String = ComboBoxDBAvailable.Text
        Dim res As Integer

        ' A result of 0 or less is treated as not found.
        res = RevitRobotExchange.ExchangeBridge.ProjectPreferences.SectionsActive.Find(SelecDBComboBox)
        ' A database that is already active is ignored, so a second click on Add does nothing.
        If (res <= 0) Or RevitRobotExchange.ExchangeBridge.ProjectPreferences.SectionsActive.Count = 0 Then     'not found or no selected adding at the beginning
            RevitRobotExchange.ExchangeBridge.ProjectPreferences.SectionsActive.Add(SelecDBComboBox)
            ' Find is run again to get the position Add gave the entry; if it is not already
            ' first, it is moved to the start, so the new entry ends up in row 0, which the next
            ' call selects.
            res = RevitRobotExchange.ExchangeBridge.ProjectPreferences.SectionsActive.Find(SelecDBComboBox)
            If res > 1 Then                                             'ReOrder if SectionsActive > 1
                RobotSectionTools.SectionListHelper.MoveSectionToStart(res)
            End If
            InitProjectPreferencesActiveDatabases(DataGridViewDBActive)
            SetSelectedDBActive()
        End If
    End Sub

    Private Sub cmdExpand_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdExpand.Click
        Expand_Collapse()
    End Sub

    Private Sub ComboBoxDBAvailable_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ComboBoxDBAvailable.SelectedIndexChanged
        Dim SectionFoundIndex As Integer

        ' The lookup uses SectionsFound, not SectionsActive; when the text is not found,
        ' TextBoxDBAvailable keeps its previous text.
        SectionFoundIndex = RevitRobotExchange.ExchangeBridge.ProjectPreferences.SectionsFound.Find(ComboBoxDBAvailable.Text)
        If SectionFoundIndex > 0 Then
            Dim RevitDisplayName As String = ""
            Dim Database As RobotOM.RobotSectionDatabase = RevitRobotExchange.ExchangeBridge.ProjectPreferences.SectionsFound.GetDatabase(SectionFoundIndex)
            RevitDisplayName = Database.FullName
            If RobotVersionChecks.RobotVersionCache.IsVersion19Point3OrLaterCached() Then
                RevitDisplayName += " (" & Database.Description & ")"
            End If
            TextBoxDBAvailable.Text = RevitDisplayName
        End If
    End Sub

    Private Sub LinkLabelAbout_Click(ByVal sender As System.Object, ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles LinkLabelAbout.LinkClicked
        ' Both links open the same help entry with argument 1.
        Global.SharedUtilities.SharedConstants.ShowHelp(1)
    End Sub

    Private Sub LinkLabelHelp_Click(ByVal sender As System.Object, ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles LinkLabelHelp.LinkClicked
        Global.SharedUtilities.SharedConstants.ShowHelp(1)
    End Sub

    ''' <summary>
    ''' Fires when rows are selected or deselected, so the buttons follow user clicks as well as the
    ''' selections made by code.
    ''' </summary>
    Private Sub DataGridViewDBActive_RowStateChanged(sender As Object, e As System.Windows.Forms.DataGridViewRowStateChangedEventArgs) Handles DataGridViewDBActive.RowStateChanged
        Dim Sel As Integer

        Sel = GetSelectedDBActiveRow()
        SetEnabledCmdButtons(Sel)
    End Sub

    Private Sub cmdUndo_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdUndo.Click
        ' SectionsActive is rebuilt from the load-time snapshot and the visible grid is then
        ' refilled from it.
        ReorderProjectPreferencesActiveDatabases()
        InitProjectPreferencesActiveDatabases(DataGridViewDBActive)
        ' After the rebuild this is normally row 0, which InitProjectPreferencesActiveDatabases
        ' selected, or -1 when the list is empty.
        SetSelectedDBActive(GetSelectedDBActiveRow())
    End Sub

    Private Sub ReorderProjectPreferencesActiveDatabases()
        Dim NbSecActives As Integer = RevitRobotExchange.ExchangeBridge.ProjectPreferences.SectionsActive.Count
        Dim DBRevitInternalName As String
        Dim iSec As Integer
        Dim i As Integer

        ' Removing from the last position down keeps each 1-based index valid as the list shrinks.
        For i = NbSecActives To 1 Step -1
            RevitRobotExchange.ExchangeBridge.ProjectPreferences.SectionsActive.Remove(i)
        Next i

        ' Entries are added back in backup-grid row order, using the names stored in the name
        ' column.
        For iSec = 0 To DataGridViewDBActiveBackup.Rows.Count - 1
            DBRevitInternalName = CStr(DataGridViewDBActiveBackup.Rows(iSec).Cells("ColumnDBNameBackup").Value)
            RevitRobotExchange.ExchangeBridge.ProjectPreferences.SectionsActive.Add(DBRevitInternalName)
        Next
    End Sub

End Class
End Namespace
