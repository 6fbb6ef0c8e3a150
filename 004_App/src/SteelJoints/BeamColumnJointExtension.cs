/*
 * Moves one beam-to-column steel joint between Robot's connection model and the extension's shared
 * Data object, in both directions. ReadJointFromRobot binds the current connection and the active
 * design code. ReadDataFromRobot then hands each part of the joint to a small Read helper, which
 * converts dimensions with BaseFromInterface and fills Data. WriteDataToRobot runs the matching
 * Write helpers, which convert with Interface, and then pushes the joint back with SetToRobot.
 * Both the bolt readers and the bolt writers index into the bolt catalog held in Data.Global, and
 * the public entry points attach the extension's ShowError handler to MessageRaised only while
 * they run.
 */
using App.Extensions;
using REX.Common;
using REX.Common.Robot;
using REX.DSteelConnBeamData;
using RobotOM;
using System;
using System.Runtime.CompilerServices;
using static REX.DSteelConnBeamData.Data;

namespace SteelJoints
{
	internal partial class BeamColumnJointExtension : REXExtensionObject
	{

		/// <summary>
		/// Multicast delegate behind MessageRaised. It stays null while no handler is attached,
		/// which is why RaiseMessage tests it before invoking it.
		/// </summary>
		BeamColumnJointExtension.MessageHandler messageHandler;

		/// <summary>
		/// Robot application taken from the host extension in the constructor. Every Project access
		/// in this class, including connections, preferences and section reads, goes through it.
		/// </summary>
		public RobotApplication RobotApp;

		/// <summary>
		/// Kind of unit passed to every dimension conversion in this class, in both the Read and
		/// Write helpers. Changing it changes how every length, thickness, weld size and bolt
		/// diameter is scaled.
		/// </summary>
		public REXUnits.EnumUnits unitsDimension = REXUnits.EnumUnits.Dimensions_ConnectionDim;

		/// <summary>
		/// Set by ReadJointFromRobot from the active code number. ReadDataFromRobot copies it into
		/// Data.Global.code, and both data passes use it to choose the code-specific step.
		/// </summary>
		private JointCodeNumber jointCodeNumber;

		/// <summary>
		/// Name of the active code, read at the same time as the number. Only GetCodeName exposes
		/// it.
		/// </summary>
		private string codeName;

		/// <summary>
		/// Bound joint, or null when the current connection is not a beam-to-column joint. Every
		/// data pass starts by checking it and returns false when it is null.
		/// </summary>
		private RobotOM.RJointBeamColumn beamColumnJoint;

		/// <summary>
		/// Connection description taken from Robot. The section readers use its Node and DefType.
		/// WriteDataToRobot passes it to SetToRobot and then replaces it with a fresh GetInfo
		/// result after each save.
		/// </summary>
		private RobotOM.RJointConnectionInfo connectionInfo;

		/// <summary>
		/// Custom accessors so that handlers combine into messageHandler. The entry points below
		/// edit that field directly to attach ShowError temporarily.
		/// </summary>
		public event BeamColumnJointExtension.MessageHandler MessageRaised
		{

			// Synchronized on an instance accessor takes the instance's lock, so concurrent
			// subscribe calls do not lose each other's handlers.
			[MethodImpl(MethodImplOptions.Synchronized)]add
			{
			messageHandler = (BeamColumnJointExtension.MessageHandler) System.Delegate.Combine(messageHandler, value);
		}

			[MethodImpl(MethodImplOptions.Synchronized)]remove
			{
			messageHandler = (BeamColumnJointExtension.MessageHandler) System.Delegate.Remove(messageHandler, value);
		}
		}

		/// <summary>
		/// The as-cast yields null if the host's Robot object is not a RobotApplication.
		/// ReadJointFromRobot would then throw NullReferenceException on its first Project access.
		/// </summary>
		public BeamColumnJointExtension(REXExtension Extension) : base(Extension)
		{
			this.RobotApp = (Extension.Robot.RobotApplication as RobotApplication);

			// Binds the joint right away so that the getters work after construction. The bool
			// result is ignored here, so a non beam-to-column connection leaves beamColumnJoint
			// null rather than failing construction.
			ReadJointFromRobot();
		}

		/// <summary>
		/// Forwards a message and its level to whatever handlers are attached. With none attached,
		/// the message is dropped silently.
		/// </summary>
		public void RaiseMessage(string message, Autodesk.REX.Common.REXErrorLevel level)
		{
			if (messageHandler != null)
			{
				messageHandler(message, level);
			}
		}

		/// <summary>
		/// Returns the bound joint, which may be null. The three profile getters below dereference
		/// it, so they throw NullReferenceException when no beam-to-column joint is bound.
		/// </summary>
		public RobotOM.RJointBeamColumn GetBeamColumnJoint()
		{
			return this.beamColumnJoint;
		}

		public RobotOM.RJointProfile GetColumnProfile()
		{
			return this.beamColumnJoint.Column;
		}

		public RobotOM.RJointProfile GetBeamLeftProfile()
		{
			return this.beamColumnJoint.BeamLeft;
		}

		public RobotOM.RJointProfile GetBeamRightProfile()
		{
			return this.beamColumnJoint.BeamRight;
		}

		public RobotOM.RJointConnectionInfo GetConnectionInfo()
		{
			return this.connectionInfo;
		}

		public JointCodeNumber GetJointCodeNumber()
		{
			return this.jointCodeNumber;
		}

		public string GetCodeName()
		{
			return this.codeName;
		}

		/// <summary>
		/// Full first-time load: bolt catalog plus every joint value. Errors raised during the load
		/// go to the extension's ShowError only for the length of this call.
		/// </summary>
		public void InitializeFromRobot()
		{
			// Order matters: materials and the bolt catalog are loaded before ReadDataFromRobot
			// because the bolt readers look diameters up in that catalog. The joint is read by the
			// constructor; without a beam-to-column joint both readers return false.
			SteelConnectionExtension extension = (SteelConnectionExtension)base.ThisExtension;
			// Attaches ShowError before any reading starts, so messages raised by the readers
			// reach the user.
			messageHandler = (BeamColumnJointExtension.MessageHandler) System.Delegate.Combine(messageHandler, new BeamColumnJointExtension.MessageHandler(extension.ShowError));
			// Fills the global material list from Robot through a ref to the field, so the list
			// held in Data.Global is the one updated.
			REX.Common.Robot.Tools.RobotDataManagers.LoadSteelMaterials(ref extension.GetBeamData().Global.availableMaterials, this.RobotApp);
			// The catalog copy returns false when no joint is bound. Its result is not checked,
			// because ReadDataFromRobot makes the same null test.
			this.ConvertBoltsCatalog();
			this.ReadDataFromRobot();
			// Delegate.Remove matches by target and method, so this new delegate instance removes
			// the handler added above even though it is a different object.
			messageHandler = (BeamColumnJointExtension.MessageHandler) System.Delegate.Remove(messageHandler, new BeamColumnJointExtension.MessageHandler(extension.ShowError));
		}

		public void RefreshData()
		{
			SteelConnectionExtension extension = (SteelConnectionExtension)base.ThisExtension;
			extension.GetBeamData();
		}

		/// <summary>
		/// Writes the edited data back into Robot, with ShowError attached for the duration. The
		/// bool from WriteDataToRobot is discarded.
		/// </summary>
		public void SaveToRobot()
		{
			SteelConnectionExtension extension = (SteelConnectionExtension)base.ThisExtension;
			messageHandler = (BeamColumnJointExtension.MessageHandler) System.Delegate.Combine(messageHandler, new BeamColumnJointExtension.MessageHandler(extension.ShowError));
			this.WriteDataToRobot();
			messageHandler = (BeamColumnJointExtension.MessageHandler) System.Delegate.Remove(messageHandler, new BeamColumnJointExtension.MessageHandler(extension.ShowError));
		}

		/// <summary>
		/// Re-binds whatever connection Robot currently has and, only if it is a beam-to-column
		/// joint, reloads all values. It returns false when the connection is missing or of another
		/// kind.
		/// </summary>
		public bool LoadConnection()
		{
			SteelConnectionExtension extension = (SteelConnectionExtension)base.ThisExtension;
			messageHandler = (BeamColumnJointExtension.MessageHandler) System.Delegate.Combine(messageHandler, new BeamColumnJointExtension.MessageHandler(extension.ShowError));
			// Re-running ReadJointFromRobot also refreshes the code number, the code name and
			// connectionInfo, so a code changed in Robot since construction is picked up here.
			bool flag = this.ReadJointFromRobot();
			if (flag)
			{
				// Skipped when binding failed, leaving Data holding the values from the previous
				// load.
				flag = this.ReadDataFromRobot();
			}
			// Runs whether or not the load succeeded, so the visible layouts always follow
			// whatever Data now holds.
			extension.SetVisibleLayouts();
			messageHandler = (BeamColumnJointExtension.MessageHandler) System.Delegate.Remove(messageHandler, new BeamColumnJointExtension.MessageHandler(extension.ShowError));
			return flag;
		}

		/// <summary>
		/// Fixed answers: the joint is always editable and never read-only.
		/// </summary>
		public bool IsEditable()
		{
			return true;
		}

		public bool IsReadOnly()
		{
			return false;
		}

		/// <summary>
		/// Writes the column-to-beam distances and the beam end cuts (length, upper and lower
		/// height) for both sides. Each value is converted from base units with Interface using
		/// unitsDimension.
		/// </summary>
		private void WriteBeamParams(BeamParams leftBeam, BeamParams rightBeam, RobotOM.RJointBeamColumn joint)
		{
			REXUnits units = base.ThisExtension.Units;
			joint.DistColumnToBeamLeft = units.Interface(leftBeam.dist, this.unitsDimension, 1, Autodesk.REX.Common.REXInterfaceType.REXInterface_Click);
			joint.DistColumnToBeamRight = units.Interface(rightBeam.dist, this.unitsDimension, 1, Autodesk.REX.Common.REXInterfaceType.REXInterface_Click);
			joint.BeamLeftCutEnd.Length = units.Interface(leftBeam.cutLength, this.unitsDimension, 1, Autodesk.REX.Common.REXInterfaceType.REXInterface_Click);
			joint.BeamRightCutEnd.Length = units.Interface(rightBeam.cutLength, this.unitsDimension, 1, Autodesk.REX.Common.REXInterfaceType.REXInterface_Click);
			joint.BeamLeftCutEnd.HeightUpper = units.Interface(leftBeam.cutUp, this.unitsDimension, 1, Autodesk.REX.Common.REXInterfaceType.REXInterface_Click);
			joint.BeamRightCutEnd.HeightUpper = units.Interface(rightBeam.cutUp, this.unitsDimension, 1, Autodesk.REX.Common.REXInterfaceType.REXInterface_Click);
			joint.BeamLeftCutEnd.HeightLower = units.Interface(leftBeam.cutDown, this.unitsDimension, 1, Autodesk.REX.Common.REXInterfaceType.REXInterface_Click);
			joint.BeamRightCutEnd.HeightLower = units.Interface(rightBeam.cutDown, this.unitsDimension, 1, Autodesk.REX.Common.REXInterfaceType.REXInterface_Click);
		}

		/// <summary>
		/// Exact mirror of WriteBeamParams. Each Robot value goes through BaseFromInterface into
		/// the same BeamParams field that the writer reads from.
		/// </summary>
		private void ReadBeamParams(ref BeamParams leftBeam, ref BeamParams rightBeam, RobotOM.RJointBeamColumn joint)
		{
			REXUnits units = base.ThisExtension.Units;
			leftBeam.dist = units.BaseFromInterface(joint.DistColumnToBeamLeft, this.unitsDimension);
			rightBeam.dist = units.BaseFromInterface(joint.DistColumnToBeamRight, this.unitsDimension);
			leftBeam.cutLength = units.BaseFromInterface(joint.BeamLeftCutEnd.Length, this.unitsDimension);
			rightBeam.cutLength = units.BaseFromInterface(joint.BeamRightCutEnd.Length, this.unitsDimension);
			leftBeam.cutUp = units.BaseFromInterface(joint.BeamLeftCutEnd.HeightUpper, this.unitsDimension);
			rightBeam.cutUp = units.BaseFromInterface(joint.BeamRightCutEnd.HeightUpper, this.unitsDimension);
			leftBeam.cutDown = units.BaseFromInterface(joint.BeamLeftCutEnd.HeightLower, this.unitsDimension);
			rightBeam.cutDown = units.BaseFromInterface(joint.BeamRightCutEnd.HeightLower, this.unitsDimension);
		}

		/// <summary>
		/// Writes one cleat angle: its offset from the upper beam edge, its length, its connector
		/// types, its profile position and its material. The section's size is not written, only
		/// its material name.
		/// </summary>
		private void WriteAngle(AngleParams angle, RobotOM.RJointBeamAngle angleJoint)
		{
			REXUnits units = base.ThisExtension.Units;
			angleJoint.Element.DistFromUpperBeamEdge = units.Interface(angle.distance, this.unitsDimension, 1, Autodesk.REX.Common.REXInterfaceType.REXInterface_Click);
			angleJoint.Element.Length = units.Interface(angle.length.val, this.unitsDimension, 1, Autodesk.REX.Common.REXInterfaceType.REXInterface_Click);
			// Direct enum casts: these lines depend on FixType and Position sharing numeric values
			// with the Robot enums. Reordering either enum would silently change what Robot
			// receives.
			angleJoint.ConnectorsBeam = (RobotOM.IRJointConnectorsType)angle.joint2beam;
			angleJoint.ConnectorsMain = (RobotOM.IRJointConnectorsType)angle.joint2main;
			angleJoint.Element.ProfilePosition = (RobotOM.IRJointAngleProfilePosition)angle.position;
			// Only the material string is pushed to the profile. The profile's shape is left as
			// Robot has it.
			angleJoint.Element.Profile.Material = angle.section.materialName;
			// Robot holds the flag as an integer: true is stored as 1 and false as 0.
			angleJoint.CenterElement = ((!angle.center) ? 0 : 1);
		}

		/// <summary>
		/// Reads one cleat angle back into AngleParams, including the full section data for its
		/// profile. The existence flag is left alone, because ReadSelection sets it from the
		/// element type.
		/// </summary>
		private void ReadAngle(ref AngleParams angle, RobotOM.RJointBeamAngle angleJoint)
		{
			REXUnits units = base.ThisExtension.Units;
			angle.distance = units.BaseFromInterface(angleJoint.Element.DistFromUpperBeamEdge, this.unitsDimension);
			angle.length.val = units.BaseFromInterface(angleJoint.Element.Length, this.unitsDimension);
			angle.joint2beam = (FixType)angleJoint.ConnectorsBeam;
			angle.joint2main = (FixType)angleJoint.ConnectorsMain;
			angle.position = (Position)angleJoint.Element.ProfilePosition;
			// ReadSectionData fills angle.section from the angle's profile, with DefType passed
			// through. connectionInfo must therefore already be set, which ReadJointFromRobot
			// ensures.
			REX.Common.Robot.Tools.RobotDataManagers.ReadSectionData(angleJoint.Element.Profile, ref angle.section, this.RobotApp, units, this.connectionInfo.DefType);
			// Assigned after ReadSectionData, so the profile's Material string replaces any
			// material name that the section read left in the struct.
			angle.section.materialName = angleJoint.Element.Profile.Material;
			// Any positive CenterElement counts as true. For example, 1 or 2 give true, while 0 or
			// -1 give false.
			angle.center = ((angleJoint.CenterElement <= 0) ? 0 : 1) != 0;
		}

		/// <summary>
		/// Writes a fin or end plate: its one-sided flag, its dimensions, its offset from the upper
		/// beam edge and its material. Length, height, thickness and offset are each converted with
		/// Interface.
		/// </summary>
		private void WritePlate(PlateParams plate, RobotOM.RJointBeamPlate plateJoint)
		{
			REXUnits units = base.ThisExtension.Units;
			plateJoint.OneSided = plate.oneSided;
			plateJoint.Length = units.Interface(plate.length, this.unitsDimension, 1, Autodesk.REX.Common.REXInterfaceType.REXInterface_Click);
			plateJoint.Height = units.Interface(plate.height.val, this.unitsDimension, 1, Autodesk.REX.Common.REXInterfaceType.REXInterface_Click);
			plateJoint.Thick = units.Interface(plate.thick, this.unitsDimension, 1, Autodesk.REX.Common.REXInterfaceType.REXInterface_Click);
			plateJoint.DistFromUpperBeamEdge = units.Interface(plate.dist, this.unitsDimension, 1, Autodesk.REX.Common.REXInterfaceType.REXInterface_Click);
			plateJoint.Material = plate.materialName;
			// Only bolted maps to bolts; every other FixType value is written as welds.
			plateJoint.ConnectorsType = ((plate.joint2beam == FixType.bolted) ? RobotOM.IRJointConnectorsType.I_JCT_BOLTS : RobotOM.IRJointConnectorsType.I_JCT_WELDS);
			plateJoint.CenterElement = ((!plate.center) ? 0 : 1);
		}

		/// <summary>
		/// Mirror of WritePlate. The existence flag is not read here, because ReadSelection sets it
		/// from the element type.
		/// </summary>
		private void ReadPlate(ref PlateParams plate, RobotOM.RJointBeamPlate plateJoint)
		{
			REXUnits units = base.ThisExtension.Units;
			plate.oneSided = plateJoint.OneSided;
			plate.length = units.BaseFromInterface(plateJoint.Length, this.unitsDimension);
			plate.height.val = units.BaseFromInterface(plateJoint.Height, this.unitsDimension);
			plate.thick = units.BaseFromInterface(plateJoint.Thick, this.unitsDimension);
			plate.dist = units.BaseFromInterface(plateJoint.DistFromUpperBeamEdge, this.unitsDimension);
			plate.materialName = plateJoint.Material;
			// Only I_JCT_BOLTS maps back to bolted; any other connector type reads as welded. A
			// plate written as welded therefore round-trips unchanged.
			plate.joint2beam = ((plateJoint.ConnectorsType != RobotOM.IRJointConnectorsType.I_JCT_BOLTS) ? FixType.welded : FixType.bolted);
			plate.center = ((plateJoint.CenterElement <= 0) ? 0 : 1) != 0;
		}

		/// <summary>
		/// Writes the connection layout. The element type is taken from the seat editor in the UI,
		/// not from the SelectionParams argument. Only the symmetry flag and the left-beam flag
		/// come from the argument.
		/// </summary>
		private void WriteSelection(SelectionParams selection, RobotOM.RJointBeamColumn joint)
		{
			SteelConnectionExtension extension = (SteelConnectionExtension)base.ThisExtension;
			// Live UI state: the written type reflects what the seat editor shows at save time,
			// even if Data.Selection says otherwise.
			ElemTypeC elemTypeC = extension.GetSelectElementControl().SeatEditor.GetElemType();
			// A direct cast first, so any ElemTypeC value not listed in the switch keeps its
			// numeric value as the Robot element type.
			joint.ElementType = (RobotOM.IRJointBeamColumnElementType)elemTypeC;
			// Each web value and its _left twin map to the same Robot web type. For example, both
			// plates_web and plates_web_left become Plate_Web, because Robot records left-beam
			// presence separately through BeamLeftExist.
			switch (elemTypeC)
			{
			case ElemTypeC.angles_web:
			case ElemTypeC.angles_web_left:
				joint.ElementType = RobotOM.IRJointBeamColumnElementType.I_BeamColumnElementType_Angle_Web;
				break;
			case ElemTypeC.angles_flange:
				joint.ElementType = RobotOM.IRJointBeamColumnElementType.I_BeamColumnElementType_Angle_Flange;
				break;
			case ElemTypeC.plates_web:
			case ElemTypeC.plates_web_left:
				joint.ElementType = RobotOM.IRJointBeamColumnElementType.I_BeamColumnElementType_Plate_Web;
				break;
			case ElemTypeC.plates_flange:
				joint.ElementType = RobotOM.IRJointBeamColumnElementType.I_BeamColumnElementType_Plate_Flange;
				break;
			case ElemTypeC.lseats_web:
			case ElemTypeC.lseats_web_left:
				joint.ElementType = RobotOM.IRJointBeamColumnElementType.I_BeamColumnElementType_Seat_L_Web;
				break;
			case ElemTypeC.lseats_flange:
				joint.ElementType = RobotOM.IRJointBeamColumnElementType.I_BeamColumnElementType_Seat_L_Flange;
				break;
			case ElemTypeC.tseats_web:
			case ElemTypeC.tseats_web_left:
				joint.ElementType = RobotOM.IRJointBeamColumnElementType.I_BeamColumnElementType_Seat_T_Web;
				break;
			case ElemTypeC.tseats_flange:
				joint.ElementType = RobotOM.IRJointBeamColumnElementType.I_BeamColumnElementType_Seat_T_Flange;
				break;
			case ElemTypeC.angles_lseats_web:
			case ElemTypeC.angles_lseats_web_left:
				joint.ElementType = RobotOM.IRJointBeamColumnElementType.I_BeamColumnElementType_Angle_Seat_L_Web;
				break;
			case ElemTypeC.angles_lseats_flange:
				joint.ElementType = RobotOM.IRJointBeamColumnElementType.I_BeamColumnElementType_Angle_Seat_L_Flange;
				break;
			case ElemTypeC.angles_tseats_web:
			case ElemTypeC.angles_tseats_web_left:
				joint.ElementType = RobotOM.IRJointBeamColumnElementType.I_BeamColumnElementType_Angle_Seat_T_Web;
				break;
			case ElemTypeC.angles_tseats_flange:
				joint.ElementType = RobotOM.IRJointBeamColumnElementType.I_BeamColumnElementType_Angle_Seat_T_Flange;
				break;
			case ElemTypeC.angles_brackets_web:
			case ElemTypeC.angles_brackets_web_left:
				joint.ElementType = RobotOM.IRJointBeamColumnElementType.I_BeamColumnElementType_Angle_Bracket_Web;
				break;
			case ElemTypeC.angles_brackets_flange:
				joint.ElementType = RobotOM.IRJointBeamColumnElementType.I_BeamColumnElementType_Angle_Bracket_Flange;
				break;
			case ElemTypeC.plates_lseats_web:
			case ElemTypeC.plates_lseats_web_left:
				joint.ElementType = RobotOM.IRJointBeamColumnElementType.I_BeamColumnElementType_Plate_Seat_L_Web;
				break;
			case ElemTypeC.plates_lseats_flange:
				joint.ElementType = RobotOM.IRJointBeamColumnElementType.I_BeamColumnElementType_Plate_Seat_L_Flange;
				break;
			case ElemTypeC.plates_tseats_web:
			case ElemTypeC.plates_tseats_web_left:
				joint.ElementType = RobotOM.IRJointBeamColumnElementType.I_BeamColumnElementType_Plate_Seat_T_Web;
				break;
			case ElemTypeC.plates_tseats_flange:
				joint.ElementType = RobotOM.IRJointBeamColumnElementType.I_BeamColumnElementType_Plate_Seat_T_Flange;
				break;
			case ElemTypeC.plates_brackets_web:
			case ElemTypeC.plates_brackets_web_left:
				joint.ElementType = RobotOM.IRJointBeamColumnElementType.I_BeamColumnElementType_Plate_Bracket_Web;
				break;
			case ElemTypeC.plates_brackets_flange:
				joint.ElementType = RobotOM.IRJointBeamColumnElementType.I_BeamColumnElementType_Plate_Bracket_Flange;
				break;
			}

			// Stored after the element type. Robot keeps symmetry and left-beam presence as
			// separate flags next to the layout code.
			joint.IsSymetric = selection.symmetrical;
			joint.BeamLeftExist = selection.beamExistLeft;
		}

		/// <summary>
		/// Rebuilds the layout flags from Robot's element type. It first clears all eight left and
		/// right exist flags and resets both seat types to L, then switches on the element type to
		/// turn on only the parts that type contains.
		/// </summary>
		private void ReadSelection(ref SelectionParams selection, RobotOM.RJointBeamColumn joint)
		{
			SteelConnectionExtension extension = (SteelConnectionExtension)base.ThisExtension;
			Data data = extension.GetBeamData();
			selection.symmetrical = joint.IsSymetric;
			selection.beamExistLeft = joint.BeamLeftExist;
			// Chained assignment: plate, angle, stiff and seat all become false. The switch then
			// sets the ones belonging to the element type.
			selection.plate = (selection.angle = (selection.stiff = (selection.seat = false)));
			selection.beamExistLeft = joint.BeamLeftExist;
			// Every exist flag is cleared first, so parts from a previously loaded layout never
			// linger. An element type matched by no case leaves the joint with no parts and
			// beamType unchanged.
			data.PlateLeft.exist = false;
			data.PlateRight.exist = false;
			data.AngleLeft.exist = false;
			data.AngleRight.exist = false;
			data.SeatLeft.exist = false;
			data.SeatRight.exist = false;
			data.BracketLeft.exist = false;
			data.BracketRight.exist = false;
			// L is the default. Only the T seat cases change it, and ReadDataFromRobot later
			// branches on SeatRight.seatType to choose the L or T seat objects.
			data.SeatLeft.seatType = (data.SeatRight.seatType = SeatsParams.SeatType.seatL);
			// Web cases turn on left-side parts only when a left beam exists; flange cases only
			// ever turn on right-side parts. For example, Angle_Seat_T_Web with a left beam sets
			// AngleRight, AngleLeft, SeatRight and SeatLeft to exist, sets both seats to T, and
			// raises angle and seat.
			switch (joint.ElementType)
			{
			case RobotOM.IRJointBeamColumnElementType.I_BeamColumnElementType_Angle_Web:
				selection.beamType = SelectionParams.BeamType.web;
				data.AngleRight.exist = true;
				if (selection.beamExistLeft)
				{
					data.AngleLeft.exist = true;
				}
				selection.angle = true;
				break;
			// Flange layouts have no left counterpart here, so AngleLeft stays false even when a
			// left beam exists.
			case RobotOM.IRJointBeamColumnElementType.I_BeamColumnElementType_Angle_Flange:
				selection.beamType = SelectionParams.BeamType.flange;
				data.AngleRight.exist = true;
				selection.angle = true;
				break;
			case RobotOM.IRJointBeamColumnElementType.I_BeamColumnElementType_Plate_Web:
				selection.beamType = SelectionParams.BeamType.web;
				data.PlateRight.exist = true;
				if (selection.beamExistLeft)
				{
					data.PlateLeft.exist = true;
				}
				selection.plate = true;
				break;
			case RobotOM.IRJointBeamColumnElementType.I_BeamColumnElementType_Plate_Flange:
				selection.beamType = SelectionParams.BeamType.flange;
				data.PlateRight.exist = true;
				selection.plate = true;
				break;
			case RobotOM.IRJointBeamColumnElementType.I_BeamColumnElementType_Seat_L_Web:
				selection.beamType = SelectionParams.BeamType.web;
				data.SeatRight.seatType = (SeatsParams.SeatType.seatL);
				data.SeatRight.exist = true;
				if (selection.beamExistLeft)
				{
					data.SeatLeft.exist = true;
					data.SeatLeft.seatType = (SeatsParams.SeatType.seatL);
				}
				selection.seat = true;
				break;
			case RobotOM.IRJointBeamColumnElementType.I_BeamColumnElementType_Seat_L_Flange:
				selection.beamType = SelectionParams.BeamType.flange;
				data.SeatRight.seatType = (SeatsParams.SeatType.seatL);
				data.SeatRight.exist = true;
				selection.seat = true;
				break;
			case RobotOM.IRJointBeamColumnElementType.I_BeamColumnElementType_Seat_T_Web:
				selection.beamType = SelectionParams.BeamType.web;
				data.SeatRight.seatType = (SeatsParams.SeatType.seatT);
				data.SeatRight.exist = true;
				if (selection.beamExistLeft)
				{
					data.SeatLeft.seatType = (SeatsParams.SeatType.seatT);
					data.SeatLeft.exist = true;
				}
				selection.seat = true;
				break;
			case RobotOM.IRJointBeamColumnElementType.I_BeamColumnElementType_Seat_T_Flange:
				selection.beamType = SelectionParams.BeamType.flange;
				data.SeatRight.seatType = (SeatsParams.SeatType.seatT);
				data.SeatRight.exist = true;
				selection.seat = true;
				break;
			case RobotOM.IRJointBeamColumnElementType.I_BeamColumnElementType_Angle_Seat_L_Web:
				selection.beamType = SelectionParams.BeamType.web;
				data.AngleRight.exist = true;
				data.SeatRight.seatType = (SeatsParams.SeatType.seatL);
				data.SeatRight.exist = true;
				if (selection.beamExistLeft)
				{
					data.AngleLeft.exist = true;
					data.SeatLeft.exist = true;
					data.SeatLeft.seatType = (SeatsParams.SeatType.seatL);
				}
				selection.angle = true;
				selection.seat = true;
				break;
			case RobotOM.IRJointBeamColumnElementType.I_BeamColumnElementType_Angle_Seat_L_Flange:
				selection.beamType = SelectionParams.BeamType.flange;
				data.AngleRight.exist = true;
				data.SeatRight.seatType = (SeatsParams.SeatType.seatL);
				data.SeatRight.exist = true;
				selection.angle = true;
				selection.seat = true;
				break;
			case RobotOM.IRJointBeamColumnElementType.I_BeamColumnElementType_Angle_Seat_T_Web:
				selection.beamType = SelectionParams.BeamType.web;
				data.AngleRight.exist = true;
				data.SeatRight.seatType = (SeatsParams.SeatType.seatT);
				data.SeatRight.exist = true;
				if (selection.beamExistLeft)
				{
					data.AngleLeft.exist = true;
					data.SeatLeft.exist = true;
					data.SeatLeft.seatType = (SeatsParams.SeatType.seatT);
				}
				selection.angle = true;
				selection.seat = true;
				break;
			case RobotOM.IRJointBeamColumnElementType.I_BeamColumnElementType_Angle_Seat_T_Flange:
				selection.beamType = SelectionParams.BeamType.flange;
				data.AngleRight.exist = true;
				data.SeatRight.seatType = (SeatsParams.SeatType.seatT);
				data.SeatRight.exist = true;
				selection.angle = true;
				selection.seat = true;
				break;
			// Bracket layouts raise the stiff flag together with the angle flag; stiff is the only
			// selection flag that marks brackets.
			case RobotOM.IRJointBeamColumnElementType.I_BeamColumnElementType_Angle_Bracket_Web:
				selection.beamType = SelectionParams.BeamType.web;
				data.AngleRight.exist = true;
				data.BracketRight.exist = true;
				if (selection.beamExistLeft)
				{
					data.AngleLeft.exist = true;
					data.BracketLeft.exist = true;
				}
				selection.angle = true;
				selection.stiff = true;
				break;
			case RobotOM.IRJointBeamColumnElementType.I_BeamColumnElementType_Angle_Bracket_Flange:
				selection.beamType = SelectionParams.BeamType.flange;
				data.AngleRight.exist = true;
				data.BracketRight.exist = true;
				selection.angle = true;
				selection.stiff = true;
				break;
			case RobotOM.IRJointBeamColumnElementType.I_BeamColumnElementType_Plate_Seat_L_Web:
				selection.beamType = SelectionParams.BeamType.web;
				data.SeatRight.exist = true;
				data.PlateRight.exist = true;
				data.SeatRight.seatType = (SeatsParams.SeatType.seatL);
				if (selection.beamExistLeft)
				{
					data.SeatLeft.seatType = (SeatsParams.SeatType.seatL);
					data.SeatLeft.exist = true;
					data.PlateLeft.exist = true;
				}
				selection.plate = true;
				selection.seat = true;
				break;
			case RobotOM.IRJointBeamColumnElementType.I_BeamColumnElementType_Plate_Seat_L_Flange:
				selection.beamType = SelectionParams.BeamType.flange;
				data.SeatRight.exist = true;
				data.SeatRight.seatType = (SeatsParams.SeatType.seatL);
				data.PlateRight.exist = true;
				selection.plate = true;
				selection.seat = true;
				break;
			case RobotOM.IRJointBeamColumnElementType.I_BeamColumnElementType_Plate_Seat_T_Web:
				selection.beamType = SelectionParams.BeamType.web;
				data.SeatRight.exist = true;
				data.SeatRight.seatType = (SeatsParams.SeatType.seatT);
				data.PlateRight.exist = true;
				if (selection.beamExistLeft)
				{
					data.SeatLeft.seatType = (SeatsParams.SeatType.seatT);
					data.PlateLeft.exist = true;
					data.SeatLeft.exist = true;
				}
				selection.plate = true;
				selection.seat = true;
				break;
			case RobotOM.IRJointBeamColumnElementType.I_BeamColumnElementType_Plate_Seat_T_Flange:
				selection.beamType = SelectionParams.BeamType.flange;
				data.SeatRight.seatType = (SeatsParams.SeatType.seatT);
				data.SeatRight.exist = true;
				data.PlateRight.exist = true;
				selection.plate = true;
				selection.seat = true;
				break;
			case RobotOM.IRJointBeamColumnElementType.I_BeamColumnElementType_Plate_Bracket_Web:
				selection.beamType = SelectionParams.BeamType.web;
				data.BracketRight.exist = true;
				data.PlateRight.exist = true;
				if (selection.beamExistLeft)
				{
					data.PlateLeft.exist = true;
					data.BracketLeft.exist = true;
				}
				selection.plate = true;
				selection.stiff = true;
				break;
			case RobotOM.IRJointBeamColumnElementType.I_BeamColumnElementType_Plate_Bracket_Flange:
				selection.beamType = SelectionParams.BeamType.flange;
				data.BracketRight.exist = true;
				data.PlateRight.exist = true;
				selection.plate = true;
				selection.stiff = true;
				break;
			}
		}

		/// <summary>
		/// Writes one L seat: whether it exists, its connector types on the beam and main sides,
		/// its leg position, its length and its material. The existence flag is stored as 1 or 0.
		/// </summary>
		private void WriteSeatL(SeatParams seat, RobotOM.RJointBeamSeatL seatJoint)
		{
			REXUnits units = base.ThisExtension.Units;
			seatJoint.Exist = (seat.exist ? 1 : 0);
			// The default here is the opposite of WritePlate: everything except welded becomes
			// bolts.
			seatJoint.ConnectorsToBeam = ((seat.joint2beam != FixType.welded) ? RobotOM.IRJointConnectorsType.I_JCT_BOLTS : RobotOM.IRJointConnectorsType.I_JCT_WELDS);
			seatJoint.ConnectorsToMain = ((seat.joint2main != FixType.welded) ? RobotOM.IRJointConnectorsType.I_JCT_BOLTS : RobotOM.IRJointConnectorsType.I_JCT_WELDS);
			// short_p selects I_JPPX_ArLs; long_p and any other Position value select I_JPPX_ArK.
			seatJoint.ProfilePosition = ((seat.position == Position.short_p) ? RobotOM.IRJointAngleProfilePosition.I_JPPX_ArLs : RobotOM.IRJointAngleProfilePosition.I_JPPX_ArK);
			seatJoint.Length = units.Interface(seat.length.val, this.unitsDimension, 1, Autodesk.REX.Common.REXInterfaceType.REXInterface_Click);
			seatJoint.Material = seat.section.materialName;
		}

		/// <summary>
		/// Reads one L seat back. Length goes through BaseFromInterface, and the profile's section
		/// data is read into seat.section.
		/// </summary>
		private void ReadSeatL(ref SeatParams seat, RobotOM.RJointBeamSeatL seatJoint)
		{
			REXUnits units = base.ThisExtension.Units;
			// Any positive Exist value reads as true, matching the 1 that WriteSeatL stores.
			seat.exist = ((seatJoint.Exist <= 0) ? 0 : 1) != 0;
			seat.joint2beam = ((seatJoint.ConnectorsToBeam != RobotOM.IRJointConnectorsType.I_JCT_BOLTS) ? FixType.welded : FixType.bolted);
			seat.joint2main = ((seatJoint.ConnectorsToMain != RobotOM.IRJointConnectorsType.I_JCT_BOLTS) ? FixType.welded : FixType.bolted);
			// Only I_JPPX_ArLs reads back as short_p; every other position reads as long_p, so
			// WriteSeatL and ReadSeatL round-trip both values.
			seat.position = ((seatJoint.ProfilePosition != RobotOM.IRJointAngleProfilePosition.I_JPPX_ArLs) ? Position.long_p : Position.short_p);
			seat.length.val = units.BaseFromInterface(seatJoint.Length, this.unitsDimension);
			// Unlike ReadAngle, the material name is not copied from the profile afterwards, so
			// seat.section keeps whatever ReadSectionData set.
			REX.Common.Robot.Tools.RobotDataManagers.ReadSectionData(seatJoint.Profile, ref seat.section, this.RobotApp, units, this.connectionInfo.DefType);
		}

		/// <summary>
		/// Same as WriteSeatL except that no profile position is written, because T seats have no
		/// position setting here.
		/// </summary>
		private void WriteSeatT(SeatParams seat, RobotOM.RJointBeamSeatT seatJoint)
		{
			REXUnits units = base.ThisExtension.Units;
			seatJoint.Exist = (seat.exist ? 1 : 0);
			seatJoint.ConnectorsToBeam = ((seat.joint2beam != FixType.welded) ? RobotOM.IRJointConnectorsType.I_JCT_BOLTS : RobotOM.IRJointConnectorsType.I_JCT_WELDS);
			seatJoint.ConnectorsToMain = ((seat.joint2main != FixType.welded) ? RobotOM.IRJointConnectorsType.I_JCT_BOLTS : RobotOM.IRJointConnectorsType.I_JCT_WELDS);
			seatJoint.Length = units.Interface(seat.length.val, this.unitsDimension, 1, Autodesk.REX.Common.REXInterfaceType.REXInterface_Click);
			seatJoint.Material = seat.section.materialName;
		}

		private void ReadSeatT(ref SeatParams seat, RobotOM.RJointBeamSeatT seatJoint)
		{
			REXUnits units = base.ThisExtension.Units;
			seat.exist = ((seatJoint.Exist <= 0) ? 0 : 1) != 0;
			seat.joint2beam = ((seatJoint.ConnectorsToBeam != RobotOM.IRJointConnectorsType.I_JCT_BOLTS) ? FixType.welded : FixType.bolted);
			seat.joint2main = ((seatJoint.ConnectorsToMain != RobotOM.IRJointConnectorsType.I_JCT_BOLTS) ? FixType.welded : FixType.bolted);
			// T seats carry no position in Robot, so long_p is forced. A short_p value in the data
			// is lost after a save and reload.
			seat.position = Position.long_p;
			seat.length.val = units.BaseFromInterface(seatJoint.Length, this.unitsDimension);
			REX.Common.Robot.Tools.RobotDataManagers.ReadSectionData(seatJoint.Profile, ref seat.section, this.RobotApp, units, this.connectionInfo.DefType);
		}

		/// <summary>
		/// Writes weld sizes for one side's angle and plate. Only the plate's main weld has a type,
		/// either fillet or full penetration. The angle's weld types are left as Robot has them.
		/// </summary>
		private void WriteWelds(WeldsParams welds, RobotOM.RJointBeamAngle angleJoint, RobotOM.RJointBeamPlate plateJoint)
		{
			REXUnits units = base.ThisExtension.Units;
			// Only fillet maps to I_JWT_Fillet; every other WeldType value is written as a
			// full-penetration weld.
			plateJoint.WeldsMain.Type = ((welds.mainPlateType != WeldType.fillet) ? RobotOM.IRJointWeldType.I_JWT_Fully : RobotOM.IRJointWeldType.I_JWT_Fillet);
			plateJoint.WeldsMain.Thick = units.Interface(welds.mainPlate, this.unitsDimension, 1, Autodesk.REX.Common.REXInterfaceType.REXInterface_Click);
			plateJoint.WeldsBeam.Thick = units.Interface(welds.plateBeam, this.unitsDimension, 1, Autodesk.REX.Common.REXInterfaceType.REXInterface_Click);
			angleJoint.WeldsMain.Thick = units.Interface(welds.mainAngle, this.unitsDimension, 1, Autodesk.REX.Common.REXInterfaceType.REXInterface_Click);
			angleJoint.WeldsBeam.Thick = units.Interface(welds.angleBeam, this.unitsDimension, 1, Autodesk.REX.Common.REXInterfaceType.REXInterface_Click);
		}

		/// <summary>
		/// Mirror of WriteWelds. Any weld type other than I_JWT_Fillet reads back as fully.
		/// </summary>
		private void ReadWelds(ref WeldsParams welds, RobotOM.RJointBeamAngle angleJoint, RobotOM.RJointBeamPlate plateJoint)
		{
			REXUnits units = base.ThisExtension.Units;
			welds.mainPlateType = ((plateJoint.WeldsMain.Type != RobotOM.IRJointWeldType.I_JWT_Fillet) ? WeldType.fully : WeldType.fillet);
			welds.mainPlate = units.BaseFromInterface(plateJoint.WeldsMain.Thick, this.unitsDimension);
			welds.plateBeam = units.BaseFromInterface(plateJoint.WeldsBeam.Thick, this.unitsDimension);
			welds.mainAngle = units.BaseFromInterface(angleJoint.WeldsMain.Thick, this.unitsDimension);
			welds.angleBeam = units.BaseFromInterface(angleJoint.WeldsBeam.Thick, this.unitsDimension);
		}

		/// <summary>
		/// Writes the main-side and beam-side weld sizes of an upper and lower seat pair. These are
		/// always L seat objects, even when the layout uses T seats.
		/// </summary>
		private void WriteSeatWelds(SBWeldsParams welds, RobotOM.RJointBeamSeatL upperSeat, RobotOM.RJointBeamSeatL lowerSeat)
		{
			REXUnits units = base.ThisExtension.Units;
			upperSeat.WeldsMain.Thick = units.Interface(welds.mainUpperSeat, this.unitsDimension, 1, Autodesk.REX.Common.REXInterfaceType.REXInterface_Click);
			lowerSeat.WeldsMain.Thick = units.Interface(welds.mainLowerSeat, this.unitsDimension, 1, Autodesk.REX.Common.REXInterfaceType.REXInterface_Click);
			upperSeat.WeldsBeam.Thick = units.Interface(welds.upperSeatBeam, this.unitsDimension, 1, Autodesk.REX.Common.REXInterfaceType.REXInterface_Click);
			lowerSeat.WeldsBeam.Thick = units.Interface(welds.lowerSeatBeam, this.unitsDimension, 1, Autodesk.REX.Common.REXInterfaceType.REXInterface_Click);
		}

		/// <summary>
		/// Reads the four seat weld sizes from an L seat pair into the SB weld struct.
		/// ReadBracketWelds fills other fields of the same struct.
		/// </summary>
		private void ReadSeatWelds(ref SBWeldsParams welds, RobotOM.RJointBeamSeatL upperSeat, RobotOM.RJointBeamSeatL lowerSeat)
		{
			REXUnits units = base.ThisExtension.Units;
			welds.mainUpperSeat = units.BaseFromInterface(upperSeat.WeldsMain.Thick, this.unitsDimension);
			welds.mainLowerSeat = units.BaseFromInterface(lowerSeat.WeldsMain.Thick, this.unitsDimension);
			welds.upperSeatBeam = units.BaseFromInterface(upperSeat.WeldsBeam.Thick, this.unitsDimension);
			welds.lowerSeatBeam = units.BaseFromInterface(lowerSeat.WeldsBeam.Thick, this.unitsDimension);
		}

		/// <summary>
		/// Writes weld types and sizes for an upper and lower flange bracket. The beam-side size
		/// goes to WeldsFlange, not WeldsBeam as for seats.
		/// </summary>
		private void WriteBracketWelds(SBWeldsParams welds, RobotOM.RJointBeamColumnFlangePlate upperBracket, RobotOM.RJointBeamColumnFlangePlate lowerBracket)
		{
			REXUnits units = base.ThisExtension.Units;
			upperBracket.WeldsMain.Type = ((welds.columnBracketUpperType != WeldType.fillet) ? RobotOM.IRJointWeldType.I_JWT_Fully : RobotOM.IRJointWeldType.I_JWT_Fillet);
			lowerBracket.WeldsMain.Type = ((welds.columnBracketLowerType != WeldType.fillet) ? RobotOM.IRJointWeldType.I_JWT_Fully : RobotOM.IRJointWeldType.I_JWT_Fillet);
			upperBracket.WeldsMain.Thick = units.Interface(welds.mainUpperBracket, this.unitsDimension, 1, Autodesk.REX.Common.REXInterfaceType.REXInterface_Click);
			lowerBracket.WeldsMain.Thick = units.Interface(welds.mainLowerBracket, this.unitsDimension, 1, Autodesk.REX.Common.REXInterfaceType.REXInterface_Click);
			upperBracket.WeldsFlange.Thick = units.Interface(welds.upperBracketBeam, this.unitsDimension, 1, Autodesk.REX.Common.REXInterfaceType.REXInterface_Click);
			lowerBracket.WeldsFlange.Thick = units.Interface(welds.lowerBracketBeam, this.unitsDimension, 1, Autodesk.REX.Common.REXInterfaceType.REXInterface_Click);
		}

		/// <summary>
		/// Fills the bracket fields of the same SBWeldsParams that ReadSeatWelds fills; the two
		/// write disjoint fields, so calling order between them does not matter.
		/// </summary>
		private void ReadBracketWelds(ref SBWeldsParams welds, RobotOM.RJointBeamColumnFlangePlate upperBracket, RobotOM.RJointBeamColumnFlangePlate lowerBracket)
		{
			REXUnits units = base.ThisExtension.Units;
			welds.columnBracketUpperType = ((upperBracket.WeldsMain.Type != RobotOM.IRJointWeldType.I_JWT_Fillet) ? WeldType.fully : WeldType.fillet);
			welds.columnBracketLowerType = ((lowerBracket.WeldsMain.Type != RobotOM.IRJointWeldType.I_JWT_Fillet) ? WeldType.fully : WeldType.fillet);
			welds.mainUpperBracket = units.BaseFromInterface(upperBracket.WeldsMain.Thick, this.unitsDimension);
			welds.mainLowerBracket = units.BaseFromInterface(lowerBracket.WeldsMain.Thick, this.unitsDimension);
			welds.upperBracketBeam = units.BaseFromInterface(upperBracket.WeldsFlange.Thick, this.unitsDimension);
			welds.lowerBracketBeam = units.BaseFromInterface(lowerBracket.WeldsFlange.Thick, this.unitsDimension);
		}

		/// <summary>
		/// Writes a seat's main bolt group: bolt class, row and column counts, edge distances,
		/// spacings, diameter and centring flag. The numeric diameter comes from the global bolt
		/// catalog rather than from the BoltsParams itself.
		/// </summary>
		private void WriteSeatMainBolts(BoltsParams bolts, RobotOM.RJointBeamSeatMainBolts seatBolts)
		{
			REXUnits units = base.ThisExtension.Units;
			seatBolts.ClassName = bolts.className;
			seatBolts.Rows = bolts.rows;
			seatBolts.Cols = bolts.cols;
			seatBolts.DistFromFlangeEdge = units.Interface(bolts.dist_e1, this.unitsDimension, 1, Autodesk.REX.Common.REXInterfaceType.REXInterface_Click);
			seatBolts.DistFromVertElementEdge = units.Interface(bolts.dist_e2, this.unitsDimension, 1, Autodesk.REX.Common.REXInterfaceType.REXInterface_Click);
			seatBolts.SpacingV = units.Interface(bolts.dist_p, this.unitsDimension, 1, Autodesk.REX.Common.REXInterfaceType.REXInterface_Click);
			seatBolts.SpacingH = units.Interface(bolts.dist_p2, this.unitsDimension, 1, Autodesk.REX.Common.REXInterfaceType.REXInterface_Click);
			SteelConnectionExtension extension = (SteelConnectionExtension)base.ThisExtension;
			// With an empty catalog the numeric diameter is not written at all, and only the
			// diameter name below reaches Robot.
			if (extension.GetBeamData().Global.BoltsDimensionNamesVector.Count > 0)
			{
				// An unknown diameter name falls back to the first catalog entry. For example,
				// with names M12 and M16, the name M20 gives index -1, which becomes 0, so the
				// first diameter is written.
				int num = extension.GetBeamData().Global.BoltsDimensionNamesVector.IndexOf(bolts.diameterName);
				if (num == -1)
				{
					num = 0;
				}
				// The catalog value is converted to display units and cast to int, so any
				// fractional part is dropped before Robot stores it.
				seatBolts.Diameter = (int) units.Display(extension.GetBeamData().Global.BoltsDimensionsVector[num], this.unitsDimension);
			}
			// The name is written as given, even when the lookup above fell back to index 0, so
			// the stored name and number can come from different catalog entries.
			seatBolts.DiameterName = bolts.diameterName;
			seatBolts.CenterElement = ((!bolts.symmetry) ? 0 : 1);
		}

		/// <summary>
		/// Same steps as WriteSeatMainBolts for a general main bolt group. The vertical edge
		/// distance goes to DistFromUpperElementEdge instead of DistFromFlangeEdge.
		/// </summary>
		private void WriteMainBolts(BoltsParams bolts, RobotOM.RJointMainBolts mainBolts)
		{
			REXUnits units = base.ThisExtension.Units;
			mainBolts.ClassName = bolts.className;
			mainBolts.Rows = bolts.rows;
			mainBolts.Cols = bolts.cols;
			mainBolts.DistFromUpperElementEdge = units.Interface(bolts.dist_e1, this.unitsDimension, 1, Autodesk.REX.Common.REXInterfaceType.REXInterface_Click);
			mainBolts.DistFromVertElementEdge = units.Interface(bolts.dist_e2, this.unitsDimension, 1, Autodesk.REX.Common.REXInterfaceType.REXInterface_Click);
			mainBolts.SpacingV = units.Interface(bolts.dist_p, this.unitsDimension, 1, Autodesk.REX.Common.REXInterfaceType.REXInterface_Click);
			mainBolts.SpacingH = units.Interface(bolts.dist_p2, this.unitsDimension, 1, Autodesk.REX.Common.REXInterfaceType.REXInterface_Click);
			SteelConnectionExtension extension = (SteelConnectionExtension)base.ThisExtension;
			if (extension.GetBeamData().Global.BoltsDimensionNamesVector.Count > 0)
			{
				int num = extension.GetBeamData().Global.BoltsDimensionNamesVector.IndexOf(bolts.diameterName);
				if (num == -1)
				{
					num = 0;
				}
				mainBolts.Diameter = (int) units.Display(extension.GetBeamData().Global.BoltsDimensionsVector[num], this.unitsDimension);
			}
			mainBolts.DiameterName = bolts.diameterName;
			mainBolts.CenterElement = ((!bolts.symmetry) ? 0 : 1);
		}

		/// <summary>
		/// Same steps again for bolts through the beam, with distances measured from the beam's
		/// upper and vertical edges.
		/// </summary>
		private void WriteBeamBolts(BoltsParams bolts, RobotOM.RJointBeamBolts beamBolts)
		{
			REXUnits units = base.ThisExtension.Units;
			beamBolts.ClassName = bolts.className;
			beamBolts.Rows = bolts.rows;
			beamBolts.Cols = bolts.cols;
			beamBolts.DistFromUpperBeamEdge = units.Interface(bolts.dist_e1, this.unitsDimension, 1, Autodesk.REX.Common.REXInterfaceType.REXInterface_Click);
			beamBolts.DistFromVertBeamEdge = units.Interface(bolts.dist_e2, this.unitsDimension, 1, Autodesk.REX.Common.REXInterfaceType.REXInterface_Click);
			beamBolts.SpacingV = units.Interface(bolts.dist_p, this.unitsDimension, 1, Autodesk.REX.Common.REXInterfaceType.REXInterface_Click);
			beamBolts.SpacingH = units.Interface(bolts.dist_p2, this.unitsDimension, 1, Autodesk.REX.Common.REXInterfaceType.REXInterface_Click);
			SteelConnectionExtension extension = (SteelConnectionExtension)base.ThisExtension;
			if (extension.GetBeamData().Global.BoltsDimensionNamesVector.Count > 0)
			{
				int num = extension.GetBeamData().Global.BoltsDimensionNamesVector.IndexOf(bolts.diameterName);
				if (num == -1)
				{
					num = 0;
				}
				beamBolts.Diameter = (int) units.Display(extension.GetBeamData().Global.BoltsDimensionsVector[num], this.unitsDimension);
			}
			beamBolts.DiameterName = bolts.diameterName;
			beamBolts.CenterElement = ((!bolts.symmetry) ? 0 : 1);
		}

		/// <summary>
		/// Reads a seat's main bolt group. The numeric diameter is looked up in the catalog by the
		/// name Robot holds, rather than being read from Robot's own numeric field.
		/// </summary>
		private void ReadSeatMainBolts(ref BoltsParams bolts, RobotOM.RJointBeamSeatMainBolts seatBolts)
		{
			REXUnits units = base.ThisExtension.Units;
			bolts.className = seatBolts.ClassName;
			bolts.diameterName = seatBolts.DiameterName;
			SteelConnectionExtension extension = (SteelConnectionExtension)base.ThisExtension;
			if (extension.GetBeamData().Global.BoltsDimensionNamesVector.Count > 0)
			{
				int num = extension.GetBeamData().Global.BoltsDimensionNamesVector.IndexOf(bolts.diameterName);
				// The ternary gives the same fallback as the -1 checks in the sibling readers: a
				// name not found uses the first catalog diameter. With an empty catalog,
				// bolts.diameter keeps its previous value.
				bolts.diameter = extension.GetBeamData().Global.BoltsDimensionsVector[((num >= 0) ? num : 0)];
			}
			bolts.rows = seatBolts.Rows;
			bolts.cols = seatBolts.Cols;
			bolts.dist_e2 = units.BaseFromInterface(seatBolts.DistFromVertElementEdge, this.unitsDimension);
			bolts.dist_e1 = units.BaseFromInterface(seatBolts.DistFromFlangeEdge, this.unitsDimension);
			bolts.dist_p = units.BaseFromInterface(seatBolts.SpacingV, this.unitsDimension);
			bolts.dist_p2 = units.BaseFromInterface(seatBolts.SpacingH, this.unitsDimension);
			bolts.symmetry = ((seatBolts.CenterElement <= 0) ? 0 : 1) != 0;
		}

		/// <summary>
		/// Same steps as ReadSeatMainBolts for a general main bolt group. It is also used in this
		/// class for seat beam bolts and bracket bolts.
		/// </summary>
		private void ReadMainBolts(ref BoltsParams bolts, RobotOM.RJointMainBolts mainBolts)
		{
			REXUnits units = base.ThisExtension.Units;
			bolts.className = mainBolts.ClassName;
			bolts.diameterName = mainBolts.DiameterName;
			SteelConnectionExtension extension = (SteelConnectionExtension)base.ThisExtension;
			if (extension.GetBeamData().Global.BoltsDimensionNamesVector.Count > 0)
			{
				int num = extension.GetBeamData().Global.BoltsDimensionNamesVector.IndexOf(bolts.diameterName);
				if (num == -1)
				{
					num = 0;
				}
				bolts.diameter = extension.GetBeamData().Global.BoltsDimensionsVector[num];
			}
			bolts.rows = mainBolts.Rows;
			bolts.cols = mainBolts.Cols;
			bolts.dist_e1 = units.BaseFromInterface(mainBolts.DistFromUpperElementEdge, this.unitsDimension);
			bolts.dist_e2 = units.BaseFromInterface(mainBolts.DistFromVertElementEdge, this.unitsDimension);
			bolts.dist_p = units.BaseFromInterface(mainBolts.SpacingV, this.unitsDimension);
			bolts.dist_p2 = units.BaseFromInterface(mainBolts.SpacingH, this.unitsDimension);
			bolts.symmetry = ((mainBolts.CenterElement <= 0) ? 0 : 1) != 0;
		}

		/// <summary>
		/// Same steps for bolts through the beam, reading the distances measured from the beam's
		/// upper and vertical edges.
		/// </summary>
		private void ReadBeamBolts(ref BoltsParams bolts, RobotOM.RJointBeamBolts beamBolts)
		{
			REXUnits units = base.ThisExtension.Units;
			bolts.className = beamBolts.ClassName;
			bolts.diameterName = beamBolts.DiameterName;
			SteelConnectionExtension extension = (SteelConnectionExtension)base.ThisExtension;
			if (extension.GetBeamData().Global.BoltsDimensionNamesVector.Count > 0)
			{
				int num = extension.GetBeamData().Global.BoltsDimensionNamesVector.IndexOf(bolts.diameterName);
				if (num == -1)
				{
					num = 0;
				}
				bolts.diameter = extension.GetBeamData().Global.BoltsDimensionsVector[num];
			}
			bolts.rows = beamBolts.Rows;
			bolts.cols = beamBolts.Cols;
			bolts.dist_e1 = units.BaseFromInterface(beamBolts.DistFromUpperBeamEdge, this.unitsDimension);
			bolts.dist_e2 = units.BaseFromInterface(beamBolts.DistFromVertBeamEdge, this.unitsDimension);
			bolts.dist_p = units.BaseFromInterface(beamBolts.SpacingV, this.unitsDimension);
			bolts.dist_p2 = units.BaseFromInterface(beamBolts.SpacingH, this.unitsDimension);
			bolts.symmetry = ((beamBolts.CenterElement <= 0) ? 0 : 1) != 0;
		}

		/// <summary>
		/// Writes one flange bracket: its length, width and thickness (width goes to Robot's
		/// Height), its material and its connector type.
		/// </summary>
		private void WriteBracket(BracketParams bracket, RobotOM.RJointBeamColumnFlangePlate bracketJoint)
		{
			REXUnits units = base.ThisExtension.Units;
			bracketJoint.Length = units.Interface(bracket.length.val, this.unitsDimension, 1, Autodesk.REX.Common.REXInterfaceType.REXInterface_Click);
			bracketJoint.Height = units.Interface(bracket.width.val, this.unitsDimension, 1, Autodesk.REX.Common.REXInterfaceType.REXInterface_Click);
			bracketJoint.Thick = units.Interface(bracket.thick, this.unitsDimension, 1, Autodesk.REX.Common.REXInterfaceType.REXInterface_Click);
			bracketJoint.Material = bracket.materialName;
			// Only bolted and welded are handled. Any other FixType value leaves Robot's connector
			// type as it was.
			switch (bracket.joint2beam)
			{
			case FixType.bolted:
				bracketJoint.ConnectorsType = RobotOM.IRJointConnectorsType.I_JCT_BOLTS;
				break;
			case FixType.welded:
				bracketJoint.ConnectorsType = RobotOM.IRJointConnectorsType.I_JCT_WELDS;
				break;
			}
		}

		/// <summary>
		/// Mirror of WriteBracket. A connector type other than bolts or welds leaves
		/// bracket.joint2beam unchanged.
		/// </summary>
		private void ReadBracket(ref BracketParams bracket, RobotOM.RJointBeamColumnFlangePlate bracketJoint)
		{
			REXUnits units = base.ThisExtension.Units;
			bracket.length.val = units.BaseFromInterface(bracketJoint.Length, this.unitsDimension);
			bracket.width.val = units.BaseFromInterface(bracketJoint.Height, this.unitsDimension);
			bracket.thick = units.BaseFromInterface(bracketJoint.Thick, this.unitsDimension);
			bracket.materialName = bracketJoint.Material;
			switch (bracketJoint.ConnectorsType)
			{
			case RobotOM.IRJointConnectorsType.I_JCT_BOLTS:
				bracket.joint2beam = FixType.bolted;
				break;
			case RobotOM.IRJointConnectorsType.I_JCT_WELDS:
				bracket.joint2beam = FixType.welded;
				break;
			}
		}

		/// <summary>
		/// Binds this object to Robot's current connection and captures the active code. It returns
		/// true only when that connection is a beam-to-column joint.
		/// </summary>
		private bool ReadJointFromRobot()
		{
			// The code number and code name are read for the same code type, so they describe the
			// same active code.
			this.jointCodeNumber = (JointCodeNumber)this.RobotApp.Project.Preferences.GetActiveCodeNumber(RobotOM.IRobotCodeType.I_RCT_PLASTICAL);
			this.codeName = this.RobotApp.Project.Preferences.GetActiveCode(RobotOM.IRobotCodeType.I_RCT_PLASTICAL);
			// SetExt is called before GetInfo and Get, which puts the connections collection into
			// the connections extension mode that both calls read from. WriteDataToRobot repeats
			// it before saving.
			this.RobotApp.Project.Connections.SetExt(RobotOM.IRJointExtType.I_XT_CONNECTIONS);
			// Stored even when the joint turns out to be of another kind, so connectionInfo can be
			// refreshed while beamColumnJoint is null.
			this.connectionInfo = this.RobotApp.Project.Connections.GetInfo(-1);
			RobotOM.IRJointConnection robotJointConnection = this.RobotApp.Project.Connections.Get(-1);
			// When Get returns null, beamColumnJoint is not touched and keeps whatever joint it
			// held before, while the method reports false.
			if (robotJointConnection != null)
			{
				// The as-cast leaves null for any other joint kind. That null is what makes the
				// data passes return false.
				this.beamColumnJoint = (robotJointConnection as RobotOM.RJointBeamColumn);
				if (this.beamColumnJoint == null)
				{
					return false;
				}
			}
			else
			{
				return false;
			}
			return true;
		}

		/// <summary>
		/// Copies the joint's bolt classes, diameter names and diameters into the global data;
		/// diameters are converted with the connection dimension unit. Returns false only when no
		/// beam-to-column joint is bound.
		/// </summary>
		public bool ConvertBoltsCatalog()
		{
			// Data is fetched before the null test, so GetBeamData runs even when no joint is
			// bound.
			SteelConnectionExtension extension = (SteelConnectionExtension)base.ThisExtension;
			Data data = extension.GetBeamData();
			if (this.beamColumnJoint == null)
			{
				return false;
			}
			REX.Common.Robot.Tools.Converter.Convert(this.beamColumnJoint.BoltsClassVector, ref data.Global.BoltsClassVector);
			REX.Common.Robot.Tools.Converter.Convert(this.beamColumnJoint.BoltsDimensionNamesVector, ref data.Global.BoltsDimensionNamesVector);
			// Only the diameters need unit conversion. Class names and diameter names are copied
			// as they are, so the three vectors keep matching positions, which the bolt lookups
			// rely on.
			REX.Common.Robot.Tools.Converter.Convert(this.beamColumnJoint.BoltsDimensionsVector, ref data.Global.BoltsDimensionsVector, this.beamColumnJoint.BoltsDimensionsVector.Count, this.unitsDimension, extension);
			return true;
		}

		/// <summary>
		/// Fills every part of Data from the bound joint. The order matters: section data and the
		/// selection layout come before the seat branch, which depends on the seat type that
		/// ReadSelection sets.
		/// </summary>
		private bool ReadDataFromRobot()
		{
			SteelConnectionExtension extension = (SteelConnectionExtension)base.ThisExtension;
			Data data = extension.GetBeamData();
			if (this.beamColumnJoint == null)
			{
				return false;
			}
			// The column's section goes into data.Girder, the beams into BeamRight and BeamLeft.
			// Each read takes the node and DefType from connectionInfo.
			REX.Common.Robot.Tools.RobotDataManagers.ReadSectionData(this.connectionInfo.Node, this.beamColumnJoint.Column, ref data.Girder, this.RobotApp, extension.Units, this.connectionInfo.DefType);
			REX.Common.Robot.Tools.RobotDataManagers.ReadSectionData(this.connectionInfo.Node, this.beamColumnJoint.BeamRight, ref data.BeamRight, this.RobotApp, extension.Units, this.connectionInfo.DefType);
			REX.Common.Robot.Tools.RobotDataManagers.ReadSectionData(this.connectionInfo.Node, this.beamColumnJoint.BeamLeft, ref data.BeamLeft, this.RobotApp, extension.Units, this.connectionInfo.DefType);
			// Marks the data as a beam-to-column connection whatever Data held before.
			data.Global.connectionType = GlobalParams.ConnectionType.b2c;
			GlobalParams globalParams = data.Global;
			int isFromStructure;
			// isFromStructure is true only for the I_JCDT_STRUCTURE definition type; every other
			// definition type gives false.
			if (this.connectionInfo.DefType == RobotOM.IRJointConnectionDefType.I_JCDT_STRUCTURE)
			{
				isFromStructure = 1;
			}
			else
			{
				isFromStructure = 0;
			}

			globalParams.isFromStructure = (isFromStructure != 0);
			data.Global.code = this.jointCodeNumber;
			// Angles and plates are read before ReadSelection. Those readers do not touch the
			// exist flags, so ReadSelection's reset does not undo them.
			this.ReadBeamParams(ref data.BeamParamsLeft, ref data.BeamParamsRight, this.beamColumnJoint);
			this.ReadAngle(ref data.AngleRight, this.beamColumnJoint.AngleRight);
			this.ReadAngle(ref data.AngleLeft, this.beamColumnJoint.AngleLeft);
			this.ReadPlate(ref data.PlateLeft, this.beamColumnJoint.PlateLeft);
			this.ReadPlate(ref data.PlateRight, this.beamColumnJoint.PlateRight);
			// Must run before the seat-type test below, because it is what sets SeatRight.seatType
			// for this joint.
			this.ReadSelection(ref data.Selection, this.beamColumnJoint);
			// Each side's angle and plate welds go into that side's WeldsParams.
			this.ReadWelds(ref data.WeldsLeft, this.beamColumnJoint.AngleLeft, this.beamColumnJoint.PlateLeft);
			this.ReadWelds(ref data.WeldsRight, this.beamColumnJoint.AngleRight, this.beamColumnJoint.PlateRight);
			// Seat welds are always read from the L seat objects, and bracket welds then fill
			// other fields of the same two structs.
			this.ReadSeatWelds(ref data.SBWeldsLeft, this.beamColumnJoint.LSeatLeftUp, this.beamColumnJoint.LSeatLeftDown);
			this.ReadSeatWelds(ref data.SBWeldsRight, this.beamColumnJoint.LSeatRightUp, this.beamColumnJoint.LSeatRightDown);
			this.ReadBracketWelds(ref data.SBWeldsLeft, this.beamColumnJoint.BracketLeftUp, this.beamColumnJoint.BracketLeftDown);
			this.ReadBracketWelds(ref data.SBWeldsRight, this.beamColumnJoint.BracketRightUp, this.beamColumnJoint.BracketRightDown);
			this.ReadBeamBolts(ref data.AngleBoltsLeft, this.beamColumnJoint.AngleLeft.BoltsBeam);
			this.ReadBeamBolts(ref data.AngleBoltsRight, this.beamColumnJoint.AngleRight.BoltsBeam);
			// There is a single main angle bolt group, read from the right angle only.
			this.ReadMainBolts(ref data.AngleBoltsMain, this.beamColumnJoint.AngleRight.BoltsMain);
			this.ReadBeamBolts(ref data.PlateBoltsLeft, this.beamColumnJoint.PlateLeft.BoltsBeam);
			this.ReadBeamBolts(ref data.PlateBoltsRight, this.beamColumnJoint.PlateRight.BoltsBeam);
			// The seat type of the right seat decides the branch for both sides, so left and right
			// seats are always read as the same kind.
			if (data.SeatRight.seatType == SeatsParams.SeatType.seatL)
			{
				this.ReadSeatL(ref data.SeatRight.upper, this.beamColumnJoint.LSeatRightUp);
				this.ReadSeatL(ref data.SeatRight.lower, this.beamColumnJoint.LSeatRightDown);
				this.ReadSeatL(ref data.SeatLeft.upper, this.beamColumnJoint.LSeatLeftUp);
				this.ReadSeatL(ref data.SeatLeft.lower, this.beamColumnJoint.LSeatLeftDown);
				// Seat beam bolts are read with ReadMainBolts, so their vertical distance comes
				// from DistFromUpperElementEdge on the BoltsBeam group.
				this.ReadMainBolts(ref data.SeatBoltsLowerLeft, this.beamColumnJoint.LSeatLeftDown.BoltsBeam);
				this.ReadMainBolts(ref data.SeatBoltsUpperLeft, this.beamColumnJoint.LSeatLeftUp.BoltsBeam);
				this.ReadMainBolts(ref data.SeatBoltsLowerRight, this.beamColumnJoint.LSeatRightDown.BoltsBeam);
				this.ReadMainBolts(ref data.SeatBoltsUpperRight, this.beamColumnJoint.LSeatRightUp.BoltsBeam);
				// The seat main bolts have one upper and one lower group, read from the right
				// seats only.
				this.ReadSeatMainBolts(ref data.SeatBoltsLowerMain, this.beamColumnJoint.LSeatRightDown.BoltsMain);
				this.ReadSeatMainBolts(ref data.SeatBoltsUpperMain, this.beamColumnJoint.LSeatRightUp.BoltsMain);
			}
			else
			{
				this.ReadSeatT(ref data.SeatRight.upper, this.beamColumnJoint.TSeatRightUp);
				this.ReadSeatT(ref data.SeatRight.lower, this.beamColumnJoint.TSeatRightDown);
				this.ReadSeatT(ref data.SeatLeft.upper, this.beamColumnJoint.TSeatLeftUp);
				this.ReadSeatT(ref data.SeatLeft.lower, this.beamColumnJoint.TSeatLeftDown);
				this.ReadMainBolts(ref data.SeatBoltsLowerLeft, this.beamColumnJoint.TSeatLeftDown.BoltsBeam);
				this.ReadMainBolts(ref data.SeatBoltsUpperLeft, this.beamColumnJoint.TSeatLeftUp.BoltsBeam);
				this.ReadMainBolts(ref data.SeatBoltsLowerRight, this.beamColumnJoint.TSeatRightDown.BoltsBeam);
				this.ReadMainBolts(ref data.SeatBoltsUpperRight, this.beamColumnJoint.TSeatRightUp.BoltsBeam);
				this.ReadSeatMainBolts(ref data.SeatBoltsLowerMain, this.beamColumnJoint.TSeatRightDown.BoltsMain);
				this.ReadSeatMainBolts(ref data.SeatBoltsUpperMain, this.beamColumnJoint.TSeatRightUp.BoltsMain);
			}
			// Brackets and their bolts are read for both sides in every layout, whether or not
			// ReadSelection marked them as existing.
			this.ReadBracket(ref data.BracketLeft.lower, this.beamColumnJoint.BracketLeftDown);
			this.ReadBracket(ref data.BracketLeft.upper, this.beamColumnJoint.BracketLeftUp);
			this.ReadBracket(ref data.BracketRight.lower, this.beamColumnJoint.BracketRightDown);
			this.ReadBracket(ref data.BracketRight.upper, this.beamColumnJoint.BracketRightUp);
			this.ReadMainBolts(ref data.BracketBoltsUpperLeft, this.beamColumnJoint.BracketLeftUp.Bolts);
			this.ReadMainBolts(ref data.BracketBoltsLowerLeft, this.beamColumnJoint.BracketLeftDown.Bolts);
			this.ReadMainBolts(ref data.BracketBoltsUpperRight, this.beamColumnJoint.BracketRightUp.Bolts);
			this.ReadMainBolts(ref data.BracketBoltsLowerRight, this.beamColumnJoint.BracketRightDown.Bolts);
			// Only the three Eurocode variants and CM66 have a code-specific step; any other code
			// skips this switch.
			switch (this.jointCodeNumber)
			{
			case Data.JointCodeNumber.EURO2004:
			case Data.JointCodeNumber.EURO2004_POL:
			case Data.JointCodeNumber.EURO2004_FRA:
			{
				this.ReadEurocodeParams(ref this.beamColumnJoint);
				break;
			}
			case Data.JointCodeNumber.CM66:
			{
				this.ReadCm66Params(ref this.beamColumnJoint);
				break;
			}
			}
			return true;
		}

		/// <summary>
		/// Pushes all of Data into the bound joint and then saves it to Robot. It returns false
		/// only when no beam-to-column joint is bound, and true even when connectionInfo is null
		/// and nothing is saved.
		/// </summary>
		private bool WriteDataToRobot()
		{
			SteelConnectionExtension extension = (SteelConnectionExtension)base.ThisExtension;
			Data data = extension.GetBeamData();
			if (this.beamColumnJoint == null)
			{
				return false;
			}
			// Runs before any write, so whatever it changes in the left-side data is what the
			// Write helpers send.
			extension.CopyRightToLeft(data.Selection.symmetrical);
			this.WriteBeamParams(data.BeamParamsLeft, data.BeamParamsRight, this.beamColumnJoint);
			this.WriteAngle(data.AngleRight, this.beamColumnJoint.AngleRight);
			this.WriteAngle(data.AngleLeft, this.beamColumnJoint.AngleLeft);
			this.WritePlate(data.PlateLeft, this.beamColumnJoint.PlateLeft);
			this.WritePlate(data.PlateRight, this.beamColumnJoint.PlateRight);
			// The element type written here comes from the UI seat editor, not from the exist
			// flags in Data.
			this.WriteSelection(data.Selection, this.beamColumnJoint);
			// Both the L and the T seat objects are written from the same seat data on every save,
			// whatever the chosen seat type.
			this.WriteSeatL(data.SeatRight.upper, this.beamColumnJoint.LSeatRightUp);
			this.WriteSeatL(data.SeatRight.lower, this.beamColumnJoint.LSeatRightDown);
			this.WriteSeatL(data.SeatLeft.upper, this.beamColumnJoint.LSeatLeftUp);
			this.WriteSeatL(data.SeatLeft.lower, this.beamColumnJoint.LSeatLeftDown);
			this.WriteSeatT(data.SeatRight.upper, this.beamColumnJoint.TSeatRightUp);
			this.WriteSeatT(data.SeatRight.lower, this.beamColumnJoint.TSeatRightDown);
			this.WriteSeatT(data.SeatLeft.upper, this.beamColumnJoint.TSeatLeftUp);
			this.WriteSeatT(data.SeatLeft.lower, this.beamColumnJoint.TSeatLeftDown);
			this.WriteWelds(data.WeldsLeft, this.beamColumnJoint.AngleLeft, this.beamColumnJoint.PlateLeft);
			this.WriteWelds(data.WeldsRight, this.beamColumnJoint.AngleRight, this.beamColumnJoint.PlateRight);
			// Seat welds go only to the L seat objects, matching the reader. Bracket welds then go
			// to the brackets from the same two structs.
			this.WriteSeatWelds(data.SBWeldsLeft, this.beamColumnJoint.LSeatLeftUp, this.beamColumnJoint.LSeatLeftDown);
			this.WriteSeatWelds(data.SBWeldsRight, this.beamColumnJoint.LSeatRightUp, this.beamColumnJoint.LSeatRightDown);
			this.WriteBracketWelds(data.SBWeldsLeft, this.beamColumnJoint.BracketLeftUp, this.beamColumnJoint.BracketLeftDown);
			this.WriteBracketWelds(data.SBWeldsRight, this.beamColumnJoint.BracketRightUp, this.beamColumnJoint.BracketRightDown);
			this.WriteBeamBolts(data.AngleBoltsLeft, this.beamColumnJoint.AngleLeft.BoltsBeam);
			this.WriteBeamBolts(data.AngleBoltsRight, this.beamColumnJoint.AngleRight.BoltsBeam);
			// The single main angle bolt group is written only to the right angle, matching
			// ReadDataFromRobot.
			this.WriteMainBolts(data.AngleBoltsMain, this.beamColumnJoint.AngleRight.BoltsMain);
			this.WriteBeamBolts(data.PlateBoltsLeft, this.beamColumnJoint.PlateLeft.BoltsBeam);
			this.WriteBeamBolts(data.PlateBoltsRight, this.beamColumnJoint.PlateRight.BoltsBeam);
			// Seat bolts are written to the L seats here and again to the T seats below, so both
			// kinds hold the same bolt data after a save.
			this.WriteMainBolts(data.SeatBoltsLowerLeft, this.beamColumnJoint.LSeatLeftDown.BoltsBeam);
			this.WriteMainBolts(data.SeatBoltsUpperLeft, this.beamColumnJoint.LSeatLeftUp.BoltsBeam);
			this.WriteMainBolts(data.SeatBoltsLowerRight, this.beamColumnJoint.LSeatRightDown.BoltsBeam);
			this.WriteMainBolts(data.SeatBoltsUpperRight, this.beamColumnJoint.LSeatRightUp.BoltsBeam);
			this.WriteSeatMainBolts(data.SeatBoltsLowerMain, this.beamColumnJoint.LSeatRightDown.BoltsMain);
			this.WriteSeatMainBolts(data.SeatBoltsUpperMain, this.beamColumnJoint.LSeatRightUp.BoltsMain);
			this.WriteMainBolts(data.SeatBoltsLowerLeft, this.beamColumnJoint.TSeatLeftDown.BoltsBeam);
			this.WriteMainBolts(data.SeatBoltsUpperLeft, this.beamColumnJoint.TSeatLeftUp.BoltsBeam);
			this.WriteMainBolts(data.SeatBoltsLowerRight, this.beamColumnJoint.TSeatRightDown.BoltsBeam);
			this.WriteMainBolts(data.SeatBoltsUpperRight, this.beamColumnJoint.TSeatRightUp.BoltsBeam);
			this.WriteSeatMainBolts(data.SeatBoltsLowerMain, this.beamColumnJoint.TSeatRightDown.BoltsMain);
			this.WriteSeatMainBolts(data.SeatBoltsUpperMain, this.beamColumnJoint.TSeatRightUp.BoltsMain);
			this.WriteBracket(data.BracketLeft.lower, this.beamColumnJoint.BracketLeftDown);
			this.WriteBracket(data.BracketLeft.upper, this.beamColumnJoint.BracketLeftUp);
			this.WriteBracket(data.BracketRight.lower, this.beamColumnJoint.BracketRightDown);
			this.WriteBracket(data.BracketRight.upper, this.beamColumnJoint.BracketRightUp);
			this.WriteMainBolts(data.BracketBoltsUpperLeft, this.beamColumnJoint.BracketLeftUp.Bolts);
			this.WriteMainBolts(data.BracketBoltsLowerLeft, this.beamColumnJoint.BracketLeftDown.Bolts);
			this.WriteMainBolts(data.BracketBoltsUpperRight, this.beamColumnJoint.BracketRightUp.Bolts);
			this.WriteMainBolts(data.BracketBoltsLowerRight, this.beamColumnJoint.BracketRightDown.Bolts);
			// Only material names are written back for the column and beams. Their sections are
			// not changed.
			this.beamColumnJoint.Column.Material = data.Girder.materialName;
			this.beamColumnJoint.BeamLeft.Material = data.BeamLeft.materialName;
			this.beamColumnJoint.BeamRight.Material = data.BeamRight.materialName;
			// Same code selection as in ReadDataFromRobot: only the Eurocode variants and CM66 get
			// an extra step.
			switch (this.jointCodeNumber)
			{
			case Data.JointCodeNumber.EURO2004:
			case Data.JointCodeNumber.EURO2004_POL:
			case Data.JointCodeNumber.EURO2004_FRA:
			{
				this.WriteEurocodeParams(ref this.beamColumnJoint);
				break;
			}
			case Data.JointCodeNumber.CM66:
			{
				this.WriteCm66Params(ref this.beamColumnJoint);
				break;
			}
			}
			// Without connection info nothing is saved. The joint object has been updated, but
			// Robot is not told.
			if (this.connectionInfo != null)
			{
				// If the user edited the joint's identity in the selection control, that control's
				// JointInfo replaces the stored info before saving.
				if (extension.SelectElementControl.m_UsrCtrlRobotJointNoName.WasChanged)
				{
					this.connectionInfo = extension.SelectElementControl.m_UsrCtrlRobotJointNoName.JointInfo;
				}
				// The extension mode is set again before SetToRobot, as in ReadJointFromRobot, in
				// case another part of the program changed it since the read.
				this.RobotApp.Project.Connections.SetExt(RobotOM.IRJointExtType.I_XT_CONNECTIONS);
				this.beamColumnJoint.SetToRobot(this.connectionInfo);
				// Re-read after saving so connectionInfo describes the connection as Robot now
				// holds it, including any changes from the user control above.
				this.connectionInfo = this.RobotApp.Project.Connections.GetInfo(-1);
			}

			return true;
		}

		private bool ReadEurocodeParams(ref RobotOM.RJointBeamColumn joint)
		{
			SteelConnectionExtension extension = (SteelConnectionExtension)base.ThisExtension;
			extension.GetBeamData();
			return true;
		}

		private bool WriteEurocodeParams(ref RobotOM.RJointBeamColumn joint)
		{
			SteelConnectionExtension extension = (SteelConnectionExtension)base.ThisExtension;
			extension.GetBeamData();
			return true;
		}

		private bool ReadCm66Params(ref RobotOM.RJointBeamColumn joint)
		{
			SteelConnectionExtension extension = (SteelConnectionExtension)base.ThisExtension;
			extension.GetBeamData();
			return true;
		}

		private bool WriteCm66Params(ref RobotOM.RJointBeamColumn joint)
		{
			SteelConnectionExtension extension = (SteelConnectionExtension)base.ThisExtension;
			extension.GetBeamData();
			return true;
		}

	}
}
