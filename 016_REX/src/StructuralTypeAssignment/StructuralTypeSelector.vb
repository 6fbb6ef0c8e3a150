' Collects bar numbers into space-separated lists of beams and columns, then sends each list that
' isn't empty to the bar server, with 1 for beams and 2 for columns.
Option Compare Text
Option Explicit On
Option Strict Off

Namespace StructuralTypeAssignment
Friend Class StructuralTypeSelector
	Public ColumnTypes As String = ""
	Public BeamTypes As String = ""
	Public Sub AddColumnType(ByVal barNumber As Integer)
		AppendNumber(barNumber, ColumnTypes)
	End Sub
	Public Sub AddBeamType(ByVal barNumber As Integer)
		AppendNumber(barNumber, BeamTypes)
	End Sub
	Public Sub ApplyStructuralTypes()
		If BeamTypes <> "" Then
			RevitRobotExchange.ExchangeBridge.BarServer.SetStructuralType(BeamTypes, 1)
		End If
		If ColumnTypes <> "" Then
			RevitRobotExchange.ExchangeBridge.BarServer.SetStructuralType(ColumnTypes, 2)
		End If
	End Sub
	Private Sub AppendNumber(ByVal number As Integer, ByRef target As String)
		' Str gives a non-negative number a leading space, which Trim removes. Adding 12 and then
		' 7 yields "12 7 ".
		target = target & Trim(Str(number))
		target = target & " "
	End Sub
End Class
End Namespace
