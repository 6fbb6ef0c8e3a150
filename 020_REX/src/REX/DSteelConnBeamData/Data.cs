/*
 * Holds the parameters of a beam connection as public fields of Data: global settings, selection
 * flags, beam values, sections, angles, plates, brackets, seats, stiffeners, welds and seventeen
 * bolt groups, each an instance of a nested class. The fields start null. OnSetDefaults fills each
 * one with a new default object. OnSave and OnLoad then move only GeomGroupsCount, Girder.type and
 * BeamRight.type through a binary stream, in matching order. The nested classes copy field by
 * field into sub-objects they already own, so anyone holding a reference to one of those
 * sub-objects sees the copied values.
 */
using System.Windows.Forms;
using System.Drawing;
using System.Collections.Generic;
using REX.DSteelConnComponents;
using REX.Common.Robot;
using REX.Common.Robot.Tools;
using REX.Common.Geometry;
using REX.DSteelConnBeamData;

namespace REX.DSteelConnBeamData
{
	/// <summary>
	/// Overrides the REXData hooks OnSetDefaults, OnSave and OnLoad; every parameter group below is
	/// a public field that other code reads and writes directly.
	/// </summary>
	public class Data : REX.Common.REXData
	{
		/// <summary>
		/// Plain int that defaults to 0; it is the first value OnSave writes and the first value
		/// OnLoad reads.
		/// </summary>
		public int GeomGroupsCount;

		#region Parameters of Connection
		//---------------------------------- GLOBAL PARAMETERS -------------------------------
		public GlobalParams Global;

		//--------------------------------- BEAM PARAMETERS ----------------------------------
		public BeamParams BeamParamsLeft;
		public BeamParams BeamParamsRight;
		//------------------------------- SELECTION PARAMETERS -------------------------------
		public SelectionParams Selection;

		//-------------------------------- BOLTS PARAMETERS ----------------------------------  
		public SectionParams Girder;
		/// <summary>
		/// Girder, BeamRight and BeamLeft are SectionParams objects, separate from BeamParamsLeft
		/// and BeamParamsRight, which are a different type.
		/// </summary>
		public SectionParams BeamRight;
		public SectionParams BeamLeft;

		public AngleParams AngleLeft;
		public AngleParams AngleRight;

		public PlateParams PlateLeft;
		public PlateParams PlateRight;

		public BracketsParams BracketLeft;
		public BracketsParams BracketRight;

		public SeatsParams SeatLeft;
		public SeatsParams SeatRight;

		public WeldsParams WeldsLeft;
		public WeldsParams WeldsRight;

		public SBWeldsParams SBWeldsLeft;
		public SBWeldsParams SBWeldsRight;

		public StiffParams StiffLeft;
		public StiffParams StiffRight;

		/// <summary>
		/// Angle bolts come in left, main and right groups, and seat bolts in upper and lower
		/// groups for each of those three sides. Plate, stiffener and bracket bolts have only left
		/// and right groups. That makes seventeen separate BoltsParams objects.
		/// </summary>
		public BoltsParams AngleBoltsLeft;
		public BoltsParams AngleBoltsMain;
		public BoltsParams AngleBoltsRight;

		public BoltsParams PlateBoltsLeft;
		public BoltsParams PlateBoltsRight;

		public BoltsParams StiffBoltsLeft;
		public BoltsParams StiffBoltsRight;

		public BoltsParams SeatBoltsUpperLeft;
		public BoltsParams SeatBoltsLowerLeft;
		public BoltsParams SeatBoltsUpperMain;
		public BoltsParams SeatBoltsLowerMain;
		public BoltsParams SeatBoltsUpperRight;
		public BoltsParams SeatBoltsLowerRight;

		public BoltsParams BracketBoltsUpperLeft;
		public BoltsParams BracketBoltsLowerLeft;
		public BoltsParams BracketBoltsUpperRight;
		public BoltsParams BracketBoltsLowerRight;
		#endregion

		/// <summary>
		/// The parameter groups are not created here; they stay null until OnSetDefaults runs.
		/// </summary>
		public Data(REX.Common.REXExtension Ext) : base(Ext)
		{
			VersionCurrent = 1;
		}

		/// <summary>
		/// Replaces every parameter group with a new object; GeomGroupsCount is left as it is. Any
		/// reference handed out earlier to an old group, such as the BracketsParams given to a
		/// BitmapManagerBrackets, no longer points at this data after the call.
		/// </summary>
		protected override void OnSetDefaults(Autodesk.REX.Common.REXUnitsSystemType UnitsSystem)
		{
			Global			= new GlobalParams();
			Selection		= new SelectionParams();
			BeamParamsLeft	= new BeamParams();
			BeamParamsRight = new BeamParams();
			Girder			= new SectionParams();
			// Girder is the only SectionParams given a new REXSectionDimens here; the other
			// sections keep whatever the SectionParams constructor sets.
			Girder.Dimens	= new REXSectionDimens();
			BeamRight		= new SectionParams();
			BeamLeft		= new SectionParams();
			AngleLeft		= new AngleParams();
			AngleRight		= new AngleParams();
			PlateLeft		= new PlateParams();
			PlateRight		= new PlateParams();
			BracketLeft		= new BracketsParams();
			BracketRight	= new BracketsParams();
			SeatLeft		= new SeatsParams();
			SeatRight		= new SeatsParams();
			WeldsLeft		= new WeldsParams();
			WeldsRight		= new WeldsParams();
			SBWeldsLeft		= new SBWeldsParams();
			SBWeldsRight	= new SBWeldsParams();
			StiffLeft		= new StiffParams();
			StiffRight		= new StiffParams();
			AngleBoltsLeft	= new BoltsParams();
			AngleBoltsMain	= new BoltsParams();
			AngleBoltsRight	= new BoltsParams();
			PlateBoltsLeft   = new BoltsParams();
			PlateBoltsRight  = new BoltsParams();
			StiffBoltsLeft   = new BoltsParams();
			StiffBoltsRight  = new BoltsParams();
			SeatBoltsUpperLeft		= new BoltsParams();
			SeatBoltsLowerLeft		= new BoltsParams();
			SeatBoltsUpperMain		= new BoltsParams();
			SeatBoltsLowerMain		= new BoltsParams();
			SeatBoltsUpperRight		= new BoltsParams();
			SeatBoltsLowerRight		= new BoltsParams();
			BracketBoltsUpperLeft	= new BoltsParams();
			BracketBoltsLowerLeft	= new BoltsParams();
			BracketBoltsUpperRight	= new BoltsParams();
			BracketBoltsLowerRight	= new BoltsParams();
		}

		/// <summary>
		/// Writes GeomGroupsCount, then Girder.type, then BeamRight.type. OnLoad reads them back in
		/// exactly this order, so a value added here must be added at the same place there. No
		/// other field of this object is written.
		/// </summary>
		protected override bool OnSave(ref System.IO.BinaryWriter Data)
		{
			Data.Write(GeomGroupsCount);
			Data.Write(Girder.type);
			Data.Write(BeamRight.type);
			return true;
		}

		/// <summary>
		/// Reads into the existing Girder and BeamRight objects, so OnSetDefaults must have created
		/// them first. A stream that ends before three Int32 values have been read makes ReadInt32
		/// throw EndOfStreamException.
		/// </summary>
		protected override bool OnLoad(ref System.IO.BinaryReader Data)
		{
			GeomGroupsCount = Data.ReadInt32();
			Girder.type = Data.ReadInt32();
			BeamRight.type = Data.ReadInt32();

			return true;
		}
		#region secondary classes
		//	GLOBAL PARAMETERS
		public class GlobalParams
		{
			public ConnectionType connectionType;
			/// <summary>
			/// Starts with the single entry "default", the same text UserControlRevitElem shows for
			/// a section with an empty material name.
			/// </summary>
			public string[] availableMaterials = {"default"};
			public JointCodeNumber code;
			public bool isFromStructure;
			public BoltsType boltsType;
			/// <summary>
			/// These three lists start empty, and nothing in this class fills them.
			/// </summary>
			public List<string> BoltsDimensionNamesVector = new List<string>();
			public List<string> BoltsClassVector = new List<string>();
			public List<double> BoltsDimensionsVector = new List<double>();

			public Point Location = new Point(1, 1);

			/// <summary>column: the beam-to-column connection under the name the beam page uses.</summary>
			public enum ConnectionType
			{
				b2c,
				b2g,
				column = b2c
			}
			/// <summary>The pages also name the two bolt layouts by the CM66 bolt position (outwards,
			/// inwards) and by the shear planes (single, double).</summary>
			public enum BoltsType
			{
				/// <summary>
				/// BoltsType has only the values 0 and 1; the later names are aliases.
				/// BoltsType.INWARDS == BoltsType.double_shear is true, and a switch may use only
				/// one name per value as a case label.
				/// </summary>
				vertical,
				horizontal,
				OUTWARDS = vertical,
				INWARDS = horizontal,
				single = vertical,
				double_shear = horizontal
			}
		}

//	SECTION DIALOGS PARAMETERS
		public enum DialogType
		{
			angle,
			bracket,
			plate,
			seat,
			stiffener,
			weld,
			sb_weld,
			angle_bolts,
			plate_bolts,
			seat_bolts,
			stiff_bolts,
			bracket_bolts
		}

//	VALUES
		/// <summary>Two positions; the pages also name them by side (LEFT, RIGHT), by seat profile
		/// position (inside, outside) and "called" for the first.</summary>
		public enum Position {long_p, short_p, called = long_p, LEFT = long_p, RIGHT = short_p, inside = long_p, outside = short_p};

		/// <summary>Two fixings, set from two-choice image combos by index; the pages name the first
		/// (bolted) also none, SSP, shearBolts, friction, Flexible, LEFT and default_method, and the
		/// second (welded) also Welded, fixed_s, Rigid and RIGHT.</summary>
		public enum FixType {bolted, welded, none = bolted, SSP = bolted, shearBolts = bolted, friction = bolted, Flexible = bolted, LEFT = bolted, default_method = bolted, Welded = welded, fixed_s = welded, Rigid = welded, RIGHT = welded};

		/// <summary>fully: the full-penetration weld, i.e. the butt weld.</summary>
		public enum WeldType {butt, fillet, fully = butt};

		/// <summary>
		/// Side has three values: left 0, main 1 and right 2. Position.RIGHT and FixType.RIGHT are
		/// both 1, so converting between these enums through their int values does not match right
		/// with right.
		/// </summary>
		public enum Side {left, main, right};
		/// <summary>
		/// The numbers are set explicitly, so reordering the members does not change them. No
		/// member has 516, so casting 516 gives an unnamed value.
		/// </summary>
		public enum JointCodeNumber
		{
			NF_P22_250 = 501,
			NF_P22_255 = 502,
			NF_P22_258 = 503,
			NF_P22_430 = 504,
			NF_P22_460 = 505,
			GER = 506,
			USA = 507,
			PN03200 = 508,
			BEL = 509,
			ESP = 510,
			ITALY = 511,
			UK = 512,
			NORGE = 513,
			EURO = 514,
			CM66 = 515,
			SOLRADEX = 517,
			LRFD = 518,
			BS5950 = 519,
			PN03215 = 520,
			SNIP = 521,
			CAN = 522,
			EURO2004 = 523,
			//Polish National Annex to Eurocode 3
			EURO2004_POL = 524,
			EURO2004_ESP = 525,
			EURO2004_FRA = 526
		};

//	LAYERS
		public enum LNames
		{
			/// <summary>
			/// LNames holds the DialogType names plus selection and profiles at 0 and 1, so most
			/// values are the DialogType value plus 2 (angle 0 becomes angles 2). Plate and seat
			/// are swapped: DialogType.plate 2 matches LNames.plate 5, not 4.
			/// </summary>
			selection,
			profiles,
			angles,
			brackets,
			seats,
			plate,
			stiffeners,
			welds,
			sb_welds,
			angle_bolts,
			plate_bolts,
			seat_bolts,
			stiff_bolts,
			bracket_bolts
		}

//	ELEMENT TYPES
		public enum ElemTypeC
		{
			/// <summary>
			/// The first twenty members come in web/flange pairs, with the web member at the even
			/// value (0 to 19). The ten _left members that follow take 20 to 29 and exist only in
			/// web form.
			/// </summary>
			angles_web,
			angles_flange,

			plates_web,
			plates_flange,

			lseats_web,
			lseats_flange,

			tseats_web,
			tseats_flange,

			angles_lseats_web,
			angles_lseats_flange,

			angles_tseats_web,
			angles_tseats_flange,

			angles_brackets_web,
			angles_brackets_flange,

			plates_lseats_web,
			plates_lseats_flange,

			plates_tseats_web,
			plates_tseats_flange,

			plates_brackets_web,
			plates_brackets_flange,

			//---- OneSIdedC
		
			angles_web_left,

			plates_web_left,

			lseats_web_left,

			tseats_web_left,

			angles_lseats_web_left,

			angles_tseats_web_left,

			angles_brackets_web_left,

			plates_lseats_web_left,

			plates_tseats_web_left,

			plates_brackets_web_left
		};

		public enum ElemTypeG
		{
			r_angles_web,
			r_angles_flange,

			r_stiff_short,
			r_stiff_long,

			r_seats,
			r_seats_angles,

			r_plates,


			l_angles_r_angles_web,

			l_stiff_short_r_stiff_short,
			l_stiff_short_r_stiff_long,
			l_stiff_long_r_stiff_short,
			l_stiff_long_r_stiff_long,

			l_seats_r_seats,
			l_seats_r_seats_angles,
			l_seats_angles_r_seats,
			l_seats_angles_r_seats_angles,

			r_plates_web,
			r_seats_plates,

			l_plates_r_plates_web,

			l_seats_plates_r_seats_plates,
			l_seats_plates_r_seats,
			l_seats_r_seats_plates,
			/// <summary>
			/// The last member equals the count of the members before it, 22 (r_angles_web is 0 and
			/// l_seats_r_seats_plates is 21). This holds only while new members are inserted above
			/// it.
			/// </summary>
			elemTypeSize
		};

//	PARAMETERS DESCRIPTION
		public class RexDouble
		{
			/// <summary>
			/// Because the double sits in a class, the Copy methods write into .val instead of
			/// replacing the object. Any other holder of the same RexDouble therefore sees the new
			/// value.
			/// </summary>
			public double val;	
		}

		public class AngleParams
		{
			public SectionParams section;
			public RexDouble length;
			public bool center;
			public double distance;
			public FixType joint2main;
			public FixType joint2beam;
			public Position position;
			public bool exist;

			/// <summary>
			/// Creates section and length so that Copy can write into them. The remaining fields
			/// take their defaults: false, 0, FixType.bolted and Position.long_p, the first member
			/// of each enum.
			/// </summary>
			public AngleParams()
			{
				section = new SectionParams();
				length = new RexDouble();
			}

			/// <summary>
			/// par and its section and length must be non-null. Section is handed to this object's
			/// own section.Copy rather than taking par's reference, so the two AngleParams do not
			/// share sub-objects.
			/// </summary>
			public void Copy(AngleParams par)
			{
				section.Copy(par.section);
				length.val = par.length.val;
				center = par.center;
				distance = par.distance;
				joint2main = par.joint2main;
				joint2beam = par.joint2beam;
				position = par.position;
				exist = par.exist;
			}
		}

		public class BeamParams
		{
			public double dist;
			public double level;

			public double cutLength;
			public double cutUp;
			public double cutDown;

			/// <summary>
			/// Copies all five doubles; BeamParams has no constructor, so a new instance holds
			/// zeros.
			/// </summary>
			public void Copy(BeamParams par)
			{
				dist = par.dist;
				level = par.level;
				cutLength = par.cutLength;
				cutUp = par.cutUp;
				cutDown = par.cutDown;
			}
		}

		public class BoltsParams
		{
			public double diameter;
			public string diameterName;
			public string className;

			public int rows;
			public int cols;

			public double dist_e1;
			public double dist_e2;
			public double dist_p;
			public double dist_p2;

			public bool symmetry;

			/// <summary>
			/// Copies all ten fields. The two strings are shared, but strings are immutable, so
			/// sharing them does not link the two objects. Without a constructor, diameterName and
			/// className stay null until set.
			/// </summary>
			public void Copy(BoltsParams par)
			{
				diameter = par.diameter;
				diameterName = par.diameterName;
				className = par.className;
				rows = par.rows;
				cols = par.cols;
				dist_e1 = par.dist_e1;
				dist_e2 = par.dist_e2;
				dist_p = par.dist_p;
				dist_p2 = par.dist_p2;
				symmetry = par.symmetry;
			}
		}

		public class BracketParams
		{
			public bool exist;
			public RexDouble length;
			public RexDouble width;
			public double thick;
			public FixType joint2beam;
			public string materialName;

			/// <summary>
			/// Creates length and width so that Copy can write their val.
			/// </summary>
			public BracketParams()
			{
				length = new RexDouble();
				width = new RexDouble();
			}

			/// <summary>
			/// Copies all six fields; length and width go through val, so this object keeps its own
			/// RexDouble instances.
			/// </summary>
			public void Copy(BracketParams par)
			{
				exist = par.exist;
				length.val = par.length.val;
				width.val = par.width.val;
				thick = par.thick;
				materialName = par.materialName;
				joint2beam = par.joint2beam;
			}
		}

		public class BracketsParams
		{
			public BracketParams upper;
			public BracketParams lower;

			public BracketsParams()
			{
				upper = new BracketParams();
				lower = new BracketParams();
			}

			public void Copy(BracketsParams par)
			{
				upper.Copy(par.upper);
				lower.Copy(par.lower);
			}

			/// <summary>
			/// Reads only lower.exist but writes both. If upper.exist is true and lower.exist is
			/// false after direct assignment, exist reports false.
			/// </summary>
			public bool exist
			{
				get { return lower.exist; }
				set { lower.exist = value; upper.exist = value; }
			}
		}

		public class PlateParams
		{
			public bool oneSided;
			public double length;
			public RexDouble height = new RexDouble();
			public double thick;
			public bool center;
			public double dist;
			public string materialName;
			public FixType joint2beam;
			public bool exist;

			/// <summary>
			/// Copies all nine fields; height is created by its field initializer, so its val can
			/// be written without a constructor.
			/// </summary>
			public void Copy(PlateParams par)
			{
				oneSided = par.oneSided;
				length = par.length;
				height.val = par.height.val;
				thick = par.thick;
				center = par.center;
				dist = par.dist;
				materialName = par.materialName;
				joint2beam = par.joint2beam;
				exist = par.exist;
			}
		}

		public class SeatParams
		{
			public bool exist;
			public SectionParams section;
			public RexDouble length;
			public FixType joint2main;
			public FixType joint2beam;
			public Position position;

			/// <summary>
			/// Creates section and length so that Copy can write into them; joint2main, joint2beam
			/// and position default to bolted and long_p.
			/// </summary>
			public SeatParams()
			{
				section = new SectionParams();
				length = new RexDouble();
			}
			public void Copy(SeatParams par)
			{
				exist = par.exist;
				section.Copy(par.section);
				length.val = par.length.val;
				joint2main = par.joint2main;
				joint2beam = par.joint2beam;
				position = par.position;
			}
		}

		public class SeatsParams
		{
			public enum SeatType {seatL, seatT}
			public SeatsParams.SeatType seatType;
			public SeatParams upper;
			public SeatParams lower;

			public SeatsParams()
			{
				upper = new SeatParams();
				lower = new SeatParams();
			}

			/// <summary>
			/// seatType defaults to seatL, the first member; upper and lower are copied through
			/// their own Copy methods.
			/// </summary>
			public void Copy(SeatsParams par)
			{
				seatType = par.seatType;
				upper.Copy(par.upper);
				lower.Copy(par.lower);
			}

			/// <summary>
			/// Follows the same rule as BracketsParams.exist: it reports lower.exist and sets both
			/// seats.
			/// </summary>
			public bool exist
			{
				get { return lower.exist; }
				set { lower.exist = value; upper.exist = value; }
			}
		}

		/// <summary>
		/// Unlike the other parameter classes, this one has no Copy method. Its fields default to
		/// false, StiffType.long_s and BeamType.web.
		/// </summary>
		public class SelectionParams
		{
			public enum StiffType {long_s, short_s, stiff_long = long_s, stiff_short = short_s};
			/// <summary>The main member's part the beam meets; the pages also call the web side I (an
			/// I-section main member) and the flange side welded; channel stands for a channel-section beam, which the beam page
			/// treats apart.</summary>
			public enum BeamType {web, flange, channel, I = web, welded = flange};
			public bool plate;
			public bool angle;
			public bool stiff;
			public bool seat;

			public StiffType stiffLeft;
			public StiffType stiffRight;

			public bool beamExistLeft;

			public bool symmetrical;

			public BeamType beamType;
		}

		public class StiffCutsParams
		{
			public double edge;
			public double top;
			public double bottom;
			public double length;

			public void Copy(StiffCutsParams par)
			{
				edge = par.edge;
				top = par.top;
				bottom = par.bottom;
				length = par.length;
			}
		}

		public class StiffParams
		{
			public RexDouble width;
			public double length;
			public double thick;
			public StiffCutsParams cutsParams;
			public string materialName;
			public FixType joint2beam;

			/// <summary>
			/// Creates cutsParams and width so that Copy can write into them.
			/// </summary>
			public StiffParams()
			{
				cutsParams = new StiffCutsParams();
				width = new RexDouble();
			}

			/// <summary>
			/// Copies all six fields; cutsParams goes through StiffCutsParams.Copy and width
			/// through val, so no sub-object is shared with par.
			/// </summary>
			public void Copy(StiffParams par)
			{
				width.val = par.width.val;
				length = par.length;
				thick = par.thick;
				materialName = par.materialName;
				cutsParams.Copy(par.cutsParams);
				joint2beam = par.joint2beam;
			}
		}

		public class WeldsParams
		{
			/// <summary>
			/// mainPlateType is the only WeldType here; the other five values are plain doubles
			/// copied as they are.
			/// </summary>
			public WeldType mainPlateType;
			public double mainPlate;
			public double plateBeam;
			public double mainAngle;
			public double angleBeam;
			public double stiffBeam;

			public void Copy(WeldsParams par)
			{
				mainPlateType = par.mainPlateType;
				mainPlate = par.mainPlate;
				plateBeam = par.plateBeam;
				mainAngle = par.mainAngle;
				angleBeam = par.angleBeam;
				stiffBeam = par.stiffBeam;
			}
		}

		public class SBWeldsParams
		{
			public double mainUpperSeat;
			public double mainLowerSeat;
			public double upperSeatBeam;
			public double lowerSeatBeam;

			/// <summary>
			/// Only the two bracket rows carry a WeldType; the seat values have no type field.
			/// </summary>
			public WeldType columnBracketUpperType;
			public WeldType columnBracketLowerType;

			public double mainUpperBracket;
			public double mainLowerBracket;
			public double upperBracketBeam;
			public double lowerBracketBeam;

			public void Copy(SBWeldsParams par)
			{
				mainUpperSeat       = par.mainUpperSeat;
				mainLowerSeat       = par.mainLowerSeat;
				upperSeatBeam       = par.upperSeatBeam;
				lowerSeatBeam       = par.lowerSeatBeam;
				columnBracketUpperType = par.columnBracketUpperType;
				columnBracketLowerType = par.columnBracketLowerType;
				mainUpperBracket    = par.mainUpperBracket;
				mainLowerBracket    = par.mainLowerBracket;
				upperBracketBeam    = par.upperBracketBeam;
				lowerBracketBeam    = par.lowerBracketBeam;
			}
		}
		#endregion
	}
}
