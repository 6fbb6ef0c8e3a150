Option Compare Text
Option Strict Off
Option Explicit On

Imports Autodesk.Revit.DB
Imports RevitSections
Imports RevitRobotExchange

Namespace REX.DRevit2Robot
Partial Public Module SectionsCommon

    ''' <summary>
    ''' Lists a family symbol once (same symbol name, family name and category). ReDim to
    ''' nFamilySymbol leaves one spare slot at the end, as in AddFamily.
    ''' </summary>
    Public Sub AddFamilySymbol(ByVal symbol As FamilySymbol)
        If symbol Is Nothing Then Exit Sub
        Dim familyName As String = ""
        If symbol.Family IsNot Nothing Then familyName = symbol.Family.Name
        Dim categoryName As String = ""
        Dim categoryId As Long = 0
        If symbol.Category IsNot Nothing Then
            categoryName = symbol.Category.Name
            categoryId = symbol.Category.Id.IntegerValue
        End If
        If FindFamilySymbol(symbol.Name, familyName, categoryId) >= 0 Then Exit Sub
        nFamilySymbol = nFamilySymbol + 1
        ReDim Preserve vFamilySymbolName(nFamilySymbol)
        ReDim Preserve vFamilySymbolId(nFamilySymbol)
        ReDim Preserve vFamilySymbolCategory(nFamilySymbol)
        ReDim Preserve vFamilySymbolCategoryId(nFamilySymbol)
        vFamilySymbolName(nFamilySymbol - 1) = New SecRSFullDesc(symbol.Name, familyName)
        vFamilySymbolId(nFamilySymbol - 1) = symbol.Id
        vFamilySymbolCategory(nFamilySymbol - 1) = categoryName
        vFamilySymbolCategoryId(nFamilySymbol - 1) = categoryId
        ExchangeBridge.Statistics.nFamilySymbols += 1
    End Sub

    ''' <summary>
    ''' The listed floor type of that thickness (meters): within 0.1 mm when exact, else the
    ''' nearest one. Nothing when no floor type is listed.
    ''' </summary>
    Public Function FindFloorTypeByThickness(ByVal thickness As Double, ByVal exact As Boolean) As FloorType
        Dim ind As Integer, best As Integer = -1
        Dim bestDistance As Double = Double.MaxValue
        For ind = 0 To nFloorType - 1
            Dim distance As Double = Math.Abs(vFloorTypeThickness(ind) - thickness)
            If distance < bestDistance Then
                bestDistance = distance
                best = ind
            End If
        Next ind
        If best < 0 Then Return Nothing
        If exact AndAlso bestDistance > 0.0001 Then Return Nothing
        Return TryCast(SectionLoader.ActiveDocument.Element(vFloorTypeId(best)), FloorType)
    End Function

    ''' <summary>
    ''' A floor type of that name made as a copy of a listed type of the same thickness (meters);
    ''' Nothing when no listed type has that thickness.
    ''' </summary>
    Public Function CreateFloorType(ByVal typeName As String, ByVal thickness As Double) As FloorType
        If Trim(typeName) = "" Then Return Nothing
        Dim source As FloorType = FindFloorTypeByThickness(thickness, True)
        If source Is Nothing Then Return Nothing
        Dim created As FloorType = Nothing
        Try
            created = TryCast(source.Duplicate(typeName), FloorType)
        Catch ex As System.Exception
            ' A type of that name exists already or the host refuses the copy.
            created = Nothing
        End Try
        If created IsNot Nothing Then AddFloorType(created)
        Return created
    End Function

End Module
End Namespace
