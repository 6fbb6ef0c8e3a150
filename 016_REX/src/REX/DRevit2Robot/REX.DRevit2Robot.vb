' Reads, binds and writes the Revit parameters that tie Revit elements to Robot numbers, and reads
' and writes footing dimensions from element and type parameters. Parameter lookups first try a
' stored shared-parameter GUID, then a built-in enum, then a scan by definition name, and they
' return Nothing rather than throwing. RevitParametersInit must run first, because it creates the
' name cache and the Robot-id map that the lookups and the ID methods use.
' SetRMUserNumberInstanceBinding and GetExtensionsParameterGUID fill the GUID fields from shared
' definitions. SetIDParameters, RegisterIDParameters and ResetIDParameters write the ids and fill
' robotIdMap, which GetRevitIdFromRobotId reads back.
Option Compare Text

Imports System.IO
Imports Autodesk.Revit.DB


Namespace REX.DRevit2Robot

Partial Public Class clRevitParameters

    ''' <summary>
    ''' When True, DebugMsg shows a message box on each call; otherwise DebugMsg only advances
    ''' PAR_Stage.
    ''' </summary>
    Public PAR_Debug As Boolean
    Public Const REX_RevitName As String = "Revit"
    Public Const REX_FileRevit2RobotParams As String = "RMParams.txt"
    ''' <summary>
    ''' GetREXParamsName combines this base name with the release and ".txt".
    ''' </summary>
    Public Const REX_FileREXParams As String = "REXParams"

    ''' <summary>
    ''' GetExtensionsParameterGUID joins this group with the release, giving "Extensions.2011".
    ''' </summary>
    Public Const PAR_REX_GROUP As String = "Extensions"
    Public Const PAR_REX_EXTENSIONS As String = "Extensions.Extensions"
    ''' <summary>
    ''' Shared definition group used for every RM and RS link parameter in this class.
    ''' </summary>
    Public Const PAR_RM_GROUP As String = "RM Link"
    Public Const PAR_RM_UNUM As String = "RM User Number"
    Public Const PAR_RM_UNIQUEID As String = "RM Unique Id"
    Public Const PAR_RM_UNIQUEID_UPDATE As String = "RM Unique Id Update"
    Public Const PAR_RM_UNIQUEID_LIST As String = "RM Unique Id List"
    Public Const PAR_RS_UNIQUEID As String = "RS Unique Id"
    Public Const PAR_RM_UNUM_BAR As String = "RM Bar_"
    Public Const PAR_RM_IS_REVERSED As String = "RM Is Reversed"
    ''' <summary>
    ''' Debug step counter: AssignSharedParameterFile resets it to 0 and each DebugMsg call
    ''' increments it.
    ''' </summary>
    Public PAR_Stage As Integer

    ''' <summary>
    ''' RevitParametersInit clears this field. ExtDefinitionBindingExist and
    ''' TraverseParameterBindings dereference it, so it must be assigned before either of them runs.
    ''' </summary>
    Public ParameterBindings As BindingMap
    Public DefinitionFile As DefinitionFile

    ''' <summary>
    ''' These GUIDs are stored when the matching shared definition is found during binding. The
    ''' Get...ByGUID lookups try them before falling back to a name.
    ''' </summary>
    Public ParRMUnumGUID As Guid
    Public ParRMUniqueIdGUID As Guid
    Public ParRMUniqueIdUpdateGUID As Guid
    Public ParRMUniqueIdListGUID As Guid
    Public ParRSUniqueIdGUID As Guid
    Public ParRMIsReversedGUID As Guid
    Public ParREXExtensionsGUID As Guid

    Private registeredIds As Collection
    ''' <summary>
    ''' Holds names that have already reached the full name scan, so later calls with the same name
    ''' skip the GUID mapping step.
    ''' </summary>
    Private searchedParNames As Collection
    ''' <summary>
    ''' Maps the trimmed decimal text of a Robot id to a Revit ElementId. An existing key is never
    ''' replaced, so the first element registered for an id keeps it.
    ''' </summary>
    Private robotIdMap As Collection


    ' Initialization
    Public Sub RevitParametersInit()
        ' Must run before any name lookup or ID registration, because those call Contains on the
        ' Collections created here. Calling it again drops every cached name and every Robot id
        ' mapping.
        ParameterBindings = Nothing
        DefinitionFile = Nothing
        registeredIds = New Collection
        searchedParNames = New Collection
        robotIdMap = New Collection
    End Sub

    '
    ' Get Revit parameter Definition
    '
    Function GetParameterByDefinitionName(ByVal Element As Element, ByVal parName As String) As Parameter
        ' Resolution order is: the shared GUID (only for names not yet in searchedParNames that
        ' MapDefinitionName2GUID can map), then a built-in release enum, then a reverse scan by
        ' name. Any exception ends the search and returns Nothing.
        GetParameterByDefinitionName = Nothing
        Dim parGuid As Guid
        Try
            Dim bidList As BuiltInParameter = Nothing
            Dim i As Integer
            Dim par As Parameter

            ' BuiltIn Parameter
            If Not Element Is Nothing Then
                ' A name that reached the scan once skips the GUID step on every later call, even
                ' for other elements.
                If Not (searchedParNames.Contains(parName)) AndAlso MapDefinitionName2GUID(parName, parGuid) Then
                    GetParameterByDefinitionName = GetParameterOnlyByGUID(Element, parGuid)
                End If

                ' Definition Name
                If GetParameterByDefinitionName Is Nothing Then
                    ' Returns 0 for names that are not release names. For example, "top mx"
                    ' normalises to "TOP MX" and maps to STRUCTURAL_TOP_RELEASE_MX.
                    bidList = ParameterDefinitionName2Enum(parName)
                    If bidList <> 0 Then
                        GetParameterByDefinitionName = GetParameterByEnumInteger(Element, bidList)
                    Else
                        ' The Contains guard is needed because Collection.Add throws on a
                        ' duplicate key.
                        If Not (searchedParNames.Contains(parName)) Then searchedParNames.Add(CObj(parName), parName)
                        Dim vEnum As IEnumerator
                        i = Element.Parameters.Size
                        ' The scan runs from the end and stops at the first hit, so when names
                        ' repeat, the parameter that is last in forward order is returned.
                        vEnum = Element.Parameters.ReverseIterator()
                        vEnum.Reset()
                        While vEnum.MoveNext And GetParameterByDefinitionName Is Nothing
                            par = CType(vEnum.Current, Parameter)
                            ' Option Compare Text makes this equality ignore case, so "width"
                            ' matches a definition named "Width".
                            If par.Definition.Name = parName Then
                                GetParameterByDefinitionName = par
                                Exit While
                            End If
                        End While
                        par = Nothing
                    End If
                End If
            End If
        Catch ex As Exception
        End Try
    End Function

    '
    ' Get Revit parameter Type
    '
    Function GetParameterByDefinitionType(ByVal Element As Element, ByVal parType As ParameterType) As Parameter
        ' Returns the parameter whose definition has the given type, scanning from the end so that
        ' the last one in forward order wins. Returns Nothing when none matches, when Element is
        ' Nothing, or on any exception.
        GetParameterByDefinitionType = Nothing
        Try
            Dim i As Integer = 0

            ' Checking the parameters
            If Not Element Is Nothing Then
                If GetParameterByDefinitionType Is Nothing Then
                    Dim vEnum As IEnumerator
                    Dim iCount As Integer
                    Dim par As Parameter
                    iCount = Element.Parameters.Size
                    vEnum = Element.Parameters.ReverseIterator()
                    vEnum.Reset()
                    While vEnum.MoveNext And GetParameterByDefinitionType Is Nothing
                        par = CType(vEnum.Current, Parameter)
                        If par.Definition.ParameterType = parType Then
                            GetParameterByDefinitionType = par
                            Exit While
                        End If
                    End While
                    par = Nothing
                End If
            End If
        Catch ex As Exception
        End Try
    End Function

    '
    ' Get Revit parameter (Enum and Name)
    '
    Function GetParameterByEnum(ByVal Element As Element, ByVal parNum As BuiltInParameter, ByVal parEnglishName As String) As Parameter
        ' Tries the enum overload first and falls back to the name only when the English name is
        ' not blank after trimming, so "  " never triggers a name search.
        GetParameterByEnum = GetParameterByEnum(Element, parNum)
        If GetParameterByEnum Is Nothing AndAlso Trim(parEnglishName) <> "" Then
            GetParameterByEnum = GetParameterByDefinitionName(Element, parEnglishName)
        End If
    End Function

    '
    ' Get Revit parameter (By name)
    '
    Function GetParameterBySectionDim(ByVal Element As Element, ByVal parName As String) As Parameter
        GetParameterBySectionDim = GetParameterByDefinitionName(Element, parName)
    End Function

    '
    ' Get Revit parameter (By name)
    '
    Function GetParameterByFootingDim(ByVal Element As Element, ByVal parName As String) As Parameter
        ' The footing dimension methods call this with plain names such as "Width", "Length" and
        ' "Thickness".
        GetParameterByFootingDim = GetParameterByDefinitionName(Element, parName)
    End Function

    '
    ' Get Revit parameter angle
    '
    Function GetParameterByTypeAngle(ByVal Element As Element, ByVal parName As String) As Parameter
        ' The parameter type takes priority: the first Angle parameter found from the end is
        ' returned even if its name differs from parName. The name is used only when the element
        ' has no angle parameter.
        GetParameterByTypeAngle = GetParameterByDefinitionType(Element, ParameterType.Angle)
        If GetParameterByTypeAngle Is Nothing Then GetParameterByTypeAngle = GetParameterByDefinitionName(Element, parName)
    End Function

    '
    ' Get Revit material
    '
    Function GetParameterByTypeMaterial(ByVal Element As Element, ByVal parName As String) As Parameter
        ' Same priority as the angle lookup: any Material-typed parameter wins over a parameter
        ' that only matches parName.
        GetParameterByTypeMaterial = GetParameterByDefinitionType(Element, ParameterType.Material)
        If GetParameterByTypeMaterial Is Nothing Then GetParameterByTypeMaterial = GetParameterByDefinitionName(Element, parName)
    End Function

    '
    ' Get Revit parameter RMUnum
    '
    Function GetUserNumberParameterByGUID(ByVal Element As Element) As Parameter
        ' This GUID-then-name pattern repeats in each RM and RS getter below. The name lookup runs
        ' only when the GUID lookup returns Nothing.
        GetUserNumberParameterByGUID = GetParameterOnlyByGUID(Element, ParRMUnumGUID)
        If GetUserNumberParameterByGUID Is Nothing Then
            GetUserNumberParameterByGUID = GetParameterByDefinitionName(Element, PAR_RM_UNUM)
        End If
    End Function

    '
    ' Get Revit parameter RMUniqueId
    '
    Function GetUniqueIDParameterByGUID(ByVal Element As Element) As Parameter
        GetUniqueIDParameterByGUID = GetParameterOnlyByGUID(Element, ParRMUniqueIdGUID)
        If GetUniqueIDParameterByGUID Is Nothing Then
            GetUniqueIDParameterByGUID = GetParameterByDefinitionName(Element, PAR_RM_UNIQUEID)
        End If
    End Function

    '
    ' Get Revit parameter RMUniqueIdUpdate
    '
    Function GetUniqueIDUpdateParameterByGUID(ByVal Element As Element) As Parameter
        GetUniqueIDUpdateParameterByGUID = GetParameterOnlyByGUID(Element, ParRMUniqueIdUpdateGUID)
        If GetUniqueIDUpdateParameterByGUID Is Nothing Then
            GetUniqueIDUpdateParameterByGUID = GetParameterByDefinitionName(Element, PAR_RM_UNIQUEID_UPDATE)
        End If
    End Function

    '
    ' Get Revit parameter RMUniqueIdList
    '
    Function GetUniqueIDListParameterByGUID(ByVal Element As Element) As Parameter
        GetUniqueIDListParameterByGUID = GetParameterOnlyByGUID(Element, ParRMUniqueIdListGUID)
        If GetUniqueIDListParameterByGUID Is Nothing Then
            GetUniqueIDListParameterByGUID = GetParameterByDefinitionName(Element, PAR_RM_UNIQUEID_LIST)
        End If
    End Function

    '
    ' Get Revit parameter RSUniqueId
    '
    Function GetRSUniqueIDParameterByGUID(ByVal Element As Element) As Parameter
        GetRSUniqueIDParameterByGUID = GetParameterOnlyByGUID(Element, ParRSUniqueIdGUID)
        If GetRSUniqueIDParameterByGUID Is Nothing Then
            GetRSUniqueIDParameterByGUID = GetParameterByDefinitionName(Element, PAR_RS_UNIQUEID)
        End If
    End Function

    '
    ' Get Revit parameter RMIsReversed
    '
    Function GetRMIsReversedParameterByGUID(ByVal Element As Element) As Parameter
        GetRMIsReversedParameterByGUID = GetParameterOnlyByGUID(Element, ParRMIsReversedGUID)
        If GetRMIsReversedParameterByGUID Is Nothing Then
            GetRMIsReversedParameterByGUID = GetParameterByDefinitionName(Element, PAR_RM_IS_REVERSED)
        End If
    End Function

    '
    ' Check the copied Revit object
    '
    Function IsCopiedRevitElement(Element As Element) As Boolean
        ' Compares the stored RS Unique Id with the element's current id. For example, stored 1234
        ' against id 5678 gives True. A value of 0, as left by ResetRSIDParameter, also gives True
        ' for any element with a nonzero id. A missing parameter gives False.
        Dim par As Parameter = GetRSUniqueIDParameterByGUID(Element)
        Dim rsId As Integer
        IsCopiedRevitElement = False
        If par Is Nothing = False Then
            rsId = par.AsInteger
            If rsId <> Element.Id.IntegerValue Then IsCopiedRevitElement = True
        End If
    End Function

    ''' <summary>
    ''' Returns exactly the IsCopiedRevitElement result for the element.
    ''' </summary>
    Function IsNewRevitElement(Element As Element) As Boolean
        Dim res As Boolean
        res = IsCopiedRevitElement(Element)
        IsNewRevitElement = res
    End Function

    '
    ' Register new ID
    '
    Private Sub RegisterNewID(oElement As Element, iID As Integer)
        ' Adds a positive Robot id to BarIds for column and framing categories, or to BarRuids for
        ' foundation, wall and floor categories. Ids of 0 or below are ignored, and only
        ' categories with negative ids are examined.
        Dim catId As ElementId

        If iID <= 0 Then Exit Sub
        catId = oElement.Category.Id
        If catId.IntegerValue >= 0 Then Exit Sub

        If App.Constants.CategoryConstants.IsBuiltInCategory(catId, BuiltInCategory.OST_StructuralColumns) Then
            RevitRobotExchange.ExchangeBridge.BarIds.Add(iID)
        ElseIf App.Constants.CategoryConstants.IsBuiltInCategory(catId, BuiltInCategory.OST_StructuralFraming) Then
            RevitRobotExchange.ExchangeBridge.BarIds.Add(iID)
        ElseIf App.Constants.CategoryConstants.IsBuiltInCategory(catId, BuiltInCategory.OST_StructuralFoundation) Then
            RevitRobotExchange.ExchangeBridge.BarRuids.Add(iID)
        ElseIf App.Constants.CategoryConstants.IsBuiltInCategory(catId, BuiltInCategory.OST_Walls) Then
            RevitRobotExchange.ExchangeBridge.BarRuids.Add(iID)
        ElseIf App.Constants.CategoryConstants.IsBuiltInCategory(catId, BuiltInCategory.OST_Floors) Then
            RevitRobotExchange.ExchangeBridge.BarRuids.Add(iID)
        Else
            iID = oElement.Id.IntegerValue
        End If
    End Sub

    '
    ' Set IDs values to the Revit element
    '
    Sub SetIDParameters(Element As Element, RM_UserNumber As Integer, RM_UniqueID As Integer)
        ' Possibility to insert an element with an empty category; it's not our case
        If Element.Category Is Nothing Then Exit Sub

        ' Write order is: user number; unique id, together with the RUID synchronizer and
        ' robotIdMap; the update parameter outside selection mode; RS Unique Id set to the
        ' element's own id; then bar list registration.
        Dim par As Parameter = GetUserNumberParameterByGUID(Element)
        If Not par Is Nothing Then SetIntValue(par, RM_UserNumber)
        par = GetUniqueIDParameterByGUID(Element)
        If Not par Is Nothing Then
            ' The synchronizer receives the new RUID before the parameter value is overwritten.
            If RevitRobotExchange.ExchangeBridge.RuidSynchronizer Is Nothing = False Then
                RevitRobotExchange.ExchangeBridge.RuidSynchronizer.SetNewRUID(Element.Id, RM_UniqueID)
            End If
            ' From Robot 19.5 onwards, both the parameter and the map key use RM_UniqueID; older
            ' versions use the user number for both. For example, user number 12 and unique id 340
            ' give a value and key of 340 on newer versions, and 12 on older ones.
            If RobotVersionChecks.RobotVersionCache.IsVersion19Point5Plus() Then
                SetIntValue(par, RM_UniqueID)
                ' Str(340) returns " 340" with a leading space. The Trim makes the key match the
                ' one built in GetRevitIdFromRobotId.
                If Not robotIdMap.Contains(Trim(Str(RM_UniqueID))) Then robotIdMap.Add(Element.Id, Trim(Str(RM_UniqueID)))
            Else
                ' Standardni chovani systemu
                SetIntValue(par, RM_UserNumber)
                If Not robotIdMap.Contains(Trim(Str(RM_UserNumber))) Then robotIdMap.Add(Element.Id, Trim(Str(RM_UserNumber)))
            End If
        End If
        ' In Revit selection mode the update parameter and the bar id lists are left untouched.
        If Not RevitRobotExchange.ExchangeBridge.IsRevitSelectionMode Then
            par = GetUniqueIDUpdateParameterByGUID(Element)
            If Not par Is Nothing Then
                If RobotVersionChecks.RobotVersionCache.IsVersion19Point5Plus() Then
                    SetIntValue(par, RM_UniqueID)
                Else
                    ' Standardni chovani systemu
                    SetIntValue(par, RM_UserNumber)
                End If
            End If
        End If
        par = GetRSUniqueIDParameterByGUID(Element)
        ' Storing the element's own id here is what IsCopiedRevitElement later compares against.
        If Not par Is Nothing Then SetIntValue(par, Element.Id.IntegerValue)
        ' Both version branches pass RM_UniqueID here, so a unique id of 0 registers nothing.
        If Not RevitRobotExchange.ExchangeBridge.IsRevitSelectionMode Then RegisterNewID(Element, RM_UniqueID)
    End Sub

    '
    ' Register IDs values of the Revit element
    '
    Sub RegisterIDParameters(Element As Element)
        ' Possibility to insert an element with an empty category; it's not our case
        If Element.Category Is Nothing Then Exit Sub
        Dim par As Parameter
        Dim id As Integer
        ' Reads the unique id already stored on the element instead of writing one. Only the first
        ' element seen for a given id is mapped; a later element with the same id skips the map
        ' entry, the update parameter and the bar lists entirely.
        par = GetUniqueIDParameterByGUID(Element)
        If Not par Is Nothing Then
            id = par.AsInteger
            If Not robotIdMap.Contains(Trim(Str(id))) Then
                robotIdMap.Add(Element.Id, Trim(Str(id)))
                If Not RevitRobotExchange.ExchangeBridge.IsRevitSelectionMode Then
                    par = GetUniqueIDUpdateParameterByGUID(Element)
                    If Not par Is Nothing Then par.Set(id)
                    RegisterNewID(Element, id)
                End If
            End If
        End If

    End Sub

    '
    ' Reset IDs values of the Revit element
    '
    Sub ResetIDParameters(Element As Element)
        ' Last System ID
        If Not RevitRobotExchange.ExchangeBridge.RuidSynchronizer Is Nothing Then
            ' The synchronizer records the old RUID only for elements that do not count as copies.
            If IsCopiedRevitElement(Element) = False Then
                RevitRobotExchange.ExchangeBridge.RuidSynchronizer.SetOldRUID(Element)
            End If
        End If
        ' Before Robot 19.5 the ids are zeroed first. This happens ahead of the category check,
        ' but SetIDParameters itself exits when the category is Nothing.
        If RobotVersionChecks.RobotVersionCache.IsVersion19Point5Plus() = False Then SetIDParameters(Element, 0, 0)

        ' Possibility to insert an element with an empty category; it's not our case
        If Element.Category Is Nothing Then Exit Sub

        Dim UniqueID As Integer = 0
        ' Copies get user number 0, while originals keep their current number. The next call
        ' writes unique id 0 (or the user number on older versions) and resets RS Unique Id to the
        ' element's own id, so afterwards the element no longer counts as copied.
        If IsCopiedRevitElement(Element) = False Then UniqueID = GetElementUserNumber(Element)
        SetIDParameters(Element, UniqueID, 0)
    End Sub

    '
    ' Reset RS IDs values of the Revit element
    '
    Sub ResetRSIDParameter(Element As Element)
        ' Possibility to insert an element with an empty category; it's not our case
        If Element.Category Is Nothing Then Exit Sub
        ' After this the element is reported as copied, since 0 differs from any nonzero element
        ' id.
        Dim par As Parameter = GetRSUniqueIDParameterByGUID(Element)
        If Not par Is Nothing Then par.Set(0)
    End Sub

    '
    ' Get User Number
    '
    Function GetElementUserNumber(ByVal Element As Element)
        ' The function has no declared return type, so it returns Object. A zero integer reading
        ' falls back to AsDouble, and a missing parameter yields 0.
        Dim par As Parameter
        GetElementUserNumber = 0
        par = GetUserNumberParameterByGUID(Element)
        If Not par Is Nothing Then
            GetElementUserNumber = par.AsInteger
            If GetElementUserNumber = 0 Then GetElementUserNumber = par.AsDouble
        End If
    End Function

    ''' <summary>
    ''' Returns ElementId(0) for an unknown Robot id, so callers must test for 0 rather than
    ''' Nothing. The key is built as in SetIDParameters, for example "340".
    ''' </summary>
    Function GetRevitIdFromRobotId(RobotId As Integer) As ElementId
        GetRevitIdFromRobotId = New ElementId(0)
        If robotIdMap.Contains(Trim(Str(RobotId))) Then
            GetRevitIdFromRobotId = CType(robotIdMap(Trim(Str(RobotId))), ElementId)
        End If
    End Function

    '
    ' Set IDList values to the Revit element
    '
    Sub SetIDListParameters(Element As Element, RM_UniqueIDList As String)
        ' The id list is written only for Robot 19.5 onwards, but RS Unique Id is refreshed to the
        ' element's own id in every case.
        Dim par As Parameter = GetUniqueIDListParameterByGUID(Element)
        If Not par Is Nothing AndAlso RobotVersionChecks.RobotVersionCache.IsVersion19Point5Plus() Then
            Call par.Set(RM_UniqueIDList)
        End If
        par = GetRSUniqueIDParameterByGUID(Element)
        If Not par Is Nothing Then par.Set(Element.Id.IntegerValue)
    End Sub

    '
    ' Add RM Unique ID to the ID list
    '
    Sub AddToIDList(ByRef IDList As String, RMUniqueId As Integer)
        ' Adds the separator only when the list is not blank. For example, "" plus 5 gives "5",
        ' then adding 7 gives "5; 7".
        If (Trim(IDList) <> "") Then IDList = IDList & "; "
        IDList = IDList & Trim(Str(RMUniqueId))
    End Sub

    '
    ' Get Revit2Robot parameters file
    '
    Function GetRMParamsPath(FileName As String) As String
        Dim Env As Autodesk.REX.Common.REXEnvironment
        Dim release As String = "2011"
        Env = New Autodesk.REX.Common.REXEnvironment("2011")
        ' Joins the common install data folder that REXEnvironment reports for "Revit" with the
        ' given file name, using release "2011" to construct the environment.
        GetRMParamsPath = Path.Combine(Env.GetPath(Autodesk.REX.Common.REXEnvironment.PathType.Inst_Common_Data, REX_RevitName), FileName)
    End Function

    '
    ' Get Revit Enumeration by parameter name
    '
    Public Function ParameterDefinitionName2Enum(ByVal parName As String) As BuiltInParameter
        ' Trim and UCase normalise the name, so " end my " maps to STRUCTURAL_END_RELEASE_MY. Any
        ' name not in the list returns 0, which GetParameterByDefinitionName treats as "no enum".
        Dim name As String = Trim(UCase(parName))
        Select Case name
            Case "BOTTOM FX"
                ParameterDefinitionName2Enum = BuiltInParameter.STRUCTURAL_BOTTOM_RELEASE_FX
            Case "BOTTOM FY"
                ParameterDefinitionName2Enum = BuiltInParameter.STRUCTURAL_BOTTOM_RELEASE_FY
            Case "BOTTOM FZ"
                ParameterDefinitionName2Enum = BuiltInParameter.STRUCTURAL_BOTTOM_RELEASE_FZ
            Case "BOTTOM MX"
                ParameterDefinitionName2Enum = BuiltInParameter.STRUCTURAL_BOTTOM_RELEASE_MX
            Case "BOTTOM MY"
                ParameterDefinitionName2Enum = BuiltInParameter.STRUCTURAL_BOTTOM_RELEASE_MY
            Case "BOTTOM MZ"
                ParameterDefinitionName2Enum = BuiltInParameter.STRUCTURAL_BOTTOM_RELEASE_MZ
            Case "TOP FX"
                ParameterDefinitionName2Enum = BuiltInParameter.STRUCTURAL_TOP_RELEASE_FX
            Case "TOP FY"
                ParameterDefinitionName2Enum = BuiltInParameter.STRUCTURAL_TOP_RELEASE_FY
            Case "TOP FZ"
                ParameterDefinitionName2Enum = BuiltInParameter.STRUCTURAL_TOP_RELEASE_FZ
            Case "TOP MX"
                ParameterDefinitionName2Enum = BuiltInParameter.STRUCTURAL_TOP_RELEASE_MX
            Case "TOP MY"
                ParameterDefinitionName2Enum = BuiltInParameter.STRUCTURAL_TOP_RELEASE_MY
            Case "TOP MZ"
                ParameterDefinitionName2Enum = BuiltInParameter.STRUCTURAL_TOP_RELEASE_MZ
            Case "START FX"
                ParameterDefinitionName2Enum = BuiltInParameter.STRUCTURAL_START_RELEASE_FX
            Case "START FY"
                ParameterDefinitionName2Enum = BuiltInParameter.STRUCTURAL_START_RELEASE_FY
            Case "START FZ"
                ParameterDefinitionName2Enum = BuiltInParameter.STRUCTURAL_START_RELEASE_FZ
            Case "START MX"
                ParameterDefinitionName2Enum = BuiltInParameter.STRUCTURAL_START_RELEASE_MX
            Case "START MY"
                ParameterDefinitionName2Enum = BuiltInParameter.STRUCTURAL_START_RELEASE_MY
            Case "START MZ"
                ParameterDefinitionName2Enum = BuiltInParameter.STRUCTURAL_START_RELEASE_MZ
            Case "END FX"
                ParameterDefinitionName2Enum = BuiltInParameter.STRUCTURAL_END_RELEASE_FX
            Case "END FY"
                ParameterDefinitionName2Enum = BuiltInParameter.STRUCTURAL_END_RELEASE_FY
            Case "END FZ"
                ParameterDefinitionName2Enum = BuiltInParameter.STRUCTURAL_END_RELEASE_FZ
            Case "END MX"
                ParameterDefinitionName2Enum = BuiltInParameter.STRUCTURAL_END_RELEASE_MX
            Case "END MY"
                ParameterDefinitionName2Enum = BuiltInParameter.STRUCTURAL_END_RELEASE_MY
            Case "END MZ"
                ParameterDefinitionName2Enum = BuiltInParameter.STRUCTURAL_END_RELEASE_MZ
            Case "BOTTOM RELEASE"
                ParameterDefinitionName2Enum = BuiltInParameter.STRUCTURAL_BOTTOM_RELEASE_TYPE
            Case "TOP RELEASE"
                ParameterDefinitionName2Enum = BuiltInParameter.STRUCTURAL_TOP_RELEASE_TYPE
            Case "START RELEASE"
                ParameterDefinitionName2Enum = BuiltInParameter.STRUCTURAL_START_RELEASE_TYPE
            Case "END RELEASE"
                ParameterDefinitionName2Enum = BuiltInParameter.STRUCTURAL_END_RELEASE_TYPE
            Case Else
                ParameterDefinitionName2Enum = 0
        End Select
    End Function

    '
    ' Check the existence of the shared REX parameter file
    '
    Function SharedParameterFileExist() As Boolean
        ' Checks that the file named by the Revit application's current shared parameters setting
        ' exists on disk.
        Dim sharedFile As String = RevitSections.SectionLoader.RevitApplication.SharedParametersFilename
        SharedParameterFileExist = FileChecks.FilePathHelper.FileExists(sharedFile)
    End Function

    '
    ' Assign shared parameter file
    '
    Sub AssignSharedParameterFile(FileName As String)
        ' Resets the debug counter. A missing file is only traced: no exception is raised and
        ' ActivateSharedParameterFile is not called.
        PAR_Stage = 0
        Dim RM_Params As String = GetRMParamsPath(FileName)
        If FileChecks.FilePathHelper.FileExists(RM_Params) Then
            ActivateSharedParameterFile(RM_Params)
        Else
            RevitRobotExchange.ExchangeBridge.Logger.Trace("Shared Paremeters File not found: " & RM_Params)
        End If
    End Sub

    ' - (1) ---------------------------------------------------------------------------------------------------
    ' ---------------------------------------- Set Instance Bindings ---------------------------------------------
    ' ------------------------------------------------------------------------------------------------------------

    '
    ' Set Instance Binding for the parameter Ext Definition
    '
    Sub SetInstanceBinding4ExtDefinition(ByVal CategoryIdValue As Long, ByVal ExtDefinition As ExternalDefinition)
        ' Dim x(1) creates two slots; only the first is filled, and a count of 1 is passed so the
        ' overload reads just that slot.
        Dim vCategoryIdValues(1) As Long
        vCategoryIdValues(0) = CategoryIdValue
        SetInstanceBinding4ExtDefinition(vCategoryIdValues, 1, ExtDefinition)
    End Sub

    '
    ' Check ext definition binding existence
    '
    Public Function ExtDefinitionBindingExist(ByVal ExtDefinition As ExternalDefinition) As Boolean
        ' Throws if ParameterBindings has not been assigned.
        ExtDefinitionBindingExist = False
        If ParameterBindings.Contains(ExtDefinition) Then ExtDefinitionBindingExist = True
    End Function

    '
    ' Traverse Parameter Bindings
    '
    Public Sub TraverseParameterBindings()
        ' Walks each non-null InstanceBinding, builds a "Name>Parent<" label for each of its
        ' categories (for example, category A with parent B gives "A>B<") and counts the instance
        ' bindings.
        Dim value As Object
        Dim instBinding As InstanceBinding
        Dim oneCategory As Category
        Dim catName As String
        Dim num As Integer

        num = 0

        For Each value In ParameterBindings
            If (value Is Nothing = False) Then
                instBinding = TryCast(value, InstanceBinding)
                If (instBinding Is Nothing = False) Then
                    ' This is an instance binding
                    For Each oneCategory In instBinding.Categories
                        If oneCategory Is Nothing = False Then
                            catName = oneCategory.Name
                            If oneCategory.Parent Is Nothing = False Then catName = catName & ">" & oneCategory.Parent.Name & "<"
                        End If
                    Next
                    num = num + 1
                End If
            End If
        Next
    End Sub

    '
    ' Create the Category Set
    '
    Sub CreateCategorySet4IdValues(ByVal CategoryIdValue As Long, ByVal Categories As CategorySet)
        ' Same two-slot array pattern as the single-category binding overload, with a count of 1.
        Dim vCategoryIdValues(1) As Long
        vCategoryIdValues(0) = CategoryIdValue
        CreateCategorySet4IdValues(vCategoryIdValues, 1, Categories)
    End Sub

    '
    ' Create the Category Set
    '
    Sub CreateCategorySet4IdValues(ByVal CategoryIdValues As Long(), ByVal nCategory As Integer, ByVal Categories As CategorySet)
        ' Clears the passed set, then inserts each category of the active document whose id
        ' matches any of the first nCategory values. Exit For stops at the first match, so each
        ' category is inserted at most once. An active UI document is required.
        Categories.Clear()
        Dim cat As Category
        Dim iCat As Integer
        For Each cat In RevitSections.SectionLoader.ExternalCommandData.Application.ActiveUIDocument.Document.Settings.Categories
            For iCat = 0 To nCategory - 1
                If App.Constants.CategoryConstants.IsBuiltInCategory(cat.Id, CType(CategoryIdValues(iCat), BuiltInCategory)) Then
                    Categories.Insert(cat)
                    Exit For
                End If
            Next
        Next cat
    End Sub

    '
    ' Set General Instance Binding
    '
    Sub SetGeneralInstanceBinding(ByVal ParName As String, ByVal ParType As ParameterType)
        ' Binds the RM-group definition to the single category id given here; nothing is bound if
        ' the definition is not returned.
        Dim ExtDefinition As ExternalDefinition = GetSharedParameterDefinition(PAR_RM_GROUP, ParName, True, ParType, True)
        If ExtDefinition Is Nothing = False Then SetInstanceBinding4ExtDefinition(-2003101, ExtDefinition)
    End Sub

    '
    ' Set General Instance Binding
    '
    Sub SetInstanceBinding(ByVal Categories As CategorySet, ByVal ParName As String, ByVal ParType As ParameterType)
        Dim ExtDefinition As ExternalDefinition = GetSharedParameterDefinition(PAR_RM_GROUP, ParName, True, ParType, True)
        If ExtDefinition Is Nothing = False Then SetInstanceBinding4ExtDefinition(Categories, ExtDefinition)
    End Sub

    '
    ' Set General Instance Bindings
    '
    Sub SetGeneralInstanceBindings()
        ' Delegates all project bindings to ParameterSync.CreateProjectBindings.
        RevitRobotBridge.ParameterSync.CreateProjectBindings()
        Exit Sub
    End Sub

    ' =============================================================================================================
    ' Get REX Parameters
    ' =============================================================================================================

    Function GetREXParamsName() As String
        ' Produces "REXParams.2011.txt".
        Dim release As String = "2011"
        GetREXParamsName = REX_FileREXParams & "." & release & ".txt"
    End Function

    ''
    '' Get REX Parameters from shared XML file
    ''
    Public Sub GetExtensionsParameterGUID()
        Dim ExtDefinition As ExternalDefinition
        Dim release As String = "2011"
        ' Looks up "Extensions.Extensions" in group "Extensions.2011". If the definition is not
        ' found, the previous GUID value stays in place.
        ExtDefinition = GetSharedParameterDefinition(PAR_REX_GROUP & "." & release, PAR_REX_EXTENSIONS, True, ParameterType.Integer, True)
        If Not ExtDefinition Is Nothing Then
            ParREXExtensionsGUID = ExtDefinition.GUID
        End If
    End Sub

    '
    ' Set RM UserNumber instance binding
    '
    Sub SetRMUserNumberInstanceBinding()
        ' For each RM or RS definition found, stores its GUID and then binds it to the same five
        ' category ids. The Is Reversed definition is bound only to the first of those ids. This
        ' run fills the GUIDs that the Get...ByGUID methods try first.
        Dim ExtDefinition As ExternalDefinition
        ExtDefinition = GetSharedParameterDefinition(PAR_RM_GROUP, PAR_RM_UNUM, True, ParameterType.Integer, True)
        If ExtDefinition Is Nothing = False Then
            ParRMUnumGUID = ExtDefinition.GUID
            Dim nCategory As Integer = 5
            ' Dim with nCategory = 5 creates six slots; only the first five are filled and passed.
            Dim vCategoryIdValues(nCategory) As Long
            vCategoryIdValues(0) = -2001330 : vCategoryIdValues(1) = -2001320 : vCategoryIdValues(2) = -2000011
            vCategoryIdValues(3) = -2000032 : vCategoryIdValues(4) = -2001300
            SetInstanceBinding4ExtDefinition(vCategoryIdValues, nCategory, ExtDefinition)
        End If

        ExtDefinition = GetSharedParameterDefinition(PAR_RM_GROUP, PAR_RM_UNIQUEID, True, ParameterType.Integer, True)
        If ExtDefinition Is Nothing = False Then
            ParRMUniqueIdGUID = ExtDefinition.GUID
            Dim nCategory As Integer = 5
            Dim vCategoryIdValues(nCategory) As Long
            vCategoryIdValues(0) = -2001330 : vCategoryIdValues(1) = -2001320 : vCategoryIdValues(2) = -2000011
            vCategoryIdValues(3) = -2000032 : vCategoryIdValues(4) = -2001300
            SetInstanceBinding4ExtDefinition(vCategoryIdValues, nCategory, ExtDefinition)
        End If

        ExtDefinition = GetSharedParameterDefinition(PAR_RM_GROUP, PAR_RM_UNIQUEID_UPDATE, True, ParameterType.Integer, True)
        If ExtDefinition Is Nothing = False Then
            ParRMUniqueIdUpdateGUID = ExtDefinition.GUID
            Dim nCategory As Integer = 5
            Dim vCategoryIdValues(nCategory) As Long
            vCategoryIdValues(0) = -2001330 : vCategoryIdValues(1) = -2001320 : vCategoryIdValues(2) = -2000011
            vCategoryIdValues(3) = -2000032 : vCategoryIdValues(4) = -2001300
            SetInstanceBinding4ExtDefinition(vCategoryIdValues, nCategory, ExtDefinition)
        End If

        ExtDefinition = GetSharedParameterDefinition(PAR_RM_GROUP, PAR_RS_UNIQUEID, True, ParameterType.Integer, True)
        If ExtDefinition Is Nothing = False Then
            ParRSUniqueIdGUID = ExtDefinition.GUID
            Dim nCategory As Integer = 5
            Dim vCategoryIdValues(nCategory) As Long
            vCategoryIdValues(0) = -2001330 : vCategoryIdValues(1) = -2001320 : vCategoryIdValues(2) = -2000011
            vCategoryIdValues(3) = -2000032 : vCategoryIdValues(4) = -2001300
            SetInstanceBinding4ExtDefinition(vCategoryIdValues, nCategory, ExtDefinition)
        End If

        ExtDefinition = GetSharedParameterDefinition(PAR_RM_GROUP, PAR_RM_IS_REVERSED, True, ParameterType.Integer, True)
        If ExtDefinition Is Nothing = False Then
            ParRMIsReversedGUID = ExtDefinition.GUID
            Dim nCategory1 As Integer = 1
            Dim vCategoryIdValues1(nCategory1) As Long
            vCategoryIdValues1(0) = -2001330
            SetInstanceBinding4ExtDefinition(vCategoryIdValues1, nCategory1, ExtDefinition)
        End If
    End Sub

    '
    ' Get Footing radius from the parameters
    '
    Public Function GetFootingRadiusFromParams(Element As Element) As Double
        ' Halves width, length, thickness and diameter, keeps radius as it is, and returns the
        ' largest value, or 0 when nothing is found. For example, width 2, length 3 and thickness
        ' 0.5 give max(1, 1.5, 0.25) = 1.5.
        GetFootingRadiusFromParams = 0
        Dim dWidth As Double, dLength As Double, dThickness As Double, dDiameter As Double, dRadius As Double
        If Element Is Nothing = False AndAlso Element.Parameters Is Nothing = False Then
            GetFootingDimsFromParams(Element, dWidth, dLength, dThickness, dDiameter, dRadius)
            dWidth = dWidth * 0.5
            dLength = dLength * 0.5
            dThickness = dThickness * 0.5
            dDiameter = dDiameter * 0.5
            If GetFootingRadiusFromParams < dWidth Then GetFootingRadiusFromParams = dWidth
            If GetFootingRadiusFromParams < dLength Then GetFootingRadiusFromParams = dLength
            If GetFootingRadiusFromParams < dThickness Then GetFootingRadiusFromParams = dThickness
            If GetFootingRadiusFromParams < dDiameter Then GetFootingRadiusFromParams = dDiameter
            If GetFootingRadiusFromParams < dRadius Then GetFootingRadiusFromParams = dRadius
        End If
    End Function

    '
    ' Get Footing Radius
    '
    Public Function GetFootingRadius(FamilyInstance As FamilyInstance) As Double
        ' Returns the larger of the geometric farthest-point distance and the parameter radius. If
        ' the instance parameters give 0, the type is tried. For example, geometry 1.2 and
        ' parameters 1.5 give 1.5.
        Dim GeometryRadius As Double = RevitSections.SectionLoader.GetFarthestPointDistance(FamilyInstance)
        Dim ParamRadius As Double = GetFootingRadiusFromParams(FamilyInstance)
        If ParamRadius <= 0 Then ParamRadius = GetFootingRadiusFromParams(FamilyInstance.Symbol)
        GetFootingRadius = GeometryRadius
        If GetFootingRadius < ParamRadius Then GetFootingRadius = ParamRadius
    End Function

    '
    ' Debug Message
    '
    Sub DebugMsg(ByVal AdditionalMessage As String)
        ' The counter advances even when debugging is off, so message numbers count every call
        ' since the last AssignSharedParameterFile.
        PAR_Stage = PAR_Stage + 1
        If PAR_Debug = True Then
            ' Str adds a leading space, so the third step with text "x" shows "Debug # 3 >x<".
            Dim Message As String = "Debug #" & Str(PAR_Stage)
            If AdditionalMessage <> "" Then Message = Message & " >" & AdditionalMessage & "<"
            MsgBox(Message)
        End If
    End Sub

    '
    ' Dump Revit elements
    '
    Sub DumpRevitElements(ByVal FilePath As String)
        Dim i As Integer = 0
        Try
            Dim s As String
            Dim Element As Element

            ' Append mode makes repeated dumps accumulate in the file. Each element writes a line
            ' with its id and category name, followed by its sorted parameters.
            i = FreeFile()
            FileOpen(i, FilePath, OpenMode.Append)

            If Not RevitSections.SectionLoader.ActiveDocument Is Nothing Then
                Dim collector As FilteredElementCollector
                collector = New FilteredElementCollector(RevitSections.SectionLoader.ActiveDocument)
                Dim vEnum As IEnumerator(Of Element)
                vEnum = collector.GetEnumerator
                vEnum.Reset()
                While vEnum.MoveNext
                    Element = vEnum.Current
                    If Element Is Nothing = False Then
                        s = Str(Element.Id.IntegerValue)
                        If Not Element.Category Is Nothing Then
                            s = s & " "
                            s = s & Element.Category.Name
                        End If
                        PrintLine(i, s)
                        DumpRevitElementParameters(i, Element)
                    End If
                End While
            End If
            FileClose(i)
        Catch ex As Exception
            ' The file is closed only if a file number was obtained, and the failure is traced
            ' rather than rethrown.
            If i <> 0 Then FileClose(i)
            RevitRobotExchange.ExchangeBridge.Logger.Trace("Dump of Revit elements stopped: " & ex.Message)
        End Try
    End Sub

    '
    ' Dump Revit element parameter (to string)
    '
    Sub DumpRevitElementParameterToString(ByRef s As String, ByRef sParOut As String, ByRef parameter As Parameter)
        ' All four value readings are taken before formatting. If any of them throws, ">>Error<<"
        ' is appended to whatever s held on entry, and sParOut is left unchanged.
        Try
            Dim dval As Double = parameter.AsDouble
            Dim idval As ElementId = parameter.AsElementId
            Dim ival As Integer = parameter.AsInteger
            Dim sTest As String = parameter.AsString

            ' The key is the name plus the numeric parameter group in braces, such as
            ' "Name{group}". It is used for uniqueness and sorting.
            sParOut = parameter.Definition.Name & "{" & Trim(Str(parameter.Definition.ParameterGroup)) & "}"
            s = parameter.Definition.Name & ": "
            If parameter.StorageType = StorageType.Double Then
                ' Fixed two decimals, so 1.5 prints as "1.50".
                s = s & "(Double) " & Format(dval, "#########0.00")
            ElseIf parameter.StorageType = StorageType.ElementId Then
                s = s & "(ElementId) " & Str(idval.IntegerValue)
            ElseIf parameter.StorageType = StorageType.Integer Then
                s = s & "(Integer) " & Str(ival)
            ElseIf parameter.StorageType = StorageType.String Then
                If sTest Is Nothing = False Then
                    s = s & "(String) >" & sTest & "<"
                Else
                    s = s & "(String) ><"
                End If
            ElseIf parameter.StorageType = StorageType.None Then
                ' With no storage type every reading is printed, separated by slashes.
                s = s & "(None) " & Format(dval, "#########0.00") & "/>" & sTest & "</" & Str(idval.IntegerValue) & "/" & Str(ival) & "/"
            End If
        Catch ex As Exception
            s = s & ">>Error<<"
        End Try
    End Sub

    '
    ' Dump Revit element parameters
    '
    Sub DumpRevitElementParameters(ByVal fNumber As Integer, ByVal element As Autodesk.Revit.DB.Element)
        Dim par As Parameter
        Dim s As String
        Dim s0 As String
        Dim sout As Object
        Dim is0 As Object
        Dim Par_Count As Integer
        Dim Par_ID As Integer
        Dim Par_List As Collection
        Dim Par_Uniq As Collection
        Dim Par_Out As Collection
        Dim vEnum As IEnumerator

        Try
            ' Works in three phases: collect lines keyed by name and group, move them to Par_Out
            ' in ascending key order, then print them.
            Par_Count = element.Parameters.Size
            vEnum = element.Parameters.ForwardIterator
            vEnum.Reset()
            Par_ID = 0
            Par_List = New Collection
            Par_Uniq = New Collection
            Par_Out = New Collection

            If Par_List Is Nothing = False Then
                While vEnum.MoveNext()
                    Par_ID = Par_ID + 1
                    par = CType(vEnum.Current, Parameter)
                    DumpRevitElementParameterToString(s, s0, par)
                    ' A repeated key is stored once more with a ">>Duplicated<<" suffix. A third
                    ' parameter with the same key is dropped, because the suffixed key already
                    ' exists.
                    If Not (Par_Uniq.Contains(s0)) Then
                        Par_Uniq.Add(s0, s0)
                        Par_List.Add(s, s0)
                    Else
                        s0 = s0 & ">>Duplicated<<"
                        s = s & ">>Duplicated<<"
                        If Not (Par_Uniq.Contains(s0)) Then
                            Par_Uniq.Add(s0, s0)
                            Par_List.Add(s, s0)
                        End If
                    End If
                End While

                Do
                    If Par_List.Count <= 0 Then Exit Do
                    Dim n As Integer
                    Dim firs As Boolean = True
                    Dim minis As Object = Nothing
                    Dim iminis As Object = Nothing
                    ' Each pass is a selection-sort step that finds the smallest key. Under Option
                    ' Compare Text that comparison ignores case. Par_Uniq and Par_List were filled
                    ' in the same order, so index n refers to the same parameter in both.
                    For n = 1 To Par_List.Count
                        is0 = Par_Uniq(n)
                        sout = Par_List(n)
                        If firs Then
                            minis = sout
                            iminis = is0
                            firs = False
                        ElseIf (is0 < iminis) Then
                            minis = sout
                            iminis = is0
                        End If
                    Next n
                    If Not (iminis Is Nothing) Then
                        Par_Out.Add(minis, vbNullString)
                        ' Removing the same key from both collections keeps them aligned for the
                        ' next pass. The loop ends when the list is empty.
                        Par_Uniq.Remove(iminis)
                        Par_List.Remove(iminis)
                    End If
                Loop

                For Each sout In Par_Out
                    PrintLine(fNumber, sout)
                Next
            End If
            par = Nothing
            Par_List = Nothing
            Par_Out = Nothing
        Catch ex As Exception
            par = Nothing
            Par_List = Nothing
            Par_Out = Nothing
        End Try
    End Sub

    ''' <summary>
    ''' Zeroes both outputs first and returns True if either parameter exists. Values are raw
    ''' AsDouble readings in Revit internal units.
    ''' </summary>
    Public Function GetContFootBearingDimsFromParams(ByVal cfoot As Autodesk.Revit.DB.ContFootingType, ByRef width As Double, ByRef thickness As Double) As Boolean
        Dim DimsFound As Boolean = False
        width = 0
        thickness = 0
        If cfoot Is Nothing = False Then
            Dim par As Parameter
            par = cfoot.Parameter(BuiltInParameter.STRUCTURAL_FOUNDATION_THICKNESS)
            If Not par Is Nothing Then
                thickness = par.AsDouble
                DimsFound = True
            End If
            par = cfoot.Parameter(BuiltInParameter.CONTINUOUS_FOOTING_WIDTH)
            If Not par Is Nothing Then
                width = par.AsDouble
                DimsFound = True
            End If
        End If
        Return DimsFound
    End Function

    ''' <summary>
    ''' Writes thickness and width from the ByRef arguments without changing them. A parameter
    ''' missing from the type is skipped.
    ''' </summary>
    Public Sub SetContFootBearingDimsToParams(ByVal cfoot As Autodesk.Revit.DB.ContFootingType, ByRef width As Double, ByRef thickness As Double)
        If cfoot Is Nothing = False Then
            Dim par As Parameter
            par = cfoot.Parameter(BuiltInParameter.STRUCTURAL_FOUNDATION_THICKNESS)
            If Not par Is Nothing Then par.Set(thickness)
            par = cfoot.Parameter(BuiltInParameter.CONTINUOUS_FOOTING_WIDTH)
            If Not par Is Nothing Then par.Set(width)
        End If
    End Sub

    ''' <summary>
    ''' Zeroes all three outputs and returns True if any of thickness, heel or toe exists.
    ''' </summary>
    Public Function GetContFootRetainingDimsFromParams(ByVal cfoot As Autodesk.Revit.DB.ContFootingType, ByRef toe As Double, ByRef heel As Double, ByRef thickness As Double) As Boolean
        Dim DimsFound As Boolean = False
        toe = 0
        heel = 0
        thickness = 0
        If cfoot Is Nothing = False Then
            Dim par As Parameter
            par = cfoot.Parameter(BuiltInParameter.STRUCTURAL_FOUNDATION_THICKNESS)
            If Not par Is Nothing Then
                thickness = par.AsDouble
                DimsFound = True
            End If
            par = cfoot.Parameter(BuiltInParameter.CONTINUOUS_FOOTING_HEEL_LENGTH)
            If Not par Is Nothing Then
                heel = par.AsDouble
                DimsFound = True
            End If
            par = cfoot.Parameter(BuiltInParameter.CONTINUOUS_FOOTING_TOE_LENGTH)
            If Not par Is Nothing Then
                toe = par.AsDouble
                DimsFound = True
            End If
        End If
        Return DimsFound
    End Function

    ''' <summary>
    ''' Width and length use built-in parameters, while thickness uses the name lookup. Read-only or
    ''' missing parameters are skipped silently.
    ''' </summary>
    Public Sub SetFootingDimsToParams(ByVal symb As Autodesk.Revit.DB.Element, ByRef width As Double, ByRef length As Double, ByRef thickness As Double)
        Dim par As Parameter
        par = symb.Parameter(BuiltInParameter.STRUCTURAL_FOUNDATION_WIDTH)
        If Not par Is Nothing AndAlso par.IsReadOnly = False Then par.Set(width)
        par = symb.Parameter(BuiltInParameter.STRUCTURAL_FOUNDATION_LENGTH)
        If Not par Is Nothing AndAlso par.IsReadOnly = False Then par.Set(length)
        par = GetParameterByFootingDim(symb, "Thickness")
        If Not par Is Nothing AndAlso par.IsReadOnly = False Then par.Set(thickness)
    End Sub

    ''' <summary>
    ''' Each dimension is looked up independently by name, with "Epaisseur" tried when "Thickness"
    ''' is absent. Outputs are zeroed before each lookup, so an unfound dimension returns 0.
    ''' </summary>
    Public Function GetFootingDimsFromParams(ByVal elem As Autodesk.Revit.DB.Element, ByRef width As Double, ByRef length As Double, ByRef thickness As Double, ByRef diameter As Double, ByRef radius As Double) As Boolean
        Dim DimsFound As Boolean = False
        width = 0
        Dim par As Parameter
        par = GetParameterByFootingDim(elem, "Width")
        If Not par Is Nothing Then
            width = par.AsDouble
            DimsFound = True
        End If
        length = 0
        par = GetParameterByFootingDim(elem, "Length")
        If Not par Is Nothing Then
            length = par.AsDouble
            DimsFound = True
        End If
        thickness = 0
        par = GetParameterByFootingDim(elem, "Thickness")
        If par Is Nothing Then par = GetParameterByFootingDim(elem, "Epaisseur")
        If Not par Is Nothing Then
            thickness = par.AsDouble
            DimsFound = True
        End If
        diameter = 0
        par = GetParameterByFootingDim(elem, "Diameter")
        If Not par Is Nothing Then
            diameter = par.AsDouble
            DimsFound = True
        End If
        radius = 0
        par = GetParameterByFootingDim(elem, "Radius")
        If Not par Is Nothing Then
            radius = par.AsDouble
            DimsFound = True
        End If
        ' When nothing is found on a FamilyInstance, the same search repeats on its type. The type
        ' is not a FamilyInstance, so the recursion goes only one level deep.
        If Not DimsFound Then
            If TypeOf elem Is FamilyInstance Then
                DimsFound = GetFootingDimsFromParams(CType(elem, FamilyInstance).Symbol, width, length, thickness, diameter, radius)
            End If
        End If
        Return DimsFound
    End Function

End Class  ' clRevitParameters

End Namespace  ' REX.DRevit2Robot
