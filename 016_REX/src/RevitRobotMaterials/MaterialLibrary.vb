' Translates materials between a Revit model and a Robot structure in both directions and
' remembers every resolved name for the rest of the session. Initialize has to run before any
' resolve or lookup, because every such function reads the dictionaries it creates. In the
' Revit-to-Robot direction, ResolveMaterialName and ResolveMatchingName search the Robot material
' database for a matching entry; when none is found, ResolveMaterialName creates a new label
' through the Create*Label functions. In the Robot-to-Revit direction, ResolveLabelMaterial,
' ResolveCachedMaterial, GetBarMaterial and FindOrCreateRevitMaterial look through the materials
' recorded by AddMaterialRecord, build a new Revit material through the exchange converters, and
' duplicate it when its name differs. Option Compare Text makes the = and <> string tests
' case-insensitive, but dictionary keys are not, which is why keys are trimmed and uppercased by
' hand.
Option Compare Text
Option Strict Off

Imports Autodesk.Revit.DB
Imports RobotOM
Imports REX.ContentGenerator.Families

Namespace RevitRobotMaterials
    Partial Friend Module MaterialLibrary
#Region "Global Constants"
        ''' <summary>
        ''' Integer codes passed around as in_robot_material_type. The Is*Type functions group them:
        ''' 2 and 5 pass IsConcreteType, 1 passes IsSteelType, 3 passes IsAluminiumType, and 0 and 4
        ''' pass IsTimberType.
        ''' </summary>
        Public Const Aluminium As Int32 = 2
        Public Const Steel As Int32 = 1
        Public Const Aluminium2 As Int32 = 3
        Public Const ConcreteSecondary As Int32 = 5
        Public Const Timber As Int32 = 4
        Public Const Unspecified As Int32 = 0

        Public Const MaxLabelLength As Int32 = 30

#End Region

        'LIST OF DUPLICATED ROBOT MATERIALS DURING IMPORT
        Private _materials_names__robot As String()
        ''' <summary>
        ''' Revit id stored at the same index as its name in _materials_names__robot.
        ''' AddMaterialRecord is the only writer of both arrays, so they stay aligned.
        ''' </summary>
        Private _materials_ids__revit As ElementId()
        ''' <summary>
        ''' Number of filled slots in the two parallel arrays. Each array is sized count + 1, so the
        ''' slot at index count is always empty and loops stop at count - 1.
        ''' </summary>
        Private _materials_count As Integer

        ''' <summary>
        ''' Name cache shared by both directions. ResolveMaterialName and ResolveMatchingName key it
        ''' by the trimmed, uppercased first 29 characters of a Revit material name.
        ''' ResolveCachedMaterial keys it by the raw Robot material name. An empty result is cached
        ''' too, so a failed lookup is not retried for the same key.
        ''' </summary>
        Private _materials_concrete_names__robot_map__revit As Dictionary(Of String, String)

        ''' <summary>
        ''' Maps a trimmed, uppercased Robot material name to the Revit material that
        ''' FindOrCreateRevitMaterial built for it. Entries are added only on that creation path.
        ''' </summary>
        Private _materials_ids__robot__map__revit As Dictionary(Of String, ElementId)
        ''' <summary>
        ''' Key is CStr of a recorded Revit material id's IntegerValue. The value is a Collection of
        ''' integer ids of later records that share its truncated name. IsIdInGroup treats these ids
        ''' as equivalent to the key id.
        ''' </summary>
        Private _materials_structuralmaterialotypes__revit__map__elementids As Dictionary(Of String, Collection)

        ''' <summary>
        ''' Must run before any other member that touches the dictionaries. ReDim(0) leaves each
        ''' array with one empty slot, matching a count of 0.
        ''' </summary>
        Public Sub Initialize()
            _materials_concrete_names__robot_map__revit = New Dictionary(Of String, String)
            _materials_ids__robot__map__revit = New Dictionary(Of String, ElementId)
            _materials_structuralmaterialotypes__revit__map__elementids = New Dictionary(Of String, Collection)
            ReDim _materials_names__robot(0)
            ReDim _materials_ids__revit(0)
            _materials_count = 0
        End Sub

        ''' <summary>
        ''' The dictionaries become Nothing, so any later ContainsKey or Add call raises a
        ''' NullReferenceException until Initialize runs again.
        ''' </summary>
        Public Sub Reset()
            ReDim _materials_names__robot(0)
            ReDim _materials_ids__revit(0)
            _materials_concrete_names__robot_map__revit = Nothing
            _materials_ids__robot__map__revit = Nothing
            _materials_structuralmaterialotypes__revit__map__elementids = Nothing
        End Sub

        ''' <summary>
        ''' Example: with a count of 0, the count becomes 1, both arrays grow to two slots with
        ''' their contents kept, and the material goes into index 0. The export statistics grow by
        ''' one per call, even if the same material is recorded twice.
        ''' </summary>
        Public Sub AddMaterialRecord(ByVal in_revit_material As Material)
            _materials_count += 1
            ReDim Preserve _materials_names__robot(_materials_count)
            ReDim Preserve _materials_ids__revit(_materials_count)

            ' The full Revit name is stored here; readers truncate it to 29 characters themselves
            ' where needed.
            _materials_names__robot(_materials_count - 1) = in_revit_material.Name
            _materials_ids__revit(_materials_count - 1) = in_revit_material.Id

            RevitRobotExchange.ExchangeBridge.Statistics.nMaterials += 1
        End Sub

#Region "Material from Duplication"

#Region "Type of Material"

        ''' <summary>
        ''' Unspecified (0) counts as timber here, alongside Timber (4).
        ''' </summary>
        Public Function IsTimberType(ByVal in_robot_material_type As Int32) As Boolean
            Dim result As Boolean = False

            If (in_robot_material_type = Timber) Or (in_robot_material_type = Unspecified) Then
                result = True
            End If

            Return result
        End Function

        ''' <summary>
        ''' Accepts the codes held by Aluminium (2) and ConcreteSecondary (5). ResolveCachedMaterial
        ''' passes Aluminium for Robot concrete materials.
        ''' </summary>
        Public Function IsConcreteType(ByVal in_robot_material_type As Int32) As Boolean
            Dim result As Boolean = False

            If (in_robot_material_type = Aluminium) Or (in_robot_material_type = ConcreteSecondary) Then
                result = True
            End If

            Return result
        End Function

        ''' <summary>
        ''' Only code 1 passes.
        ''' </summary>
        Public Function IsSteelType(ByVal in_robot_material_type As Int32) As Boolean
            Dim result As Boolean = False

            If (in_robot_material_type = Steel) Then
                result = True
            End If

            Return result
        End Function

        ''' <summary>
        ''' Only code 3 passes. ResolveMaterialName and ResolveMatchingName use this test to choose
        ''' the Robot timber list.
        ''' </summary>
        Public Function IsAluminiumType(ByVal in_robot_material_type As Int32) As Boolean
            Dim result As Boolean = False

            If (in_robot_material_type = Aluminium2) Then
                result = True
            End If

            Return result
        End Function

#End Region

#Region "Create LMaterial"

        ''' <summary>
        ''' Returns the name of the Robot material label for this Revit material, creating the label
        ''' when no label with that name exists yet. A new label starts from the database entry
        ''' in_robot_material_name, then takes the Revit values and the concrete type, and is stored
        ''' and saved. That entry then becomes the project's default concrete. The result is "" only
        ''' when label creation returns Nothing.
        ''' </summary>
        Public Function CreateConcreteLabel(ByVal in_robot_material_name As String, ByVal in_material As Material) As String
            Dim result As String = ""
            Dim mat_label As RobotLabel = Nothing
            Dim cMat As RobotMaterialData = Nothing

            ' Label names are cut to the first 29 characters. Example: a 40-character Revit name
            ' is looked up and created under its first 29 characters, and that truncated string is
            ' what callers get back.
            If RevitRobotExchange.ExchangeBridge.LabelServer.IsAvailable(IRobotLabelType.I_LT_MATERIAL, Left(in_material.Name, 29)) = False Then

                mat_label = RevitRobotExchange.ExchangeBridge.LabelServer.Create(IRobotLabelType.I_LT_MATERIAL, Left(in_material.Name, 29))

                If (mat_label Is Nothing) = False Then
                    cMat = mat_label.Data

                    ' The database entry is loaded first so that the name, type and parameter
                    ' assignments below are applied on top of it.
                    cMat.LoadFromDBase(in_robot_material_name)

                    cMat.Name = Left(in_material.Name, 29)
                    cMat.Nuance = Left(in_material.Name, 29)
                    cMat.SecondName = Left(in_material.Name, 29)
                    cMat.Type = IRobotMaterialType.I_MT_CONCRETE

                    With cMat
                        ' Each call passes a Robot data field, the source Revit material, a
                        ' built-in parameter id and a scale factor. For concrete, RE reads
                        ' parameter -1140314, while the steel, timber and aluminium builders read
                        ' RE from -1140318.
                        ApplyMaterialParameter(.E, in_material, CType(-1140300, BuiltInParameter), 3.280839895013123)
                        ApplyMaterialParameter(.NU, in_material, CType(-1140303, BuiltInParameter), 1)
                        ApplyMaterialParameter(.Kirchoff, in_material, CType(-1140306, BuiltInParameter), 3.280839895013123)
                        ApplyMaterialParameter(.LX, in_material, CType(-1140310, BuiltInParameter), 1)
                        ApplyMaterialParameter(.RO, in_material, CType(-1140309, BuiltInParameter), 10.763910416709722)
                        ApplyMaterialParameter(.RE, in_material, CType(-1140314, BuiltInParameter), 3.280839895013123)
                        ApplyMaterialParameter(.DumpCoef, in_material, CType(-1140313, BuiltInParameter), 1)
                    End With

                    ' The label is stored in the label server before its data is saved back to the
                    ' material database.
                    RevitRobotExchange.ExchangeBridge.LabelServer.Store(mat_label)
                    cMat.SaveToDBase()

                    'Aktualizacia Default MATERIALU pre konstrukciu
                    RevitRobotExchange.ExchangeBridge.ProjectPreferences.Materials.SetDefault(IRobotMaterialType.I_MT_CONCRETE, in_robot_material_name)
                    ' Reached only for a newly created label. When the label already exists, the
                    ' else branch returns the truncated name without reading or changing it.
                    result = mat_label.Name
                End If
            Else
                ' An existing label is reused as it stands, and its values are not refreshed from
                ' Revit.
                result = Left(in_material.Name, 29)
            End If

            Return result
        End Function

        ''' <summary>
        ''' Returns the new Revit material's name and passes the material out. If either input is
        ''' Nothing, it returns "" and sets out_material to Nothing.
        ''' </summary>
        Public Function DuplicateConcrete(ByVal in_material As Material, ByVal in_robot_material As RobotMaterialData, ByRef out_material As Material) As String
            Dim result As String = ""

            out_material = DuplicateMaterial(in_material, in_robot_material)
            If (out_material Is Nothing) = False Then
                result = out_material.Name
            End If

            Return result
        End Function

        ''' <summary>
        ''' Same flow as CreateConcreteLabel, but the label is typed as steel, RT and CS are also
        ''' copied, and the default steel material is updated.
        ''' </summary>
        Public Function CreateSteelLabel(ByVal in_robot_material_name As String, ByVal in_material As Material) As String
            Dim result As String = ""
            Dim mat_label As RobotLabel = Nothing
            Dim cMat As RobotMaterialData = Nothing

            If RevitRobotExchange.ExchangeBridge.LabelServer.IsAvailable(IRobotLabelType.I_LT_MATERIAL, Left(in_material.Name, 29)) = False Then

                mat_label = RevitRobotExchange.ExchangeBridge.LabelServer.Create(IRobotLabelType.I_LT_MATERIAL, Left(in_material.Name, 29))

                If (mat_label Is Nothing) = False Then
                    cMat = mat_label.Data

                    cMat.LoadFromDBase(in_robot_material_name)

                    cMat.Name = Left(in_material.Name, 29)
                    cMat.Nuance = Left(in_material.Name, 29)
                    cMat.SecondName = Left(in_material.Name, 29)
                    cMat.Type = IRobotMaterialType.I_MT_STEEL

                    With cMat
                        ApplyMaterialParameter(.E, in_material, CType(-1140300, BuiltInParameter), 3.280839895013123)
                        ApplyMaterialParameter(.NU, in_material, CType(-1140303, BuiltInParameter), 1)
                        ApplyMaterialParameter(.Kirchoff, in_material, CType(-1140306, BuiltInParameter), 3.280839895013123)
                        ApplyMaterialParameter(.LX, in_material, CType(-1140310, BuiltInParameter), 1)
                        ApplyMaterialParameter(.RO, in_material, CType(-1140309, BuiltInParameter), 10.763910416709722)
                        ' RE, RT and CS read parameters -1140318, -1140319 and -1140320, the same
                        ' three ids that LoadMaterialProperties reads only when the material class
                        ' is 1.
                        ApplyMaterialParameter(.RE, in_material, CType(-1140318, BuiltInParameter), 3.280839895013123)
                        ApplyMaterialParameter(.RT, in_material, CType(-1140319, BuiltInParameter), 3.280839895013123)
                        ApplyMaterialParameter(.CS, in_material, CType(-1140320, BuiltInParameter), 1)
                        ApplyMaterialParameter(.DumpCoef, in_material, CType(-1140313, BuiltInParameter), 1)
                    End With

                    RevitRobotExchange.ExchangeBridge.LabelServer.Store(mat_label)
                    cMat.SaveToDBase()

                    'Aktualizacia Default MATERIALU pre konstrukciu
                    RevitRobotExchange.ExchangeBridge.ProjectPreferences.Materials.SetDefault(IRobotMaterialType.I_MT_STEEL, in_robot_material_name)

                    ' The label name comes from the label server and matches the truncated Revit
                    ' name used at creation.
                    result = mat_label.Name

                End If
            Else
                ' Existing label, returned by its truncated name and left untouched.
                result = Left(in_material.Name, 29)
            End If

            Return result
        End Function

        ''' <summary>
        ''' Thin wrapper over DuplicateMaterial. It is chosen by ResolveCachedMaterial when the
        ''' Robot material type is steel.
        ''' </summary>
        Public Function DuplicateSteel(ByVal in_material As Material, ByVal in_robot_material As RobotMaterialData, ByRef out_material As Material) As String
            Dim result As String = ""

            out_material = DuplicateMaterial(in_material, in_robot_material)
            If (out_material Is Nothing) = False Then
                result = out_material.Name
            End If

            Return result
        End Function

        ''' <summary>
        ''' Same flow as CreateSteelLabel, typed as timber, plus the timber strength fields and
        ''' GMean. ResolveMaterialName calls it for code 3, using the default timber database entry.
        ''' </summary>
        Public Function CreateTimberLabel(ByVal in_robot_material_name As String, ByVal in_material As Material) As String
            Dim result As String = ""
            Dim mat_label As RobotLabel = Nothing
            Dim cMat As RobotMaterialData = Nothing

            If RevitRobotExchange.ExchangeBridge.LabelServer.IsAvailable(IRobotLabelType.I_LT_MATERIAL, Left(in_material.Name, 29)) = False Then

                mat_label = RevitRobotExchange.ExchangeBridge.LabelServer.Create(IRobotLabelType.I_LT_MATERIAL, Left(in_material.Name, 29))

                If (mat_label Is Nothing) = False Then
                    cMat = mat_label.Data

                    cMat.LoadFromDBase(in_robot_material_name)

                    cMat.Name = Left(in_material.Name, 29)
                    cMat.Nuance = Left(in_material.Name, 29)
                    cMat.SecondName = Left(in_material.Name, 29)
                    cMat.Type = IRobotMaterialType.I_MT_TIMBER

                    With cMat
                        ApplyMaterialParameter(.E, in_material, CType(-1140300, BuiltInParameter), 3.280839895013123)
                        ApplyMaterialParameter(.NU, in_material, CType(-1140303, BuiltInParameter), 1)
                        ApplyMaterialParameter(.Kirchoff, in_material, CType(-1140306, BuiltInParameter), 3.280839895013123)
                        ApplyMaterialParameter(.LX, in_material, CType(-1140310, BuiltInParameter), 1)
                        ApplyMaterialParameter(.RO, in_material, CType(-1140309, BuiltInParameter), 10.763910416709722)
                        ApplyMaterialParameter(.RE, in_material, CType(-1140318, BuiltInParameter), 3.280839895013123)
                        ApplyMaterialParameter(.RT, in_material, CType(-1140319, BuiltInParameter), 3.280839895013123)
                        ApplyMaterialParameter(.CS, in_material, CType(-1140320, BuiltInParameter), 1)
                        ApplyMaterialParameter(.DumpCoef, in_material, CType(-1140313, BuiltInParameter), 1)
                        ' RE_Bending and RE_AxTens both read parameter -1140414, with factors
                        ' 3.280839895013123 and 1.9685039370078738. GMean reads -1140306, the same
                        ' id used for Kirchoff.
                        ApplyMaterialParameter(.RE_Bending, in_material, CType(-1140414, BuiltInParameter), 3.280839895013123)
                        ApplyMaterialParameter(.RE_Shear, in_material, CType(-1140409, BuiltInParameter), 3.280839895013123)
                        ApplyMaterialParameter(.RE_AxTens, in_material, CType(-1140414, BuiltInParameter), 1.9685039370078738)
                        ApplyMaterialParameter(.RE_TrTens, in_material, CType(-1140410, BuiltInParameter), 3.280839895013123)
                        ApplyMaterialParameter(.RE_AxCompr, in_material, CType(-1140407, BuiltInParameter), 3.280839895013123)
                        ApplyMaterialParameter(.RE_TrCompr, in_material, CType(-1140408, BuiltInParameter), 3.280839895013123)
                        ApplyMaterialParameter(.GMean, in_material, CType(-1140306, BuiltInParameter), 3.280839895013123)
                    End With

                    RevitRobotExchange.ExchangeBridge.LabelServer.Store(mat_label)
                    cMat.SaveToDBase()

                    'Aktualizacia Default MATERIALU pre konstrukciu
                    RevitRobotExchange.ExchangeBridge.ProjectPreferences.Materials.SetDefault(IRobotMaterialType.I_MT_TIMBER, in_robot_material_name)

                    ' New label created; its name is returned to ResolveMaterialName, which caches
                    ' it.
                    result = mat_label.Name

                End If
            Else
                ' Existing label, returned by its truncated name and left untouched.
                result = Left(in_material.Name, 29)
            End If

            Return result
        End Function

        ''' <summary>
        ''' Thin wrapper over DuplicateMaterial. It is chosen by ResolveCachedMaterial when the
        ''' Robot material type is timber.
        ''' </summary>
        Public Function DuplicateTimber(ByVal in_material As Material, ByVal in_robot_material As RobotMaterialData, ByRef out_material As Material) As String
            Dim result As String = ""

            out_material = DuplicateMaterial(in_material, in_robot_material)
            If (out_material Is Nothing) = False Then
                result = out_material.Name
            End If

            Return result
        End Function

        ''' <summary>
        ''' Same parameter set as CreateSteelLabel, but the label is typed as aluminium and the
        ''' default aluminium material is updated. No caller appears among the resolve functions
        ''' here.
        ''' </summary>
        Public Function CreateAluminiumLabel(ByVal in_robot_material_name As String, ByVal in_material As Material) As String
            Dim result As String = ""
            Dim mat_label As RobotLabel = Nothing
            Dim cMat As RobotMaterialData = Nothing

            If RevitRobotExchange.ExchangeBridge.LabelServer.IsAvailable(IRobotLabelType.I_LT_MATERIAL, Left(in_material.Name, 29)) = False Then

                mat_label = RevitRobotExchange.ExchangeBridge.LabelServer.Create(IRobotLabelType.I_LT_MATERIAL, Left(in_material.Name, 29))

                If (mat_label Is Nothing) = False Then
                    cMat = mat_label.Data

                    cMat.LoadFromDBase(in_robot_material_name)

                    cMat.Name = Left(in_material.Name, 29)
                    cMat.Nuance = Left(in_material.Name, 29)
                    cMat.SecondName = Left(in_material.Name, 29)
                    cMat.Type = IRobotMaterialType.I_MT_ALUMINIUM

                    With cMat
                        ApplyMaterialParameter(.E, in_material, CType(-1140300, BuiltInParameter), 3.280839895013123)
                        ApplyMaterialParameter(.NU, in_material, CType(-1140303, BuiltInParameter), 1)
                        ApplyMaterialParameter(.Kirchoff, in_material, CType(-1140306, BuiltInParameter), 3.280839895013123)
                        ApplyMaterialParameter(.LX, in_material, CType(-1140310, BuiltInParameter), 1)
                        ApplyMaterialParameter(.RO, in_material, CType(-1140309, BuiltInParameter), 10.763910416709722)
                        ApplyMaterialParameter(.RE, in_material, CType(-1140318, BuiltInParameter), 3.280839895013123)
                        ApplyMaterialParameter(.RT, in_material, CType(-1140319, BuiltInParameter), 3.280839895013123)
                        ApplyMaterialParameter(.CS, in_material, CType(-1140320, BuiltInParameter), 1)
                        ApplyMaterialParameter(.DumpCoef, in_material, CType(-1140313, BuiltInParameter), 1)
                    End With

                    RevitRobotExchange.ExchangeBridge.LabelServer.Store(mat_label)
                    cMat.SaveToDBase()

                    'Aktualizacia Default MATERIALU pre konstrukciu
                    RevitRobotExchange.ExchangeBridge.ProjectPreferences.Materials.SetDefault(IRobotMaterialType.I_MT_ALUMINIUM, in_robot_material_name)

                    ' New label created; its name is returned.
                    result = mat_label.Name

                End If
            Else
                ' Existing label, returned by its truncated name and left untouched.
                result = Left(in_material.Name, 29)
            End If

            Return result
        End Function

        ''' <summary>
        ''' Thin wrapper over DuplicateMaterial, with the same empty result when an input is
        ''' Nothing.
        ''' </summary>
        Public Function DuplicateAluminium(ByVal in_material As Material, ByVal in_robot_material As RobotMaterialData, ByRef out_material As Material) As String
            Dim result As String = ""

            out_material = DuplicateMaterial(in_material, in_robot_material)
            If (out_material Is Nothing) = False Then
                result = out_material.Name
            End If

            Return result
        End Function

#End Region

#Region "Manipulation ROBOT -> RVT"

        ''' <summary>
        ''' Copies the Revit material under the Robot material's name, so the duplicate inherits
        ''' every Revit property of the source. It returns Nothing and does nothing when either
        ''' argument is Nothing.
        ''' </summary>
        Public Function DuplicateMaterial(ByVal in_revit_material As Material, ByVal in_robot_material As RobotMaterialData) As Material
            Dim result As Material = Nothing

            If ((in_revit_material Is Nothing) = False) AndAlso ((in_robot_material Is Nothing) = False) Then
                result = in_revit_material.Duplicate(in_robot_material.Name)
            End If

            Return result
        End Function

        ''' <summary>
        ''' Resolves a Revit material to a Robot material name. It first checks the cache, then
        ''' looks for a database entry with the same name in the list for the type, and finally
        ''' creates a new label. Example: for a Revit material named "  Steel S235 " with code 1,
        ''' the key is "STEEL S235" and the steel list is searched. With code 0 or 4 no list is
        ''' chosen and no label is created, so "" is cached and returned.
        ''' </summary>
        Public Function ResolveMaterialName(ByVal in_revit_material As Material, ByVal in_robot_material_type As Int32) As String
            Dim result As String = ""

            If _materials_concrete_names__robot_map__revit.ContainsKey(Trim(UCase(Left(in_revit_material.Name, 29)))) = True Then
                result = _materials_concrete_names__robot_map__revit.Item(Trim(UCase(Left(in_revit_material.Name, 29))))
            Else
                'Konkretny material popisany v RVT, ktory sa duplikuje v DB ROBOTA
                Dim currentIndex As Int32
                Dim temp_label As String
                ' Project preferences expose the active material database, whose Get returns the
                ' names for one material type.
                Dim robot_mat_db As RobotMaterialDatabase = RevitRobotExchange.ExchangeBridge.ProjectPreferences.Materials
                Dim robot_mat_db_name As String = robot_mat_db.Name
                Dim robot_mat_list As RobotNamesArray = Nothing

                If (IsConcreteType(in_robot_material_type) = True) Then
                    'TYPE CONCRETE
                    robot_mat_list = robot_mat_db.Get(IRobotMaterialType.I_MT_CONCRETE)

                ElseIf (IsSteelType(in_robot_material_type) = True) Then
                    'TYPE STEEL
                    robot_mat_list = robot_mat_db.Get(IRobotMaterialType.I_MT_STEEL)

                ElseIf (IsAluminiumType(in_robot_material_type) = True) Then
                    'TYPE TIMBER
                    robot_mat_list = robot_mat_db.Get(IRobotMaterialType.I_MT_TIMBER)

                End If


                If (robot_mat_list Is Nothing) = False Then

                    ' The names array is 1-based, so the loop runs from 1 to Count.
                    For currentIndex = 1 To robot_mat_list.Count

                        temp_label = robot_mat_list.Get(currentIndex)

                        ' Blank entries are skipped so an empty name never matches.
                        If (Trim(temp_label) <> "") Then
                            ' The comparison trims and uppercases both sides and uses only the
                            ' first 29 characters of the Revit name, the same form used for label
                            ' names.
                            If Trim(UCase(temp_label)) = Trim(UCase(Left(in_revit_material.Name, 29))) Then
                                result = temp_label
                                Exit For
                            End If
                        End If

                    Next
                End If

                ' No name match, so a label is built from the project's default database entry for
                ' that type. If that label already exists, the Create*Label call simply returns
                ' its name.
                If result = "" Then

                    If IsConcreteType(in_robot_material_type) Then
                        ' Codes 2 and 5 end up here.
                        result = CreateConcreteLabel(RevitRobotExchange.ExchangeBridge.ProjectPreferences.Materials.GetDefault(IRobotMaterialType.I_MT_CONCRETE), in_revit_material)

                    ElseIf IsSteelType(in_robot_material_type) Then
                        ' Only code 1 ends up here.
                        result = CreateSteelLabel(RevitRobotExchange.ExchangeBridge.ProjectPreferences.Materials.GetDefault(IRobotMaterialType.I_MT_STEEL), in_revit_material)

                    ElseIf IsAluminiumType(in_robot_material_type) Then
                        ' Code 3 is mapped to a timber label, matching the timber list searched
                        ' above.
                        result = CreateTimberLabel(RevitRobotExchange.ExchangeBridge.ProjectPreferences.Materials.GetDefault(IRobotMaterialType.I_MT_TIMBER), in_revit_material)

                    End If

                End If

                ' Reached only after ContainsKey was false, so Add cannot meet an existing key.
                ' Even an empty result is stored.
                _materials_concrete_names__robot_map__revit.Add(Trim(UCase(Left(in_revit_material.Name, 29))), result)
            End If

            Return result
        End Function

        ''' <summary>
        ''' Resolves a Robot material to a Revit material name. It checks the cache, then the
        ''' materials recorded by AddMaterialRecord, then a material found or built by
        ''' FindOrCreateRevitMaterial, which is duplicated under the Robot name when the names
        ''' differ. out_revit_material is assigned only on the duplicate path and keeps its incoming
        ''' value otherwise.
        ''' </summary>
        Public Function ResolveCachedMaterial(ByVal in_robot_material As RobotMaterialData, ByRef out_revit_material As Material) As String
            Dim result As String = ""

            'ZISTI SI CI UZ NEBOL VYTVORENY obdobny Material
            If (_materials_concrete_names__robot_map__revit.ContainsKey(in_robot_material.Name)) Then
                ' The key here is the raw Robot name. An entry made by the Revit-to-Robot
                ' functions is returned when its normalized key equals this name exactly.
                result = _materials_concrete_names__robot_map__revit.Item(in_robot_material.Name)
            Else

                Dim currentIndex As Int32
                Dim temp_label As String

                'Sprobuj si najst ten isty TYPE MATERIAL MEDZI EXISTUJUCIMI MATERIALMY
                For currentIndex = 0 To _materials_count - 1

                    ' Unlike FindOrCreateRevitMaterial, this loop compares full recorded names
                    ' without cutting them to 29 characters. The recorded name is returned as it
                    ' was stored.
                    temp_label = _materials_names__robot(currentIndex)
                    If Trim(temp_label) <> "" Then
                        If Trim(UCase(temp_label)) = Trim(UCase(in_robot_material.Name)) Then
                            result = temp_label
                            Exit For
                        End If
                    End If
                Next

                'Material pre ROBOT NEBOL EXPONOVANY z REVITU do ROBOTA 
                'VYTVOR PREVODOVU TABULKU

                If (result = "") Then

                    ' No recorded match. The Robot type is mapped to a local code: concrete to
                    ' Aluminium (2), steel to Steel (1), timber to Aluminium2 (3). Any other Robot
                    ' type leaves fit_mat as Nothing and the result as "".
                    Dim fit_mat As Material = Nothing

                    If in_robot_material.Type = IRobotMaterialType.I_MT_CONCRETE Then
                        fit_mat = FindOrCreateRevitMaterial(in_robot_material, Aluminium)
                    ElseIf in_robot_material.Type = IRobotMaterialType.I_MT_STEEL Then
                        fit_mat = FindOrCreateRevitMaterial(in_robot_material, Steel)
                    ElseIf in_robot_material.Type = IRobotMaterialType.I_MT_TIMBER Then
                        fit_mat = FindOrCreateRevitMaterial(in_robot_material, Aluminium2)
                    End If

                    If (fit_mat Is Nothing) = False Then

                        ' Option Compare Text makes this test case-insensitive. A material that
                        ' already has the Robot name is used directly, with no duplicate.
                        If fit_mat.Name = in_robot_material.Name Then
                            result = fit_mat.Name
                        Else
                            ' Otherwise a copy is made under the Robot name, and that copy's name
                            ' becomes the result.
                            If (in_robot_material.Type = IRobotMaterialType.I_MT_CONCRETE) Then
                                result = DuplicateConcrete(fit_mat, in_robot_material, out_revit_material)

                            ElseIf (in_robot_material.Type = IRobotMaterialType.I_MT_STEEL) Then
                                result = DuplicateSteel(fit_mat, in_robot_material, out_revit_material)

                            ElseIf (in_robot_material.Type = IRobotMaterialType.I_MT_TIMBER) Then
                                result = DuplicateTimber(fit_mat, in_robot_material, out_revit_material)

                            End If
                        End If

                    End If

                End If

                ' Reached only after ContainsKey was false, so Add will not fail on a duplicate
                ' key. An empty result is cached as well.
                _materials_concrete_names__robot_map__revit.Add(in_robot_material.Name, result)
            End If

            Return result
        End Function

        ''' <summary>
        ''' Returns "" when no material label with this name exists or the label server returns
        ''' Nothing; otherwise it resolves the label's material data.
        ''' </summary>
        Public Function ResolveLabelMaterial(ByVal in_revit_material__robot_label_name As String, ByRef out_revit_material As Material) As String
            Dim result As String = ""

            If RevitRobotExchange.ExchangeBridge.LabelServer.IsAvailable(IRobotLabelType.I_LT_MATERIAL, in_revit_material__robot_label_name) Then

                Dim label As RobotLabel = RevitRobotExchange.ExchangeBridge.LabelServer.Get(IRobotLabelType.I_LT_MATERIAL, in_revit_material__robot_label_name)

                If (label Is Nothing) = False Then

                    Dim data As RobotMaterialData = label.Data

                    result = ResolveCachedMaterial(data, out_revit_material)

                End If

            End If

            Return result
        End Function

        ''' <summary>
        ''' Same as ResolveLabelMaterial, but the Revit material that may have been duplicated is
        ''' discarded.
        ''' </summary>
        Public Function ResolveLabelName(ByVal in_label_name As String) As String
            Dim material As Material = Nothing
            Return ResolveLabelMaterial(in_label_name, material)
        End Function
#End Region

#Region "Manipulation RVT -> ROBOT"

        ''' <summary>
        ''' Resolves a Revit material to an existing Robot database name, first by name and then by
        ''' comparing strength values. It never creates a label. If TryGetMaterialProperties fails
        ''' or nothing matches, "" is cached for this material.
        ''' </summary>
        Public Function ResolveMatchingName(ByVal in_revit_material As Material, ByVal in_robot_material_type As Int32) As String
            Dim behavior As Int32
            Dim young_modulus, poisson_ratio, shear_modulus, thermal_expansion, unit_weight As Double
            Dim concrete_re, concrete_value2, concrete_value3 As Double
            Dim steel_re, steel_rt, steel_value3 As Double
            Dim timber_re_bending, timber_re_axcompr, timber_re_trcompr As Double
            Dim timber_value4, timber_value5, timber_value6, timber_value7, timber_value8, timber_value9, timber_value10 As Double
            Dim timber_name As String = Nothing
            Dim result As String = ""

            If _materials_concrete_names__robot_map__revit.ContainsKey(Trim(UCase(Left(in_revit_material.Name, 29)))) = True Then
                result = _materials_concrete_names__robot_map__revit.Item(Trim(UCase(Left(in_revit_material.Name, 29))))
            Else
                ' The values read from the Revit material feed every tolerance pass below. The
                ' timber_* values also pass ByRef into IsWithinTolerance.
                If TryGetMaterialProperties(in_revit_material, in_robot_material_type, young_modulus, poisson_ratio, shear_modulus, thermal_expansion, unit_weight, behavior, concrete_re, concrete_value2, concrete_value3, steel_re, steel_rt, steel_value3, timber_re_bending, timber_re_axcompr, timber_re_trcompr, timber_value4, timber_value5, timber_value6, timber_value7, timber_value8, timber_value9, timber_name, timber_value10) Then
                    'Konkretny material popisany v RVT, ktory sa duplikuje v DB ROBOTA
                    Dim currentIndex As Int32
                    Dim temp_label As String
                    Dim robot_mat_db As RobotMaterialDatabase = RevitRobotExchange.ExchangeBridge.ProjectPreferences.Materials
                    Dim robot_mat_db_name As String = robot_mat_db.Name
                    Dim robot_mat_list As RobotNamesArray = Nothing

                    If (IsConcreteType(in_robot_material_type) = True) Then
                        'TYPE CONCRETE
                        robot_mat_list = robot_mat_db.Get(IRobotMaterialType.I_MT_CONCRETE)

                    ElseIf (IsSteelType(in_robot_material_type) = True) Then
                        'TYPE STEEL
                        robot_mat_list = robot_mat_db.Get(IRobotMaterialType.I_MT_STEEL)

                    ElseIf (IsAluminiumType(in_robot_material_type) = True) Then
                        'TYPE TIMBER
                        robot_mat_list = robot_mat_db.Get(IRobotMaterialType.I_MT_TIMBER)

                    End If


                    If (robot_mat_list Is Nothing) = False Then

                        ' Exact name match first, using the same trimmed, uppercased, 29-character
                        ' form as ResolveMaterialName.
                        For currentIndex = 1 To robot_mat_list.Count

                            temp_label = robot_mat_list.Get(currentIndex)

                            If (Trim(temp_label) <> "") Then

                                If Trim(UCase(temp_label)) = Trim(UCase(Left(in_revit_material.Name, 29))) Then
                                    result = temp_label
                                    Exit For
                                End If
                            End If

                        Next

                        ' Three value passes follow, with relative tolerances 0.001, 0.02 and
                        ' 0.05. A later pass runs only if every earlier one found nothing, so a
                        ' close match anywhere in the list beats a looser match that comes
                        ' earlier. Example: Robot RE 235e6 against a converted Revit value of
                        ' 236e6 gives a difference of 1e6. That fails 0.001 (tolerance 235000) and
                        ' passes 0.02 (tolerance 4.7e6).
                        If (result = "") Then
                            For currentIndex = 1 To robot_mat_list.Count

                                temp_label = robot_mat_list.Get(currentIndex)

                                If (Trim(temp_label) <> "") Then

                                    Dim robot_mat As RobotLabel = Nothing
                                    Dim temp_robot_mat As RobotMaterialData = Nothing

                                    ' A label object is created for each candidate name, only to
                                    ' read its material data for the comparison.
                                    robot_mat = RevitRobotExchange.ExchangeBridge.RobotStructure.Labels.Create(IRobotLabelType.I_LT_MATERIAL, temp_label)

                                    If ((robot_mat Is Nothing) = False) Then

                                        temp_robot_mat = robot_mat.Data

                                        If ((temp_robot_mat Is Nothing) = False) Then
                                            If IsWithinTolerance(temp_robot_mat, in_robot_material_type, young_modulus, poisson_ratio, behavior, concrete_re, concrete_value2, concrete_value3, steel_re, steel_rt, steel_value3, timber_re_bending, timber_re_axcompr, timber_re_trcompr, timber_value4, timber_value5, timber_value6, timber_value7, timber_value8, timber_value9, timber_name, timber_value10, 0.001) Then
                                                result = temp_label
                                                Exit For
                                            End If
                                        End If

                                    End If

                                End If

                            Next



                            ' Second pass, with a 2 percent tolerance.
                            If (result = "") Then
                                For currentIndex = 1 To robot_mat_list.Count

                                    temp_label = robot_mat_list.Get(currentIndex)

                                    If (Trim(temp_label) <> "") Then

                                        Dim robot_mat As RobotLabel = Nothing
                                        Dim temp_robot_mat As RobotMaterialData = Nothing

                                        robot_mat = RevitRobotExchange.ExchangeBridge.RobotStructure.Labels.Create(IRobotLabelType.I_LT_MATERIAL, temp_label)

                                        If ((robot_mat Is Nothing) = False) Then

                                            temp_robot_mat = robot_mat.Data

                                            If ((temp_robot_mat Is Nothing) = False) Then
                                                If IsWithinTolerance(temp_robot_mat, in_robot_material_type, young_modulus, poisson_ratio, behavior, concrete_re, concrete_value2, concrete_value3, steel_re, steel_rt, steel_value3, timber_re_bending, timber_re_axcompr, timber_re_trcompr, timber_value4, timber_value5, timber_value6, timber_value7, timber_value8, timber_value9, timber_name, timber_value10, 0.02) Then
                                                    result = temp_label
                                                    Exit For
                                                End If
                                            End If

                                        End If

                                    End If

                                Next


                                ' Third and last pass, with a 5 percent tolerance.
                                If (result = "") Then
                                    For currentIndex = 1 To robot_mat_list.Count

                                        temp_label = robot_mat_list.Get(currentIndex)

                                        If (Trim(temp_label) <> "") Then

                                            Dim robot_mat As RobotLabel = Nothing
                                            Dim temp_robot_mat As RobotMaterialData = Nothing

                                            robot_mat = RevitRobotExchange.ExchangeBridge.RobotStructure.Labels.Create(IRobotLabelType.I_LT_MATERIAL, temp_label)

                                            If ((robot_mat Is Nothing) = False) Then

                                                temp_robot_mat = robot_mat.Data

                                                If ((temp_robot_mat Is Nothing) = False) Then
                                                    If IsWithinTolerance(temp_robot_mat, in_robot_material_type, young_modulus, poisson_ratio, behavior, concrete_re, concrete_value2, concrete_value3, steel_re, steel_rt, steel_value3, timber_re_bending, timber_re_axcompr, timber_re_trcompr, timber_value4, timber_value5, timber_value6, timber_value7, timber_value8, timber_value9, timber_name, timber_value10, 0.05) Then
                                                        result = temp_label
                                                        Exit For
                                                    End If
                                                End If

                                            End If

                                        End If

                                    Next

                                End If

                            End If


                        End If

                    End If
                End If

                ' The result is cached under the normalized Revit name whether or not a match was
                ' found.
                _materials_concrete_names__robot_map__revit.Add(Trim(UCase(Left(in_revit_material.Name, 29))), result)
            End If

            Return result
        End Function

        ''' <summary>
        ''' Sets the Revit column or beam material from the Robot bar's material label, creating the
        ''' Revit material if needed. The parameter is changed only when it is writable and does not
        ''' already hold the target material or one grouped with it. A changed element is added to
        ''' the selection.
        ''' </summary>
        Public Sub AssignBarMaterial(ByVal in_robot_bar As RobotBar, ByVal in_revit_beam As FamilyInstance)
            Dim _revitMat As Material = Nothing
            ' The type code comes from the Revit element and decides which material kind
            ' FindOrCreateRevitMaterial builds.
            Dim _robMatType As Int32 = GetRobotMaterialType(in_revit_beam)

            _revitMat = GetBarMaterial(in_robot_bar, _robMatType)

            If (_revitMat Is Nothing) = False Then

                'Set Material
                ' Zmeni Material pre specificky Column or Beam
                Dim aMatParam As Parameter = Nothing

                ' Elements whose symbol is in category -2001330 use the "Column Material" type
                ' parameter; all others use "Beam Material".
                If (App.Constants.CategoryConstants.IsCategory(in_revit_beam.Symbol.Category, -2001330L)) Then
                    aMatParam = RevitRobotExchange.ExchangeBridge.RevitParameters.GetParameterByTypeMaterial(in_revit_beam, "Column Material")
                Else
                    aMatParam = RevitRobotExchange.ExchangeBridge.RevitParameters.GetParameterByTypeMaterial(in_revit_beam, "Beam Material")
                End If

                If ((aMatParam Is Nothing) = False) Then
                    ' Example: the target id is 500, and the group for 500 holds 512 and 530. A
                    ' parameter currently holding 512 counts as already correct and is left alone.
                    If IsIdInGroup(aMatParam.AsElementId.IntegerValue, _revitMat.Id.IntegerValue) = False Then
                        If (aMatParam.IsReadOnly = False) Then

                            aMatParam.Set(_revitMat.Id)

                            RevitFamilyTools.RevitFamilyUtils.AddToSelection(in_revit_beam)

                        End If
                    End If
                End If

            End If

        End Sub

        ''' <summary>
        ''' True when the first id equals the second, or appears in the group recorded for the
        ''' second. Groups are looked up only by the second id, so the test is not symmetric.
        ''' </summary>
        Public Function IsIdInGroup(ByVal in_first_id As Int32, ByVal in_second_id As Int32) As Boolean
            Dim result As Boolean = False

            If (in_second_id = in_first_id) Then
                result = True
            ElseIf _materials_structuralmaterialotypes__revit__map__elementids.ContainsKey(CStr(in_second_id)) Then
                Dim elemLen As Collection = _materials_structuralmaterialotypes__revit__map__elementids(CStr(in_second_id))

                ' Items were added as Integer values by FindOrCreateRevitMaterial, so they convert
                ' directly to Int32.
                For Each element As Int32 In elemLen
                    If element = in_first_id Then
                        result = True
                        Exit For
                    End If
                Next

            End If

            Return result
        End Function

        ''' <summary>
        ''' Returns the Revit material for a Robot material. It tries the id cache first, then the
        ''' first recorded material whose name matches, and finally builds a new one through the
        ''' family and content converters. It returns Nothing for a Nothing input, or when the
        ''' converter produces something other than a Material.
        ''' </summary>
        Public Function FindOrCreateRevitMaterial(ByVal in_robot_material As RobotMaterialData, ByVal in_robot_material_type As Int32) As Material
            Dim result As Material = Nothing

            If (in_robot_material Is Nothing) = False Then
                If _materials_ids__robot__map__revit.ContainsKey(Trim(UCase(in_robot_material.Name))) Then
                    ' If the cached id no longer resolves to a material, the search continues as
                    ' if there were no cache entry.
                    result = CType(RevitSections.SectionLoader.GetElementById(_materials_ids__robot__map__revit(Trim(UCase(in_robot_material.Name)))), Material)
                    If (result Is Nothing) = False Then
                        Return result
                    End If
                End If

                Dim found As Boolean = False
                Dim currentIndex As Int32
                Dim robot_name As String = in_robot_material.Name
                Dim material_id As ElementId
                Dim same_ids As Collection
                Dim otherIndex As Int32
                Dim category_type As Object
                Dim element_type As EElementType
                Dim material_kind As EMaterial
                Dim family_type_material As REXFamilyType_Material
                Dim family_type As REXFamilyType
                Dim created_element As Element

                For currentIndex = 0 To _materials_count - 1
                    ' Recorded names are cut to 29 characters before comparing, while the Robot
                    ' name is only trimmed and uppercased. Example: a recorded 35-character name
                    ' matches when its first 29 characters equal the Robot name.
                    If Trim(UCase(Left(_materials_names__robot(currentIndex), 29))) = Trim(UCase(robot_name)) Then
                        material_id = _materials_ids__revit(currentIndex)
                        same_ids = New Collection

                        ' Ids of later records with the same truncated name are collected so
                        ' IsIdInGroup can treat them as the same material.
                        For otherIndex = currentIndex + 1 To _materials_count - 1
                            If Trim(UCase(Left(_materials_names__robot(otherIndex), 29))) = Trim(UCase(robot_name)) AndAlso Not same_ids.Contains(CStr(_materials_ids__revit(otherIndex).IntegerValue)) Then
                                same_ids.Add(_materials_ids__revit(otherIndex).IntegerValue)
                            End If
                        Next

                        ' A group is stored only when it is non-empty and the first matching id
                        ' has no group yet, so an existing group is never replaced.
                        If same_ids.Count > 0 AndAlso Not _materials_structuralmaterialotypes__revit__map__elementids.ContainsKey(CStr(material_id.IntegerValue)) Then
                            _materials_structuralmaterialotypes__revit__map__elementids.Add(CStr(material_id.IntegerValue), same_ids)
                        End If

                        ' Materials found among the records are not added to the id cache; only
                        ' newly built ones are.
                        result = CType(RevitSections.SectionLoader.GetElementById(material_id), Material)
                        found = True
                        Exit For
                    End If
                Next

                If Not found Then
                    ' The converters are initialized before the family and content converters are
                    ' used below.
                    RevitRobotExchange.ExchangeBridge.InitializeConverters()

                    category_type = CType(3, ECategoryType)
                    element_type = CType(0, EElementType)
                    ' The kind starts at 1 and becomes 3 for the concrete codes (2, 5) or 2 for
                    ' code 3. Codes 0, 1 and 4 keep 1.
                    material_kind = CType(1, EMaterial)

                    If IsConcreteType(in_robot_material_type) Then
                        material_kind = CType(3, EMaterial)
                    ElseIf IsAluminiumType(in_robot_material_type) Then
                        material_kind = CType(2, EMaterial)
                    End If

                    family_type = RevitRobotExchange.ExchangeBridge.FamilyConverter.GetFamilyTemplate(element_type, material_kind, category_type)
                    family_type_material = CType(family_type, REXFamilyType_Material)

                    ' The Robot values are copied into the family template first. If that copy
                    ' reports failure, nothing is built and the result stays Nothing.
                    If RobotRexBridge.SectionFamilyConverter.CopyMaterialParameters(in_robot_material, material_kind, family_type_material) Then
                        created_element = RevitRobotExchange.ExchangeBridge.ContentConverter.GetElement(family_type_material, CType(3, ECategoryType))

                        If TypeOf created_element Is Material Then
                            result = CType(created_element, Material)
                            material_id = result.Id
                            ' The new material is recorded in the parallel arrays and cached by
                            ' normalized Robot name, so the next call returns it from the id
                            ' cache.
                            AddMaterialRecord(result)
                            _materials_ids__robot__map__revit.Add(Trim(UCase(in_robot_material.Name)), material_id)
                        End If
                    End If
                End If
            End If

            Return result
        End Function

        ''' <summary>
        ''' Returns Nothing when the bar has no material label, or the label server gives Nothing.
        ''' Otherwise the label's data is resolved through FindOrCreateRevitMaterial.
        ''' </summary>
        Public Function GetBarMaterial(ByVal in_robot_bar As RobotBar, ByVal in_robot_material_type As Int32) As Material
            Dim result As Material = Nothing

            ' HasLabel returns a numeric flag, and any non-zero value means a material label is
            ' attached.
            If (in_robot_bar.HasLabel(IRobotLabelType.I_LT_MATERIAL) <> 0) Then
                Dim bar_mat_label As RobotLabel = in_robot_bar.GetLabel(IRobotLabelType.I_LT_MATERIAL)

                If (bar_mat_label Is Nothing) = False Then
                    Dim bar_mat_data As RobotMaterialData = bar_mat_label.Data
                    result = FindOrCreateRevitMaterial(bar_mat_data, in_robot_material_type)
                End If
            End If

            Return result
        End Function

#End Region

#End Region

#Region "Material comparison"

        ''' <summary>
        ''' Reads the Revit material's values and compares them with the Robot data at the given
        ''' relative precision. It is false when the values cannot be read.
        ''' </summary>
        Public Function CheckMaterialMatch(ByVal in_robot_material As RobotMaterialData, ByVal in_revit_material As Material, ByVal in_robot_material_type As Int32, ByVal in_precision As Double) As Boolean
            Dim behavior As Int32
            Dim young_modulus, poisson_ratio, shear_modulus, thermal_expansion, unit_weight As Double
            Dim concrete_re, concrete_value2, concrete_value3 As Double
            Dim steel_re, steel_rt, steel_value3 As Double
            Dim timber_re_bending, timber_re_axcompr, timber_re_trcompr As Double
            Dim result As Boolean = False
            Dim timber_value4, timber_value5, timber_value6, timber_value7, timber_value8, timber_value9, timber_value10 As Double
            Dim timber_name As String = Nothing

            If TryGetMaterialProperties(in_revit_material, in_robot_material_type, young_modulus, poisson_ratio, shear_modulus, thermal_expansion, unit_weight, behavior, concrete_re, concrete_value2, concrete_value3, steel_re, steel_rt, steel_value3, timber_re_bending, timber_re_axcompr, timber_re_trcompr, timber_value4, timber_value5, timber_value6, timber_value7, timber_value8, timber_value9, timber_name, timber_value10) Then
                result = IsWithinTolerance(in_robot_material, in_robot_material_type, young_modulus, poisson_ratio, behavior, concrete_re, concrete_value2, concrete_value3, steel_re, steel_rt, steel_value3, timber_re_bending, timber_re_axcompr, timber_re_trcompr, timber_value4, timber_value5, timber_value6, timber_value7, timber_value8, timber_value9, timber_name, timber_value10, in_precision)
            End If

            Return result
        End Function

        ''' <summary>
        ''' Compares Revit strength values with Robot data. Each Revit value is divided by
        ''' FeetToMeters, and the absolute difference must be strictly below precision times the
        ''' Robot value. Concrete codes test RE, steel tests RE then RT, and code 3 tests
        ''' RE_Bending, RE_AxCompr and RE_TrCompr in turn. Codes 0 and 4 always give False. Example:
        ''' steel with RE 235e6 at precision 0.02 needs a converted Revit value within 4.7e6, then
        ''' RT is checked at 0.02 times its own value.
        ''' </summary>
        Public Function IsWithinTolerance(ByVal in_robot_material As RobotMaterialData, ByVal in_robot_material_type As Int32, ByVal young_modulus As Double, ByVal poisson_ratio As Double, ByVal behavior As Int32, ByVal concrete_re As Double, ByVal concrete_value2 As Double, ByVal concrete_value3 As Double, ByVal steel_re As Double, ByVal steel_rt As Double, ByVal steel_value3 As Double, ByRef timber_re_bending As Double, ByRef timber_re_axcompr As Double, ByRef timber_re_trcompr As Double, ByRef timber_value4 As Double, ByRef timber_value5 As Double, ByRef timber_value6 As Double, ByRef timber_value7 As Double, ByRef timber_value8 As Double, ByRef timber_value9 As Double, ByRef timber_name As String, ByRef timber_value10 As Double, ByVal in_precision As Double) As Boolean
            Dim difference, tolerance As Double
            Dim result As Boolean = False

            ' Because the test is strict, a Robot RE of 0 gives a tolerance of 0 and no concrete
            ' or steel match.
            tolerance = in_precision * in_robot_material.RE

            If IsConcreteType(in_robot_material_type) Then
                difference = concrete_re / RevitRobotExchange.ExchangeBridge.FeetToMeters
                difference -= in_robot_material.RE
                If Math.Abs(difference) < tolerance Then
                    result = True
                End If
            End If

            If IsSteelType(in_robot_material_type) Then
                ' RT is checked only when RE passes, so both must be within tolerance.
                difference = steel_re / RevitRobotExchange.ExchangeBridge.FeetToMeters - in_robot_material.RE
                If Math.Abs(difference) < tolerance Then
                    Dim tensile_tolerance As Double = in_precision * in_robot_material.RT
                    difference = steel_rt / RevitRobotExchange.ExchangeBridge.FeetToMeters - in_robot_material.RT
                    If Math.Abs(difference) < tensile_tolerance Then
                        result = True
                    End If
                End If
            End If

            If IsAluminiumType(in_robot_material_type) Then
                ' The timber checks use tolerances based on their own Robot fields, not on RE.
                Dim bending_tolerance As Double = in_precision * in_robot_material.RE_Bending
                difference = timber_re_bending / RevitRobotExchange.ExchangeBridge.FeetToMeters - in_robot_material.RE_Bending
                If Math.Abs(difference) < bending_tolerance Then
                    Dim axial_tolerance As Double = in_precision * in_robot_material.RE_AxCompr
                    difference = timber_re_axcompr / RevitRobotExchange.ExchangeBridge.FeetToMeters - in_robot_material.RE_AxCompr
                    If Math.Abs(difference) < axial_tolerance Then
                        Dim transversal_tolerance As Double = in_precision * in_robot_material.RE_TrCompr
                        difference = timber_re_trcompr / RevitRobotExchange.ExchangeBridge.FeetToMeters - in_robot_material.RE_TrCompr
                        If Math.Abs(difference) < transversal_tolerance Then
                            result = True
                        End If
                    End If
                End If
            End If

            Return result
        End Function

#End Region

#Region "MATERIAL PROPERTIES"

        ''' <summary>
        ''' Reads the structural values of a Revit element when the integer material class parameter
        ''' is above zero. The three-direction properties are read into three-slot arrays. The extra
        ''' RE, RT and CS reads happen only when the class equals 1.
        ''' </summary>
        Public Sub LoadMaterialProperties(ByVal in_element As Element)
            Dim material_class As Parameter = in_element.Parameter(CType(-1140400, BuiltInParameter))

            ' A class of zero or less skips every read below.
            If material_class.AsInteger() > 0 Then
                Dim behavior As Int32
                Dim extra_value1, damping As Double
                Dim poisson_ratios As Double()
                Dim extra_value3 As Double
                Dim shear_moduli As Double()
                Dim extra_value2 As Double
                Dim thermal_expansions As Double()
                Dim unit_weight As Double
                ' Indexes 0 to 2 hold three consecutive parameter ids. The Poisson, shear and
                ' thermal arrays follow the same pattern.
                Dim young_moduli(2) As Double

                young_moduli(0) = in_element.Parameter(CType(-1140300, BuiltInParameter)).AsDouble()
                young_moduli(1) = in_element.Parameter(CType(-1140301, BuiltInParameter)).AsDouble()
                young_moduli(2) = in_element.Parameter(CType(-1140302, BuiltInParameter)).AsDouble()

                poisson_ratios = New Double(2) {}
                poisson_ratios(0) = in_element.Parameter(CType(-1140303, BuiltInParameter)).AsDouble()
                poisson_ratios(1) = in_element.Parameter(CType(-1140304, BuiltInParameter)).AsDouble()
                poisson_ratios(2) = in_element.Parameter(CType(-1140305, BuiltInParameter)).AsDouble()

                shear_moduli = New Double(2) {}
                shear_moduli(0) = in_element.Parameter(CType(-1140306, BuiltInParameter)).AsDouble()
                shear_moduli(1) = in_element.Parameter(CType(-1140307, BuiltInParameter)).AsDouble()
                shear_moduli(2) = in_element.Parameter(CType(-1140308, BuiltInParameter)).AsDouble()

                thermal_expansions = New Double(2) {}
                thermal_expansions(0) = in_element.Parameter(CType(-1140310, BuiltInParameter)).AsDouble()
                thermal_expansions(1) = in_element.Parameter(CType(-1140311, BuiltInParameter)).AsDouble()
                thermal_expansions(2) = in_element.Parameter(CType(-1140312, BuiltInParameter)).AsDouble()

                unit_weight = in_element.Parameter(CType(-1140309, BuiltInParameter)).AsDouble()
                damping = in_element.Parameter(CType(-1140313, BuiltInParameter)).AsDouble()
                extra_value1 = in_element.Parameter(CType(-1140315, BuiltInParameter)).AsDouble()
                extra_value2 = in_element.Parameter(CType(-1140316, BuiltInParameter)).AsDouble()
                extra_value3 = in_element.Parameter(CType(-1140321, BuiltInParameter)).AsDouble()
                behavior = in_element.Parameter(CType(-1140322, BuiltInParameter)).AsInteger()

                If material_class.AsInteger() = 1 Then
                    Dim steel_rt As Double
                    Dim steel_re As Double = in_element.Parameter(CType(-1140318, BuiltInParameter)).AsDouble()
                    steel_rt = in_element.Parameter(CType(-1140319, BuiltInParameter)).AsDouble()
                    Dim steel_cs As Double = in_element.Parameter(CType(-1140320, BuiltInParameter)).AsDouble()
                End If
            End If
        End Sub

#End Region

#Region "DEFAULT MAterials"

        ''' <summary>
        ''' Returns the project's default steel, concrete and timber database names. A blank or
        ''' whitespace-only default is replaced by a fixed fallback, so callers never get an empty
        ''' name.
        ''' </summary>
        Public Sub GetDefaultMaterialNames(ByRef oSteelMat As String, ByRef oConcreteMat As String, ByRef oTimberMat As String)
            oConcreteMat = RevitRobotExchange.ExchangeBridge.ProjectPreferences.Materials.GetDefault(IRobotMaterialType.I_MT_CONCRETE)
            oSteelMat = RevitRobotExchange.ExchangeBridge.ProjectPreferences.Materials.GetDefault(IRobotMaterialType.I_MT_STEEL)
            oTimberMat = RevitRobotExchange.ExchangeBridge.ProjectPreferences.Materials.GetDefault(IRobotMaterialType.I_MT_TIMBER)

            If (Trim(oConcreteMat) = "") Then
                oConcreteMat = "CONCR"
            End If

            If (Trim(oSteelMat) = "") Then
                oSteelMat = "STEEL"
            End If

            If (Trim(oTimberMat) = "") Then
                oTimberMat = "WOOD"
            End If
        End Sub

#End Region
    End Module
End Namespace
