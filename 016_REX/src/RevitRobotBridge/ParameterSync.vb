' Mirrors Robot project preferences, calculation-engine settings, unit definitions, mesh
' parameters, super-bar data, RUID tables and labels into Revit instance parameters, and reads
' them back into Robot. The Create…Bindings routines have to run first so that the named
' parameters exist on the target categories. Most other routines go through WriteParameterValue
' and ReadParameterValue, which look a parameter up by its definition name and quietly do nothing
' when it is absent. State is shared through ExchangeBridge (Robot application, preferences, RUID
' collections) and SectionLoader (Revit application and the selected element). Option Compare Text
' makes every string = and <> in the module case-insensitive, so two values that differ only in
' letter case count as equal and are not rewritten.
Option Compare Text

Imports Autodesk.Revit.DB
Imports RobotOM
Imports REX.DRevit2Robot
Imports RevitRobotExchange
Imports RevitSections
Imports LabelServices
Imports RobotVersionChecks
Imports RevitFamilyTools

Namespace RevitRobotBridge
Module ParameterSync
    ''' <summary>
    ''' Parameter names for the mesh settings. CreateProjectBindings binds them to the
    ''' three-category set rsts1. The project-preference routines use them with pp.MeshParams, and
    ''' the per-object mesh routines use the same names with an object's Mesh.Params. Project
    ''' defaults and per-element mesh values therefore share one set of definitions.
    ''' </summary>
    Private Const MeshFlagKey As String = "RMPref.MeshParams.Flag"
    Private Const MeshAutoAdjustKey As String = "RMPref.MeshAutoAdjust"
    Private Const MeshTypeKey As String = "RMPref.MeshParams.MeshType"
    Private Const CoonsForcingRatioKey As String = "RMPref.MeshParams.SurfaceParams.Coons.ForcingRatio"
    Private Const CoonsPanelDivisionTypeKey As String = "RMPref.MeshParams.SurfaceParams.Coons.PanelDivisionType"
    Private Const DelaunayEmittersDefaultKey As String = "RMPref.MeshParams.SurfaceParams.Delaunay.EmittersDefault"
    Private Const DelaunayEmittersSmoothingKey As String = "RMPref.MeshParams.SurfaceParams.Delaunay.EmittersSmoothing"
    Private Const DelaunayEmittersUserKey As String = "RMPref.MeshParams.SurfaceParams.Delaunay.EmittersUser"
    Private Const DelaunayH0Key As String = "RMPref.MeshParams.SurfaceParams.Delaunay.H0"
    Private Const DelaunayHMaxKey As String = "RMPref.MeshParams.SurfaceParams.Delaunay.H_max"
    Private Const DelaunayQKey As String = "RMPref.MeshParams.SurfaceParams.Delaunay.Q"
    Private Const DelaunayTypeKey As String = "RMPref.MeshParams.SurfaceParams.Delaunay.Type"
    Private Const FiniteElemsConversionCoeffKey As String = "RMPref.MeshParams.SurfaceParams.FiniteElems.ConversionCoeff"
    Private Const FiniteElemsForcingRatioKey As String = "RMPref.MeshParams.SurfaceParams.FiniteElems.ForcingRatio"
    Private Const FiniteElemsTypeKey As String = "RMPref.MeshParams.SurfaceParams.FiniteElems.Type"
    Private Const GenerationDivision1Key As String = "RMPref.MeshParams.SurfaceParams.Generation.Division1"
    Private Const GenerationDivision2Key As String = "RMPref.MeshParams.SurfaceParams.Generation.Division2"
    Private Const GenerationElementSizeKey As String = "RMPref.MeshParams.SurfaceParams.Generation.ElementSize"
    Private Const GenerationTypeKey As String = "RMPref.MeshParams.SurfaceParams.Generation.Type"
    Private Const MethodForcingRatioKey As String = "RMPref.MeshParams.SurfaceParams.Method.ForcingRatio"
    Private Const MethodImplementDegreeKey As String = "RMPref.MeshParams.SurfaceParams.Method.ImplementDegree"
    Private Const MethodMethodKey As String = "RMPref.MeshParams.SurfaceParams.Method.Method"
    ''' <summary>
    ''' Text parameters that hold the default material name for each Robot material type.
    ''' ApplyDefaultMaterial reads them back and keeps a value only if Robot accepts it.
    ''' </summary>
    Private Const MaterialAllKey As String = "RMPref.Materials.I_MT_ALL"
    Private Const MaterialAluminiumKey As String = "RMPref.Materials.I_MT_ALUMINIUM"
    Private Const MaterialConcreteKey As String = "RMPref.Materials.I_MT_CONCRETE"
    Private Const MaterialOtherKey As String = "RMPref.Materials.I_MT_OTHER"
    Private Const MaterialSteelKey As String = "RMPref.Materials.I_MT_STEEL"
    Private Const MaterialTimberKey As String = "RMPref.Materials.I_MT_TIMBER"
    ''' <summary>
    ''' Text parameters that hold the active code name for each Robot code type. They are written
    ''' from GetActiveCode and applied through SetActiveCode when the stored text differs and is not
    ''' blank.
    ''' </summary>
    Private Const CodeSteelStructuresKey As String = "RMPref.I_CT_STEEL_STRUCTURES"
    Private Const CodeSteelConnectionsKey As String = "RMPref.I_CT_STEEL_CONNECTIONS"
    Private Const CodeTimberStructuresKey As String = "RMPref.I_CT_TIMBER_STRUCTURES"
    Private Const CodeRcRealReinfKey As String = "RMPref.I_CT_RC_REAL_REINF"
    Private Const CodeRcTheoreticalReinfKey As String = "RMPref.I_CT_RC_THEORETICAL_REINF"
    Private Const CodeFoundationsDesignKey As String = "RMPref.I_CT_FOUNDATIONS_DESIGN"
    Private Const CodeSnowWindLoadsKey As String = "RMPref.I_CT_SNOW_WIND_LOADS"
    Private Const CodeSeismicLoadsKey As String = "RMPref.I_CT_SEISMIC_LOADS"
    Private Const CodeMovingLoadsKey As String = "RMPref.I_CT_MOVING_LOADS"
    Private Const CodeCombinationsKey As String = "RMPref.I_CT_CODE_COMBINATIONS"
    ''' <summary>
    ''' Holds the active sections list as one string joined with ";", in the format built by
    ''' GetActiveSectionsText and parsed by ApplyActiveSections.
    ''' </summary>
    Private Const SectionsActiveKey As String = "RMPref.SectionsActive"
    ''' <summary>
    ''' The unit keys are prefixes, not full names. The unit routines append "(index)" for indexes 1
    ''' to 17, so index 3 gives "RMPref.Units.Name(3)", "RMPref.Units.Precision(3)" and
    ''' "RMPref.Units.E(3)".
    ''' </summary>
    Private Const UnitsNameKey As String = "RMPref.Units.Name"
    Private Const UnitsPrecisionKey As String = "RMPref.Units.Precision"
    Private Const UnitsEKey As String = "RMPref.Units.E"
    ''' <summary>
    ''' Calculation-engine settings, copied one to one between RobotCalcEngine properties and
    ''' element parameters. Flags and method selectors are bound as Integer, and coefficients and
    ''' lengths as Number.
    ''' </summary>
    Private Const AutoFreezeResultsKey As String = "RMCalc.AutoFreezeResults"
    Private Const AutoGenerateModelKey As String = "RMCalc.AutoGenerateModel"
    Private Const AutoBarMergingKey As String = "RMCalc.AnalysisParams.AutoBarMerging"
    Private Const AutoVerificationKey As String = "RMCalc.AnalysisParams.AutoVerification"
    Private Const DscAlgorithmKey As String = "RMCalc.AnalysisParams.DSCAlgorithm"
    Private Const EquationSolvingMethodKey As String = "RMCalc.AnalysisParams.EquationSolvingMethod"
    Private Const FictitiousRigidityCoeffKey As String = "RMCalc.AnalysisParams.FictitiousRigidityCoeff"
    Private Const IgnoreWarningsKey As String = "RMCalc.AnalysisParams.IgnoreWarnings"
    Private Const AggregationLevelsCountKey As String = "RMCalc.AnalysisParams.IterativeParams.AggregationLevelsCount"
    Private Const AnalyseDiagonaleKey As String = "RMCalc.AnalysisParams.IterativeParams.AnalyseDiagonale"
    Private Const CalcKMatrixKey As String = "RMCalc.AnalysisParams.IterativeParams.CalcKMatrix"
    Private Const InternalIterationsCountKey As String = "RMCalc.AnalysisParams.IterativeParams.InternalIterationsCount"
    Private Const MemoryUsageKey As String = "RMCalc.AnalysisParams.IterativeParams.MemoryUsage"
    Private Const IterativeMethodKey As String = "RMCalc.AnalysisParams.IterativeParams.Method"
    Private Const MultilevelKey As String = "RMCalc.AnalysisParams.IterativeParams.Multilevel"
    Private Const PrediconditionerTypeKey As String = "RMCalc.AnalysisParams.IterativeParams.PrediconditionerType"
    Private Const IterativeToleranceKey As String = "RMCalc.AnalysisParams.IterativeParams.Tolerance"
    Private Const ModalParticipationCoeffKey As String = "RMCalc.AnalysisParams.ModalParticipationCoeff"
    Private Const SparseMethodKey As String = "RMCalc.AnalysisParams.SparseMParams.Method"
    Private Const AssemblingCaseKey As String = "RMCalc.GenerationParams.AssemblingCase"
    Private Const GenerateNodesBarsAndFiniteElemsKey As String = "RMCalc.GenerationParams.GenerateNodes_BarsAndFiniteElems"
    Private Const GenerateNodesDiagonalBarsKey As String = "RMCalc.GenerationParams.GenerateNodes_DiagonalBars"
    Private Const GenerateNodesVertHorizBarsKey As String = "RMCalc.GenerationParams.GenerateNodes_VertHorizBars"
    Private Const MaxElementLengthKey As String = "RMCalc.GenerationParams.MaxElementLength"
    Private Const NeglectedBarsKey As String = "RMCalc.GenerationParams.NeglectedBars"
    Private Const NeglectedGeoObjectsKey As String = "RMCalc.GenerationParams.NeglectedGeoObjects"
    Private Const ToleranceAutomaticKey As String = "RMCalc.GenerationParams.ToleranceAutomatic"
    Private Const ToleranceValueKey As String = "RMCalc.GenerationParams.ToleranceValue"
    Private Const UseStatusWindowKey As String = "RMCalc.UseStatusWindow"
    ''' <summary>
    ''' Project name of the open Robot project. It is written on export, and on import it is read
    ''' only into a local variable.
    ''' </summary>
    Private Const ProjectNameKey As String = "RMProject_Name"
    '
    Public Const RuidBarsKey As String = "RM_RUID_Bars"
    ''' <summary>
    ''' RUID tables are serialized into text parameters. The base keys receive freshly stored
    ''' tables. For load cases, combinations, loads, openings and curtain walls, the Copy routines
    ''' duplicate each base key into its Update key, and the matching Read routines load from the
    ''' Update key. Bars and objects are read straight from their base keys.
    ''' </summary>
    Public Const RuidObjectsKey As String = "RM_RUID_Objects"
    Public Const RuidLoadCasesKey As String = "RM_RUID_LoadCases"
    Public Const RuidLoadCombinationsKey As String = "RM_RUID_LoadCombinations"
    Public Const RuidLoadsKey As String = "RM_RUID_Loads"
    Public Const RuidOpeningsKey As String = "RM_RUID_Openings"
    Public Const RuidCurtainWallsKey As String = "RM_RUID_CurtainWalls"
    Public Const RuidUpdateLoadCasesKey As String = "RM_RUID_UpdateLoadCases"
    Public Const RuidUpdateLoadCombinationsKey As String = "RM_RUID_UpdateLoadCombinations"
    Public Const RuidUpdateLoadsKey As String = "RM_RUID_UpdateLoads"
    Public Const RuidUpdateOpeningsKey As String = "RM_RUID_UpdateOpenings"
    Public Const RuidUpdateCurtainWallsKey As String = "RM_RUID_UpdateCurtainWalls"
    Public Const LinkedFileNameKey As String = "RMLinkedFileName"
    Public Const R2ROriginOffsetKey As String = "RM_R2R_OriginOffset"
    Public Const LoadsKey As String = "RM_Loads"
    Public Const RsLoadsKey As String = "RM_RSLoads"
    Public Const SuperBarsKey As String = "RM_SuperBars"
    ''' <summary>
    ''' Uses the "RS_" prefix, unlike the "RM_" keys. CreateRsSuperBarsBinding creates it, and
    ''' LoadSuperBarsSetting falls back to it when the resolver string is empty.
    ''' </summary>
    Public Const RsSuperBarsKey As String = "RS_SuperBars"
    Public Const GroupsKey As String = "RM_Groups"
    ''' <summary>
    ''' Each label key is bound to its own category set in CreateProjectBindings, so object, bar and
    ''' node labels only appear on their own categories.
    ''' </summary>
    Public Const ObjectLabelsKey As String = "RMObject_Labels"
    Public Const BarLabelsKey As String = "RMBar_Labels"
    Public Const NodeLabelsKey As String = "RMNode_Labels"

    ''' <summary>
    ''' Creates five category sets from built-in category ids, then binds every preference, unit,
    ''' calculation, RUID, super-bar and label parameter as an instance parameter. The declared
    ''' ParameterType fixes the storage type that WriteParameterValue and ReadParameterValue later
    ''' switch on: Integer gives integer storage, Number gives double storage and Text gives string
    ''' storage. Changing a type here changes which conversion branch runs for that key.
    ''' </summary>
    Public Sub CreateProjectBindings()
        'Create category sets
        Dim rsts As CategorySet
        rsts = SectionLoader.RevitApplication.Create.NewCategorySet
        ' rsts holds one category and receives most project-wide parameters. Preferences, units,
        ' calculation settings and RUID tables all live on elements of this category.
        ExchangeBridge.RevitParameters.CreateCategorySet4IdValues(-2003101L, rsts)
        '
        Dim rsts1 As CategorySet
        rsts1 = SectionLoader.RevitApplication.Create.NewCategorySet
        ' The array has four slots, but the count passed is 3, so only the three assigned ids go
        ' into rsts1. rsts1 contains rsts's category plus the two categories used for object
        ' labels.
        Dim ids1(3) As Long
        ids1(0) = -2003101L
        ids1(1) = -2000011L
        ids1(2) = -2000032L
        ExchangeBridge.RevitParameters.CreateCategorySet4IdValues(ids1, 3, rsts1)
        '
        Dim rstsBars As CategorySet
        Dim ids3() As Long
        Dim rstsFoundation As CategorySet
        Dim ids4() As Long
        Dim rsts2 As CategorySet
        rsts2 = SectionLoader.RevitApplication.Create.NewCategorySet
        ' ids2, ids3 and ids4 each get three slots from the declaration or ReDim, and each call
        ' passes a count of 2. Only the two assigned ids are used per set.
        Dim ids2(2) As Long
        ids2(0) = -2000011L
        ids2(1) = -2000032L
        ExchangeBridge.RevitParameters.CreateCategorySet4IdValues(ids2, 2, rsts2)
        '
        rstsBars = SectionLoader.RevitApplication.Create.NewCategorySet
        ReDim ids3(2)
        ids3(0) = -2001330L
        ids3(1) = -2001320L
        ExchangeBridge.RevitParameters.CreateCategorySet4IdValues(ids3, 2, rstsBars)
        '
        rstsFoundation = SectionLoader.RevitApplication.Create.NewCategorySet
        ReDim ids4(2)
        ids4(0) = -2001300L
        ids4(1) = -2005301L
        ExchangeBridge.RevitParameters.CreateCategorySet4IdValues(ids4, 2, rstsFoundation)
        '
        'mesh preferences
        ExchangeBridge.RevitParameters.SetInstanceBinding(rsts1, MeshFlagKey, ParameterType.Integer)
        ExchangeBridge.RevitParameters.SetInstanceBinding(rsts1, MeshAutoAdjustKey, ParameterType.Integer)
        ExchangeBridge.RevitParameters.SetInstanceBinding(rsts1, MeshTypeKey, ParameterType.Integer)
        ExchangeBridge.RevitParameters.SetInstanceBinding(rsts1, "RMPref.MeshParams.SurfaceParams.Coons.ForcingRatio", ParameterType.Integer)
        ExchangeBridge.RevitParameters.SetInstanceBinding(rsts1, CoonsPanelDivisionTypeKey, ParameterType.Integer)
        ExchangeBridge.RevitParameters.SetInstanceBinding(rsts1, DelaunayEmittersDefaultKey, ParameterType.Integer)
        ExchangeBridge.RevitParameters.SetInstanceBinding(rsts1, DelaunayEmittersSmoothingKey, ParameterType.Integer)
        ExchangeBridge.RevitParameters.SetInstanceBinding(rsts1, "RMPref.MeshParams.SurfaceParams.Delaunay.EmittersUser", ParameterType.Integer)
        ExchangeBridge.RevitParameters.SetInstanceBinding(rsts1, "RMPref.MeshParams.SurfaceParams.Delaunay.H0", ParameterType.Number)
        ExchangeBridge.RevitParameters.SetInstanceBinding(rsts1, "RMPref.MeshParams.SurfaceParams.Delaunay.H_max", ParameterType.Number)
        ExchangeBridge.RevitParameters.SetInstanceBinding(rsts1, DelaunayQKey, ParameterType.Number)
        ExchangeBridge.RevitParameters.SetInstanceBinding(rsts1, DelaunayTypeKey, ParameterType.Integer)
        ExchangeBridge.RevitParameters.SetInstanceBinding(rsts1, FiniteElemsConversionCoeffKey, ParameterType.Number)
        ExchangeBridge.RevitParameters.SetInstanceBinding(rsts1, "RMPref.MeshParams.SurfaceParams.FiniteElems.ForcingRatio", ParameterType.Integer)
        ExchangeBridge.RevitParameters.SetInstanceBinding(rsts1, FiniteElemsTypeKey, ParameterType.Integer)
        ExchangeBridge.RevitParameters.SetInstanceBinding(rsts1, GenerationDivision1Key, ParameterType.Integer)
        ExchangeBridge.RevitParameters.SetInstanceBinding(rsts1, GenerationDivision2Key, ParameterType.Integer)
        ExchangeBridge.RevitParameters.SetInstanceBinding(rsts1, "RMPref.MeshParams.SurfaceParams.Generation.ElementSize", ParameterType.Number)
        ExchangeBridge.RevitParameters.SetInstanceBinding(rsts1, "RMPref.MeshParams.SurfaceParams.Generation.Type", ParameterType.Integer)
        ExchangeBridge.RevitParameters.SetInstanceBinding(rsts1, MethodForcingRatioKey, ParameterType.Integer)
        ExchangeBridge.RevitParameters.SetInstanceBinding(rsts1, "RMPref.MeshParams.SurfaceParams.Method.ImplementDegree", ParameterType.Integer)
        ExchangeBridge.RevitParameters.SetInstanceBinding(rsts1, MethodMethodKey, ParameterType.Integer)
        'materials and codes
        ExchangeBridge.RevitParameters.SetInstanceBinding(rsts, MaterialAllKey, ParameterType.Text)
        ExchangeBridge.RevitParameters.SetInstanceBinding(rsts, MaterialAluminiumKey, ParameterType.Text)
        ExchangeBridge.RevitParameters.SetInstanceBinding(rsts, "RMPref.Materials.I_MT_CONCRETE", ParameterType.Text)
        ExchangeBridge.RevitParameters.SetInstanceBinding(rsts, MaterialOtherKey, ParameterType.Text)
        ExchangeBridge.RevitParameters.SetInstanceBinding(rsts, MaterialSteelKey, ParameterType.Text)
        ExchangeBridge.RevitParameters.SetInstanceBinding(rsts, MaterialTimberKey, ParameterType.Text)
        ExchangeBridge.RevitParameters.SetInstanceBinding(rsts, CodeSteelStructuresKey, ParameterType.Text)
        ExchangeBridge.RevitParameters.SetInstanceBinding(rsts, CodeSteelConnectionsKey, ParameterType.Text)
        ExchangeBridge.RevitParameters.SetInstanceBinding(rsts, CodeTimberStructuresKey, ParameterType.Text)
        ExchangeBridge.RevitParameters.SetInstanceBinding(rsts, CodeRcRealReinfKey, ParameterType.Text)
        ExchangeBridge.RevitParameters.SetInstanceBinding(rsts, CodeRcTheoreticalReinfKey, ParameterType.Text)
        ExchangeBridge.RevitParameters.SetInstanceBinding(rsts, CodeFoundationsDesignKey, ParameterType.Text)
        ExchangeBridge.RevitParameters.SetInstanceBinding(rsts, CodeSnowWindLoadsKey, ParameterType.Text)
        ExchangeBridge.RevitParameters.SetInstanceBinding(rsts, CodeSeismicLoadsKey, ParameterType.Text)
        ExchangeBridge.RevitParameters.SetInstanceBinding(rsts, CodeMovingLoadsKey, ParameterType.Text)
        ExchangeBridge.RevitParameters.SetInstanceBinding(rsts, CodeCombinationsKey, ParameterType.Text)
        ExchangeBridge.RevitParameters.SetInstanceBinding(rsts, SectionsActiveKey, ParameterType.Text)
        'units
        CreateUnitBindings(rsts, 1)
        CreateUnitBindings(rsts, 2)
        CreateUnitBindings(rsts, 3)
        CreateUnitBindings(rsts, 4)
        CreateUnitBindings(rsts, 5)
        CreateUnitBindings(rsts, 6)
        CreateUnitBindings(rsts, 7)
        CreateUnitBindings(rsts, 8)
        CreateUnitBindings(rsts, 9)
        CreateUnitBindings(rsts, 10)
        CreateUnitBindings(rsts, 11)
        CreateUnitBindings(rsts, 12)
        CreateUnitBindings(rsts, 13)
        CreateUnitBindings(rsts, 14)
        CreateUnitBindings(rsts, 15)
        CreateUnitBindings(rsts, 16)
        CreateUnitBindings(rsts, 17)
        'calculation parameters
        ExchangeBridge.RevitParameters.SetInstanceBinding(rsts, AutoFreezeResultsKey, ParameterType.Integer)
        ExchangeBridge.RevitParameters.SetInstanceBinding(rsts, AutoGenerateModelKey, ParameterType.Integer)
        ExchangeBridge.RevitParameters.SetInstanceBinding(rsts, AutoBarMergingKey, ParameterType.Integer)
        ExchangeBridge.RevitParameters.SetInstanceBinding(rsts, AutoVerificationKey, ParameterType.Integer)
        ExchangeBridge.RevitParameters.SetInstanceBinding(rsts, DscAlgorithmKey, ParameterType.Integer)
        ExchangeBridge.RevitParameters.SetInstanceBinding(rsts, EquationSolvingMethodKey, ParameterType.Integer)
        ExchangeBridge.RevitParameters.SetInstanceBinding(rsts, FictitiousRigidityCoeffKey, ParameterType.Number)
        ExchangeBridge.RevitParameters.SetInstanceBinding(rsts, IgnoreWarningsKey, ParameterType.Integer)
        ExchangeBridge.RevitParameters.SetInstanceBinding(rsts, AggregationLevelsCountKey, ParameterType.Integer)
        ExchangeBridge.RevitParameters.SetInstanceBinding(rsts, AnalyseDiagonaleKey, ParameterType.Integer)
        ExchangeBridge.RevitParameters.SetInstanceBinding(rsts, "RMCalc.AnalysisParams.IterativeParams.CalcKMatrix", ParameterType.Integer)
        ExchangeBridge.RevitParameters.SetInstanceBinding(rsts, "RMCalc.AnalysisParams.IterativeParams.InternalIterationsCount", ParameterType.Integer)
        ExchangeBridge.RevitParameters.SetInstanceBinding(rsts, MemoryUsageKey, ParameterType.Integer)
        ExchangeBridge.RevitParameters.SetInstanceBinding(rsts, IterativeMethodKey, ParameterType.Integer)
        ExchangeBridge.RevitParameters.SetInstanceBinding(rsts, "RMCalc.AnalysisParams.IterativeParams.Multilevel", ParameterType.Integer)
        ExchangeBridge.RevitParameters.SetInstanceBinding(rsts, PrediconditionerTypeKey, ParameterType.Integer)
        ExchangeBridge.RevitParameters.SetInstanceBinding(rsts, IterativeToleranceKey, ParameterType.Number)
        ExchangeBridge.RevitParameters.SetInstanceBinding(rsts, ModalParticipationCoeffKey, ParameterType.Integer)
        ExchangeBridge.RevitParameters.SetInstanceBinding(rsts, SparseMethodKey, ParameterType.Integer)
        ExchangeBridge.RevitParameters.SetInstanceBinding(rsts, AssemblingCaseKey, ParameterType.Integer)
        ExchangeBridge.RevitParameters.SetInstanceBinding(rsts, "RMCalc.GenerationParams.GenerateNodes_BarsAndFiniteElems", ParameterType.Integer)
        ExchangeBridge.RevitParameters.SetInstanceBinding(rsts, GenerateNodesDiagonalBarsKey, ParameterType.Integer)
        ExchangeBridge.RevitParameters.SetInstanceBinding(rsts, GenerateNodesVertHorizBarsKey, ParameterType.Integer)
        ExchangeBridge.RevitParameters.SetInstanceBinding(rsts, MaxElementLengthKey, ParameterType.Number)
        ExchangeBridge.RevitParameters.SetInstanceBinding(rsts, "RMCalc.GenerationParams.NeglectedBars", ParameterType.Text)
        ExchangeBridge.RevitParameters.SetInstanceBinding(rsts, NeglectedGeoObjectsKey, ParameterType.Text)
        ExchangeBridge.RevitParameters.SetInstanceBinding(rsts, ToleranceAutomaticKey, ParameterType.Integer)
        ExchangeBridge.RevitParameters.SetInstanceBinding(rsts, "RMCalc.GenerationParams.ToleranceValue", ParameterType.Number)
        ExchangeBridge.RevitParameters.SetInstanceBinding(rsts, UseStatusWindowKey, ParameterType.Integer)
        ExchangeBridge.RevitParameters.SetInstanceBinding(rsts, ProjectNameKey, ParameterType.Text)
        ExchangeBridge.RevitParameters.SetInstanceBinding(rsts, LinkedFileNameKey, ParameterType.Text)
        'RM_R2R_OriginOffset XYZ
        ExchangeBridge.RevitParameters.SetInstanceBinding(rsts, R2ROriginOffsetKey, ParameterType.Text)
        '
        ExchangeBridge.RevitParameters.SetInstanceBinding(rsts, RuidBarsKey, ParameterType.Text)
        ExchangeBridge.RevitParameters.SetInstanceBinding(rsts, RuidObjectsKey, ParameterType.Text)
        '
        ExchangeBridge.RevitParameters.SetInstanceBinding(rsts, RuidLoadCasesKey, ParameterType.Text)
        ExchangeBridge.RevitParameters.SetInstanceBinding(rsts, RuidLoadCombinationsKey, ParameterType.Text)
        ExchangeBridge.RevitParameters.SetInstanceBinding(rsts, RuidLoadsKey, ParameterType.Text)
        ExchangeBridge.RevitParameters.SetInstanceBinding(rsts, RuidOpeningsKey, ParameterType.Text)
        ExchangeBridge.RevitParameters.SetInstanceBinding(rsts, RuidCurtainWallsKey, ParameterType.Text)
        ExchangeBridge.RevitParameters.SetInstanceBinding(rsts, RuidUpdateLoadCasesKey, ParameterType.Text)
        ExchangeBridge.RevitParameters.SetInstanceBinding(rsts, RuidUpdateLoadCombinationsKey, ParameterType.Text)
        ExchangeBridge.RevitParameters.SetInstanceBinding(rsts, RuidUpdateLoadsKey, ParameterType.Text)
        ExchangeBridge.RevitParameters.SetInstanceBinding(rsts, RuidUpdateOpeningsKey, ParameterType.Text)
        ExchangeBridge.RevitParameters.SetInstanceBinding(rsts, RuidUpdateCurtainWallsKey, ParameterType.Text)
        ExchangeBridge.RevitParameters.SetInstanceBinding(rsts, RsLoadsKey, ParameterType.Text)
        '
        ExchangeBridge.RevitParameters.SetInstanceBinding(rsts, SuperBarsKey, ParameterType.Text)
        ExchangeBridge.RevitParameters.SetInstanceBinding(rsts, GroupsKey, ParameterType.Text)
        'labels
        ExchangeBridge.RevitParameters.SetInstanceBinding(rsts2, ObjectLabelsKey, ParameterType.Text)
        ExchangeBridge.RevitParameters.SetInstanceBinding(rstsBars, BarLabelsKey, ParameterType.Text)
        ExchangeBridge.RevitParameters.SetInstanceBinding(rstsFoundation, NodeLabelsKey, ParameterType.Text)
    End Sub
    '
    Public Sub CreateUserReinforcementBindings()
        Dim rsts As CategorySet
        rsts = SectionLoader.RevitApplication.Create.NewCategorySet
        ExchangeBridge.RevitParameters.CreateCategorySet4IdValues(-2003101L, rsts)
        '
        ExchangeBridge.RevitParameters.SetInstanceBinding(rsts, "UOptReinforcement", ParameterType.Integer)
        ExchangeBridge.RevitParameters.SetInstanceBinding(rsts, "UOptConnections", ParameterType.Integer)
    End Sub
    '
    Public Sub CreateSuperBarsOptionBindings()
        Dim rsts As CategorySet
        rsts = SectionLoader.RevitApplication.Create.NewCategorySet
        ExchangeBridge.RevitParameters.CreateCategorySet4IdValues(-2003101L, rsts)
        '
        ExchangeBridge.RevitParameters.SetInstanceBinding(rsts, "SOptRevitBuild", ParameterType.Text)
        ExchangeBridge.RevitParameters.SetInstanceBinding(rsts, "SOptRevitName", ParameterType.Text)
        ExchangeBridge.RevitParameters.SetInstanceBinding(rsts, "SOptRevitNumber", ParameterType.Text)
        ExchangeBridge.RevitParameters.SetInstanceBinding(rsts, "SOptCorrection", ParameterType.Integer)
        ExchangeBridge.RevitParameters.SetInstanceBinding(rsts, "SOptSelection", ParameterType.Integer)
        ExchangeBridge.RevitParameters.SetInstanceBinding(rsts, "SOptMaterials", ParameterType.Integer)
        ExchangeBridge.RevitParameters.SetInstanceBinding(rsts, "SOptReleases", ParameterType.Integer)
        ExchangeBridge.RevitParameters.SetInstanceBinding(rsts, "SOptReleasesCnv", ParameterType.Integer)
        ExchangeBridge.RevitParameters.SetInstanceBinding(rsts, "SOptOffsets", ParameterType.Integer)
        ExchangeBridge.RevitParameters.SetInstanceBinding(rsts, "SOptViews", ParameterType.Integer)
        ExchangeBridge.RevitParameters.SetInstanceBinding(rsts, "SOptDeadLoadCase", ParameterType.Integer)
        ExchangeBridge.RevitParameters.SetInstanceBinding(rsts, "SOptCurtainWalls", ParameterType.Integer)
    End Sub
    '
    Public Sub CreateUserSelectionBindings()
        Dim rsts As CategorySet
        rsts = SectionLoader.RevitApplication.Create.NewCategorySet
        ExchangeBridge.RevitParameters.CreateCategorySet4IdValues(-2003101L, rsts)
        '
        ExchangeBridge.RevitParameters.SetInstanceBinding(rsts, "UOptSelection", ParameterType.Integer)
        ExchangeBridge.RevitParameters.SetInstanceBinding(rsts, "UOptShowModified", ParameterType.Integer)
        ExchangeBridge.RevitParameters.SetInstanceBinding(rsts, "UOptReactions", ParameterType.Integer)
        ExchangeBridge.RevitParameters.SetInstanceBinding(rsts, "UOptTheoreticalReinforcement", ParameterType.Integer)
    End Sub
    '
    Public Sub CreateRuidBindings()
        Dim rsts As CategorySet
        rsts = SectionLoader.RevitApplication.Create.NewCategorySet
        ExchangeBridge.RevitParameters.CreateCategorySet4IdValues(-2003101L, rsts)
        '
        ExchangeBridge.RevitParameters.SetInstanceBinding(rsts, RuidBarsKey, ParameterType.Text)
        ExchangeBridge.RevitParameters.SetInstanceBinding(rsts, RuidObjectsKey, ParameterType.Text)
        '
        ExchangeBridge.RevitParameters.SetInstanceBinding(rsts, RuidLoadCasesKey, ParameterType.Text)
        ExchangeBridge.RevitParameters.SetInstanceBinding(rsts, RuidLoadCombinationsKey, ParameterType.Text)
        ExchangeBridge.RevitParameters.SetInstanceBinding(rsts, RuidLoadsKey, ParameterType.Text)
        ExchangeBridge.RevitParameters.SetInstanceBinding(rsts, RuidOpeningsKey, ParameterType.Text)
        ExchangeBridge.RevitParameters.SetInstanceBinding(rsts, RuidCurtainWallsKey, ParameterType.Text)
        ExchangeBridge.RevitParameters.SetInstanceBinding(rsts, RuidUpdateLoadCasesKey, ParameterType.Text)
        ExchangeBridge.RevitParameters.SetInstanceBinding(rsts, RuidUpdateLoadCombinationsKey, ParameterType.Text)
        ExchangeBridge.RevitParameters.SetInstanceBinding(rsts, RuidUpdateLoadsKey, ParameterType.Text)
        ExchangeBridge.RevitParameters.SetInstanceBinding(rsts, RuidUpdateOpeningsKey, ParameterType.Text)
        ExchangeBridge.RevitParameters.SetInstanceBinding(rsts, RuidUpdateCurtainWallsKey, ParameterType.Text)
    End Sub
    '
    Public Sub CreateRsSuperBarsBinding()
        Dim rsts As CategorySet
        rsts = SectionLoader.RevitApplication.Create.NewCategorySet
        ExchangeBridge.RevitParameters.CreateCategorySet4IdValues(-2003101L, rsts)
        '
        ExchangeBridge.RevitParameters.SetInstanceBinding(rsts, "RS_SuperBars", ParameterType.Text)
    End Sub
    '
    Public Sub WriteProjectPreferencesToElement(ByVal Element As Element)
        Dim pp As RobotProjectPreferences
        If Element Is Nothing Then
            Exit Sub
        End If
        If ExchangeBridge.RobotApp Is Nothing Then
            Exit Sub
        End If
        pp = ExchangeBridge.ProjectPreferences
        Dim calcEngine As RobotCalcEngine
        calcEngine = ExchangeBridge.RobotApp.Project.CalcEngine
        '
        WriteParameterValue(MeshAutoAdjustKey, pp.MeshAutoAdjust, Element)
        ' Mesh values are written only when MeshParams exists. Material, code, section, unit and
        ' calculation values are written regardless.
        If Not pp.MeshParams Is Nothing Then
            WriteParameterValue(MeshFlagKey, pp.MeshParams.Flag, Element)
            WriteParameterValue(MeshTypeKey, pp.MeshParams.MeshType, Element)
            WriteParameterValue(CoonsForcingRatioKey, pp.MeshParams.SurfaceParams.Coons.ForcingRatio, Element)
            WriteParameterValue(CoonsPanelDivisionTypeKey, pp.MeshParams.SurfaceParams.Coons.PanelDivisionType, Element)

            WriteParameterValue(DelaunayEmittersDefaultKey, pp.MeshParams.SurfaceParams.Delaunay.EmittersDefault, Element)
            WriteParameterValue(DelaunayEmittersSmoothingKey, pp.MeshParams.SurfaceParams.Delaunay.EmittersSmoothing, Element)
            WriteParameterValue(DelaunayEmittersUserKey, pp.MeshParams.SurfaceParams.Delaunay.EmittersUser, Element)
            WriteParameterValue(DelaunayH0Key, pp.MeshParams.SurfaceParams.Delaunay.H0, Element)
            WriteParameterValue(DelaunayHMaxKey, pp.MeshParams.SurfaceParams.Delaunay.H_max, Element)
            WriteParameterValue(DelaunayQKey, pp.MeshParams.SurfaceParams.Delaunay.Q, Element)
            WriteParameterValue(DelaunayTypeKey, pp.MeshParams.SurfaceParams.Delaunay.Type, Element)

            WriteParameterValue(FiniteElemsConversionCoeffKey, pp.MeshParams.SurfaceParams.FiniteElems.ConversionCoeff, Element)
            WriteParameterValue(FiniteElemsForcingRatioKey, pp.MeshParams.SurfaceParams.FiniteElems.ForcingRatio, Element)
            WriteParameterValue(FiniteElemsTypeKey, pp.MeshParams.SurfaceParams.FiniteElems.Type, Element)

            WriteParameterValue(GenerationDivision1Key, pp.MeshParams.SurfaceParams.Generation.Division1, Element)
            WriteParameterValue(GenerationDivision2Key, pp.MeshParams.SurfaceParams.Generation.Division2, Element)
            WriteParameterValue(GenerationElementSizeKey, pp.MeshParams.SurfaceParams.Generation.ElementSize, Element)
            WriteParameterValue(GenerationTypeKey, pp.MeshParams.SurfaceParams.Generation.Type, Element)

            WriteParameterValue(MethodForcingRatioKey, pp.MeshParams.SurfaceParams.Method.ForcingRatio, Element)
            WriteParameterValue(MethodImplementDegreeKey, pp.MeshParams.SurfaceParams.Method.ImplementDegree, Element)
            WriteParameterValue(MethodMethodKey, pp.MeshParams.SurfaceParams.Method.Method, Element)
        End If
        '
        Dim prefsValue As String
        ' Each material default is fetched by its Robot enum and stored under the matching key.
        ' Material keys and enum values must stay paired, because ReadPreferencesFromElement
        ' applies them back through the same pairs.
        prefsValue = ExchangeBridge.ProjectPreferences.Materials.GetDefault(IRobotMaterialType.I_MT_ALL)
        WriteParameterValue(MaterialAllKey, prefsValue, Element)
        prefsValue = ExchangeBridge.ProjectPreferences.Materials.GetDefault(IRobotMaterialType.I_MT_ALUMINIUM)
        WriteParameterValue(MaterialAluminiumKey, prefsValue, Element)
        prefsValue = ExchangeBridge.ProjectPreferences.Materials.GetDefault(IRobotMaterialType.I_MT_CONCRETE)
        WriteParameterValue(MaterialConcreteKey, prefsValue, Element)
        prefsValue = ExchangeBridge.ProjectPreferences.Materials.GetDefault(IRobotMaterialType.I_MT_OTHER)
        WriteParameterValue(MaterialOtherKey, prefsValue, Element)
        prefsValue = ExchangeBridge.ProjectPreferences.Materials.GetDefault(IRobotMaterialType.I_MT_STEEL)
        WriteParameterValue(MaterialSteelKey, prefsValue, Element)
        prefsValue = ExchangeBridge.ProjectPreferences.Materials.GetDefault(IRobotMaterialType.I_MT_TIMBER)
        WriteParameterValue(MaterialTimberKey, prefsValue, Element)
        prefsValue = ExchangeBridge.ProjectPreferences.GetActiveCode(IRobotCodeType.I_CT_STEEL_STRUCTURES)
        WriteParameterValue(CodeSteelStructuresKey, prefsValue, Element)
        prefsValue = ExchangeBridge.ProjectPreferences.GetActiveCode(IRobotCodeType.I_CT_STEEL_CONNECTIONS)
        WriteParameterValue(CodeSteelConnectionsKey, prefsValue, Element)
        prefsValue = ExchangeBridge.ProjectPreferences.GetActiveCode(IRobotCodeType.I_CT_TIMBER_STRUCTURES)
        WriteParameterValue(CodeTimberStructuresKey, prefsValue, Element)
        prefsValue = ExchangeBridge.ProjectPreferences.GetActiveCode(IRobotCodeType.I_CT_RC_REAL_REINF)
        WriteParameterValue(CodeRcRealReinfKey, prefsValue, Element)
        prefsValue = ExchangeBridge.ProjectPreferences.GetActiveCode(IRobotCodeType.I_CT_RC_THEORETICAL_REINF)
        WriteParameterValue(CodeRcTheoreticalReinfKey, prefsValue, Element)
        prefsValue = ExchangeBridge.ProjectPreferences.GetActiveCode(IRobotCodeType.I_CT_FOUNDATIONS_DESIGN)
        WriteParameterValue(CodeFoundationsDesignKey, prefsValue, Element)
        prefsValue = ExchangeBridge.ProjectPreferences.GetActiveCode(IRobotCodeType.I_CT_SNOW_WIND_LOADS)
        WriteParameterValue(CodeSnowWindLoadsKey, prefsValue, Element)
        prefsValue = ExchangeBridge.ProjectPreferences.GetActiveCode(IRobotCodeType.I_CT_SEISMIC_LOADS)
        WriteParameterValue(CodeSeismicLoadsKey, prefsValue, Element)
        prefsValue = ExchangeBridge.ProjectPreferences.GetActiveCode(IRobotCodeType.I_CT_MOVING_LOADS)
        WriteParameterValue(CodeMovingLoadsKey, prefsValue, Element)
        prefsValue = ExchangeBridge.ProjectPreferences.GetActiveCode(IRobotCodeType.I_CT_CODE_COMBINATIONS)
        WriteParameterValue(CodeCombinationsKey, prefsValue, Element)
        ' The active sections are written as one joined string, then the 17 unit records, each as
        ' a name, precision and E parameter.
        WriteActiveSectionsToElement(Element)
        WriteUnitParameters(1, Element)
        WriteUnitParameters(2, Element)
        WriteUnitParameters(3, Element)
        WriteUnitParameters(4, Element)
        WriteUnitParameters(5, Element)
        WriteUnitParameters(6, Element)
        WriteUnitParameters(7, Element)
        WriteUnitParameters(8, Element)
        WriteUnitParameters(9, Element)
        WriteUnitParameters(10, Element)
        WriteUnitParameters(11, Element)
        WriteUnitParameters(12, Element)
        WriteUnitParameters(13, Element)
        WriteUnitParameters(14, Element)
        WriteUnitParameters(15, Element)
        WriteUnitParameters(16, Element)
        WriteUnitParameters(17, Element)
        ' Boolean and enum values from the calculation engine are passed as Object.
        ' WriteParameterValue converts them to match the parameter's storage, for example
        ' CInt(True) gives -1 on an Integer parameter.
        WriteParameterValue(AutoFreezeResultsKey, calcEngine.AutoFreezeResults, Element)
        WriteParameterValue(AutoGenerateModelKey, calcEngine.AutoGenerateModel, Element)

        WriteParameterValue(AutoBarMergingKey, calcEngine.AnalysisParams.AutoBarMerging, Element)
        WriteParameterValue(AutoVerificationKey, calcEngine.AnalysisParams.AutoVerification, Element)
        WriteParameterValue(DscAlgorithmKey, calcEngine.AnalysisParams.DSCAlgorithm, Element)
        WriteParameterValue(EquationSolvingMethodKey, calcEngine.AnalysisParams.EquationSolvingMethod, Element)
        WriteParameterValue(FictitiousRigidityCoeffKey, calcEngine.AnalysisParams.FictitiousRigidityCoeff, Element)
        WriteParameterValue(IgnoreWarningsKey, calcEngine.AnalysisParams.IgnoreWarnings, Element)
        '
        WriteParameterValue(AggregationLevelsCountKey, calcEngine.AnalysisParams.IterativeParams.AggregationLevelsCount, Element)
        WriteParameterValue(AnalyseDiagonaleKey, calcEngine.AnalysisParams.IterativeParams.AnalyseDiagonale, Element)
        WriteParameterValue(CalcKMatrixKey, calcEngine.AnalysisParams.IterativeParams.CalcKMatrix, Element)
        WriteParameterValue(InternalIterationsCountKey, calcEngine.AnalysisParams.IterativeParams.InternalIterationsCount, Element)
        WriteParameterValue(MemoryUsageKey, calcEngine.AnalysisParams.IterativeParams.MemoryUsage, Element)
        WriteParameterValue(IterativeMethodKey, calcEngine.AnalysisParams.IterativeParams.Method, Element)
        WriteParameterValue(MultilevelKey, calcEngine.AnalysisParams.IterativeParams.Multilevel, Element)
        WriteParameterValue(PrediconditionerTypeKey, calcEngine.AnalysisParams.IterativeParams.PrediconditionerType, Element)
        WriteParameterValue(IterativeToleranceKey, calcEngine.AnalysisParams.IterativeParams.Tolerance, Element)
        WriteParameterValue(ModalParticipationCoeffKey, calcEngine.AnalysisParams.ModalParticipationCoeff, Element)
        '
        WriteParameterValue(SparseMethodKey, calcEngine.AnalysisParams.SparseMParams.Method, Element)
        '
        WriteParameterValue(AssemblingCaseKey, calcEngine.GenerationParams.AssemblingCase, Element)
        WriteParameterValue(GenerateNodesBarsAndFiniteElemsKey, calcEngine.GenerationParams.GenerateNodes_BarsAndFiniteElems, Element)
        WriteParameterValue(GenerateNodesDiagonalBarsKey, calcEngine.GenerationParams.GenerateNodes_DiagonalBars, Element)
        WriteParameterValue(GenerateNodesVertHorizBarsKey, calcEngine.GenerationParams.GenerateNodes_VertHorizBars, Element)
        WriteParameterValue(MaxElementLengthKey, calcEngine.GenerationParams.MaxElementLength, Element)
        WriteParameterValue(NeglectedBarsKey, calcEngine.GenerationParams.NeglectedBars, Element)
        WriteParameterValue(NeglectedGeoObjectsKey, calcEngine.GenerationParams.NeglectedGeoObjects, Element)
        WriteParameterValue(ToleranceAutomaticKey, calcEngine.GenerationParams.ToleranceAutomatic, Element)
        WriteParameterValue(ToleranceValueKey, calcEngine.GenerationParams.ToleranceValue, Element)

        WriteParameterValue(UseStatusWindowKey, calcEngine.UseStatusWindow, Element)
        '
        WriteParameterValue(ProjectNameKey, ExchangeBridge.RobotApp.Project.Name, Element)
    End Sub
    '
    Public Sub SaveSuperBarsToProject()
        Dim buffer As String = Nothing
        ExchangeBridge.RobotSuperBars.Store(buffer)
        WriteParameterValue(SuperBarsKey, buffer, SectionLoader.SelectedElement)
    End Sub
    '
    Public Sub SaveSuperBarsSetting()
        Dim buffer As String = Nothing
        ExchangeBridge.RevitSuperBars.Store(buffer)
        ExchangeBridge.ElementIdResolver.SetStringParam("Revit Super Bars", buffer)
    End Sub
    '
    Public Sub WriteRobotRuids(ByVal rs As REX.DRevit2Robot.clRobotRUIDs, ByVal name As String)
        Dim buffer As String = Nothing
        rs.Store(buffer)
        WriteParameterValue(name, buffer, SectionLoader.SelectedElement)
    End Sub

    Public Sub WriteRobotElemRuids(ByVal rs As REX.DRevit2Robot.clRobotElemRUIDs, ByVal name As String)
        Dim buffer As String = Nothing
        rs.Store(buffer)
        WriteParameterValue(name, buffer, SectionLoader.SelectedElement)
    End Sub
    '
    Public Sub CopyParameterValue(ByVal s As String, ByVal name As String)
        Dim buffer As String = Nothing
        ReadParameterValue(s, buffer, SectionLoader.SelectedElement)
        WriteParameterValue(name, buffer, SectionLoader.SelectedElement)
    End Sub
    '
    Public Sub WriteRuidParameters()
        WriteRobotRuids(ExchangeBridge.BarIds, RuidBarsKey)
        WriteRobotRuids(ExchangeBridge.BarRuids, RuidObjectsKey)
    End Sub
    '
    Public Sub WriteElemRuidParameters()
        ' Node RUIDs are stored under the load-case key and combination RUIDs under the
        ' load-combination key. ReadElemRuidParameters loads these same collections from the
        ' Update keys.
        WriteRobotElemRuids(ExchangeBridge.ElemNodeRuids, RuidLoadCasesKey)
        WriteRobotElemRuids(ExchangeBridge.ElemCombinationRuids, RuidLoadCombinationsKey)
    End Sub
    '
    Public Sub WriteLoadRuidParameter()
        WriteRobotRuids(ExchangeBridge.ObjectRuids, RuidLoadsKey)
    End Sub
    '
    Public Sub WriteOpeningRuidParameter()
        WriteRobotRuids(ExchangeBridge.RobotUids, RuidOpeningsKey)
    End Sub
    '
    Public Sub WriteCurtainWallRuidParameter()
        WriteRobotRuids(ExchangeBridge.RuidsB, RuidCurtainWallsKey)
    End Sub
    '
    Public Sub CopyRuidParameters()
        CopyParameterValue(RuidLoadCasesKey, RuidUpdateLoadCasesKey)
        CopyParameterValue(RuidLoadCombinationsKey, RuidUpdateLoadCombinationsKey)
    End Sub
    '
    Public Sub CopyLoadRuidParameter()
        CopyParameterValue(RuidLoadsKey, RuidUpdateLoadsKey)
    End Sub
    '
    Public Sub CopyOpeningRuidParameter()
        CopyParameterValue(RuidOpeningsKey, RuidUpdateOpeningsKey)
    End Sub
    '
    Public Sub CopyCurtainWallRuidParameter()
        CopyParameterValue(RuidCurtainWallsKey, RuidUpdateCurtainWallsKey)
    End Sub
    '
    Public Sub ClearLoadRuids()
        ExchangeBridge.ObjectRuids.Clear()
    End Sub
    '
    Public Sub ClearOpeningRuids()
        ExchangeBridge.RobotUids.Clear()
    End Sub
    '
    Public Sub ClearCurtainWallRuids()
        ExchangeBridge.RuidsB.Clear()
    End Sub
    '
    Public Sub WriteRsLoadsParameter()
        Dim buffer As String = Nothing
        ExchangeBridge.Loads.Store(buffer)
        WriteParameterValue(RsLoadsKey, buffer, SectionLoader.SelectedElement)
    End Sub
    '
    Private Sub ApplyDefaultMaterial(ByVal Element As Element, ByVal enumValue As IRobotMaterialType, ByVal prefsName As String)
        Dim buffer As String
        Dim result As String
        Dim materialDefault As String
        materialDefault = ExchangeBridge.ProjectPreferences.Materials.GetDefault(enumValue)
        buffer = materialDefault
        ' The buffer starts as the current default, so a missing parameter leaves it equal and
        ' nothing is applied.
        ReadParameterValue(prefsName, buffer, Element)
        ' Blank or whitespace-only stored values are ignored. Because of Option Compare Text, a
        ' stored value that differs only in case from the current default is also ignored.
        If (materialDefault <> buffer) And (Trim(buffer) <> "") Then
            ExchangeBridge.ProjectPreferences.Materials.SetDefault(enumValue, buffer)
            result = ExchangeBridge.ProjectPreferences.Materials.GetDefault(enumValue)
            If buffer <> result Then
                ExchangeBridge.ProjectPreferences.Materials.SetDefault(enumValue, materialDefault)
            End If
        End If
    End Sub
    '
    Public Sub ReadPreferencesFromElement(ByVal Element As Element)
        Dim pp As RobotProjectPreferences
        If Element Is Nothing Then
            Exit Sub
        End If
        If ExchangeBridge.RobotApp Is Nothing Then
            Exit Sub
        End If
        pp = ExchangeBridge.ProjectPreferences
        '
        Dim opr As Autodesk.Revit.DB.Parameter
        ' MeshFlag serves as the marker for bound preference parameters. Without it, only the mesh
        ' step fallback in the Else branch runs.
        opr = ExchangeBridge.RevitParameters.GetParameterByDefinitionName(Element, MeshFlagKey)
        Dim calcEngine As RobotCalcEngine
        Dim buffer As String
        Dim buffer1 As String
        Dim meshStep As Double
        If Not opr Is Nothing Then
            Dim preferencesValue As Object
            calcEngine = ExchangeBridge.RobotApp.Project.CalcEngine
            '
            preferencesValue = ExchangeBridge.ProjectPreferences.MeshParams.Flag
            ReadParameterValue(MeshFlagKey, preferencesValue, Element)
            ' Robot properties are passed directly to the ByRef Object parameter. VB copies each
            ' property into a temporary and assigns it back through the setter after the call, so
            ' the property receives the stored value converted to its own type.
            ReadParameterValue(MeshAutoAdjustKey, ExchangeBridge.ProjectPreferences.MeshAutoAdjust, Element)
            ReadParameterValue(MeshTypeKey, pp.MeshParams.MeshType, Element)
            ReadParameterValue(CoonsForcingRatioKey, pp.MeshParams.SurfaceParams.Coons.ForcingRatio, Element)
            ReadParameterValue(CoonsPanelDivisionTypeKey, pp.MeshParams.SurfaceParams.Coons.PanelDivisionType, Element)
            ReadParameterValue(DelaunayEmittersDefaultKey, pp.MeshParams.SurfaceParams.Delaunay.EmittersDefault, Element)
            ReadParameterValue(DelaunayEmittersSmoothingKey, pp.MeshParams.SurfaceParams.Delaunay.EmittersSmoothing, Element)
            ReadParameterValue(DelaunayEmittersUserKey, pp.MeshParams.SurfaceParams.Delaunay.EmittersUser, Element)
            ReadParameterValue(DelaunayH0Key, pp.MeshParams.SurfaceParams.Delaunay.H0, Element)
            ReadParameterValue(DelaunayHMaxKey, pp.MeshParams.SurfaceParams.Delaunay.H_max, Element)
            ReadParameterValue(DelaunayQKey, pp.MeshParams.SurfaceParams.Delaunay.Q, Element)
            ReadParameterValue(DelaunayTypeKey, pp.MeshParams.SurfaceParams.Delaunay.Type, Element)
            ReadParameterValue(FiniteElemsConversionCoeffKey, pp.MeshParams.SurfaceParams.FiniteElems.ConversionCoeff, Element)
            ReadParameterValue(FiniteElemsForcingRatioKey, pp.MeshParams.SurfaceParams.FiniteElems.ForcingRatio, Element)
            ReadParameterValue(FiniteElemsTypeKey, pp.MeshParams.SurfaceParams.FiniteElems.Type, Element)
            ReadParameterValue(GenerationDivision1Key, pp.MeshParams.SurfaceParams.Generation.Division1, Element)
            ReadParameterValue(GenerationDivision2Key, pp.MeshParams.SurfaceParams.Generation.Division2, Element)
            ReadParameterValue(GenerationElementSizeKey, pp.MeshParams.SurfaceParams.Generation.ElementSize, Element)
            ReadParameterValue(GenerationTypeKey, pp.MeshParams.SurfaceParams.Generation.Type, Element)
            ReadParameterValue(MethodForcingRatioKey, pp.MeshParams.SurfaceParams.Method.ForcingRatio, Element)
            ReadParameterValue(MethodImplementDegreeKey, pp.MeshParams.SurfaceParams.Method.ImplementDegree, Element)
            ReadParameterValue(MethodMethodKey, pp.MeshParams.SurfaceParams.Method.Method, Element)
            '
            ApplyDefaultMaterial(Element, IRobotMaterialType.I_MT_ALL, MaterialAllKey)
            ApplyDefaultMaterial(Element, IRobotMaterialType.I_MT_ALUMINIUM, MaterialAluminiumKey)
            ApplyDefaultMaterial(Element, IRobotMaterialType.I_MT_CONCRETE, MaterialConcreteKey)
            ApplyDefaultMaterial(Element, IRobotMaterialType.I_MT_OTHER, MaterialOtherKey)
            ApplyDefaultMaterial(Element, IRobotMaterialType.I_MT_STEEL, MaterialSteelKey)
            ApplyDefaultMaterial(Element, IRobotMaterialType.I_MT_TIMBER, MaterialTimberKey)
            ' Each code follows the same pattern. The current code seeds buffer1, the stored text
            ' overwrites it if present, and SetActiveCode runs only when the result differs
            ' (case-insensitively) and is not blank.
            buffer = ExchangeBridge.ProjectPreferences.GetActiveCode(IRobotCodeType.I_CT_STEEL_STRUCTURES)
            buffer1 = buffer
            ReadParameterValue(CodeSteelStructuresKey, buffer1, Element)
            If (buffer <> buffer1) And (Trim(buffer1) <> "") Then
                ExchangeBridge.ProjectPreferences.SetActiveCode(IRobotCodeType.I_CT_STEEL_STRUCTURES, buffer1)
            End If
            buffer = ExchangeBridge.ProjectPreferences.GetActiveCode(IRobotCodeType.I_CT_STEEL_CONNECTIONS)
            buffer1 = buffer
            ReadParameterValue(CodeSteelConnectionsKey, buffer1, Element)
            If (buffer <> buffer1) And (Trim(buffer1) <> "") Then
                ExchangeBridge.ProjectPreferences.SetActiveCode(IRobotCodeType.I_CT_STEEL_CONNECTIONS, buffer1)
            End If
            buffer = ExchangeBridge.ProjectPreferences.GetActiveCode(IRobotCodeType.I_CT_TIMBER_STRUCTURES)
            buffer1 = buffer
            ReadParameterValue(CodeTimberStructuresKey, buffer1, Element)
            If (buffer <> buffer1) And (Trim(buffer1) <> "") Then
                ExchangeBridge.ProjectPreferences.SetActiveCode(IRobotCodeType.I_CT_TIMBER_STRUCTURES, buffer1)
            End If
            buffer = ExchangeBridge.ProjectPreferences.GetActiveCode(IRobotCodeType.I_CT_RC_REAL_REINF)
            buffer1 = buffer
            ReadParameterValue(CodeRcRealReinfKey, buffer1, Element)
            If (buffer <> buffer1) And (Trim(buffer1) <> "") Then
                ExchangeBridge.ProjectPreferences.SetActiveCode(IRobotCodeType.I_CT_RC_REAL_REINF, buffer1)
            End If
            buffer = ExchangeBridge.ProjectPreferences.GetActiveCode(IRobotCodeType.I_CT_RC_THEORETICAL_REINF)
            buffer1 = buffer
            ReadParameterValue(CodeRcTheoreticalReinfKey, buffer1, Element)
            If (buffer <> buffer1) And (Trim(buffer1) <> "") Then
                ExchangeBridge.ProjectPreferences.SetActiveCode(IRobotCodeType.I_CT_RC_THEORETICAL_REINF, buffer1)
            End If
            buffer = ExchangeBridge.ProjectPreferences.GetActiveCode(IRobotCodeType.I_CT_FOUNDATIONS_DESIGN)
            buffer1 = buffer
            ReadParameterValue(CodeFoundationsDesignKey, buffer1, Element)
            If (buffer <> buffer1) And (Trim(buffer1) <> "") Then
                ExchangeBridge.ProjectPreferences.SetActiveCode(IRobotCodeType.I_CT_FOUNDATIONS_DESIGN, buffer1)
            End If
            buffer = ExchangeBridge.ProjectPreferences.GetActiveCode(IRobotCodeType.I_CT_SNOW_WIND_LOADS)
            buffer1 = buffer
            ReadParameterValue(CodeSnowWindLoadsKey, buffer1, Element)
            If (buffer <> buffer1) And (Trim(buffer1) <> "") Then
                ExchangeBridge.ProjectPreferences.SetActiveCode(IRobotCodeType.I_CT_SNOW_WIND_LOADS, buffer1)
            End If
            buffer = ExchangeBridge.ProjectPreferences.GetActiveCode(IRobotCodeType.I_CT_SEISMIC_LOADS)
            buffer1 = buffer
            ReadParameterValue(CodeSeismicLoadsKey, buffer1, Element)
            If (buffer <> buffer1) And (Trim(buffer1) <> "") Then
                ExchangeBridge.ProjectPreferences.SetActiveCode(IRobotCodeType.I_CT_SEISMIC_LOADS, buffer1)
            End If
            buffer = ExchangeBridge.ProjectPreferences.GetActiveCode(IRobotCodeType.I_CT_MOVING_LOADS)
            buffer1 = buffer
            ReadParameterValue(CodeMovingLoadsKey, buffer1, Element)
            If (buffer <> buffer1) And (Trim(buffer1) <> "") Then
                ExchangeBridge.ProjectPreferences.SetActiveCode(IRobotCodeType.I_CT_MOVING_LOADS, buffer1)
            End If
            buffer = ExchangeBridge.ProjectPreferences.GetActiveCode(IRobotCodeType.I_CT_CODE_COMBINATIONS)
            buffer1 = buffer
            ReadParameterValue(CodeCombinationsKey, buffer1, Element)
            If (buffer <> buffer1) And (Trim(buffer1) <> "") Then
                ExchangeBridge.ProjectPreferences.SetActiveCode(IRobotCodeType.I_CT_CODE_COMBINATIONS, buffer1)
            End If
            ' The joined text is compared first. ApplyActiveSections rereads the parameter itself
            ' and only adds names, so sections already active in Robot stay active.
            buffer = GetActiveSectionsText()
            buffer1 = buffer
            ReadParameterValue(SectionsActiveKey, buffer1, Element)
            If (buffer <> buffer1) And (Trim(buffer1) <> "") Then
                ApplyActiveSections(Element)
            End If
            ' Units 1 to 17 are applied one at a time, and Units.Refresh is called only after all
            ' of them have been set.
            ApplyUnitParameters(1, Element)
            ApplyUnitParameters(2, Element)
            ApplyUnitParameters(3, Element)
            ApplyUnitParameters(4, Element)
            ApplyUnitParameters(5, Element)
            ApplyUnitParameters(6, Element)
            ApplyUnitParameters(7, Element)
            ApplyUnitParameters(8, Element)
            ApplyUnitParameters(9, Element)
            ApplyUnitParameters(10, Element)
            ApplyUnitParameters(11, Element)
            ApplyUnitParameters(12, Element)
            ApplyUnitParameters(13, Element)
            ApplyUnitParameters(14, Element)
            ApplyUnitParameters(15, Element)
            ApplyUnitParameters(16, Element)
            ApplyUnitParameters(17, Element)
            ExchangeBridge.ProjectPreferences.Units.Refresh()
            ' Calculation settings are applied directly through property copy-back, with no
            ' comparison or validation here.
            ReadParameterValue(AutoFreezeResultsKey, calcEngine.AutoFreezeResults, Element)
            ReadParameterValue(AutoGenerateModelKey, calcEngine.AutoGenerateModel, Element)
            ReadParameterValue(AutoBarMergingKey, calcEngine.AnalysisParams.AutoBarMerging, Element)
            ReadParameterValue(AutoVerificationKey, calcEngine.AnalysisParams.AutoVerification, Element)
            ReadParameterValue(DscAlgorithmKey, calcEngine.AnalysisParams.DSCAlgorithm, Element)
            ReadParameterValue(EquationSolvingMethodKey, calcEngine.AnalysisParams.EquationSolvingMethod, Element)
            ReadParameterValue(FictitiousRigidityCoeffKey, calcEngine.AnalysisParams.FictitiousRigidityCoeff, Element)
            ReadParameterValue(IgnoreWarningsKey, calcEngine.AnalysisParams.IgnoreWarnings, Element)

            ReadParameterValue(AggregationLevelsCountKey, calcEngine.AnalysisParams.IterativeParams.AggregationLevelsCount, Element)
            ReadParameterValue(AnalyseDiagonaleKey, calcEngine.AnalysisParams.IterativeParams.AnalyseDiagonale, Element)
            ReadParameterValue(CalcKMatrixKey, calcEngine.AnalysisParams.IterativeParams.CalcKMatrix, Element)
            ReadParameterValue(InternalIterationsCountKey, calcEngine.AnalysisParams.IterativeParams.InternalIterationsCount, Element)
            ReadParameterValue(MemoryUsageKey, calcEngine.AnalysisParams.IterativeParams.MemoryUsage, Element)
            ReadParameterValue(IterativeMethodKey, calcEngine.AnalysisParams.IterativeParams.Method, Element)
            ReadParameterValue(MultilevelKey, calcEngine.AnalysisParams.IterativeParams.Multilevel, Element)
            ReadParameterValue(PrediconditionerTypeKey, calcEngine.AnalysisParams.IterativeParams.PrediconditionerType, Element)
            ReadParameterValue(IterativeToleranceKey, calcEngine.AnalysisParams.IterativeParams.Tolerance, Element)
            ReadParameterValue(ModalParticipationCoeffKey, calcEngine.AnalysisParams.ModalParticipationCoeff, Element)

            ReadParameterValue(SparseMethodKey, calcEngine.AnalysisParams.SparseMParams.Method, Element)
            '
            ReadParameterValue(AssemblingCaseKey, calcEngine.GenerationParams.AssemblingCase, Element)
            ReadParameterValue(GenerateNodesBarsAndFiniteElemsKey, calcEngine.GenerationParams.GenerateNodes_BarsAndFiniteElems, Element)
            ReadParameterValue(GenerateNodesDiagonalBarsKey, calcEngine.GenerationParams.GenerateNodes_DiagonalBars, Element)
            ReadParameterValue(GenerateNodesVertHorizBarsKey, calcEngine.GenerationParams.GenerateNodes_VertHorizBars, Element)
            ReadParameterValue(MaxElementLengthKey, calcEngine.GenerationParams.MaxElementLength, Element)
            ReadParameterValue(NeglectedBarsKey, calcEngine.GenerationParams.NeglectedBars, Element)
            ReadParameterValue(NeglectedGeoObjectsKey, calcEngine.GenerationParams.NeglectedGeoObjects, Element)
            ReadParameterValue(ToleranceAutomaticKey, calcEngine.GenerationParams.ToleranceAutomatic, Element)
            ReadParameterValue(ToleranceValueKey, calcEngine.GenerationParams.ToleranceValue, Element)
            ReadParameterValue(UseStatusWindowKey, calcEngine.UseStatusWindow, Element)
            preferencesValue = ExchangeBridge.RobotApp.Project.Name
            ReadParameterValue(ProjectNameKey, preferencesValue, Element)
        Else
            ' When there are no stored preferences, a positive mesh step from ExchangeBridge
            ' becomes the generation element size and the generation type is set to 3. A zero or
            ' negative step leaves the mesh preferences unchanged.
            meshStep = ExchangeBridge.GetMeshStepSize()
            If meshStep > 0 Then
                pp.MeshParams.SurfaceParams.Generation.ElementSize = meshStep
                pp.MeshParams.SurfaceParams.Generation.Type = 3
            End If
        End If
    End Sub
    '
    Public Sub LoadSuperBarsFromProject()
        Dim buffer As String
        buffer = ""
        ReadParameterValue(SuperBarsKey, buffer, SectionLoader.SelectedElement)
        ExchangeBridge.RobotSuperBars.Retrieve(buffer)
    End Sub

    ''' <summary>
    ''' Prefers the resolver string "Revit Super Bars" written by SaveSuperBarsSetting. Only when
    ''' that string is "" does it read the RS_SuperBars element parameter.
    ''' </summary>
    Public Sub LoadSuperBarsSetting()
        Dim buffer As String
        buffer = ""
        buffer = ExchangeBridge.ElementIdResolver.GetStringParam("Revit Super Bars")
        If buffer = "" Then
            ReadParameterValue(RsSuperBarsKey, buffer, SectionLoader.SelectedElement)
        End If
        ExchangeBridge.RevitSuperBars.Retrieve(buffer)
    End Sub
    '
    Public Sub ReadRobotRuids(ByVal rs As REX.DRevit2Robot.clRobotRUIDs, ByVal name As String)
        Dim buffer As String
        buffer = ""
        ReadParameterValue(name, buffer, SectionLoader.SelectedElement)
        rs.Retrieve(buffer)
    End Sub

    Public Sub ReadRobotElemRuids(ByVal rs As REX.DRevit2Robot.clRobotElemRUIDs, ByVal name As String)
        Dim buffer As String
        buffer = ""
        ReadParameterValue(name, buffer, SectionLoader.SelectedElement)
        rs.Retrieve(buffer)
    End Sub

    ''' <summary>
    ''' Bars and objects are read from the same base keys that WriteRuidParameters writes, with no
    ''' Update copy in between.
    ''' </summary>
    Public Sub ReadRuidParameters()
        ReadRobotRuids(ExchangeBridge.BarIds, RuidBarsKey)
        ReadRobotRuids(ExchangeBridge.BarRuids, RuidObjectsKey)
    End Sub
    '
    Public Sub ReadElemRuidParameters()
        ReadRobotElemRuids(ExchangeBridge.ElemNodeRuids, RuidUpdateLoadCasesKey)
        ReadRobotElemRuids(ExchangeBridge.ElemCombinationRuids, RuidUpdateLoadCombinationsKey)
    End Sub
    '
    Public Sub ReadLoadRuidParameter()
        ReadRobotRuids(ExchangeBridge.ObjectRuids, RuidUpdateLoadsKey)
    End Sub
    '
    Public Sub ReadOpeningRuidParameter()
        ReadRobotRuids(ExchangeBridge.RobotUids, RuidUpdateOpeningsKey)
    End Sub
    '
    Public Sub ReadCurtainWallRuidParameter()
        ReadRobotRuids(ExchangeBridge.RuidsB, RuidUpdateCurtainWallsKey)
    End Sub
    '
    Public Sub ReadRsLoadsParameter()
        Dim buffer As String
        buffer = ""
        ReadParameterValue(RsLoadsKey, buffer, SectionLoader.SelectedElement)
        ExchangeBridge.Loads.Retrieve(buffer)
    End Sub
    '
    Public Sub WriteMeshParamsToElement(ByVal Object1 As RobotObjObject, ByVal element As Element)
        Dim robotParams As RobotMeshParams
        Dim pp As RobotProjectPreferences
        pp = ExchangeBridge.ProjectPreferences
        robotParams = Object1.Mesh.Params
        If Not robotParams Is Nothing Then
            WriteParameterValue(MeshFlagKey, robotParams.Flag, element)
            ' MeshType is always written as 0 here rather than taken from the object, and
            ' ApplyMeshParamsFromElement does not read it back.
            WriteParameterValue(MeshTypeKey, 0, element)
            WriteParameterValue(CoonsForcingRatioKey, robotParams.SurfaceParams.Coons.ForcingRatio, element)
            WriteParameterValue(CoonsPanelDivisionTypeKey, robotParams.SurfaceParams.Coons.PanelDivisionType, element)
            WriteParameterValue(DelaunayEmittersDefaultKey, robotParams.SurfaceParams.Delaunay.EmittersDefault, element)
            WriteParameterValue(DelaunayEmittersSmoothingKey, robotParams.SurfaceParams.Delaunay.EmittersSmoothing, element)
            WriteParameterValue(DelaunayEmittersUserKey, robotParams.SurfaceParams.Delaunay.EmittersUser, element)
            WriteParameterValue(DelaunayH0Key, robotParams.SurfaceParams.Delaunay.H0, element)
            WriteParameterValue(DelaunayHMaxKey, robotParams.SurfaceParams.Delaunay.H_max, element)
            WriteParameterValue(DelaunayQKey, robotParams.SurfaceParams.Delaunay.Q, element)
            WriteParameterValue(DelaunayTypeKey, robotParams.SurfaceParams.Delaunay.Type, element)
            WriteParameterValue(FiniteElemsConversionCoeffKey, robotParams.SurfaceParams.FiniteElems.ConversionCoeff, element)
            WriteParameterValue(FiniteElemsForcingRatioKey, robotParams.SurfaceParams.FiniteElems.ForcingRatio, element)
            WriteParameterValue(FiniteElemsTypeKey, robotParams.SurfaceParams.FiniteElems.Type, element)
            WriteParameterValue(GenerationDivision1Key, robotParams.SurfaceParams.Generation.Division1, element)
            WriteParameterValue(GenerationDivision2Key, robotParams.SurfaceParams.Generation.Division2, element)
            WriteParameterValue(GenerationElementSizeKey, robotParams.SurfaceParams.Generation.ElementSize, element)
            WriteParameterValue(GenerationTypeKey, robotParams.SurfaceParams.Generation.Type, element)
            WriteParameterValue(MethodForcingRatioKey, robotParams.SurfaceParams.Method.ForcingRatio, element)
            WriteParameterValue(MethodImplementDegreeKey, robotParams.SurfaceParams.Method.ImplementDegree, element)
            WriteParameterValue(MethodMethodKey, robotParams.SurfaceParams.Method.Method, element)
        End If
        '
    End Sub
    '
    Public Function HasMeshGenerationValue(ByVal element As Element) As Boolean
        Dim opr As Autodesk.Revit.DB.Parameter
        HasMeshGenerationValue = False
        opr = ExchangeBridge.RevitParameters.GetParameterByDefinitionName(element, GenerationDivision1Key)
        If Not opr Is Nothing Then
            Dim elementSize As Double
            Dim division1 As Integer
            Dim division2 As Integer
            elementSize = 0
            division1 = 0
            division2 = 0
            ' A storage type other than the expected one is treated as 0. For example, Division1 =
            ' 0 and Division2 = 4 gives True without reading ElementSize.
            If opr.StorageType = Autodesk.Revit.DB.StorageType.Integer Then
                division1 = opr.AsInteger
            End If
            If division1 = 0 Then
                opr = ExchangeBridge.RevitParameters.GetParameterByDefinitionName(element, GenerationDivision2Key)
                If Not opr Is Nothing Then
                    If opr.StorageType = Autodesk.Revit.DB.StorageType.Integer Then
                        division2 = opr.AsInteger
                    End If
                End If
                If division2 = 0 Then
                    opr = ExchangeBridge.RevitParameters.GetParameterByDefinitionName(element, GenerationElementSizeKey)
                    If Not opr Is Nothing Then
                        If opr.StorageType = Autodesk.Revit.DB.StorageType.Double Then
                            elementSize = opr.AsDouble
                        End If
                    End If
                End If
            End If
            If division1 <> 0 Or division2 <> 0 Or elementSize <> 0 Then
                HasMeshGenerationValue = True
            End If
        End If
    End Function
    '
    Public Function HasMeshFlag(ByVal element As Element) As Boolean
        Dim opr As Autodesk.Revit.DB.Parameter
        HasMeshFlag = False
        opr = ExchangeBridge.RevitParameters.GetParameterByDefinitionName(element, MeshFlagKey)
        If Not opr Is Nothing Then
            If opr.AsInteger <> 0 Then
                HasMeshFlag = True
            End If
        End If
    End Function
    '
    Public Sub ApplyMeshParamsFromElement(ByVal Object1 As RobotObjObject, ByVal element As Element)
        Dim robotParams As RobotMeshParams
        Dim pp As RobotProjectPreferences
        Dim flagValue As Object
        If Not HasMeshGenerationValue(element) Then
            Exit Sub
        End If
        pp = ExchangeBridge.ProjectPreferences
        robotParams = Object1.Mesh.Params
        flagValue = robotParams.Flag
        ' The flag is read into a local Object rather than passed as the robotParams.Flag
        ' property, so the ByRef copy-back applies only to the properties passed directly below.
        ReadParameterValue(MeshFlagKey, flagValue, element)
        ReadParameterValue(CoonsForcingRatioKey, robotParams.SurfaceParams.Coons.ForcingRatio, element)
        ReadParameterValue(CoonsPanelDivisionTypeKey, robotParams.SurfaceParams.Coons.PanelDivisionType, element)
        ReadParameterValue(DelaunayEmittersDefaultKey, robotParams.SurfaceParams.Delaunay.EmittersDefault, element)
        ReadParameterValue(DelaunayEmittersSmoothingKey, robotParams.SurfaceParams.Delaunay.EmittersSmoothing, element)
        ReadParameterValue(DelaunayEmittersUserKey, robotParams.SurfaceParams.Delaunay.EmittersUser, element)
        ReadParameterValue(DelaunayH0Key, robotParams.SurfaceParams.Delaunay.H0, element)
        ReadParameterValue(DelaunayHMaxKey, robotParams.SurfaceParams.Delaunay.H_max, element)
        ReadParameterValue(DelaunayQKey, robotParams.SurfaceParams.Delaunay.Q, element)
        ReadParameterValue(DelaunayTypeKey, robotParams.SurfaceParams.Delaunay.Type, element)
        ReadParameterValue(FiniteElemsConversionCoeffKey, robotParams.SurfaceParams.FiniteElems.ConversionCoeff, element)
        ReadParameterValue(FiniteElemsForcingRatioKey, robotParams.SurfaceParams.FiniteElems.ForcingRatio, element)
        ReadParameterValue(FiniteElemsTypeKey, robotParams.SurfaceParams.FiniteElems.Type, element)
        ReadParameterValue(GenerationDivision1Key, robotParams.SurfaceParams.Generation.Division1, element)
        ReadParameterValue(GenerationDivision2Key, robotParams.SurfaceParams.Generation.Division2, element)
        ReadParameterValue(GenerationElementSizeKey, robotParams.SurfaceParams.Generation.ElementSize, element)
        ReadParameterValue(GenerationTypeKey, robotParams.SurfaceParams.Generation.Type, element)
        ReadParameterValue(MethodForcingRatioKey, robotParams.SurfaceParams.Method.ForcingRatio, element)
        ReadParameterValue(MethodImplementDegreeKey, robotParams.SurfaceParams.Method.ImplementDegree, element)
        ReadParameterValue(MethodMethodKey, robotParams.SurfaceParams.Method.Method, element)
        '
    End Sub
    '
    Public Sub WriteObjectLabelToElement(ByVal obj As RobotObjObject, ByVal element As Element)
        Dim buffer As String = Nothing
        LabelStringCodec.ReadObjectLabels(obj, buffer)
        WriteParameterValue(ObjectLabelsKey, buffer, element)
    End Sub
    '
    Public Sub ApplyObjectLabel(ByVal obj As RobotObjObject, ByVal element As Element)
        Dim buffer As String = Nothing
        ' The buffer starts as Nothing and stays Nothing when the element has no labels parameter.
        ' Whatever is read is passed to the codec as-is.
        ReadParameterValue(ObjectLabelsKey, buffer, element)
        LabelStringCodec.ApplyObjectLabels(obj, buffer)
    End Sub
    '
    Public Sub WriteBarLabelToElement(ByVal obj As RobotBar, ByVal element As Element)
        Dim buffer As String = Nothing
        LabelStringCodec.ReadBarLabels(obj, buffer)
        WriteParameterValue(BarLabelsKey, buffer, element)
    End Sub
    '
    Public Sub ApplyBarLabel(ByVal obj As RobotBar, ByVal element As Element)
        Dim buffer As String = Nothing
        ReadParameterValue(BarLabelsKey, buffer, element)
        LabelStringCodec.ApplyBarLabels(obj, buffer)
    End Sub
    '
    Public Sub WriteNodeLabelToElement(ByVal obj As RobotNode, ByVal element As Element)
        Dim buffer As String = Nothing
        LabelStringCodec.ReadNodeLabels(obj, buffer)
        WriteParameterValue(NodeLabelsKey, buffer, element)
    End Sub
    '
    Public Sub ApplyNodeLabel(ByVal obj As RobotNode, ByVal element As Element)
        Dim buffer As String = Nothing
        ReadParameterValue(NodeLabelsKey, buffer, element)
        LabelStringCodec.ApplyNodeLabels(obj, buffer)
    End Sub
    '
    Public Function GetObjectLabelValue(ByVal Element As Element, ByVal prefix As String) As String
        Dim result As String
        result = ""
        Dim LabelsParam As Autodesk.Revit.DB.Parameter
        LabelsParam = ExchangeBridge.RevitParameters.GetParameterByDefinitionName(Element, ObjectLabelsKey)
        If Not LabelsParam Is Nothing Then
            Dim buffer As String
            buffer = LabelsParam.AsString
            result = LabelStringCodec.GetLabelValue(buffer, prefix)
        End If
        GetObjectLabelValue = result
    End Function
    '
    Public Function GetBarLabelValue(ByVal Element As Element, ByVal prefix As String) As String
        Dim result As String
        result = ""
        Dim LabelsParam As Autodesk.Revit.DB.Parameter
        LabelsParam = ExchangeBridge.RevitParameters.GetParameterByDefinitionName(Element, BarLabelsKey)
        If Not LabelsParam Is Nothing Then
            Dim buffer As String
            buffer = LabelsParam.AsString
            result = LabelStringCodec.GetLabelValue(buffer, prefix)
        End If
        GetBarLabelValue = result
    End Function
    '
    Public Function GetNodeLabelValue(ByVal Element As Element, ByVal prefix As String) As String
        Dim result As String
        result = ""
        Dim LabelsParam As Autodesk.Revit.DB.Parameter
        LabelsParam = ExchangeBridge.RevitParameters.GetParameterByDefinitionName(Element, NodeLabelsKey)
        If Not LabelsParam Is Nothing Then
            Dim buffer As String
            buffer = LabelsParam.AsString
            result = LabelStringCodec.GetLabelValue(buffer, prefix)
        End If
        GetNodeLabelValue = result
    End Function
    '
    Public Function GetActiveSectionsText() As String
        Dim result As String
        result = ""
        Dim i As Integer
        Dim buffer As String
        buffer = ""
        For i = 1 To ExchangeBridge.ProjectPreferences.SectionsActive.Count
            If i > 1 Then
                buffer = buffer + ";"
            End If
            buffer = buffer + Trim(ExchangeBridge.ProjectPreferences.SectionsActive.Get(i))
        Next
        result = buffer
        GetActiveSectionsText = result
    End Function

    ''' <summary>
    ''' Stores the joined text so that ApplyActiveSections can split it again. Entries are trimmed
    ''' on both sides, so the format round-trips.
    ''' </summary>
    Public Sub WriteActiveSectionsToElement(ByVal Element As Element)
        WriteParameterValue(SectionsActiveKey, GetActiveSectionsText(), Element)
    End Sub
    '
    Public Sub ApplyActiveSections(ByVal Element As Element)
        Dim buffer As String = Nothing
        Dim buffer2 As String
        Dim ind1 As Integer
        Dim ind2 As Integer
        Dim ind3 As Integer
        ReadParameterValue(SectionsActiveKey, buffer, Element)
        ind1 = 1
        ind3 = 1
        Do
            ' InStr returns 0 when no ";" remains. The last piece then runs from ind1 to the end
            ' of the string. For "X; Y;;Z" the pieces are "X", "Y", "" and "Z", and the empty
            ' piece is skipped.
            ind2 = InStr(ind1, buffer, ";", CompareMethod.Text)
            If ind2 <= 0 Then
                buffer2 = Trim(Mid(buffer, ind1, Len(buffer) + 1 - ind1))
            Else
                buffer2 = Trim(Mid(buffer, ind1, ind2 - ind1))
            End If
            If buffer2 <> "" Then
                If Not ExchangeBridge.ProjectPreferences.SectionsActive.Find(buffer2) Then
                    ExchangeBridge.ProjectPreferences.SectionsActive.Add(buffer2)
                End If
            End If
            If ind2 <= 0 Then
                Exit Do
            End If
            ind1 = ind2 + 1
            ' ind3 counts pieces and the loop runs while it is at most 50. A list with more than
            ' 50 pieces has the 51st and later pieces ignored.
            ind3 = ind3 + 1
        Loop While ind3 <= 50

    End Sub
    '
    Public Sub CreateUnitBindings(ByVal CategorySet As CategorySet, ByVal index As Integer)
        ' Format with an empty format string renders the integer plainly, so index 12 produces
        ' "RMPref.Units.Name(12)".
        ExchangeBridge.RevitParameters.SetInstanceBinding(CategorySet, UnitsNameKey + "(" + Format(index, "") + ")", ParameterType.Text)
        ExchangeBridge.RevitParameters.SetInstanceBinding(CategorySet, UnitsPrecisionKey + "(" + Format(index, "") + ")", ParameterType.Integer)
        ExchangeBridge.RevitParameters.SetInstanceBinding(CategorySet, UnitsEKey + "(" + Format(index, "") + ")", ParameterType.Integer)
    End Sub
    '
    Public Sub WriteUnitParameters(ByVal Index As Integer, ByVal Element As Element)
        Dim unitData As RobotUnitData
        unitData = ExchangeBridge.ProjectPreferences.Units.Get(Index)
        WriteParameterValue(UnitsNameKey + "(" + Format(Index, "") + ")", unitData.Name, Element)
        WriteParameterValue(UnitsPrecisionKey + "(" + Format(Index, "") + ")", unitData.Precision, Element)
        WriteParameterValue(UnitsEKey + "(" + Format(Index, "") + ")", unitData.E, Element)
    End Sub
    '
    Public Sub ApplyUnitParameters(ByVal Index As Integer, ByVal Element As Element)
        Dim precision As Integer
        Dim robotUnitDataNew As RobotUnitData
        Dim robotUnitDataOld As RobotUnitData
        robotUnitDataOld = ExchangeBridge.ProjectPreferences.Units.Get(Index)
        robotUnitDataNew = ExchangeBridge.ProjectPreferences.Units.Get(Index)
        ReadParameterValue(UnitsNameKey + "(" + Format(Index, "") + ")", robotUnitDataNew.Name, Element)
        ' precision starts at 0 and stays 0 when the parameter is missing, so the adjustment below
        ' also covers a missing value.
        ReadParameterValue(UnitsPrecisionKey + "(" + Format(Index, "") + ")", precision, Element)
        ' On a Robot version number of 20 or lower, a precision of 0 becomes 1. For example,
        ' version 20 with 0 stores 1, while version 21 with 0 stores 0.
        If RobotVersionCache.GetVersionNumber() <= 20 And precision = 0 Then
            robotUnitDataNew.Precision = 1
        Else
            robotUnitDataNew.Precision = precision
        End If
        ReadParameterValue(UnitsEKey + "(" + Format(Index, "") + ")", robotUnitDataNew.E, Element)
        ' Units.Set runs only on a real difference. The name comparison is case-insensitive under
        ' Option Compare Text.
        If robotUnitDataOld.Name <> robotUnitDataNew.Name Or robotUnitDataOld.Precision <> robotUnitDataNew.Precision Or robotUnitDataOld.E <> robotUnitDataNew.E Then
            ExchangeBridge.ProjectPreferences.Units.Set(Index, robotUnitDataNew)
        End If
    End Sub
    '
    Public Sub WriteParameterValue(ByVal prefsName As String, ByVal prefsValue As Object, ByVal element As Element)
        Dim opr As Autodesk.Revit.DB.Parameter
        Dim selectElement As Boolean

        selectElement = False
        opr = ExchangeBridge.RevitParameters.GetParameterByDefinitionName(element, prefsName)
        If Not opr Is Nothing Then
            If opr.StorageType = Autodesk.Revit.DB.StorageType.Double Then
                Dim doubleValue As Double
                ' CDbl converts the incoming Object, so a non-numeric string throws here instead
                ' of being skipped. The comparison below is exact, so any floating-point
                ' difference triggers a write.
                doubleValue = CDbl(prefsValue)
                If (doubleValue <> opr.AsDouble) AndAlso Not opr.IsReadOnly Then
                    ' A change from or to 0 does not count as worth highlighting, so first-time
                    ' fills and clears never add the element to the selection.
                    If (opr.AsDouble <> 0) And (doubleValue <> 0) Then
                        If element.Id.IntegerValue <> SectionLoader.SelectedElement.Id.IntegerValue Then
                            selectElement = True
                        End If
                    End If
                    opr.Set(doubleValue)
                    ' Reading back after Set clears selectElement when the parameter did not keep the
                    ' exact value. Only elements whose value really changed are added to the
                    ' selection.
                    If doubleValue <> opr.AsDouble Then
                        selectElement = False
                    End If
                    If selectElement Then
                        RevitFamilyUtils.AddToSelection(element)
                    End If
                End If
            End If
            If opr.StorageType = Autodesk.Revit.DB.StorageType.Integer Then
                Dim intValue As Integer
                ' CInt rounds halves to even, so 2.5 is written as 2 and 3.5 as 4, and True
                ' becomes -1.
                intValue = CInt(prefsValue)
                If (intValue <> opr.AsInteger) AndAlso Not opr.IsReadOnly Then
                    If (opr.AsInteger <> 0) And (intValue <> 0) Then
                        If element.Id.IntegerValue <> SectionLoader.SelectedElement.Id.IntegerValue Then
                            selectElement = True
                        End If
                    End If
                    opr.Set(intValue)
                    If intValue <> opr.AsInteger Then
                        selectElement = False
                    End If
                    If selectElement Then
                        RevitFamilyUtils.AddToSelection(element)
                    End If
                End If
            End If
            If opr.StorageType = Autodesk.Revit.DB.StorageType.String Then
                Dim textValue As String
                textValue = CStr(prefsValue)
                ' The string comparison is case-insensitive, so "abc" over a stored "ABC" is not
                ' written at all.
                If (textValue <> opr.AsString) AndAlso Not opr.IsReadOnly Then
                    If (opr.AsString <> "") And (textValue <> "") Then
                        If element.Id.IntegerValue <> SectionLoader.SelectedElement.Id.IntegerValue Then
                            selectElement = True
                        End If
                    End If
                    opr.Set(textValue)
                    If textValue <> opr.AsString Then
                        selectElement = False
                    End If
                    If selectElement Then
                        RevitFamilyUtils.AddToSelection(element)
                    End If
                End If
            End If
        End If
    End Sub
    '
    Public Sub ReadParameterValue(ByVal prefsName As String, ByRef prefsValue As Object, ByVal element As Element)
        Dim opr As Autodesk.Revit.DB.Parameter
        opr = ExchangeBridge.RevitParameters.GetParameterByDefinitionName(element, prefsName)
        If Not opr Is Nothing Then
            If (opr.StorageType = Autodesk.Revit.DB.StorageType.Double) Then
                ' prefsValue is an Object, so this comparison is late-bound and converts between
                ' types. A String "3" and a stored integer 3 compare equal, and the caller keeps
                ' the string.
                If (prefsValue <> opr.AsDouble) Then
                    prefsValue = opr.AsDouble
                End If
            End If
            If (opr.StorageType = Autodesk.Revit.DB.StorageType.Integer) Then
                If (prefsValue <> opr.AsInteger) Then
                    prefsValue = opr.AsInteger
                End If
            End If
            If (opr.StorageType = Autodesk.Revit.DB.StorageType.String) Then
                If (prefsValue <> opr.AsString) Then
                    prefsValue = opr.AsString
                End If
            End If
        End If
    End Sub
    '
End Module
End Namespace
