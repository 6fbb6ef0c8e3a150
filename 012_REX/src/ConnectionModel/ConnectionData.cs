/*
 * Holds the column connection's parameters in one object. OnSetDefaults fills in base-unit
 * starting values. OnSave and OnLoad write and read them as one binary block, in a fixed order
 * that both methods must keep in step. FootValues gives the twelve foot dimensions in that same
 * order for OnSave.
 */
using System.Drawing;
using System.IO;
using Autodesk.REX.Common;
using REX.Common;
using REX.Common.Geometry;
using REX.Common.Robot.Tools;

namespace ConnectionModel
{
	/// <summary>
	/// The parameters of the column connection: the kind of joint (a column alone or a column on a
	/// base plate), the column and its section, the end plate, the concrete foot and its dimensions,
	/// the material lists the pages offer and the stored dialog position. Lengths are in base units.
	/// </summary>
	internal class ConnectionData : REXData
	{
		public enum ConnectionKind
		{
			ColumnOnly,
			BasePlate
		}

		public class ConnectionParams
		{
			public ConnectionKind Kind = ConnectionKind.ColumnOnly;
		}

		public class FootTypes
		{
			/// <summary>The foot under the plate; Pyramid is the stepped foot under the name the foot page uses.</summary>
			public enum FootType
			{
				None,
				Stepped,
				/// <summary>
				/// Pyramid takes the value of Stepped (1), so the two names compare equal and give
				/// the same stored int. Welded therefore gets 2.
				/// </summary>
				Pyramid = Stepped,
				Welded
			}

			public FootType Type = FootType.None;
		}

		public class ColumnParams
		{
			public double Length;
			public REXSectionDimens Dimens = new REXSectionDimens();
		}

		public class ConcreteParams
		{
			public string Name = "";
			public double ConcreteClass;
			public double CementAmount;
			public double SteelConcreteRatio;
		}

		public class FootDimensions
		{
			public double L, B, H;
			public double l1, b1, h1;
			public double l2, b2, h2;
			public double o1, o2, a1;
		}

		public class MaterialList
		{
			public string[] Names = new string[0];
		}

		public class PlateParams
		{
			public double LpThickness;
			public double BpThickness;
			public double TpThickness;
			public string Material = "";
		}

		public class CalcModelSettings
		{
			public enum CalcModelType
			{
				Elastic,
				Plastic
			}

			public CalcModelType eCalcModel = CalcModelType.Elastic;
		}

		public class SettingsParams
		{
			public Point DialogPosition;
		}

		public ConnectionParams Connection = new ConnectionParams();
		public FootTypes Foot = new FootTypes();
		public ColumnParams Column = new ColumnParams();
		public SectionParams Section = new SectionParams();
		public ConcreteParams Concrete = new ConcreteParams();
		public FootDimensions Dimensions = new FootDimensions();
		public MaterialList Concretes = new MaterialList();
		public MaterialList Steels = new MaterialList();
		public PlateParams cPlateData = new PlateParams();
		public CalcModelSettings cCalcModel = new CalcModelSettings();
		public SettingsParams Settings = new SettingsParams();

		public ConnectionData(REXExtension Ext) : base(Ext)
		{
			// OnLoad reads the block only when the loaded version is at least this value.
			this.VersionCurrent = 1L;
			// The column's dimensions are the section's: the dimension page edits what the
			// section reads from the analysis program.
			this.Column.Dimens = this.Section.Dimens;
		}

		protected override void OnSetDefaults(REXUnitsSystemType UnitsSystem)
		{
			this.Connection.Kind = ConnectionKind.ColumnOnly;
			this.Foot.Type = FootTypes.FootType.None;
			this.cCalcModel.eCalcModel = CalcModelSettings.CalcModelType.Elastic;
			// The foot defaults are 1.0 × 1.0 × 0.8, then 0.6 × 0.6 × 0.4, then 0.4 × 0.4 × 0.2,
			// with 0.05 offsets. Concrete.Name, cPlateData.Material and Settings keep whatever
			// they already hold.
			this.Column.Length = 3.0;
			this.Concrete.ConcreteClass = 25.0;
			this.Concrete.CementAmount = 1.0;
			this.Concrete.SteelConcreteRatio = 7.0;
			this.cPlateData.LpThickness = 0.02;
			this.cPlateData.BpThickness = 0.02;
			this.cPlateData.TpThickness = 0.02;
			this.Dimensions.L = 1.0;
			this.Dimensions.B = 1.0;
			this.Dimensions.H = 0.8;
			this.Dimensions.l1 = 0.6;
			this.Dimensions.b1 = 0.6;
			this.Dimensions.h1 = 0.4;
			this.Dimensions.l2 = 0.4;
			this.Dimensions.b2 = 0.4;
			this.Dimensions.h2 = 0.2;
			this.Dimensions.o1 = 0.05;
			this.Dimensions.o2 = 0.05;
			this.Dimensions.a1 = 0.05;
		}

		/// <summary>The write order must match the read order in OnLoad.</summary>
		protected override bool OnSave(ref BinaryWriter Data)
		{
			// Enums are stored as Int32 and cast back on load without any range check. A stored
			// value outside the enum survives as an unnamed value.
			Data.Write((int)this.Connection.Kind);
			Data.Write((int)this.Foot.Type);
			Data.Write((int)this.cCalcModel.eCalcModel);
			Data.Write(this.Column.Length);
			// A null name is written as an empty string, because BinaryWriter.Write(string) throws
			// on null. After a load, a null name therefore comes back as "".
			Data.Write(this.Concrete.Name ?? "");
			Data.Write(this.Concrete.ConcreteClass);
			Data.Write(this.Concrete.CementAmount);
			Data.Write(this.Concrete.SteelConcreteRatio);
			Data.Write(this.cPlateData.LpThickness);
			Data.Write(this.cPlateData.BpThickness);
			Data.Write(this.cPlateData.TpThickness);
			Data.Write(this.cPlateData.Material ?? "");
			// Writes twelve doubles in the order L, B, H, l1, b1, h1, l2, b2, h2, o1, o2, a1. This
			// is exactly the order of the reads in OnLoad.
			foreach (double value in this.FootValues())
			{
				Data.Write(value);
			}
			// Point coordinates are ints, so they are written as Int32 to match the two ReadInt32
			// calls in OnLoad.
			Data.Write(this.Settings.DialogPosition.X);
			Data.Write(this.Settings.DialogPosition.Y);
			return true;
		}

		protected override bool OnLoad(ref BinaryReader Data)
		{
			// A block saved before version 1 holds none of these fields. The method returns
			// success and leaves the current values untouched.
			if (this.VersionLoaded < 1L)
			{
				return true;
			}
			this.Connection.Kind = (ConnectionKind)Data.ReadInt32();
			this.Foot.Type = (FootTypes.FootType)Data.ReadInt32();
			this.cCalcModel.eCalcModel = (CalcModelSettings.CalcModelType)Data.ReadInt32();
			this.Column.Length = Data.ReadDouble();
			this.Concrete.Name = Data.ReadString();
			this.Concrete.ConcreteClass = Data.ReadDouble();
			this.Concrete.CementAmount = Data.ReadDouble();
			this.Concrete.SteelConcreteRatio = Data.ReadDouble();
			this.cPlateData.LpThickness = Data.ReadDouble();
			this.cPlateData.BpThickness = Data.ReadDouble();
			this.cPlateData.TpThickness = Data.ReadDouble();
			this.cPlateData.Material = Data.ReadString();
			// FootDimensions is a class, so d refers to the data's own Dimensions object. The
			// assignments below change the data directly.
			FootDimensions d = this.Dimensions;
			d.L = Data.ReadDouble(); d.B = Data.ReadDouble(); d.H = Data.ReadDouble();
			d.l1 = Data.ReadDouble(); d.b1 = Data.ReadDouble(); d.h1 = Data.ReadDouble();
			d.l2 = Data.ReadDouble(); d.b2 = Data.ReadDouble(); d.h2 = Data.ReadDouble();
			d.o1 = Data.ReadDouble(); d.o2 = Data.ReadDouble(); d.a1 = Data.ReadDouble();
			// C# evaluates arguments left to right, so the first Int32 read becomes X and the
			// second becomes Y, as OnSave wrote them.
			this.Settings.DialogPosition = new Point(Data.ReadInt32(), Data.ReadInt32());
			return true;
		}

		/// <summary>
		/// Returns a new array each call. Changing its entries does not change Dimensions.
		/// </summary>
		private double[] FootValues()
		{
			FootDimensions d = this.Dimensions;
			return new double[] { d.L, d.B, d.H, d.l1, d.b1, d.h1, d.l2, d.b2, d.h2, d.o1, d.o2, d.a1 };
		}
	}
}
