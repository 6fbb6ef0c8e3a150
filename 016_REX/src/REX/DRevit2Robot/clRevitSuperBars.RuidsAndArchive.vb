Namespace REX.DRevit2Robot
''' <summary>
''' A Revit super bar lists, in ElementIds, the Robot bars it was sent as: their user numbers while
''' the model is sent, their Robot unique ids once ChangeUserNumbersToRuids has run.
''' </summary>
Partial Public Class clRevitSuperBars
	''' <summary>
	''' Archive version written by Store and read by Retrieve.
	''' </summary>
	Private Const ArchiveVersion As Integer = 1

	''' <summary>
	''' Puts the Robot unique id in place of each bar's user number (bars missing from the
	''' structure keep their number) and maps the ids again.
	''' </summary>
	Public Sub ChangeUserNumbersToRuids()
		Dim clsItem As clSuperBarItem
		For Each clsItem In mcolSuperBars
			Dim ruids As New Collection
			Dim number As Object
			For Each number In clsItem.ElementIds
				If RevitRobotExchange.ExchangeBridge.BarServer.Exist(CInt(number)) <> 0 Then
					ruids.Add(RevitRobotExchange.ExchangeBridge.BarServer.Get(CInt(number)).UniqueId)
				Else
					ruids.Add(number)
				End If
			Next
			clsItem.ElementIds = ruids
		Next
		FillDictionary()
	End Sub

	''' <summary>
	''' The super bar that holds the Robot bar of that unique id; Nothing when none does.
	''' </summary>
	Public Function Item4RobotBar(ByVal RobotUniqueId As Integer) As clSuperBarItem
		If mdicBars Is Nothing Then FillDictionary()
		If mdicBars Is Nothing OrElse mdicBars.Exists(RobotUniqueId) = False Then Return Nothing
		Return mcolSuperBars(CInt(mdicBars.Item(RobotUniqueId)))
	End Function

	''' <summary>
	''' Appends the version and every super bar record.
	''' </summary>
	Public Sub Store(ByRef archive As String)
		archive = archive & Trim(Str(ArchiveVersion)) & "|"
		Dim clsItem As clSuperBarItem
		For Each clsItem In mcolSuperBars
			clsItem.Store(archive)
		Next
	End Sub

	''' <summary>
	''' Adds the super bars of a text written by Store.
	''' </summary>
	Public Sub Retrieve(ByVal archive As String)
		If archive Is Nothing OrElse Len(archive) = 0 Then Exit Sub
		Dim pos As Integer = InStr(archive, "|")
		If pos <= 0 Then Exit Sub
		Dim version As Integer = CInt(Val(Left(archive, pos - 1)))
		pos += 1
		Do While pos <= Len(archive)
			Dim clsItem As New clSuperBarItem
			If Not clsItem.Retrieve(archive, pos, version) Then Exit Do
			mcolSuperBars.Add(clsItem)
		Loop
		FillDictionary()
	End Sub
End Class
End Namespace
