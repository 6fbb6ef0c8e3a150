Option Compare Text

Namespace RevitRobotSteelDesign
    Partial Module RevitRobotDesignHelpers
        ''' <summary>
        ''' These constants are the family names that GetFamilyName builds and ParseFamilyName reads
        ''' back, so renaming one changes both directions. The file uses Option Compare Text, so
        ''' every = between strings here ignores case, and "revitcolumn" parses the same as
        ''' "RevitColumn".
        ''' </summary>
        Public Const ColumnHangerName As String = "RevitColHanger"
        ''' <summary>
        ''' GetFamilyName returns this for a Column usage whenever memberKind is not 0, 2 or 3, and
        ''' ParseFamilyName maps it back to memberKind 1. For example, memberKind 5 yields
        ''' "RevitColGravity", which parses to 1, so kinds outside 0 to 3 do not survive a round
        ''' trip.
        ''' </summary>
        Public Const ColumnGravityName As String = "RevitColGravity"
        ''' <summary>
        ''' Produced for a Column usage with memberKind 2 and parsed back by an exact comparison to
        ''' Column, Column and memberKind 2. It contains LateralName, but the Lateral scan at the
        ''' end of ParseFamilyName runs only for Beam results, so that scan never acts on this name.
        ''' </summary>
        Public Const ColumnLateralName As String = "RevitColLateral"
        ''' <summary>
        ''' Produced for a Column usage with memberKind 3 and parsed back to memberKind 3. Because
        ''' the comparison is exact, a longer name such as "RevitColumnX" matches no branch at all
        ''' and comes back NonStructural.
        ''' </summary>
        Public Const ColumnName As String = "RevitColumn"
        ''' <summary>
        ''' ParseFamilyName matches this as a prefix, not exactly, so both "RevitGirder" and
        ''' "RevitGirderLateral" give Beam and Girder. The Lateral scan at the end then decides
        ''' whether memberKind becomes 2.
        ''' </summary>
        Public Const GirderName As String = "RevitGirder"
        ''' <summary>
        ''' Also matched as a prefix. "RevitHBracing" does not start with "RevitGirder", so the
        ''' girder test that runs before it cannot capture these names.
        ''' </summary>
        Public Const HorizontalBracingName As String = "RevitHBracing"
        ''' <summary>
        ''' Prefix-matched like the girder name, so "RevitJoistLateral" parses to Beam, Joist and
        ''' memberKind 2.
        ''' </summary>
        Public Const JoistName As String = "RevitJoist"
        ''' <summary>
        ''' Prefix-matched as well. "RevitPurlin" parses to Beam and Purlin and leaves memberKind at
        ''' the caller's value.
        ''' </summary>
        Public Const PurlinName As String = "RevitPurlin"
        ''' <summary>
        ''' GetFamilyName uses this only when usage matches none of its specific usage tests.
        ''' ParseFamilyName tests it as a prefix after all the other beam prefixes. None of those
        ''' other names begins with "RevitBeam", so their order does not change which branch wins.
        ''' </summary>
        Public Const BeamName As String = "RevitBeam"
        ''' <summary>
        ''' GetFamilyName never gives vertical bracing the Lateral suffix, and ParseFamilyName
        ''' compares this name exactly. A name such as "RevitVBracingLateral" therefore falls
        ''' through every branch and parses to NonStructural.
        ''' </summary>
        Public Const VerticalBracingName As String = "RevitVBracing"
        ''' <summary>
        ''' Also compared exactly. GetFamilyName returns it for KneeBracing usage whatever the
        ''' element type, so a Beam with KneeBracing usage also becomes "RevitKBracing", and parsing
        ''' that gives Brace, not Beam.
        ''' </summary>
        Public Const KBracingName As String = "RevitKBracing"
        ''' <summary>
        ''' Returned only for a Brace element whose usage matched none of the usage branches. A
        ''' Brace with usage Girder, for example, becomes "RevitGirder" instead and parses back as a
        ''' Beam.
        ''' </summary>
        Public Const BracingName As String = "RevitBracing"
        ''' <summary>
        ''' Used in two places. LateralSuffix appends it for memberKind 2, and ParseFamilyName looks
        ''' for it anywhere in a beam name with case ignored, so "RevitJoistlateral" still gives
        ''' memberKind 2.
        ''' </summary>
        Public Const LateralName As String = "Lateral"
        ''' <summary>
        ''' Late-bound Scripting.Dictionary objects. They are Nothing until CreateDictionaries runs
        ''' and again after ReleaseResources, so any use outside that window raises a null reference
        ''' error.
        ''' </summary>
        Public ElementTypeMap As Scripting.Dictionary
        Public SectionNameMap As Scripting.Dictionary
        ''' <summary>
        ''' Only holds the reference passed to SetLabelServer. ReleaseResources clears it.
        ''' </summary>
        Private labelServer As RobotOM.RobotLabelServer = Nothing

        ''' <summary>
        ''' Declared without an As clause, so its type is Object; it starts as Nothing.
        ''' </summary>
        Private designParams = Nothing
        ''' <summary>
        ''' When this field is set, the LRFD block of ApplyDefaultDesignParams writes into the
        ''' object it refers to, so any other holder of the same reference sees the new values.
        ''' </summary>
        Private lrfdParams As RobotOM.IRDimMembParamsLRFD = Nothing
        ''' <summary>
        ''' Filled by the EC3 block of ApplyDefaultDesignParams when it is not Nothing. That block
        ''' selects lateral behaviour through LatBuckType, whereas the LRFD and NS34 blocks use the
        ''' numeric LatBuck property.
        ''' </summary>
        Private ec3Params As RobotOM.IRDimMembParamsEC3 = Nothing
        ''' <summary>
        ''' Filled by the NS34 block when it is not Nothing. That block follows LRFD for LatBuck but
        ''' also writes load levels and load types.
        ''' </summary>
        Private ns34Params As RobotOM.IRDimMembParamsNS34 = Nothing
        ''' <summary>
        ''' Filled by the CM66 block of ApplyDefaultDesignParams when it is not Nothing.
        ''' </summary>
        Private cm66Params As RobotOM.IRDimMembParamsCM66 = Nothing
        ''' <summary>
        ''' Declared without a type, so these are Object. ApplyBritishDesignParams casts them to the
        ''' BS59 interfaces at run time, and that cast throws InvalidCastException if the object is
        ''' anything else.
        ''' </summary>
        Private bs59Params = Nothing
        Private bs592000Params = Nothing
        Private cb71Params As RobotOM.IRDimMembParamsCB71 = Nothing

        ''' <summary>
        ''' Always replaces both maps with new empty ones, so entries added earlier are dropped.
        ''' CreateObject needs the Scripting Runtime COM class registered on the machine.
        ''' </summary>
        Public Sub CreateDictionaries()
            ' CreateObject returns a late-bound Object, which this assignment converts to the
            ' declared Scripting.Dictionary type. If creating the class fails, the error is raised
            ' here, before SectionNameMap is touched.
            ElementTypeMap = CreateObject("Scripting.Dictionary")
            ' If this call raises, ElementTypeMap already holds the new empty dictionary while
            ' SectionNameMap keeps its earlier value.
            SectionNameMap = CreateObject("Scripting.Dictionary")
        End Sub
        ''' <summary>
        ''' Replaces any earlier reference without doing anything to the old object. Passing Nothing
        ''' leaves this field in the same state that ReleaseResources does.
        ''' </summary>
        Public Sub SetLabelServer(ByVal server As RobotOM.RobotLabelServer)
            labelServer = server
        End Sub
        ''' <summary>
        ''' Drops the module's references to the maps and the label server. Call CreateDictionaries
        ''' again before touching the maps.
        ''' </summary>
        Public Sub ReleaseResources()
            ' Setting the field to Nothing drops only this module's reference. Another variable
            ' that still holds the same dictionary keeps it, along with its entries.
            ElementTypeMap = Nothing
            SectionNameMap = Nothing
            labelServer = Nothing
        End Sub
        ''' <summary>
        ''' The result is exactly what StructuralTypeName returns for elementType; usage and
        ''' memberKind do not change it. ParseFamilyName compares against that same function's
        ''' output for Column and Beam.
        ''' </summary>
        Public Function StructuralTypeToString(ByVal elementType As Autodesk.Revit.DB.Structure.StructuralType, ByVal usage As Autodesk.Revit.DB.Structure.StructuralInstanceUsage, Optional ByVal memberKind As Integer = 1) As String
            ' ParseFamilyName matches its first two branches against StructuralTypeName, so a
            ' string returned here for Column or Beam parses back to Column and Column, or to Beam
            ' and Other.
            Dim e As String = StructuralTypeName(elementType)
            'Найдем этатип по типу семейства
            Return e
        End Function
        ''' <summary>
        ''' Builds a family name from usage first and element type second. Because usage is tested
        ''' first, a Beam whose usage is Girder becomes "RevitGirder", not "RevitBeam". Returns an
        ''' empty string when nothing matches, for example a Column element whose usage is not
        ''' Column.
        ''' </summary>
        Public Function GetFamilyName(ByVal elementType As Autodesk.Revit.DB.Structure.StructuralType, ByVal usage As Autodesk.Revit.DB.Structure.StructuralInstanceUsage, Optional ByVal memberKind As Integer = 1) As String
            ' The chain below is a single If/ElseIf, so only the first test that matches assigns
            ' d, and the order of the tests sets the priority.
            Dim d As String = ""
            ' Columns ignore the Lateral suffix and pick one of four fixed names by memberKind.
            If usage = Autodesk.Revit.DB.Structure.StructuralInstanceUsage.Column Then
                ' 0 gives the hanger name, 2 the lateral name, 3 the plain column name, and any
                ' other value, including the default 1, gives the gravity name.
                If memberKind = 0 Then
                    ' This is a literal equal to ColumnHangerName, and ParseFamilyName repeats the
                    ' same literal. Changing the constant alone leaves both of these on the old
                    ' text.
                    d = "RevitColHanger"
                ElseIf memberKind = 2 Then
                    ' Traced: (Column, Column, 2) gives "RevitColLateral", and ParseFamilyName
                    ' returns memberKind 2 for it through its exact-match branch.
                    d = ColumnLateralName
                ElseIf memberKind = 3 Then
                    ' Traced: (Column, Column, 3) gives "RevitColumn", which parses back to
                    ' memberKind 3.
                    d = ColumnName
                Else
                    ' Traced: memberKind 1, -1 or 7 all give "RevitColGravity", and each of them
                    ' parses back as 1.
                    d = ColumnGravityName
                End If
            ElseIf usage = Autodesk.Revit.DB.Structure.StructuralInstanceUsage.Girder Then
                ' For memberKind 2 the result gets the Lateral suffix, e.g. (Beam, Girder, 2)
                ' gives "RevitGirderLateral" and (Beam, Girder, 1) gives "RevitGirder".
                d = GirderName + LateralSuffix(memberKind)
            ElseIf usage = Autodesk.Revit.DB.Structure.StructuralInstanceUsage.HorizontalBracing Then
                ' Traced: (Beam, HorizontalBracing, 2) gives "RevitHBracingLateral".
                ' ParseFamilyName matches the HBracing prefix, and its Lateral scan restores
                ' memberKind 2.
                d = HorizontalBracingName + LateralSuffix(memberKind)

            ElseIf usage = Autodesk.Revit.DB.Structure.StructuralInstanceUsage.Joist Then
                ' Traced: (Beam, Joist, 0) gives "RevitJoist", because LateralSuffix returns an
                ' empty string for 0. Parsing it leaves memberKind at the caller's value, so 0
                ' comes back only if the caller had already set it.
                d = JoistName + LateralSuffix(memberKind)
            ElseIf usage = Autodesk.Revit.DB.Structure.StructuralInstanceUsage.Purlin Then
                ' The usage tests ignore elementType, so a Column with usage Purlin also gets
                ' "RevitPurlin" and parses back as a Beam.
                d = PurlinName + LateralSuffix(memberKind)

            ElseIf usage = Autodesk.Revit.DB.Structure.StructuralInstanceUsage.VerticalBracing Then
                ' Vertical and knee bracing never get the suffix, so memberKind does not reach the
                ' name for them.
                d = VerticalBracingName

            ElseIf usage = Autodesk.Revit.DB.Structure.StructuralInstanceUsage.KneeBracing Then
                d = KBracingName

            ElseIf elementType = Autodesk.Revit.DB.Structure.StructuralType.Beam Then
                ' Reached only when usage is none of Column, Girder, HorizontalBracing, Joist,
                ' Purlin, VerticalBracing or KneeBracing, for example Other. Traced: (Beam, Other,
                ' 2) gives "RevitBeamLateral", which parses to Beam, Other and memberKind 2.
                d = BeamName + LateralSuffix(memberKind)

            ElseIf elementType = Autodesk.Revit.DB.Structure.StructuralType.Brace Then
                ' A Brace with usage Other lands here and gets "RevitBracing" with no suffix, even
                ' for memberKind 2. A Column with usage Other matches nothing, so the result stays
                ' empty.
                d = BracingName
            End If
            Return d
        End Function
        ''' <summary>
        ''' Reverses GetFamilyName. elementType and usage are always reset first, but memberKind is
        ''' written only by some branches and by the Lateral scan at the end; otherwise it keeps the
        ''' caller's value. Callers should set it before the call.
        ''' </summary>
        Public Sub ParseFamilyName(ByVal familyName As String, ByRef elementType As Autodesk.Revit.DB.Structure.StructuralType, ByRef usage As Autodesk.Revit.DB.Structure.StructuralInstanceUsage, ByRef memberKind As Integer)
            ' If no branch matches, the result is NonStructural with usage Undefined, and
            ' memberKind is left untouched.
            elementType = Autodesk.Revit.DB.Structure.StructuralType.NonStructural
            ' Because both ByRef outputs are reset first, a name that matches nothing never
            ' returns the caller's earlier type or usage.
            usage = Autodesk.Revit.DB.Structure.StructuralInstanceUsage.Undefined
            ' These names come from StructuralTypeToString. They are checked before the Revit*
            ' family names, so they win if the strings ever overlap.
            If familyName = StructuralTypeName(Autodesk.Revit.DB.Structure.StructuralType.Column) Then
                elementType = Autodesk.Revit.DB.Structure.StructuralType.Column
                usage = Autodesk.Revit.DB.Structure.StructuralInstanceUsage.Column
            ElseIf familyName = StructuralTypeName(Autodesk.Revit.DB.Structure.StructuralType.Beam) Then
                ' This branch gives a Beam with usage Other and writes no memberKind. The Lateral
                ' scan at the end can still set 2 if this name contains "Lateral".
                elementType = Autodesk.Revit.DB.Structure.StructuralType.Beam
                usage = Autodesk.Revit.DB.Structure.StructuralInstanceUsage.Other
            ElseIf familyName = "RevitColHanger" Then
                elementType = Autodesk.Revit.DB.Structure.StructuralType.Column
                usage = Autodesk.Revit.DB.Structure.StructuralInstanceUsage.Column
                memberKind = 0
            ElseIf familyName = ColumnLateralName Then
                elementType = Autodesk.Revit.DB.Structure.StructuralType.Column
                usage = Autodesk.Revit.DB.Structure.StructuralInstanceUsage.Column
                memberKind = 2
            ElseIf familyName = ColumnName Then
                elementType = Autodesk.Revit.DB.Structure.StructuralType.Column
                usage = Autodesk.Revit.DB.Structure.StructuralInstanceUsage.Column
                memberKind = 3
            ElseIf familyName = ColumnGravityName Then
                elementType = Autodesk.Revit.DB.Structure.StructuralType.Column
                usage = Autodesk.Revit.DB.Structure.StructuralInstanceUsage.Column
                memberKind = 1

            ElseIf InStr(familyName, GirderName, CompareMethod.Text) = 1 Then
                elementType = Autodesk.Revit.DB.Structure.StructuralType.Beam
                usage = Autodesk.Revit.DB.Structure.StructuralInstanceUsage.Girder

            ElseIf InStr(familyName, HorizontalBracingName, CompareMethod.Text) = 1 Then
                elementType = Autodesk.Revit.DB.Structure.StructuralType.Beam
                usage = Autodesk.Revit.DB.Structure.StructuralInstanceUsage.HorizontalBracing
            ElseIf InStr(familyName, JoistName, CompareMethod.Text) = 1 Then
                elementType = Autodesk.Revit.DB.Structure.StructuralType.Beam
                usage = Autodesk.Revit.DB.Structure.StructuralInstanceUsage.Joist
            ElseIf InStr(familyName, PurlinName, CompareMethod.Text) = 1 Then
                elementType = Autodesk.Revit.DB.Structure.StructuralType.Beam
                usage = Autodesk.Revit.DB.Structure.StructuralInstanceUsage.Purlin
            ElseIf familyName = KBracingName Then
                elementType = Autodesk.Revit.DB.Structure.StructuralType.Brace
                usage = Autodesk.Revit.DB.Structure.StructuralInstanceUsage.KneeBracing
            ElseIf familyName = VerticalBracingName Then
                elementType = Autodesk.Revit.DB.Structure.StructuralType.Brace
                usage = Autodesk.Revit.DB.Structure.StructuralInstanceUsage.VerticalBracing
            ElseIf InStr(familyName, BeamName, CompareMethod.Text) = 1 Then
                elementType = Autodesk.Revit.DB.Structure.StructuralType.Beam
                usage = Autodesk.Revit.DB.Structure.StructuralInstanceUsage.Other
            ElseIf familyName = BracingName Then
                elementType = Autodesk.Revit.DB.Structure.StructuralType.Brace
                usage = Autodesk.Revit.DB.Structure.StructuralInstanceUsage.Other
            End If
            ' Runs after the type has been decided, so it applies to every beam result, including
            ' one matched through StructuralTypeName(Beam). "Lateral" may appear anywhere in the
            ' name and case is ignored. The scan only ever sets 2; a beam name without it leaves
            ' memberKind as it was.
            If elementType = Autodesk.Revit.DB.Structure.StructuralType.Beam Then
                ' Traced: for "RevitBeamLateral", InStr returns 10 because the nine characters of
                ' "RevitBeam" come before the match, so memberKind becomes 2. For "RevitJoist" it
                ' returns 0, and memberKind is left alone.
                If InStr(familyName, LateralName, CompareMethod.Text) <> 0 Then
                    memberKind = 2
                End If
            End If
        End Sub
        ''' <summary>
        ''' Returns LateralName only for memberKind 2 and an empty string for every other value.
        ''' </summary>
        Private Function LateralSuffix(ByVal memberKind As Integer) As String
            Dim k As String = ""
            ' Only the exact value 2 adds the suffix; values such as -2 or 12 add nothing.
            If memberKind = 2 Then
                k = LateralName
            End If
            Return k
        End Function
        ''' <summary>
        ''' The normal path falls through into the ErrorHandler label when the type test is false,
        ''' so the result is False both for a non-BS59 object and for an error raised while reading
        ''' defData.CodeParams, e.g. when defData is Nothing.
        ''' </summary>
        Private Function IsBS59Params(ByVal defData As RobotOM.IRDimMembDefData) As Boolean
            ' Any run-time error in the lines below jumps straight to ErrorHandler, including the
            ' one raised by reading CodeParams on a Nothing defData.
            On Error GoTo ErrorHandler
            Dim k As Boolean = False
            ' TypeOf ... Is tests whether the CodeParams object can be treated as
            ' IRDimMembParamsBS59. When it cannot, no error occurs and control runs on into the
            ' label.
            If TypeOf defData.CodeParams Is RobotOM.IRDimMembParamsBS59 Then
                k = True
                ' This Return is the only way True reaches the caller. After the label the
                ' function's value is never assigned, so it stays at its default False whatever k
                ' holds.
                Return k
            End If
ErrorHandler:
            k = False
        End Function
        ''' <summary>
        ''' Here the ErrorHandler label is reached only through On Error. The function result is
        ''' still False in that case because k is never returned from the handler.
        ''' </summary>
        Private Function IsBS59_2000Params(ByVal defData As RobotOM.IRDimMembDefData) As Boolean
            On Error GoTo ErrorHandler
            Dim k As Boolean = False
            ' Reading defData.CodeParams raises when defData is Nothing, and On Error then moves
            ' control to ErrorHandler instead of the Return below.
            If TypeOf defData.CodeParams Is RobotOM.IRDimMembParamsBS59_2000 Then
                k = True
            End If
            ' On the normal path this returns k as either True or False, so the code after it runs
            ' only when the handler is entered.
            Return k
ErrorHandler:
            k = False
        End Function
        ''' <summary>
        ''' Writes default design settings into every code-specific parameter object that is
        ''' currently set. More than one can be set, and each is filled on its own. An elementType
        ''' that is not Beam, Brace or Column gets only the settings that precede the type branches.
        ''' </summary>
        Private Sub ApplyDefaultDesignParams(ByVal elementType As Autodesk.Revit.DB.Structure.StructuralType, ByVal usage As Autodesk.Revit.DB.Structure.StructuralInstanceUsage, Optional ByVal memberKind As Integer = 1)
            ' LRFD block. The settings common to every member come first, and the type branches
            ' after them may override those values.
            If lrfdParams IsNot Nothing Then
                ' o refers to the same object as lrfdParams, so every property write below changes
                ' that object directly. The same holds for the local o in each of the other code
                ' blocks.
                Dim o As RobotOM.IRDimMembParamsLRFD = lrfdParams
                ' Both buckling length coefficients are 1 for every element type, and no branch
                ' below overwrites them.
                o.BuckLenghtCoeffY = 1
                o.BuckLenghtCoeffZ = 1
                ' FactAnetto is written only in this LRFD block.
                o.FactAnetto = 1
                ' The lateral flag is set for Beam elements only here. Columns with memberKind 2
                ' get it later inside the Column branch.
                If (memberKind = 2) And (elementType = Autodesk.Revit.DB.Structure.StructuralType.Beam) Then
                    ' Traced: (Beam, Girder, 2) gives -1 and (Beam, Girder, 1) gives 0. (Column,
                    ' Column, 2) gives 0 here, and the column branch later sets it to -1.
                    o.LatBuck = -1
                Else
                    o.LatBuck = 0
                End If
                ' The Cb coefficient and both flange diagrams are the same for every member, and
                ' no branch changes them. The branches below choose only the buckling diagrams and
                ' LatBuckCbCoeffDiagram, plus LatBuck for lateral columns.
                o.LatBuckCbCoeff = 1
                o.LatBuckCoef_LowFlan = RobotOM.IRDimLatBuckCoefDiagramLRFD.I_LRFD_LBCD_CONST
                o.LatBuckCoef_UppFlan = RobotOM.IRDimLatBuckCoefDiagramLRFD.I_LRFD_LBCD_CONST
                ' Purlin, Girder, Joist and the fallback all receive the same values. Only
                ' HorizontalBracing differs, and it gets OTHER diagrams.
                If elementType = Autodesk.Revit.DB.Structure.StructuralType.Beam Then
                    If usage = Autodesk.Revit.DB.Structure.StructuralInstanceUsage.Purlin Then
                        o.BucklingDiagramY = RobotOM.IRDimBuckDiagramLRFD.I_LRFD_BUCKD_VAR1_B
                        o.BucklingDiagramZ = RobotOM.IRDimBuckDiagramLRFD.I_LRFD_BUCKD_VAR1_B
                        o.LatBuckCbCoeffDiagram = RobotOM.IRDimLatBuckCbCoeffDiagramLRFD.I_LRFD_LBCCD_CONST
                    ElseIf usage = Autodesk.Revit.DB.Structure.StructuralInstanceUsage.Girder Then
                        o.BucklingDiagramY = RobotOM.IRDimBuckDiagramLRFD.I_LRFD_BUCKD_VAR1_B
                        o.BucklingDiagramZ = RobotOM.IRDimBuckDiagramLRFD.I_LRFD_BUCKD_VAR1_B
                        o.LatBuckCbCoeffDiagram = RobotOM.IRDimLatBuckCbCoeffDiagramLRFD.I_LRFD_LBCCD_CONST
                    ElseIf usage = Autodesk.Revit.DB.Structure.StructuralInstanceUsage.Joist Then
                        o.BucklingDiagramY = RobotOM.IRDimBuckDiagramLRFD.I_LRFD_BUCKD_VAR1_B
                        o.BucklingDiagramZ = RobotOM.IRDimBuckDiagramLRFD.I_LRFD_BUCKD_VAR1_B
                        o.LatBuckCbCoeffDiagram = RobotOM.IRDimLatBuckCbCoeffDiagramLRFD.I_LRFD_LBCCD_CONST
                    ElseIf usage = Autodesk.Revit.DB.Structure.StructuralInstanceUsage.HorizontalBracing Then
                        o.BucklingDiagramY = RobotOM.IRDimBuckDiagramLRFD.I_LRFD_BUCKD_OTHER
                        o.BucklingDiagramZ = RobotOM.IRDimBuckDiagramLRFD.I_LRFD_BUCKD_OTHER
                        o.LatBuckCbCoeffDiagram = RobotOM.IRDimLatBuckCbCoeffDiagramLRFD.I_LRFD_LBCCD_CONST
                    Else
                        o.BucklingDiagramY = RobotOM.IRDimBuckDiagramLRFD.I_LRFD_BUCKD_VAR1_B
                        o.BucklingDiagramZ = RobotOM.IRDimBuckDiagramLRFD.I_LRFD_BUCKD_VAR1_B
                        o.LatBuckCbCoeffDiagram = RobotOM.IRDimLatBuckCbCoeffDiagramLRFD.I_LRFD_LBCCD_CONST
                    End If
                End If
                ' Every bracing usage receives the same values. The separate branches keep the
                ' same layout as the other codes.
                If elementType = Autodesk.Revit.DB.Structure.StructuralType.Brace Then
                    ' Braces are not Beams, so their LatBuck stays at the 0 written above, even
                    ' for memberKind 2.
                    If usage = Autodesk.Revit.DB.Structure.StructuralInstanceUsage.VerticalBracing Then
                        o.BucklingDiagramY = RobotOM.IRDimBuckDiagramLRFD.I_LRFD_BUCKD_OTHER
                        o.BucklingDiagramZ = RobotOM.IRDimBuckDiagramLRFD.I_LRFD_BUCKD_OTHER
                        o.LatBuckCbCoeffDiagram = RobotOM.IRDimLatBuckCbCoeffDiagramLRFD.I_LRFD_LBCCD_CONST
                    ElseIf usage = Autodesk.Revit.DB.Structure.StructuralInstanceUsage.KneeBracing Then
                        o.BucklingDiagramY = RobotOM.IRDimBuckDiagramLRFD.I_LRFD_BUCKD_OTHER
                        o.BucklingDiagramZ = RobotOM.IRDimBuckDiagramLRFD.I_LRFD_BUCKD_OTHER
                        o.LatBuckCbCoeffDiagram = RobotOM.IRDimLatBuckCbCoeffDiagramLRFD.I_LRFD_LBCCD_CONST
                    Else
                        o.BucklingDiagramY = RobotOM.IRDimBuckDiagramLRFD.I_LRFD_BUCKD_OTHER
                        o.BucklingDiagramZ = RobotOM.IRDimBuckDiagramLRFD.I_LRFD_BUCKD_OTHER
                        o.LatBuckCbCoeffDiagram = RobotOM.IRDimLatBuckCbCoeffDiagramLRFD.I_LRFD_LBCCD_CONST
                    End If
                End If
                ' Only the hanger (memberKind 0) gets the VAR1_B diagrams. Every other column kind
                ' gets OTHER.
                If elementType = Autodesk.Revit.DB.Structure.StructuralType.Column Then
                    ' The column branches test memberKind, not usage, so a Column is handled the
                    ' same whatever its usage. Kinds other than 0, 2 and 3 take the Else branch,
                    ' for example the default 1.
                    If memberKind = 0 Then
                        o.BucklingDiagramY = RobotOM.IRDimBuckDiagramLRFD.I_LRFD_BUCKD_VAR1_B
                        o.BucklingDiagramZ = RobotOM.IRDimBuckDiagramLRFD.I_LRFD_BUCKD_VAR1_B
                        o.LatBuckCbCoeffDiagram = RobotOM.IRDimLatBuckCbCoeffDiagramLRFD.I_LRFD_LBCCD_CONST
                    ElseIf memberKind = 2 Then
                        ' This overrides the 0 written by the common step above for non-beams. It
                        ' must stay after that step, or lateral columns would end up with 0.
                        o.LatBuck = -1
                        o.BucklingDiagramY = RobotOM.IRDimBuckDiagramLRFD.I_LRFD_BUCKD_OTHER
                        o.BucklingDiagramZ = RobotOM.IRDimBuckDiagramLRFD.I_LRFD_BUCKD_OTHER
                        o.LatBuckCbCoeffDiagram = RobotOM.IRDimLatBuckCbCoeffDiagramLRFD.I_LRFD_LBCCD_CONST
                    ElseIf memberKind = 3 Then
                        ' Kind 3 and the Else branch write the same values as kind 2 except
                        ' LatBuck, which stays 0 for them.
                        o.BucklingDiagramY = RobotOM.IRDimBuckDiagramLRFD.I_LRFD_BUCKD_OTHER
                        o.BucklingDiagramZ = RobotOM.IRDimBuckDiagramLRFD.I_LRFD_BUCKD_OTHER
                        o.LatBuckCbCoeffDiagram = RobotOM.IRDimLatBuckCbCoeffDiagramLRFD.I_LRFD_LBCCD_CONST
                    Else
                        o.BucklingDiagramY = RobotOM.IRDimBuckDiagramLRFD.I_LRFD_BUCKD_OTHER
                        o.BucklingDiagramZ = RobotOM.IRDimBuckDiagramLRFD.I_LRFD_BUCKD_OTHER
                        o.LatBuckCbCoeffDiagram = RobotOM.IRDimLatBuckCbCoeffDiagramLRFD.I_LRFD_LBCCD_CONST
                    End If
                End If
            End If
            ' EC3 block. Unlike LRFD, the lateral buckling type and the flange coefficients are
            ' set inside each branch rather than once for all members.
            If ec3Params IsNot Nothing Then
                Dim o As RobotOM.IRDimMembParamsEC3 = ec3Params
                ' These are spelled BuckLength in the EC3 and BS59 interfaces and BuckLenght in
                ' LRFD, NS34 and CM66, so each block uses the spelling of its own interface.
                o.BuckLengthCoeffY = 1
                o.BuckLengthCoeffZ = 1
                ' Both material coefficients are fixed at 1.1 for every member type.
                o.MaterCoeffGamma0 = 1.1
                o.MaterCoeffGamma1 = 1.1
                ' TensAreaNetGros is 1 for every element type here, as it is in the NS34 and CM66
                ' blocks.
                o.TensAreaNetGros = 1
                ' Girder, Joist, Purlin and the Else branch write identical values. Traced: (Beam,
                ' Joist, 2) gets VAR1_B diagrams, LatBuckType LATER, CONST flange coefficients,
                ' load level from height and load applied on top for both axes.
                If elementType = Autodesk.Revit.DB.Structure.StructuralType.Beam Then
                    If usage = Autodesk.Revit.DB.Structure.StructuralInstanceUsage.Girder Then
                        o.BucklingDiagramY = RobotOM.IRDimBuckDiagramEC3.I_EC3_BD_VAR1_B
                        o.BucklingDiagramZ = RobotOM.IRDimBuckDiagramEC3.I_EC3_BD_VAR1_B
                        ' memberKind 2 is the only value that selects LATER; 0, 1 and 3 all give
                        ' NULL.
                        If memberKind = 2 Then
                            o.LatBuckType = RobotOM.IRDimLaterBuckTypeEC3.I_EC3_LBT_LATER
                        Else
                            o.LatBuckType = RobotOM.IRDimLaterBuckTypeEC3.I_EC3_LBT_NULL
                        End If
                        o.LatCoeffLowerFlange = RobotOM.IRDimLatBuckCoeffDiagramEC3.I_EC3_LBCD_CONST
                        o.LatCoeffUpperFlange = RobotOM.IRDimLatBuckCoeffDiagramEC3.I_EC3_LBCD_CONST
                        o.LoadLevel = RobotOM.IRDimLoadLevelEC3.I_EC3_LL_FROM_HEIGHT
                        o.LoadTypeY = RobotOM.IRDimLoadTypeEC3.I_EC3_LT_APPL_TOP
                        o.LoadTypeZ = RobotOM.IRDimLoadTypeEC3.I_EC3_LT_APPL_TOP
                    ElseIf usage = Autodesk.Revit.DB.Structure.StructuralInstanceUsage.Joist Then
                        o.BucklingDiagramY = RobotOM.IRDimBuckDiagramEC3.I_EC3_BD_VAR1_B
                        o.BucklingDiagramZ = RobotOM.IRDimBuckDiagramEC3.I_EC3_BD_VAR1_B
                        If memberKind = 2 Then
                            o.LatBuckType = RobotOM.IRDimLaterBuckTypeEC3.I_EC3_LBT_LATER
                        Else
                            o.LatBuckType = RobotOM.IRDimLaterBuckTypeEC3.I_EC3_LBT_NULL
                        End If
                        o.LatCoeffLowerFlange = RobotOM.IRDimLatBuckCoeffDiagramEC3.I_EC3_LBCD_CONST
                        o.LatCoeffUpperFlange = RobotOM.IRDimLatBuckCoeffDiagramEC3.I_EC3_LBCD_CONST
                        o.LoadLevel = RobotOM.IRDimLoadLevelEC3.I_EC3_LL_FROM_HEIGHT
                        o.LoadTypeY = RobotOM.IRDimLoadTypeEC3.I_EC3_LT_APPL_TOP
                        o.LoadTypeZ = RobotOM.IRDimLoadTypeEC3.I_EC3_LT_APPL_TOP
                    ElseIf usage = Autodesk.Revit.DB.Structure.StructuralInstanceUsage.Purlin Then
                        o.BucklingDiagramY = RobotOM.IRDimBuckDiagramEC3.I_EC3_BD_VAR1_B
                        o.BucklingDiagramZ = RobotOM.IRDimBuckDiagramEC3.I_EC3_BD_VAR1_B
                        If memberKind = 2 Then
                            o.LatBuckType = RobotOM.IRDimLaterBuckTypeEC3.I_EC3_LBT_LATER
                        Else
                            o.LatBuckType = RobotOM.IRDimLaterBuckTypeEC3.I_EC3_LBT_NULL
                        End If
                        o.LatCoeffLowerFlange = RobotOM.IRDimLatBuckCoeffDiagramEC3.I_EC3_LBCD_CONST
                        o.LatCoeffUpperFlange = RobotOM.IRDimLatBuckCoeffDiagramEC3.I_EC3_LBCD_CONST
                        o.LoadLevel = RobotOM.IRDimLoadLevelEC3.I_EC3_LL_FROM_HEIGHT
                        o.LoadTypeY = RobotOM.IRDimLoadTypeEC3.I_EC3_LT_APPL_TOP
                        o.LoadTypeZ = RobotOM.IRDimLoadTypeEC3.I_EC3_LT_APPL_TOP
                    ElseIf usage = Autodesk.Revit.DB.Structure.StructuralInstanceUsage.HorizontalBracing Then
                        ' This branch does not write LatCoeffLowerFlange or LatCoeffUpperFlange,
                        ' so those keep whatever value the object already holds. The Brace
                        ' branches behave the same way.
                        o.BucklingDiagramY = RobotOM.IRDimBuckDiagramEC3.I_EC3_BD_OTHER
                        o.BucklingDiagramZ = RobotOM.IRDimBuckDiagramEC3.I_EC3_BD_OTHER
                        ' Horizontal bracing still follows memberKind for LatBuckType. The Brace
                        ' branches below differ and always write NULL.
                        If memberKind = 2 Then
                            o.LatBuckType = RobotOM.IRDimLaterBuckTypeEC3.I_EC3_LBT_LATER
                        Else
                            o.LatBuckType = RobotOM.IRDimLaterBuckTypeEC3.I_EC3_LBT_NULL
                        End If
                        ' Bracing-like members get I_EC3_LL_NULL, whereas the other beam usages
                        ' get I_EC3_LL_FROM_HEIGHT.
                        o.LoadLevel = RobotOM.IRDimLoadLevelEC3.I_EC3_LL_NULL
                        o.LoadTypeY = RobotOM.IRDimLoadTypeEC3.I_EC3_LT_APPL_TOP
                        o.LoadTypeZ = RobotOM.IRDimLoadTypeEC3.I_EC3_LT_APPL_TOP
                    Else
                        o.BucklingDiagramY = RobotOM.IRDimBuckDiagramEC3.I_EC3_BD_VAR1_B
                        o.BucklingDiagramZ = RobotOM.IRDimBuckDiagramEC3.I_EC3_BD_VAR1_B
                        If memberKind = 2 Then
                            o.LatBuckType = RobotOM.IRDimLaterBuckTypeEC3.I_EC3_LBT_LATER
                        Else
                            o.LatBuckType = RobotOM.IRDimLaterBuckTypeEC3.I_EC3_LBT_NULL
                        End If
                        o.LatCoeffLowerFlange = RobotOM.IRDimLatBuckCoeffDiagramEC3.I_EC3_LBCD_CONST
                        o.LatCoeffUpperFlange = RobotOM.IRDimLatBuckCoeffDiagramEC3.I_EC3_LBCD_CONST
                        o.LoadLevel = RobotOM.IRDimLoadLevelEC3.I_EC3_LL_FROM_HEIGHT
                        o.LoadTypeY = RobotOM.IRDimLoadTypeEC3.I_EC3_LT_APPL_TOP
                        o.LoadTypeZ = RobotOM.IRDimLoadTypeEC3.I_EC3_LT_APPL_TOP
                    End If
                End If
                ' The Brace branches all write the same values and ignore memberKind, so (Brace,
                ' VerticalBracing, 2) still gets LatBuckType NULL and load level NULL.
                If elementType = Autodesk.Revit.DB.Structure.StructuralType.Brace Then
                    If usage = Autodesk.Revit.DB.Structure.StructuralInstanceUsage.VerticalBracing Then
                        o.BucklingDiagramY = RobotOM.IRDimBuckDiagramEC3.I_EC3_BD_OTHER
                        o.BucklingDiagramZ = RobotOM.IRDimBuckDiagramEC3.I_EC3_BD_OTHER
                        o.LatBuckType = RobotOM.IRDimLaterBuckTypeEC3.I_EC3_LBT_NULL
                        o.LoadLevel = RobotOM.IRDimLoadLevelEC3.I_EC3_LL_NULL
                        o.LoadTypeY = RobotOM.IRDimLoadTypeEC3.I_EC3_LT_APPL_TOP
                        o.LoadTypeZ = RobotOM.IRDimLoadTypeEC3.I_EC3_LT_APPL_TOP
                    ElseIf usage = Autodesk.Revit.DB.Structure.StructuralInstanceUsage.KneeBracing Then
                        o.BucklingDiagramY = RobotOM.IRDimBuckDiagramEC3.I_EC3_BD_OTHER
                        o.BucklingDiagramZ = RobotOM.IRDimBuckDiagramEC3.I_EC3_BD_OTHER
                        o.LatBuckType = RobotOM.IRDimLaterBuckTypeEC3.I_EC3_LBT_NULL
                        o.LoadLevel = RobotOM.IRDimLoadLevelEC3.I_EC3_LL_NULL
                        o.LoadTypeY = RobotOM.IRDimLoadTypeEC3.I_EC3_LT_APPL_TOP
                        o.LoadTypeZ = RobotOM.IRDimLoadTypeEC3.I_EC3_LT_APPL_TOP
                    Else
                        o.BucklingDiagramY = RobotOM.IRDimBuckDiagramEC3.I_EC3_BD_OTHER
                        o.BucklingDiagramZ = RobotOM.IRDimBuckDiagramEC3.I_EC3_BD_OTHER
                        o.LatBuckType = RobotOM.IRDimLaterBuckTypeEC3.I_EC3_LBT_NULL
                        o.LoadLevel = RobotOM.IRDimLoadLevelEC3.I_EC3_LL_NULL
                        o.LoadTypeY = RobotOM.IRDimLoadTypeEC3.I_EC3_LT_APPL_TOP
                        o.LoadTypeZ = RobotOM.IRDimLoadTypeEC3.I_EC3_LT_APPL_TOP
                    End If
                End If
                ' Columns use uniform load types on both axes, unlike beams, which use
                ' applied-on-top.
                If elementType = Autodesk.Revit.DB.Structure.StructuralType.Column Then
                    ' Traced LatBuckType for columns: kind 0 gives NULL, kinds 2 and 3 give LATER,
                    ' and any other kind, including 1, gives NULL. Every column kind also writes
                    ' CONST flange coefficients and load level NULL.
                    If memberKind = 0 Then
                        o.BucklingDiagramY = RobotOM.IRDimBuckDiagramEC3.I_EC3_BD_VAR1_B
                        o.BucklingDiagramZ = RobotOM.IRDimBuckDiagramEC3.I_EC3_BD_VAR1_B
                        o.LatBuckType = RobotOM.IRDimLaterBuckTypeEC3.I_EC3_LBT_NULL
                        o.LatCoeffLowerFlange = RobotOM.IRDimLatBuckCoeffDiagramEC3.I_EC3_LBCD_CONST
                        o.LatCoeffUpperFlange = RobotOM.IRDimLatBuckCoeffDiagramEC3.I_EC3_LBCD_CONST
                        o.LoadLevel = RobotOM.IRDimLoadLevelEC3.I_EC3_LL_NULL
                        o.LoadTypeY = RobotOM.IRDimLoadTypeEC3.I_EC3_LT_UNIFORM
                        o.LoadTypeZ = RobotOM.IRDimLoadTypeEC3.I_EC3_LT_UNIFORM
                    ElseIf memberKind = 2 Then
                        o.BucklingDiagramY = RobotOM.IRDimBuckDiagramEC3.I_EC3_BD_OTHER
                        o.BucklingDiagramZ = RobotOM.IRDimBuckDiagramEC3.I_EC3_BD_OTHER
                        o.LatBuckType = RobotOM.IRDimLaterBuckTypeEC3.I_EC3_LBT_LATER
                        o.LatCoeffLowerFlange = RobotOM.IRDimLatBuckCoeffDiagramEC3.I_EC3_LBCD_CONST
                        o.LatCoeffUpperFlange = RobotOM.IRDimLatBuckCoeffDiagramEC3.I_EC3_LBCD_CONST
                        o.LoadLevel = RobotOM.IRDimLoadLevelEC3.I_EC3_LL_NULL
                        o.LoadTypeY = RobotOM.IRDimLoadTypeEC3.I_EC3_LT_UNIFORM
                        o.LoadTypeZ = RobotOM.IRDimLoadTypeEC3.I_EC3_LT_UNIFORM
                    ElseIf memberKind = 3 Then
                        o.BucklingDiagramY = RobotOM.IRDimBuckDiagramEC3.I_EC3_BD_OTHER
                        o.BucklingDiagramZ = RobotOM.IRDimBuckDiagramEC3.I_EC3_BD_OTHER
                        o.LatBuckType = RobotOM.IRDimLaterBuckTypeEC3.I_EC3_LBT_LATER
                        o.LatCoeffLowerFlange = RobotOM.IRDimLatBuckCoeffDiagramEC3.I_EC3_LBCD_CONST
                        o.LatCoeffUpperFlange = RobotOM.IRDimLatBuckCoeffDiagramEC3.I_EC3_LBCD_CONST
                        o.LoadLevel = RobotOM.IRDimLoadLevelEC3.I_EC3_LL_NULL
                        o.LoadTypeY = RobotOM.IRDimLoadTypeEC3.I_EC3_LT_UNIFORM
                        o.LoadTypeZ = RobotOM.IRDimLoadTypeEC3.I_EC3_LT_UNIFORM
                    Else
                        o.BucklingDiagramY = RobotOM.IRDimBuckDiagramEC3.I_EC3_BD_OTHER
                        o.BucklingDiagramZ = RobotOM.IRDimBuckDiagramEC3.I_EC3_BD_OTHER
                        o.LatBuckType = RobotOM.IRDimLaterBuckTypeEC3.I_EC3_LBT_NULL
                        o.LatCoeffLowerFlange = RobotOM.IRDimLatBuckCoeffDiagramEC3.I_EC3_LBCD_CONST
                        o.LatCoeffUpperFlange = RobotOM.IRDimLatBuckCoeffDiagramEC3.I_EC3_LBCD_CONST
                        o.LoadLevel = RobotOM.IRDimLoadLevelEC3.I_EC3_LL_NULL
                        o.LoadTypeY = RobotOM.IRDimLoadTypeEC3.I_EC3_LT_UNIFORM
                        o.LoadTypeZ = RobotOM.IRDimLoadTypeEC3.I_EC3_LT_UNIFORM
                    End If
                End If
            End If
            ' NS34 block. It follows the LRFD pattern: LatBuck is written before the type
            ' branches, and lateral columns override it later.
            If ns34Params IsNot Nothing Then
                Dim o As RobotOM.IRDimMembParamsNS34 = ns34Params
                ' Like the other codes, both buckling length coefficients are 1 and are not
                ' overwritten.
                o.BuckLenghtCoeffY = 1
                o.BuckLenghtCoeffZ = 1
                ' (memberKind = 2) And (Beam) uses And, not AndAlso, so both sides are evaluated.
                ' Both are plain comparisons, so the result is the same either way.
                If (memberKind = 2) And (elementType = Autodesk.Revit.DB.Structure.StructuralType.Beam) Then
                    o.LatBuck = -1
                Else
                    o.LatBuck = 0
                End If
                ' Both flange coefficients are CONST for every type, and no branch rewrites them.
                o.LatBuckCoef_LowFlan = RobotOM.IRDimLatBuckCoefDiagramNS34.I_NS34_LBCD_CONST
                o.LatBuckCoef_UppFlan = RobotOM.IRDimLatBuckCoefDiagramNS34.I_NS34_LBCD_CONST
                o.TensAreaNetGros = 1
                ' Beam usages load from bottom height, with loads applied to the bottom or top
                ' flange. HorizontalBracing switches to I_NS34_LL_ALL and OTHER diagrams.
                If elementType = Autodesk.Revit.DB.Structure.StructuralType.Beam Then
                    ' Purlin, Girder, Joist and the Else branch write identical values, so among
                    ' beams only HorizontalBracing gives a different result.
                    If usage = Autodesk.Revit.DB.Structure.StructuralInstanceUsage.Purlin Then
                        o.BucklingDiagramY = RobotOM.IRDimBuckDiagramNS34.I_NS34_BD_VAR1_B
                        o.BucklingDiagramZ = RobotOM.IRDimBuckDiagramNS34.I_NS34_BD_VAR1_B
                        o.LoadLevel = RobotOM.IRDimLoadLevelNS34.I_NS34_LL_FROM_BOT_HEIGHT
                        o.LoadTypeY = RobotOM.IRDimLoadTypeNS34.I_NS34_LT_APPL_TO_BOT_OR_TOP_FLANGE
                        o.LoadTypeZ = RobotOM.IRDimLoadTypeNS34.I_NS34_LT_APPL_TO_BOT_OR_TOP_FLANGE
                    ElseIf usage = Autodesk.Revit.DB.Structure.StructuralInstanceUsage.Girder Then
                        o.BucklingDiagramY = RobotOM.IRDimBuckDiagramNS34.I_NS34_BD_VAR1_B
                        o.BucklingDiagramZ = RobotOM.IRDimBuckDiagramNS34.I_NS34_BD_VAR1_B
                        o.LoadLevel = RobotOM.IRDimLoadLevelNS34.I_NS34_LL_FROM_BOT_HEIGHT
                        o.LoadTypeY = RobotOM.IRDimLoadTypeNS34.I_NS34_LT_APPL_TO_BOT_OR_TOP_FLANGE
                        o.LoadTypeZ = RobotOM.IRDimLoadTypeNS34.I_NS34_LT_APPL_TO_BOT_OR_TOP_FLANGE
                    ElseIf usage = Autodesk.Revit.DB.Structure.StructuralInstanceUsage.Joist Then
                        o.BucklingDiagramY = RobotOM.IRDimBuckDiagramNS34.I_NS34_BD_VAR1_B
                        o.BucklingDiagramZ = RobotOM.IRDimBuckDiagramNS34.I_NS34_BD_VAR1_B
                        o.LoadLevel = RobotOM.IRDimLoadLevelNS34.I_NS34_LL_FROM_BOT_HEIGHT
                        o.LoadTypeY = RobotOM.IRDimLoadTypeNS34.I_NS34_LT_APPL_TO_BOT_OR_TOP_FLANGE
                        o.LoadTypeZ = RobotOM.IRDimLoadTypeNS34.I_NS34_LT_APPL_TO_BOT_OR_TOP_FLANGE
                    ElseIf usage = Autodesk.Revit.DB.Structure.StructuralInstanceUsage.HorizontalBracing Then
                        o.BucklingDiagramY = RobotOM.IRDimBuckDiagramNS34.I_NS34_BD_OTHER
                        o.BucklingDiagramZ = RobotOM.IRDimBuckDiagramNS34.I_NS34_BD_OTHER
                        o.LoadLevel = RobotOM.IRDimLoadLevelNS34.I_NS34_LL_ALL
                        o.LoadTypeY = RobotOM.IRDimLoadTypeNS34.I_NS34_LT_APPL_TO_BOT_OR_TOP_FLANGE
                        o.LoadTypeZ = RobotOM.IRDimLoadTypeNS34.I_NS34_LT_APPL_TO_BOT_OR_TOP_FLANGE
                    Else
                        o.BucklingDiagramY = RobotOM.IRDimBuckDiagramNS34.I_NS34_BD_VAR1_B
                        o.BucklingDiagramZ = RobotOM.IRDimBuckDiagramNS34.I_NS34_BD_VAR1_B
                        o.LoadLevel = RobotOM.IRDimLoadLevelNS34.I_NS34_LL_FROM_BOT_HEIGHT
                        o.LoadTypeY = RobotOM.IRDimLoadTypeNS34.I_NS34_LT_APPL_TO_BOT_OR_TOP_FLANGE
                        o.LoadTypeZ = RobotOM.IRDimLoadTypeNS34.I_NS34_LT_APPL_TO_BOT_OR_TOP_FLANGE
                    End If
                End If
                ' Every brace usage receives the same values as a horizontal-bracing beam. LatBuck
                ' stays at 0 because braces are not Beams.
                If elementType = Autodesk.Revit.DB.Structure.StructuralType.Brace Then
                    If usage = Autodesk.Revit.DB.Structure.StructuralInstanceUsage.VerticalBracing Then
                        o.BucklingDiagramY = RobotOM.IRDimBuckDiagramNS34.I_NS34_BD_OTHER
                        o.BucklingDiagramZ = RobotOM.IRDimBuckDiagramNS34.I_NS34_BD_OTHER
                        o.LoadLevel = RobotOM.IRDimLoadLevelNS34.I_NS34_LL_ALL
                        o.LoadTypeY = RobotOM.IRDimLoadTypeNS34.I_NS34_LT_APPL_TO_BOT_OR_TOP_FLANGE
                        o.LoadTypeZ = RobotOM.IRDimLoadTypeNS34.I_NS34_LT_APPL_TO_BOT_OR_TOP_FLANGE
                    ElseIf usage = Autodesk.Revit.DB.Structure.StructuralInstanceUsage.KneeBracing Then
                        o.BucklingDiagramY = RobotOM.IRDimBuckDiagramNS34.I_NS34_BD_OTHER
                        o.BucklingDiagramZ = RobotOM.IRDimBuckDiagramNS34.I_NS34_BD_OTHER
                        o.LoadLevel = RobotOM.IRDimLoadLevelNS34.I_NS34_LL_ALL
                        o.LoadTypeY = RobotOM.IRDimLoadTypeNS34.I_NS34_LT_APPL_TO_BOT_OR_TOP_FLANGE
                        o.LoadTypeZ = RobotOM.IRDimLoadTypeNS34.I_NS34_LT_APPL_TO_BOT_OR_TOP_FLANGE
                    Else
                        o.BucklingDiagramY = RobotOM.IRDimBuckDiagramNS34.I_NS34_BD_OTHER
                        o.BucklingDiagramZ = RobotOM.IRDimBuckDiagramNS34.I_NS34_BD_OTHER
                        o.LoadLevel = RobotOM.IRDimLoadLevelNS34.I_NS34_LL_ALL
                        o.LoadTypeY = RobotOM.IRDimLoadTypeNS34.I_NS34_LT_APPL_TO_BOT_OR_TOP_FLANGE
                        o.LoadTypeZ = RobotOM.IRDimLoadTypeNS34.I_NS34_LT_APPL_TO_BOT_OR_TOP_FLANGE
                    End If
                End If
                ' All column kinds get I_NS34_LL_ALL and uniform load types. Only the buckling
                ' diagram changes, and it is VAR1_B for the hanger.
                If elementType = Autodesk.Revit.DB.Structure.StructuralType.Column Then
                    If memberKind = 0 Then
                        o.BucklingDiagramY = RobotOM.IRDimBuckDiagramNS34.I_NS34_BD_VAR1_B
                        o.BucklingDiagramZ = RobotOM.IRDimBuckDiagramNS34.I_NS34_BD_VAR1_B
                        o.LoadLevel = RobotOM.IRDimLoadLevelNS34.I_NS34_LL_ALL
                        o.LoadTypeY = RobotOM.IRDimLoadTypeNS34.I_NS34_LT_UNIFORM
                        o.LoadTypeZ = RobotOM.IRDimLoadTypeNS34.I_NS34_LT_UNIFORM
                    ElseIf memberKind = 2 Then
                        ' This overrides the LatBuck value of 0 written for non-beams at the top
                        ' of this block.
                        o.LatBuck = -1
                        o.BucklingDiagramY = RobotOM.IRDimBuckDiagramNS34.I_NS34_BD_OTHER
                        o.BucklingDiagramZ = RobotOM.IRDimBuckDiagramNS34.I_NS34_BD_OTHER
                        o.LoadLevel = RobotOM.IRDimLoadLevelNS34.I_NS34_LL_ALL
                        o.LoadTypeY = RobotOM.IRDimLoadTypeNS34.I_NS34_LT_UNIFORM
                        o.LoadTypeZ = RobotOM.IRDimLoadTypeNS34.I_NS34_LT_UNIFORM
                    ElseIf memberKind = 3 Then
                        ' Kind 3 and the Else branch match kind 2 except that their LatBuck stays
                        ' 0.
                        o.BucklingDiagramY = RobotOM.IRDimBuckDiagramNS34.I_NS34_BD_OTHER
                        o.BucklingDiagramZ = RobotOM.IRDimBuckDiagramNS34.I_NS34_BD_OTHER
                        o.LoadLevel = RobotOM.IRDimLoadLevelNS34.I_NS34_LL_ALL
                        o.LoadTypeY = RobotOM.IRDimLoadTypeNS34.I_NS34_LT_UNIFORM
                        o.LoadTypeZ = RobotOM.IRDimLoadTypeNS34.I_NS34_LT_UNIFORM
                    Else
                        o.BucklingDiagramY = RobotOM.IRDimBuckDiagramNS34.I_NS34_BD_OTHER
                        o.BucklingDiagramZ = RobotOM.IRDimBuckDiagramNS34.I_NS34_BD_OTHER
                        o.LoadLevel = RobotOM.IRDimLoadLevelNS34.I_NS34_LL_ALL
                        o.LoadTypeY = RobotOM.IRDimLoadTypeNS34.I_NS34_LT_UNIFORM
                        o.LoadTypeZ = RobotOM.IRDimLoadTypeNS34.I_NS34_LT_UNIFORM
                    End If
                End If
            End If
            ' CM66 block. There is no LatBuck flag here; lateral behaviour is chosen through
            ' LatBuckType.
            If cm66Params IsNot Nothing Then
                Dim o As RobotOM.IRDimMembParamsCM66 = cm66Params
                ' The buckling length coefficients, both flange coefficients and TensAreaNetGros
                ' are fixed for every type before the branches run.
                o.BuckLenghtCoeffY = 1
                o.BuckLenghtCoeffZ = 1
                o.LatBuckCoef_LowFlan = RobotOM.IRDimLatBuckCoefDiagramCM66.I_CM66_LBCD_CONST
                o.LatBuckCoef_UppFlan = RobotOM.IRDimLatBuckCoefDiagramCM66.I_CM66_LBCD_CONST
                o.TensAreaNetGros = 1
                ' Load level is FROM_BOT_HEIGHT for every beam usage except HorizontalBracing,
                ' which gets ALL together with OTHER diagrams.
                If elementType = Autodesk.Revit.DB.Structure.StructuralType.Beam Then
                    If usage = Autodesk.Revit.DB.Structure.StructuralInstanceUsage.Purlin Then
                        o.BucklingDiagramY = RobotOM.IRDimBuckDiagramCM66.I_CM66_BD_VAR1_B
                        o.BucklingDiagramZ = RobotOM.IRDimBuckDiagramCM66.I_CM66_BD_VAR1_B
                        ' memberKind 2 selects I_CM66_LBT_LATER. Every other kind gets
                        ' LATER_WITHOUT_CB_COEFF.
                        If memberKind = 2 Then
                            o.LatBuckType = RobotOM.IRDimLaterBuckTypeCM66.I_CM66_LBT_LATER
                        Else
                            o.LatBuckType = RobotOM.IRDimLaterBuckTypeCM66.I_CM66_LBT_LATER_WITHOUT_CB_COEFF
                        End If
                        o.LoadLevel = RobotOM.IRDimLoadLevelCM66.I_CM66_LL_FROM_BOT_HEIGHT
                        o.LoadTypeY = RobotOM.IRDimLoadTypeCM66.I_CM66_LT_APPL_TO_BOT_OR_TOP_FLANGE
                        o.LoadTypeZ = RobotOM.IRDimLoadTypeCM66.I_CM66_LT_APPL_TO_BOT_OR_TOP_FLANGE
                    ElseIf usage = Autodesk.Revit.DB.Structure.StructuralInstanceUsage.Girder Then
                        o.BucklingDiagramY = RobotOM.IRDimBuckDiagramCM66.I_CM66_BD_VAR1_B
                        o.BucklingDiagramZ = RobotOM.IRDimBuckDiagramCM66.I_CM66_BD_VAR1_B
                        If memberKind = 2 Then
                            o.LatBuckType = RobotOM.IRDimLaterBuckTypeCM66.I_CM66_LBT_LATER
                        Else
                            o.LatBuckType = RobotOM.IRDimLaterBuckTypeCM66.I_CM66_LBT_LATER_WITHOUT_CB_COEFF
                        End If
                        o.LoadLevel = RobotOM.IRDimLoadLevelCM66.I_CM66_LL_FROM_BOT_HEIGHT
                        o.LoadTypeY = RobotOM.IRDimLoadTypeCM66.I_CM66_LT_APPL_TO_BOT_OR_TOP_FLANGE
                        o.LoadTypeZ = RobotOM.IRDimLoadTypeCM66.I_CM66_LT_APPL_TO_BOT_OR_TOP_FLANGE
                    ElseIf usage = Autodesk.Revit.DB.Structure.StructuralInstanceUsage.Joist Then
                        o.BucklingDiagramY = RobotOM.IRDimBuckDiagramCM66.I_CM66_BD_VAR1_B
                        o.BucklingDiagramZ = RobotOM.IRDimBuckDiagramCM66.I_CM66_BD_VAR1_B
                        If memberKind = 2 Then
                            o.LatBuckType = RobotOM.IRDimLaterBuckTypeCM66.I_CM66_LBT_LATER
                        Else
                            o.LatBuckType = RobotOM.IRDimLaterBuckTypeCM66.I_CM66_LBT_LATER_WITHOUT_CB_COEFF
                        End If
                        o.LoadLevel = RobotOM.IRDimLoadLevelCM66.I_CM66_LL_FROM_BOT_HEIGHT
                        o.LoadTypeY = RobotOM.IRDimLoadTypeCM66.I_CM66_LT_APPL_TO_BOT_OR_TOP_FLANGE
                        o.LoadTypeZ = RobotOM.IRDimLoadTypeCM66.I_CM66_LT_APPL_TO_BOT_OR_TOP_FLANGE
                    ElseIf usage = Autodesk.Revit.DB.Structure.StructuralInstanceUsage.HorizontalBracing Then
                        o.BucklingDiagramY = RobotOM.IRDimBuckDiagramCM66.I_CM66_BD_OTHER
                        o.BucklingDiagramZ = RobotOM.IRDimBuckDiagramCM66.I_CM66_BD_OTHER
                        If memberKind = 2 Then
                            o.LatBuckType = RobotOM.IRDimLaterBuckTypeCM66.I_CM66_LBT_LATER
                        Else
                            o.LatBuckType = RobotOM.IRDimLaterBuckTypeCM66.I_CM66_LBT_LATER_WITHOUT_CB_COEFF
                        End If
                        o.LoadLevel = RobotOM.IRDimLoadLevelCM66.I_CM66_LL_ALL
                        o.LoadTypeY = RobotOM.IRDimLoadTypeCM66.I_CM66_LT_APPL_TO_BOT_OR_TOP_FLANGE
                        o.LoadTypeZ = RobotOM.IRDimLoadTypeCM66.I_CM66_LT_APPL_TO_BOT_OR_TOP_FLANGE
                    Else
                        o.BucklingDiagramY = RobotOM.IRDimBuckDiagramCM66.I_CM66_BD_VAR1_B
                        o.BucklingDiagramZ = RobotOM.IRDimBuckDiagramCM66.I_CM66_BD_VAR1_B
                        If memberKind = 2 Then
                            o.LatBuckType = RobotOM.IRDimLaterBuckTypeCM66.I_CM66_LBT_LATER
                        Else
                            o.LatBuckType = RobotOM.IRDimLaterBuckTypeCM66.I_CM66_LBT_LATER_WITHOUT_CB_COEFF
                        End If
                        o.LoadLevel = RobotOM.IRDimLoadLevelCM66.I_CM66_LL_FROM_BOT_HEIGHT
                        o.LoadTypeY = RobotOM.IRDimLoadTypeCM66.I_CM66_LT_APPL_TO_BOT_OR_TOP_FLANGE
                        o.LoadTypeZ = RobotOM.IRDimLoadTypeCM66.I_CM66_LT_APPL_TO_BOT_OR_TOP_FLANGE
                    End If
                End If
                ' Braces always get LATER_WITHOUT_CB_COEFF whatever memberKind is, together with
                ' load level ALL and OTHER diagrams.
                If elementType = Autodesk.Revit.DB.Structure.StructuralType.Brace Then
                    If usage = Autodesk.Revit.DB.Structure.StructuralInstanceUsage.VerticalBracing Then
                        o.BucklingDiagramY = RobotOM.IRDimBuckDiagramCM66.I_CM66_BD_OTHER
                        o.BucklingDiagramZ = RobotOM.IRDimBuckDiagramCM66.I_CM66_BD_OTHER
                        o.LatBuckType = RobotOM.IRDimLaterBuckTypeCM66.I_CM66_LBT_LATER_WITHOUT_CB_COEFF
                        o.LoadLevel = RobotOM.IRDimLoadLevelCM66.I_CM66_LL_ALL
                        o.LoadTypeY = RobotOM.IRDimLoadTypeCM66.I_CM66_LT_APPL_TO_BOT_OR_TOP_FLANGE
                        o.LoadTypeZ = RobotOM.IRDimLoadTypeCM66.I_CM66_LT_APPL_TO_BOT_OR_TOP_FLANGE
                    ElseIf usage = Autodesk.Revit.DB.Structure.StructuralInstanceUsage.KneeBracing Then
                        o.BucklingDiagramY = RobotOM.IRDimBuckDiagramCM66.I_CM66_BD_OTHER
                        o.BucklingDiagramZ = RobotOM.IRDimBuckDiagramCM66.I_CM66_BD_OTHER
                        o.LatBuckType = RobotOM.IRDimLaterBuckTypeCM66.I_CM66_LBT_LATER_WITHOUT_CB_COEFF
                        o.LoadLevel = RobotOM.IRDimLoadLevelCM66.I_CM66_LL_ALL
                        o.LoadTypeY = RobotOM.IRDimLoadTypeCM66.I_CM66_LT_APPL_TO_BOT_OR_TOP_FLANGE
                        o.LoadTypeZ = RobotOM.IRDimLoadTypeCM66.I_CM66_LT_APPL_TO_BOT_OR_TOP_FLANGE
                    Else
                        o.BucklingDiagramY = RobotOM.IRDimBuckDiagramCM66.I_CM66_BD_OTHER
                        o.BucklingDiagramZ = RobotOM.IRDimBuckDiagramCM66.I_CM66_BD_OTHER
                        o.LatBuckType = RobotOM.IRDimLaterBuckTypeCM66.I_CM66_LBT_LATER_WITHOUT_CB_COEFF
                        o.LoadLevel = RobotOM.IRDimLoadLevelCM66.I_CM66_LL_ALL
                        o.LoadTypeY = RobotOM.IRDimLoadTypeCM66.I_CM66_LT_APPL_TO_BOT_OR_TOP_FLANGE
                        o.LoadTypeZ = RobotOM.IRDimLoadTypeCM66.I_CM66_LT_APPL_TO_BOT_OR_TOP_FLANGE

                    End If
                End If

                ' The hanger and lateral column kinds set LatBuckType. Kind 3 and the fallback do
                ' not, so for those the object keeps its current LatBuckType.
                If elementType = Autodesk.Revit.DB.Structure.StructuralType.Column Then
                    ' All column kinds share load level ALL and uniform load types. Only the
                    ' diagrams differ, plus LatBuckType for kinds 0 and 2; VAR1_B is used for the
                    ' hanger alone.
                    If memberKind = 0 Then
                        o.BucklingDiagramY = RobotOM.IRDimBuckDiagramCM66.I_CM66_BD_VAR1_B
                        o.BucklingDiagramZ = RobotOM.IRDimBuckDiagramCM66.I_CM66_BD_VAR1_B
                        o.LatBuckType = RobotOM.IRDimLaterBuckTypeCM66.I_CM66_LBT_LATER_WITHOUT_CB_COEFF
                        o.LoadLevel = RobotOM.IRDimLoadLevelCM66.I_CM66_LL_ALL
                        o.LoadTypeY = RobotOM.IRDimLoadTypeCM66.I_CM66_LT_UNIFORM
                        o.LoadTypeZ = RobotOM.IRDimLoadTypeCM66.I_CM66_LT_UNIFORM
                    ElseIf memberKind = 2 Then
                        o.BucklingDiagramY = RobotOM.IRDimBuckDiagramCM66.I_CM66_BD_OTHER
                        o.BucklingDiagramZ = RobotOM.IRDimBuckDiagramCM66.I_CM66_BD_OTHER
                        o.LatBuckType = RobotOM.IRDimLaterBuckTypeCM66.I_CM66_LBT_LATER
                        o.LoadLevel = RobotOM.IRDimLoadLevelCM66.I_CM66_LL_ALL
                        o.LoadTypeY = RobotOM.IRDimLoadTypeCM66.I_CM66_LT_UNIFORM
                        o.LoadTypeZ = RobotOM.IRDimLoadTypeCM66.I_CM66_LT_UNIFORM
                    ElseIf memberKind = 3 Then
                        o.BucklingDiagramY = RobotOM.IRDimBuckDiagramCM66.I_CM66_BD_OTHER
                        o.BucklingDiagramZ = RobotOM.IRDimBuckDiagramCM66.I_CM66_BD_OTHER
                        o.LoadLevel = RobotOM.IRDimLoadLevelCM66.I_CM66_LL_ALL
                        o.LoadTypeY = RobotOM.IRDimLoadTypeCM66.I_CM66_LT_UNIFORM
                        o.LoadTypeZ = RobotOM.IRDimLoadTypeCM66.I_CM66_LT_UNIFORM
                    Else
                        o.BucklingDiagramY = RobotOM.IRDimBuckDiagramCM66.I_CM66_BD_OTHER
                        o.BucklingDiagramZ = RobotOM.IRDimBuckDiagramCM66.I_CM66_BD_OTHER
                        o.LoadLevel = RobotOM.IRDimLoadLevelCM66.I_CM66_LL_ALL
                        o.LoadTypeY = RobotOM.IRDimLoadTypeCM66.I_CM66_LT_UNIFORM
                        o.LoadTypeZ = RobotOM.IRDimLoadTypeCM66.I_CM66_LT_UNIFORM
                    End If
                End If
            End If
            ' ApplyBritishDesignParams checks both British fields itself. When both are set, it
            ' runs twice and each object is written twice with the same constant values.
            If bs59Params IsNot Nothing Then
                ' memberKind is passed on unchanged. Inside ApplyBritishDesignParams, only the
                ' column branches read it.
                ApplyBritishDesignParams(elementType, usage, memberKind)
            End If
            If bs592000Params IsNot Nothing Then
                ApplyBritishDesignParams(elementType, usage, memberKind)
            End If
        End Sub
        ''' <summary>
        ''' Fills BS59 and BS59_2000 defaults. The two blocks are identical apart from the enum
        ''' types and the flange coefficient constant. For beams, memberKind is ignored and only
        ''' usage decides.
        ''' </summary>
        Private Sub ApplyBritishDesignParams(ByVal elementType As Autodesk.Revit.DB.Structure.StructuralType, ByVal usage As Autodesk.Revit.DB.Structure.StructuralInstanceUsage, Optional ByVal memberKind As Integer = 1)
            ' Each British field is tested again here, so when only one of them is set, a call
            ' writes only that object.
            If bs59Params IsNot Nothing Then
                ' bs59Params is Object, so this assignment is a run-time cast. It fails with
                ' InvalidCastException if the object does not implement IRDimMembParamsBS59.
                Dim k As RobotOM.IRDimMembParamsBS59 = bs59Params
                ' For every type, both buckling length coefficients are 1 and both flange length
                ' coefficients are CONST_L, and no branch rewrites them.
                k.BuckLengthCoeffY = 1
                k.BuckLengthCoeffZ = 1
                k.LatBuckLengthCoef_LowFlan = RobotOM.IRDimLatBuckLengthCoefDiagramBS59.I_BS59_LBLCD_CONST_L
                k.LatBuckLengthCoef_UppFlan = RobotOM.IRDimLatBuckLengthCoefDiagramBS59.I_BS59_LBLCD_CONST_L
                ' Purlin, Girder and Joist get the CONSTF lateral type. A plain beam (the Else
                ' branch) gets VAR1CONSTF buckling but the OTHER_L lateral type.
                If elementType = Autodesk.Revit.DB.Structure.StructuralType.Beam Then
                    If usage = Autodesk.Revit.DB.Structure.StructuralInstanceUsage.Purlin Then
                        k.BucklingDiagramY = RobotOM.IRDimBuckDiagramBS59.I_BS59_BD_VAR1CONSTF
                        k.BucklingDiagramZ = RobotOM.IRDimBuckDiagramBS59.I_BS59_BD_VAR1CONSTF
                        k.LatBuckType = RobotOM.IRDimLaterBuckTypeBS59.I_BS59_LBT_CONSTF
                    ElseIf usage = Autodesk.Revit.DB.Structure.StructuralInstanceUsage.Girder Then
                        k.BucklingDiagramY = RobotOM.IRDimBuckDiagramBS59.I_BS59_BD_VAR1CONSTF
                        k.BucklingDiagramZ = RobotOM.IRDimBuckDiagramBS59.I_BS59_BD_VAR1CONSTF
                        k.LatBuckType = RobotOM.IRDimLaterBuckTypeBS59.I_BS59_LBT_CONSTF
                    ElseIf usage = Autodesk.Revit.DB.Structure.StructuralInstanceUsage.Joist Then
                        k.BucklingDiagramY = RobotOM.IRDimBuckDiagramBS59.I_BS59_BD_VAR1CONSTF
                        k.BucklingDiagramZ = RobotOM.IRDimBuckDiagramBS59.I_BS59_BD_VAR1CONSTF
                        k.LatBuckType = RobotOM.IRDimLaterBuckTypeBS59.I_BS59_LBT_CONSTF
                    ElseIf usage = Autodesk.Revit.DB.Structure.StructuralInstanceUsage.HorizontalBracing Then
                        ' Horizontal bracing is the only beam usage with OTHER_L buckling
                        ' diagrams.
                        k.BucklingDiagramY = RobotOM.IRDimBuckDiagramBS59.I_BS59_BD_OTHER_L
                        k.BucklingDiagramZ = RobotOM.IRDimBuckDiagramBS59.I_BS59_BD_OTHER_L
                        k.LatBuckType = RobotOM.IRDimLaterBuckTypeBS59.I_BS59_LBT_OTHER_L
                    Else
                        k.BucklingDiagramY = RobotOM.IRDimBuckDiagramBS59.I_BS59_BD_VAR1CONSTF
                        k.BucklingDiagramZ = RobotOM.IRDimBuckDiagramBS59.I_BS59_BD_VAR1CONSTF
                        k.LatBuckType = RobotOM.IRDimLaterBuckTypeBS59.I_BS59_LBT_OTHER_L
                    End If
                End If
                ' Every brace usage writes OTHER_L for both diagrams and for the lateral type, so
                ' neither memberKind nor usage changes the result.
                If elementType = Autodesk.Revit.DB.Structure.StructuralType.Brace Then
                    If usage = Autodesk.Revit.DB.Structure.StructuralInstanceUsage.VerticalBracing Then
                        k.BucklingDiagramY = RobotOM.IRDimBuckDiagramBS59.I_BS59_BD_OTHER_L
                        k.BucklingDiagramZ = RobotOM.IRDimBuckDiagramBS59.I_BS59_BD_OTHER_L
                        k.LatBuckType = RobotOM.IRDimLaterBuckTypeBS59.I_BS59_LBT_OTHER_L
                    ElseIf usage = Autodesk.Revit.DB.Structure.StructuralInstanceUsage.KneeBracing Then
                        k.BucklingDiagramY = RobotOM.IRDimBuckDiagramBS59.I_BS59_BD_OTHER_L
                        k.BucklingDiagramZ = RobotOM.IRDimBuckDiagramBS59.I_BS59_BD_OTHER_L
                        k.LatBuckType = RobotOM.IRDimLaterBuckTypeBS59.I_BS59_LBT_OTHER_L
                    Else
                        k.BucklingDiagramY = RobotOM.IRDimBuckDiagramBS59.I_BS59_BD_OTHER_L
                        k.BucklingDiagramZ = RobotOM.IRDimBuckDiagramBS59.I_BS59_BD_OTHER_L
                        k.LatBuckType = RobotOM.IRDimLaterBuckTypeBS59.I_BS59_LBT_OTHER_L
                    End If
                End If

                ' Only a lateral column (memberKind 2) gets the CONSTF lateral type. The hanger
                ' (0) is the only kind with VAR1CONSTF buckling.
                If elementType = Autodesk.Revit.DB.Structure.StructuralType.Column Then
                    If memberKind = 0 Then
                        k.BucklingDiagramY = RobotOM.IRDimBuckDiagramBS59.I_BS59_BD_VAR1CONSTF
                        k.BucklingDiagramZ = RobotOM.IRDimBuckDiagramBS59.I_BS59_BD_VAR1CONSTF
                        k.LatBuckType = RobotOM.IRDimLaterBuckTypeBS59.I_BS59_LBT_OTHER_L
                    ElseIf memberKind = 2 Then
                        k.BucklingDiagramY = RobotOM.IRDimBuckDiagramBS59.I_BS59_BD_OTHER_L
                        k.BucklingDiagramZ = RobotOM.IRDimBuckDiagramBS59.I_BS59_BD_OTHER_L
                        k.LatBuckType = RobotOM.IRDimLaterBuckTypeBS59.I_BS59_LBT_CONSTF
                    ElseIf memberKind = 3 Then
                        k.BucklingDiagramY = RobotOM.IRDimBuckDiagramBS59.I_BS59_BD_OTHER_L
                        k.BucklingDiagramZ = RobotOM.IRDimBuckDiagramBS59.I_BS59_BD_OTHER_L
                        k.LatBuckType = RobotOM.IRDimLaterBuckTypeBS59.I_BS59_LBT_OTHER_L
                    Else
                        k.BucklingDiagramY = RobotOM.IRDimBuckDiagramBS59.I_BS59_BD_OTHER_L
                        k.BucklingDiagramZ = RobotOM.IRDimBuckDiagramBS59.I_BS59_BD_OTHER_L
                        k.LatBuckType = RobotOM.IRDimLaterBuckTypeBS59.I_BS59_LBT_OTHER_L
                    End If
                End If
            End If
            ' Same rules as the BS59 block above, applied to the BS59_2000 enum values.
            If bs592000Params IsNot Nothing Then
                ' This is the same run-time conversion as for the BS59 field, here to
                ' IRDimMembParamsBS59_2000. It raises InvalidCastException if the object lacks
                ' that interface.
                Dim k As RobotOM.IRDimMembParamsBS59_2000 = bs592000Params
                k.BuckLengthCoeffY = 1
                k.BuckLengthCoeffZ = 1
                ' The flange coefficient constant for this code is I_NA_CONST_L, not a
                ' BS59_2000-prefixed name.
                k.LatBuckLengthCoef_LowFlan = RobotOM.IRDimLatBuckLengthCoefDiagramBS59_2000.I_NA_CONST_L
                k.LatBuckLengthCoef_UppFlan = RobotOM.IRDimLatBuckLengthCoefDiagramBS59_2000.I_NA_CONST_L
                If elementType = Autodesk.Revit.DB.Structure.StructuralType.Beam Then
                    If usage = Autodesk.Revit.DB.Structure.StructuralInstanceUsage.Purlin Then
                        k.BucklingDiagramY = RobotOM.IRDimBuckDiagramBS59_2000.I_BS59_2000_BD_VAR1CONSTF
                        k.BucklingDiagramZ = RobotOM.IRDimBuckDiagramBS59_2000.I_BS59_2000_BD_VAR1CONSTF
                        k.LatBuckType = RobotOM.IRDimLaterBuckTypeBS59_2000.I_BS59_2000_LBT_CONSTF
                    ElseIf usage = Autodesk.Revit.DB.Structure.StructuralInstanceUsage.Girder Then
                        k.BucklingDiagramY = RobotOM.IRDimBuckDiagramBS59_2000.I_BS59_2000_BD_VAR1CONSTF
                        k.BucklingDiagramZ = RobotOM.IRDimBuckDiagramBS59_2000.I_BS59_2000_BD_VAR1CONSTF
                        k.LatBuckType = RobotOM.IRDimLaterBuckTypeBS59_2000.I_BS59_2000_LBT_CONSTF
                    ElseIf usage = Autodesk.Revit.DB.Structure.StructuralInstanceUsage.Joist Then
                        k.BucklingDiagramY = RobotOM.IRDimBuckDiagramBS59_2000.I_BS59_2000_BD_VAR1CONSTF
                        k.BucklingDiagramZ = RobotOM.IRDimBuckDiagramBS59_2000.I_BS59_2000_BD_VAR1CONSTF
                        k.LatBuckType = RobotOM.IRDimLaterBuckTypeBS59_2000.I_BS59_2000_LBT_CONSTF
                    ElseIf usage = Autodesk.Revit.DB.Structure.StructuralInstanceUsage.HorizontalBracing Then
                        k.BucklingDiagramY = RobotOM.IRDimBuckDiagramBS59_2000.I_BS59_2000_BD_OTHER_L
                        k.BucklingDiagramZ = RobotOM.IRDimBuckDiagramBS59_2000.I_BS59_2000_BD_OTHER_L
                        k.LatBuckType = RobotOM.IRDimLaterBuckTypeBS59_2000.I_BS59_2000_LBT_OTHER_L
                    Else
                        k.BucklingDiagramY = RobotOM.IRDimBuckDiagramBS59_2000.I_BS59_2000_BD_VAR1CONSTF
                        k.BucklingDiagramZ = RobotOM.IRDimBuckDiagramBS59_2000.I_BS59_2000_BD_VAR1CONSTF
                        k.LatBuckType = RobotOM.IRDimLaterBuckTypeBS59_2000.I_BS59_2000_LBT_OTHER_L
                    End If
                End If
                If elementType = Autodesk.Revit.DB.Structure.StructuralType.Brace Then
                    If usage = Autodesk.Revit.DB.Structure.StructuralInstanceUsage.VerticalBracing Then
                        k.BucklingDiagramY = RobotOM.IRDimBuckDiagramBS59_2000.I_BS59_2000_BD_OTHER_L
                        k.BucklingDiagramZ = RobotOM.IRDimBuckDiagramBS59_2000.I_BS59_2000_BD_OTHER_L
                        k.LatBuckType = RobotOM.IRDimLaterBuckTypeBS59_2000.I_BS59_2000_LBT_OTHER_L
                    ElseIf usage = Autodesk.Revit.DB.Structure.StructuralInstanceUsage.KneeBracing Then
                        k.BucklingDiagramY = RobotOM.IRDimBuckDiagramBS59_2000.I_BS59_2000_BD_OTHER_L
                        k.BucklingDiagramZ = RobotOM.IRDimBuckDiagramBS59_2000.I_BS59_2000_BD_OTHER_L
                        k.LatBuckType = RobotOM.IRDimLaterBuckTypeBS59_2000.I_BS59_2000_LBT_OTHER_L
                    Else
                        k.BucklingDiagramY = RobotOM.IRDimBuckDiagramBS59_2000.I_BS59_2000_BD_OTHER_L
                        k.BucklingDiagramZ = RobotOM.IRDimBuckDiagramBS59_2000.I_BS59_2000_BD_OTHER_L
                        k.LatBuckType = RobotOM.IRDimLaterBuckTypeBS59_2000.I_BS59_2000_LBT_OTHER_L
                    End If
                End If
                ' Traced for columns: kind 0 gives VAR1CONSTF diagrams with lateral type OTHER_L,
                ' and kind 2 gives OTHER_L diagrams with CONSTF. Kind 3 and any other kind give
                ' OTHER_L for all three values.
                If elementType = Autodesk.Revit.DB.Structure.StructuralType.Column Then
                    If memberKind = 0 Then
                        k.BucklingDiagramY = RobotOM.IRDimBuckDiagramBS59_2000.I_BS59_2000_BD_VAR1CONSTF
                        k.BucklingDiagramZ = RobotOM.IRDimBuckDiagramBS59_2000.I_BS59_2000_BD_VAR1CONSTF
                        k.LatBuckType = RobotOM.IRDimLaterBuckTypeBS59_2000.I_BS59_2000_LBT_OTHER_L
                    ElseIf memberKind = 2 Then
                        k.BucklingDiagramY = RobotOM.IRDimBuckDiagramBS59_2000.I_BS59_2000_BD_OTHER_L
                        k.BucklingDiagramZ = RobotOM.IRDimBuckDiagramBS59_2000.I_BS59_2000_BD_OTHER_L
                        k.LatBuckType = RobotOM.IRDimLaterBuckTypeBS59_2000.I_BS59_2000_LBT_CONSTF
                    ElseIf memberKind = 3 Then
                        k.BucklingDiagramY = RobotOM.IRDimBuckDiagramBS59_2000.I_BS59_2000_BD_OTHER_L
                        k.BucklingDiagramZ = RobotOM.IRDimBuckDiagramBS59_2000.I_BS59_2000_BD_OTHER_L
                        k.LatBuckType = RobotOM.IRDimLaterBuckTypeBS59_2000.I_BS59_2000_LBT_OTHER_L
                    Else
                        k.BucklingDiagramY = RobotOM.IRDimBuckDiagramBS59_2000.I_BS59_2000_BD_OTHER_L
                        k.BucklingDiagramZ = RobotOM.IRDimBuckDiagramBS59_2000.I_BS59_2000_BD_OTHER_L
                        k.LatBuckType = RobotOM.IRDimLaterBuckTypeBS59_2000.I_BS59_2000_LBT_OTHER_L
                    End If
                End If

            End If
        End Sub
    End Module
End Namespace
