/*
 * Builds a steel column base connection for one selected Revit column and keeps the connection's
 * stored parameters, default data and generated solids in step. The constructor takes the command
 * data, the current selection and the catalogs. InitializeConnection then calls AnalyzeSelection,
 * which picks the column and any connection instance and loads their stored parameters. Next come
 * SetColumn, AnalyzeColumnGeometry and ReadColumnSection, and InitializeData fills in defaults or
 * repairs materials. Every LoadFromHost call is preceded by setting PartKind and SerializeContext,
 * and fields such as ExtensionIndex and ColumnCount are read from the shared connection right
 * after loading. DeleteConnectionElements reverses the link: it deletes connection instances and
 * then updates or clears what their host columns store.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using System.Windows.Forms;

using REX.API.Steel;

using Autodesk.Revit.DB;
using Autodesk.Revit.DB.Structure;
using Autodesk.Revit.UI;

using REX.Common;
using REX.Common.Geometry;
using REX.Common.Parameters;
using REX.Common.Revit.Geometry;
using REX.Common.Revit.Steel.Connections;
using REX.Common.Steel.Connections;

using REX.DSteelConnColumnB;
using REX.DSteelConnColumnB.Resources.Strings;
using RG=REX.ContentGenerator;

using CatalogLoading;
using ColumnBaseJoint;
using ConnectionBase;
using SteelConnections;

namespace ColumnBasePlate
{
    internal partial class ColumnBasePlateFactory : REXConnectionBaseFactory<Data, ColumnBaseExtension>
    {
		/// <summary>
		/// Placeholder used as the only entry of a material list when the catalog has no steel or
		/// concrete names. It also replaces a stored column material the catalog cannot find, and
		/// SetMaterial writes it with SetValueString when a part's material is not in the catalog.
		/// </summary>
		private const string None = "<By Category>";

        // Revit native data
        Autodesk.Revit.DB.ElementSet selset;

		/// <summary>
		/// Active document captured once in the constructor and used for lookups by id and for the
		/// collector. Some methods fetch the document again through cmndData instead.
		/// </summary>
		private Autodesk.Revit.DB.Document dc;
		/// <summary>
		/// Can be replaced later through SetApplication, but analyzer and dc keep whatever was
		/// built from the instance given at construction.
		/// </summary>
		private ExternalCommandData cmndData;
		/// <summary>
		/// Geometry helper built from the command data. It does the coordinate transforms, finds
		/// the centre line and face, and sets the connection's local coordinate system.
		/// </summary>
		private RexRevitConnectionAnalyzer analyzer;
		/// <summary>
		/// Connection state shared by nearly every method. InitializeConnection and Reset replace
		/// it, and the other methods assume one of them has run so that it is not null.
		/// </summary>
		private SteelColumnConnection connection;
		/// <summary>
		/// Catalog loader reached only through GetSettings and SetSettings. Its lists of steel,
		/// concrete, bolt, bolt class, section and tube section entries feed the Data option
		/// arrays.
		/// </summary>
		private SteelCatalogLoader settings;
		/// <summary>
		/// Factor returned by Units.Interface for one section-dimension unit. Section sizes are
		/// divided by it when copied into Data, and every solid is recalculated with it before use.
		/// </summary>
		private double unitScale = 1.0;

        /// <summary>
        /// Order matters here: cmndData must be set first because the analyzer, the selection and
        /// the document all come from it. The loader must be stored before LoadCatalogs, because
        /// GetSettings only returns the field.
        /// </summary>
        public ColumnBasePlateFactory(REXExtension Extension) : base(Extension)
        {
			this.cmndData = Extension.Revit.CommandData();
			this.analyzer = new RexRevitConnectionAnalyzer(cmndData);
            // The selection is taken once, here; later changes only arrive through SetSelection,
            // which rebuilds selset.
            UIDocument a = new UIDocument(cmndData.Application.ActiveUIDocument.Document);
			this.selset = a.Selection.Elements;
			this.dc = cmndData.Application.ActiveUIDocument.Document;
			this.SetSettings(new SteelCatalogLoader(this.cmndData, ((REXExtension)base.ThisMainExtension).Preferences.PreferencesBase2.RegionalSettings));
			this.GetSettings().LoadCatalogs();
			// Converts the value 1.0 as a section dimension for output, so the result is the scale
			// between stored lengths and interface lengths.
			this.unitScale = base.ThisExtension.Units.Interface(1.0, REXUnits.EnumUnits.SectionDimension, Autodesk.REX.Common.REXInterfaceType.Output);
		}

		internal SteelCatalogLoader GetSettings()
		{
			return this.settings;
		}

		private void SetSettings(SteelCatalogLoader value)
		{
			this.settings = value;
		}

		/// <summary>
		/// Returns null when the catalog has no section of that name. Otherwise it builds the
		/// contour from the catalog's dimensions and shape type.
		/// </summary>
		public RG.Geometry.Contour_Section GetSectionContour(string sectionName)
		{
			RG.Families.REXFamilyType_DBSection section = this.GetSettings().GetSection(sectionName);
			return section == null ? null : new RG.Geometry.Contour_Section(section.Parameters.Dimensions, section.Parameters.Description.SHAPE_TYPE);
		}

		/// <summary>
		/// Always starts from a fresh connection. In an API context nothing else happens, and under
		/// the USER_CONTENT run context the method also returns before any analysis, leaving the
		/// new connection empty. A ConnectionException is turned into a message box, a recorded
		/// error and a suppressed errors dialog. Any other exception type passes on to the caller.
		/// </summary>
		public void InitializeConnection()
		{
			try
			{
				this.connection = new SteelColumnConnection(base.ThisMainExtension);
				if (!base.IsAPIContext())
				{
					if (((REXExtension)base.ThisMainExtension).ExtensionContext.Control.StandardRunContext == REXExtensionContext.REXStandardRunContext.USER_CONTENT)
					{
						return;
					}
					this.AnalyzeSelection();
					this.InitializeData();
				}
			}
			catch (ConnectionException ex)
			{
				MessageBox.Show(((REXExtension)base.ThisMainExtension).GetWindowForParent(), ex.Message, Texts.RexModuleDescription());
				((REXExtension)base.ThisMainExtension).System.SystemBase.Errors.AddError("", "error", null);
				((REXExtension)base.ThisMainExtension).ExtensionContext.Control.ShowErrorsDialog = false;
			}
		}

		/// <summary>
		/// Sorts the selection into columns (list) and instances of category id -2009030 (list2). A
		/// single such instance, when its stored parameters load, decides the column through its
		/// stored ExtensionIndex. Otherwise exactly one selected column is required. After that,
		/// the column's own stored parameters are read, and they can point back to a connection
		/// instance through ColumnCount.
		/// </summary>
		private void AnalyzeSelection()
		{
			List<FamilyInstance> list = new List<FamilyInstance>();
			List<FamilyInstance> list2 = new List<FamilyInstance>();
			// Cleared first so that a connection instance left from an earlier analysis is not
			// carried over when this selection has none.
			this.connection.HostInstance = null;
			foreach (Element element in this.selset)
			{
				FamilyInstance familyInstance = element as FamilyInstance;
				if (familyInstance != null)
				{
					// The category test comes before the structural type test, so an instance of
					// this category is never counted as a column, whatever its structural type.
					if (familyInstance.Category.Id.IntegerValue == -2009030)
					{
						list2.Add(familyInstance);
					}
					else
					{
						if (familyInstance.StructuralType == StructuralType.Column)
						{
							list.Add(familyInstance);
						}
					}
				}
			}
			// Two or more connection instances are rejected before any parameters are loaded.
			if (list2.Count > 1)
			{
				throw new ConnectionException(Texts.RvtErrorMoreThan1ConnSelected());
			}
			// IsModified must start false and the connection must be attached as
			// AdditionalParameters before the first LoadFromHost call, because the checks below
			// read what that call leaves in the connection.
			this.connection.IsModified = false;
			base.ThisMainExtension.ThisData.AdditionalParameters = this.connection;
			if (1 == list2.Count)
			{
				this.connection.PartKind = SteelColumnConnection.ConnectionPartKind.Extension;
				base.ThisMainExtension.ThisData.SerializeContext = Data.ESerializeContext.CONNECTION;
				if (((REXParametersControl2<Autodesk.Revit.ApplicationServices.Application, Element>)base.ThisExtension.Revit.Parameters).LoadFromHost(list2[0]))
				{
					connection.IsModified = true;
					// Any columns selected by the user are dropped, and the single column becomes
					// the one whose id the connection instance stored. Selecting a column together
					// with its connection instance therefore does not trip the
					// more-than-one-column check.
					list.Clear();
					ElementId hostId = new ElementId(connection.ExtensionIndex);
					Element element2 = dc.get_Element(hostId);
					FamilyInstance familyInstance2 = element2 as FamilyInstance;
					if (familyInstance2 == null)
					{
						// The stored id no longer resolves to a family instance, for example
						// because that column was deleted.
						throw new ConnectionException(Texts.RvtErrorSerializedElementsNotFound());
					}
					list.Add(familyInstance2);
					this.connection.HostInstance = list2[0];
				}
			}
			int count;
			// Exactly one column must remain: more than one and none are both reported as separate
			// errors.
			if ((count = list.Count) > 1)
			{
				throw new ConnectionException(Texts.RvtErrorMoreThen1ColumnSelected());
			}
			if (count < 1)
			{
				throw new ConnectionException(Texts.RvtErrorElementsNotFound());
			}
			// SetColumn also overwrites ExtensionIndex with this column's id, so anything loaded
			// before that into ExtensionIndex is replaced here.
			this.SetColumn(list[0]);
			this.connection.PartKind = SteelColumnConnection.ConnectionPartKind.Column;
			base.ThisMainExtension.ThisData.SerializeContext = Data.ESerializeContext.ADDITIONAL;
			// Reads the column's own stored data in the ADDITIONAL context. The flag is true when
			// the column carries such data.
			bool flag = ((REXParametersControl2<Autodesk.Revit.ApplicationServices.Application, Element>)((REXExtension)base.ThisMainExtension).Revit.Parameters).LoadFromHost(this.connection.Sections.ColumnInstance);
			// Runs only when no connection instance was loaded above. Example: the column stores
			// ColumnCount 12345, and element 12345 is a family instance. That instance is then
			// read in the CONNECTION context, IsModified takes the result of that load, and the
			// instance becomes HostInstance. If the element is missing, the part stays Column and
			// IsModified stays false.
			if (!this.connection.IsModified)
			{
				if (flag)
				{
					int hostId;
					if ((hostId = this.connection.ColumnCount) > 0)
					{
						ElementId elementId = new ElementId(hostId);
						Element element2 = dc.get_Element(elementId);
						FamilyInstance familyInstance3 = element2 as FamilyInstance;
						if (familyInstance3 != null)
						{
							this.connection.PartKind = SteelColumnConnection.ConnectionPartKind.Extension;
							base.ThisMainExtension.ThisData.SerializeContext = Data.ESerializeContext.CONNECTION;
							this.connection.IsModified = ((REXParametersControl2<Autodesk.Revit.ApplicationServices.Application, Element>)((REXExtension)base.ThisMainExtension).Revit.Parameters).LoadFromHost(familyInstance3);
							this.connection.HostInstance = familyInstance3;
						}
					}
				}
			}
			// Geometry is checked last, after all stored data is in place. A ConnectionException
			// from the section or geometry checks still reaches the caller.
			this.AnalyzeColumnGeometry();
		}

		/// <summary>
		/// The structural type check matters for the column taken from a stored id, because that
		/// path does not go through the Column filter used in AnalyzeSelection.
		/// </summary>
		private void SetColumn(FamilyInstance element)
		{
			if (element.StructuralType != StructuralType.Column)
			{
				throw new ConnectionException(Texts.RvtErrorColumnNotDetected());
			}
			REXAnalyseElement analyseElement = new REXAnalyseElement(cmndData);
			// The steel analysis may return null; AnalyzeColumnGeometry reports that as an invalid
			// section.
			connection.Sections.SteelElement = analyseElement.GetElemSteel(element);

			this.connection.Sections.ColumnInstance = element;
			// The column id is kept in ExtensionIndex. DeleteConnectionElements later reads it
			// back from each connection instance to find that instance's host column.
			this.connection.ExtensionIndex = element.Id.IntegerValue;
		}

		/// <summary>
		/// Works out the column's centre line in global coordinates and requires it to be vertical.
		/// The connection point is the centre line's point in the plane of the transformed
		/// (dblBox[0], dblBox[1]) corner, square to the axis, and the host face
		/// is the column face whose normal points along the downward axis.
		/// </summary>
		private void AnalyzeColumnGeometry()
		{
			FamilyInstance column = connection.Sections.ColumnInstance;
			REXElement mainElem = connection.Sections.SteelElement;
			if (mainElem == null)
			{
				throw new ConnectionException(Texts.RvtErrorColumnSectionInvalid());
			}
			// The section and material checks run before any geometry work, so a column that is
			// not steel or has an unsupported section fails with those messages first.
			ReadColumnSection();
			double[] dblBox = mainElem.dblBox;
			// dblBox entries 0,1 and 3,4 are used as two plan points in the element's local
			// system. Both are turned into global coordinates and then refined by reference in the
			// centre line call.
			REXxyz globalPointOnPlaneOfDistanceToPoint = this.analyzer.TransformXYZ(mainElem, new REXxyz(dblBox[0], dblBox[1], 0.0), RexRevitConnectionAnalyzer.ELCS.LCS, RexRevitConnectionAnalyzer.ELCS.GCS);
			REXxyz globalBasePoint = this.analyzer.TransformXYZ(mainElem, new REXxyz(dblBox[3], dblBox[4], 0.0), RexRevitConnectionAnalyzer.ELCS.LCS, RexRevitConnectionAnalyzer.ELCS.GCS);

			if (!this.analyzer.GetGlobalCenterLineLocationBased(column, mainElem, ref globalPointOnPlaneOfDistanceToPoint, ref globalBasePoint, true, false))
			{
				throw new ConnectionException(Texts.RvtErrorColumnGeometryInvalid());
			}
			// The cross product of v with Z is (vy, -vx, 0), so it is zero only when the two
			// points have the same plan position, which means a vertical column. Example: a plan
			// offset of (0.01, 0) gives a length of 0.01, and the method throws.
			REXxyz v = new REXxyz(globalBasePoint.x - globalPointOnPlaneOfDistanceToPoint.x, globalBasePoint.y - globalPointOnPlaneOfDistanceToPoint.y, -1.0);
			REXxyz v2 = v.ProductVector(new REXxyz(0.0, 0.0, 1.0));
			if (!REXGeomUtilityBase.IsZero(v2.GetLength()))
			{
				throw new ConnectionException(Texts.RvtErrorConnectionGeometryInvalid());
			}
			connection.Point = globalPointOnPlaneOfDistanceToPoint;
			// After the vertical check, v is close to (0, 0, -1), so the face chosen is the one
			// whose normal points straight down along the column axis.
			connection.HostFace = this.analyzer.getFaceOfNormal(v.GetUnitVector(), column, true);
			this.SetConnectionCoordinateSystem(globalPointOnPlaneOfDistanceToPoint, globalBasePoint);
		}

		/// <summary>
		/// Accepts only steel columns whose section type is I_METAL, HSS_METAL or I_MK and whose
		/// top and bottom flanges have equal width and thickness; any other column throws. It
		/// copies the name, family name and section dimensions into Data, dividing each by
		/// unitScale. It also sets the shape kind (I, O or R) and the base type.
		/// </summary>
		private void ReadColumnSection()
		{
			REXElement rexelement = this.connection.Sections.SteelElement;
			FamilyInstance familyInstance = this.connection.Sections.ColumnInstance;
			if (REXGeomUtility.GetFamilyMaterial(familyInstance) != StructuralMaterialType.Steel)
			{
				throw new ConnectionException(Texts.RvtErrorColumnMaterialInvalid());
			}
			if ((REXSectionType.I_METAL == rexelement.sectionBase.type || REXSectionType.HSS_METAL == rexelement.sectionBase.type || REXSectionType.I_MK == rexelement.sectionBase.type) && (REXGeomUtilityBase.IsEqual(rexelement.sectionBase.Dimens.bf, rexelement.sectionBase.Dimens.bf2) && REXGeomUtilityBase.IsEqual(rexelement.sectionBase.Dimens.tf, rexelement.sectionBase.Dimens.tf2)))
			{
				// A column without a material keeps the placeholder name. A material that is not a
				// MaterialSteel is rejected.
				string materialName = None;
				Autodesk.Revit.DB.Material requiredMaterial = this.analyzer.GetMaterial(familyInstance);
				if (requiredMaterial != null)
				{
					MaterialSteel materialSteel;
					if ((materialSteel = (requiredMaterial as MaterialSteel)) == null)
					{
						throw new ConnectionException(Texts.RvtErrorColumnMaterialInvalid());
					}
					materialName = materialSteel.Name;
				}
				Data thisData = base.ThisMainExtension.ThisData;
				thisData.Column.materialName = materialName;
				thisData.Column.name = familyInstance.Name;
				thisData.Column.familyName = familyInstance.Symbol.Family.Name;
				thisData.Column.Dimens.rad = rexelement.sectionBase.Dimens.rad / this.unitScale;
				thisData.Column.Dimens.r = rexelement.sectionBase.Dimens.r / this.unitScale;
				thisData.Column.Dimens.r2 = rexelement.sectionBase.Dimens.r2 / this.unitScale;
				thisData.Column.Dimens.h = rexelement.sectionBase.Dimens.h / this.unitScale;
				thisData.Column.Dimens.tf = rexelement.sectionBase.Dimens.tf / this.unitScale;
				thisData.Column.Dimens.tf2 = rexelement.sectionBase.Dimens.tf2 / this.unitScale;
				thisData.Column.Dimens.tw = rexelement.sectionBase.Dimens.tw / this.unitScale;
				// type and shapeType both take the same section enum value.
				thisData.Column.type = (int)rexelement.sectionBase.type;
				thisData.Column.shapeType = (int)rexelement.sectionBase.type;
				if (rexelement.sectionBase.type == REXSectionType.HSS_METAL)
				{
					// For HSS sections all width fields copy the depth h, so the section is
					// handled as equal in both plan directions.
					thisData.Column.Dimens.b = thisData.Column.Dimens.h;
					thisData.Column.Dimens.bf = thisData.Column.Dimens.h;
					thisData.Column.Dimens.bf2 = thisData.Column.Dimens.h;
					thisData.SectionShapeType.sectionShapeType = Data.SectionShapeTypeParams.SectionShapeType.O;
					// The wall thickness is the smaller of h and the smallest editable positive
					// geometry length on the type. Example: h = 0.2 with a smallest parameter of
					// 0.008 gives tw = tf = 0.008 / unitScale. If no such parameter exists, the
					// helper returns +∞ and h is used.
					double num = Math.Min(rexelement.sectionBase.Dimens.h, this.GetMinimumGeometryLength(familyInstance));
					thisData.Column.Dimens.tw = num / this.unitScale;
					thisData.Column.Dimens.tf = thisData.Column.Dimens.tw;
				}
				else
				{
					thisData.Column.Dimens.b = rexelement.sectionBase.Dimens.b / this.unitScale;
					thisData.Column.Dimens.bf = rexelement.sectionBase.Dimens.bf / this.unitScale;
					thisData.Column.Dimens.bf2 = rexelement.sectionBase.Dimens.bf2 / this.unitScale;
					if (rexelement.sectionBase.type == REXSectionType.I_MK)
					{
						thisData.SectionShapeType.sectionShapeType = Data.SectionShapeTypeParams.SectionShapeType.R;
						// Same thickness rule as HSS. Here bf is set equal to b, and the flange
						// thickness is twice the web value, e.g. tw 0.008 gives tf 0.016.
						double num2 = Math.Min(rexelement.sectionBase.Dimens.h, this.GetMinimumGeometryLength(familyInstance));
						thisData.Column.Dimens.bf = thisData.Column.Dimens.b;
						thisData.Column.Dimens.tw = num2 / this.unitScale;
						thisData.Column.Dimens.tf = 2.0 * thisData.Column.Dimens.tw;
					}
					else
					{
						thisData.SectionShapeType.sectionShapeType = Data.SectionShapeTypeParams.SectionShapeType.I;
					}
				}
				// A release type of 1 on either the start or the bottom release parameter makes
				// the base PINNED; otherwise the enum's zero value is used.
				int int1 = familyInstance.get_Parameter(BuiltInParameter.STRUCTURAL_START_RELEASE_TYPE).AsInteger();
				int int2 = familyInstance.get_Parameter(BuiltInParameter.STRUCTURAL_BOTTOM_RELEASE_TYPE).AsInteger();
				Data.GlobalParams global = thisData.Global;
				Data.ColumnBaseType baseType;
				if (1 != int1 && 1 != int2)
				{
					baseType = 0;
				}
				else
				{
					baseType = Data.ColumnBaseType.PINNED;
				}
				global.columnBaseType = baseType;
				// A pinned base is not accepted for the R shape kind, which comes from I_MK
				// sections.
				if (thisData.Global.columnBaseType == Data.ColumnBaseType.PINNED && thisData.SectionShapeType.sectionShapeType == Data.SectionShapeTypeParams.SectionShapeType.R)
				{
					throw new ConnectionException(Texts.RvtErrorColumnSectionInvalid());
				}
				return;
			}
			throw new ConnectionException(Texts.RvtErrorColumnSectionInvalid());
		}

		/// <summary>
		/// Returns the smallest positive value among the type's length parameters that are in the
		/// Geometry group and not read-only, as given by AsDouble. It returns +∞ when none qualify,
		/// so the callers' Math.Min falls back to the other value.
		/// </summary>
		private double GetMinimumGeometryLength(FamilyInstance column)
		{
			double value = double.PositiveInfinity;
			foreach (Parameter parameter in column.Symbol.Parameters)
			{
				if (parameter.Definition.ParameterType == ParameterType.Length && parameter.Definition.ParameterGroup == BuiltInParameterGroup.PG_GEOMETRY && !parameter.Definition.IsReadOnly)
				{
					double num = parameter.AsDouble();
					if (num > 0.0 && num < value)
					{
						value = num;
					}
				}
			}
			return value;
		}

		/// <summary>
		/// Sets the connection's local axes to the global X, Y and Z at the connection point. When
		/// the column section is rotated in plan by an angle other than 0 or ±π, X and Y are
		/// turned by that angle and set again.
		/// </summary>
		private void SetConnectionCoordinateSystem(REXxyz globalPointOnPlaneOfDistanceToPoint, REXxyz globalBasePoint)
		{
			REXxyz globalPointOnPlaneOfDistanceToPoint2 = new REXxyz(1.0, 0.0, 0.0);
			REXxyz globalPointOnPlaneOfDistanceToPoint3 = new REXxyz(0.0, 1.0, 0.0);
			REXxyz v1w = new REXxyz(0.0, 0.0, 1.0);
			// The axes are first set to the global directions, so a coordinate system exists even
			// when no rotation follows.
			this.analyzer.SetConnectionLCS(globalPointOnPlaneOfDistanceToPoint2, globalPointOnPlaneOfDistanceToPoint3, v1w, connection.Point);
			double angleOfEl = this.analyzer.GetAngleOfEl(globalPointOnPlaneOfDistanceToPoint, globalBasePoint, connection.Sections.SteelElement);
			// Angles of 0 and ±π leave the global axes in place; only other plan rotations reset
			// the system.
			if (!REXGeomUtilityBase.IsZero(angleOfEl) && !REXGeomUtilityBase.IsEqual(Math.Abs(angleOfEl), Math.PI))
			{
				double[] v = new double[3];
				v[0] = globalPointOnPlaneOfDistanceToPoint2.x;
				v[1] = globalPointOnPlaneOfDistanceToPoint2.y;
				v[2] = globalPointOnPlaneOfDistanceToPoint2.z;
				// RotateXY turns the vector in plan, and the result is scaled back to unit length.
				globalPointOnPlaneOfDistanceToPoint2 = new REXxyz(REXGeomUtilityBase.RotateXY(v, angleOfEl)).GetUnitVector();
				double[] v2 = new double[3];
				v2[0] = globalPointOnPlaneOfDistanceToPoint3.x;
				v2[1] = globalPointOnPlaneOfDistanceToPoint3.y;
				v2[2] = globalPointOnPlaneOfDistanceToPoint3.z;
				globalPointOnPlaneOfDistanceToPoint3 = new REXxyz(REXGeomUtilityBase.RotateXY(v2, angleOfEl)).GetUnitVector();
				double[] v3 = new double[3];
				v3[0] = v1w.x;
				v3[1] = v1w.y;
				v3[2] = v1w.z;
				v1w = new REXxyz(v3); // the column's axis: a turn in plan leaves it (RotateXY would flatten it to nothing)
				// This second call replaces the unrotated system set above.
				this.analyzer.SetConnectionLCS(globalPointOnPlaneOfDistanceToPoint2, globalPointOnPlaneOfDistanceToPoint3, v1w, connection.Point);
			}
		}

		/// <summary>
		/// Fills the option lists from the catalogs and then branches on IsModified. A new
		/// connection gets default sizes derived from the column dimensions. A connection loaded
		/// from stored data keeps its values, but any material name the catalog cannot find is
		/// replaced.
		/// </summary>
		private void InitializeData()
		{
			Data thisData = base.ThisMainExtension.ThisData;
			// An empty or null steel list becomes a single placeholder entry, so index 0 below
			// always exists and becomes the default component material.
			if (this.GetSettings().SteelNames == null || this.GetSettings().SteelNames.Count < 1)
			{
				Data.GlobalParams global = thisData.Global;
				global.availableMaterials = new string[] { None };
			}
			else
			{
				thisData.Global.availableMaterials = this.GetSettings().SteelNames.ToArray();
			}
			thisData.Global.defComponentMaterialName = thisData.Global.availableMaterials[0];
			if (this.GetSettings().ConcreteNames == null || this.GetSettings().ConcreteNames.Count < 1)
			{
				Data.GlobalParams globalConcretes = thisData.Global;
				globalConcretes.availableConcrets = new string[] { None };
			}
			else
			{
				thisData.Global.availableConcrets = this.GetSettings().ConcreteNames.ToArray();
			}
			// The anchor bolt diameter and class arrays are filled from the same catalog keys as
			// the plain bolt arrays. The default branch reads index 0 of these arrays, so it
			// expects at least one bolt diameter and one class.
			thisData.Global.availableBoltDiameters = new string[this.GetSettings().Bolts.Count];
			this.GetSettings().Bolts.Keys.CopyTo(thisData.Global.availableBoltDiameters, 0);
			thisData.Global.availableBoltsClasses = new string[this.GetSettings().BoltClasses.Count];
			this.GetSettings().BoltClasses.Keys.CopyTo(thisData.Global.availableBoltsClasses, 0);
			thisData.Global.availableAnchorBoltDiameters = new string[this.GetSettings().Bolts.Count];
			this.GetSettings().Bolts.Keys.CopyTo(thisData.Global.availableAnchorBoltDiameters, 0);
			thisData.Global.availableAnchorBoltsClasses = new string[this.GetSettings().BoltClasses.Count];
			this.GetSettings().BoltClasses.Keys.CopyTo(thisData.Global.availableAnchorBoltsClasses, 0);
			thisData.Global.code = JointCodeNumber.UNKNOWN;
			// The release check from ReadColumnSection is repeated here, with the same PINNED rule
			// and the same rejection of a pinned R shape.
			int int1 = this.connection.Sections.ColumnInstance.get_Parameter(BuiltInParameter.STRUCTURAL_START_RELEASE_TYPE).AsInteger();
			int int2 = this.connection.Sections.ColumnInstance.get_Parameter(BuiltInParameter.STRUCTURAL_BOTTOM_RELEASE_TYPE).AsInteger();
			Data.GlobalParams global2 = thisData.Global;
			Data.ColumnBaseType baseType;
			if (1 != int1 && 1 != int2)
			{
				baseType = 0;
			}
			else
			{
				baseType = Data.ColumnBaseType.PINNED;
			}
			global2.columnBaseType = baseType;
			if (thisData.Global.columnBaseType == Data.ColumnBaseType.PINNED && thisData.SectionShapeType.sectionShapeType == Data.SectionShapeTypeParams.SectionShapeType.R)
			{
				throw new ConnectionException(Texts.RvtErrorColumnSectionInvalid());
			}
			// Default sizes for a new connection, in the same units as the column dimensions. All
			// three plates are 4h long and 3bf wide: h = 0.3 and bf = 0.2 give plates of 1.2 by
			// 0.6.
			if (!this.connection.IsModified)
			{
				thisData.Global.isFromStructure = true;
				thisData.Plates.isBasePlate = false;
				thisData.Plates.Base.length = 4.0 * thisData.Column.Dimens.h;
				thisData.Plates.Base.width = 3.0 * thisData.Column.Dimens.bf;
				thisData.Plates.Base.thick = 0.01;
				thisData.Plates.Base.materialName = thisData.Global.defComponentMaterialName;
				thisData.Plates.Up.length = 4.0 * thisData.Column.Dimens.h;
				thisData.Plates.Up.width = 3.0 * thisData.Column.Dimens.bf;
				thisData.Plates.Up.thick = 0.01;
				thisData.Plates.Up.materialName = thisData.Global.defComponentMaterialName;
				thisData.Plates.Down.length = 4.0 * thisData.Column.Dimens.h;
				thisData.Plates.Down.width = 3.0 * thisData.Column.Dimens.bf;
				thisData.Plates.Down.thick = 0.01;
				thisData.Plates.Down.materialName = thisData.Global.defComponentMaterialName;
				thisData.Angles.class_idx = 0;
				thisData.Angles.className = thisData.Global.availableBoltsClasses[0];
				thisData.Angles.diam_idx = 0;
				thisData.Angles.diam = thisData.Global.availableBoltDiameters[0];
				thisData.Angles.diameter = this.GetSettings().Bolts[thisData.Global.availableBoltDiameters[0]].Parameters.Diameter / this.unitScale;
				thisData.Angles.materalName = (thisData.Angles.section.materialName = this.GetSettings().SteelNames[0]);
				if (this.GetSettings().Sections.Count > 0)
				{
					thisData.Angles.section.name = this.GetSettings().Sections.First<KeyValuePair<string, RG.Families.REXFamilyType_DBSection>>().Key;
					thisData.Angles.section.familyName = this.GetSettings().Sections.First<KeyValuePair<string, RG.Families.REXFamilyType_DBSection>>().Value.FamilyName;
					thisData.Angles.section.type = CatalogLoading.SteelCatalogLoader.ShapeCode(this.GetSettings().Sections.First<KeyValuePair<string, RG.Families.REXFamilyType_DBSection>>().Value.Parameters.Description.SHAPE_TYPE);
				}
				else
				{
					thisData.Angles.section.name = "default";
					thisData.Angles.section.familyName = "default";
					thisData.Angles.section.type = 0;
				}
				thisData.Angles.section.Dimens.b = 0.1;
				thisData.Angles.section.Dimens.w = 0.1;
				thisData.Angles.section.Dimens.h = 0.01;
				thisData.Angles.section.Dimens.tw = 0.003;
				thisData.Angles.section.Dimens.tf = 0.003;
				// l = h/2 and a = h/2 − l/4 = 3h/8. Example: h = 0.4 gives l = 0.2 and a = 0.15.
				thisData.Angles.l = thisData.Column.Dimens.h / 2.0;
				thisData.Angles.a = thisData.Column.Dimens.h / 2.0 - thisData.Angles.l / 4.0;
				thisData.Angles.e = 0.035;
				thisData.Angles.n = 2;
				thisData.Anchors.Type = Data.AnchorParams.AnchorType.rod;
				thisData.Anchors.Washer.materialName = thisData.Global.defComponentMaterialName;
				thisData.Anchors.Washer.thick = 0.01;
				thisData.Anchors.Washer.length = 0.048;
				thisData.Anchors.Washer.width = 0.048;
				thisData.Anchors.AnchorPlate.exist = true;
				thisData.Anchors.AnchorPlate.length = 0.1;
				thisData.Anchors.AnchorPlate.materialName = thisData.Global.defComponentMaterialName;
				thisData.Anchors.AnchorPlate.thick = 0.01;
				thisData.Anchors.AnchorPlate.width = 0.1;
				thisData.Anchors.AnchorPlate.type = Data.AnchorPlateParams.AnchorPlateType.rect;
				thisData.Anchors.Bolts.diameterName = thisData.Global.availableBoltDiameters[0];
				thisData.Anchors.Bolts.diameter = 0;
				thisData.Anchors.Bolts.className = thisData.Global.availableBoltsClasses[0];
				// For R and O shapes the spacing is the down plate size minus 1.5 × (0.048 +
				// 0.048) = 0.144. Example: a 1.2 long plate gives spacingH 1.056. The default case
				// uses the dimensions held in connection.ColumnData, e.g. h 0.3, tf 0.015 and
				// washer 0.048 give 0.378.
				switch (thisData.SectionShapeType.sectionShapeType)
				{
				case Data.SectionShapeTypeParams.SectionShapeType.R:
					thisData.Anchors.Bolts.spacingH = thisData.Plates.Down.length - 1.5 * (thisData.Anchors.Washer.length + thisData.Anchors.Washer.width);
					thisData.Anchors.Bolts.spacingV = thisData.Plates.Down.width - 1.5 * (thisData.Anchors.Washer.length + thisData.Anchors.Washer.width);
					break;
				case Data.SectionShapeTypeParams.SectionShapeType.O:
					thisData.Anchors.Bolts.spacingH = thisData.Plates.Down.length - 1.5 * (thisData.Anchors.Washer.length + thisData.Anchors.Washer.width);
					thisData.Anchors.Bolts.spacingV = thisData.Plates.Down.width - 1.5 * (thisData.Anchors.Washer.length + thisData.Anchors.Washer.width);
					break;
				default:
					thisData.Anchors.Bolts.spacingH = this.connection.ColumnData.Column.Dimens.h + 2.0 * this.connection.ColumnData.Column.Dimens.tf + thisData.Anchors.Washer.length;
					thisData.Anchors.Bolts.spacingV = this.connection.ColumnData.Column.Dimens.bf + 2.0 * this.connection.ColumnData.Column.Dimens.tw + thisData.Anchors.Washer.width;
					break;
				}
				thisData.Anchors.Bolts.materialName = thisData.Global.defComponentMaterialName;
				thisData.Anchors.Bolts.rows = 2;
				thisData.Anchors.Bolts.cols = 2;
				thisData.Anchors.Tigle.L1 = 0.048;
				thisData.Anchors.Tigle.L2 = 0.64;
				thisData.Anchors.Tigle.L3 = 0.08;
				// The anchor length L4 is five times the bolt diameter reported by
				// connection.Holes.
				thisData.Anchors.Tigle.L4 = 5.0 * this.connection.Holes.GetBoltDiameter();
				thisData.Wedge.type = Data.WedgeParams.Types.no;
				thisData.Wedge.width = 0.055;
				thisData.Wedge.length = 0.055;
				thisData.Wedge.height = 0.1;
				thisData.Wedge.thick = 0.006;
				thisData.Wedge.section.Dimens.tf = 0.006;
				thisData.Wedge.section.Dimens.b = 0.055;
				thisData.Wedge.section.Dimens.h = 0.1;
				thisData.Wedge.section.materialName = thisData.Global.defComponentMaterialName;
				thisData.Wedge.profType = Data.WedgeParams.ProfTypes.prof_I;
				// The wedge section takes the first tube catalog entry, or the literal "default"
				// names with type 0 when there are no tube sections.
				if (this.GetSettings().TubeSections.Count > 0)
				{
					thisData.Wedge.section.familyName = this.GetSettings().TubeSections.First<KeyValuePair<string, RG.Families.REXFamilyType_DBSection>>().Value.FamilyName;
					thisData.Wedge.section.name = this.GetSettings().TubeSections.First<KeyValuePair<string, RG.Families.REXFamilyType_DBSection>>().Key;
					thisData.Wedge.section.type = CatalogLoading.SteelCatalogLoader.ShapeCode(this.GetSettings().TubeSections.First<KeyValuePair<string, RG.Families.REXFamilyType_DBSection>>().Value.Parameters.Description.SHAPE_TYPE);
				}
				else
				{
					thisData.Wedge.section.familyName = "default";
					thisData.Wedge.section.name = "default";
					thisData.Wedge.section.type = 0;
				}
				thisData.Bearing.length = 1.5 * thisData.Column.Dimens.h;
				thisData.Bearing.limitBearingThick = 0.03;
				thisData.Bearing.materialName = thisData.Global.defComponentMaterialName;
				thisData.Bearing.thick = 0.03;
				thisData.Bearing.width = 0.03;
				thisData.Bearing.Plate.length = 2.0 * thisData.Column.Dimens.h;
				thisData.Bearing.Plate.materialName = thisData.Global.defComponentMaterialName;
				thisData.Bearing.Plate.thick = 0.03;
				thisData.Bearing.Plate.width = 1.1 * thisData.Column.Dimens.bf;
				thisData.Bearing.Exists = true;
				// Wedge and washer welds are 0.7 times the plate thickness, e.g. a 0.006 wedge
				// gives 0.0042. The plate, bearing and stiffener welds are 0.4 times the column
				// flange or web thickness.
				thisData.Welds.aWedge = 0.7 * thisData.Wedge.thick;
				thisData.Welds.aWasher = 0.7 * thisData.Anchors.Washer.thick;
				thisData.Welds.aPlate = 0.4 * thisData.Column.Dimens.tf;
				thisData.Welds.aBearn = 0.4 * thisData.Column.Dimens.tf;
				thisData.Welds.aStiff = 0.4 * thisData.Column.Dimens.tw;
				thisData.Welds.isPlatesWeld = false;
				thisData.BaseStiffTypes.stiffType = Data.BaseStiffTypesParams.StiffTypes.none;
				thisData.Stiffeners.simpleStiff.thick = 0.01;
				thisData.Stiffeners.simpleStiff.height = 1.0 * thisData.Column.Dimens.h;
				thisData.Stiffeners.simpleStiff.width = 1.0 * thisData.Plates.Base.width;
				thisData.Stiffeners.simpleStiff.length = 0.7 * thisData.Plates.Base.length;
				thisData.Stiffeners.simpleStiff.cutVertical = 0.02;
				thisData.Stiffeners.simpleStiff.cutHorizontal = 0.02;
				thisData.Stiffeners.trapezoidStiff.thick = 0.01;
				thisData.Stiffeners.trapezoidStiff.height = 1.0 * thisData.Column.Dimens.h;
				thisData.Stiffeners.trapezoidStiff.width = 1.0 * thisData.Plates.Base.width;
				thisData.Stiffeners.trapezoidStiff.length = 1.0 * thisData.Plates.Base.length;
				thisData.Stiffeners.trapezoidStiff.cutVertical = 0.02;
				thisData.Stiffeners.trapezoidStiff.cutHorizontal = 0.02;
				thisData.Stiffeners.complexStiff.height = 1.0 * thisData.Column.Dimens.h;
				thisData.Stiffeners.complexStiff.length = 1.0 * thisData.Plates.Base.length;
				thisData.Stiffeners.complexStiff.thickStiff = 0.01;
				thisData.Stiffeners.complexStiff.thickPlateHor = 0.01;
				thisData.Stiffeners.pinnComplStiff.length = 0.2;
				thisData.Stiffeners.pinnComplStiff.width = 0.04;
				thisData.Stiffeners.pinnComplStiff.thick = 0.01;
				thisData.Stiffeners.pinnComplStiff.thickHoriz = 0.015;
				// A new connection ends here; the material repair below is only for stored
				// connections.
				return;
			}
			// For stored data, a column material missing from the catalog becomes the placeholder,
			// and a missing foot material becomes the first concrete name. Each other part's
			// missing material becomes the default component material.
			if (this.GetSettings().FindMaterial(this.connection.ColumnData.Column.materialName) == null)
			{
				this.connection.ColumnData.Column.materialName = None;
			}
			if (this.GetSettings().FindMaterial(this.connection.Welds.Foot.materialName) == null)
			{
				this.connection.ColumnData.Foot.materialName = thisData.Global.availableConcrets[0];
			}
			if (this.GetSettings().FindMaterial(this.connection.Notes.Plate().materialName) == null)
			{
				this.connection.Notes.Plate().materialName = thisData.Global.defComponentMaterialName;
			}
			if (this.GetSettings().FindMaterial(this.connection.Records.GetBearing().materialName) == null)
			{
				this.connection.Records.GetBearing().materialName = thisData.Global.defComponentMaterialName;
			}
			if (this.GetSettings().FindMaterial(this.connection.Anchors.DownPlate().materialName) == null)
			{
				this.connection.Anchors.DownPlate().materialName = thisData.Global.defComponentMaterialName;
			}
			if (this.GetSettings().FindMaterial(this.connection.Plates.GetBasePlate().materialName) == null)
			{
				this.connection.Plates.GetBasePlate().materialName = thisData.Global.defComponentMaterialName;
			}
			if (this.GetSettings().FindMaterial(this.connection.Stiffeners.Wedge.section.materialName) == null)
			{
				this.connection.Stiffeners.Wedge.section.materialName = thisData.Global.defComponentMaterialName;
			}
			if (this.GetSettings().FindMaterial(this.connection.Holes.AnchorData.Bolts.materialName) == null)
			{
				this.connection.Holes.AnchorData.Bolts.materialName = thisData.Global.defComponentMaterialName;
			}
			if (this.GetSettings().FindMaterial(this.connection.Gussets.AnchorPlate.materialName) == null)
			{
				this.connection.Gussets.AnchorPlate.materialName = thisData.Global.defComponentMaterialName;
			}
			if (this.GetSettings().FindMaterial(this.connection.Cleats.GetWasherParams().materialName) == null)
			{
				this.connection.Cleats.GetWasherParams().materialName = thisData.Global.defComponentMaterialName;
			}
			if (this.GetSettings().FindMaterial(this.connection.Checks.GetUpPlate().materialName) == null)
			{
				this.connection.Checks.GetUpPlate().materialName = thisData.Global.defComponentMaterialName;
			}
			if (this.GetSettings().FindMaterial(this.connection.Exports.Angles.section.materialName) == null)
			{
				this.connection.Exports.Angles.section.materialName = thisData.Global.defComponentMaterialName;
			}
		}

		public void RefreshSetData()
		{
		}

		/// <summary>
		/// Collects connection instance ids from the selection, with duplicates dropped. Instances
		/// of category -2009030 count directly, and for instances of category -2001330 the
		/// ColumnCount they store is used. It then deletes every connection instance whose stored
		/// parameters load, and finally updates the stored data on each of their host columns.
		/// </summary>
		public void DeleteConnectionElements()
		{
			List<FamilyInstance> instances = this.GetSelectedConnectionInstances();
			List<FamilyInstance> connectionInstances = new List<FamilyInstance>();
			List<int> ids = new List<int>();
			base.ThisMainExtension.ThisData.SerializeContext = Data.ESerializeContext.ADDITIONAL;
			base.ThisMainExtension.ThisData.AdditionalParameters = this.connection;
			foreach (FamilyInstance instance in instances)
			{
				if (instance.Category.Id.IntegerValue == -2009030)
				{
					if (!ids.Contains(instance.Id.IntegerValue))
					{
						ids.Add(instance.Id.IntegerValue);
					}
				}
				else if (instance.Category.Id.IntegerValue == -2001330)
				{
					this.connection.PartKind = SteelColumnConnection.ConnectionPartKind.Column;
					// The category -2001330 instance is read in the column context because its
					// stored ColumnCount holds the id of its connection instance.
					if (((REXParametersControl2<Autodesk.Revit.ApplicationServices.Application, Element>)base.ThisExtension.Revit.Parameters).LoadFromHost(instance) && !ids.Contains(this.connection.ColumnCount))
					{
						ids.Add(this.connection.ColumnCount);
					}
				}
			}
			foreach (int id in ids)
			{
				ElementId elementId = new ElementId(id);
				Element element = this.cmndData.Application.ActiveUIDocument.Document.get_Element(elementId);
				FamilyInstance familyInstance = element as FamilyInstance;
				// Ids that no longer resolve to a family instance are skipped quietly.
				if (familyInstance != null)
				{
					connectionInstances.Add(familyInstance);
				}
			}
			if (connectionInstances.Count > 0)
			{
				this.connection.PartKind = SteelColumnConnection.ConnectionPartKind.Extension;
				base.ThisMainExtension.ThisData.SerializeContext = Data.ESerializeContext.CONNECTION;
				base.ThisMainExtension.ThisData.AdditionalParameters = this.connection;
				List<int> deletedIds = new List<int>();
				List<int> hostIds = new List<int>();
				Autodesk.REX.Common.IREXProgress progress = base.ThisExtension.System.SystemBase.Tools.Progress;
				progress.Show(base.ThisExtension.GetWindowForParent());
				progress.Steps = connectionInstances.Count + 1;
				progress.Position = 0;
				foreach (FamilyInstance connectionInstance in connectionInstances)
				{
					progress.Step();
					// Only instances carrying stored parameters are deleted. Their ExtensionIndex
					// tells which host column to update, and each host is listed once.
					if (((REXParametersControl2<Autodesk.Revit.ApplicationServices.Application, Element>)base.ThisExtension.Revit.Parameters).LoadFromHost(connectionInstance))
					{
						if (!hostIds.Contains(this.connection.ExtensionIndex))
						{
							hostIds.Add(this.connection.ExtensionIndex);
						}
						deletedIds.Add(connectionInstance.Id.IntegerValue);
						this.cmndData.Application.ActiveUIDocument.Document.Delete(connectionInstance);
					}
				}
				progress.Position = 0;
				progress.Steps = hostIds.Count + 1;
				// Hosts are read in the ADDITIONAL context with the Column part kind, matching how
				// the column's own data was loaded in AnalyzeSelection.
				base.ThisMainExtension.ThisData.SerializeContext = Data.ESerializeContext.ADDITIONAL;
				foreach (int hostId in hostIds)
				{
					progress.Step();
					this.connection.PartKind = SteelColumnConnection.ConnectionPartKind.Column;
					ElementId elementId = new ElementId(hostId);
					Element host = this.cmndData.Application.ActiveUIDocument.Document.get_Element(elementId);
					if (host != null && ((REXParametersControl2<Autodesk.Revit.ApplicationServices.Application, Element>)base.ThisExtension.Revit.Parameters).LoadFromHost(host))
					{
						// Example: a host stores ColumnCount 501 and instance 501 was just
						// deleted. The count becomes -1, so the stored data is removed from the
						// host rather than saved.
						foreach (int deletedId in deletedIds)
						{
							if (deletedId == this.connection.ColumnCount)
							{
								this.connection.ColumnCount = -1;
							}
						}
						if (this.connection.ColumnCount > 0)
						{
							((REXParametersControl2<Autodesk.Revit.ApplicationServices.Application, Element>)base.ThisExtension.Revit.Parameters).SaveToHost(host);
						}
						else
						{
							((REXParametersControl2<Autodesk.Revit.ApplicationServices.Application, Element>)base.ThisExtension.Revit.Parameters).RemoveFromHost(host);
						}
					}
				}
				progress.Hide();
			}
		}

		/// <summary>
		/// Returns the selected family instances with either of the two category ids handled by
		/// DeleteConnectionElements, in selection order.
		/// </summary>
		private List<FamilyInstance> GetSelectedConnectionInstances()
		{
			List<FamilyInstance> list = new List<FamilyInstance>();
			foreach (Element element in this.selset)
			{
				FamilyInstance familyInstance = element as FamilyInstance;
				if (familyInstance != null)
				{
					if (familyInstance.Category.Id.IntegerValue == -2009030 || familyInstance.Category.Id.IntegerValue == -2001330)
					{
						list.Add(familyInstance);
					}
				}
			}
			return list;
		}

		/// <summary>
		/// Reloads all catalogs and rebuilds every option list, as LoadDB does, but leaves code and
		/// the values already chosen in Data unchanged.
		/// </summary>
		public override void OnRegionalSettingsChanged()
		{
			this.GetSettings().LoadCatalogs();
			Data thisData = base.ThisMainExtension.ThisData;
			if (this.GetSettings().SteelNames == null || this.GetSettings().SteelNames.Count < 1)
			{
				Data.GlobalParams global = thisData.Global;
				global.availableMaterials = new string[] { None };
			}
			else
			{
				thisData.Global.availableMaterials = this.GetSettings().SteelNames.ToArray();
			}
			thisData.Global.defComponentMaterialName = thisData.Global.availableMaterials[0];
			if (this.GetSettings().ConcreteNames == null || this.GetSettings().ConcreteNames.Count < 1)
			{
				Data.GlobalParams global2 = thisData.Global;
				global2.availableConcrets = new string[] { None };
			}
			else
			{
				thisData.Global.availableConcrets = this.GetSettings().ConcreteNames.ToArray();
			}
			thisData.Global.availableBoltDiameters = new string[this.GetSettings().Bolts.Count];
			this.GetSettings().Bolts.Keys.CopyTo(thisData.Global.availableBoltDiameters, 0);
			thisData.Global.availableBoltsClasses = new string[this.GetSettings().BoltClasses.Count];
			this.GetSettings().BoltClasses.Keys.CopyTo(thisData.Global.availableBoltsClasses, 0);
			thisData.Global.availableAnchorBoltDiameters = new string[this.GetSettings().Bolts.Count];
			this.GetSettings().Bolts.Keys.CopyTo(thisData.Global.availableAnchorBoltDiameters, 0);
			thisData.Global.availableAnchorBoltsClasses = new string[this.GetSettings().BoltClasses.Count];
			this.GetSettings().BoltClasses.Keys.CopyTo(thisData.Global.availableAnchorBoltsClasses, 0);
		}

		/// <summary>
		/// Builds the content path for this application's context name from the dedicated version's
		/// environment.
		/// </summary>
		private string GetModulePath()
		{
			Autodesk.REX.Common.REXEnvironment environment = new Autodesk.REX.Common.REXEnvironment(REXConst.ENG_DedicatedVersionName);
			string path = environment.GetModulePath(Autodesk.REX.Common.REXEnvironment.PathType.Content, base.ThisExtension.ThisApplication.Context.Name);
			return path;
		}

		/// <summary>
		/// Tries the name text followed by the column id in brackets, adding one more apostrophe on
		/// each try. Example: for column 42 it tries "(42)", then "(42)'", and so on up to 50
		/// tries. If every name is taken or no family list is returned, it appends a new GUID after
		/// a dash.
		/// </summary>
		private string GetUniqueFamilyName()
		{
			Autodesk.Revit.DB.Document document = this.cmndData.Application.ActiveUIDocument.Document;
			IList<Element> families = REXGeomUtility.FilterElements(document, new Type[] { typeof(Family) });
			if (families != null)
			{
				string suffix = "";
				for (int i = 0; i < 50; i++)
				{
					string name = string.Format("{0}({1}){2}", Texts.RvtFamilyName(), this.connection.Sections.ColumnInstance.Id.IntegerValue, suffix);
					bool exists = false;
					foreach (Family family in families)
					{
						if (exists = family.Name.Equals(name))
						{
							break;
						}
					}
					if (!exists)
					{
						return name;
					}
					suffix += "'";
				}
			}
			Guid guid = Guid.NewGuid();
			return string.Format("{0}({1})-{2}", Texts.RvtFamilyName(), this.connection.Sections.ColumnInstance.Id.IntegerValue, guid.ToString());
		}

		/// <summary>
		/// Scans every non-type element in dc and keeps the family instances whose Symbol compares
		/// equal to the given symbol with ==.
		/// </summary>
		private List<FamilyInstance> GetInstancesOfSymbol(FamilySymbol symbol)
		{
			FilteredElementCollector collector = new FilteredElementCollector(this.dc);
			collector.WhereElementIsNotElementType();
			List<FamilyInstance> list = new List<FamilyInstance>();
			FilteredElementIterator iterator = collector.GetElementIterator();
			iterator.Reset();
			while (iterator.MoveNext())
			{
				FamilyInstance familyInstance = iterator.Current as FamilyInstance;
				if (familyInstance != null && familyInstance.Symbol == symbol)
				{
					list.Add(familyInstance);
				}
			}
			return list;
		}

		private bool IsWeldsVisible()
		{
			return this.connection.Welds.isActive;
		}

		/// <summary>
		/// The base type with the zero value never shows a bearing. A pinned base hides it when the
		/// bearing is absent or the pinned completion is angles. Every other case shows it.
		/// </summary>
		private bool IsBearingVisible()
		{
			if (base.ThisData.Global.columnBaseType == 0)
			{
				return false;
			}
			if (base.ThisData.Global.columnBaseType == Data.ColumnBaseType.PINNED)
			{
				if (!base.ThisData.Bearing.Exists || base.ThisData.BaseStiffTypes.pinnCompl == Data.BaseStiffTypesParams.PinnCompls.angles)
				{
					return false;
				}
			}
			return true;
		}

		private bool IsPlatesVisible()
		{
			return true;
		}

		private bool IsAnglesVisible()
		{
			return true;
		}

		/// <summary>
		/// Also writes IncludeStiffeners into the connection's labels, so calling it changes state.
		/// For the zero base type the result follows whether a stiffener type is chosen. A pinned
		/// base with angles gives false, and none or welds give false only when stiffType is zero.
		/// </summary>
		private bool IsLabelsVisible()
		{
			this.connection.Labels.IncludeStiffeners = true;
			if (base.ThisData.Global.columnBaseType == 0)
			{
				this.connection.Labels.IncludeStiffeners = !(base.ThisData.BaseStiffTypes.stiffType == Data.BaseStiffTypesParams.StiffTypes.none);
			}
			else if (base.ThisData.Global.columnBaseType == Data.ColumnBaseType.PINNED)
			{
				switch (base.ThisData.BaseStiffTypes.pinnCompl)
				{
				case Data.BaseStiffTypesParams.PinnCompls.angles:
					this.connection.Labels.IncludeStiffeners = false;
					break;
				case Data.BaseStiffTypesParams.PinnCompls.none:
				case Data.BaseStiffTypesParams.PinnCompls.welds:
					if (base.ThisData.BaseStiffTypes.stiffType == 0)
					{
						this.connection.Labels.IncludeStiffeners = false;
					}
					break;
				}
			}
			return this.connection.Labels.IncludeStiffeners;
		}

		/// <summary>
		/// Also stores the result as Exports.IsMirrored, which is true only for a pinned base
		/// completed with angles.
		/// </summary>
		private bool IsExportsVisible()
		{
			this.connection.Exports.IsMirrored = base.ThisData.Global.columnBaseType == Data.ColumnBaseType.PINNED && base.ThisData.BaseStiffTypes.pinnCompl == Data.BaseStiffTypesParams.PinnCompls.angles;
			return this.connection.Exports.IsMirrored;
		}

		private bool IsStiffenersVisible()
		{
			return true;
		}

		/// <summary>
		/// Each Add step checks its own visibility, skips null solids and recalculates each solid
		/// with unitScale. Calling this also updates Bearing.Exists, the label stiffener flag and
		/// the export mirror flag on the connection.
		/// </summary>
		private List<REXSolid> GetSolids()
		{
			List<REXSolid> solids = new List<REXSolid>();
			this.AddWeldsSolid(ref solids);
			this.AddBearingSolid(ref solids);
			this.AddPlateSolids(ref solids);
			this.AddAnglesSolid(ref solids);
			this.AddLabelsSolid(ref solids);
			this.AddExportsSolid(ref solids);
			this.AddStiffenersSolid(ref solids);
			return solids;
		}

		private void AddWeldsSolid(ref List<REXSolid> solids)
		{
			if (this.IsWeldsVisible())
			{
				REXSolid solid = this.connection.Welds.GetSolid();
				if (solid != null)
				{
					solid.Recalculate(this.unitScale);
					solids.Add(solid);
				}
			}
		}

		private void AddBearingSolid(ref List<REXSolid> solids)
		{
			// Bearing.Exists is overwritten from the visibility rules before it is read, so any
			// stored value is replaced here.
			this.connection.ColumnData.Bearing.Exists = this.IsBearingVisible();
			if (this.connection.ColumnData.Bearing.Exists)
			{
				REXSolid solid = this.connection.Records.GetSolid();
				if (solid != null)
				{
					solid.Recalculate(this.unitScale);
					solids.Add(solid);
				}
			}
		}

		private void AddPlateSolids(ref List<REXSolid> solids)
		{
			if (this.IsPlatesVisible())
			{
				if (this.connection.Plates.HasBasePlate())
				{
					REXSolid plateSolid = this.connection.Plates.GetSolid();
					if (plateSolid != null)
					{
						plateSolid.Recalculate(this.unitScale);
						solids.Add(plateSolid);
					}
				}
				// Anchors are added whenever plates are visible, even when there is no base plate.
				REXSolid anchorSolid = this.connection.Anchors.GetSolid();
				if (anchorSolid != null)
				{
					anchorSolid.Recalculate(this.unitScale);
					solids.Add(anchorSolid);
				}
			}
		}

		private void AddAnglesSolid(ref List<REXSolid> solids)
		{
			if (this.IsAnglesVisible())
			{
				REXSolid solid = this.connection.Angles.GetSolid();
				if (solid != null)
				{
					solid.Recalculate(this.unitScale);
					solids.Add(solid);
				}
			}
		}

		private void AddLabelsSolid(ref List<REXSolid> solids)
		{
			if (this.IsLabelsVisible())
			{
				REXSolid solid = this.connection.Labels.GetSolid();
				if (solid != null)
				{
					solid.Recalculate(this.unitScale);
					solids.Add(solid);
				}
			}
		}

		private void AddExportsSolid(ref List<REXSolid> solids)
		{
			if (this.IsExportsVisible())
			{
				REXSolid solid = this.connection.Exports.GetSolid();
				if (solid != null)
				{
					solid.Recalculate(this.unitScale);
					solids.Add(solid);
				}
			}
		}

		private void AddStiffenersSolid(ref List<REXSolid> solids)
		{
			if (this.IsStiffenersVisible())
			{
				REXSolid solid = this.connection.Stiffeners.GetSolid();
				if (solid != null)
				{
					solid.Recalculate(this.unitScale);
					solids.Add(solid);
				}
			}
		}

		/// <summary>
		/// The step count comes from the family factory for these solids, and the progress window
		/// is shown over the extension form.
		/// </summary>
		private Autodesk.REX.Common.IREXProgress CreateProgress(REXFamilyFactory familyFactory, List<REXSolid> solids)
		{
			Autodesk.REX.Common.IREXProgress progress = base.ThisExtension.System.SystemBase.Tools.Progress;
			progress.Show(base.ThisExtension.GetForm());
			progress.Steps = familyFactory.GetStepsCount(solids);
			progress.Header = Texts.RexModuleDescription();
			progress.Text = Texts.RvtConnectionGeneration();
			return progress;
		}

		/// <summary>
		/// Applies each connection part's catalog material to the matching parameters of the
		/// generated family instance.
		/// </summary>
		private void SetMaterials(FamilyInstance familyInstance)
		{
			this.SetMaterial(familyInstance, this.connection.Sections);
			this.SetMaterial(familyInstance, this.connection.Welds);
			this.SetMaterial(familyInstance, this.connection.Notes);
			this.SetMaterial(familyInstance, this.connection.Records);
			this.SetMaterial(familyInstance, this.connection.Anchors);
			this.SetMaterial(familyInstance, this.connection.Plates);
			this.SetMaterial(familyInstance, this.connection.Stiffeners);
			this.SetMaterial(familyInstance, this.connection.Holes);
			this.SetMaterial(familyInstance, this.connection.Gussets);
			this.SetMaterial(familyInstance, this.connection.Cleats);
			this.SetMaterial(familyInstance, this.connection.Ribs);
			this.SetMaterial(familyInstance, this.connection.Dimensions);
			this.SetMaterial(familyInstance, this.connection.Checks);
			this.SetMaterial(familyInstance, this.connection.Exports);
		}

		/// <summary>
		/// GetMaterial(false) gives the material name looked up in the catalog, and
		/// GetMaterial(true) gives the parameter name to match. Every parameter with that
		/// definition name is set: to the catalog material's id, or to the placeholder text when
		/// the catalog has no such material.
		/// </summary>
		private void SetMaterial(FamilyInstance element, ConnectElementBase part)
		{
			Autodesk.Revit.DB.Material material = this.GetSettings().FindMaterial(part.GetMaterial(false));
			string parameterName = part.GetMaterial(true);
			foreach (Parameter parameter in element.Parameters)
			{
				if (parameter.Definition.Name == parameterName)
				{
					if (material == null)
					{
						parameter.SetValueString(None);
					}
					else
					{
						ElementId elementId = new ElementId(material.Id.IntegerValue);
						parameter.Set(elementId);
					}
				}
			}
		}

		/// <summary>
		/// Any exception, not only ConnectionException, becomes false. Changes AnalyzeSelection
		/// made before failing, such as the cleared HostInstance, stay in place.
		/// </summary>
		public override bool CreateConnectionOnSelection()
		{
			try
			{
				AnalyzeSelection();
			}
			catch
			{
				return false;
			}
			return true;
		}

		/// <summary>
		/// Any exception from Calculate is swallowed and reported as a null result.
		/// </summary>
		public override object Execute()
		{
			try
			{
				return Calculate();
			}
			catch
			{
				return null;
			}
		}

		/// <summary>
		/// Returns a new Data built from ThisData and converted to the general content form;
		/// ThisData itself is not converted.
		/// </summary>
		public override object GetConnectionData()
		{
			Data data = new Data(base.ThisData);
			data.ConvertContent2General(base.ThisMainExtension.ContentConverter);
			return data;
		}

		public override object[] GetConnectionElements()
		{
			return new object[]
			{
				connection.Sections.ColumnInstance
			};
		}

		public override void OnCreate()
		{
			this.InitializeConnection();
		}

		/// <summary>
		/// The main form is hidden before Calculate runs.
		/// </summary>
		public override void OnRun()
		{
			((REXExtension)base.ThisMainExtension).UI.MainForm.Hide();
			this.Calculate();
		}

		public override bool ReadConnectionFromSelection()
		{
			try
			{
				this.AnalyzeSelection();
			}
			catch
			{
				return false;
			}
			return true;
		}

		public override void RemoveConnection()
		{
			this.DeleteConnectionElements();
		}

		/// <summary>
		/// Only replaces the connection object; no selection analysis or data setup is repeated.
		/// </summary>
		public override void Reset()
		{
			this.connection = new SteelColumnConnection(base.ThisMainExtension);
		}

		/// <summary>
		/// Arguments of any other type are ignored. The analyzer and dc still refer to the command
		/// data from construction.
		/// </summary>
		public override void SetApplication(object application)
		{
			if (application is ExternalCommandData)
			{
				this.cmndData = (application as ExternalCommandData);
			}
		}

		/// <summary>
		/// The connection's ColumnData is pointed at ThisData before the incoming values are merged
		/// in and converted to the context form. Any other object type returns false and changes
		/// nothing.
		/// </summary>
		public override bool SetConnectionData(object data)
		{
			if (data is Data)
			{
				Data data2 = data as Data;
				this.connection.ColumnData = base.ThisMainExtension.ThisData;
				base.ThisMainExtension.ThisData.ActualizeParameters(data2);
				base.ThisData.ConvertContent2Context(base.ThisMainExtension.ContentConverter);
				return true;
			}
			return false;
		}

		/// <summary>
		/// Replaces the whole selection. Elements are inserted as given, and any other object is
		/// read as an integer element id; ids that fail to convert or resolve are skipped quietly.
		/// </summary>
		public override void SetSelection(object[] selection, bool update)
		{
			this.selset = new Autodesk.Revit.DB.ElementSet();
			foreach (object obj in selection)
			{
				Element element = obj as Element;
				if (element != null)
				{
					this.selset.Insert(element);
				}
				else
				{
					try
					{
						int id = Convert.ToInt32(obj);
						ElementId elementId = new ElementId(id);
						Element element2 = this.cmndData.Application.ActiveUIDocument.Document.get_Element(elementId);
						if (element2 != null)
						{
							this.selset.Insert(element2);
						}
						continue;
					}
					catch
					{
						continue;
					}
				}
			}
		}

		public override void OnSetData()
		{
			this.RefreshSetData();
		}

		/// <summary>
		/// Marks the request as handled and always returns true, even when nothing is deleted.
		/// </summary>
		public override bool OnClear(out bool handled)
		{
			handled = true;
			this.DeleteConnectionElements();
			return true;
		}

		/// <summary>
		/// Same list building as InitializeData, and the design code is reset to UNKNOWN.
		/// </summary>
		public override void LoadDB()
		{
			this.GetSettings().LoadCatalogs();
			Data thisData = base.ThisMainExtension.ThisData;
			if (this.GetSettings().SteelNames == null || this.GetSettings().SteelNames.Count < 1)
			{
				Data.GlobalParams global = thisData.Global;
				global.availableMaterials = new string[] { None };
			}
			else
			{
				thisData.Global.availableMaterials = this.GetSettings().SteelNames.ToArray();
			}
			thisData.Global.defComponentMaterialName = thisData.Global.availableMaterials[0];
			if (this.GetSettings().ConcreteNames == null || this.GetSettings().ConcreteNames.Count < 1)
			{
				Data.GlobalParams global2 = thisData.Global;
				global2.availableConcrets = new string[] { None };
			}
			else
			{
				thisData.Global.availableConcrets = this.GetSettings().ConcreteNames.ToArray();
			}
			thisData.Global.availableBoltDiameters = new string[this.GetSettings().Bolts.Count];
			this.GetSettings().Bolts.Keys.CopyTo(thisData.Global.availableBoltDiameters, 0);
			thisData.Global.availableBoltsClasses = new string[this.GetSettings().BoltClasses.Count];
			this.GetSettings().BoltClasses.Keys.CopyTo(thisData.Global.availableBoltsClasses, 0);
			thisData.Global.availableAnchorBoltDiameters = new string[this.GetSettings().Bolts.Count];
			this.GetSettings().Bolts.Keys.CopyTo(thisData.Global.availableAnchorBoltDiameters, 0);
			thisData.Global.availableAnchorBoltsClasses = new string[this.GetSettings().BoltClasses.Count];
			this.GetSettings().BoltClasses.Keys.CopyTo(thisData.Global.availableAnchorBoltsClasses, 0);
			thisData.Global.code = JointCodeNumber.UNKNOWN;
		}

		/// <summary>
		/// Reloads one catalog kind and refreshes the matching option lists. Bolt changes update
		/// both the plain and anchor diameter lists, and bolt class changes update both class
		/// lists. A material reload rebuilds the material lists but leaves defComponentMaterialName
		/// unchanged. DB_WELD reloads sections from code, and any other content type is ignored.
		/// </summary>
		public override void LoadDB(EContentType type, string code)
		{
			EContentType econtentType;
			if ((econtentType = type) == EContentType.DB_BOLT)
			{
				this.GetSettings().LoadBoltsFrom(code);
				base.ThisData.Global.availableBoltDiameters = new string[this.GetSettings().Bolts.Count];
				this.GetSettings().Bolts.Keys.CopyTo(base.ThisData.Global.availableBoltDiameters, 0);
				base.ThisData.Global.availableAnchorBoltDiameters = new string[this.GetSettings().Bolts.Count];
				this.GetSettings().Bolts.Keys.CopyTo(base.ThisData.Global.availableAnchorBoltDiameters, 0);
				return;
			}
			if (econtentType == EContentType.MK_BOLT)
			{
				this.GetSettings().LoadBoltClassesFrom(code);
				base.ThisData.Global.availableBoltsClasses = new string[this.GetSettings().BoltClasses.Count];
				this.GetSettings().BoltClasses.Keys.CopyTo(base.ThisData.Global.availableBoltsClasses, 0);
				base.ThisData.Global.availableAnchorBoltsClasses = new string[this.GetSettings().BoltClasses.Count];
				this.GetSettings().BoltClasses.Keys.CopyTo(base.ThisData.Global.availableAnchorBoltsClasses, 0);
				return;
			}
			if (econtentType == EContentType.MK_MATERIAL)
			{
				this.GetSettings().LoadMaterials();
				if (this.GetSettings().SteelNames == null || this.GetSettings().SteelNames.Count < 1)
				{
					Data.GlobalParams global = base.ThisData.Global;
					global.availableMaterials = new string[] { None };
				}
				else
				{
					base.ThisData.Global.availableMaterials = this.GetSettings().SteelNames.ToArray();
				}
				if (this.GetSettings().ConcreteNames == null || this.GetSettings().ConcreteNames.Count < 1)
				{
					Data.GlobalParams global2 = base.ThisData.Global;
					global2.availableConcrets = new string[] { None };
					return;
				}
				base.ThisData.Global.availableConcrets = this.GetSettings().ConcreteNames.ToArray();
				return;
			}
			if (econtentType != EContentType.DB_WELD)
			{
				return;
			}
			this.GetSettings().LoadSectionsFrom(code);
		}

		/// <summary>
		/// Raised for every selection, material, section and geometry rule break in this factory.
		/// InitializeConnection shows its message, and the selection entry points turn it into
		/// false.
		/// </summary>
		internal class ConnectionException : Exception
		{
			public ConnectionException(string msg) : base(msg)
			{
			}
		}
	}
}
