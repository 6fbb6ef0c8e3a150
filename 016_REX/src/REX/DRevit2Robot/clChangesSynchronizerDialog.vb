' Shows the detected model changes in a grid, split over three tabs by the size of each change,
' and lets the user pick an action for each one before accepting. Load clones the shared change
' set into dChangesCurrent. ToGrid sorts each change into a tab using two tolerances and fills the
' grid for the active tab. FromGrid reads the combo choices back into the copy, and OK merges the
' copy into the shared collection. The form and grid are published through CSMenuHandlers fields,
' which the context menu and buttons act on, and Option Compare Text makes every = string test
' here, tab names and action texts included, case-insensitive.
Option Compare Text
Imports RobotOM
Imports REX.DRevit2Robot.clChangeItem
Imports Localization
Imports RevitRobotExchange
Imports SharedUtilities
Imports RevitSections

Namespace REX.DRevit2Robot
Public Class clChangesSynchronizerDialog

    ''' <summary>
    ''' Fallback tolerances in meters, shown multiplied by 1000 as mm; Load uses them when the live
    ''' values are zero or negative.
    ''' </summary>
    Public Const RST_AMEpsilonDefault As Double = 0.3
    Public Const RSA_ModelGenerationEpsilonDefault As Double = 0.001

    ''' <summary>
    ''' Read when the form is built from the active document's analytical adjustment tolerance and
    ''' converted from feet to meters; a change at or above it goes to the first tab.
    ''' </summary>
    Public RST_AMEpsilon As Double = Autodesk.Revit.DB.Structure.StructuralSettings.GetStructuralSettings(SectionLoader.ActiveDocument).AnalyticalModelAdjustmentTolerance * ExchangeBridge.FeetToMeters
    ''' <summary>
    ''' Starts at 0, so unless a caller sets it before Load, Load replaces it with the default.
    ''' </summary>
    Public RSA_ModelGenerationEpsilon As Double = 0

    ''' <summary>
    ''' Once True, ToGrid no longer recounts or reassigns CMPRange, so counts and ranges keep the
    ''' values of the first pass; nothing in this class sets it back to False.
    ''' </summary>
    Public TabCountsCalculated As Boolean = False
    ''' <summary>
    ''' Only indices 1 to 3 are used, one per tab, indexed by the indicator ToGrid computes.
    ''' </summary>
    Public TabCounts(4) As Integer 'Obesenat zaradi 1 based


    ''' <summary>
    ''' Working copy keyed by change key; all edits land here and reach the shared collection only
    ''' through OK.
    ''' </summary>
    Public dChangesCurrent As New SortedDictionary(Of Integer, clChangeItem)

    Public isFiltered As Boolean
    ''' <summary>
    ''' Keys that pass the active filter; ToGrid tests Contains with the change key, so entries must
    ''' be stored under that key.
    ''' </summary>
    Public cFilterId As New Collection
    ''' <summary>
    ''' Filled by SetFilterColumName from a clicked cell; an empty name means that column cannot be
    ''' filtered on.
    ''' </summary>
    Public FilterColumnName As String = ""
    Public FilterColumnValue As String = ""
    ''' <summary>
    ''' Filled from the same cell as the filter pair, but only when SetFilterColumName is called
    ''' with SetTOSelect.
    ''' </summary>
    Public SelectColumnName As String = ""
    Public SelectColumnValue As String = ""


    ''' <summary>
    ''' FromGrid must run first so the choices in the rows on screen reach dChangesCurrent before it
    ''' is merged back; without it, edits on the current tab would be lost.
    ''' </summary>
    Private Sub OK_Button_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles OK_Button.Click
        Me.FromGrid()
        CopyChanges(dChangesCurrent, ExchangeBridge.ChangesCollector.dChanges)
        Me.DialogResult = DialogResult.OK
        Me.Close()
    End Sub

    ''' <summary>
    ''' The shared collection is untouched, because this dialog writes to it only in OK.
    ''' </summary>
    Private Sub Cancel_Button_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Cancel_Button.Click
        Me.DialogResult = DialogResult.Cancel
        Me.Close()
    End Sub

    Private Sub clChangesSynchronizerDialog_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Call SharedConstants.CenterDialog(Me)
        ' Published before any grid work, since the rest of the class and the menu handlers reach
        ' the grid through these shared fields.
        CSMenuHandlers.ChangesSynchronizerDialog = Me
        CSMenuHandlers.DataGridView = Me.DataGridView1

        ' Non-positive tolerances fall back to the defaults.
        If RST_AMEpsilon <= 0 Then RST_AMEpsilon = RST_AMEpsilonDefault
        If RSA_ModelGenerationEpsilon <= 0 Then RSA_ModelGenerationEpsilon = RSA_ModelGenerationEpsilonDefault

        ' Keeps the second tolerance below the first; for example a first tolerance of 0.0005 m
        ' would push the second to 0.00005 m.
        If RST_AMEpsilon <= RSA_ModelGenerationEpsilon Then RSA_ModelGenerationEpsilon = RST_AMEpsilon / 10

        ' Each time the dialog opens, it starts unfiltered.
        Me.isFiltered = False
        Me.cFilterId.Clear()


        ' napolni vse spremembe v neskratiran dictionary
        dChangesCurrent.Clear()
        ' Because the target was just emptied, every entry is cloned rather than merged.
        CopyChanges(ExchangeBridge.ChangesCollector.dChanges, dChangesCurrent)

        ' Rows are created and removed only by ToGrid.
        CSMenuHandlers.DataGridView.AllowUserToAddRows = False
        CSMenuHandlers.DataGridView.AllowUserToDeleteRows = False
        CSMenuHandlers.DataGridView.AutoResizeColumnHeadersHeight()
        CSMenuHandlers.DataGridView.RowHeadersWidthSizeMode = DataGridViewRowHeadersWidthSizeMode.AutoSizeToAllHeaders

        ToGrid()


        ' Sorts by type initially; later ToGrid calls reapply whatever sort column and direction
        ' are current.
        CSMenuHandlers.DataGridView.Columns("ColumnRSTType").SortMode = System.Windows.Forms.DataGridViewColumnSortMode.Automatic
        CSMenuHandlers.DataGridView.Sort(CSMenuHandlers.DataGridView.Columns("ColumnRSTType"), System.ComponentModel.ListSortDirection.Ascending)
    End Sub


    ''' <summary>
    ''' Maps a column index to one of five filterable column names; any other column gives an empty
    ''' name and leaves the stored value as it was. SetTOSelect chooses which name/value pair
    ''' receives the result.
    ''' </summary>
    Private Sub SetFilterColumName(ByVal indexRow As Integer, ByVal indexColumn As Integer, Optional ByVal SetTOSelect As Boolean = False)
        Dim colName As String = ""
        If indexColumn = CSMenuHandlers.DataGridView.Columns.IndexOf(CSMenuHandlers.DataGridView.Columns("ColumnRSAStorey")) Then
            colName = "ColumnRSAStorey"
        ElseIf indexColumn = CSMenuHandlers.DataGridView.Columns.IndexOf(CSMenuHandlers.DataGridView.Columns("ColumnRSTFamily")) Then
            colName = "ColumnRSTFamily"
        ElseIf indexColumn = CSMenuHandlers.DataGridView.Columns.IndexOf(CSMenuHandlers.DataGridView.Columns("ColumnRSTType")) Then
            colName = "ColumnRSTType"
        ElseIf indexColumn = CSMenuHandlers.DataGridView.Columns.IndexOf(CSMenuHandlers.DataGridView.Columns("ColumnCMPType")) Then
            colName = "ColumnCMPType"
        ElseIf indexColumn = CSMenuHandlers.DataGridView.Columns.IndexOf(CSMenuHandlers.DataGridView.Columns("ColumnCMPAction")) Then
            colName = "ColumnCMPAction"
        End If

        If SetTOSelect Then
            SelectColumnName = colName
            If SelectColumnName <> "" Then SelectColumnValue = CSMenuHandlers.DataGridView.Rows(indexRow).Cells(indexColumn).Value.ToString()
        Else
            FilterColumnName = colName
            If FilterColumnName <> "" Then FilterColumnValue = CSMenuHandlers.DataGridView.Rows(indexRow).Cells(indexColumn).Value.ToString()
        End If
    End Sub

    ''' <summary>
    ''' Builds a new context menu on each right click, with items that depend on what was hit, the
    ''' selection, the filter state and the row count.
    ''' </summary>
    Private Sub DataGridView1_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles DataGridView1.MouseUp
        Dim hti As DataGridView.HitTestInfo = DataGridView1.HitTest(e.X, e.Y)


        If e.Button = System.Windows.Forms.MouseButtons.Right Then

            Dim cm As New ContextMenu
            ' Populate cm with context menu items.
            cm.MenuItems.Clear()

            ' Offers the cell-value filter only when a filterable cell was hit.
            If hti.Type = DataGridViewHitTestType.Cell Then 'KAM SI KILKNEIL
                Call SetFilterColumName(hti.RowIndex, hti.ColumnIndex)

                If FilterColumnName <> "" Then cm.MenuItems.Add(LocalizedStrings.CSMenuFilter2CellValue(), AddressOf CSMenuHandlers.CSMenuFilter2CellValue)
            End If
            'NAREDI FILTER OF SELECTED ROWS IN TABBPAGE
            If CSMenuHandlers.DataGridView.SelectedRows.Count > 0 Then
                cm.MenuItems.Add(LocalizedStrings.CSMenuFilter2Selection(), AddressOf CSMenuHandlers.CSMenuFilter2Selection)
            End If
            ' Offers filter removal only while a filter is active.
            If Me.isFiltered Then
                cm.MenuItems.Add(LocalizedStrings.CSMenuFilterRemove(), AddressOf CSMenuHandlers.CSMenuFilterRemove)
            End If

            If CSMenuHandlers.DataGridView.Rows.Count > 0 Then
                ' A separator is added only when filter items come before the selection items.
                If cm.MenuItems.Count > 0 Then cm.MenuItems.Add("-")

                If hti.Type = DataGridViewHitTestType.Cell Then 'KAM SI KILKNEIL
                    ' Second lookup on the same cell, this time filling the Select pair for the
                    ' same-value selection command.
                    Call SetFilterColumName(hti.RowIndex, hti.ColumnIndex, True)
                    If SelectColumnName <> "" Then cm.MenuItems.Add(LocalizedStrings.CSMenuSelectAllWithSameCellValue(), AddressOf CSMenuHandlers.CSMenuSelectAllWithSameCellValue)
                End If
                cm.MenuItems.Add(LocalizedStrings.CSMenuSelectAll(), AddressOf CSMenuHandlers.CSMenuSelectAll)
            End If


            If cm.MenuItems.Count > 0 Then cm.Show(DataGridView1, New System.Drawing.Point(e.X, e.Y))

        End If
    End Sub


    ''' <summary>
    ''' Rebuilds the grid for the active tab: it classifies every change, counts it on the first
    ''' pass, keeps the changes that pass the filter and the tab, writes those rows, updates the tab
    ''' captions and restores the sort.
    ''' </summary>
    Public Sub ToGrid()
        Dim Muhahah As DataGridViewColumn
        Dim ActionProposed As clChangeItem.CMPActions = clChangeItem.CMPActions.CMPPhysicalModelChange 'tu bi moglo bit v defaultu dolocen current action..
        Dim indexRow, rst_am_indicator As Integer
        Dim iChangeKey As Integer
        Dim ChangesEnumeratos As SortedDictionary(Of Integer, clChangeItem).Enumerator
        Dim oCMPEI As clChangeItem

        ChangesEnumeratos = dChangesCurrent.GetEnumerator
        Dim ListOfChangeRowsAfterFilter As List(Of Integer)
        Dim IncludeChange As Boolean


        ' Izračun za posamezne tabe vseh , nujnih, sprememb
        If Not TabCountsCalculated Then
            ' Counts are reset only before the first pass; later passes reuse them.
            TabCounts(1) = 0
            TabCounts(2) = 0
            TabCounts(3) = 0
        End If

        ' All rows are discarded; the choices they held must already have been read by FromGrid.
        CSMenuHandlers.DataGridView.Rows.Clear()


        ListOfChangeRowsAfterFilter = New List(Of Integer)
        indexRow = 0


        While ChangesEnumeratos.MoveNext
            iChangeKey = ChangesEnumeratos.Current.Key
            IncludeChange = True

            If IncludeChange = True Then
                ' With a filter active, only keys in cFilterId survive.
                If isFiltered AndAlso Not cFilterId.Contains(iChangeKey) Then IncludeChange = False
            End If


            oCMPEI = ChangesEnumeratos.Current.Value

            'LEGENDA:
            'rst_am_indicator: CMPBigChange=1, CMPMediumChange=2, CMPSmallChange=3
            rst_am_indicator = 0
            ' Classifies by the size of the change. With 0.3 and 0.001: 0.5 gives 1, 0.05 gives 2,
            ' and 0.001 gives 3, because the middle test is strict.
            If oCMPEI.CMPRangeValue >= RST_AMEpsilon Then 'rdeče 
                rst_am_indicator = 1
                If Not TabCountsCalculated Then oCMPEI.CMPRange = clChangeItem.CMPRanges.CMPBigChange
            ElseIf oCMPEI.CMPRangeValue > RSA_ModelGenerationEpsilon Then 'rumene
                rst_am_indicator = 2
                If Not TabCountsCalculated Then oCMPEI.CMPRange = clChangeItem.CMPRanges.CMPMediumChange
            Else 'zelene
                rst_am_indicator = 3
                If Not TabCountsCalculated Then oCMPEI.CMPRange = clChangeItem.CMPRanges.CMPSmallChange
            End If
            ' Counted before the filter and tab checks, so tab counts cover every change, even
            ' filtered ones.
            If Not TabCountsCalculated Then TabCounts(rst_am_indicator) += 1

            ' Check Tab1
            If IncludeChange Then
                ' Keeps only changes whose indicator matches the selected tab, comparing tabs by
                ' Name.
                If TabControl1.SelectedTab.Name = TabPage1.Name And rst_am_indicator <> 1 Then ' MAJOIAMANO TO ZPARAMO ZA TAB1
                    IncludeChange = False
                ElseIf TabControl1.SelectedTab.Name = TabPage2.Name And rst_am_indicator <> 2 Then ' MAJOIAMANO TO ZPARAMO ZA TAB2
                    IncludeChange = False
                ElseIf TabControl1.SelectedTab.Name = TabPage3.Name And rst_am_indicator <> 3 Then ' MAJOIAMANO TO ZPARAMO ZA TAB3
                    IncludeChange = False
                End If
            End If

            ' Dodaj samo relevantne FiLTERED zapise
            If IncludeChange Then
                indexRow += 1
                ListOfChangeRowsAfterFilter.Add(iChangeKey)
            End If
        End While


        ' On the first pass, an empty active tab hands over to the next tab that has changes. For
        ' example, counts 0, 4, 2 on tab 1 move to tab 2. Changing SelectedIndex raises
        ' SelectedIndexChanged, which calls ToGrid again with the counts already fixed, so this
        ' pass exits without filling the grid.
        If Not TabCountsCalculated Then
            TabCountsCalculated = True
            If ListOfChangeRowsAfterFilter.Count = 0 Then
                If TabCounts(2) > 0 Then
                    Me.TabControl1.SelectedIndex = 1
                    Exit Sub
                ElseIf TabCounts(3) > 0 Then
                    Me.TabControl1.SelectedIndex = 2
                    Exit Sub
                End If

            End If
        End If


        ' Dodaj vrstice v tabelo
        If ListOfChangeRowsAfterFilter.Count > 0 Then
            ' Adds all rows at once and then fills them by index from 0, which works because the
            ' grid was cleared and cannot add rows itself.
            CSMenuHandlers.DataGridView.Rows.Add(ListOfChangeRowsAfterFilter.Count)

            Dim oListOfChangeRowsAfterFilterEnumerator As List(Of Integer).Enumerator
            oListOfChangeRowsAfterFilterEnumerator = ListOfChangeRowsAfterFilter.GetEnumerator
            Dim BackgroundColor As System.Drawing.Color

            indexRow = 0
            While oListOfChangeRowsAfterFilterEnumerator.MoveNext
                iChangeKey = oListOfChangeRowsAfterFilterEnumerator.Current
                oCMPEI = dChangesCurrent.Item(iChangeKey)
                CSMenuHandlers.DataGridView.Rows(indexRow).Cells("ColumnRSAID").Value = oCMPEI.RSAId
                CSMenuHandlers.DataGridView.Rows(indexRow).Cells("ColumnRSAStorey").Value = oCMPEI.RSAStorey

                ' FromGrid finds the dictionary entry from the numeric value of this cell, so a
                ' row's action is read back only when its RSTId equals its key.
                CSMenuHandlers.DataGridView.Rows(indexRow).Cells("ColumnRSTID").Value = oCMPEI.RSTId
                CSMenuHandlers.DataGridView.Rows(indexRow).Cells("ColumnRSTFamily").Value = oCMPEI.RSTFamily
                CSMenuHandlers.DataGridView.Rows(indexRow).Cells("ColumnRSTType").Value = oCMPEI.RSTType

                CSMenuHandlers.DataGridView.Rows(indexRow).Cells("ColumnCMPType").Value = CMPTypeString(oCMPEI.CMPType)

                'CMPRangeChangeValue [mm]
                'CMPRangeChange [asc(P=1, M=2, S=3)]
                CSMenuHandlers.DataGridView.Rows(indexRow).Cells("ColumnCMPRangeValue").Value = Math.Round(oCMPEI.CMPRangeValue * 1000, 1, MidpointRounding.AwayFromZero)


                ' The action column must hold combo cells for this cast to succeed.
                Dim combo As DataGridViewComboBoxCell = CSMenuHandlers.DataGridView.Rows(indexRow).Cells("ColumnCMPAction")
                SetComboBoxItem(combo, oCMPEI)

                ' prilagodi color-oding
                BackgroundColor = System.Drawing.Color.FromArgb(224, 224, 224)

                ' Every column except the action combo is shaded, so the editable column stands
                ' out.
                CSMenuHandlers.DataGridView.Rows(indexRow).Cells("ColumnRSAID").Style.BackColor = BackgroundColor
                CSMenuHandlers.DataGridView.Rows(indexRow).Cells("ColumnRSAStorey").Style.BackColor = BackgroundColor
                CSMenuHandlers.DataGridView.Rows(indexRow).Cells("ColumnRSTID").Style.BackColor = BackgroundColor
                CSMenuHandlers.DataGridView.Rows(indexRow).Cells("ColumnRSTFamily").Style.BackColor = BackgroundColor
                CSMenuHandlers.DataGridView.Rows(indexRow).Cells("ColumnRSTType").Style.BackColor = BackgroundColor
                CSMenuHandlers.DataGridView.Rows(indexRow).Cells("ColumnCMPType").Style.BackColor = BackgroundColor
                CSMenuHandlers.DataGridView.Rows(indexRow).Cells("ColumnCMPRangeValue").Style.BackColor = BackgroundColor
                indexRow += 1

            End While
        End If


        ' Fill in tabs count info
        Dim tabPage1RowsCount As Integer
        Dim TAB1CountsText = "", TAB2CountsText = "", TAB3CountsText = ""

        ' Row count of the grid for whichever tab is active.
        tabPage1RowsCount = CSMenuHandlers.DataGridView.Rows.Count()

        ' Adds a "shown/" prefix to the active tab's caption when fewer rows are visible than it
        ' holds; for example, a filter that leaves 3 of 10 shows "3/10".
        If TabControl1.SelectedTab.Name = TabPage1.Name Then
            If Me.TabCounts(1) <> tabPage1RowsCount Then TAB1CountsText = Trim(tabPage1RowsCount.ToString()) & "/"
        ElseIf TabControl1.SelectedTab.Name = TabPage2.Name Then
            If Me.TabCounts(2) <> tabPage1RowsCount Then TAB2CountsText = Trim(tabPage1RowsCount.ToString()) & "/"
        ElseIf Me.TabControl1.SelectedTab.Name = TabPage3.Name Then
            If Me.TabCounts(3) <> tabPage1RowsCount Then TAB3CountsText = Trim(tabPage1RowsCount.ToString()) & "/"
        End If

        ' Captions show the thresholds in mm; 0.3 m appears as 300.0.
        TabPage1.Text = LocalizedStrings.CSChangeRange() + " - " + LocalizedStrings.CSChangeRangeOver() + " " + Trim(Format(RST_AMEpsilon * 1000, "0.0")) + " (mm) - " + LocalizedStrings.CSTabElements() + " " + TAB1CountsText + Trim(Me.TabCounts(1).ToString())
        TabPage2.Text = LocalizedStrings.CSChangeRange() + ": " + Trim(Format(RST_AMEpsilon * 1000, "0.0")) + " .. " + Trim(Format(RSA_ModelGenerationEpsilon * 1000, "0.0")) + " (mm) - " + LocalizedStrings.CSTabElements() + " " + TAB2CountsText + Trim(Me.TabCounts(2).ToString())
        TabPage3.Text = LocalizedStrings.CSChangeRange() + " - " + LocalizedStrings.CSChangeRangeBelow() + " " + Trim(Format(RSA_ModelGenerationEpsilon * 1000, "0.0")) + " (mm) - " + LocalizedStrings.CSTabElements() + " " + TAB3CountsText + Trim(Me.TabCounts(3).ToString())

        ' Re-sorts the newly added rows by the column and direction that were active, because the
        ' rows were added in key order.
        Muhahah = CSMenuHandlers.DataGridView.SortedColumn()
        If Not (Muhahah Is Nothing) Then
            If CSMenuHandlers.DataGridView.SortOrder = SortOrder.Descending Then
                CSMenuHandlers.DataGridView.Sort(Muhahah, System.ComponentModel.ListSortDirection.Descending)
            Else
                CSMenuHandlers.DataGridView.Sort(Muhahah, System.ComponentModel.ListSortDirection.Ascending)
            End If
        End If

    End Sub


    ''' <summary>
    ''' Copies each visible row's combo choice into dChangesCurrent; changes not shown keep their
    ''' stored action.
    ''' </summary>
    Public Sub FromGrid()
        Dim combo As DataGridViewComboBoxCell
        Dim ChangesRowsCount As Integer = CSMenuHandlers.DataGridView.RowCount
        Dim iChangeKey, iRow As Integer

        For iRow = 0 To ChangesRowsCount - 1
            ' Val reads the leading number of the cell text, and rows whose number is not a key
            ' are skipped.
            iChangeKey = Val(CSMenuHandlers.DataGridView.Rows(iRow).Cells("ColumnRSTID").Value)
            If dChangesCurrent.ContainsKey(iChangeKey) Then
                combo = CSMenuHandlers.DataGridView.Rows(iRow).Cells("ColumnCMPAction")
                ' Any text that ActionEnum does not recognise, the None text included, becomes
                ' CMPNone.
                dChangesCurrent.Item(iChangeKey).CMPAction = ActionEnum(combo.Value)
            End If
        Next
    End Sub

    ''' <summary>
    ''' Merges one change set into another. Unknown keys get a clone, and known keys get only the
    ''' proposed action, the action and the range overwritten. Keys present only in the target stay
    ''' as they are.
    ''' </summary>
    Private Sub CopyChanges(ByRef _from As SortedDictionary(Of Integer, clChangeItem), ByRef _to As SortedDictionary(Of Integer, clChangeItem))
        Dim ChangesEnumeratos As SortedDictionary(Of Integer, clChangeItem).Enumerator
        Dim iChangeKey As Integer
        Dim oCMPEI As clChangeItem
        ChangesEnumeratos = _from.GetEnumerator
        Dim cloneChange As clChangeItem

        While ChangesEnumeratos.MoveNext
            iChangeKey = ChangesEnumeratos.Current.Key
            oCMPEI = ChangesEnumeratos.Current.Value
            If Not _to.ContainsKey(iChangeKey) Then
                cloneChange = oCMPEI.Clone
                _to.Add(iChangeKey, cloneChange)
            Else
                _to.Item(iChangeKey).CMPActionProposed = oCMPEI.CMPActionProposed
                _to.Item(iChangeKey).CMPAction = oCMPEI.CMPAction
                _to.Item(iChangeKey).CMPRange = oCMPEI.CMPRange
            End If
        End While
    End Sub


    ''' <summary>
    ''' Maps an action to its localized text; values without a case, such as CMPNotSet, give an
    ''' empty string.
    ''' </summary>
    Public Function ActionString(ByVal action As clChangeItem.CMPActions) As String
        Dim sAction As String = ""

        Select Case action
            Case clChangeItem.CMPActions.CMPNone
                sAction = LocalizedStrings.ActionsNone()
            Case clChangeItem.CMPActions.CMPAnalyticalModelChange
                sAction = LocalizedStrings.ActionsAnalyticalModelChange()
            Case clChangeItem.CMPActions.CMPPhysicalModelChange
                sAction = LocalizedStrings.ActionsPhysicalModelChange()
            Case clChangeItem.CMPActions.CMPInvalidChange
                sAction = LocalizedStrings.ActionsInvalidChange()
        End Select

        ActionString = sAction
    End Function

    ''' <summary>
    ''' Reverses ActionString by comparing the localized texts, which assumes they are all
    ''' different; anything unmatched falls back to CMPNone.
    ''' </summary>
    Public Function ActionEnum(ByVal actionString As String) As clChangeItem.CMPActions
        Dim action As clChangeItem.CMPActions = clChangeItem.CMPActions.CMPNone 'not important

        If actionString = LocalizedStrings.ActionsAnalyticalModelChange() Then
            action = clChangeItem.CMPActions.CMPAnalyticalModelChange
        ElseIf actionString = LocalizedStrings.ActionsPhysicalModelChange() Then
            action = clChangeItem.CMPActions.CMPPhysicalModelChange
        ElseIf actionString = LocalizedStrings.ActionsInvalidChange() Then
            action = clChangeItem.CMPActions.CMPInvalidChange
        End If

        ActionEnum = action
    End Function

    ''' <summary>
    ''' Fills the combo with three actions and selects the item's current action. The first time a
    ''' change is shown, with its proposal not set, it gets a default chosen by tab: physical on the
    ''' first tab, analytical on the others. That default is written into the dictionary item, so it
    ''' survives later rebuilds.
    ''' </summary>
    Private Sub SetComboBoxItem(ByVal combo As DataGridViewComboBoxCell, ByVal oCMPEI As clChangeItem)
        combo.Items.Clear()
        combo.Items.Add(ActionString(clChangeItem.CMPActions.CMPPhysicalModelChange))
        combo.Items.Add(ActionString(clChangeItem.CMPActions.CMPAnalyticalModelChange))
        combo.Items.Add(ActionString(clChangeItem.CMPActions.CMPNone))

        If oCMPEI.CMPActionProposed = clChangeItem.CMPActions.CMPNotSet Then
            ' Lovimo na ime TAbPage1, posredno ID bi blo eleganteje. Is on TAB #1
            If TabControl1.SelectedTab.Name = "TabPage1" Then
                oCMPEI.CMPActionProposed = clChangeItem.CMPActions.CMPPhysicalModelChange
                oCMPEI.CMPAction = clChangeItem.CMPActions.CMPPhysicalModelChange
            Else
                oCMPEI.CMPActionProposed = clChangeItem.CMPActions.CMPAnalyticalModelChange
                oCMPEI.CMPAction = clChangeItem.CMPActions.CMPAnalyticalModelChange
            End If
        End If
        combo.Value = ActionString(oCMPEI.CMPAction)
    End Sub


    Private Sub ButtonFilterRemove_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonFilterRemove.Click
        Call CSMenuHandlers.CSMenuFilterRemove()
    End Sub

    Private Sub ButtonFilter_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonFilter.Click
        ' The selection filter runs only when rows are selected.
        If CSMenuHandlers.DataGridView.SelectedRows.Count > 0 Then Call CSMenuHandlers.CSMenuFilter2Selection()
    End Sub

    Private Sub ButtonFilterToCell_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonFilterToCell.Click
        ' The cell filter needs exactly one selected cell in a filterable column.
        If CSMenuHandlers.DataGridView.SelectedCells.Count = 1 Then
            Call SetFilterColumName(CSMenuHandlers.DataGridView.SelectedCells(0).RowIndex, CSMenuHandlers.DataGridView.SelectedCells(0).ColumnIndex)
            If FilterColumnName <> "" Then Call CSMenuHandlers.CSMenuFilter2CellValue()
        End If
    End Sub

    ''' <summary>
    ''' These three buttons pass the chosen action to the shared handler.
    ''' </summary>
    Private Sub ButtonPhysicalChange_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonPhysicalChange.Click
        Call CSMenuHandlers.CSMenuSetChangeAction(clChangeItem.CMPActions.CMPPhysicalModelChange)
    End Sub

    Private Sub ButtonAnalyticalChange_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonAnalyticalChange.Click
        Call CSMenuHandlers.CSMenuSetChangeAction(clChangeItem.CMPActions.CMPAnalyticalModelChange)
    End Sub

    Private Sub ButtonDontAcceptChange_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonDontAcceptChange.Click
        Call CSMenuHandlers.CSMenuSetChangeAction(clChangeItem.CMPActions.CMPNone)
    End Sub

    ''' <summary>
    ''' Sends the RSA ids of the selected rows to the analytical model's current selection as a
    ''' space-separated list, for example "12 15 ", then shows the selection and redraws the view.
    ''' </summary>
    Private Sub ButtonRSASelection_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonRSASelection.Click
        Dim sSelectString As String
        Dim CurrentAnalyticalSelection As RobotSelection
        Dim ioRow, iRowsSelected As Integer


        CurrentAnalyticalSelection = ExchangeBridge.RobotStructure.Selections.Get(CType(-2, IRobotObjectType))
        If Not (CurrentAnalyticalSelection Is Nothing) Then
            iRowsSelected = CSMenuHandlers.DataGridView.SelectedRows.Count()

            Dim RSAIdText As String
            sSelectString = ""
            For ioRow = 0 To iRowsSelected - 1
                RSAIdText = Trim(CSMenuHandlers.DataGridView.SelectedRows(ioRow).Cells("ColumnRSAID").Value)
                sSelectString = sSelectString & RSAIdText & " "
            Next ioRow
            Call CurrentAnalyticalSelection.FromText(sSelectString)
        End If

        ' Runs even when no selection object was returned.
        Call ExchangeBridge.ShowSelection()
        ExchangeBridge.RobotApp.Project.ViewMngr.GetView(1).Redraw(0)
    End Sub

    Private Sub LinkLabelHelp_LinkClicked(ByVal sender As System.Object, ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles LinkLabelHelp.LinkClicked
        Call SharedConstants.ShowHelp(2)
    End Sub

    Private Sub LinkLabelAbout_LinkClicked(ByVal sender As Object, ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles LinkLabelAbout.LinkClicked
        Call SharedConstants.ShowAbout(2)
    End Sub

    Private Sub TabControl1_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TabControl1.SelectedIndexChanged
        Call TabControl1_UpdateDataSource()
    End Sub

    ''' <summary>
    ''' Clears the filter, then reads the grid, which still holds the previous tab's rows, before
    ''' ToGrid refills it for the new tab; reversing the two calls would lose those choices.
    ''' </summary>
    Private Sub TabControl1_UpdateDataSource()
        Me.isFiltered = False
        Me.cFilterId.Clear()
        Call Me.FromGrid()
        Call Me.ToGrid()
    End Sub

    ''' <summary>
    ''' Maps each change type to its localized text; any type not listed leaves the cell empty.
    ''' </summary>
    Private Function CMPTypeString(ByVal eCMPType As CMPTypes) As String
        Dim stResult As String

        Select Case eCMPType
            Case CMPTypes.CMPBeamChanged
                stResult = LocalizedStrings.CMPBeamChanged()
            Case CMPTypes.CMPBeamLength
                stResult = LocalizedStrings.CMPBeamLength()
            Case CMPTypes.CMPBeamMoved
                stResult = LocalizedStrings.CMPBeamMoved()
            Case CMPTypes.CMPBeamOneEndMoved
                stResult = LocalizedStrings.CMPBeamOneEndMoved()
            Case CMPTypes.CMPBeamVerticalOffset
                stResult = LocalizedStrings.CMPBeamVerticalOffset()
            Case CMPTypes.CMPColumn2Slanted
                stResult = LocalizedStrings.CMPColumn2Slanted()
            Case CMPTypes.CMPColumnBottom
                stResult = LocalizedStrings.CMPColumnBottom()
            Case CMPTypes.CMPColumnBottomAndTop
                stResult = LocalizedStrings.CMPColumnBottomAndTop()
            Case CMPTypes.CMPColumnChanged
                stResult = LocalizedStrings.CMPColumnChanged()
            Case CMPTypes.CMPColumnMoved
                stResult = LocalizedStrings.CMPColumnMoved()
            Case CMPTypes.CMPColumnTop
                stResult = LocalizedStrings.CMPColumnTop()
            Case CMPTypes.CMPFloorChanged
                stResult = LocalizedStrings.CMPFloorChanged()
            Case CMPTypes.CMPFloorMoved
                stResult = LocalizedStrings.CMPFloorMoved()
            Case CMPTypes.CMPFloorMovedHorizontally
                stResult = LocalizedStrings.CMPFloorMovedHorizontally()
            Case CMPTypes.CMPFloorMovedVertically
                stResult = LocalizedStrings.CMPFloorMovedVertically()
            Case CMPTypes.CMPFloorOneEdge
                stResult = LocalizedStrings.CMPFloorOneEdge()
            Case CMPTypes.CMPFloorOneVertex
                stResult = LocalizedStrings.CMPFloorOneVertex()
            Case CMPTypes.CMPSlantedColumn2Vertical
                stResult = LocalizedStrings.CMPSlantedColumn2Vertical()
            Case CMPTypes.CMPSlantedColumnBottom
                stResult = LocalizedStrings.CMPSlantedColumnBottom()
            Case CMPTypes.CMPSlantedColumnBottomAndTop
                stResult = LocalizedStrings.CMPSlantedColumnBottomAndTop()
            Case CMPTypes.CMPSlantedColumnChanged
                stResult = LocalizedStrings.CMPSlantedColumnChanged()
            Case CMPTypes.CMPSlantedColumnMoved
                stResult = LocalizedStrings.CMPSlantedColumnMoved()
            Case CMPTypes.CMPSlantedColumnTop
                stResult = LocalizedStrings.CMPSlantedColumnTop()
            Case CMPTypes.CMPWallBottom
                stResult = LocalizedStrings.CMPWallBottom()
            Case CMPTypes.CMPWallBottomAndTop
                stResult = LocalizedStrings.CMPWallBottomAndTop()
            Case CMPTypes.CMPWallChanged
                stResult = LocalizedStrings.CMPWallChanged()
            Case CMPTypes.CMPWallMoved
                stResult = LocalizedStrings.CMPWallMoved()
            Case CMPTypes.CMPWallMovedHorizontally
                stResult = LocalizedStrings.CMPWallMovedHorizontally()
            Case CMPTypes.CMPWallMovedVertically
                stResult = LocalizedStrings.CMPWallMovedVertically()
            Case CMPTypes.CMPWallSides
                stResult = LocalizedStrings.CMPWallSides()
            Case CMPTypes.CMPWallTop
                stResult = LocalizedStrings.CMPWallTop()
            Case Else
                stResult = ""
        End Select

        CMPTypeString = stResult
    End Function


End Class
End Namespace
