' Picks and locates a section profile family from a structural family symbol. IsCable, IsTapered
' and PRSTypSec read the symbol's "Cable Material", "Tapered" and "Shape Type" parameters and
' return flags and an integer code of the kinds PRSFamilyName takes. PRSFamilyName combines these
' with the material and structural type into a family base name. PRSFamilyFilePath maps a base
' name to an .rfa file. Each method returns an empty string, zero or False when nothing matches,
' so callers must test for those values.
Option Compare Text
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.DB.Structure
Imports Autodesk.REX.Common
Imports Autodesk


Namespace REX.DRevit2Robot
Public Class clSectionPRS
   ''' <summary>
   ''' Builds &lt;common data location&gt;\Revit\Profiles\&lt;FileName&gt;.rfa, with FileName passed
   ''' without an extension. The path is returned only if the file exists; otherwise the result is
   ''' an empty string.
   ''' </summary>
   Public Function PRSFamilyFilePath(FileName As String) As String
      Dim path, fullPath As String
      Dim rexEnv As New Autodesk.REX.Common.REXEnvironment("2011")
      path = rexEnv.GetCommonDataLocation(False, False)
      fullPath = path & "\Revit\Profiles\" & FileName & ".rfa"
      Dim fs As Scripting.IFileSystem3
      fs = FileChecks.FilePathHelper.CreateFileSystem()
      If fs.FileExists(fullPath) = False Then
         fullPath = ""
      End If
      Return fullPath
   End Function
   ''' <summary>
   ''' Joins a prefix, chosen by material, structural type and tapering, to a suffix chosen by
   ''' ShapeType. Any combination not listed below yields an empty string.
   ''' </summary>
   Public Function PRSFamilyName(IsConcrete As Boolean,
                                 IsCable As Boolean,
                                 ShapeType As Integer,
                                 IsInverted As Boolean,
                                 IsFilled As Boolean,
                                 IsTapered As Boolean,
                                 StructuralType As StructuralType) As String
      Dim retval As String = ""
      Dim root As String = ""
      ' The cable flag wins over the concrete flag and ignores ShapeType. Only columns, beams and
      ' braces get a name.
      If IsCable Then
         If StructuralType = StructuralType.Column Then
            retval = "STEEL_COL_CABLE"
         ElseIf StructuralType = StructuralType.Beam Or StructuralType = StructuralType.Brace Then
            retval = "STEEL_BEAM_CABLE"
         End If
      Else
         If IsConcrete Then
            If StructuralType = StructuralType.Column Then
               If IsTapered Then
                  root = "CONCRETE_TCOL_"
               Else
                  root = "CONCRETE_COL_"
               End If
               ' For example, a concrete, untapered column with ShapeType -103 gives
               ' "CONCRETE_COL_C". A code not listed leaves retval empty even though root was set.
               Select Case ShapeType
               Case -103     'STI 12338
                  retval = root & "C"
               Case -102
                  retval = root & "CH"
               Case -101
                  retval = root & "CQ"
               Case -106
                  retval = root & "L"
               Case -104
                  retval = root & "P"
               Case -108
                  retval = root & "R"
               Case -107
                  retval = root & "T"
               Case -105
                  retval = root & "Z"
               End Select
            ElseIf StructuralType = StructuralType.Beam Or StructuralType = StructuralType.Brace Then
               If IsTapered Then
                  root = "CONCRETE_TBEAM_"
               Else
                  root = "CONCRETE_BEAM_"
               End If
               ' Beam and brace codes differ from the column codes. -1 and -3 both give the R
               ' suffix, and only -2 looks at IsInverted, so a tapered inverted beam with -2 gives
               ' "CONCRETE_TBEAM_T-INV".
               Select Case ShapeType
               Case -1
                  retval = root & "R"     'STI 12338
               Case -3
                  retval = root & "R"
               Case -106
                  retval = root & "L"
               Case -2
                  If IsInverted Then
                     retval = root & "T-INV"
                  Else
                     retval = root & "T"
                  End If
               Case -4
                  retval = root & "I"
               End Select
            End If
         Else

            ' Set for codes 100, 41 and 99. Their names then get a WOOD_ prefix instead of STEEL_
            ' in the block below.
            Dim isConvertToParametric As Boolean = False

            ' Reached for any non-cable, non-concrete symbol. Codes 31 and 92 are the only ones
            ' whose name depends on IsFilled.
            If (StructuralType = StructuralType.Column Or
                StructuralType = StructuralType.Beam Or
                StructuralType = StructuralType.Brace) Then
               Select Case ShapeType
               Case 100
                  isConvertToParametric = True
                  retval = "ROUND"
               Case 41
                  isConvertToParametric = True
                  retval = "RECT"
               Case 99
                  isConvertToParametric = True
                  retval = "DRECT"
               Case 91
                  retval = "BOX"
               Case 102
                  retval = "BOX2"
               Case 37, 97
                  retval = "C"
               Case 101, 44
                  retval = "ROUND"
               Case 95
                  retval = "I-ASYM"
               Case 10, 30, 94
                  retval = "I"
               Case 36, 93
                  retval = "HOLLOW-TUBE"
               Case 31, 92
                  If IsFilled Then
                     retval = "RECT"
                  Else
                     retval = "HOLLOW-RECT"
                  End If
               Case 96
                  retval = "T"
               Case 103
                  retval = "POLYGON"
               End Select
            End If

            ' The prefix is added only once a shape name was found, so an unknown code still
            ' returns empty. Example: an untapered beam with code 31 and IsFilled True gives
            ' "STEEL_BEAM_RECT", while code 41 gives "WOOD_BEAM_RECT".
            If retval <> "" Then
               If Not isConvertToParametric Then
                  If StructuralType = StructuralType.Column Then
                     If IsTapered Then
                        retval = "STEEL_TCOL_" & retval
                     Else
                        retval = "STEEL_COL_" & retval
                     End If
                  ElseIf (StructuralType = StructuralType.Beam Or
                      StructuralType = StructuralType.Brace) Then
                     If IsTapered Then
                        retval = "STEEL_TBEAM_" & retval
                     Else
                        retval = "STEEL_BEAM_" & retval
                     End If
                  End If
               Else
                  If StructuralType = StructuralType.Column Then
                     If IsTapered Then
                        retval = "WOOD_TCOL_" & retval
                     Else
                        retval = "WOOD_COL_" & retval
                     End If
                  ElseIf (StructuralType = StructuralType.Beam Or
                      StructuralType = StructuralType.Brace) Then
                     If IsTapered Then
                        retval = "WOOD_TBEAM_" & retval
                     Else
                        retval = "WOOD_BEAM_" & retval
                     End If
                  End If
               End If
            End If
         End If
      End If
      Return retval
   End Function
   ''' <summary>
   ''' A double value is rounded with CInt, which rounds .5 to the nearest even integer. A missing
   ''' parameter or any other storage type gives 0, and 0 matches no case in PRSFamilyName.
   ''' </summary>
   Public Function PRSTypSec(ByVal Symbol As FamilySymbol) As Integer
      Dim retVal As Integer = 0
      Dim parameter As Parameter = Nothing
      parameter = RevitRobotExchange.ExchangeBridge.RevitParameters.GetParameterByDefinitionName(Symbol, "Shape Type")
      If parameter IsNot Nothing Then
         If parameter.StorageType = StorageType.Integer Then
            retVal = parameter.AsInteger
         ElseIf parameter.StorageType = StorageType.Double Then
            retVal = CInt(parameter.AsDouble)
         End If
      End If
      Return retVal
   End Function
   ''' <summary>
   ''' True only when "Cable Material" is a string parameter holding something other than spaces. A
   ''' missing or differently typed parameter gives False.
   ''' </summary>
   Public Function IsCable(ByVal Symbol As FamilySymbol) As Boolean
      Dim retVal As Boolean = False
      Dim parameter As Parameter = Nothing
      parameter = RevitRobotExchange.ExchangeBridge.RevitParameters.GetParameterByDefinitionName(Symbol, "Cable Material")
      If parameter IsNot Nothing Then
         If parameter.StorageType = StorageType.String Then
            Dim cableMat As String = parameter.AsString
            If Len(Trim(cableMat)) > 0 Then
               retVal = True
            End If
         End If
      End If
      Return retVal
   End Function
   ''' <summary>
   ''' True when "Tapered" is an integer parameter other than zero. A missing parameter or
   ''' non-integer storage gives False.
   ''' </summary>
   Public Function IsTapered(ByVal Symbol As FamilySymbol) As Boolean
      Dim retVal As Boolean = False
      Dim parameter As Parameter = Nothing
      parameter = RevitRobotExchange.ExchangeBridge.RevitParameters.GetParameterByDefinitionName(Symbol, "Tapered")
      If parameter IsNot Nothing Then
         If parameter.StorageType = StorageType.Integer Then
            Dim tap As Integer = parameter.AsInteger
            If tap <> 0 Then
               retVal = True
            End If
         End If
      End If
      Return retVal
   End Function
End Class
End Namespace
