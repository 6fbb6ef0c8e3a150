' Classifies the cross-section of a Revit beam or column into shape flags and dimensions. Each
' Analyze method gets a REXElement through its material-specific getter, records whether it is a
' beam or a column, and maps the section type onto one shape flag and up to four dimensions.
' Unrecognised types with a positive width become a substitute rectangle. The Boolean result says
' whether the element was usable, and callers then read the results through the read-only
' properties.
Imports REX.Common
Imports REX.Geometry
Imports REX.Common.Geometry
Imports REX.Common.Revit.Geometry

Namespace REX.DRevit2Robot
Partial Public Class clSectionProfileAnalyzer
	' Output data
	Private mbBeam As Boolean = False
	''' <summary>
	''' The Analyze methods only set flags to True and overwrite dimensions, never clearing them. An
	''' instance reused for a second element therefore keeps flags from the first, and DimH of a
	''' round section keeps its previous value, which is 0 on a new instance.
	''' </summary>
	Private mbColumn As Boolean = False
	Private mbShapeRect As Boolean = False
	Private mbShapeDRect As Boolean = False
	Private mbShapeRound As Boolean = False
	Private mbShapeL As Boolean = False
	Private mbShapeI As Boolean = False
	Private mbShapeC As Boolean = False
	Private mbShapeT As Boolean = False
	Private mbShapeInvT As Boolean = False
	''' <summary>
	''' mdbDimB and mdbDimH hold the main width and height, and mdbDimBf and mdbDimHf hold flange or
	''' web values; which measure each one holds depends on the shape case below.
	''' </summary>
	Private mdbDimB As Double = 0
	Private mdbDimH As Double = 0
	Private mdbDimBf As Double = 0
	Private mdbDimHf As Double = 0
	Private mbSubstitutedByRect As Boolean = False
	''' <summary>
	''' Returns False when no REXElement can be built, when the element is neither a beam nor a
	''' column, or when an unrecognised section has no positive b; otherwise it returns True with
	''' flags and dimensions set.
	''' </summary>
	Public Function AnalyzeConcrete(Element As Autodesk.Revit.DB.Element) As Boolean
		AnalyzeConcrete = True

		' Is element's category supported ?
		Dim RsElement As Global.REX.Common.Revit.Geometry.REXElement = getConcreteRexElement(Element)
		If Not RsElement Is Nothing Then
			Select Case RsElement.typeElement
				Case REXElementType.BEAM
					mbBeam = True
				Case REXElementType.COLUMN
					mbColumn = True
				Case Else
					' Element's category is not supported
					AnalyzeConcrete = False
			End Select
		Else
			' It was not possible to extract REXElement from input Element
			AnalyzeConcrete = False
		End If

		' The section is read only for supported elements, since RsElement may be Nothing
		' otherwise.
		If AnalyzeConcrete Then
			' Analyze section parameters of supported element
			Select Case RsElement.sectionBase.type
				Case REXSectionType.rectangular
					mbShapeRect = True
					mdbDimB = RsElement.sectionBase.Dimens.b
					mdbDimH = RsElement.sectionBase.Dimens.h
				Case REXSectionType.round
					mbShapeRound = True
					' Round sections store the diameter in DimB, so rad 0.25 gives 0.5, and leave
					' DimH untouched.
					mdbDimB = 2 * RsElement.sectionBase.Dimens.rad
				Case REXSectionType.L
					mbShapeL = True
					' For L, DimB is the web thickness, while DimBf and DimHf take the larger of
					' the two flange widths and thicknesses, so bf 0.3 and bf2 0.2 give DimBf 0.3.
					mdbDimB = RsElement.sectionBase.Dimens.tw
					mdbDimH = RsElement.sectionBase.Dimens.h
					mdbDimBf = RsElement.sectionBase.Dimens.bf
					If mdbDimBf < RsElement.sectionBase.Dimens.bf2 Then mdbDimBf = RsElement.sectionBase.Dimens.bf2
					mdbDimHf = RsElement.sectionBase.Dimens.tf
					If mdbDimHf < RsElement.sectionBase.Dimens.tf2 Then mdbDimHf = RsElement.sectionBase.Dimens.tf2
				Case REXSectionType.I
					mbShapeI = True
					' For I, DimB takes the larger flange width and DimBf the web thickness,
					' unlike L and T, while DimHf still takes the larger flange thickness.
					mdbDimBf = RsElement.sectionBase.Dimens.tw
					mdbDimH = RsElement.sectionBase.Dimens.h
					mdbDimB = RsElement.sectionBase.Dimens.bf
					If mdbDimB < RsElement.sectionBase.Dimens.bf2 Then mdbDimB = RsElement.sectionBase.Dimens.bf2
					mdbDimHf = RsElement.sectionBase.Dimens.tf
					If mdbDimHf < RsElement.sectionBase.Dimens.tf2 Then mdbDimHf = RsElement.sectionBase.Dimens.tf2
				Case REXSectionType.T, REXSectionType.T_invert
					' Both T enum values are resolved only by the turned flag: turned sets
					' isShapeT and otherwise isInvertedT is set, whichever enum value the section
					' reports.
					If RsElement.sectionBase.turned Then
						mbShapeT = True
					Else
						mbShapeInvT = True
					End If
					mdbDimB = RsElement.sectionBase.Dimens.tw
					mdbDimH = RsElement.sectionBase.Dimens.h
					mdbDimBf = RsElement.sectionBase.Dimens.bf
					If mdbDimBf < RsElement.sectionBase.Dimens.bf2 Then mdbDimBf = RsElement.sectionBase.Dimens.bf2
					mdbDimHf = RsElement.sectionBase.Dimens.tf
					If mdbDimHf < RsElement.sectionBase.Dimens.tf2 Then mdbDimHf = RsElement.sectionBase.Dimens.tf2
				Case Else
					' Other section types become a substitute rectangle when b is positive,
					' flagged by isSubstitute, so b 0.4 with h 0 gives a 0.4 by 0.4 rectangle. A
					' non-positive b makes the method return False even though the beam or column
					' flag is already set.
					If RsElement.sectionBase.Dimens.b > 0 Then
						mbShapeRect = True
						mbSubstitutedByRect = True
						mdbDimB = RsElement.sectionBase.Dimens.b
						mdbDimH = RsElement.sectionBase.Dimens.h
						' If circle/oval- substituted by rectangular beam
						If mdbDimH = 0 Then mdbDimH = mdbDimB
					Else
						AnalyzeConcrete = False
					End If
			End Select
		End If
	End Function
	Public Function AnalyzeSteel(Element As Autodesk.Revit.DB.Element) As Boolean
		AnalyzeSteel = True

		' Is element's category supported ?
		Dim RsElement As Global.REX.Common.Revit.Geometry.REXElement = getSteelRexElement(Element)
		If Not RsElement Is Nothing Then
			Select Case RsElement.typeElement
				Case REXElementType.BEAM
					mbBeam = True
				Case REXElementType.COLUMN
					mbColumn = True
				Case Else
					' Element's category is not supported
					AnalyzeSteel = False
			End Select
		Else
			' It was not possible to extract REXElement from input Element
			AnalyzeSteel = False
		End If

		If AnalyzeSteel Then
			' Analyze section parameters of supported element
			Select Case RsElement.sectionBase.type
				Case REXSectionType.rectangular
					mbShapeRect = True
					mdbDimB = RsElement.sectionBase.Dimens.b
					mdbDimH = RsElement.sectionBase.Dimens.h
				Case REXSectionType.round
					mbShapeRound = True
					mdbDimB = 2 * RsElement.sectionBase.Dimens.rad
				Case REXSectionType.I
					mbShapeI = True
					mdbDimBf = RsElement.sectionBase.Dimens.tw
					mdbDimH = RsElement.sectionBase.Dimens.h
					mdbDimB = RsElement.sectionBase.Dimens.bf
					If mdbDimB < RsElement.sectionBase.Dimens.bf2 Then mdbDimB = RsElement.sectionBase.Dimens.bf2
					mdbDimHf = RsElement.sectionBase.Dimens.tf
					If mdbDimHf < RsElement.sectionBase.Dimens.tf2 Then mdbDimHf = RsElement.sectionBase.Dimens.tf2
				' C uses the same dimension roles as I: DimB holds the larger flange width and
				' DimBf the web thickness.
				Case REXSectionType.C
					mbShapeC = True
					mdbDimBf = RsElement.sectionBase.Dimens.tw
					mdbDimH = RsElement.sectionBase.Dimens.h
					mdbDimB = RsElement.sectionBase.Dimens.bf
					If mdbDimB < RsElement.sectionBase.Dimens.bf2 Then mdbDimB = RsElement.sectionBase.Dimens.bf2
					mdbDimHf = RsElement.sectionBase.Dimens.tf
					If mdbDimHf < RsElement.sectionBase.Dimens.tf2 Then mdbDimHf = RsElement.sectionBase.Dimens.tf2
				Case Else
					If RsElement.sectionBase.Dimens.b > 0 Then
						mbShapeRect = True
						mbSubstitutedByRect = True
						mdbDimB = RsElement.sectionBase.Dimens.b
						mdbDimH = RsElement.sectionBase.Dimens.h
						' If circle/oval- substituted by rectangular beam
						If mdbDimH = 0 Then mdbDimH = mdbDimB
					Else
						AnalyzeSteel = False
					End If
			End Select
		End If
	End Function
	''' <summary>
	''' Wood supports only rectangle and round directly; every other section type becomes a
	''' substitute rectangle when b is positive and is rejected otherwise.
	''' </summary>
	Public Function AnalyzeWood(Element As Autodesk.Revit.DB.Element) As Boolean
		AnalyzeWood = True

		' Is element's category supported ?
		Dim RsElement As Global.REX.Common.Revit.Geometry.REXElement = getWoodRexElement(Element)
		If Not RsElement Is Nothing Then
			Select Case RsElement.typeElement
				Case REXElementType.BEAM
					mbBeam = True
				Case REXElementType.COLUMN
					mbColumn = True
				Case Else
					' Element's category is not supported
					AnalyzeWood = False
			End Select
		Else
			' It was not possible to extract REXElement from input Element
			AnalyzeWood = False
		End If

		If AnalyzeWood Then
			' Analyze section parameters of supported element
			Select Case RsElement.sectionBase.type
				Case REXSectionType.rectangular
					mbShapeRect = True
					mdbDimB = RsElement.sectionBase.Dimens.b
					mdbDimH = RsElement.sectionBase.Dimens.h
				Case REXSectionType.round
					mbShapeRound = True
					mdbDimB = 2 * RsElement.sectionBase.Dimens.rad
				Case Else
					If RsElement.sectionBase.Dimens.b > 0 Then
						mbShapeRect = True
						mbSubstitutedByRect = True
						mdbDimB = RsElement.sectionBase.Dimens.b
						mdbDimH = RsElement.sectionBase.Dimens.h
						' If circle/oval- substituted by rectangular beam
						If mdbDimH = 0 Then mdbDimH = mdbDimB
					Else
						AnalyzeWood = False
					End If
			End Select
		End If
	End Function

	' Properties
	ReadOnly Property isBeam() As Boolean
		Get
			' The properties expose the state left by the Analyze calls made so far, so read them
			' after calling one.
			isBeam = mbBeam
		End Get
	End Property
	ReadOnly Property isColumn() As Boolean
		Get
			isColumn = mbColumn
		End Get
	End Property
	ReadOnly Property isShapeRect() As Boolean
		Get
			isShapeRect = mbShapeRect
		End Get
	End Property
	ReadOnly Property isShapeDRect() As Boolean
		Get
			isShapeDRect = mbShapeDRect
		End Get
	End Property
	ReadOnly Property isShapeRound() As Boolean
		Get
			isShapeRound = mbShapeRound
		End Get
	End Property
	ReadOnly Property isShapeL() As Boolean
		Get
			isShapeL = mbShapeL
		End Get
	End Property
	ReadOnly Property isShapeI() As Boolean
		Get
			isShapeI = mbShapeI
		End Get
	End Property
	ReadOnly Property isShapeC() As Boolean
		Get
			isShapeC = mbShapeC
		End Get
	End Property
	ReadOnly Property isShapeT() As Boolean
		Get
			isShapeT = mbShapeT
		End Get
	End Property
	ReadOnly Property isInvertedT() As Boolean
		Get
			isInvertedT = mbShapeInvT
		End Get
	End Property
	ReadOnly Property isSubstitute() As Boolean
		Get
			isSubstitute = mbSubstitutedByRect
		End Get
	End Property
	ReadOnly Property DimB() As Double
		Get
			DimB = mdbDimB
		End Get
	End Property
	ReadOnly Property DimH() As Double
		Get
			DimH = mdbDimH
		End Get
	End Property
	ReadOnly Property DimBf() As Double
		Get
			DimBf = mdbDimBf
		End Get
	End Property
	ReadOnly Property DimHf() As Double
		Get
			DimHf = mdbDimHf
		End Get
	End Property

	Private Function getConnectionSidePosition(ByVal crvarr As Autodesk.Revit.DB.CurveArray)
		Dim orientation As Object = False

		getConnectionSidePosition = orientation
	End Function
End Class
End Namespace
