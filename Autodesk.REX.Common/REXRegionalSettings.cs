// Regional settings of the REX engine (Autodesk.REX.Common): the selected region and its catalogues
// of databases (sections, connections, rebars ...).
using System;
using System.Collections.Generic;
using System.Drawing;
using System.IO;
using System.Windows.Forms;

namespace Autodesk.REX.Common
{
	/// <summary>
	/// A database of a catalogue (a file), for one region or for all ("").
	/// </summary>
	public class REXDatabase
	{
		public string Name = "";
		public string Region = "";
		public string FullPath = "";
		/// <summary>The database of another kind that goes with this one (e.g. basic bar shapes).</summary>
		public REXDatabase Related;
	}

	public class REXDatabases : List<REXDatabase>
	{
		public REXDatabase GetByNameOne(string Name)
		{
			return Find(d => string.Equals(d.Name, Name, StringComparison.OrdinalIgnoreCase));
		}

		/// <summary>
		/// The database of the region, or one for all regions, or else the first one.
		/// </summary>
		public REXDatabase GetSelectedByRegionOne(REXRegional Regional)
		{
			string region = Regional == null ? "" : Regional.Name;
			REXDatabase found = Find(d => string.Equals(d.Region, region, StringComparison.OrdinalIgnoreCase));
			if (found == null)
				found = Find(d => d.Region == "");
			return found ?? (Count > 0 ? this[0] : null);
		}
	}

	public class REXCatalogue
	{
		public REXCatalogues.KnownNames Name;
		public REXDatabases Databases = new REXDatabases();
	}

	/// <summary>
	/// The catalogues known to the engine. A catalogue's databases are the files of its folder
	/// (Folder/&lt;name&gt;/*) and of its region folders (Folder/&lt;name&gt;/&lt;region&gt;/*).
	/// </summary>
	public class REXCatalogues
	{
		public enum KnownNames
		{
			SteelSections = 0,
			SteelConnection,
			SteelConnections = SteelConnection,
			SteelGeneral,
			REBARS,
			HolesParametricSection,
			NonParsBoltedConnection,
			TransomConnectionSystem,
		}

		private readonly Dictionary<KnownNames, REXCatalogue> catalogues = new Dictionary<KnownNames, REXCatalogue>();
		private readonly string folder;

		public REXCatalogues()
			: this(null)
		{
		}

		public REXCatalogues(string Folder)
		{
			folder = Folder;
		}

		public REXCatalogue GetOne(KnownNames Name)
		{
			REXCatalogue catalogue;
			if (!catalogues.TryGetValue(Name, out catalogue))
			{
				catalogue = new REXCatalogue { Name = Name };
				Load(catalogue);
				catalogues[Name] = catalogue;
			}
			return catalogue;
		}

		private void Load(REXCatalogue Catalogue)
		{
			if (string.IsNullOrEmpty(folder))
				return;
			string path = Path.Combine(folder, Catalogue.Name.ToString());
			if (!Directory.Exists(path))
				return;
			foreach (string file in Directory.GetFiles(path))
				Catalogue.Databases.Add(new REXDatabase { Name = Path.GetFileNameWithoutExtension(file), FullPath = file });
			foreach (string regionFolder in Directory.GetDirectories(path))
			{
				foreach (string file in Directory.GetFiles(regionFolder))
					Catalogue.Databases.Add(new REXDatabase { Name = Path.GetFileNameWithoutExtension(file), Region = Path.GetFileName(regionFolder), FullPath = file });
			}
		}
	}

	/// <summary>
	/// A region (its name, e.g. "Europe", and its default material).
	/// </summary>
	public class REXRegional
	{
		public string Name = "";
		public bool WasChanged;
		public REXRegionalMaterial Material = new REXRegionalMaterial();

		public REXRegionalMaterial GetMaterial()
		{
			return Material;
		}
	}

	public class REXRegionalMaterial
	{
		public string Name = "";

		public string GetName()
		{
			return Name;
		}
	}

	public class REXRegionalSettingsFormEventArgs : EventArgs
	{
		public REXRegionalSettingsFormEventArgs(DialogResult DialogResult)
		{
			this.DialogResult = DialogResult;
		}

		public DialogResult DialogResult { get; private set; }
	}

	public delegate void REXRegionalSettingsFormEventHandler(object sender, REXRegionalSettingsFormEventArgs e);

	/// <summary>
	/// The dialog that picks the region.
	/// </summary>
	public interface IREXRegionalSettingsForm
	{
		event REXRegionalSettingsFormEventHandler Event;
		DialogResult ShowDialog(IWin32Window Owner);
	}

	public interface IREXRegionalSettings
	{
		REXRegional Selected { get; }
		REXCatalogues Catalogues { get; }
		/// <summary>A new, separate settings object of the same kind.</summary>
		IREXRegionalSettings NewInstance { get; }
		void Load(ref string Data);
		void Save(ref string Data);
	}

	public interface IREXRegionalSettings2 : IREXRegionalSettings
	{
		IREXRegionalSettingsForm Form { get; }
		object GetData(string Name);
	}
}
