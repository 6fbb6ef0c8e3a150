Option Compare Text

Imports Autodesk.Revit.DB
Imports RobotOM
Imports REX.API

Namespace REX.DRevit2Robot
Public Class clChangesCollector

#Region "Properties, Members, ..."

    Private Shared rndGenerator As Random = New Random()

    ''' <summary>
    ''' Keyed by change ID, so enumeration runs in ascending ID order.
    ''' </summary>
    Public dChanges As SortedDictionary(Of Integer, clChangeItem)

#End Region

#Region "Methods"

    Public Sub New()

        MyBase.New()

        dChanges = New SortedDictionary(Of Integer, clChangeItem)

    End Sub

    ''' <summary>
    ''' Compares the ends of the instance's analytical line with the ends of its bar (given in
    ''' Revit coordinates) and registers the difference under the instance id. Both sides are
    ''' kept in metres, the unit of the dialog's ranges. An instance without a single analytical
    ''' line, or with the same ends, registers nothing.
    ''' </summary>
    Public Sub CompareElementsAndRegisterBarChanges(FamilyInstance As FamilyInstance, _
                                                    RSABarNumber As Integer, RSAStorey As String, RSAStartPoint() As Double, RSAEndPoint() As Double)

        Dim mCurve As Curve = RevitFamilyTools.RevitFamilyUtils.GetAnalyticalCurve(RevitFamilyTools.RevitFamilyUtils.GetAnalyticalModel(FamilyInstance))
        If mCurve Is Nothing Then Exit Sub

        Dim Change As New clBarChangeItem
        Change.RSAId = RSABarNumber
        Change.RSAStorey = RSAStorey
        Change.RSTId = FamilyInstance.Id.IntegerValue
        Change.RSTTypeId = FamilyInstance.Category.Id.IntegerValue
        Change.RSTIsSlantedColumn = FamilyInstance.IsSlantedColumn
        If Not FamilyInstance.Symbol Is Nothing Then
            Change.RSTType = FamilyInstance.Symbol.Name
            If Not FamilyInstance.Symbol.Family Is Nothing Then Change.RSTFamily = FamilyInstance.Symbol.Family.Name
        End If

        clTransform.Instance.PointRST2RSA(mCurve.EndPoint(0), Change.RSTPoint1(0), Change.RSTPoint1(1), Change.RSTPoint1(2))
        clTransform.Instance.PointRST2RSA(mCurve.EndPoint(1), Change.RSTPoint2(0), Change.RSTPoint2(1), Change.RSTPoint2(2))
        clTransform.Instance.PointRST2RSA(RSAStartPoint(0), RSAStartPoint(1), RSAStartPoint(2), Change.RSAPoint1(0), Change.RSAPoint1(1), Change.RSAPoint1(2))
        clTransform.Instance.PointRST2RSA(RSAEndPoint(0), RSAEndPoint(1), RSAEndPoint(2), Change.RSAPoint2(0), Change.RSAPoint2(1), Change.RSAPoint2(2))

        Change.CompareModelElements()

        If Change.CMPType <> clChangeItem.CMPTypes.CMPNoChange Then dChanges(Change.RSTId) = Change

    End Sub

    ''' <summary>
    ''' A change of a bar (two ends, nPoints 0), made here because clChangeItem's constructor is
    ''' protected.
    ''' </summary>
    Private Class clBarChangeItem
        Inherits clChangeItem
    End Class

    ''' <summary>
    ''' Compares the vertices of the element's analytical contour (the curves' start points, in the
    ''' order the send wrote the panel) with the panel's defining points and registers the
    ''' difference under the element id, both sides in metres as for bars. An element without a
    ''' contour, with another number of vertices than its panel, or with the same vertices,
    ''' registers nothing.
    ''' </summary>
    Public Sub CompareElementsAndRegisterPanelChanges(Element As Element, RSAObject As RobotObjObject, RSAStorey As String)

        Dim mModel As Autodesk.Revit.DB.Structure.AnalyticalModel = RevitFamilyTools.RevitFamilyUtils.GetAnalyticalModel(Element)
        If mModel Is Nothing Then Exit Sub
        Dim mCurves As CurveArray = RevitFamilyTools.RevitFamilyUtils.GetAnalyticalCurveArray(mModel, CType(3, Autodesk.Revit.DB.Structure.AnalyticalCurveType))
        Dim mPoints As IRobotCollection = RSAObject.Main.DefPoints
        If mCurves Is Nothing OrElse mCurves.Size = 0 OrElse mCurves.Size <> mPoints.Count Then Exit Sub

        Dim Change As New clPanelChangeItem
        Change.RSAId = RSAObject.Number
        Change.RSAStorey = RSAStorey
        Change.RSTId = Element.Id.IntegerValue
        Change.RSTTypeId = Element.Category.Id.IntegerValue
        If TypeOf Element Is Wall Then Change.RSTType = CType(Element, Wall).WallType.Name
        If TypeOf Element Is Floor Then Change.RSTType = CType(Element, Floor).FloorType.Name

        Change.nPoints = mCurves.Size
        For i As Integer = 0 To 2
            Change.RSAPoints(i) = New Double(Change.nPoints - 1) {}
            Change.RSTPoints(i) = New Double(Change.nPoints - 1) {}
        Next
        For i As Integer = 0 To Change.nPoints - 1
            Dim mPoint As RobotGeoPoint3D = mPoints.Get(i + 1)
            Change.RSAPoints(0)(i) = mPoint.X
            Change.RSAPoints(1)(i) = mPoint.Y
            Change.RSAPoints(2)(i) = mPoint.Z
            clTransform.Instance.PointRST2RSA(mCurves.Item(i).EndPoint(0), Change.RSTPoints(0)(i), Change.RSTPoints(1)(i), Change.RSTPoints(2)(i))
        Next

        Change.CompareModelElements()

        If Change.CMPType <> clChangeItem.CMPTypes.CMPNoChange Then dChanges(Change.RSTId) = Change

    End Sub

    ''' <summary>
    ''' A change of a panel (nPoints vertices).
    ''' </summary>
    Private Class clPanelChangeItem
        Inherits clChangeItem
    End Class

    ''' <summary>
    ''' Returns False for an empty collection and stops at the first physical or analytical change.
    ''' Other action kinds never count.
    ''' </summary>
    Public Function AnyModelChanges() As Boolean
        Dim Res As Boolean

        Dim Change As clChangeItem

        Dim Enum2Changes As Generic.SortedDictionary(Of Integer, clChangeItem).Enumerator
        Enum2Changes = dChanges.GetEnumerator

        While Enum2Changes.MoveNext
            Change = Enum2Changes.Current.Value

            If Change.CMPAction = clChangeItem.CMPActions.CMPPhysicalModelChange _
                Or Change.CMPAction = clChangeItem.CMPActions.CMPAnalyticalModelChange Then

                Res = True
                Exit While

            End If
        End While

        Return Res

    End Function

    ''' <summary>
    ''' Applies every change with the action chosen in the dialog: a bar change (nPoints 0) moves
    ''' its element to the bar's ends, a panel change only looks its element up, since the panels'
    ''' levels and heights were taken over while the elements were synchronized.
    ''' </summary>
    Public Sub ApplyModelChanges()

        For Each ChangeEntry As KeyValuePair(Of Integer, clChangeItem) In dChanges
            If ChangeEntry.Value.nPoints = 0 Then
                ApplyBarChange(ChangeEntry.Key, ChangeEntry.Value)
            Else
                ApplyPanelChange(ChangeEntry.Key, ChangeEntry.Value)
            End If
        Next

    End Sub

    Private Sub ApplyBarChange(ChangeID As Integer, Change As clChangeItem)

        Dim mFamInst As Element = Nothing

        If Change.CMPAction = clChangeItem.CMPActions.CMPPhysicalModelChange Then
            ' mFamInst is passed ByRef so UpdateSelection receives the found element. For
            ' analytical changes it stays Nothing.
            MoveBarElement(ChangeID, mFamInst, Change)
        ElseIf Change.CMPAction = clChangeItem.CMPActions.CMPAnalyticalModelChange Then
        End If

        'Update Selection in the user App
        UpdateSelection(mFamInst, Change)

    End Sub

    Private Sub ApplyPanelChange(ChangeID As Integer, Change As clChangeItem)

        Dim mFamInst As Element = Nothing

        If Change.CMPAction = clChangeItem.CMPActions.CMPPhysicalModelChange Then
            FindPanelElement(ChangeID, mFamInst, Change)
        ElseIf Change.CMPAction = clChangeItem.CMPActions.CMPAnalyticalModelChange Then
        End If

        'Update Selection in the user App
        UpdateSelection(mFamInst, Change)

    End Sub

#Region "Revit 'Creators'"

    ''' <summary>
    ''' Moves the column of the change to the RSA end points and sets its column style
    ''' </summary>
    ''' <param name="ChangeId">ID of the change in regards to full changes</param>
    ''' <param name="FamInstWrapper">Element which is being changed</param>
    ''' <param name="Change">Change which is being applied in Revit</param>
    ''' <remarks></remarks>
    Private Sub MoveBarElement(ChangeId As Integer, ByRef FamInstWrapper As Element, Change As clChangeItem)

        ' Looked up only when the caller passed none. If the lookup fails, the whole change is
        ' skipped.
        If FamInstWrapper Is Nothing Then FamInstWrapper = RevitFamilyTools.RevitFamilyUtils.GetElementByChangeId(ChangeId)

        If Not FamInstWrapper Is Nothing Then

            ' The slanted style is set before the move and the vertical style only after it. Keep
            ' this order so the column never gets sloped end points while still marked vertical.
            If Change.CMPType = clChangeItem.CMPTypes.CMPColumn2Slanted Then
                Dim mColumn As FamilyInstance = FamInstWrapper
                Dim mParam0 As Parameter = RevitRobotExchange.ExchangeBridge.RevitParameters.GetParameterByDefinitionName(FamInstWrapper, "Column Style")
                ' The style changes only if the parameter exists and stores an integer. Otherwise
                ' the move still happens with the old style.
                If Not mParam0 Is Nothing Then
                    If mParam0.StorageType = StorageType.Integer Then
                        Dim mVal0 As Integer = mParam0.AsInteger
                        mParam0.Set(1)
                    End If
                End If
            End If

            ' VB bounds are inclusive, so each array holds 4 entries, of which only indexes 0 to 2
            ' are filled.
            Dim P0(3) As Double, P1(3) As Double

            ' RSAPoint1 and RSAPoint2 are turned into Revit coordinates before the geometry is
            ' applied.
            clTransform.Instance.PointRSA2RST(Change.RSAPoint1(0), Change.RSAPoint1(1), Change.RSAPoint1(2), P0(0), P0(1), P0(2))
            clTransform.Instance.PointRSA2RST(Change.RSAPoint2(0), Change.RSAPoint2(1), Change.RSAPoint2(2), P1(0), P1(1), P1(2))

            ' Implicit cast with Option Strict off: an element that is not a FamilyInstance throws
            ' InvalidCastException here.
            Dim mFamilyInstance As FamilyInstance = FamInstWrapper
            RevitFamilyTools.RevitFamilyUtils.ApplyInstanceGeometry(mFamilyInstance, P0, P1)

            If Change.CMPType = clChangeItem.CMPTypes.CMPSlantedColumn2Vertical Then
                Dim mColumn1 As FamilyInstance = FamInstWrapper
                Dim mParam As Parameter = RevitRobotExchange.ExchangeBridge.RevitParameters.GetParameterByDefinitionName(FamInstWrapper, "Column Style")
                If Not mParam Is Nothing Then
                    If mParam.StorageType = StorageType.Integer Then
                        Dim mVal1 As Integer = mParam.AsInteger
                        mParam.Set(0)
                    End If
                End If
            End If

        End If

    End Sub

    ''' <summary>
    ''' Looks up the element for the change if it is not given yet
    ''' </summary>
    ''' <param name="ChangeID">ID of the change in regards to full changes</param>
    ''' <param name="FamInstWrapper">Element of the change</param>
    ''' <param name="Change">Change which is being applied in Revit</param>
    ''' <remarks></remarks>
    Private Sub FindPanelElement(ChangeID As Integer, ByRef FamInstWrapper As Element, Change As clChangeItem)

        If FamInstWrapper Is Nothing Then FamInstWrapper = RevitFamilyTools.RevitFamilyUtils.GetElementByChangeId(ChangeID)

    End Sub

#End Region

    ''' <summary>
    ''' The element a change was applied to joins the elements the update selects; Nothing (an
    ''' analytical change) adds none.
    ''' </summary>
    Private Sub UpdateSelection(FamInstWrapper As Element, Change As clChangeItem)

        If Not FamInstWrapper Is Nothing Then RevitFamilyTools.RevitFamilyUtils.AddToSelection(FamInstWrapper)

    End Sub

#End Region

End Class
End Namespace
