Option Compare Text

Imports Autodesk.Revit.DB

Namespace REX.DRevit2Robot

Partial Public Class clRevitParameters

    ''' <summary>
    ''' The element's built-in parameter; Nothing for a missing element or parameter.
    ''' </summary>
    Function GetParameterByEnum(ByVal Element As Element, ByVal parNum As BuiltInParameter) As Parameter
        If Element Is Nothing Then Return Nothing
        Try
            Return Element.Parameter(parNum)
        Catch ex As Exception
            Return Nothing
        End Try
    End Function

    Function GetParameterByEnumInteger(ByVal Element As Element, ByVal parNum As BuiltInParameter) As Parameter
        Return GetParameterByEnum(Element, parNum)
    End Function

    ''' <summary>
    ''' The element's shared parameter of that GUID; Nothing for an empty GUID or a missing one.
    ''' </summary>
    Function GetParameterOnlyByGUID(ByVal Element As Element, ByVal parGuid As Guid) As Parameter
        If Element Is Nothing OrElse parGuid = Guid.Empty Then Return Nothing
        Try
            Return Element.Parameter(parGuid)
        Catch ex As Exception
            Return Nothing
        End Try
    End Function

    ''' <summary>
    ''' The GUID of one of the exchange's own shared parameters, known once its definition was
    ''' read (SetRMUserNumberInstanceBinding, GetExtensionsParameterGUID).
    ''' </summary>
    Function MapDefinitionName2GUID(ByVal parName As String, ByRef parGuid As Guid) As Boolean
        Select Case parName
            Case PAR_RM_UNUM : parGuid = ParRMUnumGUID
            Case PAR_RM_UNIQUEID : parGuid = ParRMUniqueIdGUID
            Case PAR_RM_UNIQUEID_UPDATE : parGuid = ParRMUniqueIdUpdateGUID
            Case PAR_RM_UNIQUEID_LIST : parGuid = ParRMUniqueIdListGUID
            Case PAR_RS_UNIQUEID : parGuid = ParRSUniqueIdGUID
            Case PAR_RM_IS_REVERSED : parGuid = ParRMIsReversedGUID
            Case PAR_REX_EXTENSIONS : parGuid = ParREXExtensionsGUID
            Case Else : Return False
        End Select
        Return parGuid <> Guid.Empty
    End Function

    ''' <summary>
    ''' Writes the number in the parameter's own storage (integer, real or text).
    ''' </summary>
    Sub SetIntValue(ByVal par As Parameter, ByVal value As Integer)
        If par Is Nothing Then Exit Sub
        Select Case par.StorageType
            Case StorageType.Integer
                par.Set(value)
            Case StorageType.Double
                par.Set(CDbl(value))
            Case StorageType.String
                par.Set(Trim(Str(value)))
        End Select
    End Sub

    ''' <summary>
    ''' Makes the file the host's shared parameter file and reads its definitions and the
    ''' document's bindings.
    ''' </summary>
    Sub ActivateSharedParameterFile(ByVal fileName As String)
        RevitSections.SectionLoader.RevitApplication.SharedParametersFilename = fileName
        DefinitionFile = RevitSections.SectionLoader.RevitApplication.OpenSharedParameterFile()
        ParameterBindings = RevitSections.SectionLoader.ActiveDocument.ParameterBindings
    End Sub

    ''' <summary>
    ''' The definition of the shared parameter in the group of the shared parameter file; with
    ''' create the group and the definition are made when missing. Nothing without a file.
    ''' </summary>
    Function GetSharedParameterDefinition(ByVal groupName As String, ByVal parName As String, ByVal visible As Boolean, _
                                          ByVal parType As ParameterType, ByVal create As Boolean) As ExternalDefinition
        If DefinitionFile Is Nothing Then DefinitionFile = RevitSections.SectionLoader.RevitApplication.OpenSharedParameterFile()
        If DefinitionFile Is Nothing Then Return Nothing
        Dim group As DefinitionGroup = Nothing
        For Each candidate As DefinitionGroup In DefinitionFile.Groups
            If candidate.Name = groupName Then
                group = candidate
                Exit For
            End If
        Next
        If group Is Nothing Then
            If Not create Then Return Nothing
            group = DefinitionFile.Groups.Create(groupName)
        End If
        Dim found As Definition = Nothing
        For Each candidate As Definition In group.Definitions
            If candidate.Name = parName Then
                found = candidate
                Exit For
            End If
        Next
        If found Is Nothing AndAlso create Then found = group.Definitions.Create(parName, parType)
        Return TryCast(found, ExternalDefinition)
    End Function

    ''' <summary>
    ''' Resets the copy marker of the element of that id (see ResetRSIDParameter).
    ''' </summary>
    Sub ResetRSIDParameter(ByVal ElementId As ElementId)
        Dim Element As Element = RevitSections.SectionLoader.GetElement(ElementId)
        If Element IsNot Nothing Then ResetRSIDParameter(Element)
    End Sub

    ''' <summary>
    ''' Binds the shared parameter to the elements of the categories of those ids.
    ''' </summary>
    Sub SetInstanceBinding4ExtDefinition(ByVal CategoryIdValues As Long(), ByVal nCategory As Integer, ByVal ExtDefinition As ExternalDefinition)
        Dim Categories As CategorySet = RevitSections.SectionLoader.RevitApplication.Create.NewCategorySet()
        CreateCategorySet4IdValues(CategoryIdValues, nCategory, Categories)
        SetInstanceBinding4ExtDefinition(Categories, ExtDefinition)
    End Sub

    ''' <summary>
    ''' Binds the shared parameter to the elements of the categories in the active document; a
    ''' parameter bound already keeps its binding (see ExtDefinitionBindingExist).
    ''' </summary>
    Sub SetInstanceBinding4ExtDefinition(ByVal Categories As CategorySet, ByVal ExtDefinition As ExternalDefinition)
        If ExtDefinition Is Nothing OrElse Categories Is Nothing Then Exit Sub
        If ParameterBindings Is Nothing Then ParameterBindings = RevitSections.SectionLoader.ActiveDocument.ParameterBindings
        If ParameterBindings.Contains(ExtDefinition) Then Exit Sub
        Dim binding As InstanceBinding = RevitSections.SectionLoader.RevitApplication.Create.NewInstanceBinding(Categories)
        ParameterBindings.Insert(ExtDefinition, binding)
    End Sub

End Class

End Namespace
