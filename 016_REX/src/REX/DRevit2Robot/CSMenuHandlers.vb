' Menu actions for the changes-synchronizer grid, driven through two shared fields that must both
' be set before any handler runs. The filter handlers follow one path: FromGrid pulls pending grid
' edits into the dialog, cFilterId is rebuilt from the ColumnRSTID of matching rows, isFiltered is
' set, and ToGrid redraws the grid from that state. The selection and action handlers change the
' grid directly and skip that round trip.
Option Compare Text
Imports System.Windows.Forms
Imports REX.DRevit2Robot.CMainDTM

Namespace REX.DRevit2Robot

'nonexclusive menu handlers module
Public Module CSMenuHandlers
  Public ChangesSynchronizerDialog As clChangesSynchronizerDialog
  Public DataGridView As DataGridView 'self in the dlg


  Public Sub CSMenuSelectAll() 'Select all
     DataGridView.SelectAll()
  End Sub

  Public Sub CSMenuFilter2Selection() 'Filter 2 selection
    Dim i As Integer, rst_id As Integer
    ChangesSynchronizerDialog.FromGrid()
    Dim n = DataGridView.RowCount

     ChangesSynchronizerDialog.isFiltered = True
     ChangesSynchronizerDialog.cFilterId.Clear()
     For i = 0 To n - 1
       If DataGridView.Rows(i).Selected Then
         ' Val turns the cell text into a number, so a blank or non-numeric id becomes 0; the id
         ' is also used, as text, for the key.
         rst_id = Val(DataGridView.Rows(i).Cells("ColumnRSTID").Value)
         ChangesSynchronizerDialog.cFilterId.Add(rst_id, CStr(rst_id))
       End If
     Next

     ChangesSynchronizerDialog.ToGrid()
  End Sub

  Public Sub CSMenuFilter2CellValue()
    Dim i As Integer, rst_id As Integer
    ChangesSynchronizerDialog.FromGrid()
    Dim n = DataGridView.RowCount

    ChangesSynchronizerDialog.isFiltered = True
    ChangesSynchronizerDialog.cFilterId.Clear()
    For i = 0 To n - 1
      ' Under Option Compare Text, two string cell values compare without regard to case, so
      ' "Beam" matches "BEAM".
      If (DataGridView.Rows(i).Cells(ChangesSynchronizerDialog.FilterColumnName).Value = ChangesSynchronizerDialog.FilterColumnValue) Then
        rst_id = Val(DataGridView.Rows(i).Cells("ColumnRSTID").Value)
        ChangesSynchronizerDialog.cFilterId.Add(rst_id, CStr(rst_id))
      End If
    Next

    ChangesSynchronizerDialog.ToGrid()
  End Sub

  Public Sub CSMenuSelectAllWithSameCellValue() 'Select all found
     Dim i As Integer 
     Dim n = DataGridView.RowCount

    For i = 0 To n - 1
      ' Rows that don't match are deselected, so the result replaces any earlier selection rather
      ' than adding to it.
      If (DataGridView.Rows(i).Cells(ChangesSynchronizerDialog.SelectColumnName).Value = ChangesSynchronizerDialog.SelectColumnValue) Then
        DataGridView.Rows(i).Selected = True
      Else
        DataGridView.Rows(i).Selected = False
      End If
    Next
  End Sub

  Public Sub CSMenuFilterRemove() 'Remove filter
    ChangesSynchronizerDialog.FromGrid()
    ChangesSynchronizerDialog.isFiltered = False
    ChangesSynchronizerDialog.cFilterId.Clear()
    ChangesSynchronizerDialog.ToGrid()
  End Sub

  Public Sub CSMenuSetChangeAction(ByVal  action As clChangeItem.CMPActions) 'Preview of Action for selected
     Dim i As Integer
     Dim n = DataGridView.RowCount

     For i = 0 To n - 1
       ' A row qualifies when the whole row is selected or only its action cell is, so selecting
       ' cells down that column is enough.
       If DataGridView.Rows(i).Selected Or DataGridView.Rows(i).Cells("ColumnCMPAction").Selected Then
         DataGridView.Rows(i).Cells("ColumnCMPAction").Value = _
           ChangesSynchronizerDialog.ActionString(action)
       End If
     Next
  End Sub

End Module

End Namespace
