Option Compare Text
Option Strict Off

Imports Autodesk.Revit.DB
Imports RobotOM

Namespace RevitRobotMaterials
    Partial Friend Module MaterialLibrary

#Region "Revit material values"
        ''' <summary>
        ''' Sets the Robot value to the material's value of the parameter times the factor; a
        ''' missing or non-real parameter leaves the value as loaded.
        ''' </summary>
        Public Sub ApplyMaterialParameter(ByRef value As Double, ByVal in_material As Material, ByVal in_parameter As BuiltInParameter, ByVal in_factor As Double)
            ' The value is ByRef, so both early exits leave the caller's value as it was. For
            ' example, if the parameter reads 2.0 and the factor is 1000, the value becomes 2000.
            Dim param As Parameter = RevitRobotExchange.ExchangeBridge.RevitParameters.GetParameterByEnum(in_material, in_parameter)
            If param Is Nothing Then Exit Sub
            ' Integer, String and ElementId parameters exit here rather than being read with
            ' AsDouble.
            If param.StorageType <> StorageType.Double Then Exit Sub
            value = param.AsDouble() * in_factor
        End Sub

        ''' <summary>
        ''' This is the shared reader for TryGetMaterialProperties. The integer code is cast to a
        ''' BuiltInParameter. A missing parameter and a non-Double parameter both give 0.0, so a
        ''' caller cannot tell them apart from a stored zero.
        ''' </summary>
        Private Function ReadMaterialValue(ByVal in_material As Material, ByVal in_parameter As Integer) As Double
            Dim param As Parameter = RevitRobotExchange.ExchangeBridge.RevitParameters.GetParameterByEnum(in_material, CType(in_parameter, BuiltInParameter))
            If param Is Nothing OrElse param.StorageType <> StorageType.Double Then Return 0.0
            Return param.AsDouble()
        End Function

        ''' <summary>
        ''' The material's values in Revit's own units (IsWithinTolerance converts them), read from
        ''' the same parameters that the label functions copy. False when the material has no
        ''' Young's modulus, so that no Robot material can match it.
        ''' </summary>
        Public Function TryGetMaterialProperties(ByVal in_revit_material As Material, ByVal in_robot_material_type As Int32, _
                ByRef young_modulus As Double, ByRef poisson_ratio As Double, ByRef shear_modulus As Double, ByRef thermal_expansion As Double, _
                ByRef unit_weight As Double, ByRef behavior As Int32, _
                ByRef concrete_re As Double, ByRef concrete_value2 As Double, ByRef concrete_value3 As Double, _
                ByRef steel_re As Double, ByRef steel_rt As Double, ByRef steel_value3 As Double, _
                ByRef timber_re_bending As Double, ByRef timber_re_axcompr As Double, ByRef timber_re_trcompr As Double, _
                ByRef timber_value4 As Double, ByRef timber_value5 As Double, ByRef timber_value6 As Double, ByRef timber_value7 As Double, _
                ByRef timber_value8 As Double, ByRef timber_value9 As Double, ByRef timber_name As String, ByRef timber_value10 As Double) As Boolean
            If in_revit_material Is Nothing Then Return False
            young_modulus = ReadMaterialValue(in_revit_material, -1140300)
            ' A zero here, whether the parameter is absent or holds zero, returns False before any
            ' later ByRef output is written. Those outputs keep whatever values the caller passed
            ' in.
            If young_modulus = 0.0 Then Return False
            poisson_ratio = ReadMaterialValue(in_revit_material, -1140303)
            shear_modulus = ReadMaterialValue(in_revit_material, -1140306)
            thermal_expansion = ReadMaterialValue(in_revit_material, -1140310)
            unit_weight = ReadMaterialValue(in_revit_material, -1140309)
            ' This parameter is stored as an Integer, so it is read directly instead of through
            ' ReadMaterialValue. Behavior stays 0 when the parameter is absent or has another
            ' storage type.
            Dim behaviorParam As Parameter = RevitRobotExchange.ExchangeBridge.RevitParameters.GetParameterByEnum(in_revit_material, CType(-1140322, BuiltInParameter))
            behavior = 0
            If behaviorParam IsNot Nothing AndAlso behaviorParam.StorageType = StorageType.Integer Then behavior = behaviorParam.AsInteger()
            concrete_re = ReadMaterialValue(in_revit_material, -1140314)
            concrete_value2 = ReadMaterialValue(in_revit_material, -1140315)
            concrete_value3 = ReadMaterialValue(in_revit_material, -1140316)
            steel_re = ReadMaterialValue(in_revit_material, -1140318)
            steel_rt = ReadMaterialValue(in_revit_material, -1140319)
            steel_value3 = ReadMaterialValue(in_revit_material, -1140320)
            timber_re_bending = ReadMaterialValue(in_revit_material, -1140414)
            timber_re_axcompr = ReadMaterialValue(in_revit_material, -1140407)
            timber_re_trcompr = ReadMaterialValue(in_revit_material, -1140408)
            timber_value4 = ReadMaterialValue(in_revit_material, -1140409)
            timber_value5 = ReadMaterialValue(in_revit_material, -1140410)
            ' These five timber outputs are always set to zero; only the five timber values above
            ' come from parameters.
            timber_value6 = 0.0
            timber_value7 = 0.0
            timber_value8 = 0.0
            timber_value9 = 0.0
            timber_value10 = 0.0
            ' The full material name is returned uncut, while FindMaterial compares only the first
            ' 29 characters.
            timber_name = in_revit_material.Name
            Return True
        End Function
#End Region

#Region "Material of an element"
        ''' <summary>
        ''' The element's material code (Steel, Aluminium (concrete), Aluminium2, Timber,
        ''' ConcreteSecondary): the number of its structural material type; Unspecified for
        ''' elements without one.
        ''' </summary>
        Public Function GetMaterialType(ByVal in_element As Element) As Int32
            ' Elements that are not family instances, such as walls or floors, give Unspecified.
            ' Instances give the integer of their StructuralMaterialType enum value.
            Dim instance As FamilyInstance = TryCast(in_element, FamilyInstance)
            If instance Is Nothing Then Return Unspecified
            Return CInt(instance.StructuralMaterialType)
        End Function

        ''' <summary>
        ''' This delegates unchanged to GetMaterialType, as GetRobotMaterialType below does.
        ''' </summary>
        Public Function GetStructuralTypeCode(ByVal in_element As Element) As Int32
            Return GetMaterialType(in_element)
        End Function

        Public Function GetRobotMaterialType(ByVal in_revit_beam As FamilyInstance) As Int32
            Return GetMaterialType(in_revit_beam)
        End Function

        ''' <summary>
        ''' The material of the instance's "Column Material" or "Beam Material" parameter (of the
        ''' instance, else of its type); Nothing when it has none.
        ''' </summary>
        Public Function GetInstanceMaterial(ByVal in_instance As FamilyInstance, ByVal in_options As Options) As Material
            If in_instance Is Nothing Then Return Nothing
            ' Beam Material is the default. It switches to Column Material only when the symbol's
            ' category passes IsCategory with the given code.
            Dim parameterName As String = "Beam Material"
            If in_instance.Symbol IsNot Nothing AndAlso App.Constants.CategoryConstants.IsCategory(in_instance.Symbol.Category, -2001330L) Then
                parameterName = "Column Material"
            End If
            ' The instance's own parameter takes precedence; the symbol is searched only when the
            ' instance has none.
            Dim param As Parameter = RevitRobotExchange.ExchangeBridge.RevitParameters.GetParameterByTypeMaterial(in_instance, parameterName)
            If param Is Nothing AndAlso in_instance.Symbol IsNot Nothing Then
                param = RevitRobotExchange.ExchangeBridge.RevitParameters.GetParameterByTypeMaterial(in_instance.Symbol, parameterName)
            End If
            ' The parameter must hold an ElementId. GetElement returns Nothing when there is no
            ' active document, and TryCast gives Nothing when the id is not a Material.
            If param Is Nothing OrElse param.StorageType <> StorageType.ElementId Then Return Nothing
            Return TryCast(RevitSections.SectionLoader.GetElement(param.AsElementId), Material)
        End Function

        ''' <summary>
        ''' The recorded Revit material of that name (first 29 characters, as labels are cut).
        ''' </summary>
        Public Function FindMaterial(ByVal in_material_name As String, ByVal in_robot_material_type As Int32) As Material
            Dim i As Integer
            ' This scans the first _materials_count entries of two parallel arrays, where name i
            ' pairs with id i. Left cuts both sides to 29 characters, and shorter strings are
            ' compared whole. Option Compare Text makes the match case-insensitive. Two names that
            ' share their first 29 characters therefore match the same query.
            For i = 0 To _materials_count - 1
                If Left(_materials_names__robot(i), 29) = Left(in_material_name, 29) Then
                    Dim found As Material = TryCast(RevitSections.SectionLoader.GetElement(_materials_ids__revit(i)), Material)
                    ' The first entry in array order whose id still resolves to a Material wins. A
                    ' stale id does not end the search; the loop moves on to later matching names.
                    If found IsNot Nothing Then Return found
                End If
            Next
            ' This is reached when no name matches, or when every matching id fails to resolve to
            ' a Material.
            Return Nothing
        End Function
#End Region

    End Module
End Namespace
