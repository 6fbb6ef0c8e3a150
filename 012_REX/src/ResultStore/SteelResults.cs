/*
 * Stores two doubles produced by a steel connection run. It persists them through the REXResults
 * save and load hooks, writing both values in a fixed order.
 */
using Autodesk.REX.Common;
using REX.Common;
using System.IO;

namespace ResultStore
{
	internal class SteelResults : REXResults
	{
		public SteelResults(REXExtension Ext) : base(Ext)
		{
			this.VersionCurrent = 1L;
		}

		protected override void OnSetDefaults(REXUnitsSystemType unitsSystem)
		{
			if (unitsSystem == REXUnitsSystemType.SI)
			{
				this.PrimaryResult = 0.0;
				this.SecondaryResult = 0.0;
				return;
			}
			if (unitsSystem == REXUnitsSystemType.US)
			{
				this.PrimaryResult = 0.0;
				this.SecondaryResult = 0.0;
			}
		}

		protected override bool OnSave(ref BinaryWriter writer)
		{
			writer.Write(this.PrimaryResult);
			writer.Write(this.SecondaryResult);
			return true;
		}

		protected override bool OnLoad(ref BinaryReader reader)
		{
			// Streams saved below version 1 carry no results, so both fields are left unchanged.
			if (this.VersionLoaded >= 1L)
			{
				this.PrimaryResult = reader.ReadDouble();
				this.SecondaryResult = reader.ReadDouble();
			}
			return true;
		}

		public double PrimaryResult;

		public double SecondaryResult;
	}
}
