Option Compare Text

Imports REX.ContentGenerator.Families
Imports RobotSectionMapping

Namespace RobotRexBridge
 ''' <summary>
 ''' The module keeps no fields of its own, so its functions share no state and can be called in any
 ''' order. ImportSectionParameters reads a section's shape type and turns it into a family section
 ''' type with its dimensions. ExportSectionParameters writes the dimensions back, choosing the
 ''' shape from the section type and material. GetShapeTypes lists the shapes that lead to each
 ''' family type, and ResolveMaterial picks the material that import also assigns.
 ''' </summary>
 Module SectionFamilyConverter
  ''' <summary>
  ''' Chooses the family material for an analysis section: 3 for concrete, 2 for shape types 100, 41
  ''' and 99, and 1 for every other shape. ImportSectionParameters gives the same three shapes
  ''' material 2, so the two lists must stay in step.
  ''' </summary>
  Public Function ResolveMaterial(ByVal LoadedSection As RobotOM.RobotBarSectionData) As EMaterial
   ' Initialising with Nothing gives Mat the enum's zero value. Both the concrete branch and the
   ' Case Else below assign Mat, so the function never returns that starting value.
   Dim Mat As EMaterial = Nothing
   ' The concrete flag is checked before the shape type, so a concrete section gets material 3
   ' whatever shape it has.
   If LoadedSection.IsConcrete Then
    ' ImportSectionParameters also sets Section.Material to 3 for concrete before it dispatches on
    ' shape. A caller that uses either function gets the same material for a concrete section.
    Mat = CType(3, EMaterial)
   Else
    ' The shape type is compared against enum members made from plain integers. When IsConcrete is
    ' False, a negative shape that usually appears only for concrete data falls into Case Else and
    ' gets material 1.
    Select Case LoadedSection.ShapeType
     ' Example: a section that is not concrete and has ShapeType 99 matches here and yields
     ' material 2. A section with ShapeType 91 misses all three labels and yields material 1.
     Case CType(100, RobotOM.IRobotBarSectionShapeType),
          CType(41, RobotOM.IRobotBarSectionShapeType),
          CType(99, RobotOM.IRobotBarSectionShapeType)
      Mat = CType(2, EMaterial)
     Case Else
      ' Material 1 is the value that most non-concrete branches of ExportSectionParameters test
      ' for. A section resolved here to 1 can therefore be written back through those branches.
      Mat = CType(1, EMaterial)
    End Select
   End If
   Return Mat
  End Function

  ''' <summary>
  ''' Copies the name and material characteristics onto the family material type. Returns False if
  ''' reading or writing any property throws. Assignments made before the failing one stay on
  ''' Section, so a False result can leave it partly filled.
  ''' </summary>
  Public Function CopyMaterialParameters( _
   ByVal RevitTypeParameter As RobotOM.RobotMaterialData, _
   ByVal material As EMaterial, _
   ByRef Section As REXFamilyType_Material) _
   As _
   Boolean

   ' Success is assumed up front and changes only if the Catch block runs.
   CopyMaterialParameters = True
   ' Each line inside the Try reads one property of RevitTypeParameter and assigns it to Section.
   ' The Catch does not rethrow, so the caller sees only the Boolean and never the exception
   ' itself.
   Try
    ' TypeName and Parameters.NAME both take the material name, so the two always match after a
    ' successful copy.
    Section.TypeName = RevitTypeParameter.Name

    Section.Parameters.NAME = RevitTypeParameter.Name

    ' The characteristics are assigned unchanged, with no scaling or unit conversion. Whatever
    ' units RevitTypeParameter holds pass straight onto Section.
    Section.Parameters.Characteristics.E = RevitTypeParameter.E 'Young – modulus,
    ' Source and target names differ here: DumpCoef feeds DAMPCOEF. The pairing comes from this
    ' assignment alone, so a search for one name will not find the other.
    Section.Parameters.Characteristics.DAMPCOEF = RevitTypeParameter.DumpCoef 'damping factor,
    ' Kirchoff feeds KIRCHOFF. Because Option Compare Text governs only string comparisons, the
    ' spelling and case of these member names still have to match the declared members.
    Section.Parameters.Characteristics.KIRCHOFF = RevitTypeParameter.Kirchoff 'G – shear modulus,
    Section.Parameters.Characteristics.LX = RevitTypeParameter.LX 'thermal expansion coefficient,
    ' Worked failure case: if reading NU throws, E, DAMPCOEF, KIRCHOFF and LX are already on
    ' Section. RE and everything below keep whatever values Section held before the call.
    Section.Parameters.Characteristics.NU = RevitTypeParameter.NU 'coefficient of transverse expansion (Puasson’s coefficient),
    Section.Parameters.Characteristics.RE = RevitTypeParameter.RE 'proof stress,
    Section.Parameters.Characteristics.RO = RevitTypeParameter.RO 'specific weight,
    Section.Parameters.Characteristics.CS = RevitTypeParameter.CS 'yield point
    Section.Parameters.Characteristics.RT = RevitTypeParameter.RT 'ultimate stress,
    ' GMean feeds GMEAN. It is copied like the other characteristics, with no check of its range.
    Section.Parameters.Characteristics.GMEAN = RevitTypeParameter.GMean 'additional own weight,
    ' The six directional proof stresses come after RE. Their source names are shortened
    ' differently from the targets: RE_AxCompr goes to RE_AXCOMP and RE_TrCompr goes to
    ' RE_TRCOMPR.
    Section.Parameters.Characteristics.RE_AXCOMP = RevitTypeParameter.RE_AxCompr 'proof stress for axial compression,
    Section.Parameters.Characteristics.RE_AXTENS = RevitTypeParameter.RE_AxTens 'proof stress for axial tension,
    Section.Parameters.Characteristics.RE_BENDING = RevitTypeParameter.RE_Bending 'proof stress for bending,
    Section.Parameters.Characteristics.RE_SHEAR = RevitTypeParameter.RE_Shear 'proof stress for shear,
    Section.Parameters.Characteristics.RE_TRCOMPR = RevitTypeParameter.RE_TrCompr 'proof stress for compression across fibers,
    Section.Parameters.Characteristics.RE_TRTENS = RevitTypeParameter.RE_TrTens 'proof stress for tension across fibers,
   Catch ex As Exception
    ' Fields assigned before the exception are not rolled back.
    CopyMaterialParameters = False
   End Try

  End Function

  'Dostane konkretni section a vrati jeho REx rodinu
  Public Function ImportSectionParameters(ByVal name As String, _
                        ByVal BarSectionData As RobotOM.RobotBarSectionData, _
                        ByVal kruhovy As Boolean, _
                        ByVal lbl As RobotOM.RobotLabel, _
                        ByRef Section As REXFamilyType_ParamSection) As Boolean

   ' Receives the concrete end height from GetTapered. It stays 0 for steel and is read only in
   ' the tapered concrete branches.
   Dim lngTapered As Double
   ' Result becomes True only inside a matched Case or the cable branch. It decides both the
   ' return value and whether TypeName is written at the end.
   Dim Result As Boolean = False
   ' IsConcrete is stored once. It then picks which taper source applies and whether material 3 is
   ' set before the dispatch.
   Dim Concrete As Boolean = False
   ' No Case label below is 0, so this default would match nothing even if the Select saw it.
   Dim lastDecision As Integer = 0
   Dim bTaperedConcrete As Boolean = False
   ' bZeroThickness defaults to False. It gets a value only when kruhovy is False, and only the 92
   ' and 31 Case reads it.
   Dim bZeroThickness As Boolean = False
   ' bTapered decides, in every Case that tests it, whether DimensionsEnd is filled from a second
   ' source. Shapes -103 to -108, 100 and 201 set Tapered False without looking at it.
   Dim bTapered As Boolean = False
   ' nCount holds a record index from FindNonstd. Only the positive-shape Cases assign or read it.
   Dim nCount As Integer

   ' For a cable (kruhovy True), BarSectionData is never read. lastDecision stays 0 and the cable
   ' branch at the bottom fills the section instead.
   If Not kruhovy Then

    ' The concrete flag steers only taper detection and the early material. The Select below
    ' dispatches on ShapeType alone, so concrete data with a positive shape still runs a nonstd
    ' Case. For shapes 100, 41 and 99 that Case then replaces material 3 with 2.
    Concrete = BarSectionData.IsConcrete
    bTaperedConcrete = SectionMapper.IsTaperedConcrete(BarSectionData)
    ' This flag is used only by shapes 92 and 31 below.
    bZeroThickness = SectionMapper.HasZeroThickness(BarSectionData)

    If Concrete Then
     ' RobotConc is a local reference used only for the Nothing test and the GetTapered call. The
     ' negative Cases below read BarSectionData.Concrete again on their own.
     Dim RobotConc As RobotOM.RobotBarSectionConcreteData
     RobotConc = BarSectionData.Concrete
     If Not RobotConc Is Nothing Then
      ' GetTapered fills lngTapered with the total height at the end of the bar. Its Boolean
      ' return is the only taper flag for concrete sections, because the NonstdCount test below
      ' runs only for non-concrete data. When RobotConc is Nothing, bTapered stays False and
      ' lngTapered stays 0.
      bTapered = RobotConc.GetTapered(lngTapered)
     End If

     ' Concrete sets the material here, before the shape dispatch. Among the steel cases below,
     ' only shapes 100, 41 and 99 set a material. Every other steel shape keeps whatever material
     ' the caller had already put on Section.
     Section.Material = CType(3, EMaterial)
    ElseIf BarSectionData.NonstdCount = 2 Then
     bTapered = True
    End If
    ' The shape type is held as an Integer so the Case labels below can be plain numbers. In this
    ' method the negative labels read through BarSectionData.Concrete and the positive labels read
    ' nonstd records. A new shape must use the access path of its sign group.
    lastDecision = BarSectionData.ShapeType
   End If

   ' The second kruhovy test makes the shape dispatch and the cable branch one If/Else, so exactly
   ' one of them runs.
   If Not kruhovy Then
    ' A shape type with no Case here leaves Result False. Shape -1 is read here but does not
    ' appear in GetShapeTypes.
    Select Case lastDecision

     ' Shape -103 becomes type 4. Export writes type 4 back to -103 only for material 3, and
     ' import has set material 3 for concrete data.
     Case -103
      ' Type 4 is produced by shapes -103, 100, 101 and 44. The section type alone cannot tell
      ' them apart, and on export the material picks the shape: 1 gives 101, 2 gives 100 and 3
      ' gives -103.
      Section.Parameters.SectionType = CType(4, ESectionType)
      ' These concrete round shapes are always read as untapered, even when GetTapered has
      ' returned True for this section.
      Section.Parameters.Tapered = False
      ' Shapes -101 to -104 all take the diameter from value 6. Export writes d into the same
      ' value for these shapes.
      Section.Parameters.Dimensions.d = BarSectionData.Concrete.GetValue(CType(6, RobotOM.IRobotBarSectionConcreteDataValue))
      Result = True

     ' Shape -102 becomes type 5. Export of type 5 has only a material 3 branch, which writes -102
     ' with d in value 6.
     Case -102
      Section.Parameters.SectionType = CType(5, ESectionType)
      Section.Parameters.Tapered = False
      Section.Parameters.Dimensions.d = BarSectionData.Concrete.GetValue(CType(6, RobotOM.IRobotBarSectionConcreteDataValue))
      Result = True

     ' Shape -101 becomes type 6. Its only export branch is material 3, writing -101 with d in
     ' value 6.
     Case -101
      Section.Parameters.SectionType = CType(6, ESectionType)
      Section.Parameters.Tapered = False
      Section.Parameters.Dimensions.d = BarSectionData.Concrete.GetValue(CType(6, RobotOM.IRobotBarSectionConcreteDataValue))
      Result = True

     ' Shape -106 becomes type 18. Export of type 18 exists only for material 3, so this shape
     ' goes back out only when the material is still 3.
     Case -106
      Section.Parameters.SectionType = CType(18, ESectionType)
      Section.Parameters.Tapered = False
      ' Height and width are taken raw from values 0 and 1. Only the two thicknesses below are
      ' derived.
      Section.Parameters.Dimensions.h = BarSectionData.Concrete.GetValue(CType(0, RobotOM.IRobotBarSectionConcreteDataValue))
      Section.Parameters.Dimensions.b = BarSectionData.Concrete.GetValue(CType(1, RobotOM.IRobotBarSectionConcreteDataValue))
      ' Web and flange thickness are stored as differences: tw = b - value 3 and tf = h - value 2.
      ' Example: b = 400 with value 3 = 250 gives tw = 150. Export computes value 3 = b - tw and
      ' value 2 = h - tf, so any change to one direction must be made to the other.
      Section.Parameters.Dimensions.tw = BarSectionData.Concrete.GetValue(CType(1, RobotOM.IRobotBarSectionConcreteDataValue)) - _
          BarSectionData.Concrete.GetValue(CType(3, RobotOM.IRobotBarSectionConcreteDataValue))
      ' Worked tf: h = 600 with value 2 = 450 gives tf = 150, and export then writes value 2 = 600
      ' - 150 = 450 again.
      Section.Parameters.Dimensions.tf = BarSectionData.Concrete.GetValue(CType(0, RobotOM.IRobotBarSectionConcreteDataValue)) - _
          BarSectionData.Concrete.GetValue(CType(2, RobotOM.IRobotBarSectionConcreteDataValue))
      Result = True

     ' Shape -104 becomes type 16 with d from value 6. The concrete export of type 16 also puts
     ' the fixed number 6 into value 7, which this Case never reads.
     Case -104
      Section.Parameters.SectionType = CType(16, ESectionType)
      Section.Parameters.Tapered = False
      Section.Parameters.Dimensions.d = BarSectionData.Concrete.GetValue(CType(6, RobotOM.IRobotBarSectionConcreteDataValue))
      Result = True

     ' Shape -108 becomes type 2 and is always read as untapered. By contrast, -1 and -3 honour
     ' bTapered and can fill DimensionsEnd.
     Case -108
      Section.Parameters.SectionType = CType(2, ESectionType)
      Section.Parameters.Tapered = False
      ' Width from value 1 and height from value 0 are the same indices that -1 and -3 use. Export
      ' of type 2 for material 3 writes them to those indices.
      Section.Parameters.Dimensions.b = BarSectionData.Concrete.GetValue(CType(1, RobotOM.IRobotBarSectionConcreteDataValue))
      Section.Parameters.Dimensions.h = BarSectionData.Concrete.GetValue(CType(0, RobotOM.IRobotBarSectionConcreteDataValue))
      Result = True

     ' Shape -107 becomes type 21. Export of type 12 with element type 2 also writes -107, so such
     ' a section comes back as type 21.
     Case -107
      Section.Parameters.SectionType = CType(21, ESectionType)
      Section.Parameters.Tapered = False
      ' Values 0 to 5 go straight to h, b, h1, l1, h2 and l2 without conversion. Export of types
      ' 21 and 14 writes the same indices back.
      Section.Parameters.Dimensions.h = BarSectionData.Concrete.GetValue(CType(0, RobotOM.IRobotBarSectionConcreteDataValue))
      Section.Parameters.Dimensions.b = BarSectionData.Concrete.GetValue(CType(1, RobotOM.IRobotBarSectionConcreteDataValue))
      Section.Parameters.Dimensions.h1 = BarSectionData.Concrete.GetValue(CType(2, RobotOM.IRobotBarSectionConcreteDataValue))
      Section.Parameters.Dimensions.l1 = BarSectionData.Concrete.GetValue(CType(3, RobotOM.IRobotBarSectionConcreteDataValue))
      Section.Parameters.Dimensions.h2 = BarSectionData.Concrete.GetValue(CType(4, RobotOM.IRobotBarSectionConcreteDataValue))
      Section.Parameters.Dimensions.l2 = BarSectionData.Concrete.GetValue(CType(5, RobotOM.IRobotBarSectionConcreteDataValue))
      Result = True

     ' Shape -105 has the same six-value layout as -107 but becomes type 14. Export of type 14
     ' writes -105 only for material 3.
     Case -105
      Section.Parameters.SectionType = CType(14, ESectionType)
      Section.Parameters.Tapered = False
      Section.Parameters.Dimensions.h = BarSectionData.Concrete.GetValue(CType(0, RobotOM.IRobotBarSectionConcreteDataValue))
      Section.Parameters.Dimensions.b = BarSectionData.Concrete.GetValue(CType(1, RobotOM.IRobotBarSectionConcreteDataValue))
      Section.Parameters.Dimensions.h1 = BarSectionData.Concrete.GetValue(CType(2, RobotOM.IRobotBarSectionConcreteDataValue))
      Section.Parameters.Dimensions.l1 = BarSectionData.Concrete.GetValue(CType(3, RobotOM.IRobotBarSectionConcreteDataValue))
      Section.Parameters.Dimensions.h2 = BarSectionData.Concrete.GetValue(CType(4, RobotOM.IRobotBarSectionConcreteDataValue))
      Section.Parameters.Dimensions.l2 = BarSectionData.Concrete.GetValue(CType(5, RobotOM.IRobotBarSectionConcreteDataValue))
      Result = True

     ' The -1 and -3 Cases are identical line for line. Keeping them in step means a change to one
     ' is made to the other as well.
     Case -1
      Section.Parameters.SectionType = CType(2, ESectionType)
      ' Untapered reading fills only Dimensions. Whatever DimensionsEnd held on entry is left
      ' unchanged.
      If Not bTapered Then
       Section.Parameters.Tapered = False
       Section.Parameters.Dimensions.h = BarSectionData.Concrete.GetValue(CType(0, RobotOM.IRobotBarSectionConcreteDataValue))
       Section.Parameters.Dimensions.b = BarSectionData.Concrete.GetValue(CType(1, RobotOM.IRobotBarSectionConcreteDataValue))
      Else
       Section.Parameters.Tapered = True
       Section.Parameters.Dimensions.h = BarSectionData.Concrete.GetValue(CType(0, RobotOM.IRobotBarSectionConcreteDataValue))
       Section.Parameters.Dimensions.b = BarSectionData.Concrete.GetValue(CType(1, RobotOM.IRobotBarSectionConcreteDataValue))
       '
       Section.Parameters.DimensionsEnd.h = lngTapered
       Section.Parameters.DimensionsEnd.b = BarSectionData.Concrete.GetValue(CType(1, RobotOM.IRobotBarSectionConcreteDataValue))
      End If
      Result = True

     ' Export of type 2 for material 3 with any element type other than 2 writes shape -3. In its
     ' tapered case it passes DimensionsEnd.h to SetTapered, the counterpart of the GetTapered
     ' read used here.
     Case -3
      Section.Parameters.SectionType = CType(2, ESectionType)
      If Not bTapered Then
       Section.Parameters.Tapered = False
       Section.Parameters.Dimensions.h = BarSectionData.Concrete.GetValue(CType(0, RobotOM.IRobotBarSectionConcreteDataValue))
       Section.Parameters.Dimensions.b = BarSectionData.Concrete.GetValue(CType(1, RobotOM.IRobotBarSectionConcreteDataValue))
      Else
       Section.Parameters.Tapered = True
       Section.Parameters.Dimensions.h = BarSectionData.Concrete.GetValue(CType(0, RobotOM.IRobotBarSectionConcreteDataValue))
       Section.Parameters.Dimensions.b = BarSectionData.Concrete.GetValue(CType(1, RobotOM.IRobotBarSectionConcreteDataValue))
       '
       Section.Parameters.DimensionsEnd.h = lngTapered
       Section.Parameters.DimensionsEnd.b = BarSectionData.Concrete.GetValue(CType(1, RobotOM.IRobotBarSectionConcreteDataValue))
      End If
      Result = True

     ' Shape -2 becomes type 12. Export of type 12 for material 3 writes -2 unless the element
     ' type is 2, and export of type 21 writes -2 in that case as well.
     Case -2
      Section.Parameters.SectionType = CType(12, ESectionType)
      If Not bTapered Then
       Section.Parameters.Tapered = False
       ' The family height excludes the flange: total height (value 0) minus flange thickness
       ' (value 100). Example: a total of 600 with a flange of 150 gives h = 450.
       ' ExportSectionParameters adds tf back when it writes shape -2, so both sides must use the
       ' same split.
       Section.Parameters.Dimensions.h = BarSectionData.Concrete.GetValue(CType(0, RobotOM.IRobotBarSectionConcreteDataValue)) - _
           BarSectionData.Concrete.GetValue(CType(100, RobotOM.IRobotBarSectionConcreteDataValue))
       ' For this shape the width comes from value 101, and value 1 goes to the web thickness.
       ' That differs from -1 and -3, where value 1 is the width b.
       Section.Parameters.Dimensions.b = BarSectionData.Concrete.GetValue(CType(101, RobotOM.IRobotBarSectionConcreteDataValue))
       Section.Parameters.Dimensions.tf = BarSectionData.Concrete.GetValue(CType(100, RobotOM.IRobotBarSectionConcreteDataValue))
       Section.Parameters.Dimensions.tw = BarSectionData.Concrete.GetValue(CType(1, RobotOM.IRobotBarSectionConcreteDataValue))
      Else
       Section.Parameters.Tapered = True
       Section.Parameters.Dimensions.h = BarSectionData.Concrete.GetValue(CType(0, RobotOM.IRobotBarSectionConcreteDataValue)) - _
           BarSectionData.Concrete.GetValue(CType(100, RobotOM.IRobotBarSectionConcreteDataValue))
       Section.Parameters.Dimensions.b = BarSectionData.Concrete.GetValue(CType(101, RobotOM.IRobotBarSectionConcreteDataValue))
       Section.Parameters.Dimensions.tf = BarSectionData.Concrete.GetValue(CType(100, RobotOM.IRobotBarSectionConcreteDataValue))
       Section.Parameters.Dimensions.tw = BarSectionData.Concrete.GetValue(CType(1, RobotOM.IRobotBarSectionConcreteDataValue))
       '
       Section.Parameters.DimensionsEnd.h = lngTapered - _
           BarSectionData.Concrete.GetValue(CType(100, RobotOM.IRobotBarSectionConcreteDataValue))
       Section.Parameters.DimensionsEnd.b = BarSectionData.Concrete.GetValue(CType(101, RobotOM.IRobotBarSectionConcreteDataValue))
       Section.Parameters.DimensionsEnd.tf = BarSectionData.Concrete.GetValue(CType(100, RobotOM.IRobotBarSectionConcreteDataValue))
       Section.Parameters.DimensionsEnd.tw = BarSectionData.Concrete.GetValue(CType(1, RobotOM.IRobotBarSectionConcreteDataValue))
      End If
      Result = True

     ' Shape -4 always becomes type 11 here. GetShapeTypes lists -4 for both type 10 and type 11,
     ' and export of either type writes -4 for material 3.
     Case -4
      Section.Parameters.SectionType = CType(11, ESectionType)
      If Not bTapered Then
       Section.Parameters.Tapered = False
       ' h is the height between the two flanges: total height (value 0) minus the flange
       ' thicknesses in values 10 and 12. Example: 800 - 150 - 100 gives h = 550.
       ' ExportSectionParameters writes h + tf1 + tf2 back into value 0, so the two formulas are
       ' inverses of each other.
       Section.Parameters.Dimensions.h = BarSectionData.Concrete.GetValue(CType(0, RobotOM.IRobotBarSectionConcreteDataValue)) - _
           BarSectionData.Concrete.GetValue(CType(10, RobotOM.IRobotBarSectionConcreteDataValue)) - _
           BarSectionData.Concrete.GetValue(CType(12, RobotOM.IRobotBarSectionConcreteDataValue))
       ' Values 10 and 11 feed the "1" members (tf1, b1), and values 12 and 13 feed the "2"
       ' members (tf2, b2). Export writes the members back to the same indices.
       Section.Parameters.Dimensions.b1 = BarSectionData.Concrete.GetValue(CType(11, RobotOM.IRobotBarSectionConcreteDataValue))
       Section.Parameters.Dimensions.b2 = BarSectionData.Concrete.GetValue(CType(13, RobotOM.IRobotBarSectionConcreteDataValue))
       Section.Parameters.Dimensions.tf1 = BarSectionData.Concrete.GetValue(CType(10, RobotOM.IRobotBarSectionConcreteDataValue))
       Section.Parameters.Dimensions.tf2 = BarSectionData.Concrete.GetValue(CType(12, RobotOM.IRobotBarSectionConcreteDataValue))
       Section.Parameters.Dimensions.tw = BarSectionData.Concrete.GetValue(CType(1, RobotOM.IRobotBarSectionConcreteDataValue))
      Else
       Section.Parameters.Tapered = True
       Section.Parameters.Dimensions.h = BarSectionData.Concrete.GetValue(CType(0, RobotOM.IRobotBarSectionConcreteDataValue)) - _
           BarSectionData.Concrete.GetValue(CType(10, RobotOM.IRobotBarSectionConcreteDataValue)) - _
           BarSectionData.Concrete.GetValue(CType(12, RobotOM.IRobotBarSectionConcreteDataValue))
       Section.Parameters.Dimensions.b1 = BarSectionData.Concrete.GetValue(CType(11, RobotOM.IRobotBarSectionConcreteDataValue))
       Section.Parameters.Dimensions.b2 = BarSectionData.Concrete.GetValue(CType(13, RobotOM.IRobotBarSectionConcreteDataValue))
       Section.Parameters.Dimensions.tf1 = BarSectionData.Concrete.GetValue(CType(10, RobotOM.IRobotBarSectionConcreteDataValue))
       Section.Parameters.Dimensions.tf2 = BarSectionData.Concrete.GetValue(CType(12, RobotOM.IRobotBarSectionConcreteDataValue))
       Section.Parameters.Dimensions.tw = BarSectionData.Concrete.GetValue(CType(1, RobotOM.IRobotBarSectionConcreteDataValue))
       '
       Section.Parameters.DimensionsEnd.h = lngTapered - _
           BarSectionData.Concrete.GetValue(CType(10, RobotOM.IRobotBarSectionConcreteDataValue)) - _
           BarSectionData.Concrete.GetValue(CType(12, RobotOM.IRobotBarSectionConcreteDataValue))
       Section.Parameters.DimensionsEnd.b1 = BarSectionData.Concrete.GetValue(CType(11, RobotOM.IRobotBarSectionConcreteDataValue))
       Section.Parameters.DimensionsEnd.b2 = BarSectionData.Concrete.GetValue(CType(13, RobotOM.IRobotBarSectionConcreteDataValue))
       Section.Parameters.DimensionsEnd.tf1 = BarSectionData.Concrete.GetValue(CType(10, RobotOM.IRobotBarSectionConcreteDataValue))
       Section.Parameters.DimensionsEnd.tf2 = BarSectionData.Concrete.GetValue(CType(12, RobotOM.IRobotBarSectionConcreteDataValue))
       Section.Parameters.DimensionsEnd.tw = BarSectionData.Concrete.GetValue(CType(1, RobotOM.IRobotBarSectionConcreteDataValue))
      End If
      Result = True

     ' Shape 100 is read as untapered even when bTapered is set, and only the start record is
     ' used. Material 2 matches what ResolveMaterial returns for this shape, and the export for
     ' material 2 also writes a single record.
     Case 100
      ' FindNonstd(0) locates the start record and FindNonstd(1) the end record. nCount is reused
      ' for both, so each end's values must be read straight after its own lookup and before the
      ' next one.
      nCount = BarSectionData.FindNonstd(0)
      ' Type 4 is shared with other shapes. The material 2 set below is what makes export choose
      ' shape 100 again.
      Section.Parameters.SectionType = CType(4, ESectionType)
      Section.Parameters.Tapered = False
      ' Only value 0 of the start record is read. Export of material 2 type 4 writes just that
      ' value into record 0.
      Section.Parameters.Dimensions.d = BarSectionData.GetNonstd(nCount).GetValue(CType(0, RobotOM.IRobotBarSectionNonstdDataValue))
      Section.Material = CType(2, EMaterial)
      Result = True

     ' Material 2 here matches ResolveMaterial for shape 41. Values 0 and 1 are b and h, the same
     ' order the material 2 export of type 2 writes.
     Case 41
      ' FindNonstd(0) gives the index of the start record. Each dimension below calls
      ' GetNonstd(nCount) again rather than holding the record.
      nCount = BarSectionData.FindNonstd(0)
      ' Type 2 also comes from shapes -108, -1, -3, and from 92 and 31 when the thickness is zero.
      ' Material 2 is what sends this one back out as shape 41.
      Section.Parameters.SectionType = CType(2, ESectionType)
      If Not bTapered Then
       Section.Parameters.Tapered = False
       ' b comes from value 0 and h from value 1. The material 2 export of type 2 writes h to 1
       ' and b to 0, so the pair survives a round trip.
       Section.Parameters.Dimensions.b = BarSectionData.GetNonstd(nCount).GetValue(CType(0, RobotOM.IRobotBarSectionNonstdDataValue))
       Section.Parameters.Dimensions.h = BarSectionData.GetNonstd(nCount).GetValue(CType(1, RobotOM.IRobotBarSectionNonstdDataValue))
      Else
       Section.Parameters.Tapered = True
       Section.Parameters.Dimensions.b = BarSectionData.GetNonstd(nCount).GetValue(CType(0, RobotOM.IRobotBarSectionNonstdDataValue))
       Section.Parameters.Dimensions.h = BarSectionData.GetNonstd(nCount).GetValue(CType(1, RobotOM.IRobotBarSectionNonstdDataValue))
       '
       nCount = BarSectionData.FindNonstd(1)
       Section.Parameters.DimensionsEnd.b = BarSectionData.GetNonstd(nCount).GetValue(CType(0, RobotOM.IRobotBarSectionNonstdDataValue))
       Section.Parameters.DimensionsEnd.h = BarSectionData.GetNonstd(nCount).GetValue(CType(1, RobotOM.IRobotBarSectionNonstdDataValue))
      End If
      ' The material is set after the If, so tapered and untapered reads both end with material 2.
      Section.Material = CType(2, EMaterial)
      Result = True

     ' Material 2 matches ResolveMaterial for shape 99. Value 0 is b, 1 is h and 2 is d, both on
     ' import and on export.
     Case 99
      ' Type 19 comes only from shape 99, and GetShapeTypes maps type 19 back to 99 alone.
      nCount = BarSectionData.FindNonstd(0)
      Section.Parameters.SectionType = CType(19, ESectionType)
      If Not bTapered Then
       Section.Parameters.Tapered = False
       Section.Parameters.Dimensions.b = BarSectionData.GetNonstd(nCount).GetValue(CType(0, RobotOM.IRobotBarSectionNonstdDataValue))
       Section.Parameters.Dimensions.h = BarSectionData.GetNonstd(nCount).GetValue(CType(1, RobotOM.IRobotBarSectionNonstdDataValue))
       ' Value 2 supplies d. It is the third value in the record, after b and h.
       Section.Parameters.Dimensions.d = BarSectionData.GetNonstd(nCount).GetValue(CType(2, RobotOM.IRobotBarSectionNonstdDataValue))
      Else
       Section.Parameters.Tapered = True
       Section.Parameters.Dimensions.b = BarSectionData.GetNonstd(nCount).GetValue(CType(0, RobotOM.IRobotBarSectionNonstdDataValue))
       Section.Parameters.Dimensions.h = BarSectionData.GetNonstd(nCount).GetValue(CType(1, RobotOM.IRobotBarSectionNonstdDataValue))
       Section.Parameters.Dimensions.d = BarSectionData.GetNonstd(nCount).GetValue(CType(2, RobotOM.IRobotBarSectionNonstdDataValue))
       '
       nCount = BarSectionData.FindNonstd(1)
       Section.Parameters.DimensionsEnd.b = BarSectionData.GetNonstd(nCount).GetValue(CType(0, RobotOM.IRobotBarSectionNonstdDataValue))
       Section.Parameters.DimensionsEnd.h = BarSectionData.GetNonstd(nCount).GetValue(CType(1, RobotOM.IRobotBarSectionNonstdDataValue))
       Section.Parameters.DimensionsEnd.d = BarSectionData.GetNonstd(nCount).GetValue(CType(2, RobotOM.IRobotBarSectionNonstdDataValue))
      End If
      Section.Material = CType(2, EMaterial)
      Result = True

     ' Shape 91 becomes type 7. tw is read from value 3 before tf from value 2. The type 7 export
     ' writes the same indices, so the order of lines does not matter but the indices do.
     Case 91
      nCount = BarSectionData.FindNonstd(0)
      Section.Parameters.SectionType = CType(7, ESectionType)
      If Not bTapered Then
       Section.Parameters.Tapered = False
       Section.Parameters.Dimensions.h = BarSectionData.GetNonstd(nCount).GetValue(CType(0, RobotOM.IRobotBarSectionNonstdDataValue))
       Section.Parameters.Dimensions.b = BarSectionData.GetNonstd(nCount).GetValue(CType(1, RobotOM.IRobotBarSectionNonstdDataValue))
       Section.Parameters.Dimensions.tw = BarSectionData.GetNonstd(nCount).GetValue(CType(3, RobotOM.IRobotBarSectionNonstdDataValue))
       Section.Parameters.Dimensions.tf = BarSectionData.GetNonstd(nCount).GetValue(CType(2, RobotOM.IRobotBarSectionNonstdDataValue))
      Else
       Section.Parameters.Tapered = True
       Section.Parameters.Dimensions.h = BarSectionData.GetNonstd(nCount).GetValue(CType(0, RobotOM.IRobotBarSectionNonstdDataValue))
       Section.Parameters.Dimensions.b = BarSectionData.GetNonstd(nCount).GetValue(CType(1, RobotOM.IRobotBarSectionNonstdDataValue))
       Section.Parameters.Dimensions.tw = BarSectionData.GetNonstd(nCount).GetValue(CType(3, RobotOM.IRobotBarSectionNonstdDataValue))
       Section.Parameters.Dimensions.tf = BarSectionData.GetNonstd(nCount).GetValue(CType(2, RobotOM.IRobotBarSectionNonstdDataValue))
       '
       nCount = BarSectionData.FindNonstd(1)
       Section.Parameters.DimensionsEnd.h = BarSectionData.GetNonstd(nCount).GetValue(CType(0, RobotOM.IRobotBarSectionNonstdDataValue))
       Section.Parameters.DimensionsEnd.b = BarSectionData.GetNonstd(nCount).GetValue(CType(1, RobotOM.IRobotBarSectionNonstdDataValue))
       Section.Parameters.DimensionsEnd.tw = BarSectionData.GetNonstd(nCount).GetValue(CType(3, RobotOM.IRobotBarSectionNonstdDataValue))
       Section.Parameters.DimensionsEnd.tf = BarSectionData.GetNonstd(nCount).GetValue(CType(2, RobotOM.IRobotBarSectionNonstdDataValue))
      End If
      Result = True

     ' Shape 102 becomes type 8. Values 0 to 2 are h, b and b1, then tf comes from value 3 and tw
     ' from value 4, the indices the type 8 export uses.
     Case 102
      nCount = BarSectionData.FindNonstd(0)
      Section.Parameters.SectionType = CType(8, ESectionType)
      If Not bTapered Then
       Section.Parameters.Tapered = False
       Section.Parameters.Dimensions.h = BarSectionData.GetNonstd(nCount).GetValue(CType(0, RobotOM.IRobotBarSectionNonstdDataValue))
       Section.Parameters.Dimensions.b = BarSectionData.GetNonstd(nCount).GetValue(CType(1, RobotOM.IRobotBarSectionNonstdDataValue))
       Section.Parameters.Dimensions.b1 = BarSectionData.GetNonstd(nCount).GetValue(CType(2, RobotOM.IRobotBarSectionNonstdDataValue))
       Section.Parameters.Dimensions.tw = BarSectionData.GetNonstd(nCount).GetValue(CType(4, RobotOM.IRobotBarSectionNonstdDataValue))
       Section.Parameters.Dimensions.tf = BarSectionData.GetNonstd(nCount).GetValue(CType(3, RobotOM.IRobotBarSectionNonstdDataValue))
      Else
       Section.Parameters.Tapered = True
       Section.Parameters.Dimensions.h = BarSectionData.GetNonstd(nCount).GetValue(CType(0, RobotOM.IRobotBarSectionNonstdDataValue))
       Section.Parameters.Dimensions.b = BarSectionData.GetNonstd(nCount).GetValue(CType(1, RobotOM.IRobotBarSectionNonstdDataValue))
       Section.Parameters.Dimensions.b1 = BarSectionData.GetNonstd(nCount).GetValue(CType(2, RobotOM.IRobotBarSectionNonstdDataValue))
       Section.Parameters.Dimensions.tw = BarSectionData.GetNonstd(nCount).GetValue(CType(4, RobotOM.IRobotBarSectionNonstdDataValue))
       Section.Parameters.Dimensions.tf = BarSectionData.GetNonstd(nCount).GetValue(CType(3, RobotOM.IRobotBarSectionNonstdDataValue))
       '
       nCount = BarSectionData.FindNonstd(1)
       Section.Parameters.DimensionsEnd.h = BarSectionData.GetNonstd(nCount).GetValue(CType(0, RobotOM.IRobotBarSectionNonstdDataValue))
       Section.Parameters.DimensionsEnd.b = BarSectionData.GetNonstd(nCount).GetValue(CType(1, RobotOM.IRobotBarSectionNonstdDataValue))
       Section.Parameters.DimensionsEnd.b1 = BarSectionData.GetNonstd(nCount).GetValue(CType(2, RobotOM.IRobotBarSectionNonstdDataValue))
       Section.Parameters.DimensionsEnd.tw = BarSectionData.GetNonstd(nCount).GetValue(CType(4, RobotOM.IRobotBarSectionNonstdDataValue))
       Section.Parameters.DimensionsEnd.tf = BarSectionData.GetNonstd(nCount).GetValue(CType(3, RobotOM.IRobotBarSectionNonstdDataValue))
      End If
      Result = True

     ' Shapes 97 and 37 are both read as type 13. Export of type 13 writes only shape 97.
     Case 97, 37
      ' Shapes 97 and 37 use the same index layout as shape 91: h at 0, b at 1, tf at 2 and tw at
      ' 3. Example: a shape 37 section read here and exported with material 1 is written as shape
      ' 97.
      nCount = BarSectionData.FindNonstd(0)
      Section.Parameters.SectionType = CType(13, ESectionType)
      If Not bTapered Then
       Section.Parameters.Tapered = False
       Section.Parameters.Dimensions.h = BarSectionData.GetNonstd(nCount).GetValue(CType(0, RobotOM.IRobotBarSectionNonstdDataValue))
       Section.Parameters.Dimensions.b = BarSectionData.GetNonstd(nCount).GetValue(CType(1, RobotOM.IRobotBarSectionNonstdDataValue))
       Section.Parameters.Dimensions.tw = BarSectionData.GetNonstd(nCount).GetValue(CType(3, RobotOM.IRobotBarSectionNonstdDataValue))
       Section.Parameters.Dimensions.tf = BarSectionData.GetNonstd(nCount).GetValue(CType(2, RobotOM.IRobotBarSectionNonstdDataValue))
      Else
       Section.Parameters.Tapered = True
       Section.Parameters.Dimensions.h = BarSectionData.GetNonstd(nCount).GetValue(CType(0, RobotOM.IRobotBarSectionNonstdDataValue))
       Section.Parameters.Dimensions.b = BarSectionData.GetNonstd(nCount).GetValue(CType(1, RobotOM.IRobotBarSectionNonstdDataValue))
       Section.Parameters.Dimensions.tw = BarSectionData.GetNonstd(nCount).GetValue(CType(3, RobotOM.IRobotBarSectionNonstdDataValue))
       Section.Parameters.Dimensions.tf = BarSectionData.GetNonstd(nCount).GetValue(CType(2, RobotOM.IRobotBarSectionNonstdDataValue))
       '
       nCount = BarSectionData.FindNonstd(1)
       Section.Parameters.DimensionsEnd.h = BarSectionData.GetNonstd(nCount).GetValue(CType(0, RobotOM.IRobotBarSectionNonstdDataValue))
       Section.Parameters.DimensionsEnd.b = BarSectionData.GetNonstd(nCount).GetValue(CType(1, RobotOM.IRobotBarSectionNonstdDataValue))
       Section.Parameters.DimensionsEnd.tw = BarSectionData.GetNonstd(nCount).GetValue(CType(3, RobotOM.IRobotBarSectionNonstdDataValue))
       Section.Parameters.DimensionsEnd.tf = BarSectionData.GetNonstd(nCount).GetValue(CType(2, RobotOM.IRobotBarSectionNonstdDataValue))
      End If
      Result = True

     ' Shapes 101 and 44 are both read as type 4 with d from value 0. Export writes shape 101, or
     ' shape 100 for material 2.
     Case 101, 44
      ' Only value 0 is read for d. Export writes 0 into value 1 for shape 101, and that value is
      ' ignored here.
      nCount = BarSectionData.FindNonstd(0)
      Section.Parameters.SectionType = CType(4, ESectionType)
      If Not bTapered Then
       Section.Parameters.Tapered = False
       Section.Parameters.Dimensions.d = BarSectionData.GetNonstd(nCount).GetValue(CType(0, RobotOM.IRobotBarSectionNonstdDataValue))
      Else
       ' The end record, like the start, supplies only d.
       Section.Parameters.Tapered = True
       Section.Parameters.Dimensions.d = BarSectionData.GetNonstd(nCount).GetValue(CType(0, RobotOM.IRobotBarSectionNonstdDataValue))
       '
       nCount = BarSectionData.FindNonstd(1)
       Section.Parameters.DimensionsEnd.d = BarSectionData.GetNonstd(nCount).GetValue(CType(0, RobotOM.IRobotBarSectionNonstdDataValue))
      End If
      Result = True

     ' Shape 95 becomes type 11. The material 1 export of type 11 writes shape 95 with the same
     ' six indices, so this pair survives a round trip.
     Case 95
      nCount = BarSectionData.FindNonstd(0)
      Section.Parameters.SectionType = CType(11, ESectionType)
      If Not bTapered Then
       Section.Parameters.Tapered = False
       ' For shape 95, values 4 and 5 hold the two flange widths and values 2 and 3 the two flange
       ' thicknesses. Value 1 is the web thickness and value 0 the height.
       Section.Parameters.Dimensions.b1 = BarSectionData.GetNonstd(nCount).GetValue(CType(4, RobotOM.IRobotBarSectionNonstdDataValue))
       Section.Parameters.Dimensions.b2 = BarSectionData.GetNonstd(nCount).GetValue(CType(5, RobotOM.IRobotBarSectionNonstdDataValue))
       Section.Parameters.Dimensions.h = BarSectionData.GetNonstd(nCount).GetValue(CType(0, RobotOM.IRobotBarSectionNonstdDataValue))
       Section.Parameters.Dimensions.tf1 = BarSectionData.GetNonstd(nCount).GetValue(CType(2, RobotOM.IRobotBarSectionNonstdDataValue))
       Section.Parameters.Dimensions.tf2 = BarSectionData.GetNonstd(nCount).GetValue(CType(3, RobotOM.IRobotBarSectionNonstdDataValue))
       Section.Parameters.Dimensions.tw = BarSectionData.GetNonstd(nCount).GetValue(CType(1, RobotOM.IRobotBarSectionNonstdDataValue))
      Else
       Section.Parameters.Tapered = True
       Section.Parameters.Dimensions.b1 = BarSectionData.GetNonstd(nCount).GetValue(CType(4, RobotOM.IRobotBarSectionNonstdDataValue))
       Section.Parameters.Dimensions.b2 = BarSectionData.GetNonstd(nCount).GetValue(CType(5, RobotOM.IRobotBarSectionNonstdDataValue))
       Section.Parameters.Dimensions.h = BarSectionData.GetNonstd(nCount).GetValue(CType(0, RobotOM.IRobotBarSectionNonstdDataValue))
       Section.Parameters.Dimensions.tf1 = BarSectionData.GetNonstd(nCount).GetValue(CType(2, RobotOM.IRobotBarSectionNonstdDataValue))
       Section.Parameters.Dimensions.tf2 = BarSectionData.GetNonstd(nCount).GetValue(CType(3, RobotOM.IRobotBarSectionNonstdDataValue))
       Section.Parameters.Dimensions.tw = BarSectionData.GetNonstd(nCount).GetValue(CType(1, RobotOM.IRobotBarSectionNonstdDataValue))
       '
       nCount = BarSectionData.FindNonstd(1)
       Section.Parameters.DimensionsEnd.b1 = BarSectionData.GetNonstd(nCount).GetValue(CType(4, RobotOM.IRobotBarSectionNonstdDataValue))
       Section.Parameters.DimensionsEnd.b2 = BarSectionData.GetNonstd(nCount).GetValue(CType(5, RobotOM.IRobotBarSectionNonstdDataValue))
       Section.Parameters.DimensionsEnd.h = BarSectionData.GetNonstd(nCount).GetValue(CType(0, RobotOM.IRobotBarSectionNonstdDataValue))
       Section.Parameters.DimensionsEnd.tf1 = BarSectionData.GetNonstd(nCount).GetValue(CType(2, RobotOM.IRobotBarSectionNonstdDataValue))
       Section.Parameters.DimensionsEnd.tf2 = BarSectionData.GetNonstd(nCount).GetValue(CType(3, RobotOM.IRobotBarSectionNonstdDataValue))
       Section.Parameters.DimensionsEnd.tw = BarSectionData.GetNonstd(nCount).GetValue(CType(1, RobotOM.IRobotBarSectionNonstdDataValue))
      End If
      Result = True

     ' Shapes 94, 30 and 10 share one mapping: h from value 0, b from 1, tf from 2 and tw from 3.
     ' Export of type 10 writes only shape 94.
     Case 94, 30, 10
      ' Shapes 94, 30 and 10 become type 10. Apart from the section type the layout matches shapes
      ' 91 and 97, with h at 0, b at 1, tf at 2 and tw at 3.
      nCount = BarSectionData.FindNonstd(0)
      Section.Parameters.SectionType = CType(10, ESectionType)
      If Not bTapered Then
       Section.Parameters.Tapered = False
       Section.Parameters.Dimensions.b = BarSectionData.GetNonstd(nCount).GetValue(CType(1, RobotOM.IRobotBarSectionNonstdDataValue))
       Section.Parameters.Dimensions.h = BarSectionData.GetNonstd(nCount).GetValue(CType(0, RobotOM.IRobotBarSectionNonstdDataValue))
       Section.Parameters.Dimensions.tf = BarSectionData.GetNonstd(nCount).GetValue(CType(2, RobotOM.IRobotBarSectionNonstdDataValue))
       Section.Parameters.Dimensions.tw = BarSectionData.GetNonstd(nCount).GetValue(CType(3, RobotOM.IRobotBarSectionNonstdDataValue))
      Else
       Section.Parameters.Tapered = True
       Section.Parameters.Dimensions.b = BarSectionData.GetNonstd(nCount).GetValue(CType(1, RobotOM.IRobotBarSectionNonstdDataValue))
       Section.Parameters.Dimensions.h = BarSectionData.GetNonstd(nCount).GetValue(CType(0, RobotOM.IRobotBarSectionNonstdDataValue))
       Section.Parameters.Dimensions.tf = BarSectionData.GetNonstd(nCount).GetValue(CType(2, RobotOM.IRobotBarSectionNonstdDataValue))
       Section.Parameters.Dimensions.tw = BarSectionData.GetNonstd(nCount).GetValue(CType(3, RobotOM.IRobotBarSectionNonstdDataValue))
       '
       nCount = BarSectionData.FindNonstd(1)
       Section.Parameters.DimensionsEnd.b = BarSectionData.GetNonstd(nCount).GetValue(CType(1, RobotOM.IRobotBarSectionNonstdDataValue))
       Section.Parameters.DimensionsEnd.h = BarSectionData.GetNonstd(nCount).GetValue(CType(0, RobotOM.IRobotBarSectionNonstdDataValue))
       Section.Parameters.DimensionsEnd.tf = BarSectionData.GetNonstd(nCount).GetValue(CType(2, RobotOM.IRobotBarSectionNonstdDataValue))
       Section.Parameters.DimensionsEnd.tw = BarSectionData.GetNonstd(nCount).GetValue(CType(3, RobotOM.IRobotBarSectionNonstdDataValue))
      End If
      Result = True

     ' Shapes 93 and 36 become type 3, with d from value 0 and t from value 1. Export of type 3
     ' writes only shape 93, so a shape 36 section returns as 93.
     Case 93, 36
      nCount = BarSectionData.FindNonstd(0)
      Section.Parameters.SectionType = CType(3, ESectionType)
      If Not bTapered Then
       Section.Parameters.Tapered = False
       Section.Parameters.Dimensions.d = BarSectionData.GetNonstd(nCount).GetValue(CType(0, RobotOM.IRobotBarSectionNonstdDataValue))
       Section.Parameters.Dimensions.t = BarSectionData.GetNonstd(nCount).GetValue(CType(1, RobotOM.IRobotBarSectionNonstdDataValue))
      Else
       Section.Parameters.Tapered = True
       Section.Parameters.Dimensions.d = BarSectionData.GetNonstd(nCount).GetValue(CType(0, RobotOM.IRobotBarSectionNonstdDataValue))
       Section.Parameters.Dimensions.t = BarSectionData.GetNonstd(nCount).GetValue(CType(1, RobotOM.IRobotBarSectionNonstdDataValue))
       '
       nCount = BarSectionData.FindNonstd(1)
       Section.Parameters.DimensionsEnd.d = BarSectionData.GetNonstd(nCount).GetValue(CType(0, RobotOM.IRobotBarSectionNonstdDataValue))
       Section.Parameters.DimensionsEnd.t = BarSectionData.GetNonstd(nCount).GetValue(CType(1, RobotOM.IRobotBarSectionNonstdDataValue))
      End If
      Result = True

     ' Values 0 and 1 are b and h here, the reverse of the order used for shapes 91 and 94.
     ' ExportSectionParameters writes them back with the same swap for type 1 and type 2.
     Case 92, 31
      ' The start index is fetched before the zero-thickness test, so both sub-branches read the
      ' same start record.
      nCount = BarSectionData.FindNonstd(0)
      ' When HasZeroThickness is True, the section becomes type 2 and value 2 is not read.
      ' Otherwise it becomes type 1 with t taken from value 2.
      If bZeroThickness Then
       ' Example: when HasZeroThickness is True, this becomes type 2 with only h and b. The
       ' material 1 export of type 2 writes shape 92 without value 2, and material 2 would write
       ' 41 instead.
       Section.Parameters.SectionType = CType(2, ESectionType)
       If Not bTapered Then
        Section.Parameters.Tapered = False
        Section.Parameters.Dimensions.h = BarSectionData.GetNonstd(nCount).GetValue(CType(1, RobotOM.IRobotBarSectionNonstdDataValue))
        Section.Parameters.Dimensions.b = BarSectionData.GetNonstd(nCount).GetValue(CType(0, RobotOM.IRobotBarSectionNonstdDataValue))
       Else
        Section.Parameters.Tapered = True
        Section.Parameters.Dimensions.h = BarSectionData.GetNonstd(nCount).GetValue(CType(1, RobotOM.IRobotBarSectionNonstdDataValue))
        Section.Parameters.Dimensions.b = BarSectionData.GetNonstd(nCount).GetValue(CType(0, RobotOM.IRobotBarSectionNonstdDataValue))
        '
        nCount = BarSectionData.FindNonstd(1)
        Section.Parameters.DimensionsEnd.h = BarSectionData.GetNonstd(nCount).GetValue(CType(1, RobotOM.IRobotBarSectionNonstdDataValue))
        Section.Parameters.DimensionsEnd.b = BarSectionData.GetNonstd(nCount).GetValue(CType(0, RobotOM.IRobotBarSectionNonstdDataValue))
       End If
      Else
       ' Type 1 keeps t from value 2. Export of type 1 writes t to value 2, but whether it reads
       ' back as type 1 depends again on HasZeroThickness.
       Section.Parameters.SectionType = CType(1, ESectionType)
       If Not bTapered Then
        Section.Parameters.Tapered = False
        Section.Parameters.Dimensions.h = BarSectionData.GetNonstd(nCount).GetValue(CType(1, RobotOM.IRobotBarSectionNonstdDataValue))
        Section.Parameters.Dimensions.b = BarSectionData.GetNonstd(nCount).GetValue(CType(0, RobotOM.IRobotBarSectionNonstdDataValue))
        Section.Parameters.Dimensions.t = BarSectionData.GetNonstd(nCount).GetValue(CType(2, RobotOM.IRobotBarSectionNonstdDataValue))
       Else
        Section.Parameters.Tapered = True
        Section.Parameters.Dimensions.h = BarSectionData.GetNonstd(nCount).GetValue(CType(1, RobotOM.IRobotBarSectionNonstdDataValue))
        Section.Parameters.Dimensions.b = BarSectionData.GetNonstd(nCount).GetValue(CType(0, RobotOM.IRobotBarSectionNonstdDataValue))
        Section.Parameters.Dimensions.t = BarSectionData.GetNonstd(nCount).GetValue(CType(2, RobotOM.IRobotBarSectionNonstdDataValue))
        '
        nCount = BarSectionData.FindNonstd(1)
        Section.Parameters.DimensionsEnd.h = BarSectionData.GetNonstd(nCount).GetValue(CType(1, RobotOM.IRobotBarSectionNonstdDataValue))
        Section.Parameters.DimensionsEnd.b = BarSectionData.GetNonstd(nCount).GetValue(CType(0, RobotOM.IRobotBarSectionNonstdDataValue))
        Section.Parameters.DimensionsEnd.t = BarSectionData.GetNonstd(nCount).GetValue(CType(2, RobotOM.IRobotBarSectionNonstdDataValue))
       End If
      End If
      Result = True

     ' Shape 96 becomes type 12 with h at 0, b at 1, tf at 2 and tw at 3. Unlike concrete shape
     ' -2, h is taken raw here, not reduced by the flange.
     Case 96
      nCount = BarSectionData.FindNonstd(0)
      Section.Parameters.SectionType = CType(12, ESectionType)
      If Not bTapered Then
       Section.Parameters.Tapered = False
       Section.Parameters.Dimensions.h = BarSectionData.GetNonstd(nCount).GetValue(CType(0, RobotOM.IRobotBarSectionNonstdDataValue))
       Section.Parameters.Dimensions.b = BarSectionData.GetNonstd(nCount).GetValue(CType(1, RobotOM.IRobotBarSectionNonstdDataValue))
       Section.Parameters.Dimensions.tf = BarSectionData.GetNonstd(nCount).GetValue(CType(2, RobotOM.IRobotBarSectionNonstdDataValue))
       Section.Parameters.Dimensions.tw = BarSectionData.GetNonstd(nCount).GetValue(CType(3, RobotOM.IRobotBarSectionNonstdDataValue))
      Else
       Section.Parameters.Tapered = True
       Section.Parameters.Dimensions.h = BarSectionData.GetNonstd(nCount).GetValue(CType(0, RobotOM.IRobotBarSectionNonstdDataValue))
       Section.Parameters.Dimensions.b = BarSectionData.GetNonstd(nCount).GetValue(CType(1, RobotOM.IRobotBarSectionNonstdDataValue))
       Section.Parameters.Dimensions.tf = BarSectionData.GetNonstd(nCount).GetValue(CType(2, RobotOM.IRobotBarSectionNonstdDataValue))
       Section.Parameters.Dimensions.tw = BarSectionData.GetNonstd(nCount).GetValue(CType(3, RobotOM.IRobotBarSectionNonstdDataValue))
       '
       nCount = BarSectionData.FindNonstd(1)
       Section.Parameters.DimensionsEnd.h = BarSectionData.GetNonstd(nCount).GetValue(CType(0, RobotOM.IRobotBarSectionNonstdDataValue))
       Section.Parameters.DimensionsEnd.b = BarSectionData.GetNonstd(nCount).GetValue(CType(1, RobotOM.IRobotBarSectionNonstdDataValue))
       Section.Parameters.DimensionsEnd.tf = BarSectionData.GetNonstd(nCount).GetValue(CType(2, RobotOM.IRobotBarSectionNonstdDataValue))
       Section.Parameters.DimensionsEnd.tw = BarSectionData.GetNonstd(nCount).GetValue(CType(3, RobotOM.IRobotBarSectionNonstdDataValue))
      End If
      Result = True

     ' Only values 1 and 2 (d and t) are read for shape 103. Export writes fixed numbers into
     ' values 0 and 3, and for type 16 a t of 0. So shape 103 always comes back as type 17,
     ' whichever of 16 or 17 it was written from.
     Case 103
      ' Shape 103 becomes type 17 with d from value 1 and t from value 2. Values 0 and 3, which
      ' export fills with fixed numbers, are not read.
      nCount = BarSectionData.FindNonstd(0)
      Section.Parameters.SectionType = CType(17, ESectionType)
      If Not bTapered Then
       Section.Parameters.Tapered = False
       Section.Parameters.Dimensions.d = BarSectionData.GetNonstd(nCount).GetValue(CType(1, RobotOM.IRobotBarSectionNonstdDataValue))
       Section.Parameters.Dimensions.t = BarSectionData.GetNonstd(nCount).GetValue(CType(2, RobotOM.IRobotBarSectionNonstdDataValue))
      Else
       Section.Parameters.Tapered = True
       Section.Parameters.Dimensions.d = BarSectionData.GetNonstd(nCount).GetValue(CType(1, RobotOM.IRobotBarSectionNonstdDataValue))
       Section.Parameters.Dimensions.t = BarSectionData.GetNonstd(nCount).GetValue(CType(2, RobotOM.IRobotBarSectionNonstdDataValue))
       '
       nCount = BarSectionData.FindNonstd(1)
       Section.Parameters.DimensionsEnd.d = BarSectionData.GetNonstd(nCount).GetValue(CType(1, RobotOM.IRobotBarSectionNonstdDataValue))
       Section.Parameters.DimensionsEnd.t = BarSectionData.GetNonstd(nCount).GetValue(CType(2, RobotOM.IRobotBarSectionNonstdDataValue))
      End If
      Result = True

     ' Plates 1 to 4 take their lengths from values 0 to 3 and their thicknesses from values 4 to
     ' 7, in the same order. This shape is always read as untapered.
     Case 201
      ' Shape 201 becomes type 15. Its export writes only untapered sections, and this Case sets
      ' Tapered False whatever bTapered holds.
      nCount = BarSectionData.FindNonstd(0)
      Section.Parameters.SectionType = CType(15, ESectionType)
      Section.Parameters.Tapered = False
      Section.Parameters.Dimensions.P1_L = BarSectionData.GetNonstd(nCount).GetValue(CType(0, RobotOM.IRobotBarSectionNonstdDataValue))
      Section.Parameters.Dimensions.P1_T = BarSectionData.GetNonstd(nCount).GetValue(CType(4, RobotOM.IRobotBarSectionNonstdDataValue))
      Section.Parameters.Dimensions.P2_L = BarSectionData.GetNonstd(nCount).GetValue(CType(1, RobotOM.IRobotBarSectionNonstdDataValue))
      Section.Parameters.Dimensions.P2_T = BarSectionData.GetNonstd(nCount).GetValue(CType(5, RobotOM.IRobotBarSectionNonstdDataValue))
      Section.Parameters.Dimensions.P3_L = BarSectionData.GetNonstd(nCount).GetValue(CType(2, RobotOM.IRobotBarSectionNonstdDataValue))
      Section.Parameters.Dimensions.P3_T = BarSectionData.GetNonstd(nCount).GetValue(CType(6, RobotOM.IRobotBarSectionNonstdDataValue))
      Section.Parameters.Dimensions.P4_L = BarSectionData.GetNonstd(nCount).GetValue(CType(3, RobotOM.IRobotBarSectionNonstdDataValue))
      Section.Parameters.Dimensions.P4_T = BarSectionData.GetNonstd(nCount).GetValue(CType(7, RobotOM.IRobotBarSectionNonstdDataValue))
      Result = True
    End Select
   Else
    ' The label data is cast to cable data, and only the cross-section area is transferred. No
    ' dimensions are set for type 20.
    Dim CableData As RobotOM.RobotBarCableData = CType(lbl.Data, RobotOM.RobotBarCableData)
    ' Type 20 is used only for cables. GetShapeTypes has no Case for it, so it lists no shapes.
    Section.Parameters.SectionType = CType(20, ESectionType)
    Section.Parameters.Tapered = False
    Section.Parameters.Characteristics.A = CableData.SectionAX
    ' The cable path returns True whenever the CType conversion of lbl.Data succeeds. CType throws
    ' InvalidCastException when it does not, and nothing here catches that.
    Result = True
   End If

   ' This line is reached on every path: the cable branch, every matched case, and a shape type
   ' that no case handles. In the unhandled case the section keeps the values it had on entry. The
   ' cable area is assigned before this line so that it is already in place when the call runs.
   Section.Parameters.CalculataMainAxisAndCharacteristics()

   ' The type name is set only when a case matched. An unhandled shape type leaves TypeName as it
   ' was and returns False.
   If Result Then
    ' name is used only here, so TypeName is written after the characteristics have been
    ' recalculated, and only on success.
    Section.TypeName = name
   End If

   ' The returned value is the same Result that guarded TypeName, so True always means TypeName
   ' was replaced.
   Return Result

  End Function

  ''' <summary>
  ''' Lists the analysis shape types that correspond to a family section type. A type with no Case,
  ''' such as cable type 20, gives an empty list. Several family types share a shape: 103 appears
  ''' for 16 and 17, -4 for 10 and 11, -107 and -2 for 12 and 21, and 92 for 1 and 2.
  ''' </summary>
  Public Function GetShapeTypes(ByVal SectionType As ESectionType) As List(Of RobotOM.IRobotBarSectionShapeType)

   ' Each call builds a new list, so a caller may add to or remove from the result without
   ' affecting later calls.
   Dim lsRobSectionType As New List(Of RobotOM.IRobotBarSectionShapeType)

   ' Entries are added in a fixed order. A caller that takes the first element gets 101 for type 4
   ' and 92 for type 2.
   Select Case SectionType
    ' Type 7 lists only shape 91, the one shape that import turns into type 7.
    Case CType(7, ESectionType)
     lsRobSectionType.Add(CType(91, RobotOM.IRobotBarSectionShapeType))
    Case CType(8, ESectionType)
     lsRobSectionType.Add(CType(102, RobotOM.IRobotBarSectionShapeType))
    ' Only 97 is listed for type 13, although import also reads shape 37 as type 13.
    Case CType(13, ESectionType)
     lsRobSectionType.Add(CType(97, RobotOM.IRobotBarSectionShapeType))
    ' Type 15 maps to shape 201 alone, the shape its export writes.
    Case CType(15, ESectionType)
     lsRobSectionType.Add(CType(201, RobotOM.IRobotBarSectionShapeType))
    Case CType(19, ESectionType)
     lsRobSectionType.Add(CType(99, RobotOM.IRobotBarSectionShapeType))
    ' Type 10 lists 94 and -4. Import reads 94 back as type 10 but -4 as type 11, and it also
    ' gives type 10 to shapes 30 and 10, which are not listed.
    Case CType(10, ESectionType)
     lsRobSectionType.Add(CType(94, RobotOM.IRobotBarSectionShapeType))
     lsRobSectionType.Add(CType(-4, RobotOM.IRobotBarSectionShapeType))
    ' Type 11 lists 95 and -4. Both are shapes that import turns into type 11.
    Case CType(11, ESectionType)
     lsRobSectionType.Add(CType(95, RobotOM.IRobotBarSectionShapeType))
     lsRobSectionType.Add(CType(-4, RobotOM.IRobotBarSectionShapeType))
    ' Type 18 maps to concrete shape -106 only.
    Case CType(18, ESectionType)
     lsRobSectionType.Add(CType(-106, RobotOM.IRobotBarSectionShapeType))
    ' Type 16 lists 103 and -104. Import reads -104 as 16 but reads 103 as 17.
    Case CType(16, ESectionType)
     lsRobSectionType.Add(CType(103, RobotOM.IRobotBarSectionShapeType))
     lsRobSectionType.Add(CType(-104, RobotOM.IRobotBarSectionShapeType))
    ' Type 17 lists 103 only, the same shape that type 16 lists first.
    Case CType(17, ESectionType)
     lsRobSectionType.Add(CType(103, RobotOM.IRobotBarSectionShapeType))
    ' Type 2 lists four shapes. Import also gives type 2 to shape -1 and, when the thickness is
    ' zero, to 31, and neither is listed here.
    Case CType(2, ESectionType)
     lsRobSectionType.Add(CType(92, RobotOM.IRobotBarSectionShapeType))
     lsRobSectionType.Add(CType(-108, RobotOM.IRobotBarSectionShapeType))
     lsRobSectionType.Add(CType(-3, RobotOM.IRobotBarSectionShapeType))
     lsRobSectionType.Add(CType(41, RobotOM.IRobotBarSectionShapeType))
    ' Type 1 shares shape 92 with type 2. On import the zero-thickness test decides which of the
    ' two a shape 92 section becomes.
    Case CType(1, ESectionType)
     lsRobSectionType.Add(CType(92, RobotOM.IRobotBarSectionShapeType))
    ' Type 4 lists 101, -103 and 100. Shape 44, which import also reads as type 4, is not listed.
    Case CType(4, ESectionType)
     lsRobSectionType.Add(CType(101, RobotOM.IRobotBarSectionShapeType))
     lsRobSectionType.Add(CType(-103, RobotOM.IRobotBarSectionShapeType))
     lsRobSectionType.Add(CType(100, RobotOM.IRobotBarSectionShapeType))
    ' Types 5 and 6 each map to a single concrete shape, -102 and -101.
    Case CType(5, ESectionType)
     lsRobSectionType.Add(CType(-102, RobotOM.IRobotBarSectionShapeType))
    Case CType(6, ESectionType)
     lsRobSectionType.Add(CType(-101, RobotOM.IRobotBarSectionShapeType))
    ' Type 12 lists 96, -107 and -2. Import reads -107 as type 21, so only 96 and -2 come back as
    ' 12.
    Case CType(12, ESectionType)
     lsRobSectionType.Add(CType(96, RobotOM.IRobotBarSectionShapeType))
     lsRobSectionType.Add(CType(-107, RobotOM.IRobotBarSectionShapeType))
     lsRobSectionType.Add(CType(-2, RobotOM.IRobotBarSectionShapeType))
    ' Type 21 lists -107 and -2. Import reads -2 as type 12, so only -107 comes back as 21.
    Case CType(21, ESectionType)
     lsRobSectionType.Add(CType(-107, RobotOM.IRobotBarSectionShapeType))
     lsRobSectionType.Add(CType(-2, RobotOM.IRobotBarSectionShapeType))
    ' Type 3 lists shape 93 only, although import also reads shape 36 as type 3.
    Case CType(3, ESectionType)
     lsRobSectionType.Add(CType(93, RobotOM.IRobotBarSectionShapeType))
    ' Type 14 maps to concrete shape -105 only.
    Case CType(14, ESectionType)
     lsRobSectionType.Add(CType(-105, RobotOM.IRobotBarSectionShapeType))
   End Select

   Return lsRobSectionType

  End Function

  ''' <summary>
  ''' Writes family dimensions into BarSectionData, or into the cable data behind lbl for type 20.
  ''' The result is True only when the pair of section type and material has a branch below. A
  ''' section type or material with no branch writes nothing and the function returns the Boolean
  ''' default, False. Steel branches set Type and ShapeType and create nonstd record 0, plus record
  ''' 1 for the end when tapered. Concrete branches set only ShapeType and the Concrete values.
  ''' </summary>
  Public Function ExportSectionParameters(ByVal Name As String,
                                ByVal BarSectionData As RobotOM.RobotBarSectionData,
                                ByVal kruhovy As Boolean,
                                ByVal lbl As RobotOM.RobotLabel,
                                ByRef REXSection As REXFamilyType_ParamSection) As Boolean
   ' The taper flag is read once on entry, and every branch below tests this copy.
   Dim bTapered As Boolean = REXSection.Parameters.Tapered

   ' The Select dispatches on section type first, and each Case then tests the material. A type or
   ' material with no branch leaves the Select with nothing written to BarSectionData.
   Select Case REXSection.Parameters.SectionType
    Case CType(7, ESectionType)
     ' Type 7 has only a material 1 branch. Material 2 or 3 writes nothing and returns False.
     If REXSection.Material = CType(1, EMaterial) Then
      ' Type is set before ShapeType in each material 1 branch. The concrete branches further down
      ' never set Type.
      BarSectionData.Type = CType(1, RobotOM.IRobotBarSectionType)
      BarSectionData.ShapeType = CType(91, RobotOM.IRobotBarSectionShapeType)
      Dim NonstdData As RobotOM.IRobotBarSectionNonstdData
      ' CreateNonstd(0) makes the start record that import later finds with FindNonstd(0). It runs
      ' before the taper test, so every path through this branch creates it.
      NonstdData = BarSectionData.CreateNonstd(0)
      If Not bTapered Then
       ' The indices match the type 7 read: h at 0, b at 1, tw at 3 and tf at 2.
       NonstdData.SetValue(CType(0, RobotOM.IRobotBarSectionNonstdDataValue), REXSection.Parameters.Dimensions.h)
       NonstdData.SetValue(CType(1, RobotOM.IRobotBarSectionNonstdDataValue), REXSection.Parameters.Dimensions.b)
       NonstdData.SetValue(CType(3, RobotOM.IRobotBarSectionNonstdDataValue), REXSection.Parameters.Dimensions.tw)
       NonstdData.SetValue(CType(2, RobotOM.IRobotBarSectionNonstdDataValue), REXSection.Parameters.Dimensions.tf)
      Else
       ' Tapered is already True here, because bTapered was read from this same property, so this
       ' assignment leaves REXSection as it was.
       REXSection.Parameters.Tapered = True
       NonstdData.SetValue(CType(0, RobotOM.IRobotBarSectionNonstdDataValue), REXSection.Parameters.Dimensions.h)
       NonstdData.SetValue(CType(1, RobotOM.IRobotBarSectionNonstdDataValue), REXSection.Parameters.Dimensions.b)
       NonstdData.SetValue(CType(3, RobotOM.IRobotBarSectionNonstdDataValue), REXSection.Parameters.Dimensions.tw)
       NonstdData.SetValue(CType(2, RobotOM.IRobotBarSectionNonstdDataValue), REXSection.Parameters.Dimensions.tf)
       '
       NonstdData = BarSectionData.CreateNonstd(1)
       NonstdData.SetValue(CType(0, RobotOM.IRobotBarSectionNonstdDataValue), REXSection.Parameters.DimensionsEnd.h)
       NonstdData.SetValue(CType(1, RobotOM.IRobotBarSectionNonstdDataValue), REXSection.Parameters.DimensionsEnd.b)
       NonstdData.SetValue(CType(3, RobotOM.IRobotBarSectionNonstdDataValue), REXSection.Parameters.DimensionsEnd.tw)
       NonstdData.SetValue(CType(2, RobotOM.IRobotBarSectionNonstdDataValue), REXSection.Parameters.DimensionsEnd.tf)
      End If
      ' Assigning to the function name sets the return value without leaving. Execution continues
      ' to End Select and then returns True.
      ExportSectionParameters = True
     End If

    ' Type 8 is written as Type 17 with shape 102, material 1 only.
    Case CType(8, ESectionType)
     If REXSection.Material = CType(1, EMaterial) Then
      BarSectionData.Type = CType(17, RobotOM.IRobotBarSectionType)
      BarSectionData.ShapeType = CType(102, RobotOM.IRobotBarSectionShapeType)
      Dim NonstdData As RobotOM.IRobotBarSectionNonstdData
      NonstdData = BarSectionData.CreateNonstd(0)
      If Not bTapered Then
       ' tw goes to value 4 and tf to value 3, the reverse of their order in the Parameters names
       ' and the same indices the shape 102 read uses.
       NonstdData.SetValue(CType(0, RobotOM.IRobotBarSectionNonstdDataValue), REXSection.Parameters.Dimensions.h)
       NonstdData.SetValue(CType(1, RobotOM.IRobotBarSectionNonstdDataValue), REXSection.Parameters.Dimensions.b)
       NonstdData.SetValue(CType(2, RobotOM.IRobotBarSectionNonstdDataValue), REXSection.Parameters.Dimensions.b1)
       NonstdData.SetValue(CType(4, RobotOM.IRobotBarSectionNonstdDataValue), REXSection.Parameters.Dimensions.tw)
       NonstdData.SetValue(CType(3, RobotOM.IRobotBarSectionNonstdDataValue), REXSection.Parameters.Dimensions.tf)
      Else
       ' As in type 7, Tapered is set to the value it already holds.
       REXSection.Parameters.Tapered = True
       NonstdData.SetValue(CType(0, RobotOM.IRobotBarSectionNonstdDataValue), REXSection.Parameters.Dimensions.h)
       NonstdData.SetValue(CType(1, RobotOM.IRobotBarSectionNonstdDataValue), REXSection.Parameters.Dimensions.b)
       NonstdData.SetValue(CType(2, RobotOM.IRobotBarSectionNonstdDataValue), REXSection.Parameters.Dimensions.b1)
       NonstdData.SetValue(CType(4, RobotOM.IRobotBarSectionNonstdDataValue), REXSection.Parameters.Dimensions.tw)
       NonstdData.SetValue(CType(3, RobotOM.IRobotBarSectionNonstdDataValue), REXSection.Parameters.Dimensions.tf)
       '
       NonstdData = BarSectionData.CreateNonstd(1)
       NonstdData.SetValue(CType(0, RobotOM.IRobotBarSectionNonstdDataValue), REXSection.Parameters.DimensionsEnd.h)
       NonstdData.SetValue(CType(1, RobotOM.IRobotBarSectionNonstdDataValue), REXSection.Parameters.DimensionsEnd.b)
       NonstdData.SetValue(CType(2, RobotOM.IRobotBarSectionNonstdDataValue), REXSection.Parameters.DimensionsEnd.b1)
       NonstdData.SetValue(CType(4, RobotOM.IRobotBarSectionNonstdDataValue), REXSection.Parameters.DimensionsEnd.tw)
       NonstdData.SetValue(CType(3, RobotOM.IRobotBarSectionNonstdDataValue), REXSection.Parameters.DimensionsEnd.tf)
      End If
      ExportSectionParameters = True
     End If

    ' Type 13 is written as Type 6 with shape 97, so a type 13 section that came from shape 37
    ' leaves as 97.
    Case CType(13, ESectionType)
     If REXSection.Material = CType(1, EMaterial) Then
      BarSectionData.Type = CType(6, RobotOM.IRobotBarSectionType)
      BarSectionData.ShapeType = CType(97, RobotOM.IRobotBarSectionShapeType)
      Dim NonstdData As RobotOM.IRobotBarSectionNonstdData
      NonstdData = BarSectionData.CreateNonstd(0)
      If Not bTapered Then
       NonstdData.SetValue(CType(0, RobotOM.IRobotBarSectionNonstdDataValue), REXSection.Parameters.Dimensions.h)
       NonstdData.SetValue(CType(1, RobotOM.IRobotBarSectionNonstdDataValue), REXSection.Parameters.Dimensions.b)
       NonstdData.SetValue(CType(3, RobotOM.IRobotBarSectionNonstdDataValue), REXSection.Parameters.Dimensions.tw)
       NonstdData.SetValue(CType(2, RobotOM.IRobotBarSectionNonstdDataValue), REXSection.Parameters.Dimensions.tf)
      Else
       REXSection.Parameters.Tapered = True
       NonstdData.SetValue(CType(0, RobotOM.IRobotBarSectionNonstdDataValue), REXSection.Parameters.Dimensions.h)
       NonstdData.SetValue(CType(1, RobotOM.IRobotBarSectionNonstdDataValue), REXSection.Parameters.Dimensions.b)
       NonstdData.SetValue(CType(3, RobotOM.IRobotBarSectionNonstdDataValue), REXSection.Parameters.Dimensions.tw)
       NonstdData.SetValue(CType(2, RobotOM.IRobotBarSectionNonstdDataValue), REXSection.Parameters.Dimensions.tf)
       '
       NonstdData = BarSectionData.CreateNonstd(1)
       NonstdData.SetValue(CType(0, RobotOM.IRobotBarSectionNonstdDataValue), REXSection.Parameters.DimensionsEnd.h)
       NonstdData.SetValue(CType(1, RobotOM.IRobotBarSectionNonstdDataValue), REXSection.Parameters.DimensionsEnd.b)
       NonstdData.SetValue(CType(3, RobotOM.IRobotBarSectionNonstdDataValue), REXSection.Parameters.DimensionsEnd.tw)
       NonstdData.SetValue(CType(2, RobotOM.IRobotBarSectionNonstdDataValue), REXSection.Parameters.DimensionsEnd.tf)
      End If
      ExportSectionParameters = True
     End If

    ' Type 15 is written as Type 16 with shape 201, material 1 only.
    Case CType(15, ESectionType)
     If REXSection.Material = CType(1, EMaterial) Then
      BarSectionData.Type = CType(16, RobotOM.IRobotBarSectionType)
      BarSectionData.ShapeType = CType(201, RobotOM.IRobotBarSectionShapeType)
      Dim NonstdData As RobotOM.IRobotBarSectionNonstdData
      ' Type, ShapeType and record 0 are set before the taper test. A tapered plate section
      ' therefore still changes BarSectionData even though the result stays False.
      NonstdData = BarSectionData.CreateNonstd(0)
      ' Only untapered plates are written and return True. With the taper flag set, the result
      ' stays False.
      If Not bTapered Then
       NonstdData.SetValue(CType(0, RobotOM.IRobotBarSectionNonstdDataValue), REXSection.Parameters.Dimensions.P1_L)
       NonstdData.SetValue(CType(4, RobotOM.IRobotBarSectionNonstdDataValue), REXSection.Parameters.Dimensions.P1_T)
       NonstdData.SetValue(CType(1, RobotOM.IRobotBarSectionNonstdDataValue), REXSection.Parameters.Dimensions.P2_L)
       NonstdData.SetValue(CType(5, RobotOM.IRobotBarSectionNonstdDataValue), REXSection.Parameters.Dimensions.P2_T)
       NonstdData.SetValue(CType(2, RobotOM.IRobotBarSectionNonstdDataValue), REXSection.Parameters.Dimensions.P3_L)
       NonstdData.SetValue(CType(6, RobotOM.IRobotBarSectionNonstdDataValue), REXSection.Parameters.Dimensions.P3_T)
       NonstdData.SetValue(CType(3, RobotOM.IRobotBarSectionNonstdDataValue), REXSection.Parameters.Dimensions.P4_L)
       NonstdData.SetValue(CType(7, RobotOM.IRobotBarSectionNonstdDataValue), REXSection.Parameters.Dimensions.P4_T)
       ExportSectionParameters = True
      End If
     End If

    Case CType(19, ESectionType)
     ' Shape 99 is written only for material 2, the material ImportSectionParameters and
     ' ResolveMaterial give it.
     If REXSection.Material = CType(2, EMaterial) Then
      ' Type 19 is written as Type 15 with shape 99.
      BarSectionData.Type = CType(15, RobotOM.IRobotBarSectionType)
      BarSectionData.ShapeType = CType(99, RobotOM.IRobotBarSectionShapeType)
      Dim NonstdData As RobotOM.IRobotBarSectionNonstdData
      NonstdData = BarSectionData.CreateNonstd(0)
      If Not bTapered Then
       ' h goes to value 1 and b to value 0. The shape 99 read takes b from 0 and h from 1, so the
       ' two match.
       NonstdData.SetValue(CType(1, RobotOM.IRobotBarSectionNonstdDataValue), REXSection.Parameters.Dimensions.h)
       NonstdData.SetValue(CType(0, RobotOM.IRobotBarSectionNonstdDataValue), REXSection.Parameters.Dimensions.b)
       NonstdData.SetValue(CType(2, RobotOM.IRobotBarSectionNonstdDataValue), REXSection.Parameters.Dimensions.d)
      Else
       NonstdData.SetValue(CType(1, RobotOM.IRobotBarSectionNonstdDataValue), REXSection.Parameters.Dimensions.h)
       NonstdData.SetValue(CType(0, RobotOM.IRobotBarSectionNonstdDataValue), REXSection.Parameters.Dimensions.b)
       NonstdData.SetValue(CType(2, RobotOM.IRobotBarSectionNonstdDataValue), REXSection.Parameters.Dimensions.d)
       '
       NonstdData = BarSectionData.CreateNonstd(1)
       NonstdData.SetValue(CType(1, RobotOM.IRobotBarSectionNonstdDataValue), REXSection.Parameters.DimensionsEnd.h)
       NonstdData.SetValue(CType(0, RobotOM.IRobotBarSectionNonstdDataValue), REXSection.Parameters.DimensionsEnd.b)
       NonstdData.SetValue(CType(2, RobotOM.IRobotBarSectionNonstdDataValue), REXSection.Parameters.DimensionsEnd.d)
      End If
      ExportSectionParameters = True
     End If

    ' Type 10 writes shape 94 for material 1 and shape -4 for material 3. Material 2 has no branch
    ' and returns False.
    Case CType(10, ESectionType)
     If REXSection.Material = CType(1, EMaterial) Then
      BarSectionData.Type = CType(2, RobotOM.IRobotBarSectionType)
      BarSectionData.ShapeType = CType(94, RobotOM.IRobotBarSectionShapeType)
      Dim NonstdData As RobotOM.IRobotBarSectionNonstdData
      NonstdData = BarSectionData.CreateNonstd(0)
      If Not bTapered Then
       NonstdData.SetValue(CType(0, RobotOM.IRobotBarSectionNonstdDataValue), REXSection.Parameters.Dimensions.h)
       NonstdData.SetValue(CType(1, RobotOM.IRobotBarSectionNonstdDataValue), REXSection.Parameters.Dimensions.b)
       NonstdData.SetValue(CType(3, RobotOM.IRobotBarSectionNonstdDataValue), REXSection.Parameters.Dimensions.tw)
       NonstdData.SetValue(CType(2, RobotOM.IRobotBarSectionNonstdDataValue), REXSection.Parameters.Dimensions.tf)
      Else
       NonstdData.SetValue(CType(0, RobotOM.IRobotBarSectionNonstdDataValue), REXSection.Parameters.Dimensions.h)
       NonstdData.SetValue(CType(1, RobotOM.IRobotBarSectionNonstdDataValue), REXSection.Parameters.Dimensions.b)
       NonstdData.SetValue(CType(3, RobotOM.IRobotBarSectionNonstdDataValue), REXSection.Parameters.Dimensions.tw)
       NonstdData.SetValue(CType(2, RobotOM.IRobotBarSectionNonstdDataValue), REXSection.Parameters.Dimensions.tf)
       '
       NonstdData = BarSectionData.CreateNonstd(1)
       NonstdData.SetValue(CType(0, RobotOM.IRobotBarSectionNonstdDataValue), REXSection.Parameters.DimensionsEnd.h)
       NonstdData.SetValue(CType(1, RobotOM.IRobotBarSectionNonstdDataValue), REXSection.Parameters.DimensionsEnd.b)
       NonstdData.SetValue(CType(3, RobotOM.IRobotBarSectionNonstdDataValue), REXSection.Parameters.DimensionsEnd.tw)
       NonstdData.SetValue(CType(2, RobotOM.IRobotBarSectionNonstdDataValue), REXSection.Parameters.DimensionsEnd.tf)
      End If
      ExportSectionParameters = True
     ElseIf REXSection.Material = CType(3, EMaterial) Then
      ' The concrete branch sets only ShapeType and the Concrete values. BarSectionData.Type keeps
      ' whatever it held before.
      BarSectionData.ShapeType = CType(-4, RobotOM.IRobotBarSectionShapeType)
      If Not bTapered Then
       ' Worked round trip: h = 500 and tf = 100 write value 0 = 700. Import of -4 reads h = 700 -
       ' 100 - 100 = 500, but as type 11 with b1 = b2 and tf1 = tf2.
       BarSectionData.Concrete.SetValue(CType(0, RobotOM.IRobotBarSectionConcreteDataValue), _
          REXSection.Parameters.Dimensions.h + 2 * REXSection.Parameters.Dimensions.tf)
       ' The single b goes to both flange widths, values 11 and 13, and the single tf goes to both
       ' flange thicknesses, values 10 and 12.
       BarSectionData.Concrete.SetValue(CType(11, RobotOM.IRobotBarSectionConcreteDataValue), REXSection.Parameters.Dimensions.b)
       BarSectionData.Concrete.SetValue(CType(13, RobotOM.IRobotBarSectionConcreteDataValue), REXSection.Parameters.Dimensions.b)
       BarSectionData.Concrete.SetValue(CType(10, RobotOM.IRobotBarSectionConcreteDataValue), REXSection.Parameters.Dimensions.tf)
       BarSectionData.Concrete.SetValue(CType(12, RobotOM.IRobotBarSectionConcreteDataValue), REXSection.Parameters.Dimensions.tf)
       BarSectionData.Concrete.SetValue(CType(1, RobotOM.IRobotBarSectionConcreteDataValue), REXSection.Parameters.Dimensions.tw)
      Else
       ' bTapered came from this property, so it is already True.
       REXSection.Parameters.Tapered = True
       BarSectionData.Concrete.SetValue(CType(0, RobotOM.IRobotBarSectionConcreteDataValue), _
          REXSection.Parameters.Dimensions.h + 2 * REXSection.Parameters.Dimensions.tf)
       ' The end height is built from DimensionsEnd.h but uses the start flange thickness. This
       ' matches the import, which copies flange thickness unchanged to the end.
       BarSectionData.Concrete.SetTapered( _
          REXSection.Parameters.DimensionsEnd.h + 2 * REXSection.Parameters.Dimensions.tf)
       ' Worked end height: DimensionsEnd.h = 600 with tf = 100 passes 800 to SetTapered, and the
       ' shape -4 read then gives 800 - 100 - 100 = 600. End widths and thicknesses are not
       ' written separately.
       BarSectionData.Concrete.SetValue(CType(11, RobotOM.IRobotBarSectionConcreteDataValue), REXSection.Parameters.Dimensions.b)
       BarSectionData.Concrete.SetValue(CType(13, RobotOM.IRobotBarSectionConcreteDataValue), REXSection.Parameters.Dimensions.b)
       BarSectionData.Concrete.SetValue(CType(10, RobotOM.IRobotBarSectionConcreteDataValue), REXSection.Parameters.Dimensions.tf)
       BarSectionData.Concrete.SetValue(CType(12, RobotOM.IRobotBarSectionConcreteDataValue), REXSection.Parameters.Dimensions.tf)
       BarSectionData.Concrete.SetValue(CType(1, RobotOM.IRobotBarSectionConcreteDataValue), REXSection.Parameters.Dimensions.tw)
      End If
      ExportSectionParameters = True
     End If

    ' Type 11 writes shape 95 for material 1 and shape -4 for material 3, the same concrete shape
    ' that type 10 uses.
    Case CType(11, ESectionType)
     If REXSection.Material = CType(1, EMaterial) Then
      BarSectionData.Type = CType(3, RobotOM.IRobotBarSectionType)
      BarSectionData.ShapeType = CType(95, RobotOM.IRobotBarSectionShapeType)
      Dim NonstdData As RobotOM.IRobotBarSectionNonstdData
      NonstdData = BarSectionData.CreateNonstd(0)
      If Not bTapered Then
       ' The six indices are exactly those the shape 95 read uses: h 0, tw 1, tf1 2, tf2 3, b1 4
       ' and b2 5.
       NonstdData.SetValue(CType(0, RobotOM.IRobotBarSectionNonstdDataValue), REXSection.Parameters.Dimensions.h)
       NonstdData.SetValue(CType(4, RobotOM.IRobotBarSectionNonstdDataValue), REXSection.Parameters.Dimensions.b1)
       NonstdData.SetValue(CType(5, RobotOM.IRobotBarSectionNonstdDataValue), REXSection.Parameters.Dimensions.b2)
       NonstdData.SetValue(CType(1, RobotOM.IRobotBarSectionNonstdDataValue), REXSection.Parameters.Dimensions.tw)
       NonstdData.SetValue(CType(2, RobotOM.IRobotBarSectionNonstdDataValue), REXSection.Parameters.Dimensions.tf1)
       NonstdData.SetValue(CType(3, RobotOM.IRobotBarSectionNonstdDataValue), REXSection.Parameters.Dimensions.tf2)
      Else
       NonstdData.SetValue(CType(0, RobotOM.IRobotBarSectionNonstdDataValue), REXSection.Parameters.Dimensions.h)
       NonstdData.SetValue(CType(4, RobotOM.IRobotBarSectionNonstdDataValue), REXSection.Parameters.Dimensions.b1)
       NonstdData.SetValue(CType(5, RobotOM.IRobotBarSectionNonstdDataValue), REXSection.Parameters.Dimensions.b2)
       NonstdData.SetValue(CType(1, RobotOM.IRobotBarSectionNonstdDataValue), REXSection.Parameters.Dimensions.tw)
       NonstdData.SetValue(CType(2, RobotOM.IRobotBarSectionNonstdDataValue), REXSection.Parameters.Dimensions.tf1)
       NonstdData.SetValue(CType(3, RobotOM.IRobotBarSectionNonstdDataValue), REXSection.Parameters.Dimensions.tf2)
       '
       NonstdData = BarSectionData.CreateNonstd(1)
       NonstdData.SetValue(CType(0, RobotOM.IRobotBarSectionNonstdDataValue), REXSection.Parameters.DimensionsEnd.h)
       NonstdData.SetValue(CType(4, RobotOM.IRobotBarSectionNonstdDataValue), REXSection.Parameters.DimensionsEnd.b1)
       NonstdData.SetValue(CType(5, RobotOM.IRobotBarSectionNonstdDataValue), REXSection.Parameters.DimensionsEnd.b2)
       NonstdData.SetValue(CType(1, RobotOM.IRobotBarSectionNonstdDataValue), REXSection.Parameters.DimensionsEnd.tw)
       NonstdData.SetValue(CType(2, RobotOM.IRobotBarSectionNonstdDataValue), REXSection.Parameters.DimensionsEnd.tf1)
       NonstdData.SetValue(CType(3, RobotOM.IRobotBarSectionNonstdDataValue), REXSection.Parameters.DimensionsEnd.tf2)
      End If
      ExportSectionParameters = True
     ElseIf REXSection.Material = CType(3, EMaterial) Then
      ' Types 10 and 11 both reach shape -4 for concrete, and import always returns it as type 11.
      BarSectionData.ShapeType = CType(-4, RobotOM.IRobotBarSectionShapeType)
      If Not bTapered Then
       ' Total height = h + tf1 + tf2. Example: 550 + 150 + 100 = 800, the inverse of the
       ' reduction ImportSectionParameters applies to shape -4.
       BarSectionData.Concrete.SetValue(CType(0, RobotOM.IRobotBarSectionConcreteDataValue), _
          REXSection.Parameters.Dimensions.h + REXSection.Parameters.Dimensions.tf1 + REXSection.Parameters.Dimensions.tf2)
       BarSectionData.Concrete.SetValue(CType(11, RobotOM.IRobotBarSectionConcreteDataValue), REXSection.Parameters.Dimensions.b1)
       BarSectionData.Concrete.SetValue(CType(13, RobotOM.IRobotBarSectionConcreteDataValue), REXSection.Parameters.Dimensions.b2)
       BarSectionData.Concrete.SetValue(CType(10, RobotOM.IRobotBarSectionConcreteDataValue), REXSection.Parameters.Dimensions.tf1)
       BarSectionData.Concrete.SetValue(CType(12, RobotOM.IRobotBarSectionConcreteDataValue), REXSection.Parameters.Dimensions.tf2)
       BarSectionData.Concrete.SetValue(CType(1, RobotOM.IRobotBarSectionConcreteDataValue), REXSection.Parameters.Dimensions.tw)
      Else
       BarSectionData.Concrete.SetValue(CType(0, RobotOM.IRobotBarSectionConcreteDataValue), _
          REXSection.Parameters.Dimensions.h + REXSection.Parameters.Dimensions.tf1 + REXSection.Parameters.Dimensions.tf2)
       ' The end total uses the start flange thicknesses, as the import assumes for shape -4.
       BarSectionData.Concrete.SetTapered(REXSection.Parameters.DimensionsEnd.h + _
          REXSection.Parameters.Dimensions.tf1 + REXSection.Parameters.Dimensions.tf2)
       ' Worked end height: DimensionsEnd.h = 600 with tf1 = 150 and tf2 = 100 gives
       ' SetTapered(850). The -4 read subtracts the same 250 again.
       BarSectionData.Concrete.SetValue(CType(11, RobotOM.IRobotBarSectionConcreteDataValue), REXSection.Parameters.Dimensions.b1)
       BarSectionData.Concrete.SetValue(CType(13, RobotOM.IRobotBarSectionConcreteDataValue), REXSection.Parameters.Dimensions.b2)
       BarSectionData.Concrete.SetValue(CType(10, RobotOM.IRobotBarSectionConcreteDataValue), REXSection.Parameters.Dimensions.tf1)
       BarSectionData.Concrete.SetValue(CType(12, RobotOM.IRobotBarSectionConcreteDataValue), REXSection.Parameters.Dimensions.tf2)
       BarSectionData.Concrete.SetValue(CType(1, RobotOM.IRobotBarSectionConcreteDataValue), REXSection.Parameters.Dimensions.tw)
      End If
      ExportSectionParameters = True
     End If

    ' Type 18 has only a concrete branch. Material 1 or 2 returns False and writes nothing.
    Case CType(18, ESectionType)
     If REXSection.Material = CType(3, EMaterial) Then
      ' Shape -106 is written only for concrete. Other materials of type 18 return False.
      BarSectionData.ShapeType = CType(-106, RobotOM.IRobotBarSectionShapeType)
      ' h and b are written raw to values 0 and 1, where the -106 read takes them without change.
      BarSectionData.Concrete.SetValue(CType(0, RobotOM.IRobotBarSectionConcreteDataValue), REXSection.Parameters.Dimensions.h)
      BarSectionData.Concrete.SetValue(CType(1, RobotOM.IRobotBarSectionConcreteDataValue), REXSection.Parameters.Dimensions.b)
      ' This is the inverse of the import: value 3 = b - tw and value 2 = h - tf. Example: b = 400
      ' and tw = 150 give value 3 = 250.
      BarSectionData.Concrete.SetValue(CType(3, RobotOM.IRobotBarSectionConcreteDataValue), _
          REXSection.Parameters.Dimensions.b - REXSection.Parameters.Dimensions.tw)
      BarSectionData.Concrete.SetValue(CType(2, RobotOM.IRobotBarSectionConcreteDataValue), _
          REXSection.Parameters.Dimensions.h - REXSection.Parameters.Dimensions.tf)
      ExportSectionParameters = True
     End If

    ' Type 16 writes shape 103 for material 1 and shape -104 for material 3.
    Case CType(16, ESectionType)
     If REXSection.Material = CType(1, EMaterial) Then
      BarSectionData.Type = CType(18, RobotOM.IRobotBarSectionType)
      BarSectionData.ShapeType = CType(103, RobotOM.IRobotBarSectionShapeType)
      Dim NonstdData As RobotOM.IRobotBarSectionNonstdData
      NonstdData = BarSectionData.CreateNonstd(0)
      If Not bTapered Then
       ' Values 3 and 0 get the fixed numbers 1 and 6, and value 2 is 0 for this type, so only d
       ' varies. ImportSectionParameters reads only values 1 and 2 of shape 103, so this section
       ' comes back as type 17 with t = 0.
       NonstdData.SetValue(CType(3, RobotOM.IRobotBarSectionNonstdDataValue), 1)
       NonstdData.SetValue(CType(1, RobotOM.IRobotBarSectionNonstdDataValue), REXSection.Parameters.Dimensions.d)
       NonstdData.SetValue(CType(0, RobotOM.IRobotBarSectionNonstdDataValue), 6)
       NonstdData.SetValue(CType(2, RobotOM.IRobotBarSectionNonstdDataValue), 0)
      Else
       NonstdData.SetValue(CType(3, RobotOM.IRobotBarSectionNonstdDataValue), 1)
       NonstdData.SetValue(CType(1, RobotOM.IRobotBarSectionNonstdDataValue), REXSection.Parameters.Dimensions.d)
       NonstdData.SetValue(CType(0, RobotOM.IRobotBarSectionNonstdDataValue), 6)
       NonstdData.SetValue(CType(2, RobotOM.IRobotBarSectionNonstdDataValue), 0)
       '
       NonstdData = BarSectionData.CreateNonstd(1)
       NonstdData.SetValue(CType(3, RobotOM.IRobotBarSectionNonstdDataValue), 1)
       NonstdData.SetValue(CType(1, RobotOM.IRobotBarSectionNonstdDataValue), REXSection.Parameters.DimensionsEnd.d)
       NonstdData.SetValue(CType(0, RobotOM.IRobotBarSectionNonstdDataValue), 6)
       NonstdData.SetValue(CType(2, RobotOM.IRobotBarSectionNonstdDataValue), 0)
      End If
      ExportSectionParameters = True
     ElseIf REXSection.Material = CType(3, EMaterial) Then
      ' The concrete branch of type 16 sets shape -104 and writes nothing but values 6 and 7.
      ' There is no taper handling for it.
      BarSectionData.ShapeType = CType(-104, RobotOM.IRobotBarSectionShapeType)
      BarSectionData.Concrete.SetValue(CType(6, RobotOM.IRobotBarSectionConcreteDataValue), REXSection.Parameters.Dimensions.d)
      ' Value 7 gets the fixed number 6. The import of shape -104 reads only value 6.
      BarSectionData.Concrete.SetValue(CType(7, RobotOM.IRobotBarSectionConcreteDataValue), 6)
      ExportSectionParameters = True
     End If

    ' Type 17 has only a material 1 branch, so a concrete type 17 returns False, unlike type 16.
    Case CType(17, ESectionType)
     If REXSection.Material = CType(1, EMaterial) Then
      BarSectionData.Type = CType(18, RobotOM.IRobotBarSectionType)
      BarSectionData.ShapeType = CType(103, RobotOM.IRobotBarSectionShapeType)
      Dim NonstdData As RobotOM.IRobotBarSectionNonstdData
      NonstdData = BarSectionData.CreateNonstd(0)
      If Not bTapered Then
       ' The fixed values are the same as for type 16, and t goes into value 2.
       NonstdData.SetValue(CType(3, RobotOM.IRobotBarSectionNonstdDataValue), 1)
       NonstdData.SetValue(CType(1, RobotOM.IRobotBarSectionNonstdDataValue), REXSection.Parameters.Dimensions.d)
       NonstdData.SetValue(CType(0, RobotOM.IRobotBarSectionNonstdDataValue), 6)
       NonstdData.SetValue(CType(2, RobotOM.IRobotBarSectionNonstdDataValue), REXSection.Parameters.Dimensions.t)
      Else
       NonstdData.SetValue(CType(3, RobotOM.IRobotBarSectionNonstdDataValue), 1)
       NonstdData.SetValue(CType(1, RobotOM.IRobotBarSectionNonstdDataValue), REXSection.Parameters.Dimensions.d)
       NonstdData.SetValue(CType(0, RobotOM.IRobotBarSectionNonstdDataValue), 6)
       NonstdData.SetValue(CType(2, RobotOM.IRobotBarSectionNonstdDataValue), REXSection.Parameters.Dimensions.t)
       '
       NonstdData = BarSectionData.CreateNonstd(1)
       NonstdData.SetValue(CType(3, RobotOM.IRobotBarSectionNonstdDataValue), 1)
       NonstdData.SetValue(CType(1, RobotOM.IRobotBarSectionNonstdDataValue), REXSection.Parameters.DimensionsEnd.d)
       NonstdData.SetValue(CType(0, RobotOM.IRobotBarSectionNonstdDataValue), 6)
       NonstdData.SetValue(CType(2, RobotOM.IRobotBarSectionNonstdDataValue), REXSection.Parameters.DimensionsEnd.t)
      End If
      ExportSectionParameters = True
     End If

    ' Type 2 has branches for all three materials: shape 92 for 1, shape -108 or -3 for 3, and
    ' shape 41 for 2.
    Case CType(2, ESectionType)
     If REXSection.Material = CType(1, EMaterial) Then
      ' Type 5 is used for shape 92 here, for shape 92 again in type 1, and for shape 41 in the
      ' material 2 branch.
      BarSectionData.Type = CType(5, RobotOM.IRobotBarSectionType)
      BarSectionData.ShapeType = CType(92, RobotOM.IRobotBarSectionShapeType)
      Dim NonstdData As RobotOM.IRobotBarSectionNonstdData
      NonstdData = BarSectionData.CreateNonstd(0)
      If Not bTapered Then
       ' h goes to value 1 and b to value 0, the order ImportSectionParameters reads back for
       ' shape 92.
       NonstdData.SetValue(CType(1, RobotOM.IRobotBarSectionNonstdDataValue), REXSection.Parameters.Dimensions.h)
       NonstdData.SetValue(CType(0, RobotOM.IRobotBarSectionNonstdDataValue), REXSection.Parameters.Dimensions.b)
      Else
       NonstdData.SetValue(CType(1, RobotOM.IRobotBarSectionNonstdDataValue), REXSection.Parameters.Dimensions.h)
       NonstdData.SetValue(CType(0, RobotOM.IRobotBarSectionNonstdDataValue), REXSection.Parameters.Dimensions.b)
       '
       NonstdData = BarSectionData.CreateNonstd(1)
       NonstdData.SetValue(CType(1, RobotOM.IRobotBarSectionNonstdDataValue), REXSection.Parameters.DimensionsEnd.h)
       NonstdData.SetValue(CType(0, RobotOM.IRobotBarSectionNonstdDataValue), REXSection.Parameters.DimensionsEnd.b)
      End If
      ExportSectionParameters = True
     ElseIf REXSection.Material = CType(3, EMaterial) Then
      ' For concrete, the element type picks the shape: type 2 gives -108 and anything else gives
      ' -3. Of the two, only -3 can be read back as tapered by ImportSectionParameters.
      If REXSection.ElementType = CType(2, EElementType) Then
       ' Shape -108 gets only h and b. No taper is written, and the -108 read never sets Tapered
       ' True.
       BarSectionData.ShapeType = CType(-108, RobotOM.IRobotBarSectionShapeType)
       BarSectionData.Concrete.SetValue(CType(0, RobotOM.IRobotBarSectionConcreteDataValue), REXSection.Parameters.Dimensions.h)
       BarSectionData.Concrete.SetValue(CType(1, RobotOM.IRobotBarSectionConcreteDataValue), REXSection.Parameters.Dimensions.b)
      Else
       ' Shape -3 gets h and b, and, when tapered, only the end height through SetTapered. The -3
       ' read copies the start width to the end.
       BarSectionData.ShapeType = CType(-3, RobotOM.IRobotBarSectionShapeType)
       BarSectionData.Concrete.SetValue(CType(0, RobotOM.IRobotBarSectionConcreteDataValue), REXSection.Parameters.Dimensions.h)
       BarSectionData.Concrete.SetValue(CType(1, RobotOM.IRobotBarSectionConcreteDataValue), REXSection.Parameters.Dimensions.b)
       If bTapered Then
        ' Only DimensionsEnd.h is passed. DimensionsEnd.b has no slot on this path and is not
        ' written.
        BarSectionData.Concrete.SetTapered(REXSection.Parameters.DimensionsEnd.h)
       End If
      End If
      ExportSectionParameters = True
     ElseIf REXSection.Material = CType(2, EMaterial) Then
      ' Material 2 writes shape 41 under Type 5. Import of 41 sets material 2 again, so the branch
      ' is chosen the same way next time.
      BarSectionData.Type = CType(5, RobotOM.IRobotBarSectionType)
      BarSectionData.ShapeType = CType(41, RobotOM.IRobotBarSectionShapeType)
      Dim NonstdData As RobotOM.IRobotBarSectionNonstdData
      NonstdData = BarSectionData.CreateNonstd(0)
      If Not bTapered Then
       ' h goes to value 1 and b to value 0, matching the shape 41 read.
       NonstdData.SetValue(CType(1, RobotOM.IRobotBarSectionNonstdDataValue), REXSection.Parameters.Dimensions.h)
       NonstdData.SetValue(CType(0, RobotOM.IRobotBarSectionNonstdDataValue), REXSection.Parameters.Dimensions.b)
      Else
       NonstdData.SetValue(CType(1, RobotOM.IRobotBarSectionNonstdDataValue), REXSection.Parameters.Dimensions.h)
       NonstdData.SetValue(CType(0, RobotOM.IRobotBarSectionNonstdDataValue), REXSection.Parameters.Dimensions.b)
       '
       NonstdData = BarSectionData.CreateNonstd(1)
       NonstdData.SetValue(CType(1, RobotOM.IRobotBarSectionNonstdDataValue), REXSection.Parameters.DimensionsEnd.h)
       NonstdData.SetValue(CType(0, RobotOM.IRobotBarSectionNonstdDataValue), REXSection.Parameters.DimensionsEnd.b)
      End If
      ExportSectionParameters = True
     End If

    ' Type 1 writes shape 92 with t in value 2, material 1 only. On reading, HasZeroThickness
    ' decides whether it comes back as type 1 or type 2.
    Case CType(1, ESectionType)
     If REXSection.Material = CType(1, EMaterial) Then
      BarSectionData.Type = CType(5, RobotOM.IRobotBarSectionType)
      BarSectionData.ShapeType = CType(92, RobotOM.IRobotBarSectionShapeType)
      Dim NonstdData As RobotOM.IRobotBarSectionNonstdData
      NonstdData = BarSectionData.CreateNonstd(0)
      If Not bTapered Then
       NonstdData.SetValue(CType(1, RobotOM.IRobotBarSectionNonstdDataValue), REXSection.Parameters.Dimensions.h)
       NonstdData.SetValue(CType(0, RobotOM.IRobotBarSectionNonstdDataValue), REXSection.Parameters.Dimensions.b)
       NonstdData.SetValue(CType(2, RobotOM.IRobotBarSectionNonstdDataValue), REXSection.Parameters.Dimensions.t)
      Else
       NonstdData.SetValue(CType(1, RobotOM.IRobotBarSectionNonstdDataValue), REXSection.Parameters.Dimensions.h)
       NonstdData.SetValue(CType(0, RobotOM.IRobotBarSectionNonstdDataValue), REXSection.Parameters.Dimensions.b)
       NonstdData.SetValue(CType(2, RobotOM.IRobotBarSectionNonstdDataValue), REXSection.Parameters.Dimensions.t)
       '
       NonstdData = BarSectionData.CreateNonstd(1)
       NonstdData.SetValue(CType(1, RobotOM.IRobotBarSectionNonstdDataValue), REXSection.Parameters.DimensionsEnd.h)
       NonstdData.SetValue(CType(0, RobotOM.IRobotBarSectionNonstdDataValue), REXSection.Parameters.DimensionsEnd.b)
       NonstdData.SetValue(CType(2, RobotOM.IRobotBarSectionNonstdDataValue), REXSection.Parameters.DimensionsEnd.t)
      End If
      ExportSectionParameters = True
     End If

    ' Type 4 writes shape 101 for material 1, -103 for material 3 and 100 for material 2.
    Case CType(4, ESectionType)
     If REXSection.Material = CType(1, EMaterial) Then
      BarSectionData.Type = CType(4, RobotOM.IRobotBarSectionType)
      BarSectionData.ShapeType = CType(101, RobotOM.IRobotBarSectionShapeType)
      Dim NonstdData As RobotOM.IRobotBarSectionNonstdData
      NonstdData = BarSectionData.CreateNonstd(0)
      If Not bTapered Then
       NonstdData.SetValue(CType(0, RobotOM.IRobotBarSectionNonstdDataValue), REXSection.Parameters.Dimensions.d)
       ' Value 1 is written as 0. The import of shapes 101 and 44 reads only value 0.
       NonstdData.SetValue(CType(1, RobotOM.IRobotBarSectionNonstdDataValue), 0)
      Else
       NonstdData.SetValue(CType(0, RobotOM.IRobotBarSectionNonstdDataValue), REXSection.Parameters.Dimensions.d)
       NonstdData.SetValue(CType(1, RobotOM.IRobotBarSectionNonstdDataValue), 0)
       '
       NonstdData = BarSectionData.CreateNonstd(1)
       NonstdData.SetValue(CType(0, RobotOM.IRobotBarSectionNonstdDataValue), REXSection.Parameters.DimensionsEnd.d)
       NonstdData.SetValue(CType(1, RobotOM.IRobotBarSectionNonstdDataValue), 0)
      End If
      ExportSectionParameters = True
     ElseIf REXSection.Material = CType(3, EMaterial) Then
      ' Shape -103 gets only the diameter in value 6, and no taper is written.
      BarSectionData.ShapeType = CType(-103, RobotOM.IRobotBarSectionShapeType)
      BarSectionData.Concrete.SetValue(CType(6, RobotOM.IRobotBarSectionConcreteDataValue), REXSection.Parameters.Dimensions.d)
      ExportSectionParameters = True
     ElseIf REXSection.Material = CType(2, EMaterial) Then
      BarSectionData.Type = CType(4, RobotOM.IRobotBarSectionType)
      BarSectionData.ShapeType = CType(100, RobotOM.IRobotBarSectionShapeType)
      Dim NonstdData As RobotOM.IRobotBarSectionNonstdData
      ' Shape 100 gets a single record whatever the taper flag. This matches the import, which
      ' never reads an end record for it.
      NonstdData = BarSectionData.CreateNonstd(0)
      NonstdData.SetValue(CType(0, RobotOM.IRobotBarSectionNonstdDataValue), REXSection.Parameters.Dimensions.d)
      ExportSectionParameters = True
     End If

    ' Type 5 has only a concrete branch, writing shape -102.
    Case CType(5, ESectionType)
     If REXSection.Material = CType(3, EMaterial) Then
      BarSectionData.ShapeType = CType(-102, RobotOM.IRobotBarSectionShapeType)
      BarSectionData.Concrete.SetValue(CType(6, RobotOM.IRobotBarSectionConcreteDataValue), REXSection.Parameters.Dimensions.d)
      ExportSectionParameters = True
     End If

    ' Type 6 has only a concrete branch, writing shape -101.
    Case CType(6, ESectionType)
     If REXSection.Material = CType(3, EMaterial) Then
      BarSectionData.ShapeType = CType(-101, RobotOM.IRobotBarSectionShapeType)
      BarSectionData.Concrete.SetValue(CType(6, RobotOM.IRobotBarSectionConcreteDataValue), REXSection.Parameters.Dimensions.d)
      ExportSectionParameters = True
     End If

    ' Type 12 writes shape 96 for material 1 and, for material 3, shape -107 or -2 depending on
    ' the element type.
    Case CType(12, ESectionType)
     If REXSection.Material = CType(1, EMaterial) Then
      BarSectionData.Type = CType(11, RobotOM.IRobotBarSectionType)
      BarSectionData.ShapeType = CType(96, RobotOM.IRobotBarSectionShapeType)
      Dim NonstdData As RobotOM.IRobotBarSectionNonstdData
      NonstdData = BarSectionData.CreateNonstd(0)
      If Not bTapered Then
       ' The h written here is the raw h that the shape 96 read takes from value 0. Unlike the
       ' concrete -2 path, no flange is added.
       NonstdData.SetValue(CType(0, RobotOM.IRobotBarSectionNonstdDataValue), REXSection.Parameters.Dimensions.h)
       NonstdData.SetValue(CType(1, RobotOM.IRobotBarSectionNonstdDataValue), REXSection.Parameters.Dimensions.b)
       NonstdData.SetValue(CType(3, RobotOM.IRobotBarSectionNonstdDataValue), REXSection.Parameters.Dimensions.tw)
       NonstdData.SetValue(CType(2, RobotOM.IRobotBarSectionNonstdDataValue), REXSection.Parameters.Dimensions.tf)
      Else
       NonstdData.SetValue(CType(0, RobotOM.IRobotBarSectionNonstdDataValue), REXSection.Parameters.Dimensions.h)
       NonstdData.SetValue(CType(1, RobotOM.IRobotBarSectionNonstdDataValue), REXSection.Parameters.Dimensions.b)
       NonstdData.SetValue(CType(3, RobotOM.IRobotBarSectionNonstdDataValue), REXSection.Parameters.Dimensions.tw)
       NonstdData.SetValue(CType(2, RobotOM.IRobotBarSectionNonstdDataValue), REXSection.Parameters.Dimensions.tf)
       '
       NonstdData = BarSectionData.CreateNonstd(1)
       NonstdData.SetValue(CType(0, RobotOM.IRobotBarSectionNonstdDataValue), REXSection.Parameters.DimensionsEnd.h)
       NonstdData.SetValue(CType(1, RobotOM.IRobotBarSectionNonstdDataValue), REXSection.Parameters.DimensionsEnd.b)
       NonstdData.SetValue(CType(3, RobotOM.IRobotBarSectionNonstdDataValue), REXSection.Parameters.DimensionsEnd.tw)
       NonstdData.SetValue(CType(2, RobotOM.IRobotBarSectionNonstdDataValue), REXSection.Parameters.DimensionsEnd.tf)
      End If
      ExportSectionParameters = True
     ElseIf REXSection.Material = CType(3, EMaterial) Then
      ' Element type 2 sends a concrete type 12 to shape -107 and any other element type to shape
      ' -2. Only the -2 path writes a taper.
      If REXSection.ElementType = CType(2, EElementType) Then
       BarSectionData.ShapeType = CType(-107, RobotOM.IRobotBarSectionShapeType)
       ' For element type 2, the T is written as shape -107 with equal overhangs: l1 = l2 = (b -
       ' tw) / 2 and h1 = h2 = h. Example: b = 600 and tw = 200 give 200 on each side. Total
       ' height is h + tf. ImportSectionParameters reads shape -107 back as type 21, not 12.
       BarSectionData.Concrete.SetValue(CType(0, RobotOM.IRobotBarSectionConcreteDataValue), _
          REXSection.Parameters.Dimensions.h + REXSection.Parameters.Dimensions.tf)
       BarSectionData.Concrete.SetValue(CType(3, RobotOM.IRobotBarSectionConcreteDataValue), _
          (REXSection.Parameters.Dimensions.b - REXSection.Parameters.Dimensions.tw) / 2)
       BarSectionData.Concrete.SetValue(CType(5, RobotOM.IRobotBarSectionConcreteDataValue), _
          (REXSection.Parameters.Dimensions.b - REXSection.Parameters.Dimensions.tw) / 2)
       BarSectionData.Concrete.SetValue(CType(2, RobotOM.IRobotBarSectionConcreteDataValue), REXSection.Parameters.Dimensions.h)
       BarSectionData.Concrete.SetValue(CType(4, RobotOM.IRobotBarSectionConcreteDataValue), REXSection.Parameters.Dimensions.h)
       BarSectionData.Concrete.SetValue(CType(1, RobotOM.IRobotBarSectionConcreteDataValue), REXSection.Parameters.Dimensions.b)
      Else
       ' Shape -2 is read back as type 12, so this path keeps the section type through a round
       ' trip.
       BarSectionData.ShapeType = CType(-2, RobotOM.IRobotBarSectionShapeType)
       If Not bTapered Then
        ' Total height = h + tf, the inverse of the import for shape -2. Example: h = 450 and tf =
        ' 150 give value 0 = 600.
        BarSectionData.Concrete.SetValue(CType(0, RobotOM.IRobotBarSectionConcreteDataValue), _
           REXSection.Parameters.Dimensions.h + REXSection.Parameters.Dimensions.tf)
        BarSectionData.Concrete.SetValue(CType(101, RobotOM.IRobotBarSectionConcreteDataValue), REXSection.Parameters.Dimensions.b)
        BarSectionData.Concrete.SetValue(CType(1, RobotOM.IRobotBarSectionConcreteDataValue), REXSection.Parameters.Dimensions.tw)
        BarSectionData.Concrete.SetValue(CType(100, RobotOM.IRobotBarSectionConcreteDataValue), REXSection.Parameters.Dimensions.tf)
       Else
        BarSectionData.Concrete.SetValue(CType(0, RobotOM.IRobotBarSectionConcreteDataValue), _
           REXSection.Parameters.Dimensions.h + REXSection.Parameters.Dimensions.tf)
        ' The end total is DimensionsEnd.h plus the start flange thickness. The import subtracts
        ' the same flange from lngTapered.
        BarSectionData.Concrete.SetTapered( _
           REXSection.Parameters.DimensionsEnd.h + REXSection.Parameters.Dimensions.tf)
        ' Worked end height: DimensionsEnd.h = 500 with tf = 150 gives SetTapered(650), and the -2
        ' read returns 650 - 150 = 500.
        BarSectionData.Concrete.SetValue(CType(101, RobotOM.IRobotBarSectionConcreteDataValue), REXSection.Parameters.Dimensions.b)
        BarSectionData.Concrete.SetValue(CType(1, RobotOM.IRobotBarSectionConcreteDataValue), REXSection.Parameters.Dimensions.tw)
        BarSectionData.Concrete.SetValue(CType(100, RobotOM.IRobotBarSectionConcreteDataValue), REXSection.Parameters.Dimensions.tf)
       End If
      End If
      ExportSectionParameters = True
     End If

    ' Type 21 has only a concrete branch. The element type chooses between the raw -107 layout and
    ' the converted -2 layout.
    Case CType(21, ESectionType)
     If REXSection.Material = CType(3, EMaterial) Then
      ' Element type 2 writes the raw dimensions to shape -107. Any other element type converts
      ' them to shape -2.
      If REXSection.ElementType = CType(2, EElementType) Then
       ' The values go to the same indices the -107 read uses, so element type 2 keeps type 21
       ' through a round trip.
       BarSectionData.ShapeType = CType(-107, RobotOM.IRobotBarSectionShapeType)
       BarSectionData.Concrete.SetValue(CType(0, RobotOM.IRobotBarSectionConcreteDataValue), REXSection.Parameters.Dimensions.h)
       BarSectionData.Concrete.SetValue(CType(1, RobotOM.IRobotBarSectionConcreteDataValue), REXSection.Parameters.Dimensions.b)
       BarSectionData.Concrete.SetValue(CType(2, RobotOM.IRobotBarSectionConcreteDataValue), REXSection.Parameters.Dimensions.h1)
       BarSectionData.Concrete.SetValue(CType(4, RobotOM.IRobotBarSectionConcreteDataValue), REXSection.Parameters.Dimensions.h2)
       BarSectionData.Concrete.SetValue(CType(3, RobotOM.IRobotBarSectionConcreteDataValue), REXSection.Parameters.Dimensions.l1)
       BarSectionData.Concrete.SetValue(CType(5, RobotOM.IRobotBarSectionConcreteDataValue), REXSection.Parameters.Dimensions.l2)
      Else
       BarSectionData.ShapeType = CType(-2, RobotOM.IRobotBarSectionShapeType)
       ' h is written raw as the total height. Worked read-back: with h = 700 and h1 = 550, value
       ' 100 = 150, and the -2 read gives h = 700 - 150 = 550 as type 12, not 21.
       BarSectionData.Concrete.SetValue(CType(0, RobotOM.IRobotBarSectionConcreteDataValue), REXSection.Parameters.Dimensions.h)
       BarSectionData.Concrete.SetValue(CType(101, RobotOM.IRobotBarSectionConcreteDataValue), REXSection.Parameters.Dimensions.b)
       ' Value 100 = h - h1 and value 1 = b - l1 - l2. Example: h = 700 and h1 = 550 give 150; b
       ' = 800 with l1 = l2 = 300 gives 200.
       BarSectionData.Concrete.SetValue(CType(100, RobotOM.IRobotBarSectionConcreteDataValue), _
          REXSection.Parameters.Dimensions.h - REXSection.Parameters.Dimensions.h1)
       BarSectionData.Concrete.SetValue(CType(1, RobotOM.IRobotBarSectionConcreteDataValue), _
          REXSection.Parameters.Dimensions.b - REXSection.Parameters.Dimensions.l1 - REXSection.Parameters.Dimensions.l2)
      End If
      ExportSectionParameters = True
     End If

    ' Type 3 writes shape 93 under Type 4, the same Type that types 4 and 100 use, material 1
    ' only.
    Case CType(3, ESectionType)
     If REXSection.Material = CType(1, EMaterial) Then
      BarSectionData.Type = CType(4, RobotOM.IRobotBarSectionType)
      BarSectionData.ShapeType = CType(93, RobotOM.IRobotBarSectionShapeType)
      Dim NonstdData As RobotOM.IRobotBarSectionNonstdData
      NonstdData = BarSectionData.CreateNonstd(0)
      If Not bTapered Then
       NonstdData.SetValue(CType(0, RobotOM.IRobotBarSectionNonstdDataValue), REXSection.Parameters.Dimensions.d)
       NonstdData.SetValue(CType(1, RobotOM.IRobotBarSectionNonstdDataValue), REXSection.Parameters.Dimensions.t)
      Else
       NonstdData.SetValue(CType(0, RobotOM.IRobotBarSectionNonstdDataValue), REXSection.Parameters.Dimensions.d)
       NonstdData.SetValue(CType(1, RobotOM.IRobotBarSectionNonstdDataValue), REXSection.Parameters.Dimensions.t)
       '
       NonstdData = BarSectionData.CreateNonstd(1)
       NonstdData.SetValue(CType(0, RobotOM.IRobotBarSectionNonstdDataValue), REXSection.Parameters.DimensionsEnd.d)
       NonstdData.SetValue(CType(1, RobotOM.IRobotBarSectionNonstdDataValue), REXSection.Parameters.DimensionsEnd.t)
      End If
      ExportSectionParameters = True
     End If

    ' Type 14 has only a concrete branch, writing shape -105.
    Case CType(14, ESectionType)
     If REXSection.Material = CType(3, EMaterial) Then
      ' Shape -105 takes the raw values at the same indices the import reads.
      BarSectionData.ShapeType = CType(-105, RobotOM.IRobotBarSectionShapeType)
      BarSectionData.Concrete.SetValue(CType(0, RobotOM.IRobotBarSectionConcreteDataValue), REXSection.Parameters.Dimensions.h)
      BarSectionData.Concrete.SetValue(CType(1, RobotOM.IRobotBarSectionConcreteDataValue), REXSection.Parameters.Dimensions.b)
      BarSectionData.Concrete.SetValue(CType(2, RobotOM.IRobotBarSectionConcreteDataValue), REXSection.Parameters.Dimensions.h1)
      BarSectionData.Concrete.SetValue(CType(4, RobotOM.IRobotBarSectionConcreteDataValue), REXSection.Parameters.Dimensions.h2)
      BarSectionData.Concrete.SetValue(CType(3, RobotOM.IRobotBarSectionConcreteDataValue), REXSection.Parameters.Dimensions.l1)
      BarSectionData.Concrete.SetValue(CType(5, RobotOM.IRobotBarSectionConcreteDataValue), REXSection.Parameters.Dimensions.l2)
      ExportSectionParameters = True
     End If

    ' The cable branch is chosen by section type alone. Unlike import, it does not test kruhovy.
    Case CType(20, ESectionType)
     ' The cable branch checks no material and does not touch BarSectionData. Only the area goes
     ' to the cable data behind lbl.
     Dim CableData As RobotOM.RobotBarCableData = CType(lbl.Data, RobotOM.RobotBarCableData)
     ' Only the area moves to the cable data. If lbl.Data does not convert to RobotBarCableData,
     ' the CType above throws before this line runs.
     CableData.SectionAX = REXSection.Parameters.Characteristics.A
     ExportSectionParameters = True
   End Select
  End Function

 End Module
End Namespace
