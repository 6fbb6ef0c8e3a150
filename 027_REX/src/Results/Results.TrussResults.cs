/*
 * Persisted results holding two doubles, saved at format version 1. OnSave writes PrimaryValue
 * then SecondaryValue, and OnLoad reads them back in that order only when the loaded version is at
 * least 1. Defaults set both to zero for SI and EI units and leave them untouched for any other
 * unit system.
 */
using System.IO;
using Autodesk.REX.Common;
using REX.Common;
using REX.DSteelConnTubeTruss;

namespace Results
{
	internal class TrussResults : REXResults
	{
		public double PrimaryValue;

		public double SecondaryValue;

		public TrussResults(REXExtension Ext)
			: base(Ext)
		{
			VersionCurrent = 1L;
		}

		protected override void OnSetDefaults(Autodesk.REX.Common.REXUnitsSystemType UT)
		{
			if (UT == Autodesk.REX.Common.REXUnitsSystemType.SI)
			{
				PrimaryValue = 0.0;
				SecondaryValue = 0.0;
			}
			else if (UT == Autodesk.REX.Common.REXUnitsSystemType.EI)
			{
				PrimaryValue = 0.0;
				SecondaryValue = 0.0;
			}
		}

		protected override bool OnSave(ref BinaryWriter W)
		{
			W.Write(PrimaryValue);
			W.Write(SecondaryValue);
			return true;
		}

		protected override bool OnLoad(ref BinaryReader R)
		{
			if (VersionLoaded >= 1)
			{
				PrimaryValue = R.ReadDouble();
				SecondaryValue = R.ReadDouble();
			}
			return true;
		}
	}
}
