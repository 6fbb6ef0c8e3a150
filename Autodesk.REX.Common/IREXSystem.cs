// Interfaces of the REX engine's services (Autodesk.REX.Common): the system (tools, resources,
// errors), progress, units, preferences and regional settings, as the modules call them.
using System;
using System.Collections.Generic;
using System.Drawing;
using System.Windows.Forms;

namespace Autodesk.REX.Common
{
	/// <summary>
	/// A progress window, or a status-bar progress when connected to external controls.
	/// </summary>
	public interface IREXProgress
	{
		string Header { get; set; }
		string Text { get; set; }
		int Steps { get; set; }
		int Position { get; set; }
		void Show(int Steps);
		void Show(IWin32Window Owner);
		void Show(IWin32Window Owner, int Steps);
		void Step();
		/// <summary>Steps with a new text.</summary>
		void Step(string Text);
		/// <summary>Steps with a new header and text.</summary>
		void Step(string Header, string Text);
		void Hide();
		void ConnectExternal(ToolStripProgressBar Bar, ToolStripLabel HeaderLabel, ToolStripLabel TextLabel);
	}

	/// <summary>
	/// The engine's tools.
	/// </summary>
	public interface IREXSystemTools
	{
		IREXProgress Progress { get; }
		/// <summary>The same progress as Progress (the name most modules use).</summary>
		IREXProgress Prograss { get; }
		IREXProgress ProgressTask { get; }
	}

	/// <summary>
	/// The engine's own resources: texts and icons.
	/// </summary>
	public interface IREXSystemResources
	{
		string Text(string Name);
		Icon EngineIcon();
		Icon EngineIcon(string Name);
	}

	public delegate void REXErrorsEventHandler(object sender, REXErrorsEventArgs e);

	/// <summary>
	/// One error of the list.
	/// </summary>
	public class REXError
	{
		public string Name;
		public string Message;
		public object Data;
		public REXErrorLevel Level;
		public REXErrorContext Context;
	}

	/// <summary>
	/// The errors that an extension has reported in the current stage.
	/// </summary>
	public interface IREXSystemErrors
	{
		event REXErrorsEventHandler ErrorsEventHandler;
		REXErrorContext Context { get; set; }
		bool Is { get; }
		int Count { get; }
		List<REXError> Items { get; }
		void AddError(string Name, string Message);
		void AddError(string Name, string Message, object Data);
		void AddError(string Name, string Message, object Data, REXErrorLevel Level);
		void Clear();
		void Close();
		bool Show(bool CanClose, IWin32Window Owner);
	}

	/// <summary>
	/// The error list with its way of showing a single error.
	/// </summary>
	public interface IREXSystemErrors2 : IREXSystemErrors
	{
		/// <summary>Whether a single error is shown in a message box instead of the list.</summary>
		bool OneErrorAsMessageBox { get; set; }
	}

	/// <summary>
	/// The error list as the BIM-host exchange (016) asks the engine for it.
	/// </summary>
	public interface IREXSystemErrors3 : IREXSystemErrors2
	{
	}

	/// <summary>
	/// The engine system that LoadEngine puts in Context.Engine.System.
	/// </summary>
	public interface IREXSystem
	{
		IREXSystemTools Tools { get; }
		IREXSystemResources Resources { get; }
		IREXSystemErrors Errors { get; }
		/// <summary>Licence level of the installation.</summary>
		REXLevel Level { get; }
	}

	public delegate void REXUnitsCategorySettingsHandler(object sender, ref REXUnitsCategorySettingsEventArgs e);

	/// <summary>
	/// Settings of one unit category, which a host handler may replace with the host's own.
	/// </summary>
	public class REXUnitsCategorySettingsEventArgs : EventArgs
	{
		public string Name;
		public object ExternalUnitId;
		public double Precision;
		/// <summary>Whether values of the category are shown in engineering (exponential) form.</summary>
		public bool Exponential;
		public REXUnitsDisplayTypes DisplayType;
		public Dictionary<string, object> Data = new Dictionary<string, object>();

		public REXUnitsCategorySettingsEventArgs()
		{
		}

		public REXUnitsCategorySettingsEventArgs(string Name, object ExternalUnitId, double Precision)
		{
			this.Name = Name;
			this.ExternalUnitId = ExternalUnitId;
			this.Precision = Precision;
		}
	}

	/// <summary>
	/// The engine's units: conversions between base units (SI), display units and the units of an
	/// interface (a host API or the user interface).
	/// </summary>
	public interface IREXUnits
	{
		REXUnitsSystemType UnitsSystem { get; set; }
		event REXUnitsCategorySettingsHandler CategoryEventHandler;
		void SetCategories(REXInterfaceType Type);
		string FormatDisplayValue(string UnitName, double Value);
		string FormatDisplayValue(string UnitName, double Value, double Power);
		double Display(double BaseValue, string UnitName);
		double Display(double BaseValue, string UnitName, double Power);
		double Base(double DisplayValue, string UnitName);
		double Base(double DisplayValue, string UnitName, double Power);
		double Interface(double BaseValue, string UnitName, REXInterfaceType InterfaceType);
		double Interface(double BaseValue, string UnitName, double Power, REXInterfaceType InterfaceType);
		double Interface(double BaseValue, string UnitName, string InterfaceName);
		double Interface(double BaseValue, string UnitName, double Power, string InterfaceName);
		double Base(double InterfaceValue, string UnitName, REXInterfaceType InterfaceType);
		double Base(double InterfaceValue, string UnitName, double Power, REXInterfaceType InterfaceType);
		double Base(double InterfaceValue, string UnitName, string InterfaceName);
		double Base(double InterfaceValue, string UnitName, double Power, string InterfaceName);
		double Calculate(double Value, double Power, string CategoryName, string FromDefinition, string ToDefinition);
		double CalculateFromBase(double Value, double Power, string ToDefinition);
		double CalculateToBase(double Value, double Power, string FromDefinition);
		string DisplayName(string UnitName);
		string DisplayName(string UnitName, double Power);
		string BaseName(string UnitName);
		REXUnitsDisplayTypes DisplayType(string UnitName);
		bool Exponential(string UnitName);
		/// <summary>Rounding increment of displayed values of a category.</summary>
		double Precision(string UnitName);
		double Precision(string UnitName, double Power);
		/// <summary>Decimal separator of displayed values.</summary>
		string DecimalSeparatorDisplay { get; }
	}

	/// <summary>
	/// The engine's units with the names of display units and their units system.
	/// </summary>
	public interface IREXUnits2 : IREXUnits
	{
		string DisplayName(string UnitName, bool ForceReturn);
		string DisplayName(string UnitName, double Power, bool ForceReturn);
		REXUnitsSystemType DisplayUnitSystem(string UnitName);
	}

	/// <summary>
	/// How values of a unit category are shown.
	/// </summary>
	public enum REXUnitsDisplayTypes
	{
		Decimal = 0,
		Fraction,
		Integer,
		DT_INTEGER = Integer,
		Textual,
		DT_BOOLEAN,
		DT_TIME,
		REX_CUSTOM,
	}

	/// <summary>
	/// The engine's preferences.
	/// </summary>
	public interface IREXPreferences
	{
		/// <summary>The engine's units.</summary>
		IREXUnits Units();
	}

	public interface IREXPreferences2 : IREXPreferences
	{
		IREXRegionalSettings2 RegionalSettings { get; }
	}

	/// <summary>
	/// The engine's manager of extensions, as an extension holds it.
	/// </summary>
	public interface IREXManager
	{
	}
}
