/*
 * Builds, updates and removes a stiffened beam-to-column steel connection as a Revit family
 * instance. SetConnectionFromSelection sorts the selection, reuses a stored connection record when
 * one matches the two members, assigns beam and column through AssignMembers and then runs
 * AnalyzeGeometry. AnalyzeGeometry checks the sections through ReadSections and computes the local
 * system, origin, contact face and offsets. CreateConnectionElement replaces any earlier
 * connection instance, places a new one on the column face and saves id lists on both members and
 * dimensions on the connection. Every LoadFromHost, SaveToHost or RemoveFromHost call reads or
 * writes whatever the Kind and SerializeContext set just before it select, so those assignments
 * must always precede the call.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using System.Windows.Forms;
using REX.Common;
using REX.Common.Revit.Steel.Connections;
using REX.Common.Revit.Geometry;
using REX.Common.Geometry;
using REX.Common.Steel.Connections;
using Autodesk.REX.Common;
using REX.DSteelConnB2CEP;
using REX.DSteelConnB2CEP.Resources.Strings;
using Autodesk.Revit.DB;
using Autodesk.Revit.DB.Structure;
using ConnectionContracts;
using ExtensionAccessor;

namespace SteelConnections
{
	/// <summary>
	/// Class represents REX extension object. It creates connection B2CEP. It is inherited from the class REXConnectionBaseFactory_RVT.
	/// </summary>
	internal class BeamColumnConnectionFactory : REXConnectionBaseFactory_RVT<Data, BoltLibrarySync.RevitConnectionData, StiffenedConnection, SteelConnectionExtension>
    {
        /// <summary>
        /// Category id of structural connections.
        /// </summary>
        private const int StructuralConnectionsCategoryId = -2009030;

        /// <summary>
        /// Built-in parameter id of the beam extension set by the front plate.
        /// </summary>
        private const int BeamExtensionParameterId = -1001559;

        /// <summary>
        /// Section type value of an I section.
        /// </summary>
        private const int ISectionType = 5;

        /// <summary>
        /// Layout construction options used by this connection.
        /// </summary>
        private const long LayoutConstructionOptions = 32832L;

        /// <summary>
        /// Constructor of the factory. It calls base constructor.
        /// </summary>
        /// <param name="Extension">Main extension managing connections.</param>
        public BeamColumnConnectionFactory(REXExtension Extension)
            : base(Extension)
        {           
        }

        /// <summary>
        /// Returns connection represented in Revit.
        /// </summary>
        /// <returns>Connection represented in Revit.</returns>
        private StiffenedConnection GetConnection()
        {
            // Every builder and setting used in this class is reached through this accessor, so
            // all reads and writes land on the one connection object held by the base factory and
            // persist between calls such as SetConnectionFromSelection and
            // CreateConnectionElement.
            return base.Connection;
        }

        /// <summary>
        /// Returns additional data of connection.
        /// </summary>
        /// <returns>Additional data.</returns>
        private BoltLibrarySync.RevitConnectionData GetRevitData()
        {
            return base.RevitData;
        }

        /// <summary>
        /// Returns selected connections, columns and beams.
        /// </summary>
        /// <returns>Selected elements of these categories.</returns>
        private List<FamilyInstance> GetSelectedMembers()
        {
            // Collects the members OnClear works on; the result keeps the order of
            // SelectedElements and may be empty.
            List<FamilyInstance> list = new List<FamilyInstance>();

            foreach (Element element in SelectedElements)
            {
                // Elements that are not family instances, such as system families, fall out here
                // without an error.
                FamilyInstance instance = element as FamilyInstance;

                if (instance != null)
                {
                    int categoryId = instance.Category.Id.IntegerValue;

                    // Only structural connection, column and framing instances pass; any other
                    // category is ignored, so OnClear acts only on these three kinds.
                    if (categoryId == StructuralConnectionsCategoryId || categoryId == (int)BuiltInCategory.OST_StructuralColumns || categoryId == (int)BuiltInCategory.OST_StructuralFraming)
                    {
                        list.Add(instance);
                    }
                }
            }

            return list;
        }

        /// <summary>
        /// Assigns the beam and the column of the connection.
        /// </summary>
        /// <param name="first">First member.</param>
        /// <param name="second">Second member.</param>
        private void AssignMembers(FamilyInstance first, FamilyInstance second)
        {
            // Both start as null so a missing role can be detected after the type checks below.
            FamilyInstance beam = null;
            FamilyInstance column = null;

            // A brace is accepted as the beam role, so a brace framing into a column is handled
            // like a beam.
            if (first.StructuralType == StructuralType.Beam || first.StructuralType == StructuralType.Brace)
            {
                beam = first;
            }

            if (first.StructuralType == StructuralType.Column)
            {
                column = first;
            }

            // The second member is tested after the first, so when both have the same type the
            // second one wins; for example, two columns leave beam null and the method throws
            // BeamNotFound.
            if (second.StructuralType == StructuralType.Column)
            {
                column = second;
            }

            if (second.StructuralType == StructuralType.Beam || second.StructuralType == StructuralType.Brace)
            {
                beam = second;
            }

            // The order of the two arguments does not matter, because the roles come only from
            // StructuralType; a beam and a column in either order give the same assignment.
            if (beam == null)
            {
                throw new ConnectionGenerationException(Texts.BeamNotFound());
            }

            if (column == null)
            {
                throw new ConnectionGenerationException(Texts.ColumnNotFound());
            }

            // FirstSetting keeps the beam id and SecondSetting the column id; these integers are
            // saved with the connection and read back by OnClear and SetConnectionFromSelection to
            // find the members again.
            GetConnection().StiffenerBuilder.BeamInstance = beam;
            GetConnection().FirstSetting = beam.Id.IntegerValue;
            GetConnection().FrontPlateBuilder.ColumnInstance = column;
            GetConnection().SecondSetting = column.Id.IntegerValue;
        }

        /// <summary>
        /// Checks materials and sections of the members and writes them to data.
        /// </summary>
        /// <param name="beamElement">Analysed beam.</param>
        /// <param name="beam">Beam element.</param>
        /// <param name="columnElement">Analysed column.</param>
        /// <param name="column">Column element.</param>
        private void ReadSections(REXElement beamElement, FamilyInstance beam, REXElement columnElement, FamilyInstance column)
        {
            // The family material must be steel before the assigned material is looked at, so a
            // concrete or timber family is rejected even if its material is empty.
            if (REXGeomUtility.GetFamilyMaterial(beam) != StructuralMaterialType.Steel)
            {
                throw new ConnectionGenerationException(Texts.BeamNotSteel());
            }

            if (REXGeomUtility.GetFamilyMaterial(column) != StructuralMaterialType.Steel)
            {
                throw new ConnectionGenerationException(Texts.ColumnNotSteel());
            }

            // GetMaterial can give null, which is not an error: the name is then stored as a
            // by-category placeholder instead of rejecting the member.
            Material beamMaterial = ConnectionAnalyzer.GetMaterial(beam);
            Material columnMaterial = ConnectionAnalyzer.GetMaterial(column);

            if (beamMaterial == null)
            {
                ThisMainExtension.ThisData.Beam.Section.materialName = "<By Category>";
            }
            else
            {
                // A material that is set but is not a MaterialSteel is rejected, unlike the null
                // case above.
                MaterialSteel beamSteel = beamMaterial as MaterialSteel;

                if (beamSteel == null)
                {
                    throw new ConnectionGenerationException(Texts.BeamMaterialNotSteel());
                }

                ThisMainExtension.ThisData.Beam.Section.materialName = beamSteel.Name;
            }

            if (columnMaterial == null)
            {
                ThisMainExtension.ThisData.Column.materialName = "<By Category>";
            }
            else
            {
                MaterialSteel columnSteel = columnMaterial as MaterialSteel;

                if (columnSteel == null)
                {
                    throw new ConnectionGenerationException(Texts.ColumnMaterialNotSteel());
                }

                ThisMainExtension.ThisData.Column.materialName = columnSteel.Name;
            }

            // Family and type names are copied so the data shows which profile each member uses.
            ThisMainExtension.ThisData.Column.familyName = column.Symbol.Family.Name;
            ThisMainExtension.ThisData.Beam.Section.familyName = beam.Symbol.Family.Name;
            ThisMainExtension.ThisData.Column.name = column.Name;
            ThisMainExtension.ThisData.Beam.Section.name = beam.Name;

            // The interface value of one length unit is the divisor for every dimension below; for
            // example, if it were 1000, a depth h of 300 would be stored as 0.3 in the data.
            double unit = ThisExtension.Units.Interface(1.0, REXUnits.EnumUnits.ut_Length, REXInterfaceType.i_install);
            // The casts require the analysed sections to be REXSectionParams; any other section
            // class raises an InvalidCastException here rather than a
            // ConnectionGenerationException.
            REXSectionParams beamSection = (REXSectionParams)beamElement.sectionBase;
            REXSectionParams columnSection = (REXSectionParams)columnElement.sectionBase;

            if ((int)beamSection.type != ISectionType || Math.Abs(beamSection.Dimens.bf - beamSection.Dimens.bf2) > REXGeomUtilityBase.Epsilon || Math.Abs(beamSection.Dimens.tf - beamSection.Dimens.tf2) > REXGeomUtilityBase.Epsilon)
            {
                throw new ConnectionGenerationException(Texts.InvalidBeamSection());
            }

            if ((int)columnSection.type != ISectionType || Math.Abs(columnSection.Dimens.bf - columnSection.Dimens.bf2) > REXGeomUtilityBase.Epsilon || Math.Abs(columnSection.Dimens.tf - columnSection.Dimens.tf2) > REXGeomUtilityBase.Epsilon)
            {
                throw new ConnectionGenerationException(Texts.InvalidColumnSection());
            }

            // Only h, bf, b, tf and tw are copied; bf2 and tf2 are not needed because the checks
            // above made them equal to bf and tf.
            ThisMainExtension.ThisData.Beam.Section.Dimens.h = beamSection.Dimens.h / unit;
            ThisMainExtension.ThisData.Beam.Section.Dimens.bf = beamSection.Dimens.bf / unit;
            ThisMainExtension.ThisData.Beam.Section.Dimens.b = beamSection.Dimens.b / unit;
            ThisMainExtension.ThisData.Beam.Section.Dimens.tf = beamSection.Dimens.tf / unit;
            ThisMainExtension.ThisData.Beam.Section.Dimens.tw = beamSection.Dimens.tw / unit;
            ThisMainExtension.ThisData.Column.Dimens.h = columnSection.Dimens.h / unit;
            ThisMainExtension.ThisData.Column.Dimens.bf = columnSection.Dimens.bf / unit;
            ThisMainExtension.ThisData.Column.Dimens.b = columnSection.Dimens.b / unit;
            ThisMainExtension.ThisData.Column.Dimens.tf = columnSection.Dimens.tf / unit;
            ThisMainExtension.ThisData.Column.Dimens.tw = columnSection.Dimens.tw / unit;
        }

        /// <summary>
        /// Analyses the geometry of the beam and the column and sets the position of the connection.
        /// </summary>
        private void AnalyzeGeometry()
        {
            // Epsilon is a static tolerance on REXGeomUtilityBase, so this value governs every
            // later comparison in this class, including the section checks, the parallel test, the
            // angle checks and ExtendColumnIfNeeded, and stays set after this method returns.
            REXGeomUtilityBase.Epsilon = 0.005;
            // Relies on AssignMembers having run first; without it both instances are null and the
            // analysis below fails.
            FamilyInstance beam = GetConnection().StiffenerBuilder.BeamInstance;
            FamilyInstance column = GetConnection().FrontPlateBuilder.ColumnInstance;
            REXAnalyseElement analyser = new REXAnalyseElement(CommandData);
            REXElement beamElement = analyser.GetElemSteel(beam);
            REXElement columnElement = analyser.GetElemSteel(column);

            // A member the analyser cannot turn into a steel element is reported as an invalid
            // section, the same message ReadSections gives for a non-I profile.
            if (beamElement == null)
            {
                throw new ConnectionGenerationException(Texts.InvalidBeamSection());
            }

            if (columnElement == null)
            {
                throw new ConnectionGenerationException(Texts.InvalidColumnSection());
            }

            // Sections are read (and checked) before the axes are analysed; upperPoint and
            // lowerPoint below take the beam's depth in the host's units from the analysed beam.
            ReadSections(beamElement, beam, columnElement, column);

            // These four points are filled by reference; the beam ends are overwritten twice more
            // below as the analysis refines them.
            REXxyz beamStart = null;
            REXxyz beamEnd = null;
            REXxyz columnStart = null;
            REXxyz columnEnd = null;

            // The column centre line is read first because its direction defines the vertical axis
            // of the connection system.
            if (!ConnectionAnalyzer.GetGlobalCenterLineLocationBased(column, columnElement, ref columnStart, ref columnEnd, true, false))
            {
                throw new ConnectionGenerationException(Texts.InvalidColumnPosition());
            }

            if (!ConnectionAnalyzer.GetGlobalCenterLineLocationBased(beam, beamElement, ref beamStart, ref beamEnd, false, false))
            {
                throw new ConnectionGenerationException(Texts.InvalidBeamPosition());
            }

            // Vectors run from start to end of each centre line; only their directions are used
            // here.
            REXxyz beamVector = beamEnd - beamStart;
            REXxyz columnVector = columnEnd - columnStart;
            // The dot product of the two unit vectors is near plus or minus one only when the
            // members are parallel; for example, a vertical column with a horizontal beam gives 0
            // and passes, while a beam along the column axis gives 1 and is rejected.
            double dot = beamVector.GetUnitVector().DotProduct(columnVector.GetUnitVector());

            // Rejecting parallel members also keeps the cross product below from being a zero
            // vector.
            if (Math.Abs(Math.Abs(dot) - 1.0) < REXGeomUtilityBase.Epsilon)
            {
                throw new ConnectionGenerationException(Texts.MembersNotConnected());
            }

            // A column drawn from top to bottom is flipped, and its end points are passed to
            // Replace with it, so that axisZ points upward and columnStart and columnEnd agree
            // with the flipped vector.
            if (columnVector.z < 0.0)
            {
                columnVector *= -1.0;
                RexRevitConnectionAnalyzer.Replace<REXxyz>(ref columnStart, ref columnEnd);
            }

            // The frame is built right-handed from the column and beam: X is beam cross Z and Y is
            // Z cross X. For example, Z (0,0,1) and beam (1,0,0) give X (0,-1,0) and Y (1,0,0), so
            // Y runs along the beam in plan.
            REXxyz axisZ = columnVector.GetUnitVector();
            REXxyz axisX = beamVector.GetUnitVector().ProductVector(axisZ).GetUnitVector();
            REXxyz axisY = axisZ.ProductVector(axisX).GetUnitVector();
            // The system is anchored at the column start; the beam centre line is re-read after
            // this, so this call has to come first.
            ConnectionAnalyzer.SetConnectionLCS(axisX, axisY, axisZ, columnStart);

            // The beam centre line is read again with different flags now that the connection
            // system exists, replacing the ends found before.
            if (!ConnectionAnalyzer.GetGlobalCenterLineLocationBased(beam, beamElement, ref beamStart, ref beamEnd, true, true))
            {
                throw new ConnectionGenerationException(Texts.InvalidBeamPosition());
            }

            // The two centre lines must cross; a beam that passes beside the column is rejected as
            // not connected.
            if (!ConnectionAnalyzer.IsLineCrossingLine(columnStart, columnEnd, beamStart, beamEnd, false))
            {
                throw new ConnectionGenerationException(Texts.MembersNotConnected());
            }

            // Starts as true and is overwritten by reference; it decides the mirroring of the
            // stiffener and the side of the column face.
            bool reversed = true;

            // This call may move all four end points onto the column profile and updates reversed,
            // so every point used from here on comes from it.
            if (!ConnectionAnalyzer.GetLocLineOnProfInterWithEl(columnElement, ref beamStart, ref beamEnd, ref columnStart, ref columnEnd, ref reversed, RexRevitConnectionAnalyzer.ELCS.GCS))
            {
                throw new ConnectionGenerationException(Texts.InvalidBeamPosition());
            }

            // The column segment is extended beyond both ends by part of the beam depth so that a
            // beam meeting the column at or near its top or bottom still yields a crossing point
            // below.
            REXxyz upperPoint = beamElement.sectionBase.Dimens.h * axisZ + columnEnd;
            REXxyz lowerPoint = columnStart - beamElement.sectionBase.Dimens.h / 2.0 * axisZ;
            // CreateConnectionElement later copes the beam in the direction opposite to this flag,
            // so mirroring set here also selects the cope side.
            GetConnection().StiffenerBuilder.IsMirrored = reversed;

            // For a reversed connection the Y basis of the connection transform is set to the
            // negative of axisY; the face normal near the end of this method is built from that
            // basis.
            if (reversed)
            {
                TransformDbl transform = ConnectionAnalyzer.TransformObj;
                transform.BasisY = new double[] { -axisY.x, -axisY.y, -axisY.z };
            }

            double[] crossPoint;

            // The crossing point of the extended column segment with the beam line is the
            // reference for the origin, the offsets and the beam angle; no crossing means the
            // members are not connected.
            if (!REXGeomUtilityBase.PointCorssLine3D(lowerPoint.getDblArray(), upperPoint.getDblArray(), beamStart.getDblArray(), beamEnd.getDblArray(), true, out crossPoint))
            {
                throw new ConnectionGenerationException(Texts.MembersNotConnected());
            }

            REXxyz intersection = new REXxyz(crossPoint);
            REXxyz boxStart = null;
            REXxyz boxEnd = null;
            // The beam's bounding centre line is reordered to run the same way as beamStart to
            // beamEnd, so boxStart is the beam end nearest the column.
            ConnectionAnalyzer.GetCenterBoxLine(beamElement, ref boxStart, ref boxEnd, RexRevitConnectionAnalyzer.ELCS.GCS);
            ConnectionAnalyzer.OrderLineDueToLine(ref boxStart, ref boxEnd, beamStart, beamEnd);
            // distance is the gap from the beam box end to the column axis crossing, and it
            // becomes StiffenerBuilder.Thickness in base units.
            double distance = boxStart.SubstractVector(intersection).GetLength();
            // CheckLength is turned off here, so the limit test below does not throw on this path.
            GetConnection().StiffenerBuilder.CheckLength = false;

            REXSectionParams columnSection = (REXSectionParams)columnElement.sectionBase;
            double limit;

            // The limit depends on the side the beam end lies relative to the crossing: five times
            // the column flange thickness in one case, the full column depth in the other; for
            // example, tf 0.02 gives a limit of 0.1.
            if (ConnectionAnalyzer.IsLineOrientedAs(intersection, boxStart, boxStart, beamEnd))
            {
                limit = 5.0 * columnSection.Dimens.tf;
            }
            else
            {
                limit = columnSection.Dimens.h;
            }

            // Rejects a beam end farther than the limit from the column axis only while
            // CheckLength is true.
            if (distance > limit && GetConnection().StiffenerBuilder.CheckLength)
            {
                throw new ConnectionGenerationException(Texts.MembersNotConnected());
            }

            // The gap is stored in base units through Units.Base, the reverse of the Interface
            // conversion used elsewhere in this class.
            GetConnection().StiffenerBuilder.Thickness = ThisExtension.Units.Base(distance, REXUnits.EnumUnits.ut_Length, REXInterfaceType.i_install);
            // OffsetX is the distance from the column end to the crossing, made negative when the
            // crossing lies off the column segment; for example, a crossing 0.2 beyond the top end
            // gives -0.2.
            distance = columnEnd.SubstractVector(intersection).GetLength();

            if (!REXGeomUtilityBase.PointOnLine(columnStart, columnEnd, intersection))
            {
                distance *= -1.0;
            }

            GetConnection().FrontPlateBuilder.OffsetX = ThisExtension.Units.Base(distance, REXUnits.EnumUnits.ut_Length, REXInterfaceType.i_install);
            // OffsetY is the distance from the column start and is never negative.
            distance = intersection.SubstractVector(columnStart).GetLength();
            GetConnection().FrontPlateBuilder.OffsetY = ThisExtension.Units.Base(distance, REXUnits.EnumUnits.ut_Length, REXInterfaceType.i_install);

            // The normal comes from the transform's Y basis, including the negation applied above
            // for a reversed connection.
            REXxyz normal = new REXxyz(ConnectionAnalyzer.TransformObj.BasisY);
            // Rotations and profiles are checked with the end points as adjusted by the profile
            // intersection above.
            CheckAnglesAndProfiles(beamElement, columnElement, columnStart, columnEnd, beamStart, beamEnd);
            double angle = ConnectionAnalyzer.GetAngleOfCurveInConnection(intersection, beamEnd);
            // The column face whose normal matches is the host face on which
            // CreateConnectionElement places the family instance.
            Face face = ConnectionAnalyzer.getFaceOfNormal(normal, column, true);
            // The origin is moved from the column axis by half the column depth along the normal,
            // so it lies on the column face; for example, a depth of 0.3 moves it 0.15.
            REXxyz shift = normal * (columnSection.Dimens.h / 2.0);
            intersection = shift + intersection;
            GetConnection().Origin = intersection;
            GetConnection().ContactFace = face;
            // The beam angle is stored with its sign reversed.
            ThisMainExtension.ThisData.Beam.angle = -angle;
        }

        /// <summary>
        /// Checks the rotation of the members and sets their profiles in the connection system.
        /// </summary>
        /// <param name="beamElement">Analysed beam.</param>
        /// <param name="columnElement">Analysed column.</param>
        /// <param name="columnStart">Start of the column axis.</param>
        /// <param name="columnEnd">End of the column axis.</param>
        /// <param name="beamStart">Start of the beam axis.</param>
        /// <param name="beamEnd">End of the beam axis.</param>
        private void CheckAnglesAndProfiles(REXElement beamElement, REXElement columnElement, REXxyz columnStart, REXxyz columnEnd, REXxyz beamStart, REXxyz beamEnd)
        {
            // Each angle is the rotation of a member's profile about its own axis as measured from
            // its end points.
            double columnAngle = ConnectionAnalyzer.GetAngleOfEl(columnStart, columnEnd, columnElement);
            double beamAngle = ConnectionAnalyzer.GetAngleOfEl(beamStart, beamEnd, beamElement);

            // A member may be unrotated or turned by half a turn, within Epsilon; for example, a
            // column rotated by a quarter turn (about 1.571) is rejected, while one rotated by
            // 3.1416 passes.
            if (Math.Abs(columnAngle) > REXGeomUtilityBase.Epsilon && Math.Abs(Math.Abs(columnAngle) - Math.PI) > REXGeomUtilityBase.Epsilon)
            {
                throw new ConnectionGenerationException(Texts.InvalidColumnPosition());
            }

            if (Math.Abs(beamAngle) > REXGeomUtilityBase.Epsilon && Math.Abs(Math.Abs(beamAngle) - Math.PI) > REXGeomUtilityBase.Epsilon)
            {
                throw new ConnectionGenerationException(Texts.InvalidBeamPosition());
            }

            // Both profiles are expressed in the connection's local system; the column outline is
            // taken between columnStart and beamEnd as shown.
            GetConnection().StiffenerBuilder.ContourPoints = ConnectionAnalyzer.GetProfileInLocalConnection(beamStart, beamEnd, beamElement, false);
            GetConnection().FrontPlateBuilder.Outline = ConnectionAnalyzer.GetProfileInLocalConnection(columnStart, beamEnd, columnElement, false);
            // Recalculate2Base returns nothing, so it converts the point lists handed to it, and
            // it must run after the lists are assigned.
            base.Recalculate2Base(GetConnection().StiffenerBuilder.ContourPoints);
            base.Recalculate2Base(GetConnection().FrontPlateBuilder.Outline);
        }

        /// <summary>
        /// Creates connection.
        /// </summary>
        public override REXRvtSteelConnection<Data, BoltLibrarySync.RevitConnectionData, StiffenedConnection, SteelConnectionExtension> CreateConnectionObject()
        {
            // The base factory uses this to create the connection object that GetConnection later
            // returns.
            return new StiffenedConnection(this);
        }

        /// <summary>
        /// Returns empty data object.
        /// </summary>
        public override REXRevitData CreateRevitDataObject()
        {
            // Creates the data object from which RevitData serves the steel material names and
            // family list.
            return new BoltLibrarySync.RevitConnectionData(base.ThisExtension);
        }

        /// <summary>
        /// Returns description of this connection.
        /// </summary>
        public override string GetGenerationDescription()
        {
            return Texts.GenerationDescription();
        }

        /// <summary>
        /// Returns description of this module (connection).
        /// </summary>
        public override string GetModuleDescription()
        {
            return Texts.ModuleDescription();
        }

        /// <summary>
        /// Updates dialogs to data.
        /// </summary>
        public override void SetDataParameters()
        {
            // Holds the general connection data that the weld sizes at the end of the first branch
            // are written into.
            Data data = ThisMainExtension.ThisData;

            /// Set paramatrization to data.
            RevitData.SetDatabasesToData();
            
            // New connections get defaults derived from the member sections; legacy connections
            // keep their stored values and only have unknown material names replaced. Both
            // branches use MaterialSteelNames[0], so the list must not be empty.
            if (!GetConnection().UseLegacyLayout)
            {
                data.Global.isFromStructure = true;
                data.Global.defComponentMaterialName= RevitData.MaterialSteelNames[0];

                // The front plate takes the column width as its width, the beam depth as its
                // height and the column flange thickness as its thickness.
                GetConnection().ConnectorBuilder.FrontPlate.Params.Dimens.dimX = GetConnection().FrontPlateBuilder.ColumnSection.Dimens.b;
                GetConnection().ConnectorBuilder.FrontPlate.Params.Dimens.dimY = GetConnection().StiffenerBuilder.Beam.Section.Dimens.h;
                GetConnection().ConnectorBuilder.FrontPlate.Params.Dimens.thick = GetConnection().FrontPlateBuilder.ColumnSection.Dimens.tf;
                GetConnection().ConnectorBuilder.FrontPlate.Params.Dimens.materialName = RevitData.MaterialSteelNames[0];

                // One horizontal bolt spacing of 0.7 times the plate width; for example, a width
                // of 0.2 gives a single spacing of 0.14.
                double dis = GetConnection().ConnectorBuilder.FrontPlate.Params.Dimens.dimX * 0.7;
                GetConnection().BoltBuilder.BoltParameters.horSpac = new List<double>(new double[] { dis });
                // The vertical spacings are rebuilt from scratch so earlier values do not
                // accumulate.
                GetConnection().BoltBuilder.BoltParameters.verSpac.Clear();
                // Vertical spacing spreads the plate height less 0.1 over rows minus one gaps; for
                // example, height 0.5 with 5 rows gives 0.4 / 4 = 0.1 and four entries. With one
                // row the divisor is zero, the double result is infinite and the loop adds
                // nothing.
                dis = (GetConnection().ConnectorBuilder.FrontPlate.Params.Dimens.dimY - 0.1) / (GetConnection().BoltBuilder.BoltParameters.rows - 1);

                for (int i = 0; i < GetConnection().BoltBuilder.BoltParameters.rows - 1; i++)
                {
                    GetConnection().BoltBuilder.BoltParameters.verSpac.Add(dis);
                }

                // The upper plate spans half the beam depth, sits half a vertical spacing from its
                // reference and is half the column width minus the web thickness wide; it is
                // prepared but left switched off.
                GetConnection().UpperPlateBuilder.CurrentPlate.Params.Dimens.dimY = GetConnection().StiffenerBuilder.Beam.Section.Dimens.h / 2;
                GetConnection().UpperPlateBuilder.CurrentPlate.pos = dis / 2;
                GetConnection().UpperPlateBuilder.CurrentPlate.Params.Dimens.dimX = GetConnection().FrontPlateBuilder.ColumnSection.Dimens.b / 2 - GetConnection().FrontPlateBuilder.ColumnSection.Dimens.tw;
                GetConnection().UpperPlateBuilder.CurrentPlate.Params.Dimens.materialName = RevitData.MaterialSteelNames[0];
                GetConnection().UpperPlateBuilder.CurrentPlate.Params.Dimens.thick = GetConnection().FrontPlateBuilder.ColumnSection.Dimens.tf;
                GetConnection().UpperPlateBuilder.CurrentPlate.exist = false;

                // The lower plate copies the upper plate's size and position and is also left
                // switched off.
                GetConnection().LowerPlateBuilder.CurrentPlate.Params.Dimens.dimY = GetConnection().UpperPlateBuilder.CurrentPlate.Params.Dimens.dimY;
                GetConnection().LowerPlateBuilder.CurrentPlate.pos = dis / 2;
                GetConnection().LowerPlateBuilder.CurrentPlate.Params.Dimens.dimX = GetConnection().UpperPlateBuilder.CurrentPlate.Params.Dimens.dimX;
                GetConnection().LowerPlateBuilder.CurrentPlate.Params.Dimens.materialName = RevitData.MaterialSteelNames[0];
                GetConnection().LowerPlateBuilder.CurrentPlate.Params.Dimens.thick = GetConnection().FrontPlateBuilder.ColumnSection.Dimens.tf;
                GetConnection().LowerPlateBuilder.CurrentPlate.exist = false;

                GetConnection().LowerFlangeBuilder.SelectBracket().materialName = RevitData.MaterialSteelNames[0];
                GetConnection().UpperFlangeBuilder.SelectBracket().materialName = RevitData.MaterialSteelNames[0];

                // Both brackets take the beam depth as height and 1.2 times it as length; for
                // example, a depth of 0.5 gives a length of 0.6.
                dis = GetConnection().StiffenerBuilder.Beam.Section.Dimens.h;
                GetConnection().LowerFlangeBuilder.SelectBracket().height = dis;
                GetConnection().UpperFlangeBuilder.SelectBracket().height = dis;
                dis = 1.2 * dis;
                GetConnection().LowerFlangeBuilder.SelectBracket().length = dis;
                GetConnection().UpperFlangeBuilder.SelectBracket().length = dis;

                dis = GetConnection().StiffenerBuilder.Beam.Section.Dimens.tf;
                GetConnection().LowerFlangeBuilder.SelectBracket().flange =dis;
                GetConnection().UpperFlangeBuilder.SelectBracket().flange = dis;

                dis = GetConnection().StiffenerBuilder.Beam.Section.Dimens.tw;
                GetConnection().LowerFlangeBuilder.SelectBracket().web = dis;
                GetConnection().UpperFlangeBuilder.SelectBracket().web = dis;

                dis = GetConnection().StiffenerBuilder.Beam.Section.Dimens.b;
                GetConnection().LowerFlangeBuilder.SelectBracket().width = dis;
                GetConnection().UpperFlangeBuilder.SelectBracket().width = dis;

                // Only the lower bracket is enabled; the upper one keeps its sizes with type none.
                GetConnection().LowerFlangeBuilder.SelectBracket().type = Data.BracketParams.Type.bracket;
                GetConnection().UpperFlangeBuilder.SelectBracket().type = Data.BracketParams.Type.none;

                // The beam's vertical stiffener is enabled with both thicknesses equal to the beam
                // web thickness.
                GetConnection().BeamBuilder.VerticalStiffener.exist = true;
                GetConnection().BeamBuilder.VerticalStiffener.materialName = RevitData.MaterialSteelNames[0];
                dis = GetConnection().StiffenerBuilder.Beam.Section.Dimens.tw;
                GetConnection().BeamBuilder.VerticalStiffener.upThick = dis;
                GetConnection().BeamBuilder.VerticalStiffener.downThick = dis;

                GetConnection().ColumnBuilder.HorizontalStiffener.exist = true;
                GetConnection().ColumnBuilder.HorizontalStiffener.materialName = RevitData.MaterialSteelNames[0];
                // dis now holds the column web thickness and is reused for the diagonal and the
                // web plate thicknesses below.
                dis = GetConnection().FrontPlateBuilder.ColumnSection.Dimens.tw;
                GetConnection().ColumnBuilder.HorizontalStiffener.upThick = dis;
                GetConnection().ColumnBuilder.HorizontalStiffener.downThick = dis;

                GetConnection().EndPlateBuilder.WebStiffener.Diagonal.materialName = RevitData.MaterialSteelNames[0];
                GetConnection().EndPlateBuilder.WebStiffener.Diagonal.thick = dis;
                // The diagonal web stiffener is set to the double type.
                GetConnection().EndPlateBuilder.WebStiffener.Diagonal.type = Data.StiffenersParams.AdditionalOnColumn.DiagonalOnWeb.Type.dbl;

                GetConnection().EndPlateBuilder.WebStiffener.Plate.Dimens.thick = dis;
                GetConnection().EndPlateBuilder.WebStiffener.Plate.bilateral = false;
                // The square web plate is 0.7 of the column's clear web height between flanges;
                // for example, depth 0.3 and flange 0.02 give 0.7 * 0.26 = 0.182 for both sides.
                dis = 0.7 * (GetConnection().FrontPlateBuilder.ColumnSection.Dimens.h - 2 * GetConnection().FrontPlateBuilder.ColumnSection.Dimens.tf);
                GetConnection().EndPlateBuilder.WebStiffener.Plate.Dimens.dimX = dis;
                GetConnection().EndPlateBuilder.WebStiffener.Plate.Dimens.dimY = dis;
                GetConnection().EndPlateBuilder.WebStiffener.Plate.Dimens.materialName = RevitData.MaterialSteelNames[0];

                // Every weld size is set to the same 0.001 starting value.
                data.Welds.BracketUp.flange = .001;
                data.Welds.BracketUp.web = .001;
                data.Welds.BracketLow.flange = .001;
                data.Welds.BracketLow.web = .001;
                data.Welds.flange = .001;
                data.Welds.Plate.hor = .001;
                data.Welds.Plate.ver = .001;
                data.Welds.stiff = .001;
                data.Welds.web = .001;
            }
            else
            {
                // For a legacy connection each stored material name absent from the current steel
                // list falls back to the first listed name; names that are still present are kept.
                if (!RevitData.MaterialSteelNames.Contains(GetConnection().ConnectorBuilder.FrontPlate.Params.Dimens.materialName))
                {
                    GetConnection().ConnectorBuilder.FrontPlate.Params.Dimens.materialName = RevitData.MaterialSteelNames[0];
                }

                if (!RevitData.MaterialSteelNames.Contains(GetConnection().UpperPlateBuilder.CurrentPlate.Params.Dimens.materialName))
                {
                    GetConnection().UpperPlateBuilder.CurrentPlate.Params.Dimens.materialName = RevitData.MaterialSteelNames[0];
                }

                if (!RevitData.MaterialSteelNames.Contains(GetConnection().LowerPlateBuilder.CurrentPlate.Params.Dimens.materialName))
                {
                    GetConnection().LowerPlateBuilder.CurrentPlate.Params.Dimens.materialName = RevitData.MaterialSteelNames[0];
                }

                if (!RevitData.MaterialSteelNames.Contains(GetConnection().LowerFlangeBuilder.SelectBracket().materialName))
                {
                    GetConnection().LowerFlangeBuilder.SelectBracket().materialName = RevitData.MaterialSteelNames[0];
                }

                if (!RevitData.MaterialSteelNames.Contains(GetConnection().UpperFlangeBuilder.SelectBracket().materialName))
                {
                    GetConnection().UpperFlangeBuilder.SelectBracket().materialName = RevitData.MaterialSteelNames[0];
                }

                if (!RevitData.MaterialSteelNames.Contains(GetConnection().BeamBuilder.VerticalStiffener.materialName))
                {
                    GetConnection().BeamBuilder.VerticalStiffener.materialName = RevitData.MaterialSteelNames[0];
                }

                if (!RevitData.MaterialSteelNames.Contains(GetConnection().ColumnBuilder.HorizontalStiffener.materialName))
                {
                    GetConnection().ColumnBuilder.HorizontalStiffener.materialName = RevitData.MaterialSteelNames[0];
                }

                if (!RevitData.MaterialSteelNames.Contains(GetConnection().EndPlateBuilder.WebStiffener.Diagonal.materialName))
                {
                    GetConnection().EndPlateBuilder.WebStiffener.Diagonal.materialName = RevitData.MaterialSteelNames[0];
                }

                if (!RevitData.MaterialSteelNames.Contains(GetConnection().EndPlateBuilder.WebStiffener.Plate.Dimens.materialName))
                {
                    GetConnection().EndPlateBuilder.WebStiffener.Plate.Dimens.materialName = RevitData.MaterialSteelNames[0];
                }
            }
        }

        /// <summary>
        /// Runs the calculation. It's important for batch calculation and in the case you do Recalculate() in OnRun() method of the extension.
        /// </summary>
        public override void OnRun()
        {
            // The created instance is not returned here; Execute returns it instead.
            CreateConnectionElement();
        }
        
        /// <summary>
        /// Removes the selected connections and their records from the connected members.
        /// </summary>
        public override bool OnClear(out bool implemented)
        {
            // Reports that clearing is handled here, so callers need no other removal path.
            implemented = true;
            List<FamilyInstance> list=GetSelectedMembers();
            List<FamilyInstance> acceptedElements = new List<FamilyInstance>();
            List<int> connectionsIds = new List<int>();
            // The Additional context with the connection object attached is needed for the member
            // record loads below. It is switched to Connection before the connection elements
            // themselves are read.
            ThisMainExtension.ThisData.SerializeContext = ESerializeContext.Additional;
            ThisMainExtension.ThisData.AdditionalParameters = GetConnection();
                
            // Connection instances add their own id; columns add the ids in their stiffener list
            // and framing members the ids in their front plate list. Each id enters connectionsIds
            // once.
            foreach (FamilyInstance b2 in list)
            {
                //// If element is the part of the connection, it's quite simple to remove it from Revit document
                if (b2.Category.Id.IntegerValue == StructuralConnectionsCategoryId)
                {
                    if (!connectionsIds.Contains(b2.Id.IntegerValue)) connectionsIds.Add(b2.Id.IntegerValue);
                }
                /// Note that it's very important to find the other members of the connection and add them to acceptedElements group as well.
                else if (b2.Category.Id.IntegerValue == (int)BuiltInCategory.OST_StructuralColumns)
                {
                    GetConnection().Kind = StiffenedConnection.DataKind.StiffenerIdList;
                    // LoadFromHost returning false means the member carries no record, so it
                    // contributes no ids.
                    if (ThisExtension.Revit.Parameters.LoadFromHost(b2))
                    {
                        foreach (int value in GetConnection().StiffenerIds)
                        {
                            /// Add the id to all connections. 
                            if (!connectionsIds.Contains(value)) connectionsIds.Add(value);
                        }
                    }
                }
                else if (b2.Category.Id.IntegerValue == (int)BuiltInCategory.OST_StructuralFraming)
                {
                    GetConnection().Kind = StiffenedConnection.DataKind.FrontPlateIdList;
                    if (ThisExtension.Revit.Parameters.LoadFromHost(b2))
                    {
                        foreach (int value in GetConnection().FrontPlateIds)
                        {
                            /// Add the id to all connections. 
                            if (!connectionsIds.Contains(value)) connectionsIds.Add(value);
                        }
                    }
                }
            }

            // Ids that no longer resolve to a family instance, such as already deleted elements,
            // are skipped.
            foreach (int connectionsId in connectionsIds)
            {
                ElementId id = new ElementId(connectionsId);
                Element element = CommandData.Application.ActiveUIDocument.Document.get_Element(id);
                if (element is FamilyInstance)
                {
                    acceptedElements.Add((FamilyInstance)element);
                }
            }

            // When nothing was found the method does nothing further and still returns true.
            if (acceptedElements.Count > 0)
            {
                // The progress window is only used outside API context; every later progress call
                // is guarded the same way.
                IREXProgress prog = ThisExtension.System.SystemBase.Tools.Prograss;
                if (!IsAPIContext())
                {
                    prog.Show(ThisExtension.GetWindowForParent());
                    prog.Steps = acceptedElements.Count+1;
                    prog.Position = 0;
                }

                // Switching to Dimensions in Connection context makes each load below read the
                // connection's own settings, including the two member ids.
                GetConnection().Kind = StiffenedConnection.DataKind.Dimensions;
                ThisMainExtension.ThisData.SerializeContext = ESerializeContext.Connection;
                ThisMainExtension.ThisData.AdditionalParameters = GetConnection();

                /// Those lists contains ids of the removed connections and of the connected members.
                List<int> CoupledElements = new List<int>();
                List<int> ColumnsIds = new List<int>();
                List<int> BeamsIds = new List<int>();

                /// For all elements do the same.
                foreach (FamilyInstance element in acceptedElements)
                {
                    if (!IsAPIContext())
                    {
                        prog.Step();
                    }

                    // Only connections whose record loads are deleted; their FirstSetting (beam id
                    // per AssignMembers) and SecondSetting (column id) are gathered once each for
                    // the record cleanup below.
                    if (ThisExtension.Revit.Parameters.LoadFromHost(element))
                    {
                        /// Get ids of the connected members.
                        if (!ColumnsIds.Contains(GetConnection().FirstSetting))
                            ColumnsIds.Add(GetConnection().FirstSetting);
                        if (!BeamsIds.Contains(GetConnection().SecondSetting))
                            BeamsIds.Add(GetConnection().SecondSetting);

                        // The deleted ids are kept so they can be removed from every member record
                        // afterwards.
                        CoupledElements.Add(element.Id.IntegerValue);
                        CommandData.Application.ActiveUIDocument.Document.Delete(element);
                    }
                }

                if (!IsAPIContext())
                {
                    prog.Position = 0;
                    // The progress bar restarts for the member cleanup, one step per member plus
                    // one.
                    prog.Steps = ColumnsIds.Count + BeamsIds.Count+1;
                }

                // Back to the Additional context, because member records, not connection
                // dimensions, are read from here on.
                ThisMainExtension.ThisData.SerializeContext = ESerializeContext.Additional;
                /// Now, for the first members, remove the connections from their records. If no more records remain, the parameters are removed too.
                foreach (int id in ColumnsIds)
                {
                    if (!IsAPIContext())
                    {
                        prog.Step();
                    }

                    // These ids come from FirstSetting, which holds the beam id, so they are read
                    // with the FrontPlateIdList kind that CreateConnectionElement saves on the
                    // beam.
                    GetConnection().Kind = StiffenedConnection.DataKind.FrontPlateIdList;

                    ElementId id2 = new ElementId(id);
                    Element column = CommandData.Application.ActiveUIDocument.Document.get_Element(id2);
                    // A member deleted meanwhile resolves to null and is skipped.
                    if (column != null)
                    {
                        if (ThisExtension.Revit.Parameters.LoadFromHost(column))
                        {
                            foreach (int value in CoupledElements)
                            {
                                GetConnection().FrontPlateIds.Remove(value);
                            }

                            // A member that still lists other connections keeps its updated
                            // record; one with an empty list has its parameters removed entirely.
                            if (GetConnection().FrontPlateIds.Count > 0)
                            {
                                ThisExtension.Revit.Parameters.SaveToHost(column);
                            }
                            else
                            {
                                ThisExtension.Revit.Parameters.RemoveFromHost(column);
                            }
                        }
                    }
                }

                /// Now, for the second members, remove the connections from their records. If no more records remain, the parameters are removed too.
                foreach (int id in BeamsIds)
                {
                    if (!IsAPIContext())
                    {
                        prog.Step();
                    }
                    // SecondSetting holds the column id, so its record is read with the
                    // StiffenerIdList kind saved on the column.
                    GetConnection().Kind = StiffenedConnection.DataKind.StiffenerIdList;
                    ElementId id2 = new ElementId(id);
                    Element beam = CommandData.Application.ActiveUIDocument.Document.get_Element(id2);
                    if (beam != null)
                    {
                        if (ThisExtension.Revit.Parameters.LoadFromHost(beam))
                        {
                            foreach (int value in CoupledElements)
                            {
                                GetConnection().StiffenerIds.Remove(value);
                            }

                            if (GetConnection().StiffenerIds.Count > 0)
                            {
                                ThisExtension.Revit.Parameters.SaveToHost(beam);
                            }
                            else
                            {
                                ThisExtension.Revit.Parameters.RemoveFromHost(beam);
                            }
                        }
                    }
                }

                if (!IsAPIContext())
                {
                    prog.Hide();
                }
            }
            // Always true, whether or not anything was removed.
            return true;
        }

        /// <summary>
        /// Method called when regional settings changes.
        /// </summary>
        public override void OnRegionalSettingsChanged()
        {
            // The data refresh runs before the bolt control is reloaded so the control shows
            // values in the new regional settings.
            RevitData.OnRegionalSettingsChanged();
            RevitData.SetDatabasesToData(true);
            ThisMainExtension.GetBoltsControl().SetData();
            ThisMainExtension.GetBoltsControl().SetDialog();
        }

        /// <summary>
        /// Sets the information in dialogs according to elements selected.
        /// </summary>
        public override void OnSetDialogs()
        {           
        }

        /// <summary>
        /// Called when connection has been made by using automatic or semiautomatic generation. This method just sets all
        /// parameters, controls..., nothing else. Use SelectedElements property in order to get selected elements.
        /// </summary>
        /// If this methods throws an exception, connection generation will fail and this connection object will be destoryed.
        public override void SetConnectionFromSelection(bool createNewIfNotExist)
        {
            // elements collects the selected non-connection family instances; connEls collects the
            // selected connection instances.
            List<FamilyInstance> elements = new List<FamilyInstance>();
            List<FamilyInstance> connEls = new List<FamilyInstance>();
            // State from an earlier selection is cleared so a new run starts without a connection
            // instance and with empty id lists.
            GetConnection().ConnectionInstance = null;
            GetConnection().FrontPlateIds.Clear();
            GetConnection().StiffenerIds.Clear();

            // Unlike GetSelectedMembers, any non-connection family instance is kept here;
            // AssignMembers later rejects those that are not beams, braces or columns.
            foreach (Element element2 in SelectedElements)
            {
                if (element2 is FamilyInstance)
                {
                    if (element2.Category.Id.IntegerValue == StructuralConnectionsCategoryId)
                    {
                        connEls.Add((FamilyInstance) element2);
                        continue;
                    }
                    elements.Add((FamilyInstance) element2);
                }
            }

            // At most one connection can be edited at a time.
            if (connEls.Count > 1)
            {
                throw new ConnectionGenerationException(Texts.MoreConnectionsSelected());
            }

            // false marks a new connection with defaults; it becomes true only when stored
            // connection data is loaded below.
            GetConnection().UseLegacyLayout = false;
            ThisMainExtension.ThisData.AdditionalParameters = GetConnection();

            // With one connection selected its stored dimensions are loaded, and on success its
            // two stored members replace whatever members were selected.
            if (connEls.Count == 1)
            {
                GetConnection().Kind = StiffenedConnection.DataKind.Dimensions;
                ThisMainExtension.ThisData.SerializeContext = ESerializeContext.Connection;

                if (ThisExtension.Revit.Parameters.LoadFromHost(connEls[0]))
                {
                    GetConnection().UseLegacyLayout = true;
                    elements.Clear();

                    //// Both connected members are read from the connection.
                    ElementId id_column = new ElementId(GetConnection().FirstSetting);
                    // The id stored in FirstSetting is resolved in the active document; a missing
                    // member stops the generation instead of falling back to the selection.
                    Element element_column = ActiveDocument.get_Element(id_column);
                    FamilyInstance column = element_column as FamilyInstance;
                    if (column != null)
                    {
                        elements.Add(column);
                    }
                    else
                    {
                        throw new ConnectionGenerationException(Texts.ConnectedMemberNotFound());
                    }

                    ElementId id = new ElementId(GetConnection().SecondSetting);
                    Element element = ActiveDocument.get_Element(id);
                    FamilyInstance beam = element as FamilyInstance;

                    if (beam != null)
                    {
                        elements.Add(beam);
                    }
                    else
                    {
                        throw new ConnectionGenerationException(Texts.ConnectedMemberNotFound());
                    }

                    // Keeping the instance lets CreateConnectionElement delete and replace it.
                    GetConnection().ConnectionInstance = connEls[0];
                }
            }

            // Exactly two members must remain after the steps above; fewer or more throw the
            // matching message.
            if (elements.Count == 2)
            {
                // Roles are sorted by StructuralType, so the order in which the two members were
                // added does not matter.
                AssignMembers(elements[0], elements[1]);
                GetConnection().Kind = StiffenedConnection.DataKind.FrontPlateIdList;
                ThisMainExtension.ThisData.SerializeContext = ESerializeContext.Additional;

                // Reads the beam's front plate id list into the connection; loadBeam is false when
                // the beam has no record.
                bool loadBeam = ThisExtension.Revit.Parameters.LoadFromHost(GetConnection().StiffenerBuilder.BeamInstance);
                GetConnection().Kind = StiffenedConnection.DataKind.StiffenerIdList;
                ThisMainExtension.ThisData.SerializeContext = ESerializeContext.Additional;

                // Reads the column's stiffener id list in the same way.
                bool loadColumn = ThisExtension.Revit.Parameters.LoadFromHost(GetConnection().FrontPlateBuilder.ColumnInstance);

                // The search for a shared connection only runs when no connection data was loaded
                // from the selection.
                if (!GetConnection().UseLegacyLayout)
                {
                    if (loadBeam && loadColumn)
                    {
                        // The loop is bounded by the starting count because each failed attempt
                        // removes one id from both lists.
                        int ConCount = GetConnection().StiffenerIds.Count;

                        for (int i = 0; i < ConCount; i++)
                        {
                            // An id present in both members' lists marks a connection joining
                            // exactly these two members; FindCommonValue gives -1 when there is
                            // none.
                            int ConnID = FindCommonValue(GetConnection().StiffenerIds, GetConnection().FrontPlateIds);

                            if (ConnID <= 0)
                            {
                                break;
                            }

                            ElementId id = new ElementId(ConnID);
                            Element el = ActiveDocument.get_Element(id);
                            FamilyInstance fi = el as FamilyInstance;

                            // Set even when the id no longer resolves, so a stale id leaves
                            // ConnectionInstance null.
                            GetConnection().ConnectionInstance = fi;
                            if (fi != null)
                            {
                                GetConnection().Kind = StiffenedConnection.DataKind.Dimensions;
                                ThisMainExtension.ThisData.SerializeContext = ESerializeContext.Connection;

                                // If the connection's data cannot be read the search stops and the
                                // connection stays new.
                                if (!ThisExtension.Revit.Parameters.LoadFromHost(fi))
                                {
                                    break;
                                }

                                /// If the connection belongs to other members, start again from the defaults.
                                if (GetConnection().SecondSetting != elements[0].Id.IntegerValue && GetConnection().SecondSetting != elements[1].Id.IntegerValue || GetConnection().FirstSetting != elements[0].Id.IntegerValue && GetConnection().FirstSetting != elements[1].Id.IntegerValue)
                                {
                                    // Reached when a stored member id matches neither selected
                                    // member; for example, stored beam 101 and column 202 with
                                    // members 101 and 303 selected. Defaults are restored, the id
                                    // is dropped and the members are assigned again.
                                    GetConnection().ConnectionInstance = null;
                                    ThisData.SetDefaults();

                                    GetConnection().StiffenerIds.Remove(ConnID);
                                    GetConnection().FrontPlateIds.Remove(ConnID);

                                    AssignMembers(elements[0], elements[1]);
                                    GetConnection().UseLegacyLayout = false;
                                }
                                else
                                {
                                    // Both stored ids match the selection, so the existing
                                    // connection's data is kept for editing.
                                    GetConnection().UseLegacyLayout = true;
                                }

                                break;
                            }

                            /// In this case the connection is corrupted
                            GetConnection().StiffenerIds.Remove(ConnID);
                            // The id points to no family instance, so it is dropped from both
                            // lists and the next shared id is tried.
                            GetConnection().FrontPlateIds.Remove(ConnID);
                        }
                    }
                }

                // Without loaded data the caller must allow a new connection; otherwise the
                // geometry is analysed for either case.
                if (!GetConnection().UseLegacyLayout && !createNewIfNotExist)
                {
                    throw new ConnectionGenerationException("Connection data failed");
                }
                else
                {
                    AnalyzeGeometry();
                }
            } else if (elements.Count < 2)
            {
                throw new ConnectionGenerationException(Texts.TooFewMembers());
            }
            else
            {
                throw new ConnectionGenerationException(Texts.TooManyMembers());
            }
        }

        /// <summary>
        /// Creates the layout (ribbon UI).
        /// </summary>
        public override void OnCreateLayout()
        {
            /// Create the default UI:
            ThisMainExtension.Layout.ConstOptions |= LayoutConstructionOptions;
            /// Hide the print and calcluations command
            ThisMainExtension.UI.HideCommand("ToolStripSeparatorBPrint");
            // Print and calculation entries are hidden by their command names, as this connection
            // offers neither.
            ThisMainExtension.UI.HideCommand("ToolStripMenuItemPrint");
            ThisMainExtension.UI.HideCommand("toolStripSeparator7");
            ThisMainExtension.UI.HideCommand("MenuItemPrint");
            ThisMainExtension.UI.HideCommand("MenuItemCalculations");
            // Enables the regional settings handling that OnRegionalSettingsChanged responds to.
            ThisMainExtension.ExtensionContext.Control.RegionalSettingsSupport = true;
        }

        /// <summary>
        /// Method called as a response to Recalculate button.
        /// </summary>
        /// <returns>Connection generation result.</returns>
        public override object Execute()
        {
            // Returns the new family instance, or null when the connection type could not be
            // created.
            return CreateConnectionElement();
        }

        /// <summary>
        /// Returns a snapshot containing all data needed to represent the connection's current state.
        /// </summary>
        /// <returns>Returns a connection state as object.</returns>
        public override object GetConnectionData()
        {
            //// Cloned generall data
            Data con = new Data(ThisData);
            /// Update parameters in general data depending on selected material name
            con.ConvertContent2General(ThisMainExtension.ContentConverter);

            // The returned snapshot is a separate Data built from ThisData with content converted
            // to general form; SetConnectionData is its counterpart.
            return con;
        }

        /// <summary>
        /// Sets the ready-made connection data.
        /// </summary>
        /// <param name="data">Connection data to set.</param>
        /// <returns>True if setting succeded, false when passed object is not connection data.</returns>
        public override bool SetConnectionData(object data)
        {
            Data con = data as Data;

            // Any object that is not a Data is refused with false and leaves the current data
            // unchanged.
            if (con != null)
            {
                ThisMainExtension.ThisData.ActualizeParameters(con);
                ThisData.ConvertContent2Context(ThisMainExtension.ContentConverter);
                return true;
            }

            return false;
        }

        /// <summary>
        /// Returns all members which are connected in connection.
        /// </summary>
        /// <returns>Connection members</returns>
        public override object[] GetConnectionElements()
        {
            // Slot 0 holds the beam and slot 1 the column; a slot stays null when its builder is
            // null.
            object[] array = new object[2];
            if (GetConnection().StiffenerBuilder != null)
            {
                array[0] = GetConnection().StiffenerBuilder.BeamInstance;
            }

            if (GetConnection().FrontPlateBuilder != null)
            {
                array[1] = GetConnection().FrontPlateBuilder.ColumnInstance;
            }

            return array;
        }

        /// <summary>
        /// Uses class Query for special commands.
        /// </summary>
        /// <param name="queryName"></param>
        /// <param name="parameters"></param>
        /// <returns></returns>
        public override object Query(string queryName, params object[] parameters)
        {
            // No special queries are supported; every query name gives null.
            return null;
        }

        /// <summary>
        /// Removes the connection.
        /// </summary>
        public override void RemoveConnection()
        {
            bool b;
            // Clearing acts on the current selection through OnClear; the implemented flag is not
            // used.
            this.OnClear(out b);
        }

        /// <summary>
        /// Create connection, Revit element.
        /// </summary>
        /// <returns>The connection (Revit) element.</returns>
        private object CreateConnectionElement()
        {
            //// The new RevitElement.
            FamilyInstance result = null;
            /// Cache unit.
            double unit = ThisExtension.Units.Interface(1.0, REXUnits.EnumUnits.ut_Length, REXInterfaceType.i_install);

            // Copes and extensions...
            if (!IsAPIContext())      /// If id APIContext here, never copy or extend since this should be done already.
            {
                // May ask the user to extend the column, so it runs only outside API context.
                ExtendColumnIfNeeded();

                // The flange offset is converted to interface units before it is passed to the
                // cope.
                double restLength = ThisExtension.Units.Interface(GetConnection().StiffenerBuilder.GetFlangeOffset(), REXUnits.EnumUnits.ut_Length,
                                                                  REXInterfaceType.i_install);
                // The cope direction is the inverse of IsMirrored as set by AnalyzeGeometry, and a
                // failed cope only sets CopeFailed; it does not stop the creation.
                bool motio = ConnectionAnalyzer.CopeAndExtendBeam(!GetConnection().StiffenerBuilder.IsMirrored, restLength, GetConnection().StiffenerBuilder.BeamInstance, GetConnection().FrontPlateBuilder.ColumnInstance);
                // A failed cope only sets CopeFailed; the connection is still created.
                GetConnection().CopeFailed = !motio;
                GetConnection().HasFrontPlate = false;
            }

            // An empty name means no family name is available for reuse and a new one must be
            // made.
            string famname = "";

            // Editing replaces the old instance: its id is removed from both lists, the instance
            // is deleted and, if no other instance uses its type, the family is deleted too and
            // its name reused.
            if (GetConnection().ConnectionInstance != null)
            {
                GetConnection().FrontPlateIds.Remove(GetConnection().ConnectionInstance.Id.IntegerValue);
                GetConnection().StiffenerIds.Remove(GetConnection().ConnectionInstance.Id.IntegerValue);
                // The type is kept before the instance is deleted so its remaining instances can
                // be counted afterwards.
                FamilySymbol type = GetConnection().ConnectionInstance.Symbol;
                CommandData.Application.ActiveUIDocument.Document.Delete(GetConnection().ConnectionInstance);
                List<FamilyInstance> els = GetInstancesOfType(type);

                if (els.Count == 0)
                {
                    famname = type.Family.Name;
                    CommandData.Application.ActiveUIDocument.Document.Delete(type.Family);
                }
            }

            /// No family name to reuse? Create a new one.
            if (famname == "")
            {
                // New names are built from the column id and then the beam id.
                famname = CreateFamilyName(GetConnection().FrontPlateBuilder.ColumnInstance.Id.IntegerValue, GetConnection().StiffenerBuilder.BeamInstance.Id.IntegerValue);
            }

            // A null result means the connection type could not be made; the last argument asks
            // for interaction only outside API context.
            FamilySymbol ravitConnectionType = CreateConnection(famname, Texts.ConnectionTypeName(), !IsAPIContext());

            if (ravitConnectionType != null)
            {
                /// Use the CommandData because the active document has to be the one with the selected elements.
                FamilyInstance genericModel = CommandData.Application.ActiveUIDocument.Document.Create.NewFamilyInstance(GetConnection().ContactFace, RexRevitConnectionAnalyzer.GetRvtXYZ(GetConnection().Origin), new XYZ(0, 0, -1), ravitConnectionType);
                // The instance is hosted on ContactFace at Origin, both from AnalyzeGeometry, with
                // (0,0,-1) as the reference direction.
                result = genericModel;
                ApplyMaterials(genericModel);

                if (genericModel != null)
                {
                    // The new id goes into both lists so that the beam and the column records each
                    // list this connection.
                    GetConnection().FrontPlateIds.Add(genericModel.Id.IntegerValue);
                    GetConnection().StiffenerIds.Add(genericModel.Id.IntegerValue);

                    /// Serialize additional info - indexes, directions ...

                    /// For the beam...
                    ThisMainExtension.ThisData.AdditionalParameters = GetConnection();
                    // The beam is saved with FrontPlateIdList, the column with StiffenerIdList and
                    // the connection with Dimensions, the same pairing OnClear and
                    // SetConnectionFromSelection read back.
                    ThisMainExtension.ThisData.SerializeContext = ESerializeContext.Additional;
                    GetConnection().Kind = StiffenedConnection.DataKind.FrontPlateIdList;

                    ThisExtension.Revit.Parameters.SaveToHost(GetConnection().StiffenerBuilder.BeamInstance);

                    /// For the column...
                    GetConnection().Kind = StiffenedConnection.DataKind.StiffenerIdList;
                    ThisExtension.Revit.Parameters.SaveToHost(GetConnection().FrontPlateBuilder.ColumnInstance);

                    /// For the connection member
                    ThisMainExtension.ThisData.SerializeContext = ESerializeContext.Connection;
                    GetConnection().Kind = StiffenedConnection.DataKind.Dimensions;
                    ThisExtension.Revit.Parameters.SaveToHost(genericModel);
                }

                // The beam extension is zero unless the connection is bolted; then it is the front
                // plate thickness multiplied by the cached unit, the reverse of the division used
                // in ReadSections.
                double su = 0.0;

                if (ThisData.Global.isBolted)
                {
                    su = unit * ThisData.Plates.Front.Params.Dimens.thick;
                }

                // Written to the beam even when the extension is zero, so an earlier value is
                // overwritten.
                REXGeomUtility.SetParameter(GetConnection().StiffenerBuilder.BeamInstance, (BuiltInParameter)BeamExtensionParameterId, su);
            }
            else if (!IsAPIContext())
            {
                // Failure is reported by a message box only outside API context; the method then
                // returns null.
                MessageBox.Show(ThisExtension.GetWindowForParent(), Texts.ConnectionCreationFailed(), Texts.ModuleDescription());
            }

            return result;
        }

        /// <summary>
        /// Offers to extend the column to the beam.
        /// </summary>
        private void ExtendColumnIfNeeded()
        {
            /// In the case the column does not reach the beam, it is possible to extend it to the intersection point with beam.
            double a = GetConnection().FrontPlateBuilder.GetClearance(true);
            // Clearances are read for both column ends, the first call with true and the second
            // with false.
            double b = GetConnection().FrontPlateBuilder.GetClearance(false);

            // The user is asked only if either clearance exceeds Epsilon; answering No leaves the
            // column unchanged.
            if (a > REXGeomUtilityBase.Epsilon || b > REXGeomUtilityBase.Epsilon)
            {
                if (MessageBox.Show(ThisExtension.GetWindowForParent(), Texts.ExtendColumnQuestion(), Texts.ModuleDescription(), MessageBoxButtons.YesNo) == DialogResult.Yes)
                {
                    // Both clearances are converted to interface units first, and each end is
                    // extended only if its converted value still exceeds Epsilon.
                    a = ThisExtension.Units.Interface(a, REXUnits.EnumUnits.ut_Length, REXInterfaceType.i_install);
                    b = ThisExtension.Units.Interface(b, REXUnits.EnumUnits.ut_Length, REXInterfaceType.i_install);

                    if (a > REXGeomUtilityBase.Epsilon)
                    {
                        ConnectionAnalyzer.ExtendColumn(true, a, GetConnection().FrontPlateBuilder.ColumnInstance, null, RexRevitConnectionAnalyzer.ELCS.LCS);
                    }

                    if (b > REXGeomUtilityBase.Epsilon)
                    {
                        ConnectionAnalyzer.ExtendColumn(false, b, GetConnection().FrontPlateBuilder.ColumnInstance, null, RexRevitConnectionAnalyzer.ELCS.LCS);
                    }
                }
            }
        }

        /// <summary>
        /// Sets material to element or its sections.
        /// </summary>
        /// <param name="element">Element to set material to.</param>
        private void ApplyMaterials(FamilyInstance element)
        {
            // The new instance receives the material of each of the twelve builders in turn.
            SetMaterial(element, GetConnection().ConnectorBuilder);
            SetMaterial(element, GetConnection().BeamBuilder);
            SetMaterial(element, GetConnection().LowerFlangeBuilder);
            SetMaterial(element, GetConnection().UpperFlangeBuilder);
            SetMaterial(element, GetConnection().EndPlateBuilder);
            SetMaterial(element, GetConnection().ColumnBuilder);
            SetMaterial(element, GetConnection().LowerPlateBuilder);

            SetMaterial(element, GetConnection().UpperPlateBuilder);
            SetMaterial(element, GetConnection().LowerWebBuilder);
            SetMaterial(element, GetConnection().UpperWebBuilder);
            SetMaterial(element, GetConnection().FrontPlateBuilder);
            SetMaterial(element, GetConnection().StiffenerBuilder);
        }

        /// <summary>
        /// Finds a common value to both list elements.
        /// </summary>
        /// <param name="list1">List of integers.</param>
        /// <param name="list2">List of integers.</param>
        /// <returns>Common value.</returns>
        private int FindCommonValue(List<int> list1, List<int> list2)
        {
            // Gives the first value of list1, in list1 order, that also occurs in list2; for
            // example, [5, 8] and [8, 5] give 5. The cost grows with the product of both list
            // sizes.
            foreach (int l1 in list1)
            {
                foreach (int l2 in list2)
                {
                    if (l1 == l2)
                    {
                        return l1;
                    }
                }
            }

            // -1 means no shared value; the caller stops searching for any value of zero or less.
            return -1;
        }

        /// <summary>
        /// Select all family instances of given type from Revit project.
        /// </summary>
        /// <param name="sym">Family symbol.</param>
        /// <returns>List of instances with specified type.</returns>
        private List<FamilyInstance> GetInstancesOfType(FamilySymbol sym)
        {
            // Scans every family instance in the active document and keeps those whose Symbol
            // equals sym; an empty list lets CreateConnectionElement delete the family.
            List<FamilyInstance> list = new List<FamilyInstance>();
            //// Revit document obtained from Revit session.
            Document rvtDocument2 = ActiveDocument;
            //// All elements in document.
            IList<Element> allElements = REXGeomUtility.FilterElements(rvtDocument2, new Type[] { typeof(FamilyInstance) });

            foreach (Element element in allElements)
            {
                FamilyInstance beam = element as FamilyInstance;

                if (beam != null)
                {
                    if (beam.Symbol == sym)
                    {
                        list.Add(beam);
                    }
                }
            }

            return list;
        }

        /// <summary>
        /// Creates new name for connection type according to Revit ids of elements to be coupled.
        /// </summary>
        /// <param name="cId">Id of the column.</param>
        /// <param name="bId">Id of beam.</param>
        /// <returns>Connection name.</returns>
        private string CreateFamilyName(int cId, int bId)
        {
            string text = Texts.ConnectionFamilyPrefix();

            // The base name is the prefix followed by the column and beam ids in brackets, for
            // example prefix(12,34).
            string st = text + "(" + cId.ToString() + "," + bId.ToString() + ")";
            text = st;

            string famName = text;
            bool found = false;

            // While the name is already in RevitData.Families an apostrophe is appended, up to 50
            // times; for example, a taken prefix(12,34) becomes prefix(12,34)'.
            for (int i = 0; i < 50; i++)
            {
                if (RevitData.Families.ContainsKey(text))
                {
                    text += "'";
                }
                else
                {
                    found = true;
                    break;
                }
            }

            // If no free name was found in those tries, a new GUID is appended to the base name so
            // the name is unique.
            if (!found)
            {
                Guid guid = Guid.NewGuid();
                text = famName + guid + "";
            }

            return text;
        }
    }
}
