/*
 * Holds a fixed catalogue of default family locations, each a BDefaultPathRevit built from a
 * metric relative path and an imperial relative path, in that order. Entries are static fields
 * grouped by bridge element in nested abstract classes, so a caller reaches one by member access
 * such as BDefaultPathsRevit.Deck.Flat.Single without creating an instance. Nothing here is
 * computed: each value comes from a static initializer, and no member reads or calls another.
 */
using System;
using System.Linq;

namespace REX.Bridges.Common.Bridge.Revit
{
	/// <summary>
	/// REX Bridge: This class represent the set of default paths for REX Bridge Revit Families
	/// File Version 2011.3.0.1503
	/// 
	/// We have to keep the structure of this class as it is, so that we can get an appropriate string from
	/// elements/relative/path/name
	/// </summary>
	public class BDefaultPathsRevit 
	{
		/// <summary>
		/// Only this field is readonly. It passes null for both paths, as do
		/// Abutment.OneSlopeWithWingWalls and Deck.Flat.Double, so those two entries are built from
		/// the same arguments as Empty.
		/// </summary>
		public static readonly BDefaultPathRevit Empty = new BDefaultPathRevit(null, null);
		
		/// <summary>
		/// Unlike Empty, this and every other entry is a plain static field, so an assignment
		/// anywhere in the program replaces that default for all later readers. The first argument
		/// is the metric path and the second the imperial one. The metric file name carries an M_
		/// prefix and the imperial one an I_ prefix, a pattern that every non-null entry except
		/// Mass follows.
		/// </summary>
		public static BDefaultPathRevit Bearing
			= new BDefaultPathRevit("Bearing\\Metric\\M_Bearing_rectangle", "Bearing\\Imperial\\I_Bearing_rectangle");

		/// <summary>
		/// Both units point to a file with the same name, Mass, and differ only in the Metric or
		/// Imperial folder.
		/// </summary>
		public static BDefaultPathRevit Mass 
			= new BDefaultPathRevit("Mass\\Metric\\Mass", "Mass\\Imperial\\Mass");

		/// <summary>
		/// Being abstract and holding only static members, the nested classes act purely as groups.
		/// Abutment groups its variants by the number of slopes and by whether wing walls are
		/// present.
		/// </summary>
		public abstract class Abutment
		{
			/// <summary>
			/// Built with null for both units, the same arguments as Empty.
			/// </summary>
			public static BDefaultPathRevit OneSlopeWithWingWalls = new BDefaultPathRevit(null, null);

			public static BDefaultPathRevit NoSlope
				= new BDefaultPathRevit("Abutment\\NoSlope\\Metric\\M_Abutment_basic_no_slope_no_foundation", "Abutment\\NoSlope\\Imperial\\I_Abutment_basic_no_slope_no_foundation");

			public static BDefaultPathRevit NoSlopeWithWingWalls
				= new BDefaultPathRevit("Abutment\\NoSlopeWithWings\\Metric\\M_Abutment_wing_walls_basic_no_slope_no_foundation", "Abutment\\NoSlopeWithWings\\Imperial\\I_Abutment_wing_walls_basic_no_slope_no_foundation");
			
			public static BDefaultPathRevit TwoSlopes
				= new BDefaultPathRevit("Abutment\\TwoSlopes\\Metric\\M_Abutment_basic_no_foundation", "Abutment\\TwoSlopes\\Imperial\\I_Abutment_basic_no_foundation");
			
			public static BDefaultPathRevit TwoSlopesWithWingWalls
				= new BDefaultPathRevit("Abutment\\TwoSlopesWithWings\\Metric\\M_Abutment_wing_walls_basic_no_foundation", "Abutment\\TwoSlopesWithWings\\Imperial\\I_Abutment_wing_walls_basic_no_foundation");
		}

		public abstract class Barrier
		{
			public static BDefaultPathRevit Sloped
				= new BDefaultPathRevit("Barrier\\Sloped\\Metric\\M_Barrier_Profile_Sloped", "Barrier\\Sloped\\Imperial\\I_Barrier_Profile_Sloped");

			public static BDefaultPathRevit Unsloped
				= new BDefaultPathRevit("Barrier\\Unsloped\\Metric\\M_Barrier_Profile_Unsloped", "Barrier\\Unsloped\\Imperial\\I_Barrier_Profile_Unsloped");
		}
		
		public abstract class BearingPedestal
		{
			public static BDefaultPathRevit Straight
				= new BDefaultPathRevit("BearingPedestal\\Straight\\Metric\\M_Bearing_pedestal_square", "BearingPedestal\\Straight\\Imperial\\I_Bearing_pedestal_square");
		}

		public abstract class Deck
		{
			/// <summary>
			/// Deck paths add the profile kind (ConstHeight, Flat, InconstHeight) as a further
			/// nesting level, each with Single and Double variants.
			/// </summary>
			public abstract class ConstHeight
			{
				public static BDefaultPathRevit Single =
					new BDefaultPathRevit("Deck\\ConstHeight Single\\Metric\\M_Deck_Profile_ConstHeight_Single",
									  "Deck\\ConstHeight Single\\Imperial\\I_Deck_Profile_ConstHeight_Single");

				/// <summary>
				/// This entry lies in the same "ConstHeight Single" folder as Single, and the
				/// Double suffix appears only in the file name. The InconstHeight and Roadway
				/// Double entries use the same layout.
				/// </summary>
				public static BDefaultPathRevit Double =
					new BDefaultPathRevit("Deck\\ConstHeight Single\\Metric\\M_Deck_Profile_ConstHeight_Double",
									  "Deck\\ConstHeight Single\\Imperial\\I_Deck_Profile_ConstHeight_Double");
			}

			public abstract class Flat
			{
				public static BDefaultPathRevit Single =
					new BDefaultPathRevit("Deck\\Flat Single\\Metric\\M_Deck_Profile_Flat_Single",
									  "Deck\\Flat Single\\Imperial\\I_Deck_Profile_Flat_Single");

				/// <summary>
				/// Flat has no Double file, so both units are null here.
				/// </summary>
				public static BDefaultPathRevit Double =
					new BDefaultPathRevit(null, null);
			}

			public abstract class InconstHeight
			{
				public static BDefaultPathRevit Single =
					new BDefaultPathRevit("Deck\\InconstHeight Single\\Metric\\M_Deck_Profile_InconstHeight_Single",
									  "Deck\\InconstHeight Single\\Imperial\\I_Deck_Profile_InconstHeight_Single");

				public static BDefaultPathRevit Double =
					new BDefaultPathRevit("Deck\\InconstHeight Single\\Metric\\M_Deck_Profile_InconstHeight_Double",
									  "Deck\\InconstHeight Single\\Imperial\\I_Deck_Profile_InconstHeight_Double");
			}
		}
		
		public abstract class Girder
		{
			/// <summary>
			/// Girder folders add a material level (Steel or Concrete) and a symmetry level before
			/// the unit folder, which makes these the deepest paths here. Their file names contain
			/// spaces.
			/// </summary>
			public static BDefaultPathRevit SteelSymmetric =
				new BDefaultPathRevit("Girder\\Steel\\Symmetric\\Metric\\M_Welded Wide Flange",
								  "Girder\\Steel\\Symmetric\\Imperial\\I_Welded Wide Flange");

			public static BDefaultPathRevit SteelNonSymmetric =
				new BDefaultPathRevit("Girder\\Steel\\NonSymmetric\\Metric\\M_Welded Reduced Flange",
								  "Girder\\Steel\\NonSymmetric\\Imperial\\I_Welded Reduced Flange");

			public static BDefaultPathRevit ConcreteNonSymmetric =
				new BDefaultPathRevit("Girder\\Concrete\\NonSymmetric\\Metric\\M_Prestressed Concrete I-Beam Girder",
								  "Girder\\Concrete\\NonSymmetric\\Imperial\\I_Prestressed Concrete I-Beam Girder");
		}
		
		public abstract class Haunch
		{
			/// <summary>
			/// For AngleOnly, the folder name differs from the field name: its files sit under
			/// Haunch\Angle.
			/// </summary>
			public static BDefaultPathRevit AngleAndStraight
				= new BDefaultPathRevit("Haunch\\AngleAndStraight\\Metric\\M_Angle_And_Straight", "Haunch\\AngleAndStraight\\Imperial\\I_Angle_And_Straight");

			public static BDefaultPathRevit AngleOnly
				= new BDefaultPathRevit("Haunch\\Angle\\Metric\\M_Angle_Only", "Haunch\\Angle\\Imperial\\I_Angle_Only");

			public static BDefaultPathRevit Straight
				= new BDefaultPathRevit("Haunch\\Straight\\Metric\\M_Straight", "Haunch\\Straight\\Imperial\\I_Straight");

		}
		
		public abstract class Pier
		{
			/// <summary>
			/// Pier field names spell out "One", while the folders use the digit, as in
			/// OneSlope1Bent.
			/// </summary>
			public static BDefaultPathRevit OneSlopeOneBent
				= new BDefaultPathRevit("Pier\\OneSlope1Bent\\Metric\\M_Bent_slope_modified", "Pier\\OneSlope1Bent\\Imperial\\I_Bent_slope_modified");

			public static BDefaultPathRevit TwoSlopesOneBent
				= new BDefaultPathRevit("Pier\\TwoSlopes1Bent\\Metric\\M_Pier_two_slopes_cap", "Pier\\TwoSlopes1Bent\\Imperial\\I_Pier_two_slopes_cap");

			public static BDefaultPathRevit NoSlopeOneBent
				= new BDefaultPathRevit("Pier\\NoSlope1Bent\\Metric\\M_Pier_rectangular_cap", "Pier\\NoSlope1Bent\\Imperial\\I_Pier_rectangular_cap");
		}

		public abstract class Roadway
		{
			/// <summary>
			/// Roadway mirrors the ConstHeight and InconstHeight layout of Deck, with Roadway in
			/// place of Deck in folder and file names, and it has no Flat group.
			/// </summary>
			public abstract class ConstHeight
			{
				public static BDefaultPathRevit Single =
					new BDefaultPathRevit("Roadway\\ConstHeight Single\\Metric\\M_Roadway_Profile_ConstHeight_Single",
									  "Roadway\\ConstHeight Single\\Imperial\\I_Roadway_Profile_ConstHeight_Single");

				public static BDefaultPathRevit Double =
					new BDefaultPathRevit("Roadway\\ConstHeight Single\\Metric\\M_Roadway_Profile_ConstHeight_Double",
									  "Roadway\\ConstHeight Single\\Imperial\\I_Roadway_Profile_ConstHeight_Double");
			}

			public abstract class InconstHeight
			{
				public static BDefaultPathRevit Single =
					new BDefaultPathRevit("Roadway\\InconstHeight Single\\Metric\\M_Roadway_Profile_InconstHeight_Single",
									  "Roadway\\InconstHeight Single\\Imperial\\I_Roadway_Profile_InconstHeight_Single");

				public static BDefaultPathRevit Double =
					new BDefaultPathRevit("Roadway\\InconstHeight Single\\Metric\\M_Roadway_Profile_InconstHeight_Double",
									  "Roadway\\InconstHeight Single\\Imperial\\I_Roadway_Profile_InconstHeight_Double");
			}
		}
	}
}
