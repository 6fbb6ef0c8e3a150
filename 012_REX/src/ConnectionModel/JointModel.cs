using Autodesk.REX.Common;
using REX.Common.Robot.Tools;
using RobotOM;
using SteelColumnConnections;

namespace ConnectionModel
{
	/// <summary>
	/// The column joint open in the analysis program: takes the running program from the engine, reads the
	/// joint being edited (connection number -1) into the connection data and writes the data back
	/// when the user accepts the dialog. A fixed column base is a column on a base plate; any other
	/// joint is the column alone.
	/// </summary>
	internal class JointModel
	{
		private readonly SteelConnectionExtension extension;

		private RobotApplication robotApp;

		private RJointConnectionInfo connectionInfo;

		private RJointConnection joint;

		public JointModel(SteelConnectionExtension extension)
		{
			this.extension = extension;
		}

		/// <summary>The running analysis program.</summary>
		public RobotApplication RobotApp
		{
			get { return this.robotApp; }
		}

		/// <summary>Takes the running program from the engine and reads the open joint and the material lists.</summary>
		public void Initialize()
		{
			this.robotApp = this.extension.Robot.RobotApplication as RobotApplication;
			this.Refresh();
		}

		/// <summary>Reads the open joint again into the connection data.</summary>
		public void Refresh()
		{
			ConnectionData data = this.extension.GetConnectionData();
			this.connectionInfo = this.robotApp.Project.Connections.GetInfo(-1);
			this.joint = this.robotApp.Project.Connections.Get(-1);
			RobotDataManagers.LoadSteelMaterials(ref data.Steels.Names, this.robotApp);
			RobotDataManagers.LoadConcreteMaterials(ref data.Concretes.Names, this.robotApp);

			RJointFixedColumnBase fixedBase = this.joint as RJointFixedColumnBase;
			RJointPinnedColumnBase pinnedBase = this.joint as RJointPinnedColumnBase;
			data.Connection.Kind = fixedBase != null ? ConnectionData.ConnectionKind.BasePlate : ConnectionData.ConnectionKind.ColumnOnly;
			if (fixedBase != null)
			{
				data.Column.Length = fixedBase.ColumnLength;
				data.cPlateData.BpThickness = Given(fixedBase.Base.Thick, data.cPlateData.BpThickness);
				data.cPlateData.TpThickness = Given(fixedBase.UpperPlate.Thick, data.cPlateData.TpThickness);
				data.cPlateData.LpThickness = Given(fixedBase.FootPlate.Thick, data.cPlateData.LpThickness);
				data.cPlateData.Material = fixedBase.GetMaterialName(IRJointColumnBElementType.EType_BasePlate);
				data.cCalcModel.eCalcModel = fixedBase.ColumnBaseCalcModel == IRJointColumnBaseCalcModelType.Model_Plastic
					? ConnectionData.CalcModelSettings.CalcModelType.Plastic
					: ConnectionData.CalcModelSettings.CalcModelType.Elastic;
				RJointFoundation foundation = fixedBase.Foundation;
				ConnectionData.FootDimensions d = data.Dimensions;
				data.Foot.Type = (ConnectionData.FootTypes.FootType)foundation.Type;
				d.L = Given(foundation.Length, d.L); d.B = Given(foundation.Width, d.B); d.H = Given(foundation.Height, d.H);
				d.l1 = Given(foundation.L1, d.l1); d.b1 = Given(foundation.B1, d.b1); d.h1 = Given(foundation.H1, d.h1);
				d.l2 = Given(foundation.L2, d.l2); d.b2 = Given(foundation.B2, d.b2); d.h2 = Given(foundation.H2, d.h2);
				d.o1 = Given(foundation.O1, d.o1); d.o2 = Given(foundation.O2, d.o2); d.a1 = Given(foundation.A1, d.a1);
				data.Concrete.Name = foundation.Material ?? "";
			}
			else if (pinnedBase != null)
			{
				data.Column.Length = pinnedBase.ColumnLength;
			}
			RJointProfile profile = this.GetProfile();
			if (profile != null && this.connectionInfo != null)
			{
				RobotDataManagers.ReadSectionData(this.connectionInfo.Node, profile, ref data.Section, this.robotApp, this.extension.Units, this.connectionInfo.DefType);
				data.Column.Dimens = data.Section.Dimens;
			}
		}

		/// <summary>Writes the connection data into the open joint and stores the joint in the program.</summary>
		public void SaveJoint()
		{
			this.StoreData();
			if (this.joint != null && this.connectionInfo != null)
			{
				this.joint.SetToRobot(this.connectionInfo);
				this.connectionInfo = this.robotApp.Project.Connections.GetInfo(-1);
			}
		}

		/// <summary>Copies the connection data into the joint object (the program keeps it on SaveJoint).</summary>
		public void StoreData()
		{
			ConnectionData data = this.extension.GetConnectionData();
			RJointProfile profile = this.GetProfile();
			if (profile != null)
			{
				profile.Section = data.Section.name;
				profile.Material = data.Section.materialName;
			}
			RJointFixedColumnBase fixedBase = this.joint as RJointFixedColumnBase;
			if (fixedBase != null)
			{
				fixedBase.ColumnLength = data.Column.Length;
				fixedBase.Base.Thick = data.cPlateData.BpThickness;
				fixedBase.UpperPlate.Thick = data.cPlateData.TpThickness;
				fixedBase.FootPlate.Thick = data.cPlateData.LpThickness;
				fixedBase.SetMaterialName(IRJointColumnBElementType.EType_BasePlate, data.cPlateData.Material);
				fixedBase.ColumnBaseCalcModel = data.cCalcModel.eCalcModel == ConnectionData.CalcModelSettings.CalcModelType.Plastic
					? IRJointColumnBaseCalcModelType.Model_Plastic
					: IRJointColumnBaseCalcModelType.Model_Elastic;
				RJointFoundation foundation = fixedBase.Foundation;
				ConnectionData.FootDimensions d = data.Dimensions;
				foundation.Type = (IRJointFoundationType)data.Foot.Type;
				foundation.Length = d.L; foundation.Width = d.B; foundation.Height = d.H;
				foundation.L1 = d.l1; foundation.B1 = d.b1; foundation.H1 = d.h1;
				foundation.L2 = d.l2; foundation.B2 = d.b2; foundation.H2 = d.h2;
				foundation.O1 = d.o1; foundation.O2 = d.o2; foundation.A1 = d.a1;
				foundation.Material = data.Concrete.Name;
			}
			RJointPinnedColumnBase pinnedBase = this.joint as RJointPinnedColumnBase;
			if (pinnedBase != null)
			{
				pinnedBase.ColumnLength = data.Column.Length;
			}
		}

		/// <summary>The joint's value where the joint holds one (above 0), else the data's own (its default).</summary>
		private static double Given(double joint, double own)
		{
			return joint > 0 ? joint : own;
		}

		public ConnectionData.ConnectionKind GetConnectionKind()
		{
			return this.extension.GetConnectionData().Connection.Kind;
		}

		/// <summary>The joint's name as the program shows it.</summary>
		public string GetJointName()
		{
			if (this.connectionInfo == null)
			{
				return "";
			}
			return string.IsNullOrEmpty(this.connectionInfo.Name) ? this.connectionInfo.Number.ToString() : this.connectionInfo.Name;
		}

		/// <summary>The column's profile in the joint, or null when the joint has none.</summary>
		public RJointProfile GetProfile()
		{
			RJointFixedColumnBase fixedBase = this.joint as RJointFixedColumnBase;
			if (fixedBase != null)
			{
				return fixedBase.Profile;
			}
			RJointPinnedColumnBase pinnedBase = this.joint as RJointPinnedColumnBase;
			if (pinnedBase != null)
			{
				return pinnedBase.Profile;
			}
			return null;
		}

		public RJointConnectionInfo GetConnectionInfo()
		{
			return this.connectionInfo;
		}
	}
}
