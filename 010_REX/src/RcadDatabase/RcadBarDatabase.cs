/*
 * Reads and writes a reinforcing-bar norm database through the controller returned by the base
 * class's GetBarNormDbCtrl, whose records are indexed from 1 to Count. The listing methods scan
 * every record and return distinct steel names, diameters or diameter names; the filtered forms
 * keep only rows matching a given name. Hook lengths come from the controller per angle. When the
 * controller's hook length mode is 1, they are reduced by a gabarit difference measured on a
 * temporary bar built through the shape database. Bar arrays are converted from LengthUnit and
 * MassUnit into the preferred work units, and most failures are rethrown wrapped as a database
 * error.
 */
using System;
using System.Collections.Generic;
using REX.Common;
using Rcad;
using Rcad.Common;
using RBCTCOMSERVERLib;

namespace RcadDatabase
{
	internal class RcadBarDatabase : RebarDbAccess.BarNormDbBase
	{
		/// <summary>
		/// Units the incoming bar arrays are expressed in; ConvertBarsToPreferredUnits converts
		/// from these to the preferences' work and mass units.
		/// </summary>
		public EUnit LengthUnit = EUnit.MM;

		public EUnit MassUnit = EUnit.KG;

		public RcadBarDatabase(RCADSystem _sys)
			: base(_sys)
		{
		}

		internal void ReleaseBarNormDbCtrl()
		{
			base.ReleaseBarNormDbCtrl();
		}

		/// <summary>
		/// Despite sharing the base method's name, this returns every distinct steel name, sorted.
		/// </summary>
		public List<string> GetBarNormDbCtrl()
		{
			return CollectSteelNames("", bOnlyMatchingName: false);
		}

		public List<string> GetSteelNamesForDiameter(string sDiameterName)
		{
			return CollectSteelNames(sDiameterName, bOnlyMatchingName: true);
		}

		/// <summary>
		/// Rows are read one-based, so the loop runs from i = 1 to Count, and a null controller
		/// yields an empty list. Duplicates are dropped before the sort, and any exception is
		/// rethrown with the original as the inner exception.
		/// </summary>
		private List<string> CollectSteelNames(string sDiameterName, bool bOnlyMatchingName)
		{
			try
			{
				List<string> list = new List<string>();
				if (base.GetBarNormDbCtrl() != null)
				{
					for (int i = 1; i < base.GetBarNormDbCtrl().Count + 1; i++)
					{
						if (!bOnlyMatchingName || sDiameterName == base.GetBarNormDbCtrl()[i].DiameterName)
						{
							string steelName = base.GetBarNormDbCtrl()[i].SteelName;
							if (!list.Contains(steelName))
							{
								list.Add(steelName);
							}
						}
					}
				}
				list.Sort();
				return list;
			}
			catch (Exception innerException)
			{
				throw new Exception("RCAD Database error!", innerException);
			}
		}

		public List<string> GetDiameterNames()
		{
			// For this bar database, names are listed in record order through
			// CollectRecordDiameterNames. Any other database lists them in ascending diameter
			// order by mapping each sorted diameter back to a name.
			if ("bar_NZS 3101_2006.xml" == RcadSystem.Pref.Material.BarDB)
			{
				return CollectRecordDiameterNames(bOnlyMatchingDiam: true);
			}
			return CollectDiameterNames("", bOnlyMatchingSteelName: false);
		}

		/// <summary>
		/// With bOnlyMatchingDiam false every row's name is added, duplicates included; with true
		/// each name appears once. Unlike the other collectors, this one does not wrap exceptions.
		/// </summary>
		private List<string> CollectRecordDiameterNames(bool bOnlyMatchingDiam)
		{
			List<string> list = new List<string>();
			if (base.GetBarNormDbCtrl() != null)
			{
				for (int i = 1; i < base.GetBarNormDbCtrl().Count + 1; i++)
				{
					if (!bOnlyMatchingDiam || !list.Contains(base.GetBarNormDbCtrl()[i].DiameterName))
					{
						list.Add(base.GetBarNormDbCtrl()[i].DiameterName);
					}
				}
			}
			return list;
		}

		public List<string> GetDiameterNamesForSteel(string sSteelName)
		{
			return CollectDiameterNames(sSteelName, bOnlyMatchingSteelName: true);
		}

		private List<string> CollectDiameterNames(string sSteelName, bool bOnlyMatchingSteelName)
		{
			try
			{
				List<string> list = new List<string>();
				// Diameters come back sorted ascending and distinct, so the names follow diameter
				// order. When two diameters map to the same name, only the first is kept.
				List<double> list2 = CollectDiameters(sSteelName, bOnlyMatchingSteelName);
				if (base.GetBarNormDbCtrl() != null)
				{
					for (int i = 0; i < list2.Count; i++)
					{
						string diamNameFromDiam = base.GetBarNormDbCtrl().GetDiamNameFromDiam(list2[i]);
						if (!list.Contains(diamNameFromDiam))
						{
							list.Add(diamNameFromDiam);
						}
					}
				}
				return list;
			}
            catch (Exception innerException)
			{
				throw new Exception("RCAD Database error!", innerException);
			}
		}

		public List<double> GetDiameters()
		{
			return CollectDiameters("", bOnlyMatchingSteelName: false);
		}

		public List<double> GetDiametersForSteel(string sSteelName)
		{
			return CollectDiameters(sSteelName, bOnlyMatchingSteelName: true);
		}

		private List<double> CollectDiameters(string sSteelName, bool bOnlyMatchingSteelName)
		{
			try
			{
				List<double> list = new List<double>();
				if (base.GetBarNormDbCtrl() != null)
				{
					for (int i = 1; i < base.GetBarNormDbCtrl().Count + 1; i++)
					{
						// Matching and de-duplication compare doubles exactly, so 12.0 and
						// 12.0000001 are kept as two diameters.
						if (!bOnlyMatchingSteelName || sSteelName == base.GetBarNormDbCtrl()[i].SteelName)
						{
							double diameter = base.GetBarNormDbCtrl()[i].Diameter;
							if (!list.Contains(diameter))
							{
								list.Add(diameter);
							}
						}
					}
				}
				list.Sort();
				return list;
			}
			catch (Exception innerException)
			{
				throw new Exception("RCAD Database error!", innerException);
			}
		}

		public List<int> GetHookAngles()
		{
			// A fixed list matching the three angles ComputeHookLength looks up.
			return new List<int> { 90, 135, 180 };
		}

		public double GetHookLength(string sSteelName, double dDiameter, int dAngle)
		{
			return ComputeHookLength(sSteelName, dDiameter, dAngle, bForStrirrup: false);
		}

		public double ComputeHookLength(string sSteelName, double dDiameter, int dAngle, bool bForStrirrup)
		{
			// The sign is ignored, and because dAngle is an int only zero reaches the early
			// return. A request for 45 or -45 is treated as 135: -45 becomes 45 and then 135, and
			// 135 is also the angle the correction receives. Any angle other than 90, 135 or 180
			// leaves the length at 0 before the correction.
			dAngle = Math.Abs(dAngle);
			if ((double)dAngle < 0.01)
			{
				return 0.0;
			}
			int num = dAngle;
			if (num == 45)
			{
				dAngle = 135;
			}
			double num2 = 0.0;
			switch (dAngle)
			{
			case 90:
				num2 = base.GetBarNormDbCtrl().GetHookLength90(sSteelName, dDiameter, bForStrirrup ? 1 : 0);
				break;
			case 135:
				num2 = base.GetBarNormDbCtrl().GetHookLength135(sSteelName, dDiameter, bForStrirrup ? 1 : 0);
				break;
			case 180:
				num2 = base.GetBarNormDbCtrl().GetHookLength180(sSteelName, dDiameter, bForStrirrup ? 1 : 0);
				break;
			}
			return ApplyHookGabaritCorrection(num2, sSteelName, dDiameter, bForStrirrup, dAngle);
		}

		/// <summary>
		/// Yields the gabarit difference itself. Correcting a zero length returns minus the
		/// difference, and negating that gives it back. The result is 0 when the mode is not 1 or
		/// the measurement fails.
		/// </summary>
		private double GetHookCorrection(string sSteelName, double dDiameter, bool bForStrirrup, int dAngle)
		{
			if (base.GetBarNormDbCtrl().GetHookLenMode() != 1)
			{
				return 0.0;
			}
			return 0.0 - ApplyHookGabaritCorrection(0.0, sSteelName, dDiameter, bForStrirrup, dAngle);
		}

		/// <summary>
		/// Returns dLength unchanged when the mode is not 1, the angle is 0, the bar cannot be
		/// created (id 0), the editor cannot open it, or anything throws.
		/// </summary>
		public double ApplyHookGabaritCorrection(double dLength, string sSteelName, double dDiameter, bool bForStrirrup, int dAngle)
		{
			if (base.GetBarNormDbCtrl().GetHookLenMode() != 1)
			{
				return dLength;
			}
			if (dAngle == 0)
			{
				return dLength;
			}
			int num = 0;
			try
			{
				REX.Common.DbShape.InvokeProxy.ROBarShapeDbAccess rOBarShapeDbAccess = new REX.Common.DbShape.InvokeProxy.ROBarShapeDbAccess();
				num = rOBarShapeDbAccess.CreateBar();
				if (num == 0)
				{
					return dLength;
				}
				// A straight two-point bar along X, 1000 diameters long, that gets the requested
				// hook at both ends.
				RCADPointArray rCADPointArray = new RCADPointArray();
				rCADPointArray.Add(new RCADPoint(0.0, 0.0, 0.0));
				rCADPointArray.Add(new RCADPoint(1000.0 * dDiameter, 0.0, 0.0));
				REX.Common.DbShape.InvokeProxy.ROBarEditor rOBarEditor = rOBarShapeDbAccess.CreateBarEditor();
				if (rOBarEditor.Open(num, 1) == 0)
				{
					return dLength;
				}
				REX.Common.DbShape.InvokeProxy.RbctData data = rOBarEditor.GetData();
				REX.Common.DbShape.InvokeProxy.RbctAttribute attribute = data.GetAttribute("RBCR_ATT_SHAPE_GEN", -1);
				attribute.SetDoubleValue("RBCR_PAR_DIAMETER", dDiameter, -1);
				attribute.SetDoubleValue("RBCR_PAR_DIAMETER_REAL", dDiameter, -1);
				// The bend radius is half the controller's hook bend diameter, and it is applied
				// to each boundary segment with no cover.
				double num2 = 0.5 * base.GetBarNormDbCtrl().GetHookBendDiam(sSteelName, dDiameter, bForStrirrup ? 1 : 0);
				// Converts degrees to radians: 135 gives 3π/4 ≈ 2.356.
				double num3 = Math.PI * (double)dAngle / 180.0;
				data.SetAttributeNumber("RBCR_ATT_BOUNDARYSEGMENT", (short)rCADPointArray.Count);
				for (short num4 = 0; num4 < rCADPointArray.Count; num4++)
				{
					attribute = data.GetAttribute("RBCR_ATT_BOUNDARYSEGMENT", num4);
					attribute.SetPoint3dValue("RBCR_PAR_BOUNDARYSEGMENT_FIRSTPOINT", rCADPointArray[num4].ToArray(), -1);
					attribute.SetLongValue("RBCR_PAR_BOUNDARYSEGMENT_HAVE_COVER", 0, -1);
					attribute.SetDoubleValue("RBCR_PAR_BEND_RADIUS", num2, -1);
				}
				attribute = data.GetAttribute("RBCR_ATT_BAR_DEFPARAM", -1);
				attribute.SetDoubleValue("RBCR_PAR_BAR_HOOKA1", num3, -1);
				attribute.SetDoubleValue("RBCR_PAR_BAR_HOOKA2", num3, -1);
				// Both hook legs are 10 diameters long, and both hook angles use the radians
				// computed above.
				attribute.SetDoubleValue("RBCR_PAR_BAR_HOOKL1", 10.0 * dDiameter, -1);
				attribute.SetDoubleValue("RBCR_PAR_BAR_HOOKL2", 10.0 * dDiameter, -1);
				attribute.SetDoubleValue("RBCR_PAR_BAR_ALPHA", 0.0, -1);
				// Edits are pushed and the editor closed before the difference is read for the
				// same bar id.
				rOBarEditor.RefreshObject();
				rOBarEditor.Close();
				double hookGabaritDiff = rOBarShapeDbAccess.GetHookGabaritDiff(num, 1);
				dLength -= hookGabaritDiff;
				return dLength;
			}
			catch
			{
				return dLength;
			}
		}

		public void NormalizeBars(RCAD_DB_Bar[] BarArr)
		{
			// The order matters. Lengths and mass go to work units first, and labels are made from
			// diameters in work units. Only then are diameters converted on to millimetres, while
			// the other lengths stay in work units. For example, with millimetre input and
			// centimetre work units, a diameter of 12 becomes 1.2 for the label and then 12 again.
			ConvertBarsToPreferredUnits(BarArr);
			ConvertDiametersToMm(BarArr);
		}

		public void ConvertDiametersToMm(RCAD_DB_Bar[] BarArr)
		{
			if (BarArr != null)
			{
				// Factor from one work unit to millimetres; a null array is left alone.
				double num = RcadSystem.Pref.Convert(1.0, RcadSystem.Pref.Unit.Work, EUnit.MM);
				for (int i = 0; i < BarArr.Length; i++)
				{
					BarArr[i].Diameter *= num;
				}
			}
		}

		public void ConvertBarsToPreferredUnits(RCAD_DB_Bar[] BarArr)
		{
			if (BarArr != null)
			{
				double num = RcadSystem.Pref.Convert(1.0, LengthUnit, RcadSystem.Pref.Unit.Work);
				// Mass is scaled as a per-length quantity, because the mass-unit factor is divided
				// by the length factor. With millimetre input, centimetre work units and an
				// unchanged mass unit, num is 0.1, so mass per millimetre is multiplied by 10 to
				// give mass per centimetre.
				double num2 = RcadSystem.Pref.Convert(1.0, MassUnit, RcadSystem.Pref.Unit.Mass) / num;
				for (int i = 0; i < BarArr.Length; i++)
				{
					BarArr[i].Diameter *= num;
					// The label is built after the diameter is converted, so it reflects work
					// units.
					BarArr[i].DiameterLabel = CreateDiameterLabel(BarArr[i].Diameter);
					BarArr[i].Mass *= num2;
					BarArr[i].BarHookLen90 *= num;
					BarArr[i].BarHookLen135 *= num;
					BarArr[i].BarHookLen180 *= num;
					BarArr[i].StirrupBendFormerDiam *= num;
					BarArr[i].HookBendFormerDiam *= num;
					BarArr[i].BarBendFormerDiam *= num;
				}
			}
		}

		/// <summary>
		/// The stirrup hook lengths and the stirrup hook bend diameter reuse the bar's own hook
		/// values. Maximum length is set to 12 m in work units and stress to 0. A null record from
		/// the controller saves nothing; after a save, the controller is reloaded.
		/// </summary>
		private void SaveBarRecord(RCAD_DB_Bar BarCharact)
		{
			try
			{
				double num = 1.0;
				// num is 1.0, so the diameter is passed unchanged.
				IRbcrBarNormRecordData iRbcrBarNormRecordData = base.GetBarNormDbCtrl().CreateRecordData(BarCharact.Steel, BarCharact.Diameter * num);
				if (iRbcrBarNormRecordData != null)
				{
					iRbcrBarNormRecordData.DiameterName = BarCharact.DiameterLabel;
					iRbcrBarNormRecordData.DiameterReal = BarCharact.Diameter;
					iRbcrBarNormRecordData.BarBendDiam = BarCharact.BarBendFormerDiam;
					iRbcrBarNormRecordData.BarHookBendDiam = BarCharact.HookBendFormerDiam;
					iRbcrBarNormRecordData.StirrupBendDiam = BarCharact.StirrupBendFormerDiam;
					iRbcrBarNormRecordData.StirrupHookBendDiam = BarCharact.HookBendFormerDiam;
					iRbcrBarNormRecordData.BarHookLength135 = BarCharact.BarHookLen135;
					iRbcrBarNormRecordData.BarHookLength180 = BarCharact.BarHookLen180;
					iRbcrBarNormRecordData.BarHookLength90 = BarCharact.BarHookLen90;
					iRbcrBarNormRecordData.StirrupHookLength135 = BarCharact.BarHookLen135;
					iRbcrBarNormRecordData.StirrupHookLength180 = BarCharact.BarHookLen180;
					iRbcrBarNormRecordData.StirrupHookLength90 = BarCharact.BarHookLen90;
					iRbcrBarNormRecordData.Mass = BarCharact.Mass;
					iRbcrBarNormRecordData.MaxLength = RcadSystem.Pref.Convert(12.0, EUnit.M, RcadSystem.Pref.Unit.Work);
					iRbcrBarNormRecordData.Stress = 0.0;
					base.GetBarNormDbCtrl().SaveRecord(iRbcrBarNormRecordData, 1);
					base.GetBarNormDbCtrl().Reload();
				}
			}
			catch (Exception innerException)
			{
				throw new Exception("RCAD Database error!", innerException);
			}
		}

		/// <summary>
		/// Returns false when the record is absent. Otherwise it returns true only if six bend and
		/// hook fields each agree within 0.001; mass and the stirrup hook lengths are not compared.
		/// </summary>
		private bool IsBarRecordMatching(RCAD_DB_Bar BarCharact)
		{
			try
			{
				if (base.GetBarNormDbCtrl().HaveRecord(BarCharact.Steel, BarCharact.Diameter) != 1)
				{
					return false;
				}
				double num = 0.001;
				IRbcrBarNormRecordData record = base.GetBarNormDbCtrl().GetRecord(BarCharact.Steel, BarCharact.Diameter);
				bool flag = Math.Abs(BarCharact.BarBendFormerDiam - record.BarBendDiam) < num && Math.Abs(BarCharact.BarHookLen135 - record.BarHookLength135) < num && Math.Abs(BarCharact.BarHookLen180 - record.BarHookLength180) < num && Math.Abs(BarCharact.BarHookLen90 - record.BarHookLength90) < num && Math.Abs(BarCharact.HookBendFormerDiam - record.BarHookBendDiam) < num && Math.Abs(BarCharact.StirrupBendFormerDiam - record.StirrupBendDiam) < num;
				return flag;
			}
			catch (Exception innerException)
			{
				throw new Exception("RCAD Database error!", innerException);
			}
		}

		private string CreateDiameterLabel(double dDiameter)
		{
			try
			{
				string text = base.GetBarNormDbCtrl().CreateDiamNameFromDiam(dDiameter);
				// When the controller produces no name, the label falls back to the diameter,
				// prefixed with # under imperial units: 4.0 gives "#4".
				if (text == "")
				{
					text = text + (RcadSystem.Pref.Unit.Imperial ? "#" : "");
					text += dDiameter.ToString();
				}
				return text;
			}
			catch (Exception innerException)
			{
				throw new Exception("RCAD Database error!", innerException);
			}
		}

		public IRbcrBarNormRecordData GetBarRecord(string sSteelName, double dDiam)
		{
			// Returns null when no controller is available.
			if (base.GetBarNormDbCtrl() == null)
			{
				return null;
			}
			IRbcrBarNormRecordData record = base.GetBarNormDbCtrl().GetRecord(sSteelName, dDiam);
			// For this bar database, each hook length on the fetched record (plain and seismic,
			// bar and stirrup) has GetHookCorrection for its angle subtracted, using the record's
			// own steel and diameter.
			if (RcadSystem.Pref.Material.BarDB == "bar_ACI 318-08.xml")
			{
				record.BarHookLength135 -= GetHookCorrection(record.SteelName, record.Diameter, bForStrirrup: false, 135);
				record.BarHookLength135Seis -= GetHookCorrection(record.SteelName, record.Diameter, bForStrirrup: false, 135);
				record.BarHookLength180 -= GetHookCorrection(record.SteelName, record.Diameter, bForStrirrup: false, 180);
				record.BarHookLength180Seis -= GetHookCorrection(record.SteelName, record.Diameter, bForStrirrup: false, 180);
				record.BarHookLength90 -= GetHookCorrection(record.SteelName, record.Diameter, bForStrirrup: false, 90);
				record.BarHookLength90Seis -= GetHookCorrection(record.SteelName, record.Diameter, bForStrirrup: false, 90);
				record.StirrupHookLength135 -= GetHookCorrection(record.SteelName, record.Diameter, bForStrirrup: true, 135);
				record.StirrupHookLength135Seis -= GetHookCorrection(record.SteelName, record.Diameter, bForStrirrup: true, 135);
				record.StirrupHookLength180 -= GetHookCorrection(record.SteelName, record.Diameter, bForStrirrup: true, 180);
				record.StirrupHookLength180Seis -= GetHookCorrection(record.SteelName, record.Diameter, bForStrirrup: true, 180);
				record.StirrupHookLength90 -= GetHookCorrection(record.SteelName, record.Diameter, bForStrirrup: true, 90);
				record.StirrupHookLength90Seis -= GetHookCorrection(record.SteelName, record.Diameter, bForStrirrup: true, 90);
			}
			return base.GetBarNormDbCtrl().GetRecord(sSteelName, dDiam);
		}

		public double GetDiameterFromName(string sDiamName)
		{
			if (base.GetBarNormDbCtrl() == null)
			{
				// 0 signals that no controller is available.
				return 0.0;
			}
			return base.GetBarNormDbCtrl().GetDiamFromDiamName(sDiamName);
		}
	}
}
