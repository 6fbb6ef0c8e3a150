' Turns the framing sections registered from a Revit model into Robot bar-section and cable
' labels, gives those labels to the Robot bars, and writes Robot section and cable values back
' onto Revit family symbols. RegisterSectionElement fills the shared SectionsCommon tables, which
' every later step reads by section index k or element index. SynchronizeSections then runs each
' section not yet created through a chain of lookups and builders, and ApplyLabelToBars assigns
' the resulting label. Unresolved sections are queued, a mapping dialog is offered once, and the
' pass repeats with any databases the user added. Lengths go into Robot multiplied by
' ExchangeBridge.FeetToMeters and come back divided by it, and the shape code decides which value
' index holds which parameter. Option Compare Text makes every plain string comparison in this
' module case-insensitive.
Option Compare Text

Imports System.Text.RegularExpressions
Imports REX.ContentGenerator.Families
Imports RevitRobotExchange
Imports RevitSections
Imports Localization
Imports RobotRexBridge
Imports RobotSectionTools
Imports LabelGrouping
Imports RevitRobotMaterials
Imports RobotVersionChecks
Imports App.BarAlignment
Imports App.Constants

Namespace RobotSectionMapping

    Partial Module SectionMapper

        ''' <summary>
        ''' Extra factor on the cable sag and stress values in CreateSteelSection; at 1 it leaves
        ''' them unchanged.
        ''' </summary>
        Private Const m_LengthConvert As Double = 1

        ''' <summary>
        ''' Records one Revit element under a section entry. The symbol name is split into a
        ''' material part and dimension values. The shared material type and name are then set, and
        ''' only after that does GetOrAddSection return the index of the matching or newly added
        ''' section. Finally AddElem links the element index and id to that section, which is the
        ''' link GetSectionInstance, the builders and ApplyLabelToBars later follow through
        ''' vElemSec.
        ''' </summary>
        Public Sub RegisterSectionElement(ByRef elementIndex As Integer, ByRef elementId As Autodesk.Revit.DB.ElementId, ByRef sectionDesc As REX.DRevit2Robot.SectionsCommon.SecRSFullDesc, ByVal materialType As Object, ByVal materialName As String)
            Dim l_Name As String = sectionDesc.FamilySymbolName
            Dim wwh As Double
            Dim hh As Double
            Dim bTOP As Double
            Dim l_Part2 As String
            Dim l_SectionIndex As Integer
            Dim l_Part3 As String
            Dim l_Material As String

            ' The locals are declared without values and passed to SplitSectionName, so the
            ' material and dimensions later handed to GetOrAddSection come from that call.
            REX.DRevit2Robot.SectionsCommon.SplitSectionName(l_Name, l_Material, l_Part2, l_Part3, wwh, hh, bTOP)
            REX.DRevit2Robot.SectionsCommon.m_MaterType = materialType
            REX.DRevit2Robot.SectionsCommon.m_MaterName = materialName
            ' The returned index is the k that SynchronizeSections and the builders use for every
            ' per-section array, such as vSecMater and vSecMaterName.
            l_SectionIndex = REX.DRevit2Robot.SectionsCommon.GetOrAddSection(sectionDesc, l_Material, wwh, hh, bTOP)
            REX.DRevit2Robot.SectionsCommon.AddElem(elementIndex, elementId, l_SectionIndex)
        End Sub

        ''' <summary>
        ''' Builds the name used for substitute labels: the localized prefix, one space, then the
        ''' name. With a prefix P, HEB 100 becomes P HEB 100. StripLabelPrefix undoes exactly this
        ''' form, and SynchronizeSections looks for a prefixed label when the plain name is missing.
        ''' </summary>
        Public Function WithLabelPrefix(ByVal labelName As String) As String
            Dim l_Res As String = LocalizedStrings.SectionSubstPrefix() & " " & labelName
            WithLabelPrefix = l_Res
        End Function

        ''' <summary>
        ''' Removes the prefix plus its space only when they start the name. InStr is 1-based and
        ''' compares as text here, so a lower-case prefix also matches. With prefix P, P HEB 100
        ''' gives HEB 100, while HEB 100 P comes back unchanged. An empty name also comes back as
        ''' is, because InStr returns 0.
        ''' </summary>
        Public Function StripLabelPrefix(ByVal labelName As String) As String
            Dim l_Prefix As String
            Dim l_Res As String = labelName
            l_Prefix = LocalizedStrings.SectionSubstPrefix() & " "
            If InStr(labelName, l_Prefix, CompareMethod.Text) = 1 Then
                ' Keeps the characters after the prefix. For P HEB 100 the length 9, minus the
                ' prefix length 2, leaves the right 7 characters, HEB 100.
                l_Res = Right(labelName, Len(labelName) - Len(l_Prefix))
            End If
            StripLabelPrefix = l_Res
        End Function

        ''' <summary>
        ''' True when a bar-section label of this name already exists on the ExchangeBridge label
        ''' server. IsAvailable has this meaning throughout the module: SynchronizeSections keeps
        ''' making new names while it returns True.
        ''' </summary>
        Public Function IsBarLabelAvailable(ByVal labelName As String) As Boolean
            IsBarLabelAvailable = ExchangeBridge.LabelServer.IsAvailable(RobotOM.IRobotLabelType.I_LT_BAR_SECTION, labelName)
        End Function

        ''' <summary>
        ''' Same existence test as IsBarLabelAvailable, but for cable labels.
        ''' </summary>
        Public Function IsCableLabelAvailable(ByVal labelName As String) As Boolean
            IsCableLabelAvailable = ExchangeBridge.LabelServer.IsAvailable(RobotOM.IRobotLabelType.I_LT_BAR_CABLE, labelName)
        End Function

        ''' <summary>
        ''' Reads the shape code of an existing label. A label object of the mapping's type and name
        ''' is created, its section data is loaded by that name with LoadFromDBase, and ShapeType is
        ''' returned. When the label or its data cannot be obtained the result stays 0, which
        ''' IsSupportedShape treats as unsupported.
        ''' </summary>
        Public Function GetLabelShapeType(ByVal mapping As REX.DRevit2Robot.SectionsCommon.SecRMFullDesc) As RobotOM.IRobotBarSectionShapeType
            Dim l_res As RobotOM.IRobotBarSectionShapeType = 0
            Dim label As RobotOM.IRobotLabel = ExchangeBridge.LabelServer.Create(mapping.LabelType, mapping.LabelName)
            If Not label Is Nothing Then
                Dim sectionData As RobotOM.IRobotBarSectionData = label.Data
                If Not sectionData Is Nothing Then
                    ' Loading is needed because the freshly created label object has no shape
                    ' until its data is read under the label name.
                    sectionData.LoadFromDBase(mapping.LabelName)
                    l_res = sectionData.ShapeType
                End If
            End If
            GetLabelShapeType = l_res
        End Function

        ''' <summary>
        ''' Accepts only bar-section labels whose shape code is in a fixed list. Cable labels give
        ''' False, and so does any code outside the list, including the 0 that GetLabelShapeType
        ''' returns on failure.
        ''' </summary>
        Public Function IsSupportedShape(ByVal mapping As REX.DRevit2Robot.SectionsCommon.SecRMFullDesc) As Boolean
            If mapping._labelType = RobotOM.IRobotLabelType.I_LT_BAR_SECTION Then
                Dim l_ShapeType As RobotOM.IRobotBarSectionShapeType = GetLabelShapeType(mapping)
                Select Case l_ShapeType
                    ' Apart from 201, each code listed is one that a builder in this module writes
                    ' or switches on, so labels of these shapes can be compared by section type.
                    Case 91, 102, 97, 201, 94, 95, 103, 92, 101, 96, 93, 99, 41, 100, -4, -106, -104, -108, -3, -103, -102, -101, -107, -2, -105
                        Return True
                End Select
                Return False
            Else
                Return False
            End If
        End Function

        ''' <summary>
        ''' Decides whether an existing label may serve a Revit section of the given type. The
        ''' result starts as True, so every candidate passes when filtering is switched off in
        ''' SectionLoader, and so does a label of unsupported shape. Only supported bar-section
        ''' labels are tested, by checking that their shape code is among the codes
        ''' SectionFamilyConverter lists for the section type. Each shape read creates and loads the
        ''' label again, so a tested candidate is looked up twice.
        ''' </summary>
        Public Function MatchesSectionType(ByVal mapping As REX.DRevit2Robot.SectionsCommon.SecRMFullDesc, ByVal sectionType As ESectionType) As Boolean
            MatchesSectionType = True
            If Not SectionLoader.FilterBySectionType Then
                Exit Function
            End If

            If IsSupportedShape(mapping) Then
                If mapping.LabelType <> RobotOM.IRobotLabelType.I_LT_BAR_CABLE Then
                    Dim shTYP As RobotOM.IRobotBarSectionShapeType = GetLabelShapeType(mapping)
                    ' A section type with an empty shape list rejects every supported label, which
                    ' sends SynchronizeSections to its bracket-suffix naming.
                    MatchesSectionType = SectionFamilyConverter.GetShapeTypes(sectionType).Contains(shTYP)
                End If
            End If
        End Function

        ''' <summary>
        ''' Reduces a label name to the family symbol name it was made from. The prefix is stripped,
        ''' then a trailing bracket group and the surrounding spaces are removed. The lazy group is
        ''' anchored at the end, so the match starts at the first bracket whose remainder ends in a
        ''' bracket: IPE 200 [BeamRounded2] gives IPE 200, and A [x] [y] gives A. The Object
        ''' argument is converted to String when it is passed to StripLabelPrefix.
        ''' </summary>
        Public Function StripBracketSuffix(ByVal labelName As Object) As String
            Dim s As String = StripLabelPrefix(labelName)
            StripBracketSuffix = Regex.Replace(s, "(\[.*?\])$", "").Trim()
        End Function

        ''' <summary>
        ''' Gives the enum member name used inside the bracket suffix, for example BeamRounded. A
        ''' value that is not a defined member prints as its number.
        ''' </summary>
        Public Function GetSectionTypeName(ByVal sectionType As ESectionType) As String
            GetSectionTypeName = sectionType.ToString
        End Function

        ''' <summary>
        ''' Assigns a Robot label to every registered section that has none yet, creating labels
        ''' where needed. Each pass of the outer loop clears the not-created and to-map lists,
        ''' resolves every section whose vSecCreated flag is still False, and applies material
        ''' labels. The loop ends if nothing was queued for mapping. When something was queued and
        ''' the interaction check passes, the mapping dialog opens once, its chosen databases are
        ''' added, and the loop runs again. Later passes cannot queue, so the loop runs at most
        ''' twice. Names still unresolved are listed in the error log.
        ''' </summary>
        Public Sub SynchronizeSections(ByVal barServer As RobotOM.RobotBarServer, ByVal labelServer As RobotOM.RobotLabelServer)
            ' Set once the dialog has been shown. After that no section is queued for mapping, so
            ' l_SectionMapped stays False and the next pass is the last.
            Dim l_DialogShown As Boolean = False
            ' Set when any section in the current pass was queued for the dialog; only this keeps
            ' the loop going.
            Dim l_SectionMapped As Boolean = False
            Dim l_Created As Boolean = False
            Dim loc_SelectedDatabaseId As Integer = -1
            Dim loc_SectionsDefCount As Integer = 0
            Dim k As Integer

            Do
                ' Each pass gets a fresh material label group. ApplyLabelToBars fills it with bars
                ' whose own material differs from their section label's material, and it is
                ' applied after the pass.
                Dim l_LabelGroup As New RobotLabelGroup(RobotOM.IRobotLabelType.I_LT_MATERIAL)
                ' The not-created and to-map lists are rebuilt on each pass, so after the loop
                ' they hold only what the last pass failed on. Each ReDim leaves one empty slot;
                ' the counts, not the array lengths, mark the valid entries.
                REX.DRevit2Robot.SectionsCommon.nSecNotCreated = 0
                ReDim REX.DRevit2Robot.SectionsCommon.vSecNotCreated(0)
                ReDim REX.DRevit2Robot.SectionsCommon.vSecNotCreatedId(0)
                REX.DRevit2Robot.SectionsCommon.nSec4Mapping = 0
                ReDim REX.DRevit2Robot.SectionsCommon.vSec4MappingFS(0)

                Dim l_StringUtl As New REX.DRevit2Robot.clStringUtl

                ' Section indexes run from 0 to nSec - 1 over the shared tables. vSecFullDesc(k)
                ' is the description that keys mSecRS2RM, so sections with the same description
                ' share one mapping entry.
                For k = 0 To REX.DRevit2Robot.SectionsCommon.nSec - 1
                    Dim l_IsCable As Boolean = False
                    Dim l_Desc As Object = REX.DRevit2Robot.SectionsCommon.vSecFullDesc(k)
                    Dim l_LabelTyp As RobotOM.IRobotLabelType = -1

                    ' Sections already given a label in an earlier pass are skipped, so the second
                    ' pass retries only the failures.
                    If Not REX.DRevit2Robot.SectionsCommon.vSecCreated(k) Then
                        ' The family symbol name is the starting label name, and any later step
                        ' may replace it.
                        Dim l_LabelName As String = l_Desc.FamilySymbolName
                        Dim l_Label_Acquired As Boolean = False
                        Dim l_Insert As Boolean = False

                        ' The profile family of the section's first element supplies the section
                        ' type. That type picks the label type, filters candidates by shape and
                        ' names the bracket suffix. It stays 0 when the family has no parametric
                        ' description.
                        Dim l_RexFamily As REXFamilyType = ExchangeBridge.ContentConverter.GetFamily(GetSectionInstance(k), ECategoryType.Profile)
                        Dim l_RexSectionType As ESectionType = 0
                        If Not l_RexFamily Is Nothing Then
                            If TypeOf l_RexFamily.Description Is REXSectionParamDescription Then
                                Dim l_ParamDesc As REXSectionParamDescription = l_RexFamily.Description
                                l_RexSectionType = l_ParamDesc.SectionType
                            End If
                        End If

                        ' An entry already in mSecRS2RM for this description wins outright: its
                        ' stored name and label type are used, and all searches below are skipped.
                        If REX.DRevit2Robot.SectionsCommon.mSecRS2RM.ContainsKey(l_Desc) Then
                            l_LabelName = REX.DRevit2Robot.SectionsCommon.mSecRS2RM.Item(l_Desc).LabelName
                            l_LabelTyp = REX.DRevit2Robot.SectionsCommon.mSecRS2RM.Item(l_Desc).LabelType
                            ' A stored cable mapping makes ApplyLabelToBars assign a cable label
                            ' rather than a bar section.
                            l_IsCable = (l_LabelTyp = RobotOM.IRobotLabelType.I_LT_BAR_CABLE)
                            l_Label_Acquired = True
                        End If

                        Dim l_SectionName As Object = l_Desc.FamilySymbolName

                        Dim l_LabelToCheckList As New List(Of String)

                        ' Without a stored mapping, the label type follows the section type: cable
                        ' for CableRound and bar section otherwise. Candidates are existing
                        ' bar-section labels whose name, reduced by StripBracketSuffix, equals the
                        ' symbol name, ignoring case under Option Compare Text.
                        If Not l_Label_Acquired Then
                            If l_RexSectionType = ESectionType.CableRound Then
                                l_LabelTyp = RobotOM.IRobotLabelType.I_LT_BAR_CABLE
                            Else
                                l_LabelTyp = RobotOM.IRobotLabelType.I_LT_BAR_SECTION
                            End If

                            ' Candidate names are read from the ExchangeBridge label server, while
                            ' the final existence checks below use the labelServer argument.
                            Dim matchingLabels As RobotOM.IRobotNamesArray = ExchangeBridge.LabelServer.GetAvailableNames(RobotOM.IRobotLabelType.I_LT_BAR_SECTION)

                            ' Robot names arrays are 1-based, so the loop runs from 1 to Count.
                            For i As Integer = 1 To matchingLabels.Count
                                If StripBracketSuffix(matchingLabels.Get(i)) = l_SectionName Then
                                    l_LabelToCheckList.Add(matchingLabels.Get(i))
                                End If
                            Next
                        End If

                        ' The first candidate that passes MatchesSectionType is taken and stored
                        ' in mSecRS2RM, so later sections with the same description reuse it. With
                        ' filtering off, the first candidate always passes.
                        For Each labelName As String In l_LabelToCheckList
                            Dim returnedSectionMapping As New REX.DRevit2Robot.SectionsCommon.SecRMFullDesc(labelName, l_LabelTyp)
                            Dim returnedLabel As Object = returnedSectionMapping
                            If MatchesSectionType(returnedLabel, l_RexSectionType) Then
                                l_LabelName = labelName
                                REX.DRevit2Robot.SectionsCommon.mSecRS2RM(l_Desc) = returnedLabel
                                l_Label_Acquired = True
                                l_IsCable = (returnedLabel.LabelType = RobotOM.IRobotLabelType.I_LT_BAR_CABLE)
                                Exit For
                            End If
                        Next

                        ' Candidates existed, but none fitted the section type, so a new name is
                        ' built with a bracket suffix that no existing label uses. A symbol R1 of
                        ' type BeamRounded first tries R1 [BeamRounded]. If that exists it tries
                        ' R1 [BeamRounded2], then R1 [BeamRounded3], and so on. With no candidates
                        ' the plain symbol name is kept.
                        If Not l_Label_Acquired Then
                            If l_LabelToCheckList.Count > 0 Then
                                Dim l_Suffix As Object = " [" & GetSectionTypeName(l_RexSectionType) & "]"
                                Dim l_NumIdx As Integer = 1
                                ' The index starts at 1, so the first numbered retry uses 2.
                                While ExchangeBridge.LabelServer.IsAvailable(l_LabelTyp, l_SectionName + l_Suffix)
                                    l_NumIdx += 1
                                    l_Suffix = " [" & GetSectionTypeName(l_RexSectionType) & l_NumIdx.ToString() & "]"
                                End While
                                l_SectionName = l_SectionName + l_Suffix
                            End If
                            l_LabelName = l_SectionName
                        End If

                        ' Nothing was reused, so the label is resolved or built from the Revit
                        ' element. The order is: a certified section or profile family, the label
                        ' family name, a database section for non-concrete materials, a builder
                        ' picked by material, and finally a parametric profile label. The first
                        ' non-empty name wins.
                        If Not l_Label_Acquired Then
                            Dim l_matFS As Autodesk.Revit.DB.FamilySymbol = Nothing
                            Dim l_matMatName As String = ""
                            ' The first element registered under section k stands for the whole
                            ' section, here and in every builder.
                            Dim l_matElem As Autodesk.Revit.DB.FamilyInstance = GetSectionInstance(k)
                            ' The symbol is kept so that, if every attempt fails, it can be queued
                            ' for the mapping dialog.
                            l_matFS = l_matElem.Symbol
                            l_matMatName = ResolveSectionName(l_matElem, REX.DRevit2Robot.SectionsCommon.vSecMaterName(k), l_LabelName)

                            ' An empty result means ResolveSectionName produced neither a database
                            ' nor a parametric label, so the converter's label family name is
                            ' tried next.
                            If l_matMatName = "" Then
                                l_matMatName = GetLabelFamilyName(l_matElem)
                            End If

                            If l_matMatName = "" Then
                                ' Concrete is kept out of the database lookup;
                                ' CreateConcreteSection handles it below.
                                If Not MaterialLibrary.IsConcreteType(REX.DRevit2Robot.SectionsCommon.vSecMater(k)) Then
                                    l_matMatName = ResolveDbSectionName(l_matElem, REX.DRevit2Robot.SectionsCommon.vSecMaterName(k))
                                End If
                            End If

                            ' A name from any lookup is recorded in mSecRS2RM with the label type
                            ' chosen earlier, and the builders below are skipped.
                            If l_matMatName <> "" Then
                                l_LabelName = l_matMatName
                                REX.DRevit2Robot.SectionsCommon.mSecRS2RM.Item(l_Desc) = New REX.DRevit2Robot.SectionsCommon.SecRMFullDesc(l_LabelName, l_LabelTyp)
                                l_Label_Acquired = True
                            ElseIf MaterialLibrary.IsAluminiumType(REX.DRevit2Robot.SectionsCommon.vSecMater(k)) Then
                                If CreateTimberSection(k, l_LabelName, labelServer) Then
                                    REX.DRevit2Robot.SectionsCommon.mSecRS2RM.Item(l_Desc) = New REX.DRevit2Robot.SectionsCommon.SecRMFullDesc(l_LabelName, l_LabelTyp)
                                    l_Label_Acquired = True
                                End If
                            ElseIf MaterialLibrary.IsConcreteType(REX.DRevit2Robot.SectionsCommon.vSecMater(k)) Then
                                If CreateConcreteSection(k, l_LabelName, labelServer) Then
                                    REX.DRevit2Robot.SectionsCommon.mSecRS2RM.Item(l_Desc) = New REX.DRevit2Robot.SectionsCommon.SecRMFullDesc(l_LabelName, l_LabelTyp)
                                    l_Label_Acquired = True
                                End If
                            ElseIf MaterialLibrary.IsSteelType(REX.DRevit2Robot.SectionsCommon.vSecMater(k)) Then
                                If CreateSteelSection(k, l_LabelName, labelServer) Then
                                    REX.DRevit2Robot.SectionsCommon.mSecRS2RM.Item(l_Desc) = New REX.DRevit2Robot.SectionsCommon.SecRMFullDesc(l_LabelName, l_LabelTyp)
                                    l_Label_Acquired = True
                                End If
                            End If

                            ' Last attempt for a section still without a label: a parametric label
                            ' built from the profile family. Its name replaces l_LabelName only
                            ' when it is not empty.
                            If Not l_Label_Acquired Then
                                Dim typedTypFamDes As REXFamilyType_ParamSection = ExchangeBridge.ContentConverter.GetFamily(l_matElem, ECategoryType.Profile)
                                If typedTypFamDes IsNot Nothing Then
                                    l_matMatName = CreateParamSectionLabel(ExchangeBridge.LabelServer, typedTypFamDes, REX.DRevit2Robot.SectionsCommon.vSecMaterName(k), l_LabelName)
                                End If
                                If l_matMatName <> "" Then
                                    l_LabelName = l_matMatName
                                End If
                            End If

                            ' Whatever the earlier steps produced, the label must now exist on the
                            ' passed label server. It is looked for first as a bar section under
                            ' the plain name, then under the prefixed name, then as a cable. The
                            ' first hit wins, and a prefixed hit also renames l_LabelName so the
                            ' bars get the prefixed label.
                            If labelServer.IsAvailable(RobotOM.IRobotLabelType.I_LT_BAR_SECTION, l_LabelName) Then
                                REX.DRevit2Robot.SectionsCommon.mSecRS2RM.Item(l_Desc) = New REX.DRevit2Robot.SectionsCommon.SecRMFullDesc(l_LabelName, l_LabelTyp)
                                l_Insert = True
                            ElseIf labelServer.IsAvailable(RobotOM.IRobotLabelType.I_LT_BAR_SECTION, WithLabelPrefix(l_LabelName)) Then
                                REX.DRevit2Robot.SectionsCommon.mSecRS2RM.Item(l_Desc) = New REX.DRevit2Robot.SectionsCommon.SecRMFullDesc(WithLabelPrefix(l_LabelName), l_LabelTyp)
                                l_LabelName = WithLabelPrefix(l_LabelName)
                                l_Insert = True
                            ElseIf labelServer.IsAvailable(RobotOM.IRobotLabelType.I_LT_BAR_CABLE, l_LabelName) Then
                                ' A name found only as a cable label switches the bars to cable
                                ' assignment, even if the mapping was made as a bar section.
                                REX.DRevit2Robot.SectionsCommon.mSecRS2RM.Item(l_Desc) = New REX.DRevit2Robot.SectionsCommon.SecRMFullDesc(l_LabelName, l_LabelTyp)
                                l_Insert = True
                                l_IsCable = True
                            Else
                                If Not l_DialogShown Then
                                    REX.DRevit2Robot.SectionsCommon.nSec4Mapping += 1
                                    ' Each append grows the array to count + 1 and writes at count
                                    ' - 1, keeping one spare slot. With one queued symbol the
                                    ' array has slots 0 and 1, and the symbol sits in slot 0.
                                    ReDim Preserve REX.DRevit2Robot.SectionsCommon.vSec4MappingFS(REX.DRevit2Robot.SectionsCommon.nSec4Mapping)
                                    REX.DRevit2Robot.SectionsCommon.vSec4MappingFS(REX.DRevit2Robot.SectionsCommon.nSec4Mapping - 1) = l_matFS
                                    l_SectionMapped = True
                                End If

                                ' This count is what the closing log loop walks, so each failed
                                ' section is listed once per final pass.
                                REX.DRevit2Robot.SectionsCommon.nSecNotCreated += 1
                                ReDim Preserve REX.DRevit2Robot.SectionsCommon.vSecNotCreated(REX.DRevit2Robot.SectionsCommon.nSecNotCreated)
                                REX.DRevit2Robot.SectionsCommon.vSecNotCreated(REX.DRevit2Robot.SectionsCommon.nSecNotCreated - 1) = l_LabelName
                                ReDim Preserve REX.DRevit2Robot.SectionsCommon.vSecNotCreatedId(REX.DRevit2Robot.SectionsCommon.nSecNotCreated)
                                REX.DRevit2Robot.SectionsCommon.vSecNotCreatedId(REX.DRevit2Robot.SectionsCommon.nSecNotCreated - 1) = REX.DRevit2Robot.SectionsCommon.vSecElemId(k)
                            End If
                        End If

                        ' Bars are labelled only when a label was acquired or found and its name
                        ' is not empty. Marking the section created keeps later passes from
                        ' touching it again.
                        If (l_Label_Acquired Or l_Insert) And Len(l_LabelName) > 0 Then
                            REX.DRevit2Robot.SectionsCommon.vSecCreated(k) = True
                            ApplyLabelToBars(k, l_LabelName, l_IsCable, l_LabelGroup)
                        End If
                    End If
                Next

                ' Material labels for bars whose material differs from their section label are
                ' applied once, after all sections in the pass.
                l_LabelGroup.ApplySelectionLabels()

                If l_Created Then
                    l_Created = False
                    If loc_SectionsDefCount = REX.DRevit2Robot.SectionsCommon.nSecNotCreated Then
                        CType(ExchangeBridge.ProjectPreferences.SectionsActive, RobotOM.IRobotSectionDatabaseList).Remove(loc_SelectedDatabaseId)
                    End If
                End If

                ' Nothing was queued for mapping, so another pass could not change the outcome.
                If Not l_SectionMapped Then
                    Exit Do
                End If

                ' When the interaction check returns False, the mapping queue is cleared and the
                ' loop ends, leaving the failures for the log.
                Dim returned As Boolean = ExchangeBridge.Journal.UserInteraction()
                If returned Then
                    If Not l_DialogShown Then
                        l_DialogShown = True
                        ' The dialog needs the engine, which is loaded only on demand.
                        If Not ExchangeBridge.EngineLoader.EngineLoaded Then
                            ExchangeBridge.EngineLoader.LoadEngine()
                        End If

                        ' The dialog starts from the active section databases. It shows only the
                        ' section settings, which list the queued symbols and every existing
                        ' section and cable label.
                        Dim matching As List(Of String) = SectionListHelper.GetActiveSectionNames()

                        ExchangeBridge.ContentConverter.ContentMapper.DialogSettings.Menu = True
                        ExchangeBridge.ContentConverter.ContentMapper.DialogSettings.SectionSettings.LabelCategoryName = LocalizedStrings.RobotLabels()
                        ExchangeBridge.ContentConverter.Settings.Labels = True
                        ExchangeBridge.ContentConverter.ContentMapper.DialogSettings.SectionSettings.Visible = True
                        ExchangeBridge.ContentConverter.ContentMapper.DialogSettings.MaterialSettings.Visible = False
                        ExchangeBridge.ContentConverter.ContentMapper.DialogSettings.RebarTypeSettings.Visible = False
                        ExchangeBridge.ContentConverter.ContentMapper.DialogSettings.SectionSettings.Databases = matching

                        ' Entries 0 to nSec4Mapping - 1 are the valid queued symbols; the spare
                        ' slot is left out.
                        For k = 0 To REX.DRevit2Robot.SectionsCommon.nSec4Mapping - 1
                            ExchangeBridge.ContentConverter.ContentMapper.DialogSettings.SectionSettings.Elements.Add(REX.DRevit2Robot.SectionsCommon.vSec4MappingFS(k))
                        Next

                        ' ConfigureLabelTypes adds the existing bar-section labels, then the cable
                        ' labels, to the dialog's mapper.
                        ConfigureLabelTypes()

                        ' The user may add databases in the dialog, and unknown items get no
                        ' defaults.
                        ExchangeBridge.ContentConverter.ContentMapper.DialogSettings.SectionSettings.AddMappedDatabases = True
                        ExchangeBridge.ContentConverter.ContentMapper.DialogSettings.SectionSettings.AllowToAddDatabases = True
                        ExchangeBridge.ContentConverter.ContentMapper.DialogSettings.SectionSettings.SetDefaultsForUnknown = False

                        ' When the dialog is confirmed, its resulting database names are added to
                        ' the active list, so the next pass's lookups can reach labels from them.
                        ' The flag is reset either way, and since l_DialogShown is now True the
                        ' next pass is the last.
                        If ExchangeBridge.ContentConverter.ContentMapper.LaunchMapDialog(ExchangeBridge.EngineLoader.RevitContext) Then
                            matching = ExchangeBridge.ContentConverter.ContentMapper.DialogSettings.SectionSettings.DatabasesResult
                            SectionListHelper.AddSectionsFromNames(matching)
                        End If
                        l_SectionMapped = False
                    End If
                Else
                    REX.DRevit2Robot.SectionsCommon.nSec4Mapping = 0
                    ReDim REX.DRevit2Robot.SectionsCommon.vSec4MappingFS(0)
                    Exit Do
                End If
            Loop

            ' Each name left unresolved after the final pass is reported with the localized
            ' not-created message.
            ExchangeBridge.ErrorLog.BeginLog()
            For k = 0 To REX.DRevit2Robot.SectionsCommon.nSecNotCreated - 1
                ExchangeBridge.ErrorLog.AddMessage(LocalizedStrings.SectionLabelNotCreated() & " " & REX.DRevit2Robot.SectionsCommon.vSecNotCreated(k), -1)
            Next
            ExchangeBridge.ErrorLog.ShowLog()
        End Sub

        ''' <summary>
        ''' Gives one section's label to all of its bars, then adjusts rotation and material. The
        ''' bar numbers of the section's elements that have a positive number are joined into a
        ''' selection text, and the label is set as a cable or a bar section. The first such bar
        ''' then supplies a gamma value and the material of its section label. That gamma is
        ''' subtracted from each bar's Gamma, and bars whose own material differs from the label
        ''' material go to the label group.
        ''' </summary>
        Private Sub ApplyLabelToBars(ByVal sectionIndex As Integer, ByVal labelName As String, ByVal isCable As Boolean, ByVal labelGroup As RobotLabelGroup)
            Dim firstElem As Boolean
            Dim sngOldGamma As Double
            Dim l_El As Integer
            Dim sectionLabel As RobotOM.RobotLabel
            Dim sectionData As RobotOM.RobotBarSectionData
            Dim l_SectionMatername As String
            Dim RobotBar As RobotOM.RobotBar
            Dim sList As String
            Dim sRobotSelection As RobotOM.RobotSelection
            Dim l_Gamma As Double

            sRobotSelection = ExchangeBridge.RobotStructure.Selections.Create(-2)
            sList = ""
            For l_El = 0 To REX.DRevit2Robot.SectionsCommon.nSecElem - 1
                ' Elements with number 0 or less have no bar to label and are left out of the
                ' selection text.
                If REX.DRevit2Robot.SectionsCommon.vElemSec(l_El) = sectionIndex And REX.DRevit2Robot.SectionsCommon.vElemNum(l_El) > 0 Then
                    If l_El > 0 Then sList = sList & " "
                    sList = sList & Format(REX.DRevit2Robot.SectionsCommon.vElemNum(l_El), "")
                End If
            Next l_El
            sRobotSelection.Clear()
            ' The selection is rebuilt from the text, so the label reaches exactly the listed bar
            ' numbers.
            sRobotSelection.FromText(sList)
            If isCable Then
                ExchangeBridge.BarServer.SetLabel(sRobotSelection, RobotOM.IRobotLabelType.I_LT_BAR_CABLE, labelName)
            Else
                ExchangeBridge.BarServer.SetLabel(sRobotSelection, RobotOM.IRobotLabelType.I_LT_BAR_SECTION, labelName)
            End If

            sngOldGamma = 0
            firstElem = True
            l_SectionMatername = ""

            For l_El = 0 To REX.DRevit2Robot.SectionsCommon.nSecElem - 1
                If REX.DRevit2Robot.SectionsCommon.vElemSec(l_El) = sectionIndex And REX.DRevit2Robot.SectionsCommon.vElemNum(l_El) > 0 Then
                    ' Only the first bar is read, after SetLabel: its gamma through RotationUtils
                    ' and the material of its section label. Both values then apply to every bar
                    ' in the section.
                    If firstElem Then
                        RobotBar = ExchangeBridge.BarServer.Get(REX.DRevit2Robot.SectionsCommon.vElemNum(l_El))
                        sngOldGamma = RotationUtils.GetBarGamma(RobotBar)
                        ' A bar without a bar-section label leaves sectionLabel as Nothing, so the
                        ' material stays empty and no bar is grouped.
                        If RobotBar.HasLabel(RobotOM.IRobotLabelType.I_LT_BAR_SECTION) Then
                            sectionLabel = RobotBar.GetLabel(RobotOM.IRobotLabelType.I_LT_BAR_SECTION)
                        End If
                        If Not sectionLabel Is Nothing Then
                            sectionData = sectionLabel.Data
                            l_SectionMatername = sectionData.MaterialName
                        End If
                        firstElem = False
                    End If

                    ' A non-zero gamma is taken off each bar. With 30 read from the first bar, a
                    ' bar at 45 ends at 15. A zero value leaves the bars alone.
                    If sngOldGamma <> 0 Then
                        RobotBar = ExchangeBridge.BarServer.Get(REX.DRevit2Robot.SectionsCommon.vElemNum(l_El))
                        l_Gamma = RobotBar.Gamma
                        RobotBar.Gamma = l_Gamma - sngOldGamma
                    End If

                    ' With an empty label material nothing is grouped. Otherwise each bar whose
                    ' registered material in vElemMat differs is added by number with its own
                    ' material name, for ApplySelectionLabels to apply.
                    If l_SectionMatername <> "" Then
                        If REX.DRevit2Robot.SectionsCommon.vElemMat(l_El) <> l_SectionMatername Then
                            labelGroup.AddNumberedName(REX.DRevit2Robot.SectionsCommon.vElemNum(l_El), REX.DRevit2Robot.SectionsCommon.vElemMat(l_El))
                        End If
                    End If
                End If
            Next l_El
        End Sub

        ''' <summary>
        ''' Fills the mapping dialog's label list through AddLabelsOfType, bar sections first and
        ''' cables second.
        ''' </summary>
        Public Sub ConfigureLabelTypes()
            AddLabelsOfType(RobotOM.IRobotLabelType.I_LT_BAR_SECTION, False)
            AddLabelsOfType(RobotOM.IRobotLabelType.I_LT_BAR_CABLE, True)
        End Sub

        ''' <summary>
        ''' Adds one existing Robot label to the dialog mapper under its name without the substitute
        ''' prefix, so a prefixed label shows as the section it replaces.
        ''' </summary>
        Public Sub AddLabelToMapper(ByVal label As RobotOM.RobotLabel, ByVal isCable As Boolean)
            Dim l_Category As ECategoryType
            Dim createdFamily As REXFamilyType
            Dim l_LabelFamDesc As REXFamilyType_Label

            Dim l_Name As String = StripLabelPrefix(label.Name)
            ' SectionLoader.ResolveFamilyTemplate gets the label, the cable flag and the stripped
            ' name, and hands back the category and a family.
            SectionLoader.ResolveFamilyTemplate(label, isCable, Autodesk.Revit.DB.Structure.StructuralType.UnknownFraming, l_Name, l_Category, createdFamily)
            l_LabelFamDesc = New REXFamilyType_Label(ECategoryType.Section, l_Name)

            ' The family description is attached only when one came back; otherwise the label is
            ' listed by name alone.
            If Not createdFamily Is Nothing Then
                l_LabelFamDesc.Parameters.LabelFamilyDescription = createdFamily
            End If
            ExchangeBridge.ContentConverter.ContentMapper.DialogSettings.Mapper.AddLabel(l_LabelFamDesc)
        End Sub

        ''' <summary>
        ''' Returns the name held in a label family that the converter links to this instance in the
        ''' section category. The result is empty when the family is missing or of another kind.
        ''' </summary>
        Public Function GetLabelFamilyName(ByVal instance As Autodesk.Revit.DB.FamilyInstance) As String
            GetLabelFamilyName = ""
            Dim l_Family As REXFamilyType = ExchangeBridge.ContentConverter.GetFamily(instance, ECategoryType.Section)
            If TypeOf l_Family Is REXFamilyType_Label Then
                Dim l_LabelFamily As REXFamilyType_Label = l_Family
                GetLabelFamilyName = l_LabelFamily.Parameters.Name
            End If
        End Function

        ''' <summary>
        ''' Builds or finds a label through the converter, chosen by the certified category of the
        ''' instance. Section families go to CreateDbSectionLabel with the material. Profile
        ''' families go to CreateParamSectionLabel with the given label name. Any other category, or
        ''' a missing family, gives an empty string, which SynchronizeSections reads as failure.
        ''' </summary>
        Public Function ResolveSectionName(ByVal instance As Autodesk.Revit.DB.FamilyInstance, ByVal Material As String, ByVal labelName As String) As String
            ExchangeBridge.InitializeConverters()
            Dim category As ECategoryType
            Dim l_Res As String = ""

            category = ExchangeBridge.ContentConverter.GetCertifiedCategoryOfElement(instance)

            If category = ECategoryType.Section Then
                Dim typedSecFamDes As REXFamilyType_Section = ExchangeBridge.ContentConverter.GetFamily(instance, ECategoryType.Section)
                If Not typedSecFamDes Is Nothing Then
                    l_Res = CreateDbSectionLabel(ExchangeBridge.LabelServer, typedSecFamDes, Material)
                End If
            ElseIf category = ECategoryType.Profile Then
                Dim typedProfFamDes As REXFamilyType_ParamSection = ExchangeBridge.ContentConverter.GetFamily(instance, ECategoryType.Profile)
                If Not typedProfFamDes Is Nothing Then
                    l_Res = CreateParamSectionLabel(ExchangeBridge.LabelServer, typedProfFamDes, Material, labelName)
                End If
            End If

            ResolveSectionName = l_Res
        End Function

        ''' <summary>
        ''' Works like the section branch of ResolveSectionName, but asks for a database section
        ''' family directly. Returns the stored label name, or an empty string when there is no
        ''' family or no label could be stored.
        ''' </summary>
        Public Function ResolveDbSectionName(ByVal instance As Autodesk.Revit.DB.FamilyInstance, ByVal Material As String) As String
            ResolveDbSectionName = ""

            Dim typedSecFamDes As REXFamilyType_DBSection = ExchangeBridge.ContentConverter.GetFamily(instance, ECategoryType.Section)

            If Not typedSecFamDes Is Nothing Then
                ' An empty NAME_REVIT is filled from the alias table before the label is built,
                ' giving CreateDbSectionLabel a third name to try. This changes the family
                ' description object itself.
                If typedSecFamDes.Parameters.Description.NAME_REVIT = "" Then
                    typedSecFamDes.Parameters.Description.NAME_REVIT = ExchangeBridge.FamilyConverter.GetNameForAlias(typedSecFamDes.Parameters.GetName(), ECategoryType.Section)
                End If

                ResolveDbSectionName = CreateDbSectionLabel(ExchangeBridge.LabelServer, typedSecFamDes, Material)
            End If
        End Function

        Private Sub TestFamilyConversion()
            Dim l_Category As ECategoryType
            Dim l_Element As Autodesk.Revit.DB.Element
            Dim l_section_rvt_symbol, l_profile_rvt_symbol As Autodesk.Revit.DB.FamilySymbol
            Dim l_section_fam_desc As REXFamilyType_DBSection
            Dim l_profile_fam_desc As REXFamilyType_ParamSection
            Dim l_rex_converter As New REX.ContentGenerator.Converters.REXFamilyConverter
            Dim l_rvt_converter As New REX.ContentGenerator.Converters.RVTFamilyConverter(SectionLoader.ExternalCommandData, False)
            Dim s_Repos As Boolean = False

            If Not s_Repos Then
                s_Repos = True
                l_rvt_converter.InitGlobal()
            End If

            l_Category = l_rvt_converter.GetCertifiedCategoryOfElement(l_Element)
            If l_Category = ECategoryType.Section Then
                Dim l_SectionFamily As REXFamilyType_Section = l_rvt_converter.GetFamily(l_Element, ECategoryType.Section)
            ElseIf l_Category = ECategoryType.Profile Then
                Dim l_ProfileFamily As REXFamilyType_ParamSection = l_rvt_converter.GetFamily(l_Element, ECategoryType.Profile)
            Else
                Dim l_SectionFamily As REXFamilyType_Section = l_rvt_converter.GetFamily(l_Element, ECategoryType.Section)
                If l_SectionFamily Is Nothing Then
                    Dim l_ProfileFamily As REXFamilyType_ParamSection = l_rvt_converter.GetFamily(l_Element, ECategoryType.Profile)
                End If
            End If

            'section
            l_section_fam_desc = l_rex_converter.GetEmptyFamilyOfAlias(EElementType.Beam, "HEB 100", ECategoryType.Section)
            l_section_fam_desc = l_rex_converter.GetFamily(l_section_fam_desc.Description, EElementType.Beam, EMaterial.Steel, ECategoryType.Section)

            l_section_rvt_symbol = l_rvt_converter.GetElement(l_section_fam_desc, ECategoryType.Section)

            'profile
            l_profile_fam_desc = l_rex_converter.GetFamilyTemplate(EElementType.Beam, EMaterial.Concrete, ECategoryType.Profile)
            l_profile_fam_desc.TypeName = "sekcja"
            l_profile_fam_desc.Parameters.SectionType = ESectionType.BeamRounded
            l_profile_fam_desc.Parameters.Tapered = False
            l_profile_fam_desc.Parameters.Dimensions.h = 0.2

            l_profile_rvt_symbol = l_rvt_converter.GetElement(l_profile_fam_desc, ECategoryType.Profile)
        End Sub

        ''' <summary>
        ''' Creates a cable label when the profile's section type is CableRound and a bar-section
        ''' label otherwise, then lets SectionFamilyConverter.ExportSectionParameters fill it from
        ''' the family. Only one of the two data objects is set, the one matching the label type. On
        ''' success the material is written, and the label is stored and its name returned. On
        ''' failure nothing is stored and the result is empty.
        ''' </summary>
        Private Function CreateParamSectionLabel(ByVal labelServer As RobotOM.RobotLabelServer, ByVal family As REXFamilyType_ParamSection, ByVal materialName As String, ByVal labelName As String) As String
            CreateParamSectionLabel = ""

            Dim l_isCable As Boolean
            Dim l_Label As RobotOM.RobotLabel
            Dim l_SectionParamDescription As REXSectionParamDescription = family.Description
            Dim l_LabelName As String = labelName
            l_isCable = False

            If family.Parameters.SectionType = ESectionType.CableRound Then
                l_Label = labelServer.Create(RobotOM.IRobotLabelType.I_LT_BAR_CABLE, l_LabelName)
                l_isCable = True
            Else
                l_Label = labelServer.Create(RobotOM.IRobotLabelType.I_LT_BAR_SECTION, l_LabelName)
            End If

            If Not l_Label Is Nothing Then
                Dim BarCableData As RobotOM.RobotBarCableData = Nothing
                Dim BarSectionData As RobotOM.RobotBarSectionData = Nothing

                If l_isCable Then
                    BarCableData = l_Label.Data
                Else
                    BarSectionData = l_Label.Data
                End If

                ' The cable flag tells ExportSectionParameters which of the two data objects is
                ' set; the other is Nothing.
                If SectionFamilyConverter.ExportSectionParameters(l_LabelName, BarSectionData, l_isCable, BarCableData, family) Then
                    If l_isCable Then
                        BarCableData.MaterialName = materialName
                    Else
                        ' For bar sections the geometry is calculated from the exported values
                        ' before the material is set.
                        BarSectionData.CalcNonstdGeometry()
                        BarSectionData.MaterialName = materialName
                    End If

                    labelServer.Store(l_Label)
                    CreateParamSectionLabel = l_LabelName
                End If
            End If
        End Function

        ''' <summary>
        ''' Tries to get a database section label stored under the family's type name. Each round
        ''' first checks that name. It then tries to store a label found under the type name, then
        ''' under the database description name, then under the NAME_REVIT name, storing the last
        ''' two under the type name. Names equal to one already tried are skipped; under Option
        ''' Compare Text, heb 100 and HEB 100 count as equal. Returns the type name if such a label
        ''' exists at the end, else an empty string.
        ''' </summary>
        Private Function CreateDbSectionLabel(ByVal labelServer As RobotOM.RobotLabelServer, ByVal family As REXFamilyType_DBSection, ByVal materialName As String) As String
            CreateDbSectionLabel = ""
            Dim istrynr As Integer
            Dim l_SectionDbDescription As REXSectionDBDescription = family.Description
            Dim l_RexLabelName As String = family.TypeName
            Dim l_DbLabelName As Object = l_SectionDbDescription.GetName()
            Dim l_LabelName_revid As Object = family.Parameters.Description.NAME_REVIT

            ' Two rounds at most: the second runs only after the first round has added the
            ' family's database to the active list.
            For istrynr = 1 To 2
                If labelServer.IsAvailable(RobotOM.IRobotLabelType.I_LT_BAR_SECTION, l_RexLabelName) Then Exit For

                TryStoreDbLabel(labelServer, l_RexLabelName, materialName)

                If labelServer.IsAvailable(RobotOM.IRobotLabelType.I_LT_BAR_SECTION, l_RexLabelName) Then Exit For

                If l_DbLabelName <> l_RexLabelName Then
                    TryStoreDbLabel(labelServer, l_DbLabelName, materialName, l_RexLabelName)
                    If labelServer.IsAvailable(RobotOM.IRobotLabelType.I_LT_BAR_SECTION, l_RexLabelName) Then Exit For
                End If

                If l_LabelName_revid <> l_RexLabelName And l_LabelName_revid <> l_DbLabelName Then
                    TryStoreDbLabel(labelServer, l_LabelName_revid, materialName, l_RexLabelName)
                    If labelServer.IsAvailable(RobotOM.IRobotLabelType.I_LT_BAR_SECTION, l_RexLabelName) Then Exit For
                End If

                ' Runs only after the first round fails. The description's database name is
                ' upper-cased and a trailing PRO or JST is removed, so XYZPRO becomes XYZ. It is
                ' then added to the active section databases if missing, so the second round can
                ' find the section. An empty name ends the search.
                If istrynr = 1 Then
                    Dim l_RexC As String = l_SectionDbDescription.DBName
                    l_RexC = l_RexC.ToUpper()

                    If l_RexC.EndsWith("PRO") Or l_RexC.EndsWith("JST") Then
                        l_RexC = Left(l_RexC, Len(l_RexC) - 3)
                    End If
                    If l_RexC = "" Then Exit For

                    SectionListHelper.AddSectionIfMissing(l_RexC)
                End If
            Next istrynr

            ' The result depends only on the type name existing, whichever of the tried names
            ' supplied the data.
            If labelServer.IsAvailable(RobotOM.IRobotLabelType.I_LT_BAR_SECTION, l_RexLabelName) Then
                CreateDbSectionLabel = l_RexLabelName
            End If
        End Function

        ''' <summary>
        ''' Stores a bar-section label loaded under labelName, unless a label of that name already
        ''' exists. The material is set first. The data is accepted if IsSectionDataValid passes or,
        ''' failing that, if value 36 of the data is positive. Accepted data is stored under its own
        ''' name, or renamed to storeName when one is given; rejected data is never stored.
        ''' </summary>
        Private Sub TryStoreDbLabel(ByVal labelServer As RobotOM.RobotLabelServer, ByVal labelName As String, ByVal materialName As String, Optional ByVal storeName As String = "")
            If Not labelServer.IsAvailable(RobotOM.IRobotLabelType.I_LT_BAR_SECTION, labelName) Then
                Dim l_LabelData As RobotOM.RobotLabel = labelServer.Create(RobotOM.IRobotLabelType.I_LT_BAR_SECTION, labelName)

                If Not l_LabelData Is Nothing Then
                    Dim l_Data As RobotOM.RobotBarSectionData = l_LabelData.Data
                    l_Data.MaterialName = materialName
                    Dim l_Area As Double = 0
                    Dim b_returned As Boolean = IsSectionDataValid(l_Data)

                    If Not b_returned Then
                        ' Value 36 is read only when the validity check failed, so valid data
                        ' never needs it.
                        l_Area = l_Data.GetValue(36)
                    End If

                    If b_returned Or l_Area > 0 Then
                        If storeName = "" Then
                            labelServer.Store(l_LabelData)
                        Else
                            labelServer.StoreWithName(l_LabelData, storeName)
                        End If
                    End If
                End If
            End If
        End Sub

        ''' <summary>
        ''' Reads a section dimension as a Double. Double parameters come back as stored and Integer
        ''' ones are widened. Any other storage type, or a missing parameter, gives 0. Callers
        ''' convert lengths with FeetToMeters, so a missing parameter becomes a 0 dimension in
        ''' Robot.
        ''' </summary>
        Private Function GetParameterDouble(ByVal symbol As Autodesk.Revit.DB.FamilySymbol, ByVal paramName As String) As Double
            Dim oPar As Autodesk.Revit.DB.Parameter = ExchangeBridge.RevitParameters.GetParameterBySectionDim(symbol, paramName)
            GetParameterDouble = 0
            If Not oPar Is Nothing Then
                If oPar.StorageType = Autodesk.Revit.DB.StorageType.Double Then
                    GetParameterDouble = oPar.AsDouble
                ElseIf oPar.StorageType = Autodesk.Revit.DB.StorageType.Integer Then
                    GetParameterDouble = oPar.AsInteger
                End If
            End If
        End Function

        ''' <summary>
        ''' Writes a string parameter; a missing or read-only parameter is left unchanged, with no
        ''' error.
        ''' </summary>
        Private Sub SetParameterString(ByVal symbol As Autodesk.Revit.DB.FamilySymbol, ByVal paramName As String, ByVal value As String)
            Dim oPar As Autodesk.Revit.DB.Parameter = ExchangeBridge.RevitParameters.GetParameterBySectionDim(symbol, paramName)
            If Not oPar Is Nothing Then
                If Not oPar.IsReadOnly Then
                    oPar.Set(value)
                End If
            End If
        End Sub

        ''' <summary>
        ''' Returns the string value, or an empty string when the parameter is missing or not of
        ''' string storage.
        ''' </summary>
        Private Function GetParameterString(ByVal symbol As Autodesk.Revit.DB.FamilySymbol, ByVal paramName As String) As String
            GetParameterString = ""
            Dim oPar As Autodesk.Revit.DB.Parameter = ExchangeBridge.RevitParameters.GetParameterBySectionDim(symbol, paramName)
            If Not oPar Is Nothing Then
                If oPar.StorageType = Autodesk.Revit.DB.StorageType.String Then
                    GetParameterString = oPar.AsString
                End If
            End If
        End Function

        ''' <summary>
        ''' Finds the Revit element that stands for a section: the first registered element with
        ''' this section index. A family instance is returned directly, and a mullion through
        ''' AsFamilyInstance. For any other element the search still stops, and Nothing is returned.
        ''' </summary>
        Private Function GetSectionInstance(ByVal sectionIndex As Integer) As Autodesk.Revit.DB.FamilyInstance
            Dim oMat As Autodesk.Revit.DB.Element
            Dim l_El As Integer
            GetSectionInstance = Nothing

            For l_El = 0 To REX.DRevit2Robot.SectionsCommon.nSecElem - 1
                If REX.DRevit2Robot.SectionsCommon.vElemSec(l_El) = sectionIndex Then
                    oMat = SectionLoader.ActiveDocument.Element(REX.DRevit2Robot.SectionsCommon.vSecElemId(l_El))
                    If TypeOf oMat Is Autodesk.Revit.DB.FamilyInstance Then
                        GetSectionInstance = oMat
                    End If

                    If TypeOf oMat Is Autodesk.Revit.DB.Mullion Then
                        Dim oMullion As Autodesk.Revit.DB.Mullion = oMat
                        GetSectionInstance = oMullion.AsFamilyInstance
                    End If

                    Exit For
                End If
            Next l_El
        End Function

        ''' <summary>
        ''' Builds a concrete bar-section label from the first element's symbol. A nonzero PRSTypSec
        ''' code means the symbol has known dimension parameters, which are copied per code.
        ''' Otherwise shape and sizes come from clSectionProfileAnalyzer, then from named
        ''' parameters, then from keywords in the family name. Substitute shapes get the prefixed
        ''' name and a log warning. The label gets its shape, concrete values, geometry and the
        ''' section's material before it is stored. The method returns early, storing nothing, when
        ''' no symbol or no width is found.
        ''' </summary>
        Private Sub BuildConcreteSection(ByVal sectionIndex As Integer, ByVal labelName As String, ByVal labelServer As RobotOM.RobotLabelServer)
            Dim l_El As Integer
            Dim oMat As Autodesk.Revit.DB.Element
            Dim oPart As Autodesk.Revit.DB.FamilyInstance
            Dim FS As Autodesk.Revit.DB.FamilySymbol
            Dim l_FamilyName As String

            ' As in the other builders, only the first element registered under the section is
            ' examined. The loop stops there whether or not that element is a family instance.
            For l_El = 0 To REX.DRevit2Robot.SectionsCommon.nSecElem - 1
                If REX.DRevit2Robot.SectionsCommon.vElemSec(l_El) = sectionIndex Then
                    oMat = SectionLoader.ActiveDocument.Element(REX.DRevit2Robot.SectionsCommon.vSecElemId(l_El))
                    If TypeOf oMat Is Autodesk.Revit.DB.FamilyInstance Then
                        oPart = oMat
                    End If
                    If oPart Is Nothing Then
                        Exit For
                    End If
                    FS = oPart.Symbol
                    Exit For
                End If
            Next l_El

            If FS Is Nothing Then Exit Sub

            Dim l_IsBeam As Boolean
            Dim l_IsColumn As Boolean
            Dim l_IsRect As Boolean
            Dim l_IsRound As Boolean
            Dim l_IsL As Boolean
            Dim l_IsI As Boolean
            Dim l_IsT As Boolean
            Dim l_IsInvertedT As Boolean
            Dim dimB As Double, dimBf As Double, dimH As Double, dimHf As Double
            Dim l_Dim As Boolean
            Dim l_Tapered As Boolean
            Dim l_Substitute As Boolean
            Dim l_SH As Integer

            l_IsT = False
            l_IsInvertedT = False
            l_IsRound = False
            l_IsL = False
            l_IsI = False
            dimB = 0
            l_Dim = False

            ' A nonzero code from PRSTypSec fixes the shape, means dimensions are read by
            ' parameter name below, and decides whether the symbol counts as tapered.
            Dim l_d_PR As New REX.DRevit2Robot.clSectionPRS
            l_SH = l_d_PR.PRSTypSec(FS)

            l_Tapered = False
            If l_SH <> 0 Then
                l_Dim = True
                l_Tapered = l_d_PR.IsTapered(FS)
            End If

            l_Substitute = False
            ' Without a code, the profile analyzer is asked for concrete shape flags and sizes.
            If Not l_Dim Then
                Dim l_StandardApplied As Object = False
                Dim l_SecProfAn As New REX.DRevit2Robot.clSectionProfileAnalyzer

                If l_SecProfAn.AnalyzeConcrete(oPart) Then
                    l_IsBeam = l_SecProfAn.isBeam
                    l_IsColumn = l_SecProfAn.isColumn
                    l_IsRect = l_SecProfAn.isShapeRect
                    l_IsRound = l_SecProfAn.isShapeRound
                    l_IsL = l_SecProfAn.isShapeL
                    l_IsI = l_SecProfAn.isShapeI
                    l_IsT = l_SecProfAn.isShapeT
                    l_IsInvertedT = l_SecProfAn.isInvertedT
                    dimB = l_SecProfAn.DimB
                    dimBf = l_SecProfAn.DimBf
                    dimH = l_SecProfAn.DimH
                    dimHf = l_SecProfAn.DimHf
                    l_StandardApplied = True
                End If

                ' When the analyzer failed or reported a substitute and gave no width, sizes are
                ' read from common parameter names, each later match overriding earlier values.
                ' The order matters, because depth and flange values are computed from what is
                ' already set.
                If (Not l_StandardApplied Or l_SecProfAn.isSubstitute) AndAlso dimB = 0 Then
                    Dim l_V As Autodesk.Revit.DB.Parameter
                    l_V = ExchangeBridge.RevitParameters.GetParameterBySectionDim(FS, "b")
                    If Not l_V Is Nothing Then
                        dimB = l_V.AsDouble
                    End If

                    If dimB = 0 Then
                        l_V = ExchangeBridge.RevitParameters.GetParameterBySectionDim(FS, "Width")
                        If Not l_V Is Nothing Then
                            dimB = l_V.AsDouble
                        End If
                    End If

                    ' With neither b nor Width present, no label is created for this section.
                    If dimB = 0 Then Exit Sub

                    ' Height and flange width default to the width, so a symbol with only b
                    ' becomes a square.
                    dimH = dimB
                    dimBf = dimB

                    l_V = ExchangeBridge.RevitParameters.GetParameterBySectionDim(FS, "h")
                    If Not l_V Is Nothing Then
                        dimH = l_V.AsDouble
                    End If

                    ' An h1 parameter moves into dimB, and dimHf becomes the height above it. With
                    ' h = 2 and h1 = 1.5, dimB becomes 1.5 and dimHf becomes 0.5.
                    l_V = ExchangeBridge.RevitParameters.GetParameterBySectionDim(FS, "h1")
                    If Not l_V Is Nothing Then
                        dimHf = l_V.AsDouble
                        dimB = dimHf
                        dimHf = dimH - dimHf
                    End If

                    ' Depth and Slab Depth override the height and flange values set from h and h1
                    ' when both naming styles are present.
                    l_V = ExchangeBridge.RevitParameters.GetParameterBySectionDim(FS, "Depth")
                    If Not l_V Is Nothing Then
                        dimH = l_V.AsDouble
                    End If

                    l_V = ExchangeBridge.RevitParameters.GetParameterBySectionDim(FS, "Slab Depth")
                    If Not l_V Is Nothing Then
                        dimHf = l_V.AsDouble
                        dimB = dimHf
                    End If

                    l_V = ExchangeBridge.RevitParameters.GetParameterBySectionDim(FS, "Stem Width")
                    If Not l_V Is Nothing Then
                        dimB = l_V.AsDouble
                        If dimHf = 0 Then dimHf = dimB
                    End If

                    ' A Seat parameter narrows dimB from the flange width on both sides. With
                    ' dimBf = 1.5 and Seat = 0.25, dimB is 1.0. dimHf then defaults to dimB if it
                    ' is still 0.
                    l_V = ExchangeBridge.RevitParameters.GetParameterBySectionDim(FS, "Seat")
                    If Not l_V Is Nothing Then
                        dimB = dimBf - 2 * l_V.AsDouble
                        If dimHf = 0 Then dimHf = dimB
                    End If

                    ' A positive Tee Width only raises a warning, once per run through the shared
                    ' mIsDoubleT flag; the section itself is not changed.
                    l_V = ExchangeBridge.RevitParameters.GetParameterBySectionDim(FS, "Tee Width")
                    If Not l_V Is Nothing AndAlso l_V.AsDouble > 0 Then
                        If Not REX.DRevit2Robot.SectionsCommon.mIsDoubleT Then
                            ExchangeBridge.ErrorLog.AddMessage(LocalizedStrings.WarnDoubleTee(), -1)
                        End If
                        REX.DRevit2Robot.SectionsCommon.mIsDoubleT = True
                    End If
                End If

                If Not FS.Family Is Nothing Then
                    l_FamilyName = FS.Family.Name
                End If

                ' The family-name rules apply only when the family name is known. If the analyzer
                ' gave a shape but no role, category -2001330 makes the element a column and any
                ' other category a beam, and INVERTED in the name flips a T. With no shape the
                ' default is a column. ROUND, TEE, INVERTED, L SHAPED or -L, and BEAM in the
                ' upper-cased name refine it; TEE, L and BEAM clear the column flag.
                If l_FamilyName <> "" Then
                    If l_IsRect Or l_IsRound Or l_IsL Or l_IsT Or l_IsI Then
                        If Not l_IsColumn And Not l_IsBeam Then
                            If CategoryConstants.IsCategory(oPart.Category, -2001330) Then
                                l_IsColumn = True
                            Else
                                l_IsBeam = True
                            End If
                        End If
                        If l_IsT And Not l_IsInvertedT Then
                            If InStr(1, UCase(l_FamilyName), "INVERTED") <> 0 Then l_IsInvertedT = True
                        End If
                    Else
                        l_IsColumn = True

                        If InStr(1, UCase(l_FamilyName), "ROUND") <> 0 Then
                            l_IsRound = True
                        End If

                        If InStr(1, UCase(l_FamilyName), "TEE") <> 0 Then
                            l_IsT = True
                            l_IsColumn = False
                            If InStr(1, UCase(l_FamilyName), "INVERTED") <> 0 Then l_IsInvertedT = True
                        End If

                        If InStr(1, UCase(l_FamilyName), "L SHAPED") <> 0 Or InStr(1, UCase(l_FamilyName), "-L ") <> 0 Then
                            l_IsL = True
                            l_IsColumn = False
                        End If

                        If InStr(1, UCase(l_FamilyName), "BEAM") <> 0 Then l_IsColumn = False
                    End If
                End If

                ' The substitute flag is taken only in this analyzer path; coded symbols are never
                ' substituted.
                l_Substitute = l_SecProfAn.isSubstitute
            End If

            Dim l_LabelData As RobotOM.RobotLabel

            ' Substitute shapes are stored under the prefixed name, which SynchronizeSections also
            ' checks, and the log gets a substitution warning naming the plain label.
            If l_Substitute Then
                l_LabelData = labelServer.Create(RobotOM.IRobotLabelType.I_LT_BAR_SECTION, WithLabelPrefix(labelName))
                ExchangeBridge.ErrorLog.AddMessage(labelName & ": " & LocalizedStrings.WarnSubstWithRect(), -1)
            Else
                l_LabelData = labelServer.Create(RobotOM.IRobotLabelType.I_LT_BAR_SECTION, labelName)
            End If

            If l_LabelData Is Nothing Then Exit Sub

            Dim BarSectionData As RobotOM.RobotBarSectionData
            BarSectionData = l_LabelData.Data

            ' The shape code comes from PRSTypSec when known. Otherwise the flags decide, in this
            ' order: T, L, round, then an I-shaped beam when RobotVersionCache reports 20.6 or
            ' higher, then beam and column. An inverted T also gets value 24 set to 180, which is
            ' what IsTaperedConcrete tests for.
            If l_Dim Then
                BarSectionData.ShapeType = l_SH
            ElseIf l_IsT Then
                BarSectionData.ShapeType = -2
                If l_IsInvertedT Then
                    BarSectionData.SetValue(24, 180)
                End If
            ElseIf l_IsL Then
                BarSectionData.ShapeType = -106
            ElseIf l_IsRound Then
                BarSectionData.ShapeType = -103
            Else
                Dim l_SpecialHandlingApplied As Boolean = False
                If l_IsI And l_IsBeam And RobotVersionCache.GetVersionNumber() >= 20.6 Then
                    SetTaperedShape(BarSectionData)
                    l_SpecialHandlingApplied = True
                End If

                If Not l_SpecialHandlingApplied Then
                    If Not l_IsColumn Then
                        BarSectionData.ShapeType = -3
                    Else
                        BarSectionData.ShapeType = -108
                    End If
                End If
            End If

            Dim bsC As RobotOM.RobotBarSectionConcreteData = BarSectionData.Concrete

            ' For known codes each parameter goes to a fixed concrete value index, for example b
            ' to 1 and h to 0, and ExportSectionDimensions reads the same indices back. Code -103
            ' also writes de back to the symbol after the conversion. The n of code -104 is a
            ' count, so it is not converted.
            If l_Dim Then
                Select Case l_SH
                    Case -103
                        bsC.SetValue(6, GetParameterDouble(FS, "de") * ExchangeBridge.FeetToMeters)
                        REX.DRevit2Robot.SectionsCommon.SetSectionDimension(FS, "de", bsC.GetValue(6) / ExchangeBridge.FeetToMeters)
                    Case -102
                        bsC.SetValue(6, GetParameterDouble(FS, "de") * ExchangeBridge.FeetToMeters)
                    Case -101
                        bsC.SetValue(6, GetParameterDouble(FS, "de") * ExchangeBridge.FeetToMeters)
                    Case -108
                        bsC.SetValue(1, GetParameterDouble(FS, "b") * ExchangeBridge.FeetToMeters)
                        bsC.SetValue(0, GetParameterDouble(FS, "h") * ExchangeBridge.FeetToMeters)
                    Case -106
                        bsC.SetValue(1, GetParameterDouble(FS, "b") * ExchangeBridge.FeetToMeters)
                        bsC.SetValue(0, GetParameterDouble(FS, "h") * ExchangeBridge.FeetToMeters)
                        bsC.SetValue(3, GetParameterDouble(FS, "l1") * ExchangeBridge.FeetToMeters)
                        bsC.SetValue(2, GetParameterDouble(FS, "h1") * ExchangeBridge.FeetToMeters)
                    Case -104
                        bsC.SetValue(6, GetParameterDouble(FS, "de") * ExchangeBridge.FeetToMeters)
                        bsC.SetValue(7, GetParameterDouble(FS, "n"))
                    Case -107
                        bsC.SetValue(1, GetParameterDouble(FS, "b") * ExchangeBridge.FeetToMeters)
                        bsC.SetValue(0, GetParameterDouble(FS, "h") * ExchangeBridge.FeetToMeters)
                        bsC.SetValue(3, GetParameterDouble(FS, "l1") * ExchangeBridge.FeetToMeters)
                        bsC.SetValue(2, GetParameterDouble(FS, "h1") * ExchangeBridge.FeetToMeters)
                        bsC.SetValue(5, GetParameterDouble(FS, "l2") * ExchangeBridge.FeetToMeters)
                        bsC.SetValue(4, GetParameterDouble(FS, "h2") * ExchangeBridge.FeetToMeters)
                    Case -105
                        bsC.SetValue(1, GetParameterDouble(FS, "b") * ExchangeBridge.FeetToMeters)
                        bsC.SetValue(0, GetParameterDouble(FS, "h") * ExchangeBridge.FeetToMeters)
                        bsC.SetValue(3, GetParameterDouble(FS, "l1") * ExchangeBridge.FeetToMeters)
                        bsC.SetValue(2, GetParameterDouble(FS, "h1") * ExchangeBridge.FeetToMeters)
                        bsC.SetValue(5, GetParameterDouble(FS, "l2") * ExchangeBridge.FeetToMeters)
                        bsC.SetValue(4, GetParameterDouble(FS, "h2") * ExchangeBridge.FeetToMeters)
                    ' Code -2 uses the Start names plus an End h taper when tapered, and its gamma
                    ' is converted from radians to degrees into value 24.
                    Case -2
                        If Not l_Tapered Then
                            bsC.SetValue(1, GetParameterDouble(FS, "b") * ExchangeBridge.FeetToMeters)
                            bsC.SetValue(0, GetParameterDouble(FS, "h") * ExchangeBridge.FeetToMeters)
                            bsC.SetValue(101, GetParameterDouble(FS, "bf") * ExchangeBridge.FeetToMeters)
                            bsC.SetValue(100, GetParameterDouble(FS, "hf") * ExchangeBridge.FeetToMeters)
                        Else
                            bsC.SetValue(1, GetParameterDouble(FS, "Start b") * ExchangeBridge.FeetToMeters)
                            bsC.SetValue(0, GetParameterDouble(FS, "Start h") * ExchangeBridge.FeetToMeters)
                            bsC.SetValue(101, GetParameterDouble(FS, "Start bf") * ExchangeBridge.FeetToMeters)
                            bsC.SetValue(100, GetParameterDouble(FS, "Start hf") * ExchangeBridge.FeetToMeters)
                            bsC.SetTapered(GetParameterDouble(FS, "End h") * ExchangeBridge.FeetToMeters)
                        End If
                        BarSectionData.SetValue(24, RotationUtils.RadiansToDegrees(GetParameterDouble(FS, "gamma")))
                    ' Other codes first try TrySetTaperedConcrete on newer Robot versions, which
                    ' acts only on -4. Otherwise b and h are written, or their Start forms plus
                    ' End h when tapered.
                    Case Else
                        Dim l_SpecialHandlingApplied As Boolean = False
                        If RobotVersionCache.GetVersionNumber() >= 20.6 AndAlso Not l_SpecialHandlingApplied Then
                            l_SpecialHandlingApplied = TrySetTaperedConcrete(l_SH, FS, BarSectionData, l_Tapered)
                        End If

                        If Not l_SpecialHandlingApplied Then
                            If Not l_Tapered Then
                                bsC.SetValue(1, GetParameterDouble(FS, "b") * ExchangeBridge.FeetToMeters)
                                bsC.SetValue(0, GetParameterDouble(FS, "h") * ExchangeBridge.FeetToMeters)
                            Else
                                bsC.SetValue(1, GetParameterDouble(FS, "Start b") * ExchangeBridge.FeetToMeters)
                                bsC.SetValue(0, GetParameterDouble(FS, "Start h") * ExchangeBridge.FeetToMeters)
                                bsC.SetTapered(GetParameterDouble(FS, "End h") * ExchangeBridge.FeetToMeters)
                            End If
                        End If
                End Select
            ElseIf l_IsT Then
                bsC.SetValue(1, dimB * ExchangeBridge.FeetToMeters)
                bsC.SetValue(0, dimH * ExchangeBridge.FeetToMeters)
                bsC.SetValue(101, dimBf * ExchangeBridge.FeetToMeters)
                bsC.SetValue(100, dimHf * ExchangeBridge.FeetToMeters)
            ElseIf l_IsL Then
                bsC.SetValue(1, dimBf * ExchangeBridge.FeetToMeters)
                bsC.SetValue(0, dimH * ExchangeBridge.FeetToMeters)
                bsC.SetValue(3, (dimBf - dimB) * ExchangeBridge.FeetToMeters)
                bsC.SetValue(2, (dimH - dimHf) * ExchangeBridge.FeetToMeters)
            ElseIf l_IsRound Then
                bsC.SetValue(6, dimB * ExchangeBridge.FeetToMeters)
            Else
                ' An I-shaped beam on Robot 20.6 or later gets the six-value layout of
                ' SetConcreteDimensions; every other shape gets width and height.
                Dim l_SpecialHandlingApplied As Boolean = False
                If l_IsI And l_IsBeam And RobotVersionCache.GetVersionNumber() >= 20.6 Then
                    SetConcreteDimensions(BarSectionData, dimB, dimH, dimBf, dimHf)
                    l_SpecialHandlingApplied = True
                End If

                If Not l_SpecialHandlingApplied Then
                    If Not l_IsColumn Then
                        bsC.SetValue(1, dimB * ExchangeBridge.FeetToMeters)
                        bsC.SetValue(0, dimH * ExchangeBridge.FeetToMeters)
                    Else
                        bsC.SetValue(1, dimB * ExchangeBridge.FeetToMeters)
                        bsC.SetValue(0, dimH * ExchangeBridge.FeetToMeters)
                    End If
                End If
            End If

            ' Geometry is recalculated from these values before the section's material is set and
            ' the label stored.
            BarSectionData.CalcNonstdGeometry()
            BarSectionData.MaterialName = REX.DRevit2Robot.SectionsCommon.vSecMaterName(sectionIndex)

            labelServer.Store(l_LabelData)
        End Sub

        ''' <summary>
        ''' Builds a concrete label only when PRSTypSec gives a shape code for the symbol, using the
        ''' same parameter-to-index rules as the coded path of BuildConcreteSection. Returns True
        ''' once the label is stored. With no symbol, no code or no label object it returns False,
        ''' and SynchronizeSections moves on to its next fallback.
        ''' </summary>
        Private Function CreateConcreteSection(ByVal sectionIndex As Integer, ByVal labelName As String, ByVal labelServer As RobotOM.RobotLabelServer) As Boolean
            CreateConcreteSection = False
            Dim l_El As Integer
            Dim oMat As Autodesk.Revit.DB.Element
            Dim oPart As Autodesk.Revit.DB.FamilyInstance
            Dim FS As Autodesk.Revit.DB.FamilySymbol

            For l_El = 0 To REX.DRevit2Robot.SectionsCommon.nSecElem - 1
                If REX.DRevit2Robot.SectionsCommon.vElemSec(l_El) = sectionIndex Then
                    oMat = SectionLoader.ActiveDocument.Element(REX.DRevit2Robot.SectionsCommon.vSecElemId(l_El))
                    If TypeOf oMat Is Autodesk.Revit.DB.FamilyInstance Then
                        oPart = oMat
                    End If
                    If oPart Is Nothing Then
                        Exit For
                    End If
                    FS = oPart.Symbol
                    Exit For
                End If
            Next l_El

            If FS Is Nothing Then Exit Function

            Dim l_d_PR As New REX.DRevit2Robot.clSectionPRS
            Dim l_SH As Integer = l_d_PR.PRSTypSec(FS)
            Dim l_Tapered As Boolean = False

            ' Tapered status is read only for coded symbols, since only those are built here.
            If l_SH <> 0 Then
                l_Tapered = l_d_PR.IsTapered(FS)
                Dim l_LabelData As RobotOM.RobotLabel = labelServer.Create(RobotOM.IRobotLabelType.I_LT_BAR_SECTION, labelName)
                If Not l_LabelData Is Nothing Then
                    Dim BarSectionData As RobotOM.RobotBarSectionData = l_LabelData.Data
                    BarSectionData.ShapeType = l_SH
                    Dim bsC As RobotOM.RobotBarSectionConcreteData = BarSectionData.Concrete

                    Select Case l_SH
                        Case -103
                            bsC.SetValue(6, GetParameterDouble(FS, "de") * ExchangeBridge.FeetToMeters)
                            ' The converted diameter is written back to the symbol, so the Revit
                            ' de matches what the label now holds.
                            REX.DRevit2Robot.SectionsCommon.SetSectionDimension(FS, "de", bsC.GetValue(6) / ExchangeBridge.FeetToMeters)
                        Case -102
                            bsC.SetValue(6, GetParameterDouble(FS, "de") * ExchangeBridge.FeetToMeters)
                        Case -101
                            bsC.SetValue(6, GetParameterDouble(FS, "de") * ExchangeBridge.FeetToMeters)
                        Case -108
                            bsC.SetValue(1, GetParameterDouble(FS, "b") * ExchangeBridge.FeetToMeters)
                            bsC.SetValue(0, GetParameterDouble(FS, "h") * ExchangeBridge.FeetToMeters)
                        Case -106
                            bsC.SetValue(1, GetParameterDouble(FS, "b") * ExchangeBridge.FeetToMeters)
                            bsC.SetValue(0, GetParameterDouble(FS, "h") * ExchangeBridge.FeetToMeters)
                            bsC.SetValue(3, GetParameterDouble(FS, "l1") * ExchangeBridge.FeetToMeters)
                            bsC.SetValue(2, GetParameterDouble(FS, "h1") * ExchangeBridge.FeetToMeters)
                        Case -104
                            bsC.SetValue(6, GetParameterDouble(FS, "de") * ExchangeBridge.FeetToMeters)
                            ' n is a count and goes in unconverted, like the other value 7 writes.
                            bsC.SetValue(7, GetParameterDouble(FS, "n"))
                        Case -107
                            bsC.SetValue(1, GetParameterDouble(FS, "b") * ExchangeBridge.FeetToMeters)
                            bsC.SetValue(0, GetParameterDouble(FS, "h") * ExchangeBridge.FeetToMeters)
                            bsC.SetValue(3, GetParameterDouble(FS, "l1") * ExchangeBridge.FeetToMeters)
                            bsC.SetValue(2, GetParameterDouble(FS, "h1") * ExchangeBridge.FeetToMeters)
                            bsC.SetValue(5, GetParameterDouble(FS, "l2") * ExchangeBridge.FeetToMeters)
                            bsC.SetValue(4, GetParameterDouble(FS, "h2") * ExchangeBridge.FeetToMeters)
                        Case -105
                            bsC.SetValue(1, GetParameterDouble(FS, "b") * ExchangeBridge.FeetToMeters)
                            bsC.SetValue(0, GetParameterDouble(FS, "h") * ExchangeBridge.FeetToMeters)
                            bsC.SetValue(3, GetParameterDouble(FS, "l1") * ExchangeBridge.FeetToMeters)
                            bsC.SetValue(2, GetParameterDouble(FS, "h1") * ExchangeBridge.FeetToMeters)
                            bsC.SetValue(5, GetParameterDouble(FS, "l2") * ExchangeBridge.FeetToMeters)
                            bsC.SetValue(4, GetParameterDouble(FS, "h2") * ExchangeBridge.FeetToMeters)
                        Case -2
                            If Not l_Tapered Then
                                bsC.SetValue(1, GetParameterDouble(FS, "b") * ExchangeBridge.FeetToMeters)
                                bsC.SetValue(0, GetParameterDouble(FS, "h") * ExchangeBridge.FeetToMeters)
                                bsC.SetValue(101, GetParameterDouble(FS, "bf") * ExchangeBridge.FeetToMeters)
                                bsC.SetValue(100, GetParameterDouble(FS, "hf") * ExchangeBridge.FeetToMeters)
                            Else
                                bsC.SetValue(1, GetParameterDouble(FS, "Start b") * ExchangeBridge.FeetToMeters)
                                bsC.SetValue(0, GetParameterDouble(FS, "Start h") * ExchangeBridge.FeetToMeters)
                                bsC.SetValue(101, GetParameterDouble(FS, "Start bf") * ExchangeBridge.FeetToMeters)
                                bsC.SetValue(100, GetParameterDouble(FS, "Start hf") * ExchangeBridge.FeetToMeters)
                                bsC.SetTapered(GetParameterDouble(FS, "End h") * ExchangeBridge.FeetToMeters)
                            End If
                            ' Revit stores the angle in radians, and value 24 receives degrees
                            ' through RotationUtils.
                            BarSectionData.SetValue(24, RotationUtils.RadiansToDegrees(GetParameterDouble(FS, "gamma")))
                        Case Else
                            Dim l_SpecialHandlingApplied As Boolean = False
                            If RobotVersionCache.GetVersionNumber() >= 20.6 AndAlso Not l_SpecialHandlingApplied Then
                                l_SpecialHandlingApplied = TrySetTaperedConcrete(l_SH, FS, BarSectionData, l_Tapered)
                            End If

                            If Not l_SpecialHandlingApplied Then
                                If Not l_Tapered Then
                                    bsC.SetValue(1, GetParameterDouble(FS, "b") * ExchangeBridge.FeetToMeters)
                                    bsC.SetValue(0, GetParameterDouble(FS, "h") * ExchangeBridge.FeetToMeters)
                                Else
                                    bsC.SetValue(1, GetParameterDouble(FS, "Start b") * ExchangeBridge.FeetToMeters)
                                    bsC.SetValue(0, GetParameterDouble(FS, "Start h") * ExchangeBridge.FeetToMeters)
                                    bsC.SetTapered(GetParameterDouble(FS, "End h") * ExchangeBridge.FeetToMeters)
                                End If
                            End If
                    End Select

                    BarSectionData.CalcNonstdGeometry()
                    BarSectionData.MaterialName = REX.DRevit2Robot.SectionsCommon.vSecMaterName(sectionIndex)
                    labelServer.Store(l_LabelData)
                    CreateConcreteSection = True
                End If
            End If
        End Function

        ''' <summary>
        ''' Builds a steel label from the symbol. A nonzero PRSTypSec code gives a dimensioned
        ''' section; without one the symbol may still be a cable. A cable takes one assembling
        ''' parameter, the material-name parameter and the area. A section takes a type number per
        ''' shape code and dimension values on start data and, when tapered, end data. Returns True
        ''' after storing, and False when there is no symbol, neither case applies, or the code is
        ''' unknown.
        ''' </summary>
        Private Function CreateSteelSection(ByVal sectionIndex As Integer, ByVal labelName As String, ByVal labelServer As RobotOM.RobotLabelServer) As Boolean
            CreateSteelSection = False
            Dim l_El As Integer
            Dim oMat As Autodesk.Revit.DB.Element
            Dim oPart As Autodesk.Revit.DB.FamilyInstance
            Dim FS As Autodesk.Revit.DB.FamilySymbol

            For l_El = 0 To REX.DRevit2Robot.SectionsCommon.nSecElem - 1
                If REX.DRevit2Robot.SectionsCommon.vElemSec(l_El) = sectionIndex Then
                    oMat = SectionLoader.ActiveDocument.Element(REX.DRevit2Robot.SectionsCommon.vSecElemId(l_El))
                    If TypeOf oMat Is Autodesk.Revit.DB.FamilyInstance Then
                        oPart = oMat
                    End If
                    If oPart Is Nothing Then
                        Exit For
                    End If
                    FS = oPart.Symbol
                    Exit For
                End If
            Next l_El

            If FS Is Nothing Then Exit Function

            Dim l_Dim As Boolean = False
            Dim l_d_PR As New REX.DRevit2Robot.clSectionPRS
            Dim l_SH As Integer = l_d_PR.PRSTypSec(FS)
            If l_SH <> 0 Then
                l_Dim = True
            End If

            Dim l_IsCable As Boolean = False
            If Not l_Dim Then
                ' Only symbols without a dimension code are tested as cables, so a coded symbol is
                ' never built as a cable.
                l_IsCable = l_d_PR.IsCable(FS)
            End If

            Dim l_Tapered As Boolean = False
            If l_Dim Then
                l_Tapered = l_d_PR.IsTapered(FS)
            End If

            ' Each non-zero parameter overwrites the previous choice, so the last one set in the
            ' order dl, dlrel, fo, l, stress wins. With dl = 0.1 and l = 10 both set,
            ' AssemblingParam ends as 3 with value 10 times FeetToMeters. ExportCableParams zeroes
            ' the other four on the way back.
            If l_IsCable Then
                Dim l_CableLabel As RobotOM.RobotLabel = labelServer.Create(RobotOM.IRobotLabelType.I_LT_BAR_CABLE, labelName)
                Dim l_CableData As RobotOM.RobotBarCableData = l_CableLabel.Data

                If GetParameterDouble(FS, "dl") <> 0 Then
                    l_CableData.AssemblingParam = 5
                    l_CableData.AssemblingParamValue = GetParameterDouble(FS, "dl") * ExchangeBridge.FeetToMeters
                End If
                If GetParameterDouble(FS, "dlrel") <> 0 Then
                    l_CableData.AssemblingParam = 4
                    ' dlrel is copied without conversion, and stress is divided by FeetToMeters
                    ' rather than multiplied.
                    l_CableData.AssemblingParamValue = GetParameterDouble(FS, "dlrel")
                End If
                If GetParameterDouble(FS, "fo") <> 0 Then
                    l_CableData.AssemblingParam = 2
                    l_CableData.AssemblingParamValue = GetParameterDouble(FS, "fo") * m_LengthConvert * ExchangeBridge.FeetToMeters
                End If
                If GetParameterDouble(FS, "l") <> 0 Then
                    l_CableData.AssemblingParam = 3
                    l_CableData.AssemblingParamValue = GetParameterDouble(FS, "l") * ExchangeBridge.FeetToMeters
                End If
                If GetParameterDouble(FS, "stress") <> 0 Then
                    l_CableData.AssemblingParam = 1
                    l_CableData.AssemblingParamValue = GetParameterDouble(FS, "stress") * m_LengthConvert / ExchangeBridge.FeetToMeters
                End If

                ' The cable material comes from the symbol's string parameter, not from the
                ' section's registered material.
                l_CableData.MaterialName = GetParameterString(FS, "Cable Material")
                ' The area is multiplied by 0.09290304 here and divided by the same factor in
                ' ExportCableParams, so the two directions stay inverse.
                l_CableData.SectionAX = GetParameterDouble(FS, "ax") * 0.09290304
                labelServer.Store(l_CableLabel)
                CreateSteelSection = True

            ElseIf l_Dim Then
                Dim l_Label As RobotOM.RobotLabel = labelServer.Create(RobotOM.IRobotLabelType.I_LT_BAR_SECTION, labelName)
                Dim l_LabelData As RobotOM.RobotBarSectionData = l_Label.Data

                ' Each supported shape code sets a section type number; 93 and 101 share type 4.
                ' Any other code returns False before the label is stored.
                Select Case l_SH
                    Case 91
                        l_LabelData.Type = 1
                    Case 102
                        l_LabelData.Type = 17
                    Case 97
                        l_LabelData.Type = 6
                    Case 101
                        l_LabelData.Type = 4
                    Case 95
                        l_LabelData.Type = 3
                    Case 94
                        l_LabelData.Type = 2
                    Case 93
                        l_LabelData.Type = 4
                    Case 92
                        l_LabelData.Type = 5
                    Case 96
                        l_LabelData.Type = 11
                    Case 103
                        l_LabelData.Type = 18
                    Case Else
                        Exit Function
                End Select

                l_LabelData.ShapeType = l_SH

                ' Start data is always created. End data is created only for tapered symbols, and
                ' SetNonstdValue then fills it from the Top or End parameters.
                Dim l_Start As RobotOM.IRobotBarSectionNonstdData = l_LabelData.CreateNonstd(0)
                Dim l_End As RobotOM.IRobotBarSectionNonstdData = Nothing
                If l_Tapered Then
                    l_End = l_LabelData.CreateNonstd(1)
                End If

                ' Parameter names map to value indices per code, and ExportSectionDimensions uses
                ' the same indices to write them back.
                Select Case l_SH
                    Case 91
                        SetNonstdValue(l_Start, l_End, l_Tapered, 1, FS, "b")
                        SetNonstdValue(l_Start, l_End, l_Tapered, 1, FS, "b")
                        SetNonstdValue(l_Start, l_End, l_Tapered, 0, FS, "h")
                        SetNonstdValue(l_Start, l_End, l_Tapered, 3, FS, "tw")
                        SetNonstdValue(l_Start, l_End, l_Tapered, 2, FS, "tf")
                    Case 102
                        SetNonstdValue(l_Start, l_End, l_Tapered, 1, FS, "b")
                        SetNonstdValue(l_Start, l_End, l_Tapered, 2, FS, "b1")
                        SetNonstdValue(l_Start, l_End, l_Tapered, 0, FS, "h")
                        SetNonstdValue(l_Start, l_End, l_Tapered, 4, FS, "tw")
                        SetNonstdValue(l_Start, l_End, l_Tapered, 3, FS, "tf")
                    Case 97
                        SetNonstdValue(l_Start, l_End, l_Tapered, 1, FS, "b")
                        SetNonstdValue(l_Start, l_End, l_Tapered, 0, FS, "h")
                        SetNonstdValue(l_Start, l_End, l_Tapered, 3, FS, "tw")
                        SetNonstdValue(l_Start, l_End, l_Tapered, 2, FS, "tf")
                    Case 101
                        SetNonstdValue(l_Start, l_End, l_Tapered, 0, FS, "d")
                    Case 95
                        SetNonstdValue(l_Start, l_End, l_Tapered, 4, FS, "b1")
                        SetNonstdValue(l_Start, l_End, l_Tapered, 5, FS, "b2")
                        SetNonstdValue(l_Start, l_End, l_Tapered, 0, FS, "h")
                        SetNonstdValue(l_Start, l_End, l_Tapered, 1, FS, "tw")
                        SetNonstdValue(l_Start, l_End, l_Tapered, 2, FS, "tf1")
                        SetNonstdValue(l_Start, l_End, l_Tapered, 3, FS, "tf2")
                    Case 94
                        SetNonstdValue(l_Start, l_End, l_Tapered, 1, FS, "b")
                        SetNonstdValue(l_Start, l_End, l_Tapered, 0, FS, "h")
                        SetNonstdValue(l_Start, l_End, l_Tapered, 3, FS, "tw")
                        SetNonstdValue(l_Start, l_End, l_Tapered, 2, FS, "tf")
                    Case 93
                        SetNonstdValue(l_Start, l_End, l_Tapered, 0, FS, "d")
                        SetNonstdValue(l_Start, l_End, l_Tapered, 1, FS, "t")
                    Case 92
                        SetNonstdValue(l_Start, l_End, l_Tapered, 0, FS, "b")
                        SetNonstdValue(l_Start, l_End, l_Tapered, 1, FS, "h")
                        SetNonstdValue(l_Start, l_End, l_Tapered, 2, FS, "t")
                    Case 96
                        SetNonstdValue(l_Start, l_End, l_Tapered, 1, FS, "b")
                        SetNonstdValue(l_Start, l_End, l_Tapered, 0, FS, "h")
                        SetNonstdValue(l_Start, l_End, l_Tapered, 3, FS, "tw")
                        SetNonstdValue(l_Start, l_End, l_Tapered, 2, FS, "tf")
                    ' Code 103 reads the side count n and turns each d into the value stored at
                    ' index 1 with SideFromApothem: n = 6 and d = 0.866 give 1.0 before
                    ' conversion. The count itself is stored unconverted at index 0.
                    Case 103
                        Dim l_N As Integer = CInt(GetParameterDouble(FS, "n"))
                        If Not l_Tapered Then
                            Dim l_D As Double = GetParameterDouble(FS, "d")
                            l_Start.SetValue(1, SideFromApothem(l_D, l_N) * ExchangeBridge.FeetToMeters)
                            l_Start.SetValue(2, GetParameterDouble(FS, "t") * ExchangeBridge.FeetToMeters)
                            l_Start.SetValue(0, l_N)
                        Else
                            Dim l_StartD As Double = GetParameterDouble(FS, "Start d")
                            l_Start.SetValue(1, SideFromApothem(l_StartD, l_N) * ExchangeBridge.FeetToMeters)
                            l_Start.SetValue(2, GetParameterDouble(FS, "Start t") * ExchangeBridge.FeetToMeters)
                            l_Start.SetValue(0, l_N)
                            Dim l_EndD As Double = GetParameterDouble(FS, "End d")
                            l_End.SetValue(1, SideFromApothem(l_EndD, l_N) * ExchangeBridge.FeetToMeters)
                            l_End.SetValue(2, GetParameterDouble(FS, "End t") * ExchangeBridge.FeetToMeters)
                            l_End.SetValue(0, l_N)
                        End If
                End Select

                ' Geometry is computed from the dimension data before the section's material is
                ' set and the label stored.
                l_LabelData.CalcNonstdGeometry()
                l_LabelData.MaterialName = REX.DRevit2Robot.SectionsCommon.vSecMaterName(sectionIndex)
                labelServer.Store(l_Label)
                CreateSteelSection = True
            End If
        End Function

        Private Sub BuildSteelSection(ByVal sectionIndex As Integer, ByVal labelName As String, ByVal labelServer As RobotOM.RobotLabelServer)
            Dim l_El As Integer
            Dim oMat As Autodesk.Revit.DB.Element
            Dim oPart As Autodesk.Revit.DB.FamilyInstance
            Dim FS As Autodesk.Revit.DB.FamilySymbol

            For l_El = 0 To REX.DRevit2Robot.SectionsCommon.nSecElem - 1
                If REX.DRevit2Robot.SectionsCommon.vElemSec(l_El) = sectionIndex Then
                    oMat = SectionLoader.ActiveDocument.Element(REX.DRevit2Robot.SectionsCommon.vSecElemId(l_El))
                    If TypeOf oMat Is Autodesk.Revit.DB.FamilyInstance Then
                        oPart = oMat
                    End If
                    If oPart Is Nothing Then
                        Exit For
                    End If
                    FS = oPart.Symbol
                    Exit For
                End If
            Next l_El

            If FS Is Nothing Then Exit Sub

            Dim l_Rod As Boolean
            Dim l_Plate As Boolean
            Dim l_IsI As Boolean
            Dim l_Chan As Boolean
            Dim l_Substitute As Boolean
            Dim dimB As Double, dimBf As Double, dimH As Double, dimHf As Double
            Dim l_Size As Double
            Dim l_FamilyName As String

            l_Rod = False
            l_Plate = False
            l_IsI = False
            l_Chan = False
            dimB = 0
            dimH = 0
            dimBf = 0
            dimHf = 0
            l_Size = 0
            l_Substitute = False

            Dim l_StandardApplied As Object = False
            Dim l_SecProfAn As New REX.DRevit2Robot.clSectionProfileAnalyzer

            If l_SecProfAn.AnalyzeSteel(oPart) Then
                l_Plate = l_SecProfAn.isShapeRect
                l_Rod = l_SecProfAn.isShapeRound
                l_IsI = l_SecProfAn.isShapeI
                l_Chan = l_SecProfAn.isShapeC
                dimB = l_SecProfAn.DimB
                dimBf = l_SecProfAn.DimBf
                dimH = l_SecProfAn.DimH
                dimHf = l_SecProfAn.DimHf
                ' l_Size is the height when positive and the width otherwise; it is the single
                ' size used for rods and the second plate value.
                l_Size = dimB
                If dimH > 0 Then l_Size = dimH
                l_StandardApplied = True
            End If

            If Not l_StandardApplied Or l_SecProfAn.isSubstitute Then
                Dim l_V As Autodesk.Revit.DB.Parameter

                If Not FS.Family Is Nothing Then
                    l_V = ExchangeBridge.RevitParameters.GetParameterBySectionDim(FS, "b")
                    If Not l_V Is Nothing Then
                        dimB = l_V.AsDouble
                    End If

                    ' In the parameter path l_Size starts as b and is replaced by d when d exists,
                    ' or otherwise by a known height. Family names are checked only when the size
                    ' is positive.
                    l_Size = dimB

                    l_V = ExchangeBridge.RevitParameters.GetParameterBySectionDim(FS, "d")
                    If Not l_V Is Nothing Then
                        l_Size = l_V.AsDouble
                        dimH = l_Size
                    ElseIf dimH <> 0 Then
                        l_Size = dimH
                    End If

                    If l_Size > 0 Then
                        l_FamilyName = FS.Family.Name
                        If InStr(1, UCase(l_FamilyName), "ROUND BAR") <> 0 Then l_Rod = True
                        If UCase(l_FamilyName) = "PLATE" Or UCase(l_FamilyName) = "M_PLATE" Then l_Plate = True
                    End If
                End If

                l_Substitute = l_SecProfAn.isSubstitute
            End If

            If l_Rod Or l_Plate Or l_IsI Or l_Chan Then
                Dim l_LabelData As RobotOM.RobotLabel

                If l_Substitute Then
                    l_LabelData = labelServer.Create(RobotOM.IRobotLabelType.I_LT_BAR_SECTION, WithLabelPrefix(labelName))
                    ExchangeBridge.ErrorLog.AddMessage(labelName & ": " & LocalizedStrings.WarnSubstWithRect(), -1)
                Else
                    l_LabelData = labelServer.Create(RobotOM.IRobotLabelType.I_LT_BAR_SECTION, labelName)
                End If

                Dim BarSectionData As RobotOM.RobotBarSectionData = l_LabelData.Data

                ' Each flag sets a pair of type and shape code, checked in the order rod, I,
                ' channel, with plate taking the remaining case.
                If l_Rod Then
                    BarSectionData.Type = 4
                    BarSectionData.ShapeType = 93
                ElseIf l_IsI Then
                    BarSectionData.Type = 2
                    BarSectionData.ShapeType = 94
                ElseIf l_Chan Then
                    BarSectionData.Type = 6
                    BarSectionData.ShapeType = 97
                Else
                    BarSectionData.Type = 5
                    BarSectionData.ShapeType = 92
                End If

                Dim BarNonStdData As RobotOM.IRobotBarSectionNonstdData
                BarNonStdData = BarSectionData.CreateNonstd(0)

                If l_Rod Then
                    BarNonStdData.SetValue(0, l_Size * ExchangeBridge.FeetToMeters)
                ElseIf l_IsI Then
                    BarNonStdData.SetValue(1, dimB * ExchangeBridge.FeetToMeters)
                    BarNonStdData.SetValue(0, (dimH - 2 * dimHf) * ExchangeBridge.FeetToMeters)
                    BarNonStdData.SetValue(3, dimBf * ExchangeBridge.FeetToMeters)
                    BarNonStdData.SetValue(2, dimHf * ExchangeBridge.FeetToMeters)
                ElseIf l_Chan Then
                    BarNonStdData.SetValue(1, dimB * ExchangeBridge.FeetToMeters)
                    BarNonStdData.SetValue(0, dimH * ExchangeBridge.FeetToMeters)
                    BarNonStdData.SetValue(3, dimBf * ExchangeBridge.FeetToMeters)
                    BarNonStdData.SetValue(2, dimHf * ExchangeBridge.FeetToMeters)
                Else
                    BarNonStdData.SetValue(0, dimB * ExchangeBridge.FeetToMeters)
                    BarNonStdData.SetValue(1, l_Size * ExchangeBridge.FeetToMeters)
                End If

                BarSectionData.CalcNonstdGeometry()
                BarSectionData.MaterialName = REX.DRevit2Robot.SectionsCommon.vSecMaterName(sectionIndex)

                labelServer.Store(l_LabelData)
            End If
        End Sub

        ''' <summary>
        ''' Builds a label for symbols with codes 41, 99 or 100, writing to the start data b and h,
        ''' then b, h and d, then de, respectively. Returns True after storing, and False when there
        ''' is no symbol, no code or another code.
        ''' </summary>
        Private Function CreateTimberSection(ByVal sectionIndex As Integer, ByVal labelName As String, ByVal labelServer As RobotOM.RobotLabelServer) As Boolean
            CreateTimberSection = False
            Dim l_El As Integer
            Dim oMat As Autodesk.Revit.DB.Element
            Dim oPart As Autodesk.Revit.DB.FamilyInstance
            Dim FS As Autodesk.Revit.DB.FamilySymbol

            For l_El = 0 To REX.DRevit2Robot.SectionsCommon.nSecElem - 1
                If REX.DRevit2Robot.SectionsCommon.vElemSec(l_El) = sectionIndex Then
                    oMat = SectionLoader.ActiveDocument.Element(REX.DRevit2Robot.SectionsCommon.vSecElemId(l_El))
                    If TypeOf oMat Is Autodesk.Revit.DB.FamilyInstance Then
                        oPart = oMat
                    End If
                    If oPart Is Nothing Then
                        Exit For
                    End If
                    FS = oPart.Symbol
                    Exit For
                End If
            Next l_El

            If FS Is Nothing Then Exit Function

            Dim l_Dim As Boolean = False
            Dim l_d_PR As New REX.DRevit2Robot.clSectionPRS
            Dim l_SH As Integer = l_d_PR.PRSTypSec(FS)

            If l_SH <> 0 Then
                l_Dim = True
            End If

            If l_Dim Then
                Dim l_Label As RobotOM.RobotLabel = labelServer.Create(RobotOM.IRobotLabelType.I_LT_BAR_SECTION, labelName)
                Dim l_LabelData As RobotOM.RobotBarSectionData = l_Label.Data

                Select Case l_SH
                    Case 41
                        l_LabelData.Type = 5
                    Case 99
                        l_LabelData.Type = 15
                    Case 100
                        l_LabelData.Type = 4
                    Case Else
                        Exit Function
                End Select

                l_LabelData.ShapeType = l_SH

                Dim l_New As RobotOM.IRobotBarSectionNonstdData = l_LabelData.CreateNonstd(0)

                ' No tapered end data is made here; ExportSectionDimensions writes these codes
                ' back from start data under the same indices.
                Select Case l_SH
                    Case 41
                        l_New.SetValue(0, GetParameterDouble(FS, "b") * ExchangeBridge.FeetToMeters)
                        l_New.SetValue(1, GetParameterDouble(FS, "h") * ExchangeBridge.FeetToMeters)
                    Case 99
                        l_New.SetValue(0, GetParameterDouble(FS, "b") * ExchangeBridge.FeetToMeters)
                        l_New.SetValue(1, GetParameterDouble(FS, "h") * ExchangeBridge.FeetToMeters)
                        l_New.SetValue(2, GetParameterDouble(FS, "d") * ExchangeBridge.FeetToMeters)
                    Case 100
                        l_New.SetValue(0, GetParameterDouble(FS, "de") * ExchangeBridge.FeetToMeters)
                End Select

                l_LabelData.CalcNonstdGeometry()
                l_LabelData.MaterialName = REX.DRevit2Robot.SectionsCommon.vSecMaterName(sectionIndex)
                labelServer.Store(l_Label)

                CreateTimberSection = True
            End If
        End Function

        ''' <summary>
        ''' Builds a rod, double-rectangle or rectangle label from the wood profile analyzer alone,
        ''' with no parameter fallback. Sizes follow the same l_Size rule as BuildSteelSection, and
        ''' substitutes get the prefixed name and a warning. Nothing is created unless one of those
        ''' three flags is set.
        ''' </summary>
        Private Sub BuildTimberSection(ByVal sectionIndex As Integer, ByVal labelName As String, ByVal labelServer As RobotOM.RobotLabelServer)
            Dim l_El As Integer
            Dim oMat As Autodesk.Revit.DB.Element
            Dim oPart As Autodesk.Revit.DB.FamilyInstance
            Dim FS As Autodesk.Revit.DB.FamilySymbol

            For l_El = 0 To REX.DRevit2Robot.SectionsCommon.nSecElem - 1
                If REX.DRevit2Robot.SectionsCommon.vElemSec(l_El) = sectionIndex Then
                    oMat = SectionLoader.ActiveDocument.Element(REX.DRevit2Robot.SectionsCommon.vSecElemId(l_El))
                    If TypeOf oMat Is Autodesk.Revit.DB.FamilyInstance Then
                        oPart = oMat
                    End If
                    If oPart Is Nothing Then
                        Exit For
                    End If
                    FS = oPart.Symbol
                    Exit For
                End If
            Next l_El

            If FS Is Nothing Then Exit Sub

            Dim l_Rod As Boolean
            Dim l_Rect As Boolean
            Dim l_DoubleRect As Boolean
            Dim l_IsI As Boolean
            Dim l_IsC As Boolean
            Dim l_Substitute As Boolean
            Dim dimB As Double, dimBf As Double, dimH As Double, dimHf As Double
            Dim l_Size As Double

            l_Rod = False
            l_Rect = False
            l_DoubleRect = False
            l_IsI = False
            l_IsC = False
            dimB = 0
            dimH = 0
            dimBf = 0
            dimHf = 0
            l_Size = 0
            l_Substitute = False

            Dim l_StandardApplied As Object = False
            Dim l_SecProfAn As New REX.DRevit2Robot.clSectionProfileAnalyzer

            If l_SecProfAn.AnalyzeWood(oPart) Then
                l_Rect = l_SecProfAn.isShapeRect
                l_DoubleRect = l_SecProfAn.isShapeDRect
                l_Rod = l_SecProfAn.isShapeRound
                l_IsI = l_SecProfAn.isShapeI
                l_IsC = l_SecProfAn.isShapeC
                dimB = l_SecProfAn.DimB
                dimBf = l_SecProfAn.DimBf
                dimH = l_SecProfAn.DimH
                dimHf = l_SecProfAn.DimHf
                l_Size = dimB
                If dimH > 0 Then l_Size = dimH
                l_StandardApplied = True
            End If

            If Not l_StandardApplied Or l_SecProfAn.isSubstitute Then
                l_Substitute = l_SecProfAn.isSubstitute
            End If

            If l_Rod Or l_Rect Or l_DoubleRect Then
                Dim l_LabelData As RobotOM.RobotLabel

                If l_Substitute Then
                    l_LabelData = labelServer.Create(RobotOM.IRobotLabelType.I_LT_BAR_SECTION, WithLabelPrefix(labelName))
                    ExchangeBridge.ErrorLog.AddMessage(labelName & ": " & LocalizedStrings.WarnSubstWithRect(), -1)
                Else
                    l_LabelData = labelServer.Create(RobotOM.IRobotLabelType.I_LT_BAR_SECTION, labelName)
                End If

                Dim BarSectionData As RobotOM.RobotBarSectionData = l_LabelData.Data

                ' Rod, double rectangle and rectangle use codes 100, 99 and 41, the same codes
                ' CreateTimberSection accepts.
                If l_Rod Then
                    BarSectionData.Type = 4
                    BarSectionData.ShapeType = 100
                ElseIf l_DoubleRect Then
                    BarSectionData.Type = 15
                    BarSectionData.ShapeType = 99
                Else
                    BarSectionData.Type = 5
                    BarSectionData.ShapeType = 41
                End If

                Dim BarNonStdData As RobotOM.IRobotBarSectionNonstdData
                BarNonStdData = BarSectionData.CreateNonstd(0)

                If l_Rod Then
                    BarNonStdData.SetValue(0, l_Size * ExchangeBridge.FeetToMeters)
                ElseIf l_DoubleRect Then
                    BarNonStdData.SetValue(0, dimB * ExchangeBridge.FeetToMeters)
                    BarNonStdData.SetValue(1, l_Size * ExchangeBridge.FeetToMeters)
                    BarNonStdData.SetValue(2, dimBf * ExchangeBridge.FeetToMeters)
                Else
                    BarNonStdData.SetValue(0, dimB * ExchangeBridge.FeetToMeters)
                    BarNonStdData.SetValue(1, l_Size * ExchangeBridge.FeetToMeters)
                End If

                BarSectionData.CalcNonstdGeometry()
                BarSectionData.MaterialName = REX.DRevit2Robot.SectionsCommon.vSecMaterName(sectionIndex)

                labelServer.Store(l_LabelData)
            End If
        End Sub

        ''' <summary>
        ''' Sets code -4, the code that TrySetTaperedConcrete and ReadTaperedConcrete require before
        ''' they touch values 10 to 13.
        ''' </summary>
        Public Sub SetTaperedShape(ByVal sectionData As RobotOM.RobotBarSectionData)
            sectionData.ShapeType = -4
        End Sub

        ''' <summary>
        ''' Writes analyzer sizes in the -4 layout used by TrySetTaperedConcrete. dimBf goes to 1
        ''' and dimH to 0, dimB to both 11 and 13, and dimHf to both 10 and 12, so both sides get
        ''' equal values.
        ''' </summary>
        Public Sub SetConcreteDimensions(ByVal sectionData As RobotOM.RobotBarSectionData, ByVal dimB As Double, ByVal dimH As Double, ByVal dimBf As Double, ByVal dimHf As Double)
            Dim bsC As RobotOM.RobotBarSectionConcreteData = sectionData.Concrete

            bsC.SetValue(1, dimBf * ExchangeBridge.FeetToMeters)
            bsC.SetValue(11, dimB * ExchangeBridge.FeetToMeters)
            bsC.SetValue(13, dimB * ExchangeBridge.FeetToMeters)
            bsC.SetValue(0, dimH * ExchangeBridge.FeetToMeters)
            bsC.SetValue(10, dimHf * ExchangeBridge.FeetToMeters)
            bsC.SetValue(12, dimHf * ExchangeBridge.FeetToMeters)
        End Sub

        ''' <summary>
        ''' Returns False without writing for any code but -4, letting the caller write plain b and
        ''' h. Otherwise b, b1, b2, h, hf1 and hf2, or their Start forms plus End h when tapered, go
        ''' to the indices that ReadTaperedConcrete reads back.
        ''' </summary>
        Public Function TrySetTaperedConcrete(ByVal shapeType As Integer, ByVal symbol As Autodesk.Revit.DB.FamilySymbol, ByVal sectionData As RobotOM.RobotBarSectionData, ByVal tapered As Boolean) As Boolean
            TrySetTaperedConcrete = False
            If shapeType <> -4 Then Exit Function

            Dim bsC As RobotOM.RobotBarSectionConcreteData = sectionData.Concrete

            If Not tapered Then
                bsC.SetValue(1, GetParameterDouble(symbol, "b") * ExchangeBridge.FeetToMeters)
                bsC.SetValue(11, GetParameterDouble(symbol, "b1") * ExchangeBridge.FeetToMeters)
                bsC.SetValue(13, GetParameterDouble(symbol, "b2") * ExchangeBridge.FeetToMeters)
                bsC.SetValue(0, GetParameterDouble(symbol, "h") * ExchangeBridge.FeetToMeters)
                bsC.SetValue(10, GetParameterDouble(symbol, "hf1") * ExchangeBridge.FeetToMeters)
                bsC.SetValue(12, GetParameterDouble(symbol, "hf2") * ExchangeBridge.FeetToMeters)
            Else
                bsC.SetValue(1, GetParameterDouble(symbol, "Start b") * ExchangeBridge.FeetToMeters)
                bsC.SetValue(11, GetParameterDouble(symbol, "Start b1") * ExchangeBridge.FeetToMeters)
                bsC.SetValue(13, GetParameterDouble(symbol, "Start b2") * ExchangeBridge.FeetToMeters)
                bsC.SetValue(0, GetParameterDouble(symbol, "Start h") * ExchangeBridge.FeetToMeters)
                bsC.SetValue(10, GetParameterDouble(symbol, "Start hf1") * ExchangeBridge.FeetToMeters)
                bsC.SetValue(12, GetParameterDouble(symbol, "Start hf2") * ExchangeBridge.FeetToMeters)
                bsC.SetTapered(GetParameterDouble(symbol, "End h") * ExchangeBridge.FeetToMeters)
            End If

            TrySetTaperedConcrete = True
        End Function

        ''' <summary>
        ''' Reverses TrySetTaperedConcrete for code -4: the six values are read, converted back by
        ''' dividing by FeetToMeters, and written to the symbol. For a tapered section the End
        ''' parameters copy the start values, except End h, which comes from endHeight.
        ''' </summary>
        Public Function ReadTaperedConcrete(ByVal shapeType As Integer, ByVal symbol As Autodesk.Revit.DB.FamilySymbol, ByVal sectionData As RobotOM.RobotBarSectionData, ByVal tapered As Boolean, ByVal endHeight As Double) As Boolean
            ReadTaperedConcrete = False
            If shapeType <> -4 Then Exit Function

            Dim bsC As RobotOM.RobotBarSectionConcreteData = sectionData.Concrete
            Dim b As Double = bsC.GetValue(1) / ExchangeBridge.FeetToMeters
            Dim h As Double = bsC.GetValue(0) / ExchangeBridge.FeetToMeters
            Dim b1 As Double = bsC.GetValue(11) / ExchangeBridge.FeetToMeters
            Dim b2 As Double = bsC.GetValue(13) / ExchangeBridge.FeetToMeters
            Dim hf1 As Double = bsC.GetValue(10) / ExchangeBridge.FeetToMeters
            Dim hf2 As Double = bsC.GetValue(12) / ExchangeBridge.FeetToMeters

            If Not tapered Then
                REX.DRevit2Robot.SectionsCommon.SetSectionDimension(symbol, "b", b)
                REX.DRevit2Robot.SectionsCommon.SetSectionDimension(symbol, "h", h)
                REX.DRevit2Robot.SectionsCommon.SetSectionDimension(symbol, "b1", b1)
                REX.DRevit2Robot.SectionsCommon.SetSectionDimension(symbol, "b2", b2)
                REX.DRevit2Robot.SectionsCommon.SetSectionDimension(symbol, "hf1", hf1)
                REX.DRevit2Robot.SectionsCommon.SetSectionDimension(symbol, "hf2", hf2)
            Else
                REX.DRevit2Robot.SectionsCommon.SetSectionDimension(symbol, "Start b", b)
                REX.DRevit2Robot.SectionsCommon.SetSectionDimension(symbol, "Start h", h)
                REX.DRevit2Robot.SectionsCommon.SetSectionDimension(symbol, "Start b1", b1)
                REX.DRevit2Robot.SectionsCommon.SetSectionDimension(symbol, "Start b2", b2)
                REX.DRevit2Robot.SectionsCommon.SetSectionDimension(symbol, "Start hf1", hf1)
                REX.DRevit2Robot.SectionsCommon.SetSectionDimension(symbol, "Start hf2", hf2)
                REX.DRevit2Robot.SectionsCommon.SetSectionDimension(symbol, "End b", b)
                REX.DRevit2Robot.SectionsCommon.SetSectionDimension(symbol, "End h", endHeight / ExchangeBridge.FeetToMeters)
                REX.DRevit2Robot.SectionsCommon.SetSectionDimension(symbol, "End b1", b1)
                REX.DRevit2Robot.SectionsCommon.SetSectionDimension(symbol, "End b2", b2)
                REX.DRevit2Robot.SectionsCommon.SetSectionDimension(symbol, "End hf1", hf1)
                REX.DRevit2Robot.SectionsCommon.SetSectionDimension(symbol, "End hf2", hf2)
            End If

            ReadTaperedConcrete = True
        End Function

        ''' <summary>
        ''' Copies one dimension into non-standard data. Untapered, the plain parameter goes to the
        ''' start. Tapered, the start takes the Bottom name or else the Start name, and the end
        ''' takes the Top name or else the End name. When neither exists nothing is written for that
        ''' end. endData must be set whenever tapered is True, as CreateSteelSection ensures.
        ''' </summary>
        Private Sub SetNonstdValue(ByVal startData As RobotOM.RobotBarSectionNonstdData, ByVal endData As RobotOM.RobotBarSectionNonstdData, ByVal tapered As Boolean, ByVal valueType As RobotOM.IRobotBarSectionNonstdDataValue, ByVal symbol As Autodesk.Revit.DB.FamilySymbol, ByVal paramName As String)
            If Not tapered Then
                startData.SetValue(valueType, GetParameterDouble(symbol, paramName) * ExchangeBridge.FeetToMeters)
            Else
                Dim tempPar As Autodesk.Revit.DB.Parameter
                Dim str As String = "Bottom " & paramName
                tempPar = ExchangeBridge.RevitParameters.GetParameterBySectionDim(symbol, str)
                If Not tempPar Is Nothing Then
                    startData.SetValue(valueType, GetParameterDouble(symbol, str) * ExchangeBridge.FeetToMeters)
                Else
                    str = "Start " & paramName
                    tempPar = ExchangeBridge.RevitParameters.GetParameterBySectionDim(symbol, str)
                    If Not tempPar Is Nothing Then
                        startData.SetValue(valueType, GetParameterDouble(symbol, str) * ExchangeBridge.FeetToMeters)
                    Else
                        str = "Neither Bottom nor Start parameter found for " & paramName
                    End If
                End If

                str = "Top " & paramName
                tempPar = ExchangeBridge.RevitParameters.GetParameterBySectionDim(symbol, str)
                If Not tempPar Is Nothing Then
                    endData.SetValue(valueType, GetParameterDouble(symbol, str) * ExchangeBridge.FeetToMeters)
                Else
                    str = "End " & paramName
                    tempPar = ExchangeBridge.RevitParameters.GetParameterBySectionDim(symbol, str)
                    If Not tempPar Is Nothing Then
                        endData.SetValue(valueType, GetParameterDouble(symbol, str) * ExchangeBridge.FeetToMeters)
                    Else
                        str = "Neither Top nor End parameter found for " & paramName
                    End If
                End If
            End If
        End Sub

        ''' <summary>
        ''' Reverses SetNonstdValue. Untapered, the plain name is written. With end data, both the
        ''' Bottom and Start names get the start value and both the Top and End names get the end
        ''' value, covering either naming.
        ''' </summary>
        Private Sub WriteNonstdValue(ByVal symbol As Autodesk.Revit.DB.FamilySymbol, ByVal paramName As String, ByVal startData As RobotOM.RobotBarSectionNonstdData, ByVal endData As RobotOM.RobotBarSectionNonstdData, ByVal valueType As RobotOM.IRobotBarSectionNonstdDataValue, ByVal hasEnd As Boolean)
            If Not hasEnd Then
                REX.DRevit2Robot.SectionsCommon.SetSectionDimension(symbol, paramName, startData.GetValue(valueType) / ExchangeBridge.FeetToMeters)
            Else
                REX.DRevit2Robot.SectionsCommon.SetSectionDimension(symbol, "Bottom " & paramName, startData.GetValue(valueType) / ExchangeBridge.FeetToMeters)
                REX.DRevit2Robot.SectionsCommon.SetSectionDimension(symbol, "Start " & paramName, startData.GetValue(valueType) / ExchangeBridge.FeetToMeters)
                REX.DRevit2Robot.SectionsCommon.SetSectionDimension(symbol, "Top " & paramName, endData.GetValue(valueType) / ExchangeBridge.FeetToMeters)
                REX.DRevit2Robot.SectionsCommon.SetSectionDimension(symbol, "End " & paramName, endData.GetValue(valueType) / ExchangeBridge.FeetToMeters)
            End If
        End Sub

        ''' <summary>
        ''' Writes a Robot section's dimensions onto a Revit symbol. The shape code comes from the
        ''' section unless PRSTypSec knows the symbol. Concrete values are written by category:
        ''' under -2001330 for codes -101 to -108, and under -2001320 for -106, -2 and the rest,
        ''' including -4 on newer Robot versions. Other sections read start data, and end data when
        ''' there are exactly two non-standard entries, using the same indices as CreateSteelSection
        ''' and CreateTimberSection.
        ''' </summary>
        Public Sub ExportSectionDimensions(ByVal symbol As Autodesk.Revit.DB.FamilySymbol, ByVal sectionData As RobotOM.RobotBarSectionData)
            If sectionData Is Nothing Then Exit Sub

            Dim l_Shape As Integer = sectionData.ShapeType
            Dim l_d_PR As New REX.DRevit2Robot.clSectionPRS
            Dim l_PrsShape As Integer = l_d_PR.PRSTypSec(symbol)
            If l_PrsShape <> 0 Then
                l_Shape = l_PrsShape
            End If

            If sectionData.IsConcrete Then
                Dim bsC As RobotOM.RobotBarSectionConcreteData = sectionData.Concrete
                If Not bsC Is Nothing Then
                    Dim l_EndH As Double = 0
                    ' GetTapered reports whether the section tapers and fills in the end height
                    ' used for the End h parameters.
                    Dim l_Tapered As Boolean = bsC.GetTapered(l_EndH)

                    ' A category that is neither of the two checked here gets no concrete
                    ' dimensions written.
                    If CategoryConstants.IsCategory(symbol.Category, -2001330) Then
                        Select Case l_Shape
                            Case -103
                                REX.DRevit2Robot.SectionsCommon.SetSectionDimension(symbol, "de", bsC.GetValue(6) / ExchangeBridge.FeetToMeters)
                            Case -102
                                REX.DRevit2Robot.SectionsCommon.SetSectionDimension(symbol, "de", bsC.GetValue(6) / ExchangeBridge.FeetToMeters)
                            Case -101
                                REX.DRevit2Robot.SectionsCommon.SetSectionDimension(symbol, "de", bsC.GetValue(6) / ExchangeBridge.FeetToMeters)
                            Case -108
                                REX.DRevit2Robot.SectionsCommon.SetSectionDimension(symbol, "b", bsC.GetValue(1) / ExchangeBridge.FeetToMeters)
                                REX.DRevit2Robot.SectionsCommon.SetSectionDimension(symbol, "h", bsC.GetValue(0) / ExchangeBridge.FeetToMeters)
                            Case -106
                                REX.DRevit2Robot.SectionsCommon.SetSectionDimension(symbol, "b", bsC.GetValue(1) / ExchangeBridge.FeetToMeters)
                                REX.DRevit2Robot.SectionsCommon.SetSectionDimension(symbol, "h", bsC.GetValue(0) / ExchangeBridge.FeetToMeters)
                                REX.DRevit2Robot.SectionsCommon.SetSectionDimension(symbol, "l1", bsC.GetValue(3) / ExchangeBridge.FeetToMeters)
                                REX.DRevit2Robot.SectionsCommon.SetSectionDimension(symbol, "h1", bsC.GetValue(2) / ExchangeBridge.FeetToMeters)
                            Case -104
                                REX.DRevit2Robot.SectionsCommon.SetSectionDimension(symbol, "de", bsC.GetValue(6) / ExchangeBridge.FeetToMeters)
                                REX.DRevit2Robot.SectionsCommon.SetSectionDimension(symbol, "n", bsC.GetValue(7))
                            Case -107
                                REX.DRevit2Robot.SectionsCommon.SetSectionDimension(symbol, "b", bsC.GetValue(1) / ExchangeBridge.FeetToMeters)
                                REX.DRevit2Robot.SectionsCommon.SetSectionDimension(symbol, "h", bsC.GetValue(0) / ExchangeBridge.FeetToMeters)
                                REX.DRevit2Robot.SectionsCommon.SetSectionDimension(symbol, "l1", bsC.GetValue(3) / ExchangeBridge.FeetToMeters)
                                REX.DRevit2Robot.SectionsCommon.SetSectionDimension(symbol, "l2", bsC.GetValue(5) / ExchangeBridge.FeetToMeters)
                                REX.DRevit2Robot.SectionsCommon.SetSectionDimension(symbol, "h1", bsC.GetValue(2) / ExchangeBridge.FeetToMeters)
                                REX.DRevit2Robot.SectionsCommon.SetSectionDimension(symbol, "h2", bsC.GetValue(4) / ExchangeBridge.FeetToMeters)
                            Case -105
                                REX.DRevit2Robot.SectionsCommon.SetSectionDimension(symbol, "b", bsC.GetValue(1) / ExchangeBridge.FeetToMeters)
                                REX.DRevit2Robot.SectionsCommon.SetSectionDimension(symbol, "h", bsC.GetValue(0) / ExchangeBridge.FeetToMeters)
                                REX.DRevit2Robot.SectionsCommon.SetSectionDimension(symbol, "l1", bsC.GetValue(3) / ExchangeBridge.FeetToMeters)
                                REX.DRevit2Robot.SectionsCommon.SetSectionDimension(symbol, "l2", bsC.GetValue(5) / ExchangeBridge.FeetToMeters)
                                REX.DRevit2Robot.SectionsCommon.SetSectionDimension(symbol, "h1", bsC.GetValue(2) / ExchangeBridge.FeetToMeters)
                                REX.DRevit2Robot.SectionsCommon.SetSectionDimension(symbol, "h2", bsC.GetValue(4) / ExchangeBridge.FeetToMeters)
                        End Select
                    ElseIf CategoryConstants.IsCategory(symbol.Category, -2001320) Then
                        Select Case l_Shape
                            Case -106
                                REX.DRevit2Robot.SectionsCommon.SetSectionDimension(symbol, "b", bsC.GetValue(1) / ExchangeBridge.FeetToMeters)
                                REX.DRevit2Robot.SectionsCommon.SetSectionDimension(symbol, "h", bsC.GetValue(0) / ExchangeBridge.FeetToMeters)
                                REX.DRevit2Robot.SectionsCommon.SetSectionDimension(symbol, "l1", bsC.GetValue(3) / ExchangeBridge.FeetToMeters)
                                REX.DRevit2Robot.SectionsCommon.SetSectionDimension(symbol, "h1", bsC.GetValue(2) / ExchangeBridge.FeetToMeters)
                            Case -2
                                If Not l_Tapered Then
                                    REX.DRevit2Robot.SectionsCommon.SetSectionDimension(symbol, "b", bsC.GetValue(1) / ExchangeBridge.FeetToMeters)
                                    REX.DRevit2Robot.SectionsCommon.SetSectionDimension(symbol, "h", bsC.GetValue(0) / ExchangeBridge.FeetToMeters)
                                    REX.DRevit2Robot.SectionsCommon.SetSectionDimension(symbol, "bf", bsC.GetValue(101) / ExchangeBridge.FeetToMeters)
                                    REX.DRevit2Robot.SectionsCommon.SetSectionDimension(symbol, "hf", bsC.GetValue(100) / ExchangeBridge.FeetToMeters)
                                Else
                                    REX.DRevit2Robot.SectionsCommon.SetSectionDimension(symbol, "Start b", bsC.GetValue(1) / ExchangeBridge.FeetToMeters)
                                    REX.DRevit2Robot.SectionsCommon.SetSectionDimension(symbol, "Start h", bsC.GetValue(0) / ExchangeBridge.FeetToMeters)
                                    REX.DRevit2Robot.SectionsCommon.SetSectionDimension(symbol, "Start bf", bsC.GetValue(101) / ExchangeBridge.FeetToMeters)
                                    REX.DRevit2Robot.SectionsCommon.SetSectionDimension(symbol, "Start hf", bsC.GetValue(100) / ExchangeBridge.FeetToMeters)
                                    REX.DRevit2Robot.SectionsCommon.SetSectionDimension(symbol, "End b", bsC.GetValue(1) / ExchangeBridge.FeetToMeters)
                                    REX.DRevit2Robot.SectionsCommon.SetSectionDimension(symbol, "End h", l_EndH / ExchangeBridge.FeetToMeters)
                                    REX.DRevit2Robot.SectionsCommon.SetSectionDimension(symbol, "End bf", bsC.GetValue(101) / ExchangeBridge.FeetToMeters)
                                    REX.DRevit2Robot.SectionsCommon.SetSectionDimension(symbol, "End hf", bsC.GetValue(100) / ExchangeBridge.FeetToMeters)
                                End If
                            ' On newer Robot versions ReadTaperedConcrete handles -4. Every other
                            ' code, or an older version, writes b and h, or their Start and End
                            ' forms when tapered.
                            Case Else
                                Dim l_SpecialHandlingApplied As Boolean = False
                                If RobotVersionCache.GetVersionNumber() >= 20.6 AndAlso Not l_SpecialHandlingApplied Then
                                    l_SpecialHandlingApplied = ReadTaperedConcrete(l_Shape, symbol, sectionData, l_Tapered, l_EndH)
                                End If
                                If Not l_SpecialHandlingApplied Then
                                    If Not l_Tapered Then
                                        REX.DRevit2Robot.SectionsCommon.SetSectionDimension(symbol, "b", bsC.GetValue(1) / ExchangeBridge.FeetToMeters)
                                        REX.DRevit2Robot.SectionsCommon.SetSectionDimension(symbol, "h", bsC.GetValue(0) / ExchangeBridge.FeetToMeters)
                                    Else
                                        REX.DRevit2Robot.SectionsCommon.SetSectionDimension(symbol, "Start b", bsC.GetValue(1) / ExchangeBridge.FeetToMeters)
                                        REX.DRevit2Robot.SectionsCommon.SetSectionDimension(symbol, "Start h", bsC.GetValue(0) / ExchangeBridge.FeetToMeters)
                                        REX.DRevit2Robot.SectionsCommon.SetSectionDimension(symbol, "End b", bsC.GetValue(1) / ExchangeBridge.FeetToMeters)
                                        REX.DRevit2Robot.SectionsCommon.SetSectionDimension(symbol, "End h", l_EndH / ExchangeBridge.FeetToMeters)
                                    End If
                                End If
                        End Select
                    End If
                End If
            Else
                Dim l_Start As RobotOM.RobotBarSectionNonstdData = sectionData.GetNonstd(1)
                If Not l_Start Is Nothing Then
                    Dim l_HasEnd As Boolean = False
                    Dim l_End As RobotOM.RobotBarSectionNonstdData = Nothing
                    ' End data is used only when there are exactly two non-standard entries and
                    ' the second one exists; otherwise the section is written as untapered.
                    If sectionData.NonstdCount = 2 Then
                        l_End = sectionData.GetNonstd(2)
                        If Not l_End Is Nothing Then
                            l_HasEnd = True
                        End If
                    End If

                    Select Case l_Shape
                        Case 91
                            WriteNonstdValue(symbol, "b", l_Start, l_End, 1, l_HasEnd)
                            WriteNonstdValue(symbol, "h", l_Start, l_End, 0, l_HasEnd)
                            WriteNonstdValue(symbol, "tw", l_Start, l_End, 3, l_HasEnd)
                            WriteNonstdValue(symbol, "tf", l_Start, l_End, 2, l_HasEnd)
                        Case 102
                            WriteNonstdValue(symbol, "b", l_Start, l_End, 1, l_HasEnd)
                            WriteNonstdValue(symbol, "h", l_Start, l_End, 0, l_HasEnd)
                            WriteNonstdValue(symbol, "tw", l_Start, l_End, 4, l_HasEnd)
                            WriteNonstdValue(symbol, "tf", l_Start, l_End, 3, l_HasEnd)
                            WriteNonstdValue(symbol, "b1", l_Start, l_End, 2, l_HasEnd)
                        Case 97
                            WriteNonstdValue(symbol, "b", l_Start, l_End, 1, l_HasEnd)
                            WriteNonstdValue(symbol, "h", l_Start, l_End, 0, l_HasEnd)
                            WriteNonstdValue(symbol, "tw", l_Start, l_End, 3, l_HasEnd)
                            WriteNonstdValue(symbol, "tf", l_Start, l_End, 2, l_HasEnd)
                        Case 101
                            WriteNonstdValue(symbol, "d", l_Start, l_End, 0, l_HasEnd)
                        Case 95
                            WriteNonstdValue(symbol, "b1", l_Start, l_End, 4, l_HasEnd)
                            WriteNonstdValue(symbol, "b2", l_Start, l_End, 5, l_HasEnd)
                            WriteNonstdValue(symbol, "h", l_Start, l_End, 0, l_HasEnd)
                            WriteNonstdValue(symbol, "tw", l_Start, l_End, 1, l_HasEnd)
                            WriteNonstdValue(symbol, "tf1", l_Start, l_End, 2, l_HasEnd)
                            WriteNonstdValue(symbol, "tf2", l_Start, l_End, 3, l_HasEnd)
                        Case 94
                            WriteNonstdValue(symbol, "b", l_Start, l_End, 1, l_HasEnd)
                            WriteNonstdValue(symbol, "h", l_Start, l_End, 0, l_HasEnd)
                            WriteNonstdValue(symbol, "tw", l_Start, l_End, 3, l_HasEnd)
                            WriteNonstdValue(symbol, "tf", l_Start, l_End, 2, l_HasEnd)
                        Case 93
                            WriteNonstdValue(symbol, "d", l_Start, l_End, 0, l_HasEnd)
                            WriteNonstdValue(symbol, "t", l_Start, l_End, 1, l_HasEnd)
                        Case 92
                            WriteNonstdValue(symbol, "b", l_Start, l_End, 0, l_HasEnd)
                            WriteNonstdValue(symbol, "h", l_Start, l_End, 1, l_HasEnd)
                            WriteNonstdValue(symbol, "t", l_Start, l_End, 2, l_HasEnd)
                        Case 96
                            WriteNonstdValue(symbol, "b", l_Start, l_End, 1, l_HasEnd)
                            WriteNonstdValue(symbol, "h", l_Start, l_End, 0, l_HasEnd)
                            WriteNonstdValue(symbol, "tw", l_Start, l_End, 3, l_HasEnd)
                            WriteNonstdValue(symbol, "tf", l_Start, l_End, 2, l_HasEnd)
                        ' Code 103 reverses CreateSteelSection: n is written as read, and the
                        ' value stored at index 1 becomes d through ApothemFromSide, so 1.0 with n
                        ' = 6 gives 0.866 before conversion.
                        Case 103
                            Dim l_N As Integer = CInt(l_Start.GetValue(0))
                            REX.DRevit2Robot.SectionsCommon.SetSectionDimension(symbol, "n", l_Start.GetValue(0))
                            If Not l_HasEnd Then
                                Dim l_Side As Double = l_Start.GetValue(1)
                                REX.DRevit2Robot.SectionsCommon.SetSectionDimension(symbol, "d", ApothemFromSide(l_Side, l_N) / ExchangeBridge.FeetToMeters)
                                REX.DRevit2Robot.SectionsCommon.SetSectionDimension(symbol, "t", l_Start.GetValue(2) / ExchangeBridge.FeetToMeters)
                            Else
                                Dim l_StartSide As Double = l_Start.GetValue(1)
                                REX.DRevit2Robot.SectionsCommon.SetSectionDimension(symbol, "Start d", ApothemFromSide(l_StartSide, l_N) / ExchangeBridge.FeetToMeters)
                                REX.DRevit2Robot.SectionsCommon.SetSectionDimension(symbol, "Start t", l_Start.GetValue(2) / ExchangeBridge.FeetToMeters)
                                Dim l_EndSide As Double = l_End.GetValue(1)
                                REX.DRevit2Robot.SectionsCommon.SetSectionDimension(symbol, "End d", ApothemFromSide(l_EndSide, l_N) / ExchangeBridge.FeetToMeters)
                                REX.DRevit2Robot.SectionsCommon.SetSectionDimension(symbol, "End t", l_End.GetValue(2) / ExchangeBridge.FeetToMeters)
                            End If
                        Case 100
                            WriteNonstdValue(symbol, "de", l_Start, l_End, 0, l_HasEnd)
                        Case 41
                            WriteNonstdValue(symbol, "b", l_Start, l_End, 0, l_HasEnd)
                            WriteNonstdValue(symbol, "h", l_Start, l_End, 1, l_HasEnd)
                        Case 99
                            WriteNonstdValue(symbol, "b", l_Start, l_End, 0, l_HasEnd)
                            WriteNonstdValue(symbol, "h", l_Start, l_End, 1, l_HasEnd)
                            WriteNonstdValue(symbol, "d", l_Start, l_End, 2, l_HasEnd)
                    End Select
                Else
                    ' Without non-standard data only code 101 is written, taking d from value 12
                    ' of the section.
                    Select Case l_Shape
                        Case 101
                            REX.DRevit2Robot.SectionsCommon.SetSectionDimension(symbol, "d", sectionData.GetValue(12) / ExchangeBridge.FeetToMeters)
                    End Select
                End If
            End If
        End Sub

        ''' <summary>
        ''' Writes cable data back to the symbol. All five assembling parameters are zeroed first,
        ''' then only the one matching AssemblingParam is set, so reading the symbol again in
        ''' CreateSteelSection picks that same parameter. The material is written as a string, and
        ''' the area is divided by 0.09290304, reversing CreateSteelSection.
        ''' </summary>
        Public Sub ExportCableParams(ByVal symbol As Autodesk.Revit.DB.FamilySymbol, ByVal cableData As RobotOM.RobotBarCableData)
            If Not cableData Is Nothing Then
                REX.DRevit2Robot.SectionsCommon.SetSectionDimension(symbol, "dl", 0)
                REX.DRevit2Robot.SectionsCommon.SetSectionDimension(symbol, "dlrel", 0)
                REX.DRevit2Robot.SectionsCommon.SetSectionDimension(symbol, "fo", 0)
                REX.DRevit2Robot.SectionsCommon.SetSectionDimension(symbol, "l", 0)
                REX.DRevit2Robot.SectionsCommon.SetSectionDimension(symbol, "stress", 0)

                ' With AssemblingParam = 3 and a value of 10, l becomes 10 divided by FeetToMeters
                ' and the other four stay 0.
                If cableData.AssemblingParam = 5 Then
                    REX.DRevit2Robot.SectionsCommon.SetSectionDimension(symbol, "dl", cableData.AssemblingParamValue / ExchangeBridge.FeetToMeters)
                End If
                If cableData.AssemblingParam = 4 Then
                    REX.DRevit2Robot.SectionsCommon.SetSectionDimension(symbol, "dlrel", cableData.AssemblingParamValue)
                End If
                If cableData.AssemblingParam = 2 Then
                    REX.DRevit2Robot.SectionsCommon.SetSectionDimension(symbol, "fo", cableData.AssemblingParamValue / ExchangeBridge.FeetToMeters)
                End If
                If cableData.AssemblingParam = 3 Then
                    REX.DRevit2Robot.SectionsCommon.SetSectionDimension(symbol, "l", cableData.AssemblingParamValue / ExchangeBridge.FeetToMeters)
                End If
                If cableData.AssemblingParam = 1 Then
                    REX.DRevit2Robot.SectionsCommon.SetSectionDimension(symbol, "stress", cableData.AssemblingParamValue / 3.280839895013123)
                End If

                SetParameterString(symbol, "Cable Material", cableData.MaterialName)
                REX.DRevit2Robot.SectionsCommon.SetSectionDimension(symbol, "ax", cableData.SectionAX / 0.09290304)
            End If
        End Sub

        ''' <summary>
        ''' True only for concrete sections with code -2 whose value 24 lies within 10 of 180 or of
        ''' -180: 175 and -185 pass, 165 does not. BuildConcreteSection sets exactly 180 there for
        ''' inverted T shapes.
        ''' </summary>
        Public Function IsTaperedConcrete(ByVal sectionData As RobotOM.RobotBarSectionData) As Boolean
            IsTaperedConcrete = False
            Dim l_Shape As Integer = sectionData.ShapeType
            If l_Shape = -2 AndAlso sectionData.IsConcrete Then
                Dim l_Gamma As Double = sectionData.GetValue(24)
                If Math.Abs(l_Gamma - 180) < 10 Or Math.Abs(l_Gamma + 180) < 10 Then
                    IsTaperedConcrete = True
                End If
            End If
        End Function

        ''' <summary>
        ''' True for non-concrete sections with code 92 or 31 whose value 2 in the first
        ''' non-standard entry is exactly 0; any non-zero thickness, however small, returns False.
        ''' </summary>
        Public Function HasZeroThickness(ByVal sectionData As RobotOM.RobotBarSectionData) As Boolean
            HasZeroThickness = False
            Dim l_Shape As Integer = sectionData.ShapeType
            If (l_Shape = 92 Or l_Shape = 92 Or l_Shape = 31) AndAlso Not sectionData.IsConcrete Then
                Dim l_Nonstd As RobotOM.RobotBarSectionNonstdData = sectionData.GetNonstd(1)
                Dim l_Thickness As Double = l_Nonstd.GetValue(2)
                If l_Thickness = 0 Then
                    HasZeroThickness = True
                End If
            End If
        End Function

        ''' <summary>
        ''' Finds a loaded symbol by family and symbol name among the ids in vFamilySymbolId. Family
        ''' names match after trimming and ignoring case, and also with an M_ prefix. The last
        ''' family match is kept unless one also matches the symbol name, which stops the search. If
        ''' nothing matched, two known family names are retried once under an alternate name;
        ''' neither alternate has its own alternate, so the recursion stops there.
        ''' </summary>
        Public Function FindFamilySymbol(ByVal familyName As String, ByVal symbolName As String) As Autodesk.Revit.DB.FamilySymbol
            Dim l_Found As Autodesk.Revit.DB.FamilySymbol = Nothing
            Dim l_Idx As Integer
            Dim l_Symbol As Autodesk.Revit.DB.FamilySymbol
            Dim l_AltName As String

            For l_Idx = 0 To REX.DRevit2Robot.SectionsCommon.nFamilySymbol - 1
                l_Symbol = SectionLoader.ActiveDocument.Element(REX.DRevit2Robot.SectionsCommon.vFamilySymbolId(l_Idx))
                If Not l_Symbol Is Nothing Then
                    If Trim(UCase(l_Symbol.Family.Name)) = Trim(UCase(familyName)) Then
                        l_Found = l_Symbol
                        ' Under Option Compare Text the symbol name also matches regardless of
                        ' case.
                        If l_Symbol.Name = symbolName Then Exit For
                    End If
                    If Trim(UCase(l_Symbol.Family.Name)) = Trim(UCase("M_" & familyName)) Then
                        l_Found = l_Symbol
                        If l_Symbol.Name = symbolName Then Exit For
                    End If
                End If
            Next

            If l_Found Is Nothing Then
                l_AltName = ""
                If familyName = "Concrete-Rectangular-Column" Then
                    l_AltName = "Precast-Rectangular-Column"
                End If
                If familyName = "Precast-Rectangular Beam" Then
                    l_AltName = "Concrete-Rectangular Beam"
                End If
                If l_AltName <> "" Then
                    l_Found = FindFamilySymbol(l_AltName, symbolName)
                End If
            End If

            FindFamilySymbol = l_Found
        End Function

        ''' <summary>
        ''' Multiplies by the cosine of pi over the side count, with a count of 0 treated as 3. With
        ''' side 1 and count 4 the result is about 0.7071. SideFromApothem divides by the same
        ''' cosine, so the two are inverse.
        ''' </summary>
        Public Function ApothemFromSide(ByVal side As Double, ByVal sideCount As Integer) As Double
            If sideCount = 0 Then
                sideCount = 3
            End If
            Dim l_N As Double = sideCount
            ApothemFromSide = side * Math.Cos(ExchangeBridge.PiValue / l_N)
        End Function

        ''' <summary>
        ''' Reverses ApothemFromSide: 0.7071 with count 4 gives about 1, and a count of 0 again
        ''' becomes 3.
        ''' </summary>
        Public Function SideFromApothem(ByVal apothem As Double, ByVal sideCount As Integer) As Double
            If sideCount = 0 Then
                sideCount = 3
            End If
            Dim l_N As Double = sideCount
            SideFromApothem = apothem / Math.Cos(ExchangeBridge.PiValue / l_N)
        End Function

    End Module

End Namespace
