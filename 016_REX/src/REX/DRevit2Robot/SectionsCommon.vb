' Keeps module-wide parallel arrays and counters that describe sections, structural elements,
' loaded family symbols, families, footings and wall, continuous footing and floor types, with
' routines to fill, search and clear them. Each table grows one slot at a time through an Add
' routine using ReDim Preserve. Its counter, not the array length, tells how many entries are
' valid. SectionsInit resets the counters and the section map before a run, and SectionsEnd
' empties the arrays afterwards. Unresolved element positions are handled either by
' TryToLoadFamilySymbols, which loads a symbol from a file and marks vSecLoaded, or by
' ApplyReplacementWithAliasNames, which switches instances to an aliased symbol and marks
' vSecFound. Option Compare Text makes every string = and <> here case-insensitive.
Option Compare Text
Option Strict Off
Option Explicit On

Imports Autodesk.Revit.DB
Imports RevitFamilyTools
Imports App.Constants
Imports RevitSections
Imports Localization
Imports ProgressState
Imports RevitRobotExchange

Namespace REX.DRevit2Robot
Partial Public Module SectionsCommon

    ''' <summary>
    ''' Identifies a section by family symbol name and family name. It is the key type of mSecRS2RM
    ''' and the value compared when sections or element positions are matched. Both names are also
    ''' public fields, so the read-only properties do not make an instance immutable.
    ''' </summary>
    Public Structure SecRSFullDesc
        Public ReadOnly Property FamilySymbolName() As String
            Get
                FamilySymbolName = _familySymbolName
            End Get
        End Property
        Public ReadOnly Property FamilyName() As String
            Get
                FamilyName = _familyName
            End Get
        End Property
        Public Sub New(ByVal familySymbolName As String, ByVal familyName As String)
            _familySymbolName = familySymbolName
            _familyName = familyName
        End Sub
        ''' <summary>
        ''' Both names must match. Under Option Compare Text the comparison ignores case, and VB
        ''' string comparison treats a Nothing name as equal to an empty one.
        ''' </summary>
        Public Shared Operator =(ByVal s0 As SecRSFullDesc, ByVal s1 As SecRSFullDesc) As Boolean
            Return ((s0._familySymbolName = s1._familySymbolName) And (s0._familyName = s1._familyName))
        End Operator
        Public Shared Operator <>(ByVal s0 As SecRSFullDesc, ByVal s1 As SecRSFullDesc) As Boolean
            Return Not (s0 = s1)
        End Operator
        Public Overrides Function GetHashCode() As Integer
            ' Both fields must be set. A default instance has Nothing names and throws
            ' an exception here, for example when used as a dictionary key. The hash uses the
            ' same text comparison rules as the = operator.
            Dim opts As System.Globalization.CompareOptions = System.Globalization.CompareOptions.IgnoreCase Or System.Globalization.CompareOptions.IgnoreKanaType Or System.Globalization.CompareOptions.IgnoreWidth
            Dim ci As System.Globalization.CompareInfo = System.Globalization.CultureInfo.CurrentCulture.CompareInfo
            Return ci.GetSortKey(_familyName, opts).GetHashCode Xor ci.GetSortKey(_familySymbolName, opts).GetHashCode
        End Function
        ''' <summary>
        ''' Delegates to =, so dictionary lookups in mSecRS2RM use the same case-insensitive match
        ''' as the operator. CType throws if obj boxes a different type.
        ''' </summary>
        Public Overrides Function Equals(ByVal obj As Object) As Boolean
            Return Me = CType(obj, SecRSFullDesc)
        End Function
        Public _familySymbolName As String
        Public _familyName As String
    End Structure
    ''' <summary>
    ''' Robot-side description of a section: a label name and an integer label type, stored as the
    ''' value in mSecRS2RM. It defines no equality of its own.
    ''' </summary>
    Public Structure SecRMFullDesc
        Public ReadOnly Property LabelName() As String
            Get
                LabelName = _labelName
            End Get
        End Property
        Public ReadOnly Property LabelType() As Integer
            Get
                LabelType = _labelType
            End Get
        End Property
        Public Sub New(ByVal labelName As String, ByVal labelType As Integer)
            _labelName = labelName
            _labelType = labelType
        End Sub
        Public _labelName As String
        Public _labelType As Integer
    End Structure

    ''' <summary>
    ''' Section table filled by AddSec at indexes 0 to nSec - 1. The load and alias routines also
    ''' read vSecFullDesc with element positions 0 to nSecElem - 1.
    ''' </summary>
    Public vSecFullDesc() As SecRSFullDesc
    ''' <summary>
    ''' Cleared by both SectionsInit and SectionsEnd.
    ''' </summary>
    Public mSecRS2RM As New Dictionary(Of SecRSFullDesc, SecRMFullDesc)
    Public vSecName() As String
    Public vSecCreated() As Boolean
    Public vSecDim1() As Double
    Public vSecDim2() As Double
    Public vSecDim3() As Double
    Public vSecMater() As Integer
    Public vSecMaterName() As String

    ''' <summary>
    ''' Element table, indexed 0 to nSecElem - 1 and filled by AddElem together with vSecElemId.
    ''' vElemSec holds the section index the caller passed in.
    ''' </summary>
    Public vElemNum() As Integer
    Public vElemSec() As Integer
    Public vElemMat() As String

    ''' <summary>
    ''' Per-element flags read with element positions. vSecFound and vSecLoaded mark positions
    ''' already resolved. vSec4New sends a position to ExportBarByNumber instead of replacing the
    ''' symbol of an existing instance.
    ''' </summary>
    Public vSecAliasName() As String
    Public vSecFound() As Boolean
    Public vSecLoaded() As Boolean
    Public vSec4New() As Boolean

    Public vSecElemId() As ElementId

    ''' <summary>
    ''' vNameAlias feeds ApplyReplacementWithAliasNames, and vCategoryIdValue is the category id
    ''' checked for new positions. The symbol and family tables below are indexed 0 to nFamilySymbol
    ''' - 1 and 0 to nFamily - 1.
    ''' </summary>
    Public vNameAlias() As String
    Public vCategoryName() As String
    Public vCategoryIdValue() As Long
    Public vFamilySymbolName() As SecRSFullDesc
    Public vFamilySymbolId() As ElementId
    Public vFamilySymbolCategory() As String
    Public vFamilySymbolCategoryId() As Long
    Public vFamilyName() As String
    Public vFamilyId() As ElementId
    Public vFamilyCategory() As String
    Public vFamilyCategoryId() As Long
    Public vFamilyLibraryPath() As String
    ''' <summary>
    ''' Applied to the thickness getters' results before storing them, so a value of 1 is stored as
    ''' 0.3048.
    ''' </summary>
    Private Const MetersPerFoot As Double = 0.3048#

    Public vFootingName() As String
    Public vFootingId() As ElementId
    Public vWallTypeName() As String
    Public vWallTypeId() As ElementId
    Public vWallTypeThickness() As Double
    Public vContFootTypeName() As String
    Public vContFootTypeId() As ElementId
    Public vFloorTypeName() As String
    Public vFloorTypeId() As ElementId
    Public vFloorTypeThickness() As Double

    ''' <summary>
    ''' These counts are the only measure of valid entries. Some Add routines size their arrays one
    ''' slot larger than the count.
    ''' </summary>
    Public nSec As Integer
    Public nSecElem As Integer
    Public nFamilySymbol As Integer
    Public nFamily As Integer
    Public nFooting As Integer
    Public nContFootType As Integer
    Public nWallType As Integer
    Public nFloorType As Integer
    ''' <summary>
    ''' Current material copied into each new entry by AddSec and AddElem, so it must be set before
    ''' those calls.
    ''' </summary>
    Public m_MaterType As Integer
    Public m_MaterName As String
    ''' <summary>
    ''' Denominator and numerator of the "n/m" progress text written by TryToLoadFamilySymbol. Only
    ''' the numerator is reset by TryToLoadFamilySymbols.
    ''' </summary>
    Public m_nElemsToUpdate As Integer
    Public m_nElemsUpdated As Integer
    ''' <summary>
    ''' Category of the first symbol loaded in a batch; an empty name means "not known yet".
    ''' </summary>
    Public m_FamilyCategoryName As String
    Public m_FamilyCategoryIdValue As Long

    Public vSecNotCreated() As String
    Public vSecNotCreatedId() As ElementId
    Public nSecNotCreated As Integer
    Public mIsDoubleT As Boolean

    Public vSec4MappingFS() As FamilySymbol
    Public nSec4Mapping As Integer

    ' SectionsInit
    ' Description: SectionsInit routine initializes section-related counters
    Public Sub SectionsInit()
        ' Only counters, the map and mIsDoubleT are reset here. Arrays keep their old contents and
        ' are overwritten as the Add routines grow them again.
        nSec = 0
        mSecRS2RM.Clear()
        nSecElem = 0
        nFamilySymbol = 0
        nFamily = 0
        nFooting = 0
        nWallType = 0
        nContFootType = 0
        nFloorType = 0
        nSecNotCreated = 0
        mIsDoubleT = False
    End Sub

    Public Sub SectionsEnd()
        ' ReDim to -1 leaves each array empty rather than Nothing. Counters are left unchanged, so
        ' SectionsInit must run before the tables are filled again. The continuous footing,
        ' not-created and mapping arrays are not cleared here.
        ReDim vSecFullDesc(-1)
        mSecRS2RM.Clear()
        ReDim vSecAliasName(-1)
        ReDim vSecMater(-1)
        ReDim vSecMaterName(-1)
        ReDim vSecName(-1)
        ReDim vSecCreated(-1)
        ReDim vSecDim1(-1)
        ReDim vSecDim2(-1)
        ReDim vSecDim3(-1)
        ReDim vSecFound(-1)
        ReDim vSec4New(-1)
        ReDim vSecLoaded(-1)
        ReDim vElemNum(-1)
        ReDim vElemSec(-1)
        ReDim vElemMat(-1)
        ReDim vSecElemId(-1)
        ReDim vNameAlias(-1)
        ReDim vCategoryName(-1)
        ReDim vCategoryIdValue(-1)
        ReDim vFamilySymbolName(-1)
        ReDim vFamilySymbolId(-1)
        ReDim vFamilySymbolCategory(-1)
        ReDim vFamilySymbolCategoryId(-1)
        ReDim vFamilyName(-1)
        ReDim vFamilyId(-1)
        ReDim vFamilyCategory(-1)
        ReDim vFamilyCategoryId(-1)
        ReDim vFamilyLibraryPath(-1)
        ReDim vFootingName(-1)
        ReDim vFootingId(-1)
        ReDim vWallTypeName(-1)
        ReDim vWallTypeId(-1)
        ReDim vWallTypeThickness(-1)
        ReDim vFloorTypeName(-1)
        ReDim vFloorTypeId(-1)
        ReDim vFloorTypeThickness(-1)
    End Sub

    Public Sub SectionsAddName(ByVal elemNum As Integer, ByVal elemId As ElementId, ByVal RobotSecName As String, ByVal RobotSecAliasName As String, ByVal RevitSecName As String, ByVal foundInRevit As Boolean, Optional ByVal isNewElem As Boolean = False)
        ' Writing at nSecElem - 1 puts the id on the last element position. The overload called
        ' first must therefore have added that position and sized vSecElemId.
        SectionsAddName(elemNum, RobotSecName, RobotSecAliasName, RevitSecName, "", 0, foundInRevit, isNewElem)
        vSecElemId(nSecElem - 1) = elemId

    End Sub

    ''' <summary>
    ''' Returns True when every element position is found or loaded. With nSecElem = 0 the loop is
    ''' skipped and the result is True.
    ''' </summary>
    Public Function AllSectionsFound() As Boolean
        Dim sind As Integer
        AllSectionsFound = True
        For sind = 0 To nSecElem - 1
            If (Not vSecFound(sind)) Then
                If (Not vSecLoaded(sind)) Then
                    AllSectionsFound = False
                    Exit For
                End If
            End If
        Next sind

    End Function

    Public Sub SetAlias(ByRef ind As Integer, ByRef alias_Renamed As String)
        ' Out-of-range positions are ignored. vNameAlias must already hold at least nSecElem
        ' slots.
        If (ind >= 0 And ind < nSecElem) Then
            vNameAlias(ind) = alias_Renamed
        End If
    End Sub

    ''' <summary>
    ''' Loads SymbolName from FilePath and applies it to element pos: existing instances get the
    ''' symbol replaced, and new positions are exported. Every later position with an equal
    ''' vSecFullDesc and a matching category gets the same symbol. Returns True if any replacement
    ''' or export succeeded, including one on a later position only. Returns False when the load
    ''' fails or the category check rejects pos.
    ''' </summary>
    Public Function TryToLoadFamilySymbol(ByVal RevitApplication As Autodesk.Revit.ApplicationServices.Application, ByVal pos As Integer, ByVal SymbolName As String, ByVal FilePath As String) As Boolean
        Dim symbol As FamilySymbol = Nothing
        Dim anothPos As Integer
        Dim anotherFamilySymbolFound As Boolean
        TryToLoadFamilySymbol = False
        ' The first successful load in a batch fixes the category name and id. Later calls skip
        ' this branch and check against that cached id, not against the category of the symbol
        ' they are loading.
        If (m_FamilyCategoryName = "") Then
            If (Not RevitFamilyUtils.TryLoadFamilySymbol(FilePath, SymbolName, symbol)) Then
                Exit Function
            End If
            m_FamilyCategoryName = symbol.Category.Name
            m_FamilyCategoryIdValue = symbol.Category.Id.IntegerValue
        End If
        ' Existing elements are checked through their Revit element's category. New positions have
        ' no element yet, so their stored vCategoryIdValue is compared instead.
        If (Not vSec4New(pos)) Then
            If (Not CategoryConstants.IsCategory(SectionLoader.ExternalCommandData.Application.ActiveUIDocument.Document.Element(vSecElemId(pos)).Category, m_FamilyCategoryIdValue)) Then
                Exit Function
            End If
        Else
            If (Not CategoryConstants.AreEqualIds(m_FamilyCategoryIdValue, vCategoryIdValue(pos))) Then
                Exit Function
            End If
        End If
        ' A symbol is already in hand only if the branch above loaded it on this call. Otherwise
        ' the load happens now, after the category test has passed.
        If (symbol Is Nothing) Then
            If (Not RevitFamilyUtils.TryLoadFamilySymbol(FilePath, SymbolName, symbol)) Then
                Exit Function
            End If
        End If

        If (Not symbol Is Nothing) Then
            If (Not vSec4New(pos)) Then
                If (RevitFamilyUtils.ReplaceInstanceSymbol(vSecElemId(pos), symbol)) Then
                    vSecLoaded(pos) = True
                    TryToLoadFamilySymbol = True
                    m_nElemsUpdated += 1
                    ' For example, with m_nElemsUpdated = 3 and m_nElemsToUpdate = 10, the label
                    ' ends in "3/10".
                    Call ProgressContext.SetStatusLabel(LocalizedStrings.UpdateAfterLoadingFamily() & ". " & LocalizedStrings.Element() & " " & Trim(Format(m_nElemsUpdated, "")) & "/" & Trim(Format(m_nElemsToUpdate, "")))
                End If
            Else
                ' New positions have no instance to change, so the symbol goes to
                ' ExportBarByNumber together with the element number.
                If (ExchangeBridge.ExportBarByNumber(vElemNum(pos), symbol)) Then
                    vSecLoaded(pos) = True
                    TryToLoadFamilySymbol = True
                    m_nElemsUpdated += 1
                    Call ProgressContext.SetStatusLabel(LocalizedStrings.UpdateAfterLoadingFamily() & ". " & LocalizedStrings.Element() & " " & Trim(Format(m_nElemsUpdated, "")) & "/" & Trim(Format(m_nElemsToUpdate, "")))
                End If
            End If
            ' Later duplicates reuse the symbol without another load. Their found and loaded flags
            ' are not checked here. Those marked loaded are skipped once TryToLoadFamilySymbols
            ' reaches them.
            For anothPos = pos + 1 To nSecElem - 1
                If (vSecFullDesc(pos) = vSecFullDesc(anothPos)) Then
                    ' Set to True for each match, then cleared on a category mismatch. Existing
                    ' elements are compared with the loaded symbol's category, and new ones with
                    ' vCategoryIdValue of the starting position.
                    anotherFamilySymbolFound = True
                    If (Not vSec4New(anothPos)) Then
                        If (Not CategoryConstants.IsCategory(SectionLoader.ExternalCommandData.Application.ActiveUIDocument.Document.Element(vSecElemId(anothPos)).Category, symbol.Category.Id.IntegerValue)) Then
                            anotherFamilySymbolFound = False
                        End If
                    Else
                        If (Not CategoryConstants.AreEqualIds(vCategoryIdValue(pos), vCategoryIdValue(anothPos))) Then
                            anotherFamilySymbolFound = False
                        End If
                    End If
                    If (anotherFamilySymbolFound) Then
                        If (Not vSec4New(anothPos)) Then
                            If (RevitFamilyUtils.ReplaceInstanceSymbol(vSecElemId(anothPos), symbol)) Then
                                vSecLoaded(anothPos) = True
                                TryToLoadFamilySymbol = True
                                m_nElemsUpdated += 1
                                Call ProgressContext.SetStatusLabel(LocalizedStrings.UpdateAfterLoadingFamily() & ". " & LocalizedStrings.Element() & " " & Trim(Format(m_nElemsUpdated, "")) & "/" & Trim(Format(m_nElemsToUpdate, "")))
                            End If
                        Else
                            If (ExchangeBridge.ExportBarByNumber(vElemNum(anothPos), symbol)) Then
                                vSecLoaded(anothPos) = True
                                TryToLoadFamilySymbol = True
                                m_nElemsUpdated += 1
                                Call ProgressContext.SetStatusLabel(LocalizedStrings.UpdateAfterLoadingFamily() & ". " & LocalizedStrings.Element() & " " & Trim(Format(m_nElemsUpdated, "")) & "/" & Trim(Format(m_nElemsToUpdate, "")))
                            End If
                        End If
                    End If
                End If
            Next anothPos
        End If
    End Function
    ''' <summary>
    ''' Runs one load batch over all unresolved positions. It resets the progress numerator and the
    ''' category cache, so the first loaded symbol of this batch sets the category for the rest. For
    ''' each position the symbol name is tried first; if that yields nothing, the alias name is
    ''' tried.
    ''' </summary>
    Public Sub TryToLoadFamilySymbols(ByVal FilePath As String)
        Dim pos As Integer
        Dim stringUtl As New clStringUtl
        m_nElemsUpdated = 0
        m_FamilyCategoryName = ""
        m_FamilyCategoryIdValue = 0
        For pos = 0 To nSecElem - 1
            If Not vSecFound(pos) Then
                If Not vSecLoaded(pos) Then
                    ' Names are passed through NoSpaces before loading. Because the inner call
                    ' also handles duplicates, the first failing position of a description decides
                    ' for all of them.
                    If Not TryToLoadFamilySymbol(SectionLoader.RevitApplication, pos, stringUtl.NoSpaces(vSecFullDesc(pos).FamilySymbolName), FilePath) Then
                        ' The empty branches skip the alias retry when the alias equals the symbol
                        ' name after NoSpaces (it would repeat the failed load) or when the alias
                        ' is blank.
                        If stringUtl.NoSpaces(vSecFullDesc(pos).FamilySymbolName) = stringUtl.NoSpaces(vSecAliasName(pos)) Then
                        ElseIf Trim$(stringUtl.NoSpaces(vSecAliasName(pos))) = "" Then
                        Else
                            Call TryToLoadFamilySymbol(SectionLoader.RevitApplication, pos, stringUtl.NoSpaces(vSecAliasName(pos)), FilePath)
                        End If
                    End If
                End If
            End If
        Next pos
    End Sub
    ''' <summary>
    ''' For each unresolved position with an alias, finds a loaded family symbol named by the alias
    ''' in the element's current category. It then switches that position and every later
    ''' unresolved, existing position with the same description and category to the found symbol,
    ''' marking them found. The result is True only if something was switched and at least one
    ''' unresolved position had no alias. For example: position A has an alias and is switched, and
    ''' B has none, so the result is True. With A alone the result is False.
    ''' </summary>
    Public Function ApplyReplacementWithAliasNames() As Boolean
        Dim allAliasFound As Boolean
        Dim indRevit As Integer
        Dim indFamilySymbol As Integer
        Dim nextIndAliased As Integer

        Dim revitElement As Element
        Dim instance As FamilyInstance
        Dim RevitFamilySymbol As FamilySymbol
        Dim nextFamilySymbol As FamilySymbol
        Dim aliasFamilySymbol As FamilySymbol = Nothing
        Dim ret As Boolean
        Dim alFamilySymbolFound As Boolean
        ret = False
        allAliasFound = True
        For indRevit = 0 To nSecElem - 1
            If Not vSecFound(indRevit) Then
                If Not vSecLoaded(indRevit) Then
                    If vNameAlias(indRevit) <> "" Then
                        alFamilySymbolFound = False
                        RevitFamilySymbol = SectionLoader.GetFamilySymbol(vSecElemId(indRevit))
                        If (Not RevitFamilySymbol Is Nothing) Then
                            If (Not RevitFamilySymbol.Category Is Nothing) Then
                                If Not RevitFamilySymbol.Name = "" And Not RevitFamilySymbol.Category.Name = "" Then
                                    For indFamilySymbol = 0 To nFamilySymbol - 1
                                        ' Alias names are compared case-insensitively but without
                                        ' NoSpaces. The first entry with an equal category id
                                        ' wins, and the Element result is narrowed implicitly to
                                        ' FamilySymbol.
                                        If vFamilySymbolName(indFamilySymbol).FamilySymbolName = vNameAlias(indRevit) And CategoryConstants.AreEqualIds(vFamilySymbolCategoryId(indFamilySymbol), RevitFamilySymbol.Category.Id.IntegerValue) Then
                                            alFamilySymbolFound = True
                                            aliasFamilySymbol = SectionLoader.ActiveDocument.Element(vFamilySymbolId(indFamilySymbol))
                                            Exit For
                                        End If
                                    Next indFamilySymbol
                                End If
                            End If
                        End If
                        If (alFamilySymbolFound) Then
                            ' Starts at indRevit so the current position is included. New
                            ' positions are never switched here.
                            For nextIndAliased = indRevit To nSecElem - 1
                                If Not vSecFound(nextIndAliased) And Not vSecLoaded(nextIndAliased) And Not vSec4New(nextIndAliased) Then
                                    If vSecFullDesc(indRevit) = vSecFullDesc(nextIndAliased) Then
                                        nextFamilySymbol = SectionLoader.GetFamilySymbol(vSecElemId(nextIndAliased))
                                        If (Not nextFamilySymbol Is Nothing) Then
                                            If (Not nextFamilySymbol.Category Is Nothing) Then
                                                If CategoryConstants.AreSameElementId(RevitFamilySymbol.Category.Id, nextFamilySymbol.Category.Id) Then
                                                    revitElement = SectionLoader.ActiveDocument.Element(vSecElemId(nextIndAliased))
                                                    instance = CType(revitElement, FamilyInstance)
                                                    If (Not instance Is Nothing) Then
                                                        instance.Symbol = aliasFamilySymbol
                                                        vSecFound(nextIndAliased) = True
                                                        ret = True
                                                    End If
                                                End If
                                            End If
                                        End If
                                    End If
                                End If
                            Next nextIndAliased
                        End If
                    Else
                        allAliasFound = False
                    End If
                End If
            End If
        Next indRevit
        ' allAliasFound stays True when no pending position lacked an alias, and that forces the
        ' result to False even after switches.
        If (allAliasFound) Then
            ret = False
        End If
        ApplyReplacementWithAliasNames = ret
    End Function

    ''' <summary>
    ''' Appends a family unless FindFamily already knows the name. The statistics counter only grows
    ''' for real additions, and the library path starts empty for GetLoadedLibraryPath to fill
    ''' lazily.
    ''' </summary>
    Public Sub AddFamily(ByVal Family As Family, ByRef CategoryName As String, ByRef CategoryIdValue As Long)
        Dim name As String
        name = Family.Name
        ' With a non-negative CategoryIdValue, FindFamily ignores category, so any entry with the
        ' same name blocks the addition.
        If FindFamily(name, CategoryIdValue) >= 0 Then Exit Sub
        nFamily = nFamily + 1
        ' Sized to nFamily after the increment, which leaves one spare slot past the last valid
        ' entry at nFamily - 1.
        ReDim Preserve vFamilyName(nFamily)
        ReDim Preserve vFamilyId(nFamily)
        ReDim Preserve vFamilyCategory(nFamily)
        ReDim Preserve vFamilyCategoryId(nFamily)
        ReDim Preserve vFamilyLibraryPath(nFamily)
        vFamilyName(nFamily - 1) = name
        vFamilyId(nFamily - 1) = Family.Id
        vFamilyCategory(nFamily - 1) = CategoryName
        vFamilyCategoryId(nFamily - 1) = CategoryIdValue
        vFamilyLibraryPath(nFamily - 1) = ""
        ExchangeBridge.Statistics.nFamilies += 1
    End Sub
    Public Function FindFamilySymbols(ByVal name As String, ByVal CategoryIdValue As Long) As List(Of Integer)
        Dim ind As Integer
        Dim FamilySymbolPositions As New List(Of Integer)
        Dim stringUtl As New clStringUtl

        For ind = 0 To nFamilySymbol - 1
            ' The category test passes for every entry when CategoryIdValue is non-negative. Only
            ' a negative value filters: with -5, only entries whose id AreEqualIds accepts against
            ' -5 match, while with 12 every name match is returned. Names are compared after
            ' NoSpaces on both sides.
            If stringUtl.NoSpaces(vFamilySymbolName(ind).FamilySymbolName) = stringUtl.NoSpaces(name) And (CategoryConstants.AreEqualIds(vFamilySymbolCategoryId(ind), CategoryIdValue) Or CategoryIdValue >= 0) Then
                FamilySymbolPositions.Add(ind)
            End If
        Next ind
        Return FamilySymbolPositions
    End Function
    ''' <summary>
    ''' Returns the lowest matching position, or -1 when none matches.
    ''' </summary>
    Public Function FindFirstFamilySymbol(ByVal name As String, ByVal CategoryIdValue As Long) As Integer
        Dim FamilySymbolPositions As List(Of Integer) = FindFamilySymbols(name, CategoryIdValue)
        Dim ret As Integer = -1
        If (FamilySymbolPositions.Count > 0) Then
            ret = FamilySymbolPositions.First
        End If
        Return ret
    End Function
    Public Function FindFamilySymbol(ByVal name As String, ByVal familyName As String, ByVal CategoryIdValue As Long) As Integer
        Dim ind As Integer
        Dim stringUtl As New clStringUtl
        For ind = 0 To nFamilySymbol - 1
            ' Same rule as FindFamilySymbols, but the family name must also match after NoSpaces.
            ' It returns the first hit or -1.
            If stringUtl.NoSpaces(vFamilySymbolName(ind).FamilySymbolName) = stringUtl.NoSpaces(name) And stringUtl.NoSpaces(vFamilySymbolName(ind).FamilyName) = stringUtl.NoSpaces(familyName) And (CategoryConstants.AreEqualIds(vFamilySymbolCategoryId(ind), CategoryIdValue) Or CategoryIdValue >= 0) Then
                FindFamilySymbol = ind
                Exit Function
            End If
        Next ind
        FindFamilySymbol = -1
    End Function
    Public Function GetLoadedFamilySymbolCount() As Integer
        GetLoadedFamilySymbolCount = nFamilySymbol
    End Function
    ''' <summary>
    ''' No bounds check. An index beyond the array throws, and one between the count and the array
    ''' end returns an unused slot.
    ''' </summary>
    Public Function GetLoadedFamilySymbolId(ByRef LoadedFamilySymbolIndex As Integer) As ElementId
        GetLoadedFamilySymbolId = vFamilySymbolId(LoadedFamilySymbolIndex)
    End Function
    Public Function GetLoadedFamilySymbolCategory(ByRef LoadedFamilySymbolIndex As Integer) As String
        GetLoadedFamilySymbolCategory = vFamilySymbolCategory(LoadedFamilySymbolIndex)
    End Function
    Public Function FindFamily(ByVal name As String, ByVal CategoryIdValue As Long) As Integer
        Dim ind As Integer
        For ind = 0 To nFamily - 1
            ' Family names are compared case-insensitively and without NoSpaces. The category rule
            ' is the same as in FindFamilySymbols.
            If vFamilyName(ind) = name And (CategoryConstants.AreEqualIds(vFamilyCategoryId(ind), CategoryIdValue) Or CategoryIdValue >= 0) Then
                FindFamily = ind
                Exit Function
            End If
        Next ind
        FindFamily = -1
    End Function
    Public Function GetLoadedFamilyCount() As Integer
        GetLoadedFamilyCount = nFamily
    End Function
    Public Function GetLoadedFamilyId(ByRef LoadedFamilyIndex As Integer) As ElementId
        GetLoadedFamilyId = vFamilyId(LoadedFamilyIndex)
    End Function
    Public Sub SetLoadedFamilyId(ByRef LoadedFamilyIndex As Integer, id As ElementId)
        vFamilyId(LoadedFamilyIndex) = id
    End Sub
    Public Function GetLoadedFamilyCategory(ByRef LoadedFamilyIndex As Integer) As String
        GetLoadedFamilyCategory = vFamilyCategory(LoadedFamilyIndex)
    End Function
    Public Function GetLoadedFamilyCategoryId(ByRef LoadedFamilyIndex As Integer) As Long
        GetLoadedFamilyCategoryId = vFamilyCategoryId(LoadedFamilyIndex)
    End Function
    ''' <summary>
    ''' Resolves the folder through FindSectionFolder only on the first call for a family. A failed
    ''' lookup is cached as "???" so it is not repeated, and it is reported as "". LibraryName is
    ''' ignored once a value is cached.
    ''' </summary>
    Public Function GetLoadedLibraryPath(ByRef LoadedFamilyIndex As Integer, LibraryName As String) As String
        If Len(vFamilyLibraryPath(LoadedFamilyIndex)) = 0 Then
            vFamilyLibraryPath(LoadedFamilyIndex) = SectionLoader.FindSectionFolder(LibraryName)
            If vFamilyLibraryPath(LoadedFamilyIndex) = "" Then
                vFamilyLibraryPath(LoadedFamilyIndex) = "???"
            End If
        End If
        If vFamilyLibraryPath(LoadedFamilyIndex) = "???" Then
            GetLoadedLibraryPath = ""
        Else
            GetLoadedLibraryPath = vFamilyLibraryPath(LoadedFamilyIndex)
        End If
    End Function
    ''' <summary>
    ''' Appends one element with exact-size arrays. It takes its material name from m_MaterName at
    ''' call time.
    ''' </summary>
    Public Sub AddElem(ByRef elemNum As Integer, ByRef elemId As ElementId, ByRef elemSec As Integer)
        nSecElem = nSecElem + 1
        ReDim Preserve vElemNum(nSecElem - 1), vSecElemId(nSecElem - 1), vElemSec(nSecElem - 1), vElemMat(nSecElem - 1)
        vElemNum(nSecElem - 1) = elemNum
        vSecElemId(nSecElem - 1) = elemId
        vElemSec(nSecElem - 1) = elemSec
        vElemMat(nSecElem - 1) = m_MaterName
    End Sub

    ''' <summary>
    ''' Appends one section with exact-size arrays. The section starts not created and takes the
    ''' current m_MaterType and m_MaterName.
    ''' </summary>
    Private Sub AddSec(ByRef name As SecRSFullDesc, ByRef nameRobot As String, ByRef dim1 As Double, ByRef dim2 As Double, ByRef dim3 As Double)
        nSec = nSec + 1
        ReDim Preserve vSecFullDesc(nSec - 1), vSecMater(nSec - 1), vSecMaterName(nSec - 1), vSecName(nSec - 1), vSecCreated(nSec - 1), vSecDim1(nSec - 1), vSecDim2(nSec - 1), vSecDim3(nSec - 1)
        vSecFullDesc(nSec - 1) = name
        vSecMater(nSec - 1) = m_MaterType
        vSecMaterName(nSec - 1) = m_MaterName
        vSecName(nSec - 1) = nameRobot
        vSecDim1(nSec - 1) = dim1
        vSecDim2(nSec - 1) = dim2
        vSecDim3(nSec - 1) = dim3
        vSecCreated(nSec - 1) = False
    End Sub

    ''' <summary>
    ''' Linear search by SecRSFullDesc equality, which ignores case. On a match, the given Robot
    ''' name and dimensions are discarded and the existing index is returned. Otherwise a new
    ''' section is added at index nSec - 1.
    ''' </summary>
    Friend Function GetOrAddSection(ByVal name As SecRSFullDesc, ByVal nameRobot As String, ByVal dim1 As Double, ByVal dim2 As Double, ByVal dim3 As Double) As Integer
        Dim ind As Integer
        Dim pos As Integer = -1
        For ind = 0 To nSec - 1
            If name = vSecFullDesc(ind) Then
                pos = ind
                Exit For
            End If
        Next ind
        If pos < 0 Then
            AddSec(name, nameRobot, dim1, dim2, dim3)
            pos = nSec - 1
        End If
        GetOrAddSection = pos
    End Function

    ''' <summary>
    ''' Appends without checking for duplicates. Arrays are sized to the old count before writing at
    ''' that index, so no spare slot is left.
    ''' </summary>
    Public Sub AddFooting(ByVal Footing As FamilySymbol)
        Dim name As String
        name = Footing.Name
        ReDim Preserve vFootingName(nFooting), vFootingId(nFooting)
        vFootingName(nFooting) = name
        vFootingId(nFooting) = Footing.Id
        nFooting += 1
        ExchangeBridge.Statistics.nFootings += 1
    End Sub
    ''' <summary>
    ''' Returns the first footing whose name matches ignoring case. symbolId is left untouched when
    ''' nothing matches.
    ''' </summary>
    Public Function GetFootingId(ByVal footingName As String, ByRef symbolId As ElementId) As Boolean
        Dim ind As Integer
        GetFootingId = False
        For ind = 0 To nFooting - 1
            If UCase(vFootingName(ind)) = UCase(footingName) Then
                symbolId = vFootingId(ind)
                GetFootingId = True
                Exit Function
            End If
        Next ind
    End Function
    ''' <summary>
    ''' The default is the first footing added, available only once nFooting &gt; 0.
    ''' </summary>
    Public Function GetDefaultFootingId(ByRef symbolId As ElementId) As Boolean
        GetDefaultFootingId = False
        If nFooting > 0 Then
            symbolId = vFootingId(0)
            GetDefaultFootingId = True
        End If
    End Function
    ''' <summary>
    ''' Appends without a duplicate check and stores the thickness converted by MetersPerFoot. A
    ''' thickness of 0.5 becomes 0.1524.
    ''' </summary>
    Public Sub AddWallType(ByVal WallType As WallType)
        Dim name As String
        name = WallType.Name
        nWallType = nWallType + 1
        ReDim Preserve vWallTypeName(nWallType), vWallTypeId(nWallType), vWallTypeThickness(nWallType)
        vWallTypeName(nWallType - 1) = name
        vWallTypeId(nWallType - 1) = WallType.Id
        vWallTypeThickness(nWallType - 1) = RevitFamilyUtils.GetWallTypeThickness(WallType) * MetersPerFoot
        ExchangeBridge.Statistics.nWallTypes += 1
    End Sub
    ''' <summary>
    ''' Counted under the same nFootings statistic as AddFooting. No thickness is stored.
    ''' </summary>
    Public Sub AddContFootType(ByVal ContFootType As ContFootingType)
        Dim name As String
        name = ContFootType.Name
        nContFootType = nContFootType + 1
        ReDim Preserve vContFootTypeName(nContFootType), vContFootTypeId(nContFootType)
        vContFootTypeName(nContFootType - 1) = name
        vContFootTypeId(nContFootType - 1) = ContFootType.Id
        ExchangeBridge.Statistics.nFootings += 1
    End Sub
    Public Sub AddFloorType(ByVal FloorType As FloorType)
        Dim name As String
        name = FloorType.Name
        nFloorType = nFloorType + 1
        ReDim Preserve vFloorTypeName(nFloorType), vFloorTypeId(nFloorType), vFloorTypeThickness(nFloorType)
        vFloorTypeName(nFloorType - 1) = name
        vFloorTypeId(nFloorType - 1) = FloorType.Id
        vFloorTypeThickness(nFloorType - 1) = RevitFamilyUtils.GetFloorTypeThickness(FloorType) * MetersPerFoot
        ExchangeBridge.Statistics.nFloorTypes += 1
    End Sub
    ''' <summary>
    ''' Skips name matches whose id no longer resolves to an element and keeps searching. It returns
    ''' Nothing if no match resolves.
    ''' </summary>
    Public Function FindWallTypeByName(ByVal WallName As String) As WallType
        Dim ind As Integer
        FindWallTypeByName = Nothing
        For ind = 0 To nWallType - 1
            If UCase(vWallTypeName(ind)) = UCase(WallName) Then
                FindWallTypeByName = SectionLoader.ActiveDocument.Element(vWallTypeId(ind))
                If Not FindWallTypeByName Is Nothing Then
                    Exit Function
                End If
            End If
        Next ind
    End Function
    Public Function FindFloorTypeByName(ByVal FloorName As String) As FloorType
        Dim ind As Integer
        FindFloorTypeByName = Nothing
        For ind = 0 To nFloorType - 1
            If UCase(vFloorTypeName(ind)) = UCase(FloorName) Then
                FindFloorTypeByName = SectionLoader.ActiveDocument.Element(vFloorTypeId(ind))
                If Not FindFloorTypeByName Is Nothing Then
                    Exit Function
                End If
            End If
        Next ind
    End Function

    ''' <summary>
    ''' Joins the dimensions with "x" and stops at the first zero, so a later non-zero value is
    ''' dropped. Str prefixes non-negative numbers with a space: dims 10, 5, 0 give " 10x 5", and
    ''' dim1 = 0 gives "".
    ''' </summary>
    Private Sub FormSecNameRS(ByRef SecName As Object, ByVal dim1 As Double, ByVal dim2 As Double, ByVal dim3 As Double)
        Dim dimStr As String
        SecName = ""
        If dim1 = 0 Then Exit Sub
        dimStr = Str(dim1)
        SecName = SecName + dimStr
        If dim2 = 0 Then Exit Sub
        dimStr = Str(dim2)
        SecName = SecName + "x"
        SecName = SecName + dimStr
        If dim3 = 0 Then Exit Sub
        dimStr = Str(dim3)
        SecName = SecName + "x"
        SecName = SecName + dimStr
    End Sub

    ''' <summary>
    ''' Renames HSS profiles. With Dim4 = 0 the dimensions shift (Dim3 to Dim4, Dim2 to Dim3) and
    ''' the result is square. Otherwise equal Dim2 and Dim3 mean square (HSSQ) and unequal mean
    ''' rectangular (HSRE). Returns False for non-HSS labels, yet still rewrites Section from the
    ''' lowercased label.
    ''' </summary>
    Private Function ReformatHollowSection(ByRef Section As Object, ByRef Dim1 As Object, ByRef Dim2 As Object, ByRef Dim3 As Object, ByRef Dim4 As Object) As Boolean
        Dim secName As String
        ReformatHollowSection = True
        ' Lowercasing does not defeat the "HSS" test, because Option Compare Text compares
        ' case-insensitively.
        Dim1 = LCase(Dim1)
        If Dim1 = "HSS" Then
            If Dim4 = 0 Then
                Dim1 = "HSSQ"
                Dim4 = Dim3
                Dim3 = Dim2
            Else
                If Dim2 = Dim3 Then
                    Dim1 = "HSSQ"
                Else
                    Dim1 = "HSRE"
                End If
            End If
        Else
            ReformatHollowSection = False
        End If

        ' secName starts with the space from Str. Dim2 4, Dim3 0.25, Dim4 0 therefore yields "HSSQ
        ' 4x 4x .25", with two spaces after the label.
        FormSecNameRS(secName, CDbl(Dim2), CDbl(Dim3), CDbl(Dim4))
        Section = Dim1 + " " + secName
    End Function

    ''' <summary>
    ''' Splits a name into the label before the first digit or dot, the trimmed dimension text and
    ''' up to three numbers. For "RECT 200x100", the label is "RECT", DimText is "200x100", Dim1 is
    ''' 200 and Dim2 is 100. Dim3 is 0, because the position reaches 13 and Right returns "".
    ''' SecNameRS then becomes " 200x 100".
    ''' </summary>
    Friend Sub SplitSectionName(ByVal Section As String, ByRef LabelName As Object, ByRef DimText As Object, ByRef SecNameRS As Object, ByRef Dim1 As Object, ByRef Dim2 As Object, ByRef Dim3 As Object)
        Dim ind As Integer
        Dim secLen As Integer
        Dim dimStr As String
        ind = 1
        Dim1 = 0
        Dim2 = 0
        Dim3 = 0
        secLen = Len(Section)
        ind = FindNumberStart(Section, ind)
        LabelName = Left(Section, ind - 1)
        LabelName = Trim(LabelName)
        DimText = Right(Section, secLen - ind + 1)
        DimText = Trim(DimText)
        dimStr = Right(Section, secLen - ind + 1)
        ReadNumber(Section, dimStr, ind, Dim1)
        ind = FindNumberStart(Section, ind)
        dimStr = Right(Section, secLen - ind + 1)
        ReadNumber(Section, dimStr, ind, Dim2)
        ind = FindNumberStart(Section, ind)
        dimStr = Right(Section, secLen - ind + 1)
        ReadNumber(Section, dimStr, ind, Dim3)
        FormSecNameRS(SecNameRS, CDbl(Dim1), CDbl(Dim2), CDbl(Dim3))
    End Sub

    ''' <summary>
    ''' True only for a one-character string that is an ASCII digit. Empty or longer input gives
    ''' False.
    ''' </summary>
    Private Function IsDigitChar(ByVal ch As String) As Boolean
        Dim ind As Integer
        Dim digits As String
        IsDigitChar = False
        If Len(ch) = 1 Then
            digits = "0123456789"
            For ind = 1 To Len(digits)
                If Mid(digits, ind, 1) = ch Then
                    IsDigitChar = True
                End If
            Next ind
        End If
    End Function

    ''' <summary>
    ''' Returns the position of the first digit or dot at or after startPos, or Len(text) + 1 if
    ''' there is none.
    ''' </summary>
    Private Function FindNumberStart(ByRef text As Object, ByRef startPos As Object) As Integer
        Dim ind As Integer
        For ind = startPos To Len(text)
            If IsDigitChar(Mid(text, ind, 1)) Then
                Exit For
            End If
            If Mid(text, ind, 1) = "." Then
                Exit For
            End If
        Next ind
        FindNumberStart = ind
    End Function

    ''' <summary>
    ''' Returns the first position at or after startPos that is neither a digit nor a dot, or
    ''' Len(text) + 1 when the number runs to the end.
    ''' </summary>
    Private Function FindNumberEnd(ByRef text As Object, ByRef startPos As Object) As Integer
        Dim ind As Integer
        For ind = startPos To Len(text)
            If Mid(text, ind, 1) <> "." AndAlso Not IsDigitChar(Mid(text, ind, 1)) Then
                Exit For
            End If
        Next ind
        FindNumberEnd = ind
    End Function

    ''' <summary>
    ''' Val reads the leading number of numText: 200 from "200x100", and 0 from "". pos then moves
    ''' past that number in text, so numText must be the tail of text starting at pos.
    ''' </summary>
    Private Sub ReadNumber(ByRef text As Object, ByRef numText As Object, ByRef pos As Object, ByRef value As Object)
        value = Val(numText)
        pos = FindNumberEnd(text, pos)
    End Sub

    ''' <summary>
    ''' labData is late-bound under Option Strict Off, so a missing FindAlias member fails at run
    ''' time. Any exception yields False with an empty alias.
    ''' </summary>
    Public Function FindRevitAlias(ByRef labData As Object, ByRef RevitAliasName As String) As Boolean
        FindRevitAlias = False
        Try
            FindRevitAlias = labData.FindAlias("NAME_REVIT", RevitAliasName)
        Catch ex As Exception
            RevitAliasName = ""
            FindRevitAlias = False
        End Try
    End Function

    ''' <summary>
    ''' Unlike FormSecNameRS, zero dimensions are skipped rather than ending the name, and Format
    ''' adds no leading space. "HEA" with 200, 0, 10 gives "HEA 200x10", and all zeros return the
    ''' label alone.
    ''' </summary>
    Friend Function BuildDimensionSuffix(ByVal labelName As String, ByVal dim1 As Double, ByVal dim2 As Double, ByVal dim3 As Double) As String
        Dim firstDim As Boolean = True
        Dim value As String
        Dim dimValue As Double
        Dim ret As String
        Dim ind As Integer
        ret = labelName
        For ind = 1 To 3
            dimValue = dim1
            If ind = 2 Then
                dimValue = dim2
            End If
            If ind = 3 Then
                dimValue = dim3
            End If
            If Not dimValue = 0 Then
                If firstDim Then
                    ret = ret + " "
                    firstDim = False
                Else
                    ret = ret + "x"
                End If
                value = Format(dimValue, "")
                ret = ret + value
            End If
        Next ind
        BuildDimensionSuffix = ret
    End Function

    ''' <summary>
    ''' Silently does nothing when the symbol has no parameter for dimName or the parameter is
    ''' read-only. The value is written as given, with no unit conversion.
    ''' </summary>
    Friend Sub SetSectionDimension(ByVal symbol As FamilySymbol, ByVal dimName As String, ByVal dimValue As Double)
        Dim param As Parameter
        param = ExchangeBridge.RevitParameters.GetParameterBySectionDim(symbol, dimName)
        If (Not param Is Nothing) Then
            If (Not param.IsReadOnly) Then
                param.[Set](dimValue)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Inserts one space before the first digit only. "HEA200" becomes "HEA 200", "IPE200x100"
    ''' becomes "IPE 200x100", and a name starting with a digit gets a leading space.
    ''' </summary>
    Friend Function InsertSpaceBeforeDigits(ByVal labelName As String) As String
        Dim secLen As Integer
        Dim ind As Integer
        Dim ch As Char
        Dim word As Boolean
        Dim hex As String

        secLen = labelName.Length
        word = False
        hex = ""
        For ind = 1 To secLen
            ' Mid returns the rest of the string from ind, and assigning it to a Char keeps only
            ' its first character.
            ch = Mid(labelName, ind)
            If word = False Then
                Dim z1 As Integer
                Dim z2 As Integer
                Dim zz As Integer
                z1 = Asc("0")
                z2 = Asc("9")
                zz = Asc(ch)
                If (z1 <= zz And zz <= z2) Then
                    hex = hex & " "
                    word = True
                End If
            End If
            hex = hex & ch
        Next ind
        InsertSpaceBeforeDigits = hex
    End Function
End Module
End Namespace
