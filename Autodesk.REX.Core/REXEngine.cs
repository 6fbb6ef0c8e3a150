// The REX engine's implementation (Autodesk.REX.Core): the services that REXEnvironment.LoadEngine
// puts into a run context.
using System;
using System.Collections.Generic;
using System.Drawing;
using System.IO;
using System.Windows.Forms;
using Autodesk.REX.Common;

namespace Autodesk.REX.Core
{
	/// <summary>
	/// One loaded engine: system, units and preferences.
	/// </summary>
	public class REXEngine
	{
		/// <summary>
		/// Units is created before Preferences because the preferences keep the units object they
		/// are handed, so REXEngine.Units and Preferences.Units() return the same instance. System
		/// gets the environment so its resources can find the Resources folder for icons.
		/// </summary>
		public REXEngine(REXEnvironment Environment)
		{
			Units = new REXEngineUnits();
			System = new REXEngineSystem(Environment);
			Preferences = new REXEnginePreferences(Units);
		}

		public REXEngineSystem System { get; private set; }
		public REXEngineUnits Units { get; private set; }
		public REXEnginePreferences Preferences { get; private set; }
	}

	/// <summary>
	/// The licence source of the installation. None is present here: it grants nothing, so the
	/// level is always the lowest one and what the modules do at that level stays in force.
	/// </summary>
	public static class REXLicenceSource
	{
		public static REXLevel Level
		{
			get { return REXLevel.Lower; }
		}
	}

	/// <summary>
	/// Each of tools, resources and errors is created once per engine, and the same instance is
	/// returned on every read. Errors added through Errors therefore build up across all callers
	/// until Clear is called. Level is whatever REXLicenceSource reports.
	/// </summary>
	public class REXEngineSystem : IREXSystem
	{
		private readonly REXEngineTools tools = new REXEngineTools();
		private readonly REXEngineResources resources;
		private readonly REXEngineErrors errors = new REXEngineErrors();

		public REXEngineSystem(REXEnvironment Environment)
		{
			resources = new REXEngineResources(Environment);
		}

		public IREXSystemTools Tools { get { return tools; } }
		public IREXSystemResources Resources { get { return resources; } }
		public IREXSystemErrors Errors { get { return errors; } }
		public REXLevel Level { get { return REXLicenceSource.Level; } }
	}

	public class REXEngineTools : IREXSystemTools
	{
		/// <summary>
		/// There are two separate progress objects: one for the whole run and one for a sub-task,
		/// so showing or hiding the task's progress does not reset the main one. Progress and
		/// Prograss return the same object.
		/// </summary>
		private readonly REXProgress progress = new REXProgress();
		private readonly REXProgress progressTask = new REXProgress();

		public IREXProgress Progress { get { return progress; } }
		public IREXProgress Prograss { get { return progress; } }
		public IREXProgress ProgressTask { get { return progressTask; } }
	}

	/// <summary>
	/// Engine texts (English) and icons (from the Resources folder, NAME.ico).
	/// </summary>
	public class REXEngineResources : IREXSystemResources
	{
		/// <summary>
		/// This is the lookup table for Text. Any name not listed here is returned by Text as it
		/// stands.
		/// </summary>
		private static readonly Dictionary<string, string> texts = new Dictionary<string, string>
		{
			{ "REXInitialization", "Initialization" },
			{ "REXParametersBinding", "Binding parameters" },
			{ "Errors", "Errors" },
			{ "Warnings", "Warnings" },
		};
		private readonly REXEnvironment environment;

		public REXEngineResources(REXEnvironment Environment)
		{
			environment = Environment;
		}

		/// <summary>
		/// A listed name gives its English text and any other name comes back unchanged. For
		/// example, "REXInitialization" gives "Initialization" and "Foo" gives "Foo"; a null name
		/// gives an empty string.
		/// </summary>
		public string Text(string Name)
		{
			string text;
			if (Name != null && texts.TryGetValue(Name, out text))
				return text;
			return Name ?? "";
		}

		public Icon EngineIcon()
		{
			return EngineIcon("REX");
		}

		/// <summary>
		/// A relative name is looked up in the environment's Resources folder, and ".ico" is added
		/// unless the name already ends with it. For example, "REX" becomes REX.ico in that folder,
		/// while a rooted path is used as it is. A missing file, a bad path or an unreadable icon
		/// all end in null rather than an exception, so callers must expect null.
		/// </summary>
		public Icon EngineIcon(string Name)
		{
			if (string.IsNullOrEmpty(Name))
				return null;
			try
			{
				string file = Name;
				if (!Path.IsPathRooted(file))
					file = Path.Combine(environment.GetPath(REXEnvironment.PathType.Resources), Name);
				if (!file.EndsWith(".ico", StringComparison.OrdinalIgnoreCase))
					file += ".ico";
				if (File.Exists(file))
					return new Icon(file);
			}
			catch (Exception)
			{
			}
			return null;
		}
	}

	/// <summary>
	/// The error list, shown in a dialog on request.
	/// </summary>
	public class REXEngineErrors : IREXSystemErrors3
	{
		/// <summary>
		/// While this is true, a list holding exactly one error is shown in a message box instead
		/// of the list dialog.
		/// </summary>
		public bool OneErrorAsMessageBox { get; set; } = true;

		/// <summary>
		/// Errors are kept in the order they were added. Items returns this same list, so changes
		/// made through it change what Show displays.
		/// </summary>
		private readonly List<REXError> items = new List<REXError>();

		public event REXErrorsEventHandler ErrorsEventHandler;

		public REXErrorContext Context { get; set; }
		public bool Is { get { return items.Count > 0; } }
		public int Count { get { return items.Count; } }
		public List<REXError> Items { get { return items; } }

		public void AddError(string Name, string Message)
		{
			AddError(Name, Message, null, REXErrorLevel.Error);
		}

		public void AddError(string Name, string Message, object Data)
		{
			AddError(Name, Message, Data, REXErrorLevel.Error);
		}

		/// <summary>
		/// Each error takes the Context set at the moment it is added. Assigning a new Context
		/// afterwards does not retag errors already stored.
		/// </summary>
		public void AddError(string Name, string Message, object Data, REXErrorLevel Level)
		{
			items.Add(new REXError { Name = Name, Message = Message, Data = Data, Level = Level, Context = Context });
		}

		public void Clear()
		{
			items.Clear();
		}

		public void Close()
		{
		}

		/// <summary>
		/// Lists the errors; selecting one raises ErrorsEventHandler. Returns true when the dialog
		/// closes with OK.
		/// </summary>
		public bool Show(bool CanClose, IWin32Window Owner)
		{
			// An empty list shows nothing and counts as accepted.
			if (items.Count == 0)
				return true;
			// For a single error, the icon is Error for levels at or above Error, Warning for
			// Warning, and Information for anything lower. The handler is raised once, with that
			// error, after the box closes. The result is true whatever the user does.
			if (items.Count == 1 && OneErrorAsMessageBox)
			{
				REXError error = items[0];
				MessageBoxIcon icon = error.Level >= REXErrorLevel.Error ? MessageBoxIcon.Error : (error.Level == REXErrorLevel.Warning ? MessageBoxIcon.Warning : MessageBoxIcon.Information);
				MessageBox.Show(Owner != null && Control.FromHandle(Owner.Handle) != null ? Owner : null, error.Message ?? "", "Errors", MessageBoxButtons.OK, icon); // a window of no form here (the host's) owns no box
				if (ErrorsEventHandler != null)
					ErrorsEventHandler(this, new REXErrorsEventArgs(error));
				return true;
			}
			// Each row's Tag holds its REXError, so the selection handler can pass the exact error
			// object on to ErrorsEventHandler.
			using (Form form = new Form())
			{
				form.Text = "Errors";
				form.StartPosition = FormStartPosition.CenterParent;
				form.Size = new Size(520, 320);
				ListView list = new ListView { Dock = DockStyle.Fill, View = View.Details, FullRowSelect = true };
				list.Columns.Add("Level", 90);
				list.Columns.Add("Message", 400);
				foreach (REXError error in items)
				{
					ListViewItem item = new ListViewItem(new string[] { error.Level.ToString(), error.Message ?? "" });
					item.Tag = error;
					list.Items.Add(item);
				}
				list.SelectedIndexChanged += delegate
				{
					if (list.SelectedItems.Count == 1 && ErrorsEventHandler != null)
						ErrorsEventHandler(this, new REXErrorsEventArgs((REXError)list.SelectedItems[0].Tag));
				};
				// When CanClose is false, OK is disabled. The dialog can then only be closed from
				// its title bar, which returns Cancel, so Show returns false.
				Button ok = new Button { Text = "OK", Dock = DockStyle.Bottom, DialogResult = DialogResult.OK, Enabled = CanClose };
				form.Controls.Add(list);
				form.Controls.Add(ok);
				form.AcceptButton = ok;
				return form.ShowDialog(Owner) == DialogResult.OK;
			}
		}
	}

	/// <summary>
	/// A progress window, or progress on external status-bar controls once connected.
	/// </summary>
	public class REXProgress : IREXProgress
	{
		/// <summary>
		/// The window controls exist only while this object's own window is open. The ext fields
		/// are set by ConnectExternal. The header and text fields never hold null, because every
		/// setter replaces null with an empty string.
		/// </summary>
		private Form form;
		private ProgressBar bar;
		private Label headerLabel, textLabel;
		private ToolStripProgressBar extBar;
		private ToolStripLabel extHeader, extText;
		private string header = "", text = "";
		private int steps, position;

		public string Header
		{
			get { return header; }
			set { header = value ?? ""; Update(); }
		}

		public string Text
		{
			get { return text; }
			set { text = value ?? ""; Update(); }
		}

		public int Steps
		{
			get { return steps; }
			// Steps is clamped to zero or more, and Position is pulled back inside the new range.
			// For example, with Position 8, setting Steps to 5 leaves Position at 5.
			set { steps = Math.Max(0, value); position = Math.Min(position, steps); Update(); }
		}

		public int Position
		{
			get { return position; }
			// Position is clamped to the range 0 to Steps. With Steps 10, setting 15 gives 10 and
			// setting -3 gives 0.
			set { position = Math.Max(0, Math.Min(value, steps)); Update(); }
		}

		public void Show(int Steps)
		{
			Show(null, Steps);
		}

		public void Show(IWin32Window Owner)
		{
			Show(Owner, steps);
		}

		/// <summary>
		/// Every call sets the step count and resets Position to 0. A window is created only when
		/// no external bar is connected, no window is open and the process is interactive. If
		/// showing it throws, the window is dropped and progress carries on without one. A later
		/// Show reuses an open window.
		/// </summary>
		public void Show(IWin32Window Owner, int Steps)
		{
			steps = Math.Max(0, Steps);
			position = 0;
			if (extBar == null && form == null && Environment.UserInteractive)
			{
				form = new Form { FormBorderStyle = FormBorderStyle.FixedDialog, ControlBox = false, ShowInTaskbar = false, StartPosition = FormStartPosition.CenterScreen, Size = new Size(400, 130) };
				headerLabel = new Label { Dock = DockStyle.Top, Height = 24 };
				textLabel = new Label { Dock = DockStyle.Top, Height = 24 };
				bar = new ProgressBar { Dock = DockStyle.Bottom, Height = 24 };
				form.Controls.Add(bar);
				form.Controls.Add(textLabel);
				form.Controls.Add(headerLabel);
				try
				{
					if (Owner != null) form.Show(Owner); else form.Show();
				}
				catch (Exception)
				{
					form = null;
				}
			}
			Update();
		}

		public void Step()
		{
			// Step stops at Steps: with Steps 3, four calls leave Position at 3.
			if (position < steps)
				position++;
			Update();
		}

		public void Step(string Text)
		{
			// The field is set directly rather than through the property, so the display is
			// updated only once, inside Step.
			text = Text ?? "";
			Step();
		}

		public void Step(string Header, string Text)
		{
			header = Header ?? "";
			text = Text ?? "";
			Step();
		}

		/// <summary>
		/// Hide closes and disposes this object's own window. A connected bar is set back to its
		/// minimum, but its labels keep their last texts.
		/// </summary>
		public void Hide()
		{
			if (form != null)
			{
				form.Close();
				form.Dispose();
				form = null;
			}
			if (extBar != null)
				extBar.Value = extBar.Minimum;
			steps = position = 0;
		}

		/// <summary>
		/// Once a bar is connected, Show no longer opens a window of its own. A window that is
		/// already open stays, and Update refreshes both it and the external controls. The labels
		/// may be null, and they are then skipped.
		/// </summary>
		public void ConnectExternal(ToolStripProgressBar Bar, ToolStripLabel HeaderLabel, ToolStripLabel TextLabel)
		{
			extBar = Bar;
			extHeader = HeaderLabel;
			extText = TextLabel;
		}

		/// <summary>
		/// Maximum is kept at 1 or more, and Value is capped at it, because a ProgressBar rejects a
		/// Value outside Minimum..Maximum. With Steps 0 the bar shows Maximum 1 and Value 0.
		/// Refresh repaints at once so progress shows even while the caller's work holds the UI
		/// thread.
		/// </summary>
		private void Update()
		{
			if (form != null)
			{
				headerLabel.Text = header;
				textLabel.Text = text;
				bar.Maximum = Math.Max(1, steps);
				bar.Value = Math.Min(position, bar.Maximum);
				form.Refresh();
			}
			if (extBar != null)
			{
				extBar.Maximum = Math.Max(1, steps);
				extBar.Value = Math.Min(position, extBar.Maximum);
				if (extHeader != null) extHeader.Text = header;
				if (extText != null) extText.Text = text;
			}
		}
	}

	/// <summary>
	/// Holds the units object it was given, the same instance the engine exposes, and owns one
	/// regional settings object.
	/// </summary>
	public class REXEnginePreferences : IREXPreferences2
	{
		private readonly IREXUnits units;
		private readonly REXEngineRegionalSettings regionalSettings = new REXEngineRegionalSettings();

		public REXEnginePreferences(IREXUnits Units)
		{
			units = Units;
		}

		public IREXUnits Units()
		{
			return units;
		}

		public IREXRegionalSettings2 RegionalSettings { get { return regionalSettings; } }
	}

	/// <summary>
	/// The selected region, saved and loaded as its name, and the dialog that picks it.
	/// </summary>
	public class REXEngineRegionalSettings : IREXRegionalSettings2
	{
		/// <summary>
		/// These regions are offered in the dialog. Selected starts at "Europe".
		/// </summary>
		private static readonly string[] regions = { "Europe", "United States", "United Kingdom", "Canada", "Australia" };
		private readonly REXRegional selected = new REXRegional { Name = "Europe" };
		private readonly REXCatalogues catalogues;
		private readonly REXEngineRegionalSettingsForm form;

		public REXEngineRegionalSettings()
		{
			// The catalogues folder is "Catalogues" under the DATA path of a newly created
			// REXEnvironment.
			catalogues = new REXCatalogues(Path.Combine(new REXEnvironment().GetPath(REXEnvironment.PathType.DATA), "Catalogues"));
			form = new REXEngineRegionalSettingsForm(this);
		}

		public REXRegional Selected { get { return selected; } }
		public REXCatalogues Catalogues { get { return catalogues; } }
		public IREXRegionalSettingsForm Form { get { return form; } }
		public static string[] Regions { get { return regions; } }

		/// <summary>
		/// Null or empty data keeps the current region. Any other string becomes the name as it
		/// stands, without being checked against Regions. WasChanged becomes true only when the new
		/// name differs from the previous one; for example, going from "Europe" to "Canada" sets it
		/// true, and "Europe" to "Europe" sets it false.
		/// </summary>
		public void Load(ref string Data)
		{
			if (!string.IsNullOrEmpty(Data))
			{
				selected.WasChanged = selected.Name != Data;
				selected.Name = Data;
			}
		}

		/// <summary>
		/// Each read builds a fresh object set to "Europe", with its own catalogues and form. It
		/// does not copy this object's selection.
		/// </summary>
		public IREXRegionalSettings NewInstance
		{
			get { return new REXEngineRegionalSettings(); }
		}

		/// <summary>
		/// Writes only the region name, which is the same format Load reads back.
		/// </summary>
		public void Save(ref string Data)
		{
			Data = selected.Name;
		}

		/// <summary>
		/// Only "CommandDescription" yields a value. "CommandImage" and every other name give null.
		/// </summary>
		public object GetData(string Name)
		{
			switch (Name)
			{
				case "CommandDescription":
					return "Regional settings";
				case "CommandImage":
					return null;
			}
			return null;
		}
	}

	public class REXEngineRegionalSettingsForm : IREXRegionalSettingsForm
	{
		private readonly REXEngineRegionalSettings settings;

		public REXEngineRegionalSettingsForm(REXEngineRegionalSettings Settings)
		{
			settings = Settings;
		}

		public event REXRegionalSettingsFormEventHandler Event;

		/// <summary>
		/// The list is preset to the current name; a name that is not in Regions leaves nothing
		/// selected. On OK with a selection, the name passes through settings.Load, so WasChanged
		/// is updated there. Event is raised with the dialog result on every close, whether OK or
		/// not.
		/// </summary>
		public DialogResult ShowDialog(IWin32Window Owner)
		{
			using (Form dialog = new Form())
			{
				dialog.Text = "Regional settings";
				dialog.StartPosition = FormStartPosition.CenterParent;
				dialog.Size = new Size(320, 130);
				ComboBox regions = new ComboBox { Dock = DockStyle.Top, DropDownStyle = ComboBoxStyle.DropDownList };
				regions.Items.AddRange(REXEngineRegionalSettings.Regions);
				regions.SelectedItem = settings.Selected.Name;
				Button ok = new Button { Text = "OK", Dock = DockStyle.Bottom, DialogResult = DialogResult.OK };
				dialog.Controls.Add(regions);
				dialog.Controls.Add(ok);
				dialog.AcceptButton = ok;
				DialogResult result = dialog.ShowDialog(Owner);
				if (result == DialogResult.OK && regions.SelectedItem != null)
				{
					string name = (string)regions.SelectedItem;
					settings.Load(ref name);
				}
				if (Event != null)
					Event(this, new REXRegionalSettingsFormEventArgs(result));
				return result;
			}
		}
	}
}
