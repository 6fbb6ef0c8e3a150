/*
 * Moves a gusset cross joint's data between the RobotOM connection object and the shared Data
 * object owned by the parent bracing extension. The constructor calls ReadConnection, which caches
 * the application, connection server, design code and current connection, and keeps that
 * connection in gussetCross only when it is an RJointGussetCross. ReadFromRobot fills Data from
 * the joint: bar presence, fix types, diagonals, connectors, profile cut, plate and angles.
 * WriteToRobot copies the same groups back and then calls SetToRobot. The public entry points
 * attach the parent's ShowError to StatusChanged only for the length of the call, so RaiseStatus
 * errors raised meanwhile reach it.
 */
using System;
using System.Collections.Generic;
using System.Text;
using System.Windows.Forms;

using REX.Common;
using Autodesk.REX.Common;
using Autodesk.REX.Controls;
using REX.DSteelConnGuss;
using RobotOM;
using REX.Common.Robot.Tools;
using static REX.DSteelConnGuss.Data;

namespace App.SteelGussetCross
{
	partial class GussetCrossExtension : REXExtensionObject
	{
		#region VARIABLES
		/// <summary>
		/// Backing delegate for StatusChanged; it is null while nothing is subscribed, which
		/// RaiseStatus checks before invoking.
		/// </summary>
		private MessageHandler statusHandler;
		public RobotApplication ActiveApplication;
		private JointCodeNumber codeNumber;
		private RJointConnectionServer connectionServer;
		private RJointConnectionInfo connectionInfo;
		/// <summary>
		/// Set by ReadConnection; when null, ReadFromRobot, WriteToRobot and ReadBoltVectors return
		/// false without touching Data or the joint.
		/// </summary>
		private RJointGussetCross gussetCross;
		private string activeCode;
		/// <summary>
		/// Unit category passed to every length conversion in this class, in both directions, so
		/// reads and writes stay paired.
		/// </summary>
		public REXUnits.EnumUnits ConnectionUnits = REXUnits.EnumUnits.Dimensions_ConnectionDim;

		/// <summary>
		/// The result of ReadConnection is ignored here, so the cached fields can stay null;
		/// TryLoad runs it again and does check the result.
		/// </summary>
		public GussetCrossExtension(REXExtension Extension) : base(Extension)
		{
			this.ReadConnection();
		}

		private void SetBarExist(BarParams bar, RJointGussetDiagonale diagonal)
		{
			diagonal.Exist = bar.exist;
		}
		private void ReadBarExist(ref BarParams bar, RJointGussetDiagonale diagonal)
		{
			bar.exist = diagonal.Exist; 
		}
		/// <summary>
		/// Only I_J_G_FT_FIX maps to FIX; every other value, including ones added later to the
		/// enum, becomes HINGE.
		/// </summary>
		private void ReadFixType(ref BarParams bar, IRJointGussetFixType fType)
		{
			bar.fixType = ( fType == IRJointGussetFixType.I_J_G_FT_FIX ? FixTypeParams.FIX : FixTypeParams.HINGE );
		}
		/// <summary>
		/// Inverse of the switch in WriteToRobot; a value outside these three cases leaves
		/// gussetCross.profileCut unchanged.
		/// </summary>
		private void ReadProfileCutting(ref GussetCrossParams gussetCross, IRJointGussetCrossProfileCutting val)
		{
			switch (val)
			{
			case IRJointGussetCrossProfileCutting.I_J_G_CC_LOWER_RIGHT:
				gussetCross.profileCut = GussCrossProfCutParams.allCutted;
				break;
			case IRJointGussetCrossProfileCutting.I_J_G_CC_LOWER_LEFT:
				gussetCross.profileCut = GussCrossProfCutParams.LowerLeft_UperRight;
				break;
			case IRJointGussetCrossProfileCutting.I_J_G_CC_UPPER_LEFT:
				gussetCross.profileCut = GussCrossProfCutParams.UperLeft_LowerRight;
				break;
			}
		}
		/// <summary>
		/// Field-for-field mirror of ReadPlate (lp↔Length, hp↔Height, tp↔Thick,
		/// h1..h4↔CutH1..CutH4, v1..v4↔CutV1..CutV4, ev↔VOffset, eh↔HOffset); each length goes
		/// through Interface with ToBaseUnits, the counterpart of BaseFromInterface used when
		/// reading.
		/// </summary>
		private void WritePlate(PlateParams plate, RJointGussetCrossPlate jointPlate)
		{
			REXUnits units = ThisExtension.Units;
			jointPlate.Material = plate.materialName;
			jointPlate.Length = units.Interface(plate.lp, this.ConnectionUnits, 1, REXInterfaceType.ToBaseUnits);
			jointPlate.Height = units.Interface(plate.hp, this.ConnectionUnits, 1, REXInterfaceType.ToBaseUnits);
			jointPlate.Thick = units.Interface(plate.tp, this.ConnectionUnits, 1, REXInterfaceType.ToBaseUnits);
			jointPlate.CutH1 = units.Interface(plate.h1, this.ConnectionUnits, 1, REXInterfaceType.ToBaseUnits);
			jointPlate.CutH2 = units.Interface(plate.h2, this.ConnectionUnits, 1, REXInterfaceType.ToBaseUnits);
			jointPlate.CutH3 = units.Interface(plate.h3, this.ConnectionUnits, 1, REXInterfaceType.ToBaseUnits);
			jointPlate.CutH4 = units.Interface(plate.h4, this.ConnectionUnits, 1, REXInterfaceType.ToBaseUnits);
			jointPlate.CutV1 = units.Interface(plate.v1, this.ConnectionUnits, 1, REXInterfaceType.ToBaseUnits);
			jointPlate.CutV2 = units.Interface(plate.v2, this.ConnectionUnits, 1, REXInterfaceType.ToBaseUnits);
			jointPlate.CutV3 = units.Interface(plate.v3, this.ConnectionUnits, 1, REXInterfaceType.ToBaseUnits);
			jointPlate.CutV4 = units.Interface(plate.v4, this.ConnectionUnits, 1, REXInterfaceType.ToBaseUnits);
			jointPlate.VOffset = units.Interface(plate.ev, this.ConnectionUnits, 1, REXInterfaceType.ToBaseUnits);
			jointPlate.HOffset = units.Interface(plate.eh, this.ConnectionUnits, 1, REXInterfaceType.ToBaseUnits);
		}
		/// <summary>
		/// Copies the plate material and the same thirteen lengths as WritePlate, each converted
		/// with BaseFromInterface in ConnectionUnits.
		/// </summary>
		private void ReadPlate(ref PlateParams plate, RJointGussetCrossPlate jointPlate)
		{
			REXUnits units = ThisExtension.Units;
			plate.materialName = jointPlate.Material;
			plate.lp = units.BaseFromInterface(jointPlate.Length, this.ConnectionUnits);
			plate.hp = units.BaseFromInterface(jointPlate.Height, this.ConnectionUnits);
			plate.tp = units.BaseFromInterface(jointPlate.Thick, this.ConnectionUnits);
			plate.h1 = units.BaseFromInterface(jointPlate.CutH1, this.ConnectionUnits);
			plate.h2 = units.BaseFromInterface(jointPlate.CutH2, this.ConnectionUnits);
			plate.h3 = units.BaseFromInterface(jointPlate.CutH3, this.ConnectionUnits);
			plate.h4 = units.BaseFromInterface(jointPlate.CutH4, this.ConnectionUnits);
			plate.v1 = units.BaseFromInterface(jointPlate.CutV1, this.ConnectionUnits);
			plate.v2 = units.BaseFromInterface(jointPlate.CutV2, this.ConnectionUnits);
			plate.v3 = units.BaseFromInterface(jointPlate.CutV3, this.ConnectionUnits);
			plate.v4 = units.BaseFromInterface(jointPlate.CutV4, this.ConnectionUnits);
			plate.ev = units.BaseFromInterface(jointPlate.VOffset, this.ConnectionUnits);
			plate.eh = units.BaseFromInterface(jointPlate.HOffset, this.ConnectionUnits);
		}
		/// <summary>
		/// Reads ec and the section, then picks a DiagPosition from the joint's position type
		/// refined by the section shape. Channel is checked last, so it wins, and isIsosceles
		/// already excludes channels. Example: FLANGE with a channel gives web, FLANGE with an
		/// isosceles section gives isosceles, otherwise long_arm. Any unlisted position value falls
		/// into the PLATE_ROT branch.
		/// </summary>
		private void ReadDiagonal(ref DiagParams diagonal, RJointGussetDiagonale jointDiagonal)
		{
			diagonal.ec = (ThisExtension as SteelConnBracing.BracingExtension).Units.BaseFromInterface(jointDiagonal.DistanceEC, this.ConnectionUnits);
			// Uses connectionInfo.DefType, so connectionInfo must already be set by
			// ReadConnection.
			RobotDataManagers.ReadSectionData(jointDiagonal.Profile, ref diagonal.section, ActiveApplication, (ThisExtension as SteelConnBracing.BracingExtension).Units, this.connectionInfo.DefType);
			bool isChannel = RobotDataManagers.IsChannelProfile(diagonal.section);
			bool isIsosceles = RobotDataManagers.IsIsoscelesProfile(diagonal.section) && !isChannel;
			switch (jointDiagonal.Position)
			{
			case IRJointGussetDiagonalePositionType.I_J_G_DP_FLANGE:
				diagonal.diagPosition = DiagPosition.long_arm;
				if (isIsosceles)
				{
					diagonal.diagPosition = DiagPosition.isosceles;
				}
				if (isChannel)
				{
					diagonal.diagPosition = DiagPosition.web;
				}
				break;
			case IRJointGussetDiagonalePositionType.I_J_G_DP_PLATE:
				diagonal.diagPosition = DiagPosition.short_arm;
				if (isIsosceles)
				{
					diagonal.diagPosition = DiagPosition.isosceles;
				}
				if (isChannel)
				{
					diagonal.diagPosition = DiagPosition.flange;
				}
				break;
			case IRJointGussetDiagonalePositionType.I_J_G_DP_FLANGE_ROT:
				diagonal.diagPosition = DiagPosition.long_arm_rot;
				if (isIsosceles)
				{
					diagonal.diagPosition = DiagPosition.isosceles_rot;
				}
				if (isChannel)
				{
					diagonal.diagPosition = DiagPosition.flange_rot;
				}
				break;
			case IRJointGussetDiagonalePositionType.I_J_G_DP_PLATE_ROT:
			default:
				diagonal.diagPosition = DiagPosition.short_arm_rot;
				if (isIsosceles)
				{
					diagonal.diagPosition = DiagPosition.isosceles_rot;
				}
				if (isChannel)
				{
					diagonal.diagPosition = DiagPosition.flange_rot;
				}
				break;
			}
		}
		/// <summary>
		/// Collapses the nine DiagPosition values back to four joint positions: long_arm, isosceles
		/// and web become FLANGE; short_arm and flange become PLATE; long_arm_rot and isosceles_rot
		/// become FLANGE_ROT; short_arm_rot and flange_rot become PLATE_ROT. Only the profile
		/// material is written here; the section name is not touched.
		/// </summary>
		private void WriteDiagonal(DiagParams diagonal, RJointGussetDiagonale jointDiagonal)
		{
			jointDiagonal.DistanceEC = ThisExtension.Units.Interface(diagonal.ec, this.ConnectionUnits, 1, REXInterfaceType.ToBaseUnits);
			jointDiagonal.Profile.Material = diagonal.section.materialName;
			switch (diagonal.diagPosition)
			{
			case DiagPosition.long_arm:
				jointDiagonal.Position = IRJointGussetDiagonalePositionType.I_J_G_DP_FLANGE;
				break;
			case DiagPosition.long_arm_rot:
				jointDiagonal.Position = IRJointGussetDiagonalePositionType.I_J_G_DP_FLANGE_ROT;
				break;
			case DiagPosition.short_arm:
				jointDiagonal.Position = IRJointGussetDiagonalePositionType.I_J_G_DP_PLATE;
				break;
			case DiagPosition.short_arm_rot:
				jointDiagonal.Position = IRJointGussetDiagonalePositionType.I_J_G_DP_PLATE_ROT;
				break;
			case DiagPosition.isosceles:
				jointDiagonal.Position = IRJointGussetDiagonalePositionType.I_J_G_DP_FLANGE;
				break;
			case DiagPosition.isosceles_rot:
				jointDiagonal.Position = IRJointGussetDiagonalePositionType.I_J_G_DP_FLANGE_ROT;
				break;
			case DiagPosition.web:
				jointDiagonal.Position = IRJointGussetDiagonalePositionType.I_J_G_DP_FLANGE;
				break;
			case DiagPosition.flange:
				jointDiagonal.Position = IRJointGussetDiagonalePositionType.I_J_G_DP_PLATE;
				break;
			case DiagPosition.flange_rot:
				jointDiagonal.Position = IRJointGussetDiagonalePositionType.I_J_G_DP_PLATE_ROT;
				break;
			}
		}
		/// <summary>
		/// Fills connector from the diagonal's bolt and weld data, converting lengths with
		/// BaseFromInterface.
		/// </summary>
		private void ReadConnector(ref ConnectorParams connector, RJointGussetDiagonale diag)
		{
			// The spacing list gets Rows - 1 entries, one per gap between bolt rows; for example,
			// 3 rows give 2 spacings.
			Converter.Convert(diag.BoltsDiag.Spacing, ref connector.spacing, diag.BoltsDiag.Rows - 1, REXUnits.EnumUnits.Dimensions_ConnectionDim, ThisExtension);
			connector.DimensionA = ThisExtension.Units.BaseFromInterface(diag.WeldsDiag.ThickFlange, this.ConnectionUnits);
			connector.DimensionB = ThisExtension.Units.BaseFromInterface(diag.WeldsDiag.ThickCorner, this.ConnectionUnits);
			// A non-positive corner weld thickness marks the weld as absent; DimensionB is then
			// set to 0.003 while b_weld_exist stays false.
			connector.b_weld_exist = (connector.DimensionB > 0.0);
			if (connector.DimensionB <= 0.0)
			{
				connector.DimensionB = 0.003;
			}
			connector.l1 = ThisExtension.Units.BaseFromInterface(diag.WeldsDiag.Length1, this.ConnectionUnits);
			connector.l2 = ThisExtension.Units.BaseFromInterface(diag.WeldsDiag.Length2, this.ConnectionUnits);
			connector.nb = diag.BoltsDiag.Rows;
			connector.e1 = ThisExtension.Units.BaseFromInterface(diag.BoltsDiag.DistanceH1, this.ConnectionUnits);
			connector.e2 = ThisExtension.Units.BaseFromInterface(diag.BoltsDiag.BoltAxisShift, this.ConnectionUnits);
			connector.cls = diag.BoltsDiag.ClassName;
			connector.diameter = ThisExtension.Units.BaseFromInterface(diag.BoltsDiag.Diameter, this.ConnectionUnits);
			// boltsDimensionsVector is filled by ReadBoltVectors; if it is empty or holds no value
			// within 1E-12 of the diameter, diam_idx stays 0.
			List<double> boltsDimensionsVector = (ThisExtension as SteelConnBracing.BracingExtension).GetConnectionData().globalParams.boltsDimensionsVector;
			connector.diam_idx = 0;
			for (int i = 0; i < boltsDimensionsVector.Count; i++)
			{
				if (Math.Abs(boltsDimensionsVector[i] - connector.diameter) < 1E-12)
				{
					connector.diam_idx = i;
					break;
				}
			}
		}
		/// <summary>
		/// Inverse of ReadConnector, reusing the same unit conversions.
		/// </summary>
		private void WriteConnector(ConnectorParams connector, RJointGussetDiagonale diagonal)
		{
			diagonal.WeldsDiag.ThickFlange = ThisExtension.Units.Interface(connector.DimensionA, this.ConnectionUnits, 1, REXInterfaceType.ToBaseUnits);
			diagonal.WeldsDiag.ThickCorner = ThisExtension.Units.Interface(connector.DimensionB, this.ConnectionUnits, 1, REXInterfaceType.ToBaseUnits);
			diagonal.WeldsDiag.Length1 = ThisExtension.Units.Interface(connector.l1, this.ConnectionUnits, 1, REXInterfaceType.ToBaseUnits);
			diagonal.WeldsDiag.Length2 = ThisExtension.Units.Interface(connector.l2, this.ConnectionUnits, 1, REXInterfaceType.ToBaseUnits);
			// Must come after the ThickCorner conversion above: a missing corner weld is stored as
			// -1.0, which ReadConnector reads back as non-positive and therefore as no weld.
			if (!connector.b_weld_exist)
			{
				diagonal.WeldsDiag.ThickCorner = -1.0;
			}
			diagonal.BoltsDiag.Rows = connector.nb;
			diagonal.BoltsDiag.DistanceH1 = ThisExtension.Units.Interface(connector.e1, this.ConnectionUnits, 1, REXInterfaceType.ToBaseUnits);
			diagonal.BoltsDiag.BoltAxisShift = ThisExtension.Units.Interface(connector.e2, this.ConnectionUnits, 1, REXInterfaceType.ToBaseUnits);
			diagonal.BoltsDiag.Diameter = ThisExtension.Units.Interface(connector.diameter, this.ConnectionUnits, 1, REXInterfaceType.ToBaseUnits);
			// Writes the spacing list into the joint's own Spacing collection; its length matches
			// Rows - 1 only if connector.spacing was kept in step with nb.
			Converter.Convert(connector.spacing, diagonal.BoltsDiag.Spacing, REXUnits.EnumUnits.Dimensions_ConnectionDim, ThisExtension);
			diagonal.BoltsDiag.ClassName = connector.cls;
		}
		public RJointGussetCross GetGussetCross()
		{
			return this.gussetCross;
		}
		public string GetActiveCode2()
		{
			return this.activeCode;
		}
		public JointCodeNumber GetCodeNumber()
		{
			return this.codeNumber;
		}
		/// <summary>
		/// Null until ReadConnection reaches a non-null connection server; WriteToRobot replaces it
		/// after each SetToRobot.
		/// </summary>
		public RJointConnectionInfo GetConnectionInfo()
		{
			return this.connectionInfo;
		}
		#endregion

		#region EVENTHANDLER REPLACE
		/// <summary>
		/// Explicit accessors over statusHandler, so += and -= in this class and subscriptions from
		/// outside share the same delegate.
		/// </summary>
		public event MessageHandler StatusChanged
		{
			add
			{
				this.statusHandler += value;
			}
			remove
			{
				this.statusHandler -= value;
			}
		}
		

		/// <summary>
		/// Does nothing when no handler is attached, so status messages outside ImportAll, Save and
		/// TryLoad are dropped unless something else subscribed.
		/// </summary>
		public void RaiseStatus(string s, REXErrorLevel lev)
		{
			if (this.statusHandler != null)
			{
				this.statusHandler(s, lev);
			}
		}
		#endregion

		#region ФУНКЦИИ ЗАПОЛНЕНИЯ ФОРМЫ, ВЫЧИСЛЕНИЙ и ИЗМЕНЕНИи
		/// <summary>
		/// Loads steel materials and bolt lists, then reads the joint into Data, with ShowError
		/// attached for the whole sequence. ReadBoltVectors runs before ReadFromRobot so that
		/// ReadConnector can find diam_idx. The ReadFromRobot result is ignored. Removing a newly
		/// built delegate works because delegate equality compares target and method.
		/// </summary>
		public void ImportAll()
		{
			REXExtension parent = this.ThisExtension;
			SteelConnBracing.BracingExtension control = parent as SteelConnBracing.BracingExtension;
			this.statusHandler += new MessageHandler(control.ShowError);
			RobotDataManagers.LoadSteelMaterials(ref control.GetConnectionData().globalParams.availableMaterials, ActiveApplication);
			if (!this.ReadBoltVectors())
				this.RaiseStatus(REX.DSteelConnGussBracing.Resources.Strings.Texts.ErrorSelectType(), REXErrorLevel.Error);
			this.ReadFromRobot();
			this.statusHandler -= new MessageHandler(control.ShowError);
		}

		/// <summary>
		/// Calls GetConnectionData and discards its result; no state of this class changes.
		/// </summary>
		public void Reload()
		{
			REXExtension parent = this.ThisExtension;
			SteelConnBracing.BracingExtension control = parent as SteelConnBracing.BracingExtension;
			control.GetConnectionData();
		}

		/// <summary>
		/// Writes Data to the joint with ShowError attached; the WriteToRobot result is not
		/// returned.
		/// </summary>
		public void Save()
		{
			REXExtension parent = this.ThisExtension;
			SteelConnBracing.BracingExtension control = parent as SteelConnBracing.BracingExtension;
			this.statusHandler += new MessageHandler(control.ShowError);
			this.WriteToRobot();
			this.statusHandler -= new MessageHandler(control.ShowError);
		}

		/// <summary>
		/// Refreshes the cached connection, then reads the data only if that succeeded, and returns
		/// false if either step fails. ReadBoltVectors is not called here, so bolt lists keep
		/// whatever values they had.
		/// </summary>
		public bool TryLoad()
		{
			REXExtension parent = this.ThisExtension;
			SteelConnBracing.BracingExtension control = parent as SteelConnBracing.BracingExtension;
			this.statusHandler += new MessageHandler(control.ShowError);

			bool ret = this.ReadConnection();
			if (ret) ret = this.ReadFromRobot();

			this.statusHandler -= new MessageHandler(control.ShowError);

			return ret;
		}
		
		/// <summary>
		/// Copies Data into gussetCross in the order bar presence, fix types, profile cut,
		/// diagonals, connectors, plate and angles, then sends the joint back.
		/// </summary>
		private bool WriteToRobot()
		{
			REXExtension parent = this.ThisExtension;
			SteelConnBracing.BracingExtension control = parent as SteelConnBracing.BracingExtension;

			REX.DSteelConnGuss.Data cleeeega = control.GetConnectionData();

			// Checked before any write, so a non-gusset connection leaves the joint untouched.
			if (this.gussetCross == null) return false;
			

			this.SetBarExist(cleeeega.diagonalUpperLeft, this.gussetCross.DiagLeftUpper);
			this.SetBarExist(cleeeega.diagonalUpperRight, this.gussetCross.DiagRightUpper);
			this.SetBarExist(cleeeega.diagonalLowerRight, this.gussetCross.DiagRightLower);
			this.SetBarExist(cleeeega.diagonalLowerLeft, this.gussetCross.DiagLeftLower);

			this.gussetCross.FixType_LeftLower = (cleeeega.diagonalLowerLeft.fixType == FixTypeParams.FIX ? IRJointGussetFixType.I_J_G_FT_FIX : IRJointGussetFixType.I_J_G_FT_HINGE);
			this.gussetCross.FixType_LeftUpper = (cleeeega.diagonalUpperLeft.fixType == FixTypeParams.FIX ? IRJointGussetFixType.I_J_G_FT_FIX : IRJointGussetFixType.I_J_G_FT_HINGE);
			this.gussetCross.FixType_RightLower = (cleeeega.diagonalLowerRight.fixType == FixTypeParams.FIX ? IRJointGussetFixType.I_J_G_FT_FIX : IRJointGussetFixType.I_J_G_FT_HINGE);
			this.gussetCross.FixType_RightUpper = (cleeeega.diagonalUpperRight.fixType == FixTypeParams.FIX ? IRJointGussetFixType.I_J_G_FT_FIX : IRJointGussetFixType.I_J_G_FT_HINGE);

			// Any profileCut outside these three cases leaves ProfileCutting as it was.
			switch (cleeeega.gussetCross.profileCut)
			{
			case GussCrossProfCutParams.UperLeft_LowerRight:
				this.gussetCross.ProfileCutting = IRJointGussetCrossProfileCutting.I_J_G_CC_UPPER_LEFT;
				break;
			case GussCrossProfCutParams.LowerLeft_UperRight:
				this.gussetCross.ProfileCutting = IRJointGussetCrossProfileCutting.I_J_G_CC_LOWER_LEFT;
				break;
			case GussCrossProfCutParams.allCutted:
				this.gussetCross.ProfileCutting = IRJointGussetCrossProfileCutting.I_J_G_CC_LOWER_RIGHT;
				break;
			}

			this.WriteDiagonal(cleeeega.diagonalLowerLeft.bar, gussetCross.DiagLeftLower);
			this.WriteDiagonal(cleeeega.diagonalUpperLeft.bar, gussetCross.DiagLeftUpper);
			this.WriteDiagonal(cleeeega.diagonalLowerRight.bar, gussetCross.DiagRightLower);
			this.WriteDiagonal(cleeeega.diagonalUpperRight.bar, gussetCross.DiagRightUpper);

			this.WriteConnector(cleeeega.diagonalLowerLeft.connector, gussetCross.DiagLeftLower);
			this.WriteConnector(cleeeega.diagonalUpperLeft.connector, gussetCross.DiagLeftUpper);
			this.WriteConnector(cleeeega.diagonalLowerRight.connector, gussetCross.DiagRightLower);
			this.WriteConnector(cleeeega.diagonalUpperRight.connector, gussetCross.DiagRightUpper);

			this.WritePlate(cleeeega.gussetPlate, this.gussetCross.GussetPlate);
			
			// Inverse of the angle reads in ReadFromRobot. Example: alfa values 5π/4, 3π/4, -π/4
			// and π/4 (lower left, upper left, lower right, upper right) each give an AngleExt of
			// π/4.
			this.gussetCross.DiagLeftLower.Profile.set_AngleExt(IRJointAngleUnit.I_J_AU_RAD, cleeeega.diagonalLowerLeft.bar.alfa - Math.PI);
			this.gussetCross.DiagLeftUpper.Profile.set_AngleExt(IRJointAngleUnit.I_J_AU_RAD, Math.PI - cleeeega.diagonalUpperLeft.bar.alfa);
			this.gussetCross.DiagRightLower.Profile.set_AngleExt(IRJointAngleUnit.I_J_AU_RAD, -cleeeega.diagonalLowerRight.bar.alfa);
			this.gussetCross.DiagRightUpper.Profile.set_AngleExt(IRJointAngleUnit.I_J_AU_RAD, cleeeega.diagonalUpperRight.bar.alfa);
			
			// This check comes after the joint fields are set, so those local changes remain, but
			// nothing is sent. If connectionInfo is null, nothing is sent either, yet the method
			// still returns true.
			if (this.connectionServer == null) return false;
			if (this.connectionInfo != null)
			{
				//перезаписываем имя соединения в базу, если пользователь его изменил
				if (control.geometryControl.m_UsrCtrlRobotJointNoName.WasChanged)
				{
					this.connectionInfo = control.geometryControl.m_UsrCtrlRobotJointNoName.JointInfo;
				}
				// When the user renamed the joint, the edited JointInfo from the geometry control
				// is what gets stored.
				this.gussetCross.SetToRobot(this.connectionInfo);
				// Re-fetched with the same -1 selector as ReadConnection, so later writes use the
				// info as stored after SetToRobot.
				this.connectionInfo = this.ActiveApplication.Project.Connections.GetInfo(-1);
			}
			return true;
		}

		/// <summary>
		/// Requires gussetCross and connectionInfo from ReadConnection. FillMissingProfiles runs
		/// first and writes defaults into the joint object itself, so every diagonal has a section
		/// before ReadDiagonal reads it.
		/// </summary>
		private bool ReadFromRobot()
		{
			REXExtension parent = this.ThisExtension;
			SteelConnBracing.BracingExtension control = parent as SteelConnBracing.BracingExtension;

			REX.DSteelConnGuss.Data cleeeega = control.GetConnectionData();
			if (this.gussetCross == null) return false;
			this.FillMissingProfiles();
			
			// Data records whether the connection was defined from the structure, the cross
			// connection type and the active design code before any bar data is read.
			cleeeega.globalParams.isFromStructure = (this.connectionInfo.DefType == IRJointConnectionDefType.I_J_D_Structure ? true : false);
			cleeeega.globalParams.connectionType = GlobalParams.ConnectionType.cross;
			cleeeega.globalParams.code = this.GetCodeNumber();

			this.ReadBarExist(ref cleeeega.diagonalUpperLeft, this.gussetCross.DiagLeftUpper); 
			this.ReadBarExist(ref cleeeega.diagonalUpperRight, this.gussetCross.DiagRightUpper); 
			this.ReadBarExist(ref cleeeega.diagonalLowerRight, this.gussetCross.DiagRightLower); 
			this.ReadBarExist(ref cleeeega.diagonalLowerLeft, this.gussetCross.DiagLeftLower); 

			this.ReadFixType(ref cleeeega.diagonalUpperLeft, this.gussetCross.FixType_LeftUpper); 
			this.ReadFixType(ref cleeeega.diagonalLowerRight, this.gussetCross.FixType_RightLower);
			this.ReadFixType(ref cleeeega.diagonalLowerLeft, this.gussetCross.FixType_LeftLower); 
			this.ReadFixType(ref cleeeega.diagonalUpperRight, this.gussetCross.FixType_RightUpper);
			
			this.ReadDiagonal(ref cleeeega.diagonalLowerLeft.bar, gussetCross.DiagLeftLower);
			this.ReadDiagonal(ref cleeeega.diagonalUpperLeft.bar, gussetCross.DiagLeftUpper);
			this.ReadDiagonal(ref cleeeega.diagonalLowerRight.bar, gussetCross.DiagRightLower);
			this.ReadDiagonal(ref cleeeega.diagonalUpperRight.bar, gussetCross.DiagRightUpper);
			
			this.ReadConnector(ref cleeeega.diagonalLowerLeft.connector, gussetCross.DiagLeftLower);
			this.ReadConnector(ref cleeeega.diagonalUpperLeft.connector, gussetCross.DiagLeftUpper);
			this.ReadConnector(ref cleeeega.diagonalLowerRight.connector, gussetCross.DiagRightLower);
			this.ReadConnector(ref cleeeega.diagonalUpperRight.connector, gussetCross.DiagRightUpper);
			
			this.ReadProfileCutting(ref cleeeega.gussetCross, this.gussetCross.ProfileCutting);
			this.ReadPlate(ref cleeeega.gussetPlate, this.gussetCross.GussetPlate);
			
			//заполняем углы

			cleeeega.diagonalLowerLeft.bar.alfa = Math.PI + gussetCross.DiagLeftLower.Profile.get_AngleExt(IRJointAngleUnit.I_J_AU_RAD);
			// Inverse of the angle writes in WriteToRobot. Example: an AngleExt of π/4 on every
			// diagonal gives alfa 5π/4 lower left, 3π/4 upper left, -π/4 lower right and π/4 upper
			// right.
			cleeeega.diagonalUpperLeft.bar.alfa = Math.PI - gussetCross.DiagLeftUpper.Profile.get_AngleExt(IRJointAngleUnit.I_J_AU_RAD);
			cleeeega.diagonalLowerRight.bar.alfa = -gussetCross.DiagRightLower.Profile.get_AngleExt(IRJointAngleUnit.I_J_AU_RAD);
			cleeeega.diagonalUpperRight.bar.alfa = gussetCross.DiagRightUpper.Profile.get_AngleExt(IRJointAngleUnit.I_J_AU_RAD);
		
			return true;
		}

		/// <summary>
		/// Copies the joint's bolt class names, dimension names and dimensions into globalParams;
		/// dimensions are converted in ConnectionUnits over the vector's full Count. Returns false
		/// only when no gusset cross is cached.
		/// </summary>
		public bool ReadBoltVectors()
		{
			REXExtension parent = this.ThisExtension;
			SteelConnBracing.BracingExtension control = parent as SteelConnBracing.BracingExtension;

			REX.DSteelConnGuss.Data cleeeega = control.GetConnectionData();

			if (this.gussetCross == null) return false;
			Converter.Convert(this.gussetCross.BoltsClassVector, ref cleeeega.globalParams.boltsClassVector);
			Converter.Convert(this.gussetCross.BoltsDimensionNamesVector, ref cleeeega.globalParams.boltsDimensionNamesVector);
			Converter.Convert(this.gussetCross.BoltsDimensionsVector, ref cleeeega.globalParams.boltsDimensionsVector, this.gussetCross.BoltsDimensionsVector.Count, this.ConnectionUnits, control);

			return true;
		}

		/// <summary>
		/// Refreshes every cached field from the active project. Returns false when there is no
		/// connection server, no current connection, or a connection that is not a gusset cross. In
		/// that last case gussetCross becomes null. codeNumber is read before the server check, so
		/// it updates even when the method fails.
		/// </summary>
		private bool ReadConnection()
		{
			REXExtension parent = this.ThisExtension;
			SteelConnBracing.BracingExtension control = parent as SteelConnBracing.BracingExtension;

			this.ActiveApplication = control.Robot.RobotApplication as RobotOM.RobotApplication;
			RobotProject project = this.ActiveApplication.Project;
			this.connectionServer = project.Connections;
			this.codeNumber = (JointCodeNumber)project.Preferences.GetActiveCodeNumber(IRobotCodeType.I_CT_GENERAL_TYPE);
			if (this.connectionServer != null)
			{
				this.activeCode = project.Preferences.GetActiveCode(IRobotCodeType.I_CT_GENERAL_TYPE);
				// Both lookups use the same -1 argument, so connectionInfo and gussetCross
				// describe the same connection.
				this.connectionInfo = this.connectionServer.GetInfo(-1);
				IRJointConnection objCastTo = connectionServer.Get(-1);
				if (objCastTo != null)
				{
					this.gussetCross = (objCastTo as RJointGussetCross);
					if (this.gussetCross == null)
					{
						return false;
					}
				}
				else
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
		/// Picks a reference profile and uses it to fill any diagonal whose material or section is
		/// empty. The reference is the last diagonal, in the order left lower, left upper, right
		/// lower, right upper, with both fields set. If none has them, it stays the left-lower
		/// profile. Example: with only the right-upper profile set, the other three copy its
		/// material and section. Each filled diagonal also gets a preset angle in degrees (-45 left
		/// upper, -135 left lower, 135 right lower, 45 right upper) and DistanceEC 0.1.
		/// </summary>
		private void FillMissingProfiles()
		{
			//найдем хоть какой-то непустой профиль.
			RJointProfile p = gussetCross.DiagLeftLower.Profile;
			if (gussetCross.DiagLeftLower.Profile.Material != "" && gussetCross.DiagLeftLower.Profile.Section != "")
			{
				p = gussetCross.DiagLeftLower.Profile;
			}
			if (gussetCross.DiagLeftUpper.Profile.Material != "" && gussetCross.DiagLeftUpper.Profile.Section != "")
			{
				p = gussetCross.DiagLeftUpper.Profile;
			}
			if (gussetCross.DiagRightLower.Profile.Material != "" && gussetCross.DiagRightLower.Profile.Section != "")
			{
				p = gussetCross.DiagRightLower.Profile;
			}
			if (gussetCross.DiagRightUpper.Profile.Material != "" && gussetCross.DiagRightUpper.Profile.Section != "")
			{
				p = gussetCross.DiagRightUpper.Profile;
			}
			//теперь поймем, какого из них не существует, и зададим ему стандартные параметры.
			if (gussetCross.DiagLeftUpper.Profile.Material == "" || gussetCross.DiagLeftUpper.Profile.Section == "")
			{
				gussetCross.DiagLeftUpper.Profile.Material = p.Material;
				gussetCross.DiagLeftUpper.Profile.Section = p.Section;
				gussetCross.DiagLeftUpper.Profile.set_AngleExt(IRJointAngleUnit.I_J_AU_DEG, -45);
				gussetCross.DiagLeftUpper.DistanceEC = 0.1;
			}
			if (gussetCross.DiagLeftLower.Profile.Material == "" || gussetCross.DiagLeftLower.Profile.Section == "")
			{
				gussetCross.DiagLeftLower.Profile.Material = p.Material;
				gussetCross.DiagLeftLower.Profile.Section = p.Section;
				gussetCross.DiagLeftLower.Profile.set_AngleExt(IRJointAngleUnit.I_J_AU_DEG, -135);
				gussetCross.DiagLeftLower.DistanceEC = 0.1;
			}
			if (gussetCross.DiagRightLower.Profile.Material == "" || gussetCross.DiagRightLower.Profile.Section == "")
			{
				gussetCross.DiagRightLower.Profile.Material = p.Material;
				gussetCross.DiagRightLower.Profile.Section = p.Section;
				gussetCross.DiagRightLower.Profile.set_AngleExt(IRJointAngleUnit.I_J_AU_DEG, 135);
				gussetCross.DiagRightLower.DistanceEC = 0.1;
			}
			if (gussetCross.DiagRightUpper.Profile.Material == "" || gussetCross.DiagRightUpper.Profile.Section == "")
			{
				gussetCross.DiagRightUpper.Profile.Material = p.Material;
				gussetCross.DiagRightUpper.Profile.Section = p.Section;
				gussetCross.DiagRightUpper.Profile.set_AngleExt(IRJointAngleUnit.I_J_AU_DEG, 45);
				gussetCross.DiagRightUpper.DistanceEC = 0.1;
			}

		}
		#endregion
	}
}
