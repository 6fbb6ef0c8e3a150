Option Compare Text
Option Strict Off
Option Explicit On

Imports Autodesk.Revit.DB

Namespace REX.DRevit2Robot
Partial Public Module SectionsCommon

    ''' <summary>
    ''' Records one element entry (with no Revit id yet) of the section named in Robot, adding the
    ''' section on first use: its Robot alias, its category, whether the section exists in Revit
    ''' and whether the element is new.
    ''' </summary>
    Public Sub SectionsAddName(ByVal elemNum As Integer, ByVal RobotSecName As String, ByVal RobotSecAliasName As String, ByVal RevitSecName As String, _
                               ByVal CategoryName As String, ByVal CategoryIdValue As Long, ByVal foundInRevit As Boolean, Optional ByVal isNewElem As Boolean = False)
        Dim secIndex As Integer = GetOrAddSection(New SecRSFullDesc(RobotSecName, RevitSecName), RobotSecName, 0, 0, 0)
        AddElem(elemNum, Nothing, secIndex)
        ReDim Preserve vSecAliasName(nSecElem - 1), vNameAlias(nSecElem - 1), vSecFound(nSecElem - 1), vSecLoaded(nSecElem - 1), vSec4New(nSecElem - 1)
        ReDim Preserve vCategoryName(nSecElem - 1), vCategoryIdValue(nSecElem - 1)
        vSecAliasName(nSecElem - 1) = RobotSecAliasName
        vNameAlias(nSecElem - 1) = RobotSecAliasName
        vSecFound(nSecElem - 1) = foundInRevit
        vSecLoaded(nSecElem - 1) = False
        vSec4New(nSecElem - 1) = isNewElem
        vCategoryName(nSecElem - 1) = CategoryName
        vCategoryIdValue(nSecElem - 1) = CategoryIdValue
    End Sub

End Module
End Namespace
