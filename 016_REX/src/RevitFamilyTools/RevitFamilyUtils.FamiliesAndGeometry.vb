Option Compare Text

Namespace RevitFamilyTools
Partial Module RevitFamilyUtils

    ''' <summary>
    ''' A symbol loaded for a listed family: the family is listed under the symbol's family id and
    ''' the symbol joins the listed symbols.
    ''' </summary>
    Public Sub SetLoadedFamilySymbol(ByVal LoadedFamilyIndex As Integer, ByVal revFamSymb As Autodesk.Revit.DB.FamilySymbol)
        If revFamSymb Is Nothing Then Exit Sub
        If revFamSymb.Family IsNot Nothing Then REX.DRevit2Robot.SectionsCommon.SetLoadedFamilyId(LoadedFamilyIndex, revFamSymb.Family.Id)
        REX.DRevit2Robot.SectionsCommon.AddFamilySymbol(revFamSymb)
    End Sub

    ''' <summary>
    ''' True when the type catalog (a text file: a header line, then one type a line with its name
    ''' first) lists a type of either name; names compare without spaces.
    ''' </summary>
    Public Function FileContainsFamily(ByVal catalogPath As String, ByVal familyTypeName As String, ByVal originalName As String) As Boolean
        If Not System.IO.File.Exists(catalogPath) Then Return False
        Dim stringUtl As New REX.DRevit2Robot.clStringUtl
        Dim wanted1 As String = stringUtl.NoSpaces(familyTypeName)
        Dim wanted2 As String = stringUtl.NoSpaces(originalName)
        Dim first As Boolean = True
        For Each line As String In System.IO.File.ReadAllLines(catalogPath)
            If first Then
                first = False
                Continue For
            End If
            Dim comma As Integer = line.IndexOf(","c)
            Dim typeName As String = If(comma >= 0, line.Substring(0, comma), line)
            typeName = stringUtl.NoSpaces(typeName.Trim().Trim(""""c))
            If typeName <> "" AndAlso (typeName = wanted1 OrElse typeName = wanted2) Then Return True
        Next
        Return False
    End Function

    Public Function GetLocationCurve(ByVal revFamInstance As Autodesk.Revit.DB.FamilyInstance) As Autodesk.Revit.DB.LocationCurve
        If revFamInstance Is Nothing Then Return Nothing
        Return TryCast(revFamInstance.Location, Autodesk.Revit.DB.LocationCurve)
    End Function

    ''' <summary>
    ''' The element's analytical model; Nothing for an element without one.
    ''' </summary>
    Public Function GetAnalyticalModel(ByVal revElem As Autodesk.Revit.DB.Element) As Autodesk.Revit.DB.Structure.AnalyticalModel
        If revElem Is Nothing Then Return Nothing
        Try
            Return revElem.GetAnalyticalModel
        Catch ex As Exception
            Return Nothing
        End Try
    End Function

    ''' <summary>
    ''' The curve of a single-curve analytical model; Nothing otherwise.
    ''' </summary>
    Public Function GetAnalyticalCurve(ByVal revAnalModel As Autodesk.Revit.DB.Structure.AnalyticalModel) As Autodesk.Revit.DB.Curve
        If revAnalModel Is Nothing Then Return Nothing
        If Not revAnalModel.IsSingleCurve Then Return Nothing
        Return revAnalModel.GetCurve()
    End Function

    ''' <summary>
    ''' The reference of the analytical curve's start (barEnd 0/False) or end point.
    ''' </summary>
    Public Function GetEndReference(ByVal revAnalModel As Autodesk.Revit.DB.Structure.AnalyticalModel, ByVal barEnd As Object) As Autodesk.Revit.DB.Reference
        Dim curve As Autodesk.Revit.DB.Curve = GetAnalyticalCurve(revAnalModel)
        If curve Is Nothing Then Return Nothing
        Return curve.EndPointReference(If(CInt(barEnd) <> 0, 1, 0))
    End Function

    ''' <summary>
    ''' The location curve of the element that hosts the instance (a beam on a wall); Nothing
    ''' without a host or a curve.
    ''' </summary>
    Public Function GetHostCurve(ByVal instance As Autodesk.Revit.DB.FamilyInstance) As Autodesk.Revit.DB.Curve
        If instance Is Nothing OrElse instance.Host Is Nothing Then Return Nothing
        Dim location As Autodesk.Revit.DB.LocationCurve = TryCast(instance.Host.Location, Autodesk.Revit.DB.LocationCurve)
        If location Is Nothing Then Return Nothing
        Return location.Curve
    End Function

    ''' <summary>
    ''' The Revit element of the change of that id in the changes dialog; Nothing when unknown.
    ''' </summary>
    Public Function GetElementByChangeId(ByVal changeId As Integer) As Autodesk.Revit.DB.Element
        Dim collector As REX.DRevit2Robot.clChangesCollector = RevitRobotExchange.ExchangeBridge.ChangesCollector
        If collector Is Nothing OrElse Not collector.dChanges.ContainsKey(changeId) Then Return Nothing
        Return RevitSections.SectionLoader.GetElement(New Autodesk.Revit.DB.ElementId(collector.dChanges(changeId).RSTId))
    End Function

    ''' <summary>
    ''' Structural thickness (feet) of a floor type, from its layers as for wall types.
    ''' </summary>
    Public Function GetFloorTypeThickness(ByVal revFloorType As Autodesk.Revit.DB.FloorType) As Double
        Dim dThickness As Double = 0
        Try
            If Not revFloorType Is Nothing Then
                dThickness = SumStructuralThickness(revFloorType.CompoundStructure.Layers)
            End If
        Catch ex As Exception
            RevitRobotExchange.ExchangeBridge.ErrorLog.WriteEntry(Localization.LocalizedStrings.FloorType() & " " & revFloorType.Name & " - " & Localization.LocalizedStrings.WarnCalcThickness(), -1, False, False, True)
        End Try
        Return dThickness
    End Function

    Public Function GetFloorThickness(ByVal revFloor As Autodesk.Revit.DB.Floor) As Double
        If revFloor Is Nothing Then Return 0
        Return GetFloorTypeThickness(revFloor.FloorType)
    End Function

End Module
End Namespace
