Namespace REX.DRevit2Robot
Partial Public Class clRobotElemRUIDs
	''' <summary>
	''' The Robot unique id stored for the element; 0 when none.
	''' </summary>
	Public Function GetRUID(ByVal Elem As Autodesk.Revit.DB.Element) As Integer
		If Elem Is Nothing Then Return 0
		If mdicElems.Exists(Elem.Id.IntegerValue) = False Then Return 0
		Return CInt(mdicElems.Item(Elem.Id.IntegerValue))
	End Function
	''' <summary>
	''' Appends the pairs as "elementId:uniqueId", space separated.
	''' </summary>
	Public Sub Store(ByRef archive As String)
		Dim key As Object
		For Each key In mdicElems.Keys
			If Len(archive) > 0 Then archive = archive & " "
			archive = archive & Trim(Str(key)) & ":" & Trim(Str(mdicElems.Item(key)))
		Next
	End Sub
	''' <summary>
	''' Adds the pairs of a text written by Store; the first id of an element stays.
	''' </summary>
	Public Sub Retrieve(ByVal archive As String)
		If archive Is Nothing Then Exit Sub
		For Each pairText As String In archive.Split(New Char() {" "c}, StringSplitOptions.RemoveEmptyEntries)
			Dim parts() As String = pairText.Split(":"c)
			If parts.Length = 2 Then
				Dim elementId As Integer = CInt(Val(parts(0)))
				If mdicElems.Exists(elementId) = False Then mdicElems.Add(elementId, CInt(Val(parts(1))))
			End If
		Next
	End Sub
End Class
End Namespace
