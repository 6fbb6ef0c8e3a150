' Keeps an ordered list of super-bar items, each created by Add with a number and unique id, and
' finds an item by its unique id. FillDictionary builds an index from element id to the position
' of the first item that lists it.
Imports REX.Foundation
Imports REX.Geometry

Namespace REX.DRevit2Robot
' Last update: 26.07.2017
Public Class clRevitSuperBars
''' <summary>
''' Element id mapped to a 1-based position in mcolSuperBars; an id listed by several items keeps
''' the first position, because Exists is checked before Add, which fails on a duplicate key.
''' </summary>
Private mdicBars As Scripting.Dictionary
Private mcolSuperBars As New Collection
Const FIRST_ITEM As Integer = 1
	 Private Sub FillDictionary()
		mdicBars = CreateObject("Scripting.Dictionary")
		If Not mdicBars Is Nothing Then
			Dim clsItem As clSuperBarItem
			Dim nItem As Integer
			Dim nElement As Integer
			Dim nElementValue As Integer
			For nItem = FIRST_ITEM To mcolSuperBars.Count
				clsItem = mcolSuperBars(nItem)
				For nElement = FIRST_ITEM To clsItem.ElementIds.Count
					nElementValue = clsItem.ElementIds.Item(nElement)
					If mdicBars.Exists(nElementValue) = False Then
						mdicBars.Add(nElementValue, nItem)
					End If
				Next
			Next
		End If
	End Sub

	Public Function Add(Optional Number As Integer = 0, Optional UniqueId As Integer = 0) As clSuperBarItem
		Dim newSuperBarItem As New clSuperBarItem
		mcolSuperBars.Add(newSuperBarItem)
		newSuperBarItem.Number = Number
		newSuperBarItem.UniqueId = UniqueId
		Add = newSuperBarItem
	End Function

	''' <summary>
	''' Linear scan that returns the first item with a matching unique id, or Nothing when none
	''' matches.
	''' </summary>
	Public Function Item(UniqueId As Integer) As clSuperBarItem
		Dim clsItem As clSuperBarItem
		Dim FoundItem As clSuperBarItem = Nothing
		For Each clsItem In mcolSuperBars
			If clsItem.UniqueId = UniqueId Then
				FoundItem = clsItem
				Exit For
			End If
		Next
		Item = FoundItem
	End Function
End Class
End Namespace
