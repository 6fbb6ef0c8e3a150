/*
 * Moves the EC32Params values of the connection data between this panel and the data in both
 * directions. The constructor registers each edit box with DFM under a unit kind, and the
 * SetDataBase and GetDataBase calls then pass values between those boxes and the data.
 * SetDialog_Common fills the controls from the data, and SetData_Common writes them back. The
 * code-independent and Robot variants first run SetDialog_Common and then each decide whether the
 * column length box can be edited.
 */
using System.Windows.Forms;
using Autodesk.REX.Controls;
using Autodesk.REX.Controls.Common;
using ColumnBaseJoint;
using ConnectionEditing;
using REX.Common;
using static REX.Common.REXUnits;

namespace SteelColumnCodeParams
{
	internal partial class ColumnCodeParamsControl : ConnectionEditorControl
	{
		public ColumnCodeParamsControl(REXExtension Ext) : base(Ext)
		{
			this.InitializeComponent();
			// Column length is entered in length units and the grout resistance in stress units.
			base.DFM.AddUnitObject(this.LcEditBox, EnumUnits.LENGTH, 1);
			base.DFM.AddUnitObject(this.fckgEditBox, EnumUnits.MeasureStress, 1);
			// The friction and beta coefficients are plain numbers, so they are registered with
			// EnumUnits.NONE.
			base.DFM.AddUnitObject(this.CfdEditBox, EnumUnits.NONE, 1);
			base.DFM.AddUnitObject(this.betaEditBox, EnumUnits.NONE, 1);
		}

		protected override void Dispose(bool disposing)
		{
			if (disposing && this.components != null)
			{
				this.components.Dispose();
			}
			base.Dispose(disposing);
		}

		protected override void SetLayout_Common()
		{
		}

		protected override void SetDialog_Common()
		{
			base.DFM.SetDataBase(this.LcEditBox, base.ThisData.EC32Params.columnLength);
			REX.DSteelConnColumnB.Data.ParamsEC32.FrameTypes frameType = base.ThisData.EC32Params.frameType;
			// If frameType is neither sway nor noSway, neither branch runs and both radio buttons
			// keep their current checked state.
			if (frameType != REX.DSteelConnColumnB.Data.ParamsEC32.FrameTypes.sway)
			{
				if (frameType == REX.DSteelConnColumnB.Data.ParamsEC32.FrameTypes.noSway)
				{
					this.SwayRadioButton.Checked = false;
					this.NoSwayRadioButton.Checked = true;
				}
			}
			else
			{
				this.SwayRadioButton.Checked = true;
				this.NoSwayRadioButton.Checked = false;
			}
			REX.DSteelConnColumnB.Data.ParamsEC32.ConcreteTypes concreteType = base.ThisData.EC32Params.concreteType;
			// As with the frame type, a concreteType other than noCracked or cracked leaves both
			// buttons unchanged.
			if (concreteType != REX.DSteelConnColumnB.Data.ParamsEC32.ConcreteTypes.noCracked)
			{
				if (concreteType == REX.DSteelConnColumnB.Data.ParamsEC32.ConcreteTypes.cracked)
				{
					this.NoCrackedRadioButton.Checked = false;
					this.CrackedRadioButton.Checked = true;
				}
			}
			else
			{
				this.NoCrackedRadioButton.Checked = true;
				this.CrackedRadioButton.Checked = false;
			}
			base.DFM.SetDataBase(this.LcEditBox, base.ThisData.EC32Params.columnLength);
			base.DFM.SetDataBase(this.fckgEditBox, base.ThisData.EC32Params.charactResist);
			base.DFM.SetDataBase(this.CfdEditBox, base.ThisData.EC32Params.frictionCoeff);
			base.DFM.SetDataBase(this.betaEditBox, base.ThisData.EC32Params.betaCoeff);
		}

		protected override void SetDialog_CodeIndependent()
		{
			this.SetDialog_Common();
			// Outside Robot, the length can be edited only when the data did not come from a
			// structure.
			this.LcEditBox.Enabled = !base.ThisData.Global.isFromStructure;
		}

		protected override void SetDialog_Robot()
		{
			this.SetDialog_Common();
			RobotOM.IRJointConnectionInfo rjconn = ((ColumnBaseExtension)base.ThisExtension).RobotFactoryAccess.GetConnectionInfo();
			// A null connection info disables the box, and so does any definition type other than
			// I_RJCD_EDIT.
			this.LcEditBox.Enabled = (rjconn != null && rjconn.DefType == RobotOM.IRJointConnectionDefType.I_RJCD_EDIT);
		}

		protected override void SetData_Common()
		{
			base.ThisData.EC32Params.columnLength = base.DFM.GetDataBase(this.LcEditBox);
			// If neither button is checked, frameType keeps the value it already had.
			if (this.SwayRadioButton.Checked)
			{
				base.ThisData.EC32Params.frameType = REX.DSteelConnColumnB.Data.ParamsEC32.FrameTypes.sway;
			}
			else if (this.NoSwayRadioButton.Checked)
			{
				base.ThisData.EC32Params.frameType = REX.DSteelConnColumnB.Data.ParamsEC32.FrameTypes.noSway;
			}
			// As with the frame type, concreteType keeps its stored value when neither button is
			// checked.
			if (this.NoCrackedRadioButton.Checked)
			{
				base.ThisData.EC32Params.concreteType = REX.DSteelConnColumnB.Data.ParamsEC32.ConcreteTypes.noCracked;
			}
			else if (this.CrackedRadioButton.Checked)
			{
				base.ThisData.EC32Params.concreteType = REX.DSteelConnColumnB.Data.ParamsEC32.ConcreteTypes.cracked;
			}
			base.ThisData.EC32Params.columnLength = base.DFM.GetDataBase(this.LcEditBox);
			base.ThisData.EC32Params.charactResist = base.DFM.GetDataBase(this.fckgEditBox);
			base.ThisData.EC32Params.frictionCoeff = base.DFM.GetDataBase(this.CfdEditBox);
			base.ThisData.EC32Params.betaCoeff = base.DFM.GetDataBase(this.betaEditBox);
		}
	}
}
