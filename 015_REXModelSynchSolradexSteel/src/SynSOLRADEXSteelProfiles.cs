using System;
using System.Collections.Generic;
using Autodesk.SOLRADEX.SfX;
using RBCSSFXLib;
using REX.Common.Geometry;
using REX.ModelSynch.Data;
using REX.ModelSynch.Model;
using REX.ModelSynch;
using REX.ContentGenerator.Families;
using REX.ContentGenerator.Converters;
using Autodesk.REX.Common;
using RBCTCOMSERVERLib;
using SOLRADEX.GardeTro.RBCSGeometry;

namespace REX.ModelSynch.SolradexSteel
{
	internal class SynSOLRADEXSteelProfiles
	{
		//AutoCAD object
		IRbctAutoCAD m_tACad = null;
		//MCAD object
		IRbctRcad iRcad = null;
		// Reference model
		ReferenceModel refModel;
		// Unit converter
		SynSOLRADEXSteelUnitConverter unitConverter;
		// Utils
		SynSOLRADEXSteelUtils utils;
		// REX converter
		REXFamilyConverter fc;
		//Dictionaries with the steel materials and profiles
		IRbCSMaterialDictionary matDict;
		IRbCSProfileCSStorage profStor;
		//Profile creator
		SynSOLRADEXSteelProfileCreator profCreator;
		//Used for converting strings to numerics
		public IRbctUnitUtil utilUtilDoc;
		//Structures used for associating ectensions/dependencies
		public SynSOLRADEXSteelSections mySections;
		public SynSOLRADEXSteelMaterials myMaterials;
		// Group creator
		SynSOLRADEXSteelGroupCreator groupCreator;

		public SynSOLRADEXSteelProfiles(ref CadObjProxy A_Cad, ref REXFamilyConverter rfc)
		{
			m_tACad = (IRbctAutoCAD)A_Cad.GetComAutoCAD();
			iRcad = (IRbctRcad)A_Cad.GetComRcad();
			// Get unit variable (mm, m ? )
			short iUnits = (short)m_tACad.ActiveDocument.GetVariable("MEASUREMENT");
			bool bMetric;
			if (iUnits == 1)
				bMetric = true;
			else
				bMetric = false;
			// Create the unit converter
			unitConverter = new SynSOLRADEXSteelUnitConverter(bMetric);
			// Instantiate utils tools
			utils = new SynSOLRADEXSteelUtils(ref A_Cad, ref rfc);
			// Instantiate REX converter
			fc = rfc;
			// Instantiate Dictionaries with the steel materials and profiles
			matDict = iRcad.GetSteelMaterialDictionary();
			profStor = iRcad.GetSteelProfileCSStorage();
			// Instantiate Profile creator
			profCreator = new SynSOLRADEXSteelProfileCreator(ref A_Cad);
			// Get the unit util
			utilUtilDoc = iRcad.GetUnitUtil(ERbctAppplication.RBCT_APP_RCAD);
			// Create and init structures used for associating ectensions/dependencies
			mySections = new SynSOLRADEXSteelSections();
			string defMate = "";
			IRbCSMaterialDictionary dict = iRcad.GetSteelMaterialDictionary();
			if (dict != null)
				defMate = dict.GetDefaultMaterial(eRbCSObjectType.RBCS_UNIVERSAL_BEAM);
			myMaterials = new SynSOLRADEXSteelMaterials(defMate);
			// Instantiate Group creator
			groupCreator = new SynSOLRADEXSteelGroupCreator(ref A_Cad);
		}


		// ---------------------------------------------------
		public void CreateModel(ref ReferenceModel rm, ISynchronizationProgress progress)
		{
			// Store passed in ReferenceModel in a 'global' variable
			refModel = rm;

			//first take all profiles in a list
			List<SynSOLRADEXSteelProfile> m_listProfiles = new List<SynSOLRADEXSteelProfile>();
			// struct elements
			List<SynSOLRADEXSteelGroup> m_listGroups = new List<SynSOLRADEXSteelGroup>();

			// Any exception in the reading stages leaves the lists as filled so far; the creation
			// stage below still runs with whatever was collected.
			try
			{
				// Create level
				RefLevel level = new RefLevel();
				level.LevelName = "Reference Level";
				level.m_elevation = 0.0;
				refModel.Add(level);

				// create a selection set for AutoCAD with steel profiles
				string strSetName = "tmpSelSet";
				IRbctAcadSelectionSet s = null;
				int i = 1;
				// Selection-set names must be unique in the document, so Add throws while the name
				// is taken; the loop tries "tmpSelSet1", "tmpSelSet2", ... until one is free. It
				// never ends if Add keeps failing for any other reason.
				while (s == null)
				{
					try
					{
						s = m_tACad.ActiveDocument.SelectionSets.Add(strSetName + i.ToString());
					}
					catch
					{
						i++;
					}
				}
				try
				{
					s.Select(ERbctAcSelect.RBCT_AC_SELECT_ALL, Type.Missing, Type.Missing, Type.Missing, Type.Missing);
				}
				catch (Exception ex) { }
			
				// AutoCAD selection sets are indexed from 1, so the loop runs from 1 to Count
				// inclusive.
				for (i = 1; i <= s.Count; i++)
				{
					IRbctAcadEntity acEnt = s[i];

					if (acEnt.ObjectName == "RbCSMdlProfile")
					{
						// extract only steel profiles
						//load the profile
						SynSOLRADEXSteelProfile profile = new SynSOLRADEXSteelProfile();
						if (profCreator.Load(ref profile, acEnt.ObjectID, true))
						{
							m_listProfiles.Add(profile);
						}
					}

					if (acEnt.ObjectName == "RbCTMdlGroup")
					{
						// extract only groups
						SynSOLRADEXSteelGroup ASDgroup = new SynSOLRADEXSteelGroup();
						if (groupCreator.Load(ref ASDgroup, acEnt.ObjectID))
							m_listGroups.Add(ASDgroup);
					}
				}

				// The selection set was added to the document, so it is deleted here once every
				// entity has been read.
				s.Delete();

				//****************************************************
				// take all sections to see which are used in the model
				progress.SetStage(EnumProgressStage.NUM_1);

				//reinit
				mySections.Clear();

				// read the material
				int count = profStor.GetCount();
				for (i = 0; i < count; i++)
				{
					string name = "";
					name = profStor.GetSection(i);
					mySections.Add(name);
				}
				//see if they are used
				for (i = 0; i < mySections.Count; i++)
				{
					string name = mySections.GetSection(i).SOLRADEXSection;
					// A section is marked as used when at least one loaded profile carries exactly
					// the same name; the string comparison is case sensitive.
					for (int j = 0; j < m_listProfiles.Count; j++)
						if (name == m_listProfiles[j].m_section)
							mySections.GetSection(i).IsUsedInSOLRADEX = true;
				}

				//****************************************************
				// generate the names of the DDBB
				for (i = 0; i < mySections.Count; i++)
				{
					progress.Step();
					// Only sections used by a profile get a database name and family types, so
					// unused entries keep their initial values.
					if (mySections.GetSection(i).IsUsedInSOLRADEX)
					{
						string dBName = "";
						try
						{
							//try to read the name in the dictionary
							dBName = profStor.GetSectionDBName(i);
							//rename to look in the DDBB templates
							dBName = dBName + "pro";
							//store the name to identify it later
							mySections.SetSolradexNameDB(i, dBName);
						}
						catch (Exception ex) { }
						//then check whether it is a REX name
						if (dBName == null || dBName == "")
						{
							REXFamilyType rft = fc.GetEmptyFamilyOfAlias(EElementType.UNKNOWN, mySections.GetSection(i).SOLRADEXSection, ECategoryType.GEOMETRIC);
							fc.Settings.MultiSearch = false;
							List<REXDBDescription> lFound = fc.GetDBList(rft, utils.mPathProf, ECategoryType.GEOMETRIC);
							if (lFound.Count != 0)
							{
								dBName = lFound[0].DBName;
								mySections.SetSolradexNameDB(i, dBName);
							}
						}

						//create an empty REX profile to get information
						string secName = mySections.GetSection(i).SOLRADEXSection;
						REXFamilyType REXsec = fc.GetEmptyFamilyOfAlias(EElementType.COLUMN, secName, ECategoryType.GEOMETRIC);
						fc.Settings.MultiSearch = false;
						List<REXDBDescription> lFound1 = fc.GetDBList(REXsec, utils.mPathProf, ECategoryType.GEOMETRIC);
						if (lFound1.Count != 0)
						{
							REXSectionDBDescription dbRexSection = lFound1[0] as REXSectionDBDescription;
							dbRexSection.Directory = utils.mPathProf;
							REXFamilyType colFT = fc.GetFamily(dbRexSection, EElementType.COLUMN, EMaterial.DIMENSIONED, ECategoryType.GEOMETRIC);
							REXFamilyType beamFT = fc.GetFamily(dbRexSection, EElementType.BEAM, EMaterial.DIMENSIONED, ECategoryType.GEOMETRIC);
							//It's a rare case where the sections that are bigger than
							//they are thick are just in the wrong direction.
							//A way of catching this is to try to create the profile
							//one way and then choose the correct way.
							if (dbRexSection != null)
								if (colFT == null && dbRexSection.DIM3 == 0)
								{
									dbRexSection.DIM3 = dbRexSection.DIM2;
									dbRexSection.DIM2 = 0;
									colFT = fc.GetFamily(dbRexSection, EElementType.COLUMN, EMaterial.DIMENSIONED, ECategoryType.GEOMETRIC);
									beamFT = fc.GetFamily(dbRexSection, EElementType.BEAM, EMaterial.DIMENSIONED, ECategoryType.GEOMETRIC);
								}
							//store the RFTs
							mySections.SetREXFamilyTypes(i, colFT as REXFamilyType_Section, beamFT as REXFamilyType_Section);
						}
					}
				}

				//*****************************************************
				// take all materials to see which are used in the model
				progress.SetStage(EnumProgressStage.NUM_2);

				//reinit
				myMaterials.Clear();

				// read the material
				count = matDict.GetCount();
				for (i = 0; i < count; i++)
				{
					string matname = "";
					matname = matDict.GetMaterial(i);
					myMaterials.Add(matname);
				}
				//see if they are used
				for (i = 0; i < myMaterials.Count; i++)
				{
					string matname = myMaterials.GetMaterial(i).SOLRADEXMaterial;
					for (int j = 0; j < m_listProfiles.Count; j++)
						if (matname == m_listProfiles[j].m_material)
							myMaterials.GetMaterial(i).IsUsedInSOLRADEX = true;
				}

				//look for the correct name of the DDBB
				for (i = 0; i < myMaterials.Count; i++)
				{
					progress.Step();
					if (myMaterials.GetMaterial(i).IsUsedInSOLRADEX)
					{
						string dBName = "";
						try
						{
							//try to read the name in the dictionary
							dBName = matDict.GetMaterialDBName(i);
							//rename to look in the DDBB templates
							dBName = "Rmat" + dBName;
							//store the name to identify it later
							myMaterials.SetSolradexNameDB(i, dBName);
						}
						catch (Exception ex) { }
						//then check whether it is a REX name
						if (dBName == null || dBName == "")
						{
							REXFamilyType rft = fc.GetEmptyFamilyOfAlias(EElementType.UNKNOWN, myMaterials.GetMaterial(i).SOLRADEXMaterial, ECategoryType.MATERIAL);
							fc.Settings.MultiSearch = false;
							List<REXDBDescription> lFound = fc.GetDBList(rft, utils.mPathMate, ECategoryType.MATERIAL);
							if (lFound.Count != 0)
								myMaterials.SetSolradexNameDB(i, lFound[0].DBName);
						}
					}
				}
			}
			catch (Exception ex) { }

			// This is a separate try block, so a failure while reading still lets the members and
			// groups found so far be created.
			try
			{
				// create the columns, beams and braces
				progress.SetStage(EnumProgressStage.NUM_3A);

				for (int i = 0; i < m_listProfiles.Count; i++)
				{
					progress.Step();

					//select proper creation method depending on the type of the element
					switch (GetStructuralType(m_listProfiles[i]))
					{
						case EStructuralType.Column:
							RefColumn col = CreateRefColumn(m_listProfiles[i]);
							if (col != null)
								refModel.Add(col);
							break;

						case EStructuralType.Beam:
							RefBeam beam = CreateRefBeam(m_listProfiles[i]);
							if (beam != null)
								refModel.Add(beam);
							break;

						case EStructuralType.Brace:
							RefBrace brace = CreateRefBrace(m_listProfiles[i]);
							if (brace != null)
								refModel.Add(brace);
							break;

						default:
							break;
					}
				}

				// create the groups
				for (int i = 0; i < m_listGroups.Count; i++)
				{
					progress.Step();
					RefGroup group = CreateRefGroup(m_listGroups[i]);
					if (group != null)
						refModel.Add(group);
				}

			}
			catch (Exception ex) { }

		 }

		//-------------------------------------------------------------------------------------------
		private EStructuralType GetStructuralType(SynSOLRADEXSteelProfile profile)
		{
		   try
			{
				// Both end points are converted first so the elevation test and the angle below
				// use model units.
				Point3d ptOrg = unitConverter.ConvertFromApiSOLRADEX(profile.m_orgin);
				Point3d ptEnd = unitConverter.ConvertFromApiSOLRADEX(profile.endPoint);

				// bent
				if (profile.m_bend)
					return EStructuralType.Beam;

				// vert
				if (profile.IsVertical)
					return EStructuralType.Column;

				// If the elevation of both end points is basically equal, it is a beam,
				// regardless whats the angle with the X,Y plane
				if (Math.Abs(ptOrg.Z - ptEnd.Z) < 0.001)
					return EStructuralType.Beam;

				// horizon
				Point3d ptOrg_XY = new Point3d(ptOrg.X, ptOrg.Y, 0.0);
				Point3d ptEnd_XY = new Point3d(ptEnd.X, ptEnd.Y, 0.0);
				double elevDist = Math.Abs(ptOrg.Z - ptEnd.Z);
				// This is the angle to the XY plane. For example, a rise of 3 over a plan distance
				// of 4 gives atan(0.75) ≈ 36.9°, which makes it a brace.
				double angle = unitConverter.rad2deg(Math.Atan(elevDist / ptOrg_XY.DistTo(ptEnd_XY)));

				// Above 60° the member is a column, below 30° a beam, and from 30° to 60°
				// inclusive a brace.
				if (angle > 60.0)
					return EStructuralType.Column;
				else
					if (angle < 30.0)
						return EStructuralType.Beam;
					else
						return EStructuralType.Brace;
			}
			catch (Exception ex) { return EStructuralType.Brace; }
		}

		//-------------------------------------------------------------------------------------------
		public RefColumn CreateRefColumn(SynSOLRADEXSteelProfile profile)
		{
			try
			{
				RefColumn column;
				Matrix matrix = profile.matrix;
				Point3d p1 = new Point3d(0, 0, 0);
				// The member's local X axis runs along its length, so (0,0,0) and (length,0,0)
				// mapped through the matrix give the world start and end points.
				Point3d p2 = new Point3d(profile.m_length, 0, 0);
				matrix.ToWCS(ref p1);
				matrix.ToWCS(ref p2);
				REXxyz orgPoint = new REXxyz(unitConverter.ConvertFromApi(p1));
				REXxyz endPoint = new REXxyz(unitConverter.ConvertFromApi(p2));

				bool bSwapped = false;
				// A column must run upward, so the end points are swapped when the start is
				// higher. The section rotation sign and the mirror flag then follow bSwapped.
				if (orgPoint.z > endPoint.z)
				{
					REXxyz tmp = new REXxyz(orgPoint);
					orgPoint = new REXxyz(endPoint);
					endPoint = new REXxyz(tmp);
					bSwapped = true;
				}

				if (profile.IsVertical)
					column = new RefColumn(false); // not slanted
				else
					column = new RefColumn(true); // slanted

				// The drawing handle is used as the unique id, so the same member maps to the same
				// element on later synchronizations.
				IRbctAcadObject obj = m_tACad.ActiveDocument.ObjectIdToObject((int)profile.id);
				column.UnId = new SolradexUniqueId(obj.Handle);

				// Location and rotation
				if (profile.IsVertical)
				{
					column.location = new DataLocationPoint();
					((DataLocationPoint)column.location).Point = orgPoint;
					((DataLocationPoint)column.location).Rotation = bSwapped ? utils.CalcAlfa(profile) : -utils.CalcAlfa(profile);
					if (bSwapped) column.isMirrored = true;
				}
				else
				{
					column.location = new DataLocationCurve();
					((DataLocationCurve)column.location).curve = new SynLine();
					((DataLocationCurve)column.location).curve.SetEndPoint(0, orgPoint);
					((DataLocationCurve)column.location).curve.SetEndPoint(1, endPoint);
					column.sectRotation = bSwapped ? -utils.CalcAlfa(profile) : utils.CalcAlfa(profile);
				}

				// Levels and offsets
			   column.baseLevel.LevelRef = refModel.GetLevel(0);
				column.topLevel.LevelRef = refModel.GetLevel(0);
				// Store offsets
				column.baseLevel.Offset = orgPoint.z;
				column.topLevel.Offset = endPoint.z;

				// Section type
				column.SectionFT.ft = mySections.GetREXFamilyTypeSection(profile.m_section, true);
				// A member whose section or material has no family is left out of the model; null
				// makes the caller skip it.
				if (column.SectionFT.ft == null)
					return null;

				//Material type
			   REXMaterialDBDescription desMat = GetDescFromMaterial(profile.m_material);
				REXFamilyType fam = fc.GetFamily(desMat, EElementType.COLUMN, EMaterial.DIMENSIONED, ECategoryType.MATERIAL);
					column.MaterialFT.ft = fam as REXFamilyType_Material;
				if (column.MaterialFT.ft == null)
					return null;

				//constant parameters, if knowed.. cede the
				// change the parameters in the model from the SOLRADEX EDITOR
				column.analModelTop.SetParameter(-2); // perfect hinge
				column.analModelBottom.SetParameter(-4); // perfect Fixed

				return column;
			}
			catch (Exception ex) { }
			return null;
		}

		//--------------------------------------
		public RefBeam CreateRefBeam(SynSOLRADEXSteelProfile profile)
		{
			try
			{
				if (!profile.m_bend)
					 return CreateRefBeamLine(profile);

				return CreateRefBeamArc(profile);
			}
			catch (Exception ex) { }
			return null;
		}

		//--------------------------------------
		public RefBeam CreateRefBeamLine(SynSOLRADEXSteelProfile profile)
		{
		   try
			{
				RefBeam beam = new RefBeam();
				Matrix matrix = profile.matrix;
				Point3d p1 = new Point3d(0, 0, 0);
				Point3d p2 = new Point3d(profile.m_length, 0, 0);
				matrix.ToWCS(ref p1);
				matrix.ToWCS(ref p2);
				REXxyz ptOrg = new REXxyz(unitConverter.ConvertFromApi(p1));
				REXxyz ptEnd = new REXxyz(unitConverter.ConvertFromApi(p2));

				IRbctAcadObject obj = m_tACad.ActiveDocument.ObjectIdToObject((int)profile.id);
				beam.UnId = new SolradexUniqueId(obj.Handle);

				// Levels and offsets
				beam.baseLevel.LevelRef = refModel.GetLevel(0);
				// The line is stored from the end point back to the origin, and the offsets follow
				// that same order. The section rotation is negated to match the reversed
				// direction.
				beam.location.curve = new SynLine();
				beam.location.curve.SetEndPoint(0, ptEnd);
				beam.location.curve.SetEndPoint(1, ptOrg);
				beam.sectRotation = -utils.CalcAlfa(profile);
				// Store offsets
				beam.startOffset = ptEnd.z;
				beam.endOffset = ptOrg.z;
				// Store justification
				beam.justV.justType = 1 ;//elevation
				beam.justV.dJust = 0.0;
				beam.justH.justType = 0;
				beam.startExt = 0.0;
				beam.endExt = 0.0;

				// Section type
				beam.SectionFT.ft = mySections.GetREXFamilyTypeSection(profile.m_section, false);
				if (beam.SectionFT.ft == null)
					return null;

				//Material type
				REXMaterialDBDescription desMat = GetDescFromMaterial(profile.m_material);
				REXFamilyType fam = fc.GetFamily(desMat, EElementType.BEAM, EMaterial.DIMENSIONED, ECategoryType.MATERIAL);
				beam.MaterialFT.ft = fam as REXFamilyType_Material;
				if (beam.MaterialFT.ft == null)
					return null;

				return beam;
			}
			catch (Exception ex) { }
			return null;
		}

		//--------------------------------------
		public RefBeam CreateRefBeamArc(SynSOLRADEXSteelProfile profile)
		{
		   try
			{
				RefBeam beam = new RefBeam();
				REXxyz orgPoint = new REXxyz(unitConverter.ConvertFromApi(profile.m_orgin));
				REXxyz endPoint = new REXxyz(unitConverter.ConvertFromApi(profile.m_end));

				IRbctAcadObject obj = m_tACad.ActiveDocument.ObjectIdToObject((int)profile.id);
				beam.UnId = new SolradexUniqueId(obj.Handle);

				// Levels and offsets
				beam.baseLevel.LevelRef = refModel.GetLevel(0);
				beam.location.curve = new SynArc();
				beam.location.curve.SetEndPoint(0, orgPoint);
				beam.location.curve.SetEndPoint(1, endPoint);
				// Get the middle point of the arc
				Point3d orgP3d = new Point3d(profile.m_orgin);
				Point3d endP3d = new Point3d(profile.m_end);
				// The tangent is perpendicular to the chord in the bend plane, from the cross
				// product of the chord with the bend normal, and is unit length.
				Vector3d chord = new Vector3d(profile.m_orgin, profile.m_end);
				Vector3d tangent = new Vector3d(chord.ProdVector(profile.m_bendNormal));
				tangent.unitVector();

				Point3d midPtP3d = new Point3d( ((orgP3d.X + endP3d.X)/2),
																		 ((orgP3d.Y + endP3d.Y)/2),
																		 ((orgP3d.Z + endP3d.Z)/2));
				// The arc midpoint is the chord midpoint moved by bulge × chord / 2 along the
				// tangent. For example, a chord of 10 with bulge 0.5 moves it 2.5.
				midPtP3d.Move(tangent * profile.m_bulge * orgP3d.DistTo(endP3d) / 2);

				((SynArc)beam.location.curve).MidPoint = unitConverter.ConvertFromApi(midPtP3d);
				beam.sectRotation = utils.CalcAlfa(profile);
				// Store offsets
				beam.startOffset = orgPoint.z;
				beam.endOffset = endPoint.z;
				// Store justification
				beam.justV.justType = 1;//elevation
				beam.justV.dJust = 0.0;
				beam.justH.justType = 0;
				beam.startExt = 0.0;
				beam.endExt = 0.0;

				// Section type
				beam.SectionFT.ft = mySections.GetREXFamilyTypeSection(profile.m_section, false);
				if (beam.SectionFT.ft == null)
					return null;

				//Material type
				REXMaterialDBDescription desMat = GetDescFromMaterial(profile.m_material);
				REXFamilyType fam = fc.GetFamily(desMat, EElementType.BEAM, EMaterial.DIMENSIONED, ECategoryType.MATERIAL);
				beam.MaterialFT.ft = fam as REXFamilyType_Material;
				if (beam.MaterialFT.ft == null)
					return null;

				return beam;
			}
			catch (Exception ex) { }
			return null;
		}

		//-------------------------------------------------------------------------------------------
		public RefBrace CreateRefBrace(SynSOLRADEXSteelProfile profile)
		{
			try
			{
				RefBrace brace = new RefBrace();
				Matrix matrix = profile.matrix;
				Point3d p1 = new Point3d(0, 0, 0);
				Point3d p2 = new Point3d(profile.m_length, 0, 0);
				matrix.ToWCS(ref p1);
				matrix.ToWCS(ref p2);
				REXxyz orgPoint = new REXxyz(unitConverter.ConvertFromApi(p1));
				REXxyz endPoint = new REXxyz(unitConverter.ConvertFromApi(p2));

				IRbctAcadObject obj = m_tACad.ActiveDocument.ObjectIdToObject((int)profile.id);
				brace.UnId = new SolradexUniqueId(obj.Handle);

				// Levels and offsets
		   brace.referenceLevel.LevelRef = refModel.GetLevel(0);
				((DataLocationCurve)brace.location).curve = new SynLine();
				((DataLocationCurve)brace.location).curve.SetEndPoint(0, orgPoint);
				((DataLocationCurve)brace.location).curve.SetEndPoint(1, endPoint);
				brace.sectRotation = utils.CalcAlfa(profile);
				// Store extensions
				brace.startExt = 0.0;
				brace.endExt = 0.0;

				// Section type
				brace.SectionFT.ft = mySections.GetREXFamilyTypeSection(profile.m_section, false);
				if (brace.SectionFT.ft == null)
					return null;

				//Material type
				REXMaterialDBDescription desMat = GetDescFromMaterial(profile.m_material);
				// Braces look up their material with the beam element type.
				REXFamilyType fam = fc.GetFamily(desMat, EElementType.BEAM, EMaterial.DIMENSIONED, ECategoryType.MATERIAL);
				brace.MaterialFT.ft = fam as REXFamilyType_Material;
				if (brace.MaterialFT.ft == null)
					return null;

				return brace;
			}
			catch (Exception ex) { }
			return null;
		}

					   //***********************************************************************
		public REXSectionDBDescription GetDescFromSection(string strSec)
		{
			try
			{
				//get the name
				string strName = "";
				strName = mySections.GetSOLRADEXNameDB(strSec);

				//create the DB description, that is used to look in the Data Bases
				REXSectionDBDescription desSect = new REXSectionDBDescription(strName);
				desSect.Directory = utils.mPathProf;

				// separate the "HEA 200" in two strings
				string[] sProf = strSec.Split(' ');
				if (sProf.Length < 2) return null;

				// separate the sizes
				string[] pSs = sProf[1].Split('x');
				desSect.Description.NAME = sProf[0];
				if (pSs.Length > 0)
				{
					double d = 0;
					utilUtilDoc.String2Numeric(pSs[0], ref d, ERbctUnitsType.RBCT_UT_LENGTH);
					desSect.Description.DIM1 = d;
				}
				else
				{
					desSect.Description.DIM1 = 0;
				}

				if (pSs.Length > 1)
				{
					double d = 0.0;
					utilUtilDoc.String2Numeric(pSs[1], ref d, ERbctUnitsType.RBCT_UT_LENGTH);
					desSect.Description.DIM2 = d;
				}
				else
				{
					desSect.Description.DIM2 = 0.0;
				}

				if (pSs.Length > 2)
				{
					double d = 0;
					utilUtilDoc.String2Numeric(pSs[2], ref d, ERbctUnitsType.RBCT_UT_LENGTH);
					desSect.Description.DIM3 = d;
				}
				else
				{
					desSect.Description.DIM3 = 0.0;
				}
				return desSect;
			}
			catch (Exception ex) { }
			return null;
		}

		//***********************************************************************
		public REXMaterialDBDescription GetDescFromMaterial(string strMat)
		{
			try
			{
				// get the dictionary and take the name from the SOLRADEX name
				string strName = "";
				// The material name stored for the database is used to build the description, and
				// the drawing name is kept as NAME.
				strName = myMaterials.GetSOLRADEXNameDB(strMat);

				// create a REX material using the name in the Database
				REXMaterialDBDescription desMat = new REXMaterialDBDescription(strName);
				desMat.Directory = utils.mPathMate;
				desMat.Description.NAME = strMat;
				return desMat;
			}
			catch (Exception ex) { }
			return null;
		}

		//***********************************************************************
		public RefGroup CreateRefGroup(SynSOLRADEXSteelGroup asdgroup)
		{
		   try
			{
				RefGroup refgroup = new RefGroup();
				refgroup.GroupName = asdgroup.m_name;
				for (int i = 0; i < asdgroup.count; i++)
				{
					long Id = asdgroup.membersArr[i];

					//look for a candidate element
					IRbctAcadObject obj = m_tACad.ActiveDocument.ObjectIdToObject((int)Id);

					// Only members whose object name is "RbCSDOProfile" are added. Ids that are
					// not in the reference model, because the member was skipped or failed, are
					// left out silently.
					if (obj.ObjectName == "RbCSDOProfile")
					{
						SolradexUniqueId RexUnId = new SolradexUniqueId(obj.Handle);
						RefElementBase el = refModel.GetElemFromUnId(RexUnId);
						if (el != null)
						{
							refgroup.AddElementToGroup(ref el);
						}
					}
				}
				return refgroup;
			}
			catch (Exception ex) { }

			return null;
		}

	}
}
