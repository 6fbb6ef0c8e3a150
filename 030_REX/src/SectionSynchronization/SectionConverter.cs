/*
 * Converts timber member cross-sections between REX family section types and profile sections in
 * the SOLRADEX formwork model, in both directions. The constructor gets the profile section
 * service and its section editor, which the other methods share. ImportFamilySection and
 * AddArbitrarySection add sections to the model and return the model's section id.
 * LoadFamilySection reads a stored section back into a family type. GetSolradexSectionDimensions
 * and MatchesFamilyType convert and compare dimensions. Model dimensions and family (internal)
 * dimensions differ in units and, for T sections, in how height is measured, so every crossing
 * goes through the unit converter.
 */
using System.Collections.Generic;
using REX.ModelSynch.SolradexFrm.Main;
using REX.ModelSynch;
using REX.ContentGenerator.Families;
using REX.ContentGenerator.Converters;
using Autodesk.SOLRADEX.Root;
using Autodesk.SOLRADEX.Formwork;
using Autodesk.SOLRADEX.Common;
using Autodesk.SOLRADEX.Formwork.Objects;
using Autodesk.SOLRADEX.Formwork.Geometry;
using Autodesk.SOLRADEX.Formwork.Enums.Profile;
using Autodesk.SOLRADEX.Formwork.Enums;

namespace SectionSynchronization
{
	/// <summary>
	/// Služba zajiš»ující práci s profily dÜÛevûn»ch prvkŌ.
	/// Pomocà instance tÜÝdy <see cref="IRbcxDotService"/> získáme instanci této služby volanèm metody GetProfileSectionService.
	/// </summary>
	internal class SectionConverter
	{
		/// <summary>
		/// Conversion problems are recorded here as error codes rather than thrown, so callers see
		/// only a 0 section id or a fallback shape.
		/// </summary>
		private readonly REX.ModelSynch.SolradexFrm.Main.SolradexErrorStatus errorStatus;
		private readonly IRbctDotRcad solradex;
		private readonly IRbcxDotService formworkService;
		private readonly REXFamilyConverter familyConverter;
		private readonly UnitConverter unitConverter;

		// Frequently used references
		public readonly IRbcxDotProfileSectionService ProfileSectionService; 
		/// <summary>
		/// Shared by every LoadFamilySection call, which opens it on one section and closes it
		/// before building the result, so only one section is open through it at a time.
		/// </summary>
		private readonly IRbcxDotDbObjectEditor sectionEditor; 

		#region constructor

		/// <summary>
		/// Constructor
		/// </summary>
		public SectionConverter(
			REX.ModelSynch.SolradexFrm.Main.SolradexErrorStatus A_ES,
			IRbctDotRcad A_Solradex,
			REXFamilyConverter A_RexFC,
			UnitConverter A_UU
			)
		{
			errorStatus = A_ES;
			solradex = A_Solradex;
			familyConverter = A_RexFC;
			unitConverter = A_UU;

			// Each service is obtained from the previous one, so these three assignments must stay
			// in this order.
			formworkService = A_Solradex.GetFormworkService();
			ProfileSectionService = formworkService.GetProfileSectionService();
			sectionEditor = ProfileSectionService.GetSectionEditor();
		}

		#endregion

		/// <summary>
		/// Compares two numeric values with a tolerance of one thousandth.
		/// </summary>
		public bool AreClose(double first, double second)
		{
			// Absolute tolerance, applied after callers convert both values to internal units. A
			// difference of exactly 0.001 still counts as close, so 0.2 and 0.2005 match but 0.2
			// and 0.202 do not.
			double tolerance = 0.001;

			if (System.Math.Abs(first - second) > tolerance)
				return false;
			else
				return true;
		}

		/// <summary>
		/// Comparison of parametric profile RexFamilyTupe_Section to SOLRADEX Profile
		/// </summary>
		/// <returns>True of sections are equal</returns>
		public bool MatchesFamilyType(
			string name,
			SectionType sectionType,
			double width,
			double height,
			double webWidth,
			double flangeWidth,
			REXFamilyType_ParamSection familyType
			)
		{
			// A model section with no parametric type never matches, even if the names agree.
			if (sectionType == SectionType.None)
				return false;

			// Names must match exactly, with case, before any dimension is compared.
			if (name != familyType.TypeName)
				return false;

			REXSectionParamDescription parameters = familyType.Parameters;

			// Model values are converted to internal units before each comparison. Family types
			// not covered by these cases, and model types whose family type differs, fall through
			// to false.
			switch (sectionType)
			{
				case SectionType.Rectangular:
					if (
						parameters.SectionType == ESectionType.RHS &&
						AreClose(parameters.Dimensions.b, unitConverter.ToInternal(width)) &&
						AreClose(parameters.Dimensions.h, unitConverter.ToInternal(height))
						)
						return true;
					break;
				case SectionType.Circular:
					// A circular section's diameter is carried in the model's width value.
					if (
						parameters.SectionType == ESectionType.Phi &&
						AreClose(parameters.Dimensions.d, unitConverter.ToInternal(width))
						)
						return true;
					break;
				case SectionType.L:
					if (
						parameters.SectionType == ESectionType.L &&
						AreClose(parameters.Dimensions.b, unitConverter.ToInternal(width)) &&
						AreClose(parameters.Dimensions.h, unitConverter.ToInternal(height)) &&
						AreClose(parameters.Dimensions.tw, unitConverter.ToInternal(webWidth)) &&
						AreClose(parameters.Dimensions.tf, unitConverter.ToInternal(flangeWidth))
						)
						return true;
					break;
				case SectionType.T:
					// The family h excludes the flange, while the model height is the full T
					// height, so h + tf is compared. For example, family h 0.2 and tf 0.05 match a
					// model height that converts to 0.25.
					if (
						parameters.SectionType == ESectionType.T &&
						AreClose(parameters.Dimensions.b, unitConverter.ToInternal(width)) &&
						AreClose(parameters.Dimensions.h + parameters.Dimensions.tf, unitConverter.ToInternal(height)) &&
						AreClose(parameters.Dimensions.tw, unitConverter.ToInternal(webWidth)) &&
						AreClose(parameters.Dimensions.tf, unitConverter.ToInternal(flangeWidth))
						)
						return true;
					break;
			}
			return false;
		}


		/// <summary>
		/// Accepts parametrized and arbitrary sections.
		/// </summary>
		public int ImportFamilySection(REXFamilyType_Section familySection, out double offsetY, out double offsetZ)
		{
			// Temporary values
			offsetY = 0;
			// Both offsets stay zero unless a parametric section is added and its dimensions are
			// present.
			offsetZ = 0;

			string typeName = familySection.TypeName;
			ECategoryType category = familySection.CategoryType;

			if (category == ECategoryType.FamParamSection) // Parametrized
			{
				// The category check above is what makes this cast expected to hold.
				REXFamilyType_ParamSection paramSection = (REXFamilyType_ParamSection)familySection;

				string sectionName = typeName;
				ProfileSectionParametric profileSection = CreateProfileSection(paramSection.Parameters);

				if (profileSection != null)
				{
					// The name is set after creation because CreateProfileSection does not name
					// the section, including its arbitrary contour fallback.
					profileSection.Name = sectionName;
					int sectionId = ProfileSectionService.AddSection(profileSection);
					// A returned id of 0 is treated as the section not being added; that 0 is
					// passed back to the caller with zero offsets.
					if (sectionId != 0) // New section up and running
					{
						if (paramSection.Parameters.Dimensions != null)
						{
							REXSectionParamDimensions dimensions = paramSection.Parameters.Dimensions;
							double totalWidth = dimensions.vy + dimensions.vpy; // total width
							double totalHeight = dimensions.vz + dimensions.vpz; // total height

							// The offset is the distance from the section's mid-extent to the
							// vpy/vpz reference. For example, vy 0.15 and vpy 0.05 give a total of
							// 0.2 and an offset of 0.05 - 0.1 = -0.05 in internal units, before
							// conversion back.
							offsetY = unitConverter.FromInternal(dimensions.vpy - (totalWidth / 2));
							offsetZ = unitConverter.FromInternal(dimensions.vpz - (totalHeight / 2));

						}
					}
					return sectionId;
				}
				else
					return 0;
			} 
			else if (category == ECategoryType.FamSection) // Arbitrary
			{
				// Arbitrary (contour) family sections are not imported by this method; they are
				// only reported.
				errorStatus.AddError(SolradexErrorStatus.ErrorCodes.SolradexModelDoNotSupportThisKindOfElement);
				return 0;
			}
			else
			{
				errorStatus.AddError(SolradexErrorStatus.ErrorCodes.UnreachablePartOfCode);
				return 0;
			}
		}

		/// <summary>
		/// Converts each 3D point to 2D in list order, so the order of the input points is the
		/// order of the model contour. Returns the id given by AddSection.
		/// </summary>
		public int AddArbitrarySection(string name, List<REX.Common.Geometry.REXxyz> points)
		{
			List<RbctDotPoint2d> points2d = new List<RbctDotPoint2d>();
			foreach (REX.Common.Geometry.REXxyz point in points)
				points2d.Add(unitConverter.XyzToPoint2d(point));

			ProfileSectionArbitrary section = new ProfileSectionArbitrary();
			section.Name = name;
			section.Section = new ComposedSection(points2d);

			int sectionId = ProfileSectionService.AddSection(section);

			return sectionId;
		}


		/// <summary>
		/// Creates a family type section from a predefined solradex section (identified by its id at Solradex model)
		/// </summary>
		/// <param name="sectionId">Section Id</param>
		/// <param name="elementType">Element type</param>
		public REXFamilyType_Section LoadFamilySection(int sectionId, EElementType elementType)
		{
			string name = null, path = null;

			SectionType sectionType = SectionType.None;
			double width = 0;
			double height = 0;
			double webWidth = 0;
			double flangeWidth = 0;

			// Open the section
			sectionEditor.Open(sectionId, false);
			IRbcxDotData data = sectionEditor.GetData();
			IRbcxDotAttribute attribute = null;
			bool success = true;

			attribute = data.GetAttribute(eRBCX_ATT.eFwfmAttSectProf);
			success &= attribute.GetStringValue(eRBCX_PAR.eFwfmParNameSection, ref name, -1);	// Name

			// Section type. We have to read data depending to section type
			attribute = data.GetAttribute(eRBCX_ATT.eFwfmAttSectDimensions);
			// The type is read as an integer and cast to SectionType, so it must be pre-set as an
			// integer.
			int typeValue = (int)sectionType;
			success &= attribute.GetLongValue(eRBCX_PAR.eFwfmParTypeSection, ref typeValue, -1);	// Type
			sectionType = (SectionType)typeValue;
			// Only parametric model sections store the four dimension values. The others carry a
			// database pathname instead.
			if (sectionType != SectionType.None)
			{
				success &= attribute.GetDoubleValue(eRBCX_PAR.eFwfmParWidth, ref width, -1);				// b in mm
				success &= attribute.GetDoubleValue(eRBCX_PAR.eFwfmParHeight, ref height, -1);				// h in mm
				success &= attribute.GetDoubleValue(eRBCX_PAR.eFwfmParWidthWeb, ref webWidth, -1);		// tw in mm
				success &= attribute.GetDoubleValue(eRBCX_PAR.eFwfmParWidthFlange, ref flangeWidth, -1);		// tf in mm
				path = "";
			}
			else
			{
				// For input data no section, the type is a pathname of the Rexdb database
				attribute = data.GetAttribute(eRBCX_ATT.eFwfmAttSectProf);
				success &= attribute.GetStringValue(eRBCX_PAR.eFwfmParFilename, ref path, -1);			// PathName
			}
			
			// Closed before the family type is built, so nothing below touches the editor.
			sectionEditor.Close();

			REXFamilyType_Section result = null;
			if (sectionType != SectionType.None) // Parametrized
			{
				EMaterial material = EMaterial.None;
				// All four parametric shapes map to timber. Any other type value leaves
				// EMaterial.None for the template lookup.
				switch (sectionType)			// Translation from section type to 'RexFamily' material enum
				{
					case SectionType.Rectangular:
					case SectionType.Circular:
					case SectionType.L:
					case SectionType.T:
						material = EMaterial.Timber;
						break;
				}

				// The template is requested with the parametric category, which is what the cast
				// relies on.
				REXFamilyType_ParamSection familyType = (REXFamilyType_ParamSection)familyConverter.GetFamilyTemplate(elementType, material, ECategoryType.FamParamSection);
				familyType.TypeName = name;

				REXSectionParamDescription parameters = familyType.Parameters;
				parameters.Tapered = false; // This is always true for timber sections
				switch (sectionType)
				{
					case SectionType.Rectangular:
						parameters.SectionType = ESectionType.RHS;
						// Rectangular and circular sections get their axes and characteristics
						// computed in one call. The L and T cases instead set the centroid-related
						// vy and vz themselves before calling CalculateCharacteristics.
						parameters.Dimensions.b = unitConverter.ToInternal(width);
						parameters.Dimensions.h = unitConverter.ToInternal(height);
						parameters.CalculataMainAxisAndCharacteristics();
						break;
					case SectionType.Circular:
						parameters.SectionType = ESectionType.Phi;
						parameters.Dimensions.d = unitConverter.ToInternal(width); 
						parameters.CalculataMainAxisAndCharacteristics();
						break;
					case SectionType.L:
						parameters.SectionType = ESectionType.L;
						parameters.Dimensions.b = unitConverter.ToInternal(width);						
						parameters.Dimensions.h = unitConverter.ToInternal(height);
						parameters.Dimensions.tw = unitConverter.ToInternal(webWidth);
						parameters.Dimensions.tf = unitConverter.ToInternal(flangeWidth);
						parameters.Dimensions.vy = parameters.Dimensions.b / 2;
						parameters.Dimensions.vz = parameters.Dimensions.h / 2;
						parameters.CalculateCharacteristics();
						break;
					case SectionType.T:
						parameters.SectionType = ESectionType.T;
						parameters.Dimensions.b = unitConverter.ToInternal(width);
						// The model stores the full T height, so the flange thickness is removed
						// to get the family h; GetSolradexSectionDimensions and CreateProfileSection
						// add tf back, keeping the round trip consistent.
						parameters.Dimensions.h = unitConverter.ToInternal(height - flangeWidth);
						parameters.Dimensions.tw = unitConverter.ToInternal(webWidth);
						parameters.Dimensions.tf = unitConverter.ToInternal(flangeWidth);
						parameters.Dimensions.vy = parameters.Dimensions.b / 2;
						parameters.Dimensions.vz = unitConverter.ToInternal(height) / 2;
						parameters.CalculateCharacteristics();
						break;
				}
				result = familyType;
			}
			else
			{
				REX.ContentGenerator.Families.REXSectionDBDescription dbDescription = new REX.ContentGenerator.Families.REXSectionDBDescription("Rcatpro");
				dbDescription.Directory = path;
				dbDescription.Description.NAME = name;
			}
			return result;
		}

		/// <summary>
		/// Inverse of the dimension mapping in LoadFamilySection. It returns false for any family
		/// section type other than RHS, Phi, L or T, leaving sectionType None and all dimensions 0.
		/// </summary>
		public bool GetSolradexSectionDimensions(
			REXSectionParamDescription description,
			out SectionType sectionType,
			out double width,
			out double height,
			out double webWidth,
			out double flangeWidth)
		{
			REXSectionParamDescription parameters = description;

			sectionType = SectionType.None;
			width = 0;
			height = 0;
			webWidth = 0;
			flangeWidth = 0;

			switch (description.SectionType)
			{
				case ESectionType.RHS:
					sectionType = SectionType.Rectangular;
					width = unitConverter.FromInternal(parameters.Dimensions.b);
					height = unitConverter.FromInternal(parameters.Dimensions.h);
					break;
				case ESectionType.Phi:
					sectionType = SectionType.Circular;
					width = unitConverter.FromInternal(parameters.Dimensions.d);
					break;
				case ESectionType.L:
					sectionType = SectionType.L;
					width = unitConverter.FromInternal(parameters.Dimensions.b);
					height = unitConverter.FromInternal(parameters.Dimensions.h);
					webWidth = unitConverter.FromInternal(parameters.Dimensions.tw);
					flangeWidth = unitConverter.FromInternal(parameters.Dimensions.tf);
					break;
				case ESectionType.T:
					sectionType = SectionType.T;
					width = unitConverter.FromInternal(parameters.Dimensions.b);
					// The flange is added back so the caller gets the full T height, as the model
					// stores it.
					height = unitConverter.FromInternal(parameters.Dimensions.h + parameters.Dimensions.tf);
					webWidth = unitConverter.FromInternal(parameters.Dimensions.tw);
					flangeWidth = unitConverter.FromInternal(parameters.Dimensions.tf);
					break;
				default:
					return false;
			}
			return true;
		}

		/// <summary>
		/// Builds a model profile in work units. RHS, Phi, L and T map to matching parametric
		/// shapes; every other type, Ell included, becomes an arbitrary contour section and records
		/// a lossy-conversion error. Every path shown here returns an object.
		/// </summary>
		public ProfileSectionParametric CreateProfileSection(REXSectionParamDescription description)
		{
			REXSectionParamDescription parameters = description;

			switch (description.SectionType)
			{
				case ESectionType.RHS:
					ProfileSectionRectangular rectangular = new ProfileSectionRectangular();
					rectangular.B = unitConverter.InternalToWorkUnits(parameters.Dimensions.b);
					rectangular.H = unitConverter.InternalToWorkUnits(parameters.Dimensions.h);
					return rectangular;
				case ESectionType.Phi:
					ProfileSectionRound round = new ProfileSectionRound();
					round.D = unitConverter.InternalToWorkUnits(parameters.Dimensions.d);
					return round;
				case ESectionType.L:
					ProfileSectionL sectionL = new ProfileSectionL();
					sectionL.B = unitConverter.InternalToWorkUnits(parameters.Dimensions.b);
					sectionL.H = unitConverter.InternalToWorkUnits(parameters.Dimensions.h);
					// On L and T profiles the lowercase b and h hold the web and flange
					// thicknesses, not a second width and height.
					sectionL.b = unitConverter.InternalToWorkUnits(parameters.Dimensions.tw);
					sectionL.h = unitConverter.InternalToWorkUnits(parameters.Dimensions.tf);
					return sectionL;
				case ESectionType.T:
					ProfileSectionT sectionT = new ProfileSectionT();
					sectionT.B = unitConverter.InternalToWorkUnits(parameters.Dimensions.b);
					// The model H is the full height, so the flange thickness is added to the
					// family h, as in GetSolradexSectionDimensions.
					sectionT.H = unitConverter.InternalToWorkUnits(parameters.Dimensions.h + parameters.Dimensions.tf);
					sectionT.b = unitConverter.InternalToWorkUnits(parameters.Dimensions.tw);
					sectionT.h = unitConverter.InternalToWorkUnits(parameters.Dimensions.tf);
					return sectionT;
				case ESectionType.Ell:
				default:
					break;
			}

			// We cannot process the family under basic dimensions so we will try to create an aribtrary section from section contour
			errorStatus.AddError(SolradexErrorStatus.ErrorCodes.LossyConvertionFromRefModelToSolradex);

			List<REX.Common.Geometry.REXxyz> points = new List<REX.Common.Geometry.REXxyz>();

			// Arbitrary section from contour
			REX.ContentGenerator.Geometry.Contour_Section contour = new REX.ContentGenerator.Geometry.Contour_Section(description, true);
			// Points from every contour part are joined in order into one list. The composed
			// section therefore receives a single point sequence built from all parts.
			foreach (REX.ContentGenerator.Geometry.ContourCont contourPart in contour.Shape)
			{
				List<REX.Common.Geometry.REXxyz> partPoints = contourPart.GetPointList(true);
				points.AddRange(partPoints);
			}

			List<RbctDotPoint2d> points2d = new List<RbctDotPoint2d>();
			foreach (REX.Common.Geometry.REXxyz point in points)
				points2d.Add(unitConverter.XyzToPoint2d(point));

			// The section gets no name here. ImportFamilySection sets it after this method
			// returns.
			ProfileSectionArbitrary arbitrary = new ProfileSectionArbitrary();
			arbitrary.Section = new ComposedSection(points2d);

			return arbitrary;
		}
	}
}
