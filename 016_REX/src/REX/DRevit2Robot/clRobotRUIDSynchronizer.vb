' Tracks Robot unique ids for Revit elements in two maps. The old map holds ids read from an
' element's update parameter or supplied by the caller, and the new map holds ids read from the
' element's unique-id parameter. Old ids are recorded only when the cached Robot version number is
' above 20. OldExists then checks an id against the new map.
Imports REX.Foundation
Imports REX.Geometry

Namespace REX.DRevit2Robot
Partial Public Class clRobotRUIDSynchronizer
	Private mdicOldRUIDs As Scripting.Dictionary
	Private mdicNewRUIDs As Scripting.Dictionary

	Public Sub New()
		mdicOldRUIDs = CreateObject("Scripting.Dictionary")
		mdicNewRUIDs = CreateObject("Scripting.Dictionary")
	End Sub
	''' <summary>
	''' Reads the update parameter only when the element has no old entry yet; a missing parameter
	''' yields 0, and ids of 0 or less are not stored.
	''' </summary>
	Public Sub SetOldRUID(Elem As Autodesk.Revit.DB.Element)
		If RobotVersionChecks.RobotVersionCache.GetVersionNumber() > 20 Then
			Dim RobotUniqueId As Integer
			If mdicOldRUIDs.Exists(Elem.Id.IntegerValue) = False Then
				RobotUniqueId = getUniqueIdUpdateParameterOfElement(Elem)
				If RobotUniqueId > 0 Then
					mdicOldRUIDs.Add(Elem.Id.IntegerValue, RobotUniqueId)
				End If
			Else
				RobotUniqueId = 0
			End If
		End If
	End Sub
	Public Sub SetOldRUID(Elem As Autodesk.Revit.DB.Element, RobotUniqueId As Integer)
		If RobotVersionChecks.RobotVersionCache.GetVersionNumber() > 20 Then
			If mdicOldRUIDs.Exists(Elem.Id.IntegerValue) = False Then
				If RobotUniqueId > 0 Then
					mdicOldRUIDs.Add(Elem.Id.IntegerValue, RobotUniqueId)
				End If
			Else
				RobotUniqueId = 0
			End If
		End If
	End Sub
	Public Sub SetNewRUID(Elem As Autodesk.Revit.DB.Element)
		Dim RobotUniqueId As Integer = getUniqueIdOfElement(Elem)
		SetNewRUID(Elem.Id, RobotUniqueId)
	End Sub
	''' <summary>
	''' The Boolean from Exists is converted to Integer, so a found id gives -1 and a missing one
	''' gives 0.
	''' </summary>
	Public Function OldExists(OldRUID As Integer) As Integer
		OldExists = mdicNewRUIDs.Exists(OldRUID)
	End Function

	''' <summary>
	''' Returns 0 when no unique-id parameter is found for the element.
	''' </summary>
	Private Function getUniqueIdOfElement(Elem As Autodesk.Revit.DB.Element) As Integer
		Dim RobotUniqueIdParameter As Autodesk.Revit.DB.Parameter
		getUniqueIdOfElement = 0
		RobotUniqueIdParameter = RevitRobotExchange.ExchangeBridge.RevitParameters.GetUniqueIDParameterByGUID(Elem)
		If Not RobotUniqueIdParameter Is Nothing Then
			getUniqueIdOfElement = RobotUniqueIdParameter.AsInteger
		End If
	End Function
	Private Function getUniqueIdUpdateParameterOfElement(Elem As Autodesk.Revit.DB.Element) As Integer
		Dim RobotUniqueIdParameter As Autodesk.Revit.DB.Parameter
		getUniqueIdUpdateParameterOfElement = 0
		RobotUniqueIdParameter = RevitRobotExchange.ExchangeBridge.RevitParameters.GetUniqueIDUpdateParameterByGUID(Elem)
		If Not RobotUniqueIdParameter Is Nothing Then
			getUniqueIdUpdateParameterOfElement = RobotUniqueIdParameter.AsInteger
		End If
	End Function
End Class
End Namespace
