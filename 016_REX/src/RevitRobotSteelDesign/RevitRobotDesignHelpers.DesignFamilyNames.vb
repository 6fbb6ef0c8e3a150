Option Compare Text

Namespace RevitRobotSteelDesign
    Partial Module RevitRobotDesignHelpers

        ''' <summary>
        ''' Name of the design family of a concrete member type: "Revit" and the type, e.g.
        ''' "RevitConcreteColumn"; these differ from every steel family name above.
        ''' </summary>
        Public Function StructuralTypeName(ByVal elementType As Autodesk.Revit.DB.Structure.StructuralType) As String
            Return "RevitConcrete" & elementType.ToString()
        End Function

        ''' <summary>
        ''' Name of the steel design family of the member: from its usage and type as GetFamilyName
        ''' builds it; members that fit none (footings, non-structural) take the type name.
        ''' </summary>
        Public Function SteelStructuralTypeToString(ByVal elementType As Autodesk.Revit.DB.Structure.StructuralType, ByVal usage As Autodesk.Revit.DB.Structure.StructuralInstanceUsage, Optional ByVal memberKind As Integer = 1) As String
            Dim familyName As String = GetFamilyName(elementType, usage, memberKind)
            If familyName = "" Then familyName = StructuralTypeName(elementType)
            Return familyName
        End Function

    End Module
End Namespace
