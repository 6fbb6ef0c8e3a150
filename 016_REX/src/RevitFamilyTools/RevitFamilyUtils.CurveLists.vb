' Converts Revit curve and point collections into the containers the rest of the module works
' with: a new generic List, or a Revit CurveArray made by the application's creation factory.
' GetAnalyticalCurveArray reads one curve type from an analytical model and passes it through
' ToCurveArray, and HasUsableAnalyticalModel in this module relies on that result.
Namespace RevitFamilyTools
Partial Module RevitFamilyUtils
    ''' <summary>
    ''' Returns Nothing when GetCurves gives Nothing, because ToCurveArray passes a Nothing input
    ''' straight through. Otherwise it returns a new CurveArray with the same curves in the same
    ''' order.
    ''' </summary>
    Public Function GetAnalyticalCurveArray(ByVal RevitAModel As Autodesk.Revit.DB.Structure.AnalyticalModel, ByVal ACurveType As Autodesk.Revit.DB.Structure.AnalyticalCurveType) As Autodesk.Revit.DB.CurveArray
        Dim arrOut As Autodesk.Revit.DB.CurveArray = Nothing

        Dim ListBeta As System.Collections.Generic.IList(Of Autodesk.Revit.DB.Curve) = RevitAModel.GetCurves(ACurveType)
        arrOut = ToCurveArray(ListBeta)

        Return arrOut

    End Function
    ''' <summary>
    ''' Copies the items into a new List that is created only when the first item arrives. So a
    ''' Nothing input and an empty input both return Nothing, not an empty list, and callers must
    ''' test for Nothing before reading Count.
    ''' </summary>
    Public Function ToCurveList(ByVal ListCurve As System.Collections.Generic.IList(Of Autodesk.Revit.DB.Curve)) As System.Collections.Generic.List(Of Autodesk.Revit.DB.Curve)
        ToCurveList = Nothing
        If Not ListCurve Is Nothing Then
            Dim revcrv As Autodesk.Revit.DB.Curve
            Dim lreturn As System.Collections.Generic.List(Of Autodesk.Revit.DB.Curve) = Nothing
            For Each revcrv In ListCurve
                If lreturn Is Nothing Then
                    lreturn = New System.Collections.Generic.List(Of Autodesk.Revit.DB.Curve)
                End If
                If Not lreturn Is Nothing Then
                    lreturn.Add(revcrv)
                End If
            Next
            ToCurveList = lreturn
        End If
    End Function
    ''' <summary>
    ''' Unlike ToCurveList, an empty input gives an empty CurveArray of Size 0, and only a Nothing
    ''' input gives Nothing. SectionLoader.RevitApplication must already be set, since the array
    ''' comes from its creation factory.
    ''' </summary>
    Public Function ToCurveArray(ByVal ListCurve As System.Collections.Generic.IList(Of Autodesk.Revit.DB.Curve)) As Autodesk.Revit.DB.CurveArray
        ToCurveArray = Nothing
        If Not ListCurve Is Nothing Then
            Dim revcrv As Autodesk.Revit.DB.Curve
            Dim arrReturn As Autodesk.Revit.DB.CurveArray
            arrReturn = RevitSections.SectionLoader.RevitApplication.Create.NewCurveArray
            If Not arrReturn Is Nothing Then
                For Each revcrv In ListCurve
                    arrReturn.Append(revcrv)
                Next
            End If
            ToCurveArray = arrReturn
        End If
    End Function

    ''' <summary>
    ''' Works like ToCurveList but for points: a Nothing or an empty input returns Nothing, and
    ''' otherwise a new List holds the same XYZ references.
    ''' </summary>
    Public Function ToPointList(ByVal ListActPoints As System.Collections.Generic.IList(Of Autodesk.Revit.DB.XYZ)) As System.Collections.Generic.List(Of Autodesk.Revit.DB.XYZ)
        ToPointList = Nothing
        If Not ListActPoints Is Nothing Then
            Dim lreturn As System.Collections.Generic.List(Of Autodesk.Revit.DB.XYZ) = Nothing
            Dim revcrv As Autodesk.Revit.DB.XYZ
            For Each revcrv In ListActPoints
                If lreturn Is Nothing Then
                    lreturn = New System.Collections.Generic.List(Of Autodesk.Revit.DB.XYZ)
                End If
                If Not lreturn Is Nothing Then
                    lreturn.Add(revcrv)
                End If
            Next
            ToPointList = lreturn
        End If
    End Function
End Module
End Namespace
