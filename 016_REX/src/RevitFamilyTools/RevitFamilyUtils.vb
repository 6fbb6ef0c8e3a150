' Measures walls and wall layers, checks analytical models, and swaps the type (FamilySymbol) of
' structural family instances by name. ResolveFamilySymbol runs a chain of searches: the
' instance's own family types, the library file of that family, loaded families of the same
' category, loaded families passing AreEqualIds, and finally AssignStructuralSymbol, which loads
' files found through the secondary library's .txt indexes via ResolveStructuralSymbol and
' CollectFamilyFiles. Names are compared after UCase and NoSpaces. Misses are recorded through
' AddLoadedFamilyName and AddJournalItem, and several searches start with a journal check that
' returns early. All document access goes through RevitSections.SectionLoader. Option Compare Text
' makes string equality in this file ignore case.
Option Compare Text
Imports REX.DRevit2Robot

Namespace RevitFamilyTools
Partial Module RevitFamilyUtils

    ''' <summary>
    ''' Used only as a search key in CollectFamilyFiles, where FindSectionFolder is called with it
    ''' and the result is ignored.
    ''' </summary>
    Friend Const PlaceholderKey As String = "dummy1234567890"

    ''' <summary>
    ''' Returns False for a Nothing wall, a wall without a WallType, or any exception, which is
    ''' swallowed.
    ''' </summary>
    Public Function IsCurtainWall(ByVal revWall As Autodesk.Revit.DB.Wall) As Boolean
        Dim bOut As Boolean = False
        Try
            If Not revWall Is Nothing Then
                If Not revWall.WallType Is Nothing Then
                    If revWall.WallType.Kind = Autodesk.Revit.DB.WallKind.Curtain Then
                        bOut = True
                    End If
                End If
            End If
        Catch ex As Exception
        End Try
        Return bOut
    End Function

    ''' <summary>
    ''' Maps the layer's numeric Function value: only 1 and 200 give True, and every other value,
    ''' listed or not, gives False.
    ''' </summary>
    Public Function IsStructuralLayer(ByVal revCSLayer As Autodesk.Revit.DB.CompoundStructureLayer) As Boolean
        Dim bRet As Boolean

        Select Case revCSLayer.Function
            Case 0, 4, 5, 100
                bRet = False
            Case 200
                bRet = True
            Case 1
                bRet = True
            Case 2
                bRet = False
            Case 3
                bRet = False
            Case Else
                bRet = False
        End Select
        Return bRet
    End Function

    ''' <summary>
    ''' Starts True and turns False when the model can be disabled and is disabled, when
    ''' GetAnalyzeAs returns 7, when a single-curve model has no curve, when a multi-curve model
    ''' gives zero curves, or on any exception.
    ''' </summary>
    Public Function HasUsableAnalyticalModel(ByVal revElem As Autodesk.Revit.DB.Element) As Boolean
        Dim bRet As Boolean = True

        Try
            ' If GetAnalyticalModel returns Nothing, reading CanDisable throws and the outer Catch
            ' returns False.
            Dim revAnalModel As Autodesk.Revit.DB.Structure.AnalyticalModel = revElem.GetAnalyticalModel
            If revAnalModel.CanDisable Then
                If Not revAnalModel.IsEnabled Then
                    bRet = False
                    Return bRet
                End If
            End If

            ' Any failure in GetAnalyzeAs is swallowed here, so the check goes on to the geometry
            ' tests instead of failing the element.
            Try
                Dim AnalizeAs As Autodesk.Revit.DB.Structure.AnalyzeAs
                AnalizeAs = revAnalModel.GetAnalyzeAs
                If AnalizeAs = 7 Then
                    bRet = False
                    Return bRet
                End If
            Catch ex As Exception
                'Expected to fire for some cases
            End Try

            Dim crvFound As Autodesk.Revit.DB.Curve
            Dim crvArr As Autodesk.Revit.DB.CurveArray
            ' A single-point model passes as long as GetPoint does not throw; the point itself is
            ' not checked.
            If revAnalModel.IsSinglePoint Then
                Dim pnt As Autodesk.Revit.DB.XYZ
                pnt = revAnalModel.GetPoint
            Else
                If revAnalModel.IsSingleCurve Then
                    crvFound = revAnalModel.GetCurve
                    If crvFound Is Nothing Then
                        bRet = False
                    End If
                Else
                    ' If GetAnalyticalCurveArray returns Nothing, reading Size throws and the
                    ' outer Catch gives False.
                    crvArr = GetAnalyticalCurveArray(revAnalModel, CType(3, Autodesk.Revit.DB.Structure.AnalyticalCurveType))
                    If crvArr.Size = 0 Then
                        bRet = False
                    End If
                End If
            End If
        Catch ex As Exception
            bRet = False 'no analytical model
        End Try

        Return bRet
    End Function

    ''' <summary>
    ''' Returns 0 for a Nothing array and skips Nothing layers. For example, layers of 0.1 (Function
    ''' 1), 0.05 (Function 0) and 0.2 (Function 200) sum to 0.3.
    ''' </summary>
    Public Function SumStructuralThickness(ByVal revLayers As Autodesk.Revit.DB.CompoundStructureLayerArray) As Double
        Dim total As Double = 0
        Dim i As Integer
        Dim revLayer As Autodesk.Revit.DB.CompoundStructureLayer

        If Not revLayers Is Nothing Then
            For i = 0 To revLayers.Size - 1
                revLayer = revLayers(i)
                If Not revLayer Is Nothing Then
                    'group struct and thickness layers
                    If (IsStructuralLayer(revLayer) = True) Then
                        total += revLayer.Thickness
                    End If
                End If
            Next i
        End If
        Return total
    End Function

    ''' <summary>
    ''' Curtain and stacked wall types fall into empty cases and return 0. Any other kind sums the
    ''' structural layers of its CompoundStructure.
    ''' </summary>
    Public Function GetWallTypeThickness(ByVal revWallType As Autodesk.Revit.DB.WallType) As Double
        Dim dThickness As Double = 0

        Try
            If Not revWallType Is Nothing Then
                Select Case revWallType.Kind
                    Case Autodesk.Revit.DB.WallKind.Curtain
                    Case Autodesk.Revit.DB.WallKind.Stacked
                    Case Else
                        dThickness = SumStructuralThickness(revWallType.CompoundStructure.Layers)
                End Select
            End If
        Catch ex As Exception
            ' A failure, such as a missing CompoundStructure, is logged with the type's name, and
            ' the method still returns 0.
            RevitRobotExchange.ExchangeBridge.ErrorLog.WriteEntry(Localization.LocalizedStrings.WallType() & " " & revWallType.Name & " - " & Localization.LocalizedStrings.WarnCalcThickness(), -1, False, False, True)
        End Try

        Return dThickness
    End Function

    ''' <summary>
    ''' A Nothing wall returns 0; otherwise the result comes from the wall's type.
    ''' </summary>
    Public Function GetWallThickness(ByVal revWall As Autodesk.Revit.DB.Wall) As Double
        Dim dThickness As Double = 0

        If Not revWall Is Nothing Then
            dThickness = GetWallTypeThickness(revWall.WallType)
        Else
            Return dThickness
        End If

        Return dThickness
    End Function

    ''' <summary>
    ''' Swaps the type only when the id resolves to a FamilyInstance and both categories exist and
    ''' pass AreSameElementId. It returns True only when the swap happened. revFamsymb must not be
    ''' Nothing, since its Category is read without a check.
    ''' </summary>
    Public Function ReplaceInstanceSymbol(ByVal RevitElementId As Autodesk.Revit.DB.ElementId, ByVal revFamsymb As Autodesk.Revit.DB.FamilySymbol) As Boolean
        Dim bRet As Boolean = False

        Dim revElem As Autodesk.Revit.DB.Element = RevitSections.SectionLoader.ExternalCommandData.Application.ActiveUIDocument.Document.Element(RevitElementId)

        If Not revElem Is Nothing Then
            If TypeOf revElem Is Autodesk.Revit.DB.FamilyInstance Then
                Dim revFI As Autodesk.Revit.DB.FamilyInstance = revElem
                If Not revFI.Symbol.Category Is Nothing Then
                    If Not revFamsymb.Category Is Nothing Then
                        If App.Constants.CategoryConstants.AreSameElementId(revFI.Symbol.Category.Id, revFamsymb.Category.Id) = True Then
                            revFI.Symbol = revFamsymb
                            bRet = True
                        End If
                    End If
                End If
            End If
        End If

        Return bRet
    End Function

    ''' <summary>
    ''' Any exception from LoadFamilySymbol becomes False. On success the loaded type comes back
    ''' through the ByRef revFamSymb.
    ''' </summary>
    Public Function TryLoadFamilySymbol(ByVal LibPath As String, ByVal FamilyName As String, ByRef revFamSymb As Autodesk.Revit.DB.FamilySymbol) As Boolean
        Dim bRet As Boolean
        Try
            bRet = False
            bRet = RevitSections.SectionLoader.ExternalCommandData.Application.ActiveUIDocument.Document.LoadFamilySymbol(LibPath, FamilyName, revFamSymb)
        Catch ex As Exception
            bRet = False
        End Try
        Return bRet
    End Function

    ''' <summary>
    ''' Returns True when the instance ends up with a matching type. A name already in the journal
    ''' returns False at once, without any search and without being recorded.
    ''' </summary>
    Public Function ResolveFamilySymbol(ByVal revFam As Autodesk.Revit.DB.FamilyInstance, ByVal FamNameToSearch1 As String) As Boolean
        'naming convention - remove blanks in 123 435 -> 123435
        Dim revFamSymb As Autodesk.Revit.DB.FamilySymbol

        Dim oFamilySymbolSet As Autodesk.Revit.DB.FamilySymbolSet

        Dim LibraryCategoryId As Long
        Dim familyName As String
        Dim LibraryFullPath As String
        Dim LibraryFamilyFullPath As String
        Dim LibraryCategory As Long
        Dim LibraryFamily As Autodesk.Revit.DB.Family
        Dim typeIndex As Integer
        Dim cStringUtl As New REX.DRevit2Robot.clStringUtl
        Dim FamNameToSearch1CmpName As String
        Dim ExactNameFamSymbFound As Boolean = False

        ' This normalized name is the key for every comparison and journal check below.
        FamNameToSearch1CmpName = UCase(cStringUtl.NoSpaces(FamNameToSearch1))

        If Not RevitSections.SectionLoader.JournalContains(FamNameToSearch1CmpName) Then
            ' Stage 1: types of the instance's current family already in the document. A match
            ' assigns the type and falls through to the final Return rather than leaving early.
            oFamilySymbolSet = RevitSections.SectionLoader.GetInstanceSymbols(revFam)
            If Not oFamilySymbolSet Is Nothing Then

                'EXACT name: look into revit doc (first)
                For Each rFSym As Autodesk.Revit.DB.FamilySymbol In oFamilySymbolSet
                    If FamNameToSearch1CmpName = UCase(cStringUtl.NoSpaces(rFSym.Name)) Then
                        ExactNameFamSymbFound = True
                        revFam.Symbol = rFSym
                        Exit For
                    End If
                Next

                'EXACT NAME (but not the current one): Load it from lib path
                If ExactNameFamSymbFound = False Then

                    Dim FoundLoadedFamilyIndex As Integer
                    Dim fam As Autodesk.Revit.DB.Family

                    ' Stage 2: the instance's family is looked up among the loaded families by
                    ' name and category. Only a non-negative index is used to build a library
                    ' path.
                    FoundLoadedFamilyIndex = SectionsCommon.FindFamily(revFam.Symbol.Family.Name, revFam.Category.Id.IntegerValue)

                    LibraryFamilyFullPath = ""
                    If FoundLoadedFamilyIndex >= 0 Then

                        fam = RevitSections.SectionLoader.ExternalCommandData.Application.ActiveUIDocument.Document.Element(SectionsCommon.GetLoadedFamilyId(FoundLoadedFamilyIndex))

                        If Not fam Is Nothing Then
                            familyName = fam.Name
                            familyName = familyName + ".rfa"
                            LibraryFamilyFullPath = SectionsCommon.GetLoadedLibraryPath(FoundLoadedFamilyIndex, familyName)
                        End If
                    End If

                    ' If no path came from the loaded family, the document's family name plus
                    ' ".rfa" is searched through FindSectionFolder instead.
                    If Len(LibraryFamilyFullPath) = 0 Then
                        familyName = RevitSections.SectionLoader.GetFamilyName(revFam.Id)
                        familyName = familyName + ".rfa"
                        LibraryFamilyFullPath = RevitSections.SectionLoader.FindSectionFolder(familyName)
                    End If

                    revFamSymb = Nothing
                    If Len(LibraryFamilyFullPath) > 0 Then
                        ' The normalized name is tried first, and the name as given second.
                        If TryLoadFamilySymbol(LibraryFamilyFullPath, FamNameToSearch1CmpName, revFamSymb) = True Then
                            ExactNameFamSymbFound = True
                            revFam.Symbol = revFamSymb 'set symbol
                            ' The loaded type is recorded against FoundLoadedFamilyIndex, which is
                            ' the value from FindFamily even when the path came from the
                            ' FindSectionFolder fallback.
                            SetLoadedFamilySymbol(FoundLoadedFamilyIndex, revFamSymb)
                            Return True
                        Else
                            ' With Option Compare Text these differ only when NoSpaces changed the
                            ' name, not on case alone. For example, "HEA 200" against "HEA200"
                            ' triggers the second try, but "hea200" against "HEA200" does not.
                            If FamNameToSearch1 <> FamNameToSearch1CmpName Then
                                If TryLoadFamilySymbol(LibraryFamilyFullPath, FamNameToSearch1, revFamSymb) = True Then
                                    ExactNameFamSymbFound = True
                                    revFam.Symbol = revFamSymb 'set symbol
                                    SetLoadedFamilySymbol(FoundLoadedFamilyIndex, revFamSymb)
                                    Return True
                                End If
                            End If
                        End If
                    End If
                End If

                'EXACT name not found - load from lib files one by one, match the category, continue next in case of failure
                If ExactNameFamSymbFound = False Then

                    Dim LoadedFamilyCount As Integer

                    ' Stage 3: only types already present in loaded families of exactly the same
                    ' category; no file is loaded in this pass.
                    LoadedFamilyCount = SectionsCommon.GetLoadedFamilyCount()
                    LibraryCategoryId = revFam.Symbol.Category.Id.IntegerValue

                    'Exact category
                    For typeIndex = 0 To LoadedFamilyCount - 1
                        LibraryCategory = SectionsCommon.GetLoadedFamilyCategoryId(typeIndex)
                        If LibraryCategory = LibraryCategoryId Then
                            LibraryFamily = RevitSections.SectionLoader.ExternalCommandData.Application.ActiveUIDocument.Document.Element(SectionsCommon.GetLoadedFamilyId(typeIndex))
                            If Not LibraryFamily Is Nothing Then
                                oFamilySymbolSet = LibraryFamily.Symbols
                                If Not oFamilySymbolSet Is Nothing Then
                                    For Each rFSym As Autodesk.Revit.DB.FamilySymbol In oFamilySymbolSet
                                        If FamNameToSearch1CmpName = UCase(cStringUtl.NoSpaces(rFSym.Name)) Then
                                            ExactNameFamSymbFound = True
                                            revFam.Symbol = rFSym
                                            Return True
                                        End If
                                    Next
                                End If
                            End If
                        End If
                    Next

                    'not exact category
                    For typeIndex = 0 To LoadedFamilyCount - 1
                        ' Stage 4: every loaded family is revisited, this time accepting
                        ' categories that pass AreEqualIds and loading from each family's library
                        ' file.
                        LibraryCategory = SectionsCommon.GetLoadedFamilyCategoryId(typeIndex)

                        If App.Constants.CategoryConstants.AreEqualIds(LibraryCategory, LibraryCategoryId) = True Then
                            LibraryFamily = RevitSections.SectionLoader.ExternalCommandData.Application.ActiveUIDocument.Document.Element(SectionsCommon.GetLoadedFamilyId(typeIndex))

                            If Not LibraryFamily Is Nothing Then
                                familyName = LibraryFamily.Name
                                familyName = familyName + ".rfa"
                                LibraryFullPath = SectionsCommon.GetLoadedLibraryPath(typeIndex, familyName)

                                If Len(LibraryFullPath) > 0 Then

                                    'exact name
                                    If TryLoadFamilySymbol(LibraryFullPath, FamNameToSearch1CmpName, revFamSymb) = True Then
                                        ExactNameFamSymbFound = True
                                        revFam.Symbol = revFamSymb 'set symbol
                                        SetLoadedFamilySymbol(typeIndex, revFamSymb)
                                        Return True
                                    Else
                                        If FamNameToSearch1 <> FamNameToSearch1CmpName Then
                                            If TryLoadFamilySymbol(LibraryFullPath, FamNameToSearch1, revFamSymb) = True Then
                                                ExactNameFamSymbFound = True
                                                revFam.Symbol = revFamSymb 'set symbol
                                                SetLoadedFamilySymbol(typeIndex, revFamSymb)
                                                Return True
                                            End If
                                        End If
                                    End If

                                End If
                            End If

                        End If
                    Next
                    ' Stage 5: falls back to the secondary library search and assigns its result,
                    ' if any.
                    ExactNameFamSymbFound = AssignStructuralSymbol(revFam, FamNameToSearch1CmpName, FamNameToSearch1)
                End If

            End If

            ' Unresolved names are recorded without an id prefix. This also happens when the
            ' instance's own type set is Nothing and no search ran.
            If ExactNameFamSymbFound = False Then AddLoadedFamilyName(FamNameToSearch1CmpName, 0)
        End If

        Return ExactNameFamSymbFound

    End Function

    ''' <summary>
    ''' Tries "&lt;name&gt;.rfa" first and then "M_&lt;name&gt;.rfa". For example, "Beam" falls back
    ''' to "M_Beam.rfa". OrigFName is rewritten, so the later family-name match also uses the "M_"
    ''' form.
    ''' </summary>
    Public Function LoadFamilyByName(ByVal OrigFName As String) As Boolean
        Dim FamilyName As String
        Dim LibraryFamilyFullPath As String

        LoadFamilyByName = False

        FamilyName = OrigFName + ".rfa"
        LibraryFamilyFullPath = RevitSections.SectionLoader.FindSectionFolder(FamilyName)
        If LibraryFamilyFullPath = "" Then
            OrigFName = "M_" + OrigFName
            FamilyName = OrigFName + ".rfa"
            LibraryFamilyFullPath = RevitSections.SectionLoader.FindSectionFolder(FamilyName)
        End If
        ' If both lookups return an empty path, LoadFamilyAndAddSymbols gets "" and returns False
        ' without loading anything.
        LoadFamilyByName = LoadFamilyAndAddSymbols(LibraryFamilyFullPath, OrigFName)
    End Function

    ''' <summary>
    ''' Symbols are registered only after LoadFamily reports success. It returns True when at least
    ''' one matching type was passed to SectionsCommon.AddFamilySymbol.
    ''' </summary>
    Public Function LoadFamilyAndAddSymbols(ByVal LibraryFamilyFullPath As String, ByVal FamNameToSearch As String) As Boolean
        Dim bOut As Boolean = False
        If LibraryFamilyFullPath <> "" Then
            If RevitSections.SectionLoader.ExternalCommandData.Application.ActiveUIDocument.Document.LoadFamily(LibraryFamilyFullPath) Then
                Dim FamCollectorright2 As New Autodesk.Revit.DB.FilteredElementCollector(RevitSections.SectionLoader.ActiveDocument)
                Dim lib2Element As Autodesk.Revit.DB.Element
                Dim libFamilySymbol2 As Autodesk.Revit.DB.FamilySymbol
                Dim iter2 As System.Collections.Generic.IEnumerator(Of Autodesk.Revit.DB.Element)

                ' Restricting the collector to element types makes FamilySymbols visible. Every
                ' type in the document is scanned, not only the ones just loaded, so same-named
                ' families loaded earlier are also registered.
                FamCollectorright2.WhereElementIsElementType()
                iter2 = FamCollectorright2.GetEnumerator
                iter2.Reset()
                Do While iter2.MoveNext
                    lib2Element = iter2.Current
                    If TypeOf lib2Element Is Autodesk.Revit.DB.FamilySymbol Then
                        libFamilySymbol2 = lib2Element
                        If Not libFamilySymbol2.Family Is Nothing Then
                            ' Family names match after trimming and uppercasing, so " beam "
                            ' matches "BEAM".
                            If UCase(Trim(libFamilySymbol2.Family.Name)) = UCase(Trim(FamNameToSearch)) Then
                                SectionsCommon.AddFamilySymbol(libFamilySymbol2)
                                bOut = True
                            End If
                        End If
                    End If
                Loop
            End If
        End If
        Return bOut
    End Function

    ''' <summary>
    ''' Searches the secondary library's .txt index files for family files that contain the
    ''' requested name. Results are sorted into MapFamiliesChecked (folders of the right kind) or
    ''' MapFamiliesOther (folders named for neither kind). Returns True if any file went into either
    ''' list.
    ''' </summary>
    Public Function CollectFamilyFiles(ByVal MapFamiliesChecked As Collection, ByVal MapFamiliesOther As Collection, ByVal typeGroup2Build As Autodesk.Revit.DB.Structure.StructuralType, ByVal RevStDotAPIFamilyName As String, ByVal OrigFName As String) As Boolean
        Dim bRet As Boolean = False
        Dim bIsColumnFolder As Boolean
        Dim bIsMatch As Boolean
        Dim bIsFramingFolder As Boolean
        Dim fileEntry As KeyValuePair(Of String, Collection)
        Dim folderFiles As Dictionary(Of String, Collection)
        Dim fileCount As Integer
        Dim familyFileName As String
        Dim familyFilePath As String
        Dim fileName As String
        Dim folderPath As String
        Dim folders As Collection
        Dim i As Integer
        Dim folderCount As Integer

        ' FindSectionFolder is called with PlaceholderKey and its result is ignored.
        ' SecondaryLibrary is then tested again, and the search runs only if it is now set.
        If RevitSections.SectionLoader.SecondaryLibrary Is Nothing Then
            Dim searchKey As String = PlaceholderKey
            RevitSections.SectionLoader.FindSectionFolder(searchKey)
        End If

        If RevitSections.SectionLoader.SecondaryLibrary IsNot Nothing Then
            ' A name and type pair already in the journal returns False before any file is read.
            If RevitSections.SectionLoader.ContainsJournalItem(RevStDotAPIFamilyName, typeGroup2Build) Then
                Return bRet
            End If

            folderFiles = RevitSections.SectionLoader.SecondaryLibrary.Files.GetCollections()
            fileCount = folderFiles.Count

            For Each fileEntry In folderFiles
                fileName = fileEntry.Key
                ' Only .txt entries are used; Option Compare Text lets ".TXT" match too.
                If Right(fileName, 4) = ".txt" Then
                    folders = fileEntry.Value
                    If Not folders Is Nothing Then
                        folderCount = folders.Count
                        ' VB Collections start at index 1, so the loop runs from 1 to Count.
                        For i = 1 To folderCount
                            folderPath = CStr(folders(i))

                            bIsColumnFolder = False
                            If InStr(folderPath, "column", CompareMethod.Text) <> 0 Then
                                bIsColumnFolder = True
                            End If
                            bIsFramingFolder = False
                            If InStr(folderPath, "framing", CompareMethod.Text) <> 0 Then
                                bIsFramingFolder = True
                            End If

                            ' A folder matches when building a column and its path contains
                            ' "column", or when building any other type and its path contains
                            ' "framing". For example, a beam with "...\Structural Framing"
                            ' matches, and a beam with "...\Columns" is skipped.
                            bIsMatch = False
                            If typeGroup2Build = Autodesk.Revit.DB.Structure.StructuralType.Column Then
                                If bIsColumnFolder Then
                                    bIsMatch = True
                                End If
                            ElseIf bIsFramingFolder Then
                                bIsMatch = True
                            End If

                            ' Folders named for neither word are kept as candidates for the other
                            ' list. Folders of the wrong kind are dropped.
                            If bIsMatch Or (Not bIsColumnFolder And Not bIsFramingFolder) Then
                                folderPath = folderPath & "\" & fileName
                                ' Cutting the last three characters swaps the extension, so
                                ' "HEA.txt" becomes "HEA.rfa". folderPath itself keeps pointing at
                                ' the .txt file that FileContainsFamily reads.
                                familyFileName = Left(fileName, Len(fileName) - 3) & "rfa"
                                familyFilePath = Left(folderPath, Len(folderPath) - 3) & "rfa"

                                ' AndAlso means the .txt is only read when the matching .rfa file
                                ' exists.
                                If FileChecks.FilePathHelper.FileExists(familyFilePath) AndAlso FileContainsFamily(folderPath, RevStDotAPIFamilyName, OrigFName) Then
                                    If bIsMatch Then
                                        ' The path serves as both key and value. Checking Contains
                                        ' first avoids the error a VB Collection raises when a
                                        ' duplicate key is added.
                                        If Not MapFamiliesChecked.Contains(familyFilePath) Then
                                            MapFamiliesChecked.Add(familyFilePath, familyFilePath)
                                        End If
                                    ElseIf Not MapFamiliesOther.Contains(familyFilePath) Then
                                        MapFamiliesOther.Add(familyFilePath, familyFilePath)
                                    End If
                                    bRet = True
                                End If
                            End If
                        Next i
                    End If
                End If
            Next
        End If

        Return bRet
    End Function

    ''' <summary>
    ''' Returns the first type named FamilyName that loads from a loaded family's library file, or
    ''' Nothing. Names already in the journal for this category id return Nothing at once.
    ''' </summary>
    Public Function FindLoadedSymbol(ByVal FamilyName As String, ByVal CategoryId As Long) As Autodesk.Revit.DB.FamilySymbol
        Dim LibraryFamily As Autodesk.Revit.DB.Family
        Dim LibraryCategory As Long
        Dim typeGroup2Build As Integer
        Dim revFamilyName As String
        Dim revFamilyPath As String
        Dim revFamSymbol As Autodesk.Revit.DB.FamilySymbol = Nothing
        Dim LoadedFamilyCount As Integer

        Dim cStringUtl As New REX.DRevit2Robot.clStringUtl

        Dim NewFamilyName As String = UCase(cStringUtl.NoSpaces(FamilyName))

        If RevitSections.SectionLoader.JournalContainsWithId(NewFamilyName, CategoryId) Then
            revFamSymbol = Nothing
        Else
            LoadedFamilyCount = SectionsCommon.GetLoadedFamilyCount()

            For typeGroup2Build = 0 To LoadedFamilyCount - 1
                LibraryCategory = SectionsCommon.GetLoadedFamilyCategoryId(typeGroup2Build)
                ' The plain Or evaluates both sides. A non-negative CategoryId accepts every
                ' loaded family, while a negative one limits the search to categories that pass
                ' AreEqualIds.
                If App.Constants.CategoryConstants.AreEqualIds(LibraryCategory, CategoryId) Or CategoryId >= 0 Then
                    LibraryFamily = RevitSections.SectionLoader.ExternalCommandData.Application.ActiveUIDocument.Document.Element(SectionsCommon.GetLoadedFamilyId(typeGroup2Build))
                    If Not LibraryFamily Is Nothing Then
                        revFamilyName = LibraryFamily.Name
                        revFamilyName = revFamilyName + ".rfa"
                        revFamilyPath = SectionsCommon.GetLoadedLibraryPath(typeGroup2Build, revFamilyName)
                        ' Paths of three characters or fewer are treated as no path.
                        If Len(revFamilyPath) > 3 Then
                            If TryLoadFamilySymbol(revFamilyPath, NewFamilyName, revFamSymbol) Then
                                If Not revFamSymbol Is Nothing Then 'loads family symbol (will be faster for next time)
                                    SetLoadedFamilySymbol(typeGroup2Build, revFamSymbol)
                                    Return revFamSymbol
                                End If
                            End If
                        End If
                    End If
                End If
            Next

            ' Failures are recorded with the category id as prefix. For example, id 5 and "HEA200"
            ' are stored as "5 HEA200".
            AddLoadedFamilyName(NewFamilyName, CategoryId)        'catch not loaded families here
        End If

        Return revFamSymbol

    End Function

    ''' <summary>
    ''' Returns a Boolean boxed in an Object, which callers unwrap with CBool. Each successful load
    ''' is registered with SectionsCommon.AddFamilySymbol.
    ''' </summary>
    Private Function bLoadFamilyForFilePathAndFindFamilySymbol(ByVal LibraryFullPath As String, ByVal FamNameToSearch As String, ByVal FamNameToSearchOrig As String, ByRef revFamilySymbol As Autodesk.Revit.DB.FamilySymbol) As Object
        bLoadFamilyForFilePathAndFindFamilySymbol = False
        If TryLoadFamilySymbol(LibraryFullPath, FamNameToSearch, revFamilySymbol) Then
            bLoadFamilyForFilePathAndFindFamilySymbol = True
            SectionsCommon.AddFamilySymbol(revFamilySymbol)
        Else
            ' A second try with the original spelling happens only when normalization changed it;
            ' a difference in case alone does not count.
            If FamNameToSearchOrig <> FamNameToSearch Then
                If TryLoadFamilySymbol(LibraryFullPath, FamNameToSearchOrig, revFamilySymbol) Then
                    bLoadFamilyForFilePathAndFindFamilySymbol = True
                    SectionsCommon.AddFamilySymbol(revFamilySymbol)
                End If
            End If
        End If
    End Function

    ''' <summary>
    ''' Builds the candidate file lists, then tries the folders of the right kind first, stopping at
    ''' the first file that yields the type. Only if none works are the other folders tried.
    ''' </summary>
    Public Function ResolveStructuralSymbol(ByRef FamilySymbol As Autodesk.Revit.DB.FamilySymbol, ByVal typeGroup2Build As Autodesk.Revit.DB.Structure.StructuralType, ByVal RevStDotAPIFamilyName As String, ByVal OrigFName As String) As Boolean
        Dim familyName As String
        Dim bRet As Boolean = False
        Dim MapFamiliesChecked As New Collection
        Dim MapFamiliesOther As New Collection
        Dim i As Integer

        If CollectFamilyFiles(MapFamiliesChecked, MapFamiliesOther, typeGroup2Build, RevStDotAPIFamilyName, OrigFName) Then
            For i = 1 To MapFamiliesChecked.Count
                familyName = CStr(MapFamiliesChecked.Item(i))
                If CBool(bLoadFamilyForFilePathAndFindFamilySymbol(familyName, RevStDotAPIFamilyName, OrigFName, FamilySymbol)) = True Then bRet = True : Return bRet
            Next i

            ' One fixed category id is required for columns and another for every other structural
            ' type. A load from the other list counts only if its category matches.
            Dim LibCategory As Long
            LibCategory = -2001330
            If typeGroup2Build <> Autodesk.Revit.DB.Structure.StructuralType.Column Then
                LibCategory = -2001320
            End If

            For i = 1 To MapFamiliesOther.Count
                familyName = CStr(MapFamiliesOther.Item(i))
                If CBool(bLoadFamilyForFilePathAndFindFamilySymbol(familyName, RevStDotAPIFamilyName, OrigFName, FamilySymbol)) = True Then
                    If App.Constants.CategoryConstants.IsCategory(FamilySymbol.Category, LibCategory) = True Then bRet = True : Return bRet
                End If
            Next

        End If

        ' Reached only when nothing succeeded. It records the same name and type pair that
        ' CollectFamilyFiles checks before searching.
        RevitSections.SectionLoader.AddJournalItem(RevStDotAPIFamilyName, typeGroup2Build)
        Return bRet

    End Function

    ''' <summary>
    ''' The instance's StructuralType decides which folder kind is searched. Symbol is assigned only
    ''' when the search succeeds, and otherwise the instance keeps its type.
    ''' </summary>
    Public Function AssignStructuralSymbol(ByVal rFam As Autodesk.Revit.DB.FamilyInstance, ByVal FamilyName As String, ByVal OrigFName As String) As Boolean
        Dim revFamSymbol As Autodesk.Revit.DB.FamilySymbol = Nothing

        AssignStructuralSymbol = ResolveStructuralSymbol(revFamSymbol, rFam.StructuralType, FamilyName, OrigFName)
        If AssignStructuralSymbol = True Then
            rFam.Symbol = revFamSymbol 'set symbol
        End If
    End Function

End Module
End Namespace
