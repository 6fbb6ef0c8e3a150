Namespace REX.DRevit2Robot
Partial Public Class clRobotRUIDs
	''' <summary>
	''' Appends the ids as text, space separated, e.g. "12 17 40".
	''' </summary>
	Public Sub Store(ByRef archive As String)
		Dim id As Object
		For Each id In mcolRUIDs
			If Len(archive) > 0 Then archive = archive & " "
			archive = archive & Trim(Str(id))
		Next
	End Sub
	''' <summary>
	''' Adds the ids of a text written by Store; ids of zero or less are skipped.
	''' </summary>
	Public Sub Retrieve(ByVal archive As String)
		If archive Is Nothing Then Exit Sub
		For Each idText As String In archive.Split(New Char() {" "c}, StringSplitOptions.RemoveEmptyEntries)
			Dim id As Integer = CInt(Val(idText))
			If id > 0 Then Add(id)
		Next
	End Sub
End Class
End Namespace
