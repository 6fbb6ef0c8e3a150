' Bridges Robot bars and Revit family symbols, and collects the helpers that exchange uses around
' that bridge. For a bar, GetSectionFamilySymbol or ResolveBarSymbol finds a matching loaded
' symbol, loads a family file, or generates a family through the REX converters. Results are
' cached in SectionSymbolIds and InstanceSymbolIds for the rest of the session. DetectArc and
' ReplaceArcsInCurves turn chains of short segments into arcs before floors and openings are
' built. The file dialogs record choices in the exchange journal and replay them when there is no
' user interaction. RevitApplication, ActiveDocument and ExternalCommandData are module state and
' must be set before most calls. Option Compare Text makes every String = and <> in this module
' case-insensitive, including the journal lookups and symbol name checks.
Option Compare Text

Imports REX.ContentGenerator.Families
Imports REX.DRevit2Robot
Imports RevitRobotExchange
Imports Localization

Namespace RevitSections
Partial Module SectionLoader
    Private Const Pi As Double = 3.14159265358979
    Private Const MetersPerFoot As Double = 0.3048
    ''' <summary>
    ''' Absolute tolerance for the gap between the end of one segment and the start of the next in
    ''' DetectArc. It is measured in the coordinates that TransformCurve returns.
    ''' </summary>
    Private Const eps_mm1 As Double = 0.000001
    ''' <summary>
    ''' Relative tolerance used in DetectArc. Radius × eps_mm2 × 100 gives dTol, which is 1% of the
    ''' radius. For a radius of 2, dTol is 0.02 and the plane check uses dTol/10 = 0.002.
    ''' </summary>
    Private Const eps_mm2 As Double = 0.0001
    Private Const eps_mm3 As Double = 100.0#

    ' Helper for dictionary caching of loaded Family Symbols
    Public SectionSymbolIds As New Dictionary(Of SectionsCommon.SecRMFullDesc, Integer)
    ' cache of one placed instance id for each symbol id
    Public InstanceSymbolIds As New Dictionary(Of Integer, Integer)

    ''' <summary>
    ''' When False, MatchesSection accepts every candidate symbol without comparing section types.
    ''' </summary>
    Public FilterBySectionType As Boolean = True
    Public StoredValue As Double
    ''' <summary>
    ''' Empty until PromptOpenFamilies succeeds once. After that it holds the parent folder of the
    ''' first chosen file and becomes the next dialog's starting folder.
    ''' </summary>
    Public LastOpenDirectory As String = ""

    ''' <summary>
    ''' Grown by AddJournalItem. Only indices 0 to JournalItemCount-1 hold entries, and the last
    ''' array slot is always a spare.
    ''' </summary>
    Private JournalItems() As String
    Private JournalItemCount As Integer

    'Module level variables
    Public ExternalCommandData As Autodesk.Revit.UI.ExternalCommandData
    ''' <summary>
    ''' Supplies LibraryPaths, the Create factory and version data. It must be assigned before
    ''' FindSectionFolder, DetectArc or the dialogs run.
    ''' </summary>
    Public RevitApplication As Autodesk.Revit.ApplicationServices.Application
    ''' <summary>
    ''' Element lookups by id in the Get* helpers, FindFamilyInstance and GetProjectName go through
    ''' this document.
    ''' </summary>
    Public ActiveDocument As Autodesk.Revit.DB.Document
    Public SelectedElement As Autodesk.Revit.DB.Element
    ''' <summary>
    ''' Created lazily by FindSectionFolder. Its NameIndex records library folders already scanned,
    ''' and its Files collection maps a family file name to the folders that contain it.
    ''' </summary>
    Public PrimaryLibrary As FileIndexing.FileIndexer
    Public SecondaryLibrary As FileIndexing.FileIndexer
    ''' <summary>
    ''' Passed as the owner window to every ShowDialog call here.
    ''' </summary>
    Public RevitWindow As RevitI32Window = New RevitI32Window

    ''' <summary>
    ''' Returns the family name of the element with this id. It returns "" when the element is not a
    ''' FamilyInstance or when its symbol or family is missing.
    ''' </summary>
    Public Function GetFamilyName(ByVal snum As Autodesk.Revit.DB.ElementId) As String
        Dim sname As String = ""
        Dim elem, elem1 As Autodesk.Revit.DB.Element
        elem = ActiveDocument.Element(snum)

        ' TryCast yields Nothing for non-instance elements such as walls or floors, so those fall
        ' through to the empty result.
        elem1 = TryCast(elem, Autodesk.Revit.DB.FamilyInstance)
        If (Not elem1 Is Nothing) Then

            Dim fi1 As Autodesk.Revit.DB.FamilyInstance

            ' This cast cannot throw, because TryCast has already confirmed the type.
            fi1 = DirectCast(elem1, Autodesk.Revit.DB.FamilyInstance)
            If Not fi1.Symbol Is Nothing Then
                If (Not fi1.Symbol.Family Is Nothing) Then
                    sname = fi1.Symbol.Family.Name
                End If
            End If
        End If

        Return sname
    End Function
    ''' <summary>
    ''' Returns the whole symbol set of the instance's family, or Nothing under the same conditions
    ''' that make GetFamilyName return "".
    ''' </summary>
    Public Function GetFamilySymbols(ByVal snum As Autodesk.Revit.DB.ElementId) As Autodesk.Revit.DB.FamilySymbolSet
        Dim elem, elem1 As Autodesk.Revit.DB.Element
        Dim hsSymbs As Autodesk.Revit.DB.FamilySymbolSet = Nothing
        elem = ActiveDocument.Element(snum)

        elem1 = TryCast(elem, Autodesk.Revit.DB.FamilyInstance)
        If (Not elem1 Is Nothing) Then

            Dim fi1 As Autodesk.Revit.DB.FamilyInstance
            fi1 = DirectCast(elem1, Autodesk.Revit.DB.FamilyInstance)
            If Not fi1.Symbol Is Nothing Then
                If (Not fi1.Symbol.Family Is Nothing) Then
                    hsSymbs = fi1.Symbol.Family.Symbols
                End If
            End If
        End If

        Return hsSymbs
    End Function
    ''' <summary>
    ''' Returns the instance's current symbol as is. Unlike the two functions above, it does not
    ''' check the symbol or family for Nothing.
    ''' </summary>
    Public Function GetFamilySymbol(ByVal snum As Autodesk.Revit.DB.ElementId) As Autodesk.Revit.DB.FamilySymbol
        Dim elem, elem1 As Autodesk.Revit.DB.Element
        Dim fsSymb As Autodesk.Revit.DB.FamilySymbol = Nothing
        elem = ActiveDocument.Element(snum)

        elem1 = TryCast(elem, Autodesk.Revit.DB.FamilyInstance)
        If (Not elem1 Is Nothing) Then

            Dim fi1 As Autodesk.Revit.DB.FamilyInstance
            fi1 = DirectCast(elem1, Autodesk.Revit.DB.FamilyInstance)
            fsSymb = fi1.Symbol

        End If

        Return fsSymb
    End Function
    ''' <summary>
    ''' Same result as GetFamilySymbols, but it takes the instance directly. fi itself must not be
    ''' Nothing, because fi.Symbol is read unguarded.
    ''' </summary>
    Public Function GetInstanceSymbols(ByVal fi As Autodesk.Revit.DB.FamilyInstance) As Autodesk.Revit.DB.FamilySymbolSet
        Dim hsSymbs As Autodesk.Revit.DB.FamilySymbolSet = Nothing

        If Not fi.Symbol Is Nothing Then
            If (Not fi.Symbol.Family Is Nothing) Then
                hsSymbs = fi.Symbol.Family.Symbols
            End If
        End If

        Return hsSymbs
    End Function
    Public Sub LogVersionInfo()
        Dim sVersionBuild As String = RevitApplication.VersionBuild
        Dim s_VersionName As String = RevitApplication.VersionName
        Dim s_VersionNumber As String = RevitApplication.VersionNumber
    End Sub

    ' finds the file of a section family in the library paths
    Public Function FindSectionFolder(ByRef sResName As String) As String
        Dim ss As String
        Dim iter3 As System.Collections.IEnumerator
        Dim flag As Boolean
        Dim colPaths As Collection
        Dim ssMainLib As String
        Dim hasStructural, hasInternationalExtra, bUseBundles As Boolean
        Dim ssExtraLib As String

        ' On the first call both indexers are built. This method then calls itself with a
        ' placeholder name. Unless a file with that name exists, that inner walk does not exit
        ' early, so every existing library folder is registered in NameIndex before the real
        ' search.
        If PrimaryLibrary Is Nothing Then
            PrimaryLibrary = New FileIndexing.FileIndexer
            SecondaryLibrary = New FileIndexing.FileIndexer
            FileChecks.FilePathHelper.InitializeLibraries(PrimaryLibrary, SecondaryLibrary)
            If Not PrimaryLibrary Is Nothing And Not SecondaryLibrary Is Nothing Then
                Dim sDummy As String = "dummy1234567890"
                FindSectionFolder(sDummy)
                ' The cache-limit warning is written between SaveContext and RestoreContext, so
                ' the caller's error-log context is back in place afterwards.
                If PrimaryLibrary.LimitReached Then
                    ExchangeBridge.ErrorLog.SaveContext()
                    ExchangeBridge.ErrorLog.WriteWarning(LocalizedStrings.WarnCacheLimitExceeded(), -1)
                    ExchangeBridge.ErrorLog.RestoreContext()
                End If
            End If
        End If

        ' Library paths are tried in Revit's order, and the first one that yields a file wins.
        iter3 = RevitApplication.LibraryPaths.ForwardIterator()
        iter3.Reset()

        ss = ""
        Do While iter3.MoveNext()
            ss = CStr(iter3.Current)

            flag = True

            ' If the folder was already indexed, the disk is not searched. The file name is looked
            ' up in the whole index, and colPaths(1), the first folder of a 1-based Collection, is
            ' used. A miss clears ss and sets flag False, so the loop moves to the next path.
            If PrimaryLibrary IsNot Nothing AndAlso PrimaryLibrary.NameIndex.Contains(ss) Then
                colPaths = PrimaryLibrary.Files.GetCollection(sResName)
                ss = ""
                If colPaths IsNot Nothing Then
                    ss = CStr(colPaths(1))
                    ' A backslash is added only when it is missing, so "X" and "X\" both give "X\"
                    ' & sResName.
                    If Right(ss, 1) <> "\" Then
                        ss = ss & "\"
                    End If
                    ss = ss & sResName
                    If Len(ss) > 0 Then Exit Do
                End If
                flag = False
            End If

            ' For a path not yet indexed: if the folder exists on disk, it is registered in both
            ' NameIndex collections, so the next call takes the indexed branch. It is then
            ' searched directly.
            If flag Then
                If CType(FileChecks.FilePathHelper.GetFileSystem(), Scripting.IFileSystem3).FolderExists(ss) Then
                    PrimaryLibrary.NameIndex.Add(ss, ss)
                    SecondaryLibrary.NameIndex.Add(ss, ss)

                    hasStructural = False
                    hasInternationalExtra = False

                    ssMainLib = ss

                    ' If a Structural subfolder exists, the search goes there instead of the
                    ' library root. The International Extra folder is considered only when
                    ' Structural also exists.
                    If CType(FileChecks.FilePathHelper.GetFileSystem(), Scripting.IFileSystem3).FolderExists(ss & "\Structural") Then hasStructural = True
                    If CType(FileChecks.FilePathHelper.GetFileSystem(), Scripting.IFileSystem3).FolderExists(ss & "\Structural International Extra") Then hasInternationalExtra = True

                    bUseBundles = False
                    ' bUseBundles is True whenever PrimaryLibrary is set. It is passed on to
                    ' FindFamilyFile.
                    If (Not PrimaryLibrary Is Nothing) Then
                        bUseBundles = True
                    End If

                    If (hasStructural) Then ss = ssMainLib & "\Structural"

                    ss = FileChecks.FilePathHelper.FindFamilyFile(ss, sResName, bUseBundles)

                    ' The Structural result has priority. The extra folder's result is used only
                    ' when the main search returned an empty string.
                    If (hasStructural And hasInternationalExtra) Then
                        ssExtraLib = ssMainLib & "\Structural International Extra"
                        ssExtraLib = FileChecks.FilePathHelper.FindFamilyFile(ssExtraLib, sResName, bUseBundles)
                        If Len(ss) = 0 Then ss = ssExtraLib
                    End If

                    If Len(ss) > 0 Then Exit Do

                End If

                ' A path that does not exist, or one that yields no file, leaves ss empty. If no
                ' path matches, the function returns "".
                ss = ""
            End If
        Loop

        FindSectionFolder = ss
    End Function

    ''' <summary>
    ''' Empties both the shared loaded-family list in RevitFamilyUtils and this module's
    ''' JournalItems. Each array keeps a single empty slot and its count drops to zero.
    ''' </summary>
    Public Sub ResetJournal()
        ReDim RevitFamilyTools.RevitFamilyUtils.LoadedFamilyNames(0)
        RevitFamilyTools.RevitFamilyUtils.LoadedFamilyNameCount = 0

        ReDim JournalItems(0)
        JournalItemCount = 0
    End Sub
    '
    '------------------------------------------------------
    Public Function JournalContains(ByVal snm_tochk As String) As Boolean
        Dim i As Integer

        ' A linear search of the shared loaded-family list. Because of Option Compare Text, "HEA
        ' 200" matches "hea 200".
        For i = 0 To RevitFamilyTools.RevitFamilyUtils.LoadedFamilyNameCount - 1
            If RevitFamilyTools.RevitFamilyUtils.LoadedFamilyNames(i) = snm_tochk Then
                JournalContains = True
                Exit Function

            End If
        Next
        JournalContains = False

    End Function
    ''' <summary>
    ''' Searches the shared list for the id-prefixed form of the name. Unlike ContainsJournalItem,
    ''' an FIn of 0 still produces the key "0 name".
    ''' </summary>
    Public Function JournalContainsWithId(ByVal snm_tochk As String, ByVal FIn As Long) As Boolean
        Dim i As Integer

        ' Str gives positive numbers a leading space, which Trim removes. FIn=42 gives "42 HEA
        ' 200", and FIn=-2001320 gives "-2001320 HEA 200".
        Dim sKey As String = Trim(Str(FIn)) & " " & snm_tochk
        For i = 0 To RevitFamilyTools.RevitFamilyUtils.LoadedFamilyNameCount - 1
            If RevitFamilyTools.RevitFamilyUtils.LoadedFamilyNames(i) = sKey Then
                JournalContainsWithId = True
                Exit Function

            End If
        Next
        JournalContainsWithId = False

    End Function
    ''' <summary>
    ''' Checks this module's own JournalItems. An FIn of 0 means the key is the plain name, which
    ''' matches what AddJournalItem stores for FIn 0.
    ''' </summary>
    Public Function ContainsJournalItem(ByVal snm_tochk As String, Optional ByVal FIn As Long = 0) As Boolean
        Dim i As Integer
        Dim sKey As String

        sKey = snm_tochk
        If (FIn <> 0) Then
            sKey = Trim(Str(FIn)) & " " & snm_tochk
        End If
        For i = 0 To JournalItemCount - 1
            If JournalItems(i) = sKey Then
                ContainsJournalItem = True
                Exit Function

            End If
        Next
        ContainsJournalItem = False

    End Function
    '
    '------------------------------------------------------
    Public Sub AddJournalItem(ByVal smrbnm As String, Optional ByVal FIn As Long = 0)
        ' The count is raised before the resize, so the array has count+1 slots and the item goes
        ' to count-1. On the first add the count is 1, slots 0 and 1 exist, and the item lands in
        ' slot 0. Duplicates are appended again, with no check.
        JournalItemCount = JournalItemCount + 1
        ReDim Preserve JournalItems(JournalItemCount)

        If FIn <> 0 Then
            JournalItems(JournalItemCount - 1) = Trim(Str(FIn)) & " " & smrbnm
        Else
            JournalItems(JournalItemCount - 1) = smrbnm
        End If

    End Sub

    ' assigns to the instance the section symbol found or created for the bar
    Public Function AssignBarSymbol(ByVal p_BRSBar As RobotOM.RobotBar, ByVal fi As Autodesk.Revit.DB.FamilyInstance) As Boolean
        Dim bResult As Boolean
        ' The instance's category id is passed so that cache keys for the same section name differ
        ' between categories.
        Dim fs As Autodesk.Revit.DB.FamilySymbol = GetSectionFamilySymbol(p_BRSBar, fi.Category.Id.IntegerValue, fi.StructuralType)
        If Not fs Is Nothing Then
            bResult = True
            ' The symbol is replaced only when one was found. Otherwise the instance is unchanged
            ' and the function returns False.
            fi.Symbol = fs
        End If
        Return bResult
    End Function
    ''' <summary>
    ''' Same contract as AssignBarSymbol, but the symbol comes from ResolveBarSymbol's family-name
    ''' rules rather than from the section cache.
    ''' </summary>
    Public Function AssignSectionSymbol(ByVal p_BRSBar As RobotOM.RobotBar, ByVal fi As Autodesk.Revit.DB.FamilyInstance) As Boolean
        Dim bResult As Boolean
        Dim fs As Autodesk.Revit.DB.FamilySymbol = ResolveBarSymbol(p_BRSBar, fi.StructuralType)
        If Not fs Is Nothing Then
            bResult = True
            fi.Symbol = fs
        End If
        Return bResult
    End Function

    ' finds or loads the family symbol for the section or cable label of the bar
    Public Function ResolveBarSymbol(ByVal p_BRSBar As RobotOM.RobotBar, ByVal structType As Autodesk.Revit.DB.Structure.StructuralType) As Autodesk.Revit.DB.FamilySymbol
        Dim fsResult As Autodesk.Revit.DB.FamilySymbol = Nothing
        Dim lblSection As RobotOM.RobotLabel = Nothing
        ' HasLabel returns a nonzero integer when the label is present.
        If p_BRSBar.HasLabel(RobotOM.IRobotLabelType.I_LT_BAR_SECTION) <> 0 Then
            lblSection = CType(p_BRSBar.GetLabel(RobotOM.IRobotLabelType.I_LT_BAR_SECTION), RobotOM.RobotLabel)
        End If
        Dim lblCable As RobotOM.RobotLabel = Nothing
        If p_BRSBar.HasLabel(RobotOM.IRobotLabelType.I_LT_BAR_CABLE) <> 0 Then
            lblCable = CType(p_BRSBar.GetLabel(RobotOM.IRobotLabelType.I_LT_BAR_CABLE), RobotOM.RobotLabel)
        End If

        If Not lblSection Is Nothing Or Not lblCable Is Nothing Then
            Dim bCable, bConcrete, bZeroThick, bTaperedConc, bTapered As Boolean
            Dim cableData As RobotOM.RobotBarCableData
            Dim secData As RobotOM.RobotBarSectionData = Nothing
            cableData = Nothing
            bTaperedConc = False
            bZeroThick = False
            bCable = False
            ' A cable label decides the path even if a section label exists too. In that case
            ' bConcrete stays False, iShape stays 0, and the section data is not read.
            If Not lblCable Is Nothing Then
                bCable = True
            End If
            bConcrete = False
            bTapered = False
            Dim sSectionName, sFamilyName, sFamilyPath As String
            Dim iShape As Integer = 0
            Dim prs As clSectionPRS

            If Not bCable Then
                sSectionName = RobotSectionMapping.SectionMapper.StripLabelPrefix(lblSection.Name)
                secData = CType(lblSection.Data, RobotOM.RobotBarSectionData)
                bTaperedConc = RobotSectionMapping.SectionMapper.IsTaperedConcrete(secData)
                bZeroThick = RobotSectionMapping.SectionMapper.HasZeroThickness(secData)
                bConcrete = secData.IsConcrete
                ' A concrete section counts as tapered when its concrete data says so; the taper
                ' ratio output is not used. Any other section counts as tapered when it has
                ' exactly two non-standard definitions.
                If bConcrete Then
                    Dim concData As RobotOM.RobotBarSectionConcreteData = secData.Concrete
                    If Not concData Is Nothing Then
                        Dim dRatio As Double
                        bTapered = concData.GetTapered(dRatio)
                    End If
                ElseIf secData.NonstdCount = 2 Then
                    bTapered = True
                End If
                iShape = CInt(secData.ShapeType)
            Else
                sSectionName = RobotSectionMapping.SectionMapper.StripLabelPrefix(lblCable.Name)
                cableData = CType(lblCable.Data, RobotOM.RobotBarCableData)
            End If

            prs = New clSectionPRS
            ' The flags and structType select a family name. An empty name means no mapping
            ' exists, and the function returns Nothing.
            sFamilyName = prs.PRSFamilyName(bConcrete, bCable, iShape, bTaperedConc, bZeroThick, bTapered, structType)
            sFamilyPath = prs.PRSFamilyFilePath(sFamilyName)

            If sFamilyName <> "" Then
                ' The lookup is done first. The family file is loaded only when no symbol is
                ' found, and the lookup is repeated only if the load reports success.
                Dim fsFound As Autodesk.Revit.DB.FamilySymbol = RobotSectionMapping.SectionMapper.FindFamilySymbol(sFamilyName, sSectionName)
                If fsFound Is Nothing AndAlso RevitFamilyTools.RevitFamilyUtils.LoadFamilyAndAddSymbols(sFamilyPath, sFamilyName) Then
                    fsFound = RobotSectionMapping.SectionMapper.FindFamilySymbol(sFamilyName, sSectionName)
                End If
                If Not fsFound Is Nothing Then
                    Dim fsNew As Autodesk.Revit.DB.FamilySymbol = fsFound
                    ' The comparison is case-insensitive. A symbol already named after the section
                    ' is reused without rewriting its parameters. Otherwise it is duplicated under
                    ' the section name and given the Robot cable or section dimensions, then
                    ' registered with AddFamilySymbol.
                    If fsFound.Name <> sSectionName Then
                        fsNew = CType(fsFound.Duplicate(sSectionName), Autodesk.Revit.DB.FamilySymbol)
                        If Not fsNew Is Nothing Then
                            If bCable Then
                                RobotSectionMapping.SectionMapper.ExportCableParams(fsNew, cableData)
                            Else
                                RobotSectionMapping.SectionMapper.ExportSectionParams(fsNew, secData)
                            End If
                            fsResult = fsNew
                            SectionsCommon.AddFamilySymbol(fsResult)
                        End If
                    Else
                        fsResult = fsNew
                    End If

                    ' The section name is removed from the loaded-family list under id 0 and under
                    ' a second id. The second id is -2001330 for columns and -2001320 for any
                    ' other structural type. This happens whenever a symbol was found, including
                    ' when the duplicate returned Nothing.
                    RevitFamilyTools.RevitFamilyUtils.RemoveLoadedFamilyName(sSectionName, 0)
                    If structType = Autodesk.Revit.DB.Structure.StructuralType.Column Then
                        RevitFamilyTools.RevitFamilyUtils.RemoveLoadedFamilyName(sSectionName, -2001330)
                    Else
                        RevitFamilyTools.RevitFamilyUtils.RemoveLoadedFamilyName(sSectionName, -2001320)
                    End If
                End If
            End If
        End If

        Return fsResult
    End Function

    ' processes the valid element ids and returns their count
    Public Function ProcessElementIds(ByRef ids() As Autodesk.Revit.DB.ElementId, ByVal nCount As Integer) As Integer
        ' Only slots with a positive id are processed and counted. Slots zeroed by ClearRemovedIds
        ' are skipped.
        Dim nProcessed As Integer = 0
        Dim id As Autodesk.Revit.DB.ElementId
        Dim i As Integer

        For i = 0 To nCount - 1
            id = ids(i)
            If id.IntegerValue > 0 Then
                ProcessElement(id)
                nProcessed += 1
            End If

            ' The progress bar advances once per slot, processed or not, so its steps track nCount
            ' rather than the returned count.
            If ProgressState.ProgressContext.SafeSteps() > 0 Then
                ProgressState.ProgressContext.AdvanceStep()
            End If
        Next

        Return nProcessed
    End Function

    ' creates a floor of the given type on the level nearest to the contour
    Public Function CreateFloor(ByVal doc As Autodesk.Revit.Creation.Document, ByVal curves As Autodesk.Revit.DB.CurveArray, ByVal dThickness As Double, ByVal sTypeName As String) As Autodesk.Revit.DB.Floor
        Dim flResult As Autodesk.Revit.DB.Floor = Nothing
        Dim pt(3) As Double

        If Not curves Is Nothing AndAlso curves.Size > 0 Then
            ' The level is chosen from the start point of the first curve only. pt has four slots,
            ' of which three are used.
            pt(0) = curves(0).EndPoint(0).X
            pt(1) = curves(0).EndPoint(0).Y
            pt(2) = curves(0).EndPoint(0).Z

            Dim lvl As Autodesk.Revit.DB.Level
            Dim ft As Autodesk.Revit.DB.FloorType

            lvl = LevelSync.LevelTable.FindNearestLevel(pt)

            ' The floor type is resolved in this order: an existing type with the given name, a
            ' new type with that name and thickness, then any type with the same thickness. The
            ' last case logs a warning naming the replacement.
            ft = SectionsCommon.FindFloorTypeByName(sTypeName)
            If ft Is Nothing Then
                ft = SectionsCommon.CreateFloorType(sTypeName, dThickness)
            End If

            If ft Is Nothing Then
                ft = SectionsCommon.FindFloorTypeByThickness(dThickness, False)
                If Not ft Is Nothing Then
                    ExchangeBridge.ErrorLog.WriteWarning(LocalizedStrings.FloorType() & " " & sTypeName & ". " & String.Format(LocalizedStrings.NotFoundReplaced(), ft.Name), -1)
                End If
            End If

            ' If CreateFloorOfType returns Nothing, a warning is logged and a default floor is
            ' created from the same curves.
            If Not lvl Is Nothing And Not ft Is Nothing Then
                flResult = CreateFloorOfType(doc, curves, ft, lvl)
                If flResult Is Nothing Then
                    ExchangeBridge.ErrorLog.WriteWarning(String.Format(LocalizedStrings.FloorTypeFailed(), ft.Name), -1)
                    flResult = CreateDefaultFloor(doc, curves)
                End If
            Else
                ' If either the level or the type is missing, a default floor is created and one
                ' warning is logged for each missing piece. Nothing or empty curves return Nothing
                ' with no warning.
                flResult = CreateDefaultFloor(doc, curves)
                If ft Is Nothing Then
                    ExchangeBridge.ErrorLog.WriteWarning(LocalizedStrings.FloorType() & " " & sTypeName & ". " & LocalizedStrings.WarnFloorDefault(), -1)
                End If
                If lvl Is Nothing Then
                    ExchangeBridge.ErrorLog.WriteWarning(LocalizedStrings.WarnFloorLevel(), -1)
                End If
            End If
        End If

        Return flResult
    End Function

    ''' <summary>
    ''' Dispatches on the host's type. Hosts other than Floor or Wall, or Nothing or empty curves,
    ''' give Nothing. The two offset arguments are not read here.
    ''' </summary>
    Public Function CreateOpening(ByVal doc As Autodesk.Revit.Creation.Document, ByVal host As Autodesk.Revit.DB.Element, ByVal curves As Autodesk.Revit.DB.CurveArray, ByVal dOffset1 As Double, ByVal dOffset2 As Double) As Autodesk.Revit.DB.Opening
        Dim opResult As Autodesk.Revit.DB.Opening = Nothing

        If Not curves Is Nothing AndAlso curves.Size > 0 Then
            If TypeOf host Is Autodesk.Revit.DB.Floor Then
                opResult = CreateFloorOpening(doc, host, curves)
            ElseIf TypeOf host Is Autodesk.Revit.DB.Wall Then
                opResult = CreateWallOpening(doc, host, curves)
            End If
        End If

        Return opResult
    End Function

    ''' <summary>
    ''' Builds the product-name string passed to every GetDBList call below, from the "RSA" product
    ''' code and the program version.
    ''' </summary>
    Public Function GetRsaSetting() As String
        Dim sResult As String = SyspathsSetup.SyspathsBootstrap.GetProfessionalProductName(CType(0, syspathsLib.SYSNProductEnum), "RSA", RobotSectionTools.SectionListHelper.GetProgramVersion())
        Return sResult
    End Function

    ' finds a database section family or a parametric family template for the label
    Public Sub ResolveFamilyTemplate(ByVal lbl As RobotOM.RobotLabel, ByVal bCable As Boolean, ByVal structType As Autodesk.Revit.DB.Structure.StructuralType, ByVal sTypeName As String, ByRef category As ECategoryType, ByRef famType As REXFamilyType)
        Dim elemType As EElementType
        Dim material As EMaterial
        Dim bConcrete As Boolean = False
        Dim secData As RobotOM.RobotBarSectionData = Nothing

        ' For cables, lbl.Data is not read as section data. secData stays Nothing, so bConcrete
        ' stays False and the database branch is skipped.
        If Not bCable Then
            secData = CType(lbl.Data, RobotOM.RobotBarSectionData)
        End If
        If Not secData Is Nothing Then
            bConcrete = secData.IsConcrete
        End If

        ' The database route (category 2) is tried first with default material 1. The category
        ' switches to 1 only when the parametric template fallback below is taken. Both values are
        ' ByRef outputs to the caller.
        famType = Nothing
        category = CType(2, ECategoryType)
        elemType = ElementTypeMapping.ElementTypeMapper.ToElementType(structType)
        material = CType(1, EMaterial)

        ' The converters are initialized before any FamilyConverter or SectionFamilyConverter call
        ' below.
        ExchangeBridge.InitializeConverters()

        ' Only non-concrete, non-cable sections take their material from the section data.
        ' Concrete and cables keep material 1.
        If Not bConcrete And Not bCable Then
            material = RobotRexBridge.SectionFamilyConverter.ResolveMaterial(secData)
        End If

        If Not bConcrete And Not bCable And Not secData Is Nothing Then
            Dim dbFamily As REXFamilyType_DBSection
            ' The alias comes from the section's database entry. An empty alias falls back to the
            ' type name.
            Dim oAlias As Object = RobotSectionTools.SectionListHelper.GetSectionAlias(secData)
            If oAlias = "" Then
                oAlias = sTypeName
            End If

            ' Nothing means no database family exists for the alias, and control drops to the
            ' parametric fallback.
            dbFamily = CType(ExchangeBridge.FamilyConverter.GetEmptyFamilyOfAlias(elemType, CStr(oAlias), CType(2, ECategoryType)), REXFamilyType_DBSection)
            If Not dbFamily Is Nothing Then
                Dim sDbName, sOldDbName As String
                Dim descr As REXDBDescription = CType(dbFamily.Description, REXDBDescription)
                ' A non-empty database name from Robot overrides the one in the description. The
                ' original name is kept for a single retry.
                sDbName = RobotSectionTools.SectionListHelper.GetDatabaseName(secData)
                sOldDbName = descr.DBName
                If sDbName <> "" Then
                    descr.DBName = sDbName
                End If

                If Trim(descr.DBName) <> "" Then
                    Dim dbList As List(Of REXDBDescription) = ExchangeBridge.FamilyConverter.GetDBList(dbFamily, CType(dbFamily.Parameters, REXDBDescription).DBName, GetRsaSetting(), CType(2, ECategoryType))
                    ' If the database list comes back empty, the original database name is put
                    ' back and the query is repeated. This happens only when Robot's name differs
                    ' from the original and the original is not blank.
                    If dbList.Count = 0 AndAlso (sDbName <> sOldDbName And sOldDbName <> "") Then
                        descr.DBName = sOldDbName
                        dbList = ExchangeBridge.FamilyConverter.GetDBList(dbFamily, CType(dbFamily.Parameters, REXDBDescription).DBName, GetRsaSetting(), CType(2, ECategoryType))
                    End If

                    ' MultiSearch is switched off only around the single GetFamily call and then
                    ' restored, so the global setting is unchanged afterwards. The first database
                    ' entry is always the one used.
                    Dim bMultiSearch As Boolean = ExchangeBridge.FamilyConverter.Settings.MultiSearch
                    ExchangeBridge.FamilyConverter.Settings.MultiSearch = False
                    If dbList.Count > 0 Then
                        dbFamily = CType(ExchangeBridge.FamilyConverter.GetFamily(dbList(0), elemType, material, CType(2, ECategoryType)), REXFamilyType_DBSection)
                        dbFamily.TypeName = sTypeName
                        famType = dbFamily
                    End If
                    ExchangeBridge.FamilyConverter.Settings.MultiSearch = bMultiSearch
                End If
            End If
        End If

        ' Parametric fallback: a template matching the element type and material is filled from
        ' the label. famType stays Nothing when ImportSectionParameters returns False.
        If famType Is Nothing Then
            category = CType(1, ECategoryType)
            Dim paramFamily As REXFamilyType_ParamSection
            Dim famTemplate As REXFamilyType = ExchangeBridge.FamilyConverter.GetFamilyTemplate(elemType, material, category)
            paramFamily = CType(famTemplate, REXFamilyType_ParamSection)
            If RobotRexBridge.SectionFamilyConverter.ImportSectionParameters(sTypeName, secData, bCable, lbl, paramFamily) Then
                famType = paramFamily
            End If
        End If
    End Sub

    ' finds a placed instance of the symbol; the symbol to instance map is cached
    Public Function FindFamilyInstance(ByVal fs As Autodesk.Revit.DB.FamilySymbol) As Autodesk.Revit.DB.FamilyInstance
        Dim fiResult As Autodesk.Revit.DB.FamilyInstance = Nothing
        Dim allElems As IList(Of Autodesk.Revit.DB.Element)
        Dim fi As Autodesk.Revit.DB.FamilyInstance
        Dim symbolId As Autodesk.Revit.DB.ElementId

        ' On a cache hit, the cached instance id is resolved directly, with no scan.
        If InstanceSymbolIds.ContainsKey(fs.Id.IntegerValue) Then
            fiResult = CType(ActiveDocument.Element(New Autodesk.Revit.DB.ElementId(InstanceSymbolIds(fs.Id.IntegerValue))), Autodesk.Revit.DB.FamilyInstance)
        Else
            ' On a miss, every element is scanned once. The first instance met for each symbol id
            ' is recorded, so one scan fills the cache for all placed symbols.
            allElems = REX.Common.Revit.Geometry.REXGeomUtility.GetAllElements(ActiveDocument)
            For Each elem As Autodesk.Revit.DB.Element In allElems
                If TypeOf elem Is Autodesk.Revit.DB.FamilyInstance Then
                    fi = CType(elem, Autodesk.Revit.DB.FamilyInstance)
                    symbolId = fi.Symbol.Id
                    ' Existing entries are never overwritten. If fs has no placed instance,
                    ' nothing is cached for it, and each later call repeats the full scan.
                    If Not InstanceSymbolIds.ContainsKey(symbolId.IntegerValue) Then
                        InstanceSymbolIds(symbolId.IntegerValue) = fi.Id.IntegerValue
                        If symbolId = fs.Id Then
                            fiResult = fi
                        End If
                    End If
                End If
            Next
        End If

        Return fiResult
    End Function

    ''' <summary>
    ''' Returns a REX family built from a placed instance of the symbol in category 1. It returns
    ''' Nothing when the symbol has no placed instance.
    ''' </summary>
    Public Function GetRexFamily(ByVal fs As Autodesk.Revit.DB.FamilySymbol) As REXFamilyType
        Dim fi As Autodesk.Revit.DB.FamilyInstance
        Dim famType As REXFamilyType = Nothing
        fi = FindFamilyInstance(fs)
        If Not fi Is Nothing Then
            famType = ExchangeBridge.ContentConverter.GetFamily(fi, CType(1, ECategoryType))
        End If
        Return famType
    End Function

    ''' <summary>
    ''' Returns True unless filtering is on and the symbol's REX description yields a section type
    ''' that does not match desc. A symbol with no placed instance or no parameter description is
    ''' accepted.
    ''' </summary>
    Public Function MatchesSection(ByVal desc As SectionsCommon.SecRMFullDesc, ByVal fs As Autodesk.Revit.DB.FamilySymbol) As Boolean
        Dim bMatch As Boolean = True
        If FilterBySectionType Then
            Dim paramDesc As REXSectionParamDescription
            Dim famType As REXFamilyType = GetRexFamily(fs)
            If Not famType Is Nothing Then
                paramDesc = CType(famType.Description, REXSectionParamDescription)
                If Not paramDesc Is Nothing Then
                    bMatch = RobotSectionMapping.SectionMapper.MatchesSectionType(desc, paramDesc.SectionType)
                End If
            End If
        End If
        Return bMatch
    End Function

    ' finds, loads or generates the family symbol for the section of the bar
    Public Function GetSectionFamilySymbol(ByVal p_BRSBar As RobotOM.RobotBar, ByVal bCatID As Long, ByVal structType As Autodesk.Revit.DB.Structure.StructuralType) As Autodesk.Revit.DB.FamilySymbol
        Dim category As ECategoryType
        Dim famType As REXFamilyType = Nothing
        Dim fsResult As Autodesk.Revit.DB.FamilySymbol = Nothing
        Dim bCable As Boolean
        Dim lblSection As RobotOM.RobotLabel = Nothing

        bCable = False
        If p_BRSBar.HasLabel(RobotOM.IRobotLabelType.I_LT_BAR_SECTION) <> 0 Then
            lblSection = CType(p_BRSBar.GetLabel(RobotOM.IRobotLabelType.I_LT_BAR_SECTION), RobotOM.RobotLabel)
        End If

        ' A section label is required. A bar with only a cable label returns Nothing here, unlike
        ' in ResolveBarSymbol.
        If Not lblSection Is Nothing Then
            Dim lblCable As RobotOM.RobotLabel = Nothing
            If p_BRSBar.HasLabel(RobotOM.IRobotLabelType.I_LT_BAR_CABLE) <> 0 Then
                lblCable = CType(p_BRSBar.GetLabel(RobotOM.IRobotLabelType.I_LT_BAR_CABLE), RobotOM.RobotLabel)
                bCable = True
            End If

            Dim desc As SectionsCommon.SecRMFullDesc
            If bCable Then
                ' Cable keys always use category 6, whatever the instance category. Section keys
                ' use the instance's category id, so the same section name is cached separately
                ' per category.
                desc = New SectionsCommon.SecRMFullDesc(lblCable.Name, 6)
            Else
                desc = New SectionsCommon.SecRMFullDesc(lblSection.Name, CInt(bCatID))
            End If

            ' The symbol name is always taken from the section label, even for cables. The prefix
            ' and any bracketed suffix are removed, in that order.
            Dim sSectionName As String = RobotSectionMapping.SectionMapper.StripBracketSuffix(RobotSectionMapping.SectionMapper.StripLabelPrefix(lblSection.Name))

            ' Cache hits are resolved through the UI's active document rather than ActiveDocument.
            If SectionSymbolIds.ContainsKey(desc) Then
                Dim symId As New Autodesk.Revit.DB.ElementId(SectionSymbolIds(desc))
                fsResult = CType(ExternalCommandData.Application.ActiveUIDocument.Document.Element(symId), Autodesk.Revit.DB.FamilySymbol)
            Else
                Dim loadedId As Autodesk.Revit.DB.ElementId
                ' Loaded symbols with this name and category are tried in order. The first one
                ' passing MatchesSection is cached and returned. Symbols that do not match are
                ' neither cached nor returned.
                Dim candidates As List(Of Integer) = SectionsCommon.FindFamilySymbols(sSectionName, bCatID)
                For Each iCandidate As Integer In candidates
                    Dim fsCandidate As Autodesk.Revit.DB.FamilySymbol
                    loadedId = SectionsCommon.GetLoadedFamilySymbolId(iCandidate)
                    fsCandidate = CType(ExternalCommandData.Application.ActiveUIDocument.Document.Element(loadedId), Autodesk.Revit.DB.FamilySymbol)
                    If MatchesSection(desc, fsCandidate) Then
                        SectionSymbolIds(desc) = loadedId.IntegerValue
                        fsResult = fsCandidate
                        Exit For
                    End If
                Next
            End If

            If fsResult Is Nothing Then
                ' For cables, the cable label is handed to ResolveFamilyTemplate, because its data
                ' is cable data rather than section data.
                If bCable Then
                    lblSection = lblCable
                End If
                ResolveFamilyTemplate(lblSection, bCable, structType, sSectionName, category, famType)
                If Not famType Is Nothing Then
                    ' The category chosen by ResolveFamilyTemplate decides which conversion path
                    ' GetElement uses to turn the REX family into a Revit symbol.
                    If category = CType(2, ECategoryType) Then
                        fsResult = CType(ExchangeBridge.ContentConverter.GetElement(famType, CType(2, ECategoryType)), Autodesk.Revit.DB.FamilySymbol)
                    ElseIf category = CType(1, ECategoryType) Then
                        fsResult = CType(ExchangeBridge.ContentConverter.GetElement(famType, CType(1, ECategoryType)), Autodesk.Revit.DB.FamilySymbol)
                    End If
                    If Not fsResult Is Nothing Then
                        ' A new symbol is registered and cached under desc, so later bars with the
                        ' same label and category reuse it. If nothing was produced, no entry is
                        ' cached and the next bar repeats the work.
                        SectionsCommon.AddFamilySymbol(fsResult)
                        SectionSymbolIds(desc) = fsResult.Id.IntegerValue
                    End If
                End If
            End If
        End If

        Return fsResult
    End Function

    ''' <summary>
    ''' True only when the end point is below the start (dz &lt; 0) and either the bar is a column
    ''' or its length exceeds |dz| by less than 1%. From (0,0,3) to (0,0.1,0), the length is about
    ''' 3.0017 and the difference 0.0017 is under 0.030, so the result is True. Swapping the ends
    ''' gives dz = 3 and returns False.
    ''' </summary>
    Private Function IsVerticalBar(ByRef pStart As Object, ByRef pEnd As Object, ByRef structType As Autodesk.Revit.DB.Structure.StructuralType) As Boolean
        Dim geom As clRBCT_Geom
        Dim bVertical As Boolean = False
        geom = New clRBCT_Geom
        Dim dLength, dDz As Double
        Dim vec(3) As Double

        geom.InitVect(vec, pEnd(0) - pStart(0), pEnd(1) - pStart(1), pEnd(2) - pStart(2))
        dLength = geom.VectorLength(vec)
        dDz = pEnd(2) - pStart(2)

        If (dLength - Math.Abs(dDz) < 0.01 * dLength Or structType = Autodesk.Revit.DB.Structure.StructuralType.Column) AndAlso dDz < 0 Then
            bVertical = True
        End If

        Return bVertical
    End Function

    ''' <summary>
    ''' A flag of 0 gives Release. Any other value gives Fixed.
    ''' </summary>
    Private Function ToReleaseValue(ByVal iFlag As Integer) As Autodesk.Revit.DB.Structure.TranslationRotationValue
        Dim val As Autodesk.Revit.DB.Structure.TranslationRotationValue = Autodesk.Revit.DB.Structure.TranslationRotationValue.Fixed
        If iFlag = 0 Then
            val = Autodesk.Revit.DB.Structure.TranslationRotationValue.Release
        End If
        Return val
    End Function

    ' checks if nCount segments starting at nStart lie on an arc and extends the arc
    ' with the following segments; nLast returns the index of the last segment
    Private Function DetectArc(ByVal curves As Autodesk.Revit.DB.CurveArray, ByVal nStart As Integer, ByVal nCount As Integer, ByRef nLast As Integer, ByRef arcFirst As Autodesk.Revit.DB.Arc, ByRef arcSecond As Autodesk.Revit.DB.Arc) As Object
        ' The result is a boxed Boolean. On True, nLast and arcFirst are set, and arcSecond is set
        ' too when the chain closes into a full circle.
        Dim bFailed As Boolean
        Dim dMaxLen, dMinLen, dParam1, dParam2, dParam3, dParam4, dParam5, dParam6 As Double
        Dim nCurves As Integer
        Dim vResult As Object = False
        arcFirst = Nothing
        nCurves = curves.Size

        ' At least one curve must follow the window. With 10 curves and nCount 5, only nStart 0 to
        ' 4 qualify, so a run ending on the last curve is reached only through the extension loop.
        If nStart + nCount < nCurves Then
            Dim arcFull As Autodesk.Revit.DB.Arc
            Dim pLast(), pFirst() As Double
            Dim crv As Autodesk.Revit.DB.Curve
            Dim dSegLen As Double
            Dim geom As New clRBCT_Geom
            Dim i As Integer
            Dim ptA, ptB, ptMid As Object
            Dim pEnd(), pPrevEnd(), pStart() As Double
            ' The three arrays hold the nCount+1 vertices of the window.
            Dim xs(nCount + 1) As Double
            Dim ys(nCount + 1) As Double
            Dim zs(nCount + 1) As Double
            ReDim pStart(3)
            ReDim pEnd(3)
            ReDim pPrevEnd(3)
            Dim dGap As Double
            Dim pCenter() As Double
            Dim centerXYZ As Autodesk.Revit.DB.XYZ
            Dim dTolBase, dTol As Double
            Dim pCur(), pPrev(), pA(), pB(), pM() As Double
            Dim oPlane As Object
            Dim dRadius As Double
            Dim vCur(), vPrev(), vMid() As Double
            Dim dSagFirst, dSagNext, ptQ1, ptQ3 As Object

            For i = 0 To nCount - 1
                crv = curves(nStart + i)
                ' TransformCurve returns the curve's end points in the frame that PointRSA2RST
                ' later converts from. Any curve it cannot convert rejects the whole window.
                TransformCurve(crv, bFailed, pStart(0), pStart(1), pStart(2), pEnd(0), pEnd(1), pEnd(2), dParam1, dParam2, dParam3, dParam4, dParam5, dParam6)
                If bFailed Then
                    Return vResult
                End If

                dSegLen = geom.PointsDistance(pStart, pEnd)
                If i = 0 Then
                    xs(i) = pStart(0)
                    ys(i) = pStart(1)
                    zs(i) = pStart(2)
                    dMinLen = dSegLen
                    dMaxLen = dSegLen
                Else
                    If dMinLen > dSegLen Then
                        dMinLen = dSegLen
                    End If
                    If dMaxLen < dSegLen Then
                        dMaxLen = dSegLen
                    End If
                    ' The window is rejected when the longest segment is more than three times the
                    ' shortest. Lengths 1, 1, 1 and 3.5 fail because 1×3 < 3.5.
                    If dMinLen * 3 < dMaxLen Then
                        Return vResult
                    End If

                    ' Consecutive segments must touch within eps_mm1, otherwise the chain is not
                    ' continuous.
                    dGap = geom.PointsDistance(pPrevEnd, pStart)
                    If dGap > eps_mm1 Then
                        Return vResult
                    End If
                End If

                xs(i + 1) = pEnd(0)
                ys(i + 1) = pEnd(1)
                zs(i + 1) = pEnd(2)
                pPrevEnd(0) = pEnd(0)
                pPrevEnd(1) = pEnd(1)
                pPrevEnd(2) = pEnd(2)
            Next

            ReDim pFirst(3)
            ReDim pLast(3)
            pFirst(0) = xs(0)
            pFirst(1) = ys(0)
            pFirst(2) = zs(0)

            ' The trial arc passes through the first, last and middle vertices. The middle index
            ' uses CInt, which rounds halves to even, so nCount 5 gives CInt(2.5) = 2.
            ptA = clTransform.Instance.PointRSA2RST(xs(0), ys(0), zs(0))
            ptB = clTransform.Instance.PointRSA2RST(xs(nCount), ys(nCount), zs(nCount))
            ptMid = clTransform.Instance.PointRSA2RST(xs(CInt(nCount / 2)), ys(CInt(nCount / 2)), zs(CInt(nCount / 2)))

            arcFull = CreateArc(RevitApplication.Create, ptA, ptB, ptMid)

            If Not arcFull Is Nothing Then
                centerXYZ = arcFull.Center
                ' The radius is converted back into the vertex frame, so dTol compares with
                ' distances computed from xs, ys and zs.
                dRadius = clTransform.Instance.LengthRST2RSA(arcFull.Radius)
                dTolBase = dRadius * eps_mm2
                dTol = dTolBase * 100

                ReDim pCur(3)
                ReDim pPrev(3)
                ReDim pCenter(3)
                ReDim pA(3)
                ReDim pB(3)
                ReDim pM(3)
                ReDim vPrev(3)
                ReDim vCur(3)
                ReDim vMid(3)

                clTransform.Instance.PointRST2RSA(centerXYZ, pCenter(0), pCenter(1), pCenter(2))
                clTransform.Instance.PointRST2RSA(ptA, pA(0), pA(1), pA(2))
                clTransform.Instance.PointRST2RSA(ptB, pB(0), pB(1), pB(2))
                clTransform.Instance.PointRST2RSA(ptMid, pM(0), pM(1), pM(2))

                ' All-zero plane coefficients mean the three points do not define a plane, and the
                ' window is rejected.
                oPlane = geom.def_plan_3points(pA, pB, pM)
                If oPlane(0) = 0 And oPlane(1) = 0 And oPlane(2) = 0 And oPlane(3) = 0 Then
                    Return vResult
                End If

                ' all points on the plane and on the circle, no segment sagging too far
                For i = 1 To nCount
                    pPrev(0) = xs(i - 1)
                    pPrev(1) = ys(i - 1)
                    pPrev(2) = zs(i - 1)
                    pCur(0) = xs(i)
                    pCur(1) = ys(i)
                    pCur(2) = zs(i)

                    ' Each vertex must lie within dTol/10 of the plane and within dTol of the
                    ' circle.
                    If geom.dist_to_plan(oPlane, pCur) > dTol / 10 Then
                        Return vResult
                    End If
                    If Math.Abs(geom.PointsDistance(pCur, pCenter) - dRadius) > dTol Then
                        Return vResult
                    End If

                    geom.InitVect(vPrev, pPrev(0) - pCenter(0), pPrev(1) - pCenter(1), pPrev(2) - pCenter(2))
                    geom.InitVect(vCur, pCur(0) - pCenter(0), pCur(1) - pCenter(1), pCur(2) - pCenter(2))
                    vMid(0) = (vPrev(0) + vCur(0)) / 2
                    vMid(1) = (vPrev(1) + vCur(1)) / 2
                    vMid(2) = (vPrev(2) + vCur(2)) / 2
                    ' The sag is the radius minus the distance to the midpoint of the two radial
                    ' vectors. It must stay within 2% of the radius. At radius 10, a 20° segment
                    ' sags 10 − 10·cos10° ≈ 0.15, which passes. A 60° segment sags ≈ 1.34, which
                    ' fails. The cutoff is about 23°.
                    dSagFirst = dRadius - geom.VectorLength(vMid)
                    If dSagFirst > 0.02 * dRadius Then
                        Return vResult
                    End If

                    ' This leaves pPrev at the window's last vertex, which is where the extension
                    ' loop starts.
                    pPrev(0) = xs(i)
                    pPrev(1) = ys(i)
                    pPrev(2) = zs(i)
                Next

                ' From here the window is accepted. Even if the rebuilt arcs fail, the function
                ' falls back to arcFull and still returns True.
                nLast = nStart + nCount - 1
                vResult = True

                ' extend the arc with the following segments
                For i = nCount To nCurves
                    ' Extension stops at the end of the array.
                    If nStart + i >= nCurves Then Exit For

                    crv = curves(nStart + i)
                    TransformCurve(crv, bFailed, pStart(0), pStart(1), pStart(2), pEnd(0), pEnd(1), pEnd(2), dParam1, dParam2, dParam3, dParam4, dParam5, dParam6)
                    If bFailed Then Exit For

                    dSegLen = geom.PointsDistance(pStart, pEnd)
                    If dMinLen > dSegLen Then
                        dMinLen = dSegLen
                    End If
                    If dMaxLen < dSegLen Then
                        dMaxLen = dSegLen
                    End If
                    ' The 1:3 length rule is applied to the running minimum and maximum of the
                    ' whole chain, not just the new segment.
                    If dMinLen * 3 < dMaxLen Then Exit For

                    pCur(0) = pEnd(0)
                    pCur(1) = pEnd(1)
                    pCur(2) = pEnd(2)

                    If geom.dist_to_plan(oPlane, pCur) > dTol / 10 Then Exit For
                    If Math.Abs(geom.PointsDistance(pCur, pCenter) - dRadius) > dTol Then Exit For

                    geom.InitVect(vPrev, pPrev(0) - pCenter(0), pPrev(1) - pCenter(1), pPrev(2) - pCenter(2))
                    geom.InitVect(vCur, pCur(0) - pCenter(0), pCur(1) - pCenter(1), pCur(2) - pCenter(2))
                    vMid(0) = (vPrev(0) + vCur(0)) / 2
                    vMid(1) = (vPrev(1) + vCur(1)) / 2
                    vMid(2) = (vPrev(2) + vCur(2)) / 2
                    dSagNext = dRadius - geom.VectorLength(vMid)
                    If dSagNext > 0.02 * dRadius Then Exit For

                    nLast = nLast + 1
                    pPrev(0) = pCur(0)
                    pPrev(1) = pCur(1)
                    pPrev(2) = pCur(2)
                Next

                ' The final arc is rebuilt from the end of curve nLast and the end of the middle
                ' curve. nStart 0 and nLast 7 give CInt(3.5) = 4, the end of curve 4.
                crv = curves(nLast)
                TransformCurve(crv, bFailed, pStart(0), pStart(1), pStart(2), pEnd(0), pEnd(1), pEnd(2), dParam1, dParam2, dParam3, dParam4, dParam5, dParam6)
                ptB = clTransform.Instance.PointRSA2RST(pEnd(0), pEnd(1), pEnd(2))
                pLast(0) = pEnd(0)
                pLast(1) = pEnd(1)
                pLast(2) = pEnd(2)

                crv = curves(CInt((nLast + nStart) / 2))
                TransformCurve(crv, bFailed, pStart(0), pStart(1), pStart(2), pEnd(0), pEnd(1), pEnd(2), dParam1, dParam2, dParam3, dParam4, dParam5, dParam6)
                ptMid = clTransform.Instance.PointRSA2RST(pEnd(0), pEnd(1), pEnd(2))

                ' When the chain returns to its start within dTol, one three-point arc cannot
                ' represent the closed circle. It is built as two arcs, A→mid through the quarter
                ' point and mid→A through the three-quarter point. nStart 0 and nLast 11 use
                ' curves CInt(2.75) = 3 and CInt(8.25) = 8.
                If geom.PointsDistance(pFirst, pLast) < dTol Then
                    ' closed circle: built of two arcs
                    crv = curves(CInt(nStart + (nLast - nStart) * 0.25))
                    TransformCurve(crv, bFailed, pStart(0), pStart(1), pStart(2), pEnd(0), pEnd(1), pEnd(2), dParam1, dParam2, dParam3, dParam4, dParam5, dParam6)
                    ptQ1 = clTransform.Instance.PointRSA2RST(pEnd(0), pEnd(1), pEnd(2))

                    crv = curves(CInt(nStart + (nLast - nStart) * 0.75))
                    TransformCurve(crv, bFailed, pStart(0), pStart(1), pStart(2), pEnd(0), pEnd(1), pEnd(2), dParam1, dParam2, dParam3, dParam4, dParam5, dParam6)
                    ptQ3 = clTransform.Instance.PointRSA2RST(pEnd(0), pEnd(1), pEnd(2))

                    arcSecond = CreateArc(RevitApplication.Create, ptMid, ptA, ptQ3)
                    If Not arcSecond Is Nothing Then
                        arcFirst = CreateArc(RevitApplication.Create, ptA, ptMid, ptQ1)
                    End If
                Else
                    arcFirst = CreateArc(RevitApplication.Create, ptA, ptB, ptMid)
                End If

                ' If the extended arcs cannot be built, the arc over the original window is used,
                ' and nLast is reset so that only those nCount curves are replaced.
                If arcFirst Is Nothing Then
                    arcFirst = arcFull
                    nLast = nStart + nCount - 1
                End If
            End If
        End If

        Return vResult
    End Function

    ' replaces chains of short segments lying on an arc by arcs
    Public Function ReplaceArcsInCurves(ByVal curves As Autodesk.Revit.DB.CurveArray) As Boolean
        Dim arcFirst As Autodesk.Revit.DB.Arc
        Dim newCurves As Autodesk.Revit.DB.CurveArray
        Dim i, nLast, j, nCurves As Integer
        Dim bReplaced As Boolean = False

        newCurves = Nothing
        nCurves = curves.Size
        arcFirst = Nothing

        ' Every index is tried as the start of a five-segment window.
        For i = 0 To nCurves - 1
            Dim arcSecond As Autodesk.Revit.DB.Arc
            arcSecond = Nothing
            ' The earlier curves are copied only on the first replacement, so arrays with no arc
            ' are never copied.
            If CBool(DetectArc(curves, i, 5, nLast, arcFirst, arcSecond)) Then
                If Not bReplaced Then
                    bReplaced = True
                    newCurves = RevitApplication.Create.NewCurveArray()
                    For j = 0 To i - 1
                        newCurves.Append(curves(j))
                    Next
                End If
                newCurves.Append(arcFirst)
                If Not arcSecond Is Nothing Then
                    newCurves.Append(arcSecond)
                End If
                ' Skipping to nLast means the loop's own increment resumes at the first curve
                ' after the arc. Twelve curves with an arc over 2 to 8 become 0, 1, arc, 9, 10,
                ' 11.
                i = nLast
            ElseIf bReplaced Then
                newCurves.Append(curves(i))
            End If
        Next

        ' The caller's array is cleared and refilled in place, so the caller's reference holds the
        ' result. The return value tells whether anything changed.
        If bReplaced Then
            curves.Clear()
            For j = 0 To newCurves.Size - 1
                curves.Append(newCurves(j))
            Next
        End If

        Return bReplaced
    End Function

    ' returns the reference of the curve end nearer to the given point
    Private Function GetNearestEndReference(ByVal crv As Autodesk.Revit.DB.Curve, ByVal dX As Double, ByVal dY As Double, ByVal dZ As Double) As Autodesk.Revit.DB.Reference
        Dim dEnd, dStart
        Dim geom As clRBCT_Geom
        Dim refResult As Autodesk.Revit.DB.Reference = Nothing
        geom = New clRBCT_Geom
        Dim pt(3) As Double
        Dim pEndPt() As Double
        Dim pStartPt(3) As Double
        ReDim pEndPt(3)

        pt(0) = dX
        pt(1) = dY
        pt(2) = dZ

        ' Both curve ends are converted with PointRST2RSA, so they are compared in the same frame
        ' as the given point.
        clTransform.Instance.PointRST2RSA(crv.EndPoint(0), pStartPt(0), pStartPt(1), pStartPt(2))
        clTransform.Instance.PointRST2RSA(crv.EndPoint(1), pEndPt(0), pEndPt(1), pEndPt(2))

        dStart = geom.PointsDistance(pt, pStartPt)
        dEnd = geom.PointsDistance(pt, pEndPt)

        ' A tie goes to the start end, reference 0.
        If dStart <= dEnd Then
            refResult = crv.EndPointReference(0)
        Else
            refResult = crv.EndPointReference(1)
        End If

        Return refResult
    End Function

    Public Sub CreateGroupFromElements(ByVal elems As Autodesk.Revit.DB.ElementSet)
        Dim grp As Autodesk.Revit.DB.Group = ExchangeBridge.GroupsScope.CreateGroup(elems)
    End Sub

    ''' <summary>
    ''' Registers the Robot bar by number and unique id, and copies its labels into the item. The
    ''' element list is cleared and then filled with each colIds entry's Value (1-based), so
    ''' afterwards it holds exactly colIds.
    ''' </summary>
    Public Sub AddBarItem(ByVal colIds As Collection, ByVal bar As RobotOM.RobotBar)
        Dim i As Integer
        Dim sbItem As clSuperBarItem = ExchangeBridge.RobotSuperBars.Add(bar.Number, bar.UniqueId)
        LabelServices.LabelStringCodec.ReadBarLabels(bar, sbItem.Labels)
        sbItem.ElementIds.Clear()
        For i = 1 To colIds.Count
            sbItem.ElementIds.Add(colIds(i).Value)
        Next
    End Sub

    ''' <summary>
    ''' Registers a Revit element, using its id for both keys, with empty labels. Unlike AddBarItem,
    ''' it stores the colIds entries themselves rather than their Value.
    ''' </summary>
    Public Sub AddElementItem(ByVal colIds As Collection, ByVal elem As Autodesk.Revit.DB.Element)
        Dim i As Integer
        Dim sbItem As clSuperBarItem = ExchangeBridge.RevitSuperBars.Add(elem.Id.IntegerValue, elem.Id.IntegerValue)
        sbItem.Labels = ""
        sbItem.ElementIds.Clear()
        For i = 1 To colIds.Count
            sbItem.ElementIds.Add(colIds(i))
        Next
    End Sub

    ' clears the ids of elements that are already stored as super bars
    Public Sub ClearRemovedIds(ByRef ids() As Autodesk.Revit.DB.ElementId, ByRef nCount As Integer)
        ' The stored super-bar setting is loaded before the RevitSuperBars lookups below read it.
        RevitRobotBridge.ParameterSync.LoadSuperBarsSetting()
        Dim i As Integer
        Dim sbItem As clSuperBarItem
        For i = 0 To nCount - 1
            sbItem = ExchangeBridge.RevitSuperBars.Item(ids(i).IntegerValue)
            If sbItem IsNot Nothing Then
                ' Known ids are replaced with id 0, not removed, so nCount is unchanged and
                ' ProcessElementIds skips them through its positive-id test.
                ids(i) = New Autodesk.Revit.DB.ElementId(0)
            End If
        Next
    End Sub

    ''' <summary>
    ''' In interactive mode the chosen path is stored in the journal under "SetFilePath", or "" on
    ''' cancel. Otherwise the stored path is replayed. The function returns True only when a
    ''' non-empty path results.
    ''' </summary>
    Public Function PromptSaveFile(ByRef sFilePath As String) As Boolean
        Dim bResult As Boolean = False
        Dim dlg As System.Windows.Forms.SaveFileDialog
        Dim sFileName As String

        If ExchangeBridge.Journal.UserInteraction() Then
            dlg = New System.Windows.Forms.SaveFileDialog
            ' Cleared first, so a cancelled dialog leaves an empty path.
            sFilePath = ""
            Dim sDocPath As String
            With dlg
                .OverwritePrompt = True
                .Title = "Save as ROBOT Millennium file"
                .RestoreDirectory = True
                .ShowHelp = True
                .ValidateNames = True
                .DefaultExt = "rtd"
                .AddExtension = True
                .Filter = "ROBOT Millennium files (*.rtd)|*.rtd|All Files (*.*)|*.*"
                sDocPath = ExternalCommandData.Application.ActiveUIDocument.Document.PathName
                .InitialDirectory = CType(FileChecks.FilePathHelper.GetFileSystem(), Scripting.IFileSystem3).GetParentFolderName(sDocPath)
                ' The suggested file name is the document's base name. An unsaved document has an
                ' empty path, so the name falls back to "Structure".
                sFileName &= CType(FileChecks.FilePathHelper.GetFileSystem(), Scripting.IFileSystem3).GetBaseName(sDocPath)
                If Len(sFileName) = 0 Then
                    sFileName = "Structure"
                End If
                .FileName = sFileName
                If .ShowDialog(RevitWindow) <> System.Windows.Forms.DialogResult.OK Then
                    ExchangeBridge.Journal.StoreJournalItem("SetFilePath", "")
                Else
                    sFilePath = .FileName
                    bResult = True
                    ExchangeBridge.Journal.StoreJournalItem("SetFilePath", sFilePath)
                End If
            End With
        Else
            ExchangeBridge.Journal.RetrieveJournalItem("SetFilePath", sFilePath)
            If sFilePath <> "" Then
                bResult = True
            End If
        End If

        Return bResult
    End Function

    ''' <summary>
    ''' Same record-and-replay contract as PromptSaveFile, under the journal key "SetOpenFilePath"
    ''' and with no suggested file name.
    ''' </summary>
    Public Function PromptOpenFile(ByRef sFilePath As String) As Boolean
        Dim bResult As Boolean = False

        If ExchangeBridge.Journal.UserInteraction() Then
            Dim dlg As New System.Windows.Forms.OpenFileDialog
            sFilePath = ""
            Dim sDocPath As String
            With dlg
                .Title = "Open ROBOT Millennium file"
                .RestoreDirectory = True
                .ShowHelp = True
                .ValidateNames = True
                .DefaultExt = "rtd"
                .AddExtension = True
                .Filter = "ROBOT Millennium files (*.rtd)|*.rtd|All Files (*.*)|*.*"
                sDocPath = ExternalCommandData.Application.ActiveUIDocument.Document.PathName
                .InitialDirectory = CType(FileChecks.FilePathHelper.GetFileSystem(), Scripting.IFileSystem3).GetParentFolderName(sDocPath)
                .FileName = ""
                If .ShowDialog(RevitWindow) <> System.Windows.Forms.DialogResult.OK Then
                    ExchangeBridge.Journal.StoreJournalItem("SetOpenFilePath", "")
                Else
                    sFilePath = .FileName
                    bResult = True
                    ExchangeBridge.Journal.StoreJournalItem("SetOpenFilePath", sFilePath)
                End If
            End With
        Else
            ExchangeBridge.Journal.RetrieveJournalItem("SetOpenFilePath", sFilePath)
            If sFilePath <> "" Then
                bResult = True
            End If
        End If

        Return bResult
    End Function

    ''' <summary>
    ''' Interactive only. Nothing is journaled, so without user interaction it returns False and
    ''' leaves sFiles untouched.
    ''' </summary>
    Public Function PromptOpenFamilies(ByRef sFiles() As String) As Boolean
        Dim bResult As Boolean = False

        If ExchangeBridge.Journal.UserInteraction() Then
            Dim dlg As New System.Windows.Forms.OpenFileDialog
            Dim sDir, sPath As String
            Dim iter As System.Collections.IEnumerator
            With dlg
                .Multiselect = True
                .Title = "Multi-select and load Revit family files"
                .RestoreDirectory = True
                .ShowHelp = True
                .ValidateNames = True
                .DefaultExt = "rfa"
                .AddExtension = True
                .Filter = "Family files (*.rfa)|*.rfa|All Files (*.*)|*.*"
                ' The starting folder is chosen in this order: LastOpenDirectory, then the first
                ' non-blank library path, then the document's full path.
                If LastOpenDirectory = "" Then
                    sDir = ExternalCommandData.Application.ActiveUIDocument.Document.PathName
                    If RevitApplication.LibraryPaths.Size > 0 Then
                        iter = RevitApplication.LibraryPaths.ForwardIterator()
                        iter.Reset()
                        Do While iter.MoveNext()
                            sPath = CStr(iter.Current)
                            If Trim(sPath) <> "" Then
                                sDir = sPath
                                Exit Do
                            End If
                        Loop
                    End If
                    .InitialDirectory = sDir
                Else
                    .InitialDirectory = LastOpenDirectory
                End If
                If .ShowDialog(RevitWindow) = System.Windows.Forms.DialogResult.OK Then
                    ' The chosen names are cloned so the array does not share storage with the
                    ' dialog. The parent folder of the first file is remembered for the next call.
                    sFiles = CType(.FileNames.Clone(), String())
                    If sFiles.Length <> 0 Then
                        LastOpenDirectory = CType(FileChecks.FilePathHelper.GetFileSystem(), Scripting.IFileSystem3).GetParentFolderName(sFiles(0))
                    End If
                    bResult = True
                End If
            End With
        End If

        Return bResult
    End Function

    ' name of the project: the Robot project name first, then the Revit document title
    Public Function GetProjectName() As String
        ' "Project" is returned when both names are blank.
        Dim sName As String = "Project"
        Dim sDocPath As String = ActiveDocument.PathName
        Dim sDocTitle As String = ActiveDocument.Title
        Dim sRobotFile As String = ExchangeBridge.RobotApp.Project.FileName
        Dim sRobotName As String = ExchangeBridge.RobotApp.Project.Name

        If sDocTitle.EndsWith(".rvt") Then
            sDocTitle = Left(sDocTitle, Len(sDocTitle) - 4)
        End If
        If sRobotName.EndsWith(".rtd") Then
            sRobotName = Left(sRobotName, Len(sRobotName) - 4)
        End If

        ' A Robot project with a file name wins, then a saved Revit document, then either name
        ' alone. If the Robot name is "Frame.rtd" with no file and the saved Revit title is
        ' "Tower.rvt", the result is "Tower". If the Revit document is unsaved, the result is
        ' "Frame".
        If Trim(sRobotFile) <> "" And Trim(sRobotName) <> "" Then
            sName = sRobotName
        ElseIf Trim(sDocPath) <> "" And Trim(sDocTitle) <> "" Then
            sName = Trim(sDocTitle)
        ElseIf Trim(sRobotName) <> "" Then
            sName = sRobotName
        ElseIf Trim(sDocTitle) <> "" Then
            sName = Trim(sDocTitle)
        End If

        Return sName
    End Function

    ''' <summary>
    ''' Joins system path 9 and the project name with no separator added, then normalizes the
    ''' result. An extension without a dot gets one, so "ifc" becomes ".ifc".
    ''' </summary>
    Public Function BuildProjectPath(ByVal sExtension As String) As String
        Dim sResult, sProjName As String
        Dim sFolder As String = RobotUtilities.RobotModelUtils.GetSystemPath(CType(0, syspathsLib.SYSNPathTypeDummy), CType(9, syspathsLib.SYSNPaths))
        sProjName = GetProjectName()
        If Trim(sFolder) = "" Then
            sFolder = sProjName
        Else
            sFolder &= sProjName
        End If
        If Not sExtension.StartsWith(".") Then
            sExtension = "." & sExtension
        End If
        sResult = FileChecks.FilePathHelper.NormalizePath(sFolder) & sExtension
        Return sResult
    End Function

    Public Function GetProjectBaseName() As String
        Dim sName As String = GetProjectName()
        Return sName
    End Function

    ''' <summary>
    ''' Same construction as BuildProjectPath, but with system path 26 and a fixed ".rtd" extension.
    ''' </summary>
    Public Function GetRtdPath() As String
        Dim sProjName As String
        Dim sFolder As String = RobotUtilities.RobotModelUtils.GetSystemPath(CType(0, syspathsLib.SYSNPathTypeDummy), CType(26, syspathsLib.SYSNPaths))
        sProjName = GetProjectBaseName()
        If Trim(sFolder) = "" Then
            sFolder = sProjName
        Else
            sFolder &= sProjName
        End If
        Dim sResult As String = FileChecks.FilePathHelper.NormalizePath(sFolder) & ".rtd"
        Return sResult
    End Function

    ' appends the first free three digit number to the file name
    Public Sub GetUniqueFileName(ByRef sBaseName As String)
        Dim i As Integer = 1
        Dim sCandidate As String
        Do
            ' The counter is zero-padded to three digits: 7 gives "007" and 42 gives "042". No
            ' extension is added, so FileExists checks the bare candidate name.
            If i < 10 Then
                sCandidate = sBaseName & "00" & Trim(Str(i))
            ElseIf i < 100 Then
                sCandidate = sBaseName & "0" & Trim(Str(i))
            Else
                sCandidate = sBaseName & Trim(Str(i))
            End If
            If Not CType(FileChecks.FilePathHelper.GetFileSystem(), Scripting.IFileSystem3).FileExists(sCandidate) Then
                Exit Do
            End If
            i += 1
        Loop While i <= 999
        sBaseName = sCandidate
    End Sub

    Public Function HasVersionInfo() As Boolean
        Dim bResult As Boolean
        Dim s As String = RevitApplication.VersionBuild
        Dim s1 As String = RevitApplication.VersionName
        Dim s2 As String = RevitApplication.VersionNumber
        bResult = True
        Return bResult
    End Function

    ' shows the final message with the error or warning summary
    Public Sub ShowErrorDialog(ByVal sMessage As String)
        ' StartSummary is called before HasError and HasWarning are queried.
        ExchangeBridge.ErrorLog.StartSummary()
        Dim style As MsgBoxStyle = MsgBoxStyle.YesNo
        sMessage &= vbCr
        ' An error takes precedence over a warning, and a warning over plain information. Each
        ' case chooses the icon and two localized lines.
        If CBool(ExchangeBridge.ErrorLog.HasError()) Then
            style = style Or MsgBoxStyle.Critical
            sMessage &= LocalizedStrings.FinishedMessage01()
            sMessage &= vbCr
            sMessage &= LocalizedStrings.FinishedMessage02()
        ElseIf CBool(ExchangeBridge.ErrorLog.HasWarning()) Then
            style = style Or MsgBoxStyle.Exclamation
            sMessage &= LocalizedStrings.FinishedMessage03()
            sMessage &= vbCr
            sMessage &= LocalizedStrings.FinishedMessage04()
        Else
            style = style Or MsgBoxStyle.Information
            sMessage &= LocalizedStrings.FinishedMessage05()
            sMessage &= vbCr
            sMessage &= LocalizedStrings.FinishedMessage06()
        End If
        If MsgBox(sMessage, style, LocalizedStrings.Title()) = MsgBoxResult.Yes Then
            ' On Yes, the handler is attached before ShowErrors, so error events raised while the
            ' list is shown reach OnErrorsReported.
            AddHandler ProgressState.ProgressContext.Context.Engine.System.Errors.ErrorsEventHandler, AddressOf OnErrorsReported
            ExchangeBridge.ErrorLog.ShowErrors()
        End If
    End Sub

    ' checks if the element was created by one of the reinforcement extensions
    Public Function IsReinforcedElement(ByVal elem As Autodesk.Revit.DB.Element) As Boolean
        Dim bResult As Boolean = False
        ' Any exception while reading the parameter leaves the result False. So do a Nothing
        ' element, a missing parameter, and a non-string parameter.
        Try
            If Not elem Is Nothing Then
                Dim par As Autodesk.Revit.DB.Parameter = Nothing
                par = elem.Parameter(ExchangeBridge.RevitParameters.ParREXExtensionsGUID)
                If Not par Is Nothing AndAlso par.StorageType = Autodesk.Revit.DB.StorageType.String Then
                    Dim sValue As String = par.AsString()
                    ' CompareMethod.Text makes each check a case-insensitive substring test. Any
                    ' one of the three markers is enough.
                    If InStr(sValue, "DReinfColumn", CompareMethod.Text) > 0 Then
                        bResult = True
                    ElseIf InStr(sValue, "DReinfBeam", CompareMethod.Text) > 0 Then
                        bResult = True
                    ElseIf InStr(sValue, "DReinfFootingSpread", CompareMethod.Text) > 0 Then
                        bResult = True
                    End If
                End If
            End If
        Catch ex As Exception
        End Try
        Return bResult
    End Function

    Public Sub InitializeEmpty()
    End Sub

End Module
End Namespace
