' Holds the choices for a send operation and moves them between these fields and two stores, using
' helpers inherited from clOptions. FromParams and ToParams use the per-option names below.
' FromJournal and ToJournal use the same names under the MyName section. FromJournal ends by
' calling ToParams, so replaying a journal also rewrites the parameters. The three version strings
' are written from the running application, not from the fields, and only FromParams reads them
' back.
Option Compare Text
Namespace REX.DRevit2Robot

Public Class clSendOptions
   Inherits clOptions
   ' DO NOT REFERENCE REVIT
   Public Enum SelectionEnum
      EntireProject = 0
      CurrentSelection = 1
   End Enum
   Public Enum MaterialsEnum
      MaterialsDefault = 0
      MaterialsCreate = 1
      MaterialsMatch = 2
   End Enum
   ''' <summary>
   ''' The values are 0 and 2, with no member for 1. A stored 1 would still load, but as an unnamed
   ''' enum value.
   ''' </summary>
   Public Enum ReleasesEnum
      ReleasesUseRevit = 0
      ReleasesDontUse = 2
   End Enum
   Public Enum CurtainWallsEnum
      Simplified = 0
      Mixed = 1
      Detailed = 2
   End Enum
   Public Correction As Boolean
   Public Selection As SelectionEnum
   Public Materials As MaterialsEnum
   Public Releases As ReleasesEnum
   Public ReleasesConvert As Boolean
   Public RevitBuild As String
   Public RevitName As String
   Public RevitNumber As String
   Public Offsets As Boolean
   Public Views As Boolean
   Public DeadLoadCase As Integer
   Public CurtainWalls As CurtainWallsEnum

   ''' <summary>
   ''' Section name passed to every journal read and write in this class.
   ''' </summary>
   Public Const MyName As String = "SendOptions"
   ''' <summary>
   ''' Each ParamName constant is the key of one option and is shared by the parameter and journal
   ''' paths. Renaming one leaves values already saved under the old key unread.
   ''' </summary>
   Public Const RevitBuildParamName As String = "SOptRevitBuild"
   Public Const RevitNameParamName As String = "SOptRevitName"
   Public Const RevitNumberParamName As String = "SOptRevitNumber"
   Public Const CorrectionParamName As String = "SOptCorrection"
   Public Const SelectionParamName As String = "SOptSelection"
   Public Const MaterialsParamName As String = "SOptMaterials"
   Public Const ReleasesParamName As String = "SOptReleases"
   Public Const ReleasesConvertParamName As String = "SOptReleasesCnv"
   Public Const OffsetsParamName As String = "SOptOffsets"
   Public Const ViewsParamName As String = "SOptViews"
   Public Const DeadLoadCaseParamName As String = "SOptDeadLoadCase"
   Public Const CurtainWallsParamName As String = "SOptCurtainWalls"
   ''' <summary>
   ''' Each read passes a default: entire project, create materials, don't use releases, convert
   ''' releases, dead load case 1 and simplified curtain walls. The remaining options default to
   ''' False or an empty string.
   ''' </summary>
   Public Sub FromParams()
      RevitBuild = GetTextParam(RevitBuildParamName, "")
      RevitName = GetTextParam(RevitNameParamName, "")
      RevitNumber = GetTextParam(RevitNumberParamName, "")
      Correction = GetBoolParam(CorrectionParamName, False)
      Selection = GetIntegerParam(SelectionParamName, SelectionEnum.EntireProject)
      Materials = GetIntegerParam(MaterialsParamName, MaterialsEnum.MaterialsCreate)
      Releases = GetIntegerParam(ReleasesParamName, ReleasesEnum.ReleasesDontUse)
      ReleasesConvert = GetBoolParam(ReleasesConvertParamName, True)
      Offsets = GetBoolParam(OffsetsParamName, False)
      Views = GetBoolParam(ViewsParamName, False)
      DeadLoadCase = GetIntegerParam(DeadLoadCaseParamName, 1)
      CurtainWalls = GetIntegerParam(CurtainWallsParamName, CurtainWallsEnum.Simplified)
   End Sub
   ''' <summary>
   ''' The option bindings are created before any value is written. The version values come from the
   ''' current Revit application, so saving records the version that wrote them.
   ''' </summary>
   Public Sub ToParams()
      RevitRobotBridge.ParameterSync.CreateSuperBarsOptionBindings()
      SetParam(RevitBuildParamName, RevitSections.SectionLoader.RevitApplication.VersionBuild)
      SetParam(RevitNameParamName, RevitSections.SectionLoader.RevitApplication.VersionName)
      SetParam(RevitNumberParamName, RevitSections.SectionLoader.RevitApplication.VersionNumber)
      SetParam(CorrectionParamName, Correction)
      SetParam(SelectionParamName, CInt(Selection))
      SetParam(MaterialsParamName, CInt(Materials))
      SetParam(ReleasesParamName, CInt(Releases))
      SetParam(ReleasesConvertParamName, ReleasesConvert)
      SetParam(OffsetsParamName, Offsets)
      SetParam(ViewsParamName, Views)
      SetParam(DeadLoadCaseParamName, DeadLoadCase)
      SetParam(CurtainWallsParamName, CInt(CurtainWalls))
   End Sub
   ''' <summary>
   ''' Reads the same options as FromParams, with the same defaults, except the three version
   ''' strings. It then calls ToParams to push the values into the parameters.
   ''' </summary>
   Public Sub FromJournal()
      Correction = GetBoolFromJournal(MyName, CorrectionParamName, False)
      Selection = GetIntegerFromJournal(MyName, SelectionParamName, SelectionEnum.EntireProject)
      Materials = GetIntegerFromJournal(MyName, MaterialsParamName, MaterialsEnum.MaterialsCreate)
      Releases = GetIntegerFromJournal(MyName, ReleasesParamName, ReleasesEnum.ReleasesDontUse)
      ReleasesConvert = GetBoolFromJournal(MyName, ReleasesConvertParamName, True)
      Offsets = GetBoolFromJournal(MyName, OffsetsParamName, False)
      Views = GetBoolFromJournal(MyName, ViewsParamName, False)
      DeadLoadCase = GetIntegerFromJournal(MyName, DeadLoadCaseParamName, 1)
      CurtainWalls = GetIntegerFromJournal(MyName, CurtainWallsParamName, CurtainWallsEnum.Simplified)
      ToParams()
   End Sub
   ''' <summary>
   ''' Mirrors ToParams, writing the same keys and values to the journal under MyName.
   ''' </summary>
   Public Sub ToJournal()
      RevitRobotBridge.ParameterSync.CreateSuperBarsOptionBindings()
      SetJournal(MyName, RevitBuildParamName, RevitSections.SectionLoader.RevitApplication.VersionBuild)
      SetJournal(MyName, RevitNameParamName, RevitSections.SectionLoader.RevitApplication.VersionName)
      SetJournal(MyName, RevitNumberParamName, RevitSections.SectionLoader.RevitApplication.VersionNumber)
      SetJournal(MyName, CorrectionParamName, Correction)
      SetJournal(MyName, SelectionParamName, CInt(Selection))
      SetJournal(MyName, MaterialsParamName, CInt(Materials))
      SetJournal(MyName, ReleasesParamName, CInt(Releases))
      SetJournal(MyName, ReleasesConvertParamName, ReleasesConvert)
      SetJournal(MyName, OffsetsParamName, Offsets)
      SetJournal(MyName, ViewsParamName, Views)
      SetJournal(MyName, DeadLoadCaseParamName, DeadLoadCase)
      SetJournal(MyName, CurtainWallsParamName, CInt(CurtainWalls))
   End Sub
End Class
End Namespace
