/*
 * Results store for the extension, holding one StorageData object. The binary overloads read and
 * write nothing and report success in every mode. The stream overloads hand Storage to the
 * supplied formatter.
 */
using System.IO;
using System.Windows.Forms;
using System.Runtime.Serialization;
using REX.Common;
using ADWS = Autodesk.REX.Common;
using Storage;

namespace Results
{
	internal class ExtensionResults : REX.Common.REXResults
	{
		#region Variables

		internal Extension.RobotExtension RobotExtension
		{
			get { return (Extension.RobotExtension)this.ThisExtension; }
		}
		internal StorageData Storage;

		#endregion

		#region Constructor

		public ExtensionResults(REXExtension Ext) : base(Ext)
		{
			// Version 1 is the only version the OnLoad switch lists.
			this.VersionCurrent = 1;
			this.Storage = new StorageData();
		}

		#endregion

		#region Methods

		protected override void OnSetDefaults(ADWS.REXUnitsSystemType UnitType)
		{
			if (UnitType == ADWS.REXUnitsSystemType.Metric)
				return;
		}

		protected override bool OnSave(ref BinaryWriter bw)
		{
			switch (this.Mode)
			{
				case REX.Common.REXExtensionData.DataMode.ModeProject:
					break;
				case REX.Common.REXExtensionData.DataMode.ModeFile:
					break;
				case REX.Common.REXExtensionData.DataMode.ModeObject:
					break;
			}
			return true;
		}

		protected override bool OnLoad(ref BinaryReader br)
		{
			switch (this.Mode)
			{
				case REX.Common.REXExtensionData.DataMode.ModeProject:
					break;
				case REX.Common.REXExtensionData.DataMode.ModeFile:
					break;
				case REX.Common.REXExtensionData.DataMode.ModeObject:
					break;
			}
			switch (this.VersionLoaded)
			{
				case 1:
					break;
			}
			return true;
		}

		protected override bool OnSave(ref Stream s, ref IFormatter f)
		{
			// A null Storage writes nothing to the stream but still reports success.
			if (this.Storage != null)
			{
				f.Serialize(s, this.Storage);
			}
			return true;
		}

		protected override bool OnLoad(ref Stream s, ref IFormatter f)
		{
			// Replaces Storage outright. If the deserialized object is not a StorageData, the cast
			// throws InvalidCastException.
			this.Storage = (StorageData)f.Deserialize(s);
			return true;
		}
		#endregion
	}
}
