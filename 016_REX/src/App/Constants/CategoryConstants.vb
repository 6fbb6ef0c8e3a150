' Holds category names and numeric category ids as constants, plus helpers that compare a category
' or element id against such a number. IsCategory compares directly, while the other helpers
' reduce their arguments to integer values and defer to AreEqualIds, which is a plain numeric
' equality.
Option Compare Text

Namespace App.Constants

    Module CategoryConstants

        Public Const ColumnsCategoryName As String = "Structural Columns"
        Public Const FramingCategoryName As String = "Structural Framing"
        Public Const CurtainWallMullionsName As String = "Curtain Wall Mullions"
        Public Const WallsName As String = "Walls"
        Public Const FloorsName As String = "Floors"
        Public Const FoundationsName As String = "Structural Foundations"
        Public Const ProjectInfoName As String = "Project Information"
        Public Const LoadCasesName As String = "Structural Load Cases"
        Public Const LoadsName As String = "Structural Loads"
        Public Const PointLoadsName As String = "Point Loads"
        Public Const LineLoadsName As String = "Line Loads"
        Public Const AreaLoadsName As String = "Area Loads"

        Public Const ColumnsCategoryId As Long = -2001330
        Public Const FramingCategoryId As Long = -2001320
        Public Const ProjectInfoCategoryId As Long = -2003101
        Public Const WallsCategoryId As Long = -2000011
        Public Const FloorsCategoryId As Long = -2000032
        Public Const FoundationsCategoryId As Long = -2001300
        Public Const CurtainWallCategoryId As Long = -2003101
        Public Const LoadCasesCategoryId As Long = -2005210
        Public Const PointLoadsCategoryId As Long = -2005200
        Public Const LineLoadsCategoryId As Long = -2005201
        Public Const AreaLoadsCategoryId As Long = -2005202
        Public Const LoadsCategoryId As Long = -2005203
        Public Const AuxiliaryCategoryId As Long = -2009030

        ''' <summary>
        ''' Returns False for a Nothing category; otherwise compares its id's IntegerValue, widened
        ''' to Long, with loRUID.
        ''' </summary>
        Public Function IsCategory(ByVal elm As Autodesk.Revit.DB.Category, ByVal loRUID As Long) As Boolean

            IsCategory = False
            If Not (elm Is Nothing) Then
                If elm.Id.IntegerValue = loRUID Then IsCategory = True
            End If

        End Function

        ''' <summary>
        ''' Both ids must be non-Nothing, since IntegerValue is read on each without a check.
        ''' </summary>
        Public Function AreSameElementId(ByVal loId1 As Autodesk.Revit.DB.ElementId, ByVal loId2 As Autodesk.Revit.DB.ElementId) As Boolean

            Return AreEqualIds(loId1.IntegerValue, loId2.IntegerValue)

        End Function


        ''' <summary>
        ''' The BuiltInCategory argument converts to its underlying number, so this matches an id
        ''' whose integer value equals that enum value.
        ''' </summary>
        Public Function IsBuiltInCategory(ByVal loId As Autodesk.Revit.DB.ElementId, ByVal loCategory As Autodesk.Revit.DB.BuiltInCategory) As Boolean

            Return AreEqualIds(loId.IntegerValue, loCategory)

        End Function


        Public Function AreEqualIds(ByVal llId1 As Long, ByVal llId2 As Long) As Boolean
            AreEqualIds = False
            If (llId1 = llId2) Then
                AreEqualIds = True
            End If
        End Function

    End Module


End Namespace
