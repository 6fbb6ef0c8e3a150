/*
 * Keeps a name-keyed registry of unit-aware controls and moves numbers between three scales: the
 * value the control shows, what the methods call base values, and interface values, all converted
 * through the extension's Units object. Each registered control is wrapped in a UnitObjectEntry
 * holding its unit name, power, optional display definition and saved values. The Get/Set/Validate
 * methods each have a public name-based and control-based overload that look up the entry and hand
 * it to one private worker. BeforeParamsChange must run before AfterParamsChange: the first saves
 * each control's base value and range, and the second rebuilds the control's units and restores
 * them. The updateControl flag is raised around programmatic writes so text-change events from
 * those writes do not reach subscribers.
 */
using System;
using Autodesk.REX.Common;
using System.Collections.Generic;
using System.Windows.Forms;
using Autodesk.REX.Controls.Common;

namespace REX.Common
{
	public partial class UnitObjectManager : REXExtensionObject
	{
		//VARIABLES & CONSTRUCTORS

		#region VARIABLES & CONSTRUCTORS
		//VARIABLES

		//Events
		private EventHandlerChange ControlUnitObjectErrorEvent = null;
		private EventHandlerChange ControlUnitObjectOkEvent = null;
		private EventHandlerLost ControlUnitObjectLostFocusEvent = null;

		//Generales
		private bool updateControl = false;
		/// <summary>
		/// When false, adding under a name already present is refused. When true, the new entry
		/// overwrites the stored one.
		/// </summary>
		private bool allowReplaceObject = false;

		//Variables de estado
		private REXInterfaceType contextWork;
		/// <summary>
		/// Used in place of contextWork for interface conversions only when contextWork is
		/// REXInterfaceType.Other. The string-based constructor sets up exactly that pairing.
		/// </summary>
		private string contextWorkName;
		/// <summary>
		/// Keyed by the registration name, which is the control's unique name unless a caller
		/// passes another. Lookups by control scan values by unique name instead of using this key.
		/// </summary>
		private Dictionary<string, UnitObjectEntry> unitObjects;

		#region CONTEXT WORK
		/// <summary>
		/// Per-control state. Power2 and UnitName drive every base/display conversion, DataBase,
		/// ComplexDataBase and the two range fields hold the snapshot taken by BeforeParamsChange,
		/// and Display, when it has a UnitDefinition, overrides UnitName for base/display
		/// conversions.
		/// </summary>
		private class UnitObjectEntry
		{
			/// <summary>
			/// Unit power passed to every conversion, e.g. 2 for an area unit written as "UC_MM 2"
			/// in a control's Tag.
			/// </summary>
			public int Power2;
			public IUnitObject UnitObject;
			/// <summary>
			/// Starts as an empty list, so restoring a complex control before any snapshot writes
			/// an empty value list.
			/// </summary>
			public List<double> ComplexDataBase = new List<double>();
			public double DataBase;
			public double RangeMinBase;
			public double RangeMaxBase;
			public DisplayDefinition Display;
			public string UnitName;

			private UserValidation userValidationFunction;
			private UserValidationComplex userValidationComplexFunction;
			/// <summary>
			/// Adding combines handlers into one multicast delegate, while SetValidation below
			/// replaces whatever was combined.
			/// </summary>
			public event UserValidation Validation
			{
				add { userValidationFunction = (UserValidation)System.Delegate.Combine(userValidationFunction, value); }
				remove { userValidationFunction = (UserValidation)System.Delegate.Remove(userValidationFunction, value); }
			}
			public event UserValidationComplex ValidationComplex
			{
				add { userValidationComplexFunction = (UserValidationComplex)System.Delegate.Combine(userValidationComplexFunction, value); }
				remove { userValidationComplexFunction = (UserValidationComplex)System.Delegate.Remove(userValidationComplexFunction, value); }
			}
			public void SetValidation(UserValidation function) { userValidationFunction = function; }
			public void SetValidationComplex(UserValidationComplex function) { userValidationComplexFunction = function; }
			/// <summary>
			/// With no validator set, every value passes. With several combined handlers, a
			/// multicast delegate returns only the last handler's result.
			/// </summary>
			public bool Validate(double Value) { return (userValidationFunction == null) || userValidationFunction(Value, UnitObject); }
			public bool ValidateComplex(List<double> Value) { return (userValidationComplexFunction == null) || userValidationComplexFunction(Value, UnitObject); }
		}
		#endregion

		//CONSTRUCTORES
		#region CONSTRUCTORES
		public UnitObjectManager(REXExtension extension)
			: base(extension)
		{
			// Takes the working context from the hosting product's type and keeps the default name
			// "Common", which is unused unless that type is Other.
			contextWork = extension.Context.Product.Type;
			contextWorkName = "Common";
			unitObjects = new Dictionary<string, UnitObjectEntry>();
		}
		public UnitObjectManager(REXExtension extension, REXInterfaceType contextWork)
			: base(extension)
		{
			this.contextWork = contextWork;
			contextWorkName = "Common";
			unitObjects = new Dictionary<string, UnitObjectEntry>();
		}
		public UnitObjectManager(REXExtension extension, string contextWorkName)
			: base(extension)
		{
			// Forcing Other makes every interface conversion use the supplied context name instead
			// of a product type.
			contextWork = REXInterfaceType.Other;
			this.contextWorkName = contextWorkName;
			unitObjects = new Dictionary<string, UnitObjectEntry>();
		}
		#endregion
		#endregion

		//EVENTOS
		#region EVENTOS
		public event EventHandlerChange ControlUnitObjectError
		{
			add { ControlUnitObjectErrorEvent += value; }
			remove { ControlUnitObjectErrorEvent -= value; }
		}
		public event EventHandlerChange ControlUnitObjectOk
		{
			add { ControlUnitObjectOkEvent += value; }
			remove { ControlUnitObjectOkEvent -= value; }
		}
		public event EventHandlerLost ControlUnitObjectLostFocus
		{
			add { ControlUnitObjectLostFocusEvent += value; }
			remove { ControlUnitObjectLostFocusEvent -= value; }
		}
		#endregion

		//PROPIEDADES
		#region PROPIEDADES

		#region FUNCIONES
		public void Clear()
		{
			// Drops all entries and resets the suppression flag. Entries must be added again
			// before any name or control lookup succeeds.
			updateControl = false;
			unitObjects.Clear();
		}

		public int Count { get { return unitObjects.Count; } }

		public bool AllowReplaceObject
		{
			get { return allowReplaceObject; }
			set { allowReplaceObject = value; }
		}

		/// <summary>
		/// Collects every control whose state is anything but Ok, so Undefined controls are
		/// included. Returns an empty list when all are Ok or none are registered.
		/// </summary>
		public List<IUnitObject> GetObjectsOfNotOkState()
		{
			List<IUnitObject> unitObjects = new List<IUnitObject>();
			foreach (UnitObjectEntry unitObject in this.unitObjects.Values)
			{
				if (unitObject.UnitObject.GetState() != EControlState.Ok)
				{
					unitObjects.Add(unitObject.UnitObject);
				}
			}
			return unitObjects;
		}
		#endregion

		#endregion

		//REFERENCIA
		#region REFERENCIA
		#region CREATE & ADD CONTROL

		public void CreateGroupControl(UserControl myUserControl)
		{
			CreateGroupControl(myUserControl.Controls);
		}

		/// <summary>
		/// Walks the control tree depth first and registers every IUnitObject found under its
		/// unique name. Children of a unit control are searched too, and duplicate names are
		/// skipped unless replacement is allowed.
		/// </summary>
		public void CreateGroupControl(Control.ControlCollection controls)
		{
			IUnitObject myUnitObject;
			foreach (Control myControl in controls)
			{
				myUnitObject = myControl as IUnitObject;
				if (myUnitObject != null)
				{
					AddUnitObject(myUnitObject);
				}
				if (myControl.Controls.Count > 0)
				{
					CreateGroupControl(myControl.Controls);
				}
			}
		}

		public bool AddUnitObject(IUnitObject myUnitObject)
		{
			return AddUnitObject(myUnitObject, myUnitObject.GetUniqueName());
		}

		public bool AddDisplayUnitObject(IUnitObject myUnitObject, DisplayDefinition displayUnitDef)
		{
			return AddDisplayUnitObject(myUnitObject, myUnitObject.GetUniqueName(), displayUnitDef);
		}

		/// <summary>
		/// Reads unit name and power from the control's Tag. For example, Tag "UC_MM 2" gives
		/// "UC_MM" with power 2, and a null Tag gives an empty name with power 1.
		/// </summary>
		public bool AddUnitObject(IUnitObject myUnitObject, string nameUnitObject)
		{
			int power = 1;
			string unitDefinition = "";
			GetUnitType(myUnitObject.Tag, out unitDefinition, out power);
			return AddUnitObject(myUnitObject, nameUnitObject, unitDefinition, power);
		}
		public bool AddDisplayUnitObject(IUnitObject myUnitObject, string nameUnitObject, DisplayDefinition displayUnitDef)
		{
			int power = 1;
			string unitDefinition = "";
			GetUnitType(myUnitObject.Tag, out unitDefinition, out power);
			return AddDisplayUnitObject(myUnitObject, nameUnitObject, unitDefinition, power, displayUnitDef);
		}

		/// <summary>
		/// Unit type is turned into its registered unit name before the shared private path runs.
		/// </summary>
		public bool AddUnitObject(IUnitObject myUnitObject, REXUnits.EnumUnits UnitType, int power)
		{
			string unitName = REXUnits.GetUnitName(UnitType);
			return AddUnitObject(myUnitObject, myUnitObject.GetUniqueName(), unitName, power);
		}
		public bool AddDisplayUnitObject(IUnitObject myUnitObject, REXUnits.EnumUnits UnitType, int power, DisplayDefinition displayUnitDef)
		{
			string unitName = REXUnits.GetUnitName(UnitType);
			return AddDisplayUnitObject(myUnitObject, myUnitObject.GetUniqueName(), unitName, power, displayUnitDef);
		}

		public bool AddUnitObject(IUnitObject myUnitObject, string nameUnitObject, REXUnits.EnumUnits UnitType, int power)
		{
			string unitName = REXUnits.GetUnitName(UnitType);
			return AddUnitObject(myUnitObject, nameUnitObject, unitName, power);
		}
		public bool AddDisplayUnitObject(IUnitObject myUnitObject, string nameUnitObject, REXUnits.EnumUnits UnitType, int power, DisplayDefinition displayUnitDef)
		{
			string unitName = REXUnits.GetUnitName(UnitType);
			return AddDisplayUnitObject(myUnitObject, nameUnitObject, unitName, power, displayUnitDef);
		}

		/// <summary>
		/// A null display definition makes the entry use its unit name and power for all
		/// base/display conversion.
		/// </summary>
		private bool AddUnitObject(IUnitObject myUnitObject, string nameUnitObject, string unitDefinition, int power)
		{
			DisplayDefinition displayUnitDef = null;
			return AddDisplayUnitObject(myUnitObject, nameUnitObject, unitDefinition, power, displayUnitDef);
		}
		/// <summary>
		/// Common end point of every add overload. It builds the entry, wires the control's text,
		/// focus and enabled events to this manager, configures the control's format, and stores
		/// the entry. A null control returns false with nothing stored.
		/// </summary>
		private bool AddDisplayUnitObject(IUnitObject myUnitObject, string nameUnitObject, string unitDefinition, int power, DisplayDefinition displayUnitDef)
		{
			if (myUnitObject != null)
			{
				// Checked before any handler is attached, so a refused duplicate leaves the
				// control untouched.
				if (!allowReplaceObject && unitObjects.ContainsKey(nameUnitObject))
				{
					return false;
				}

				UnitObjectEntry unitObjectAux = new UnitObjectEntry();

				// Lambdas forward to the private handlers, which read the control from the sender
				// argument rather than from this closure.
				myUnitObject.AddTextChangedHandler((object o, EventArgs e) => myUnitObject_TextChanged(o, e));
				myUnitObject.AddLostFocusHandler((object o, EventArgs e) => myUnitObject_LostFocus(o, e));
				myUnitObject.AddEnabledChangedHandler((object o, EventArgs e) => myUnitObject_EnabledChanged(o, e));

				unitObjectAux.UnitObject = myUnitObject;
				unitObjectAux.Power2 = power;
				unitObjectAux.UnitName = unitDefinition;
				unitObjectAux.Display = displayUnitDef;

				// With a definition, the control is formatted from it directly. Otherwise a
				// definition is built from the unit name and power but is not kept in the entry.
				if (displayUnitDef != null)
				{
					// The caller's definition object is changed in place and stays shared with the
					// entry, so its Power always matches the entry's power after this call.
					displayUnitDef.Power = power;
					SetDisplayUnits(myUnitObject, displayUnitDef);
				}
				else
				{
					SetUnits(myUnitObject, unitDefinition, power);
				}

				// Only a name not yet present returns true. An overwrite under AllowReplaceObject
				// stores the new entry but falls through to the final return.
				if (!unitObjects.ContainsKey(nameUnitObject))
				{
					unitObjects.Add(nameUnitObject, unitObjectAux);
					return true;
				}
				else if (allowReplaceObject)
				{
					unitObjects[nameUnitObject] = unitObjectAux;
				}
			}
			return false;
		}
		#endregion
		#region REMOVE CONTROL

		/// <summary>
		/// Matches on the control's unique name, not on the dictionary key, so a control added
		/// under a custom name can still be removed this way. Only the first match is removed.
		/// </summary>
		public bool RemoveUnitObject(IUnitObject myUnitObject)
		{
			foreach (KeyValuePair<string, UnitObjectEntry> kvp in unitObjects)
			{
				UnitObjectEntry unitObjectAux = kvp.Value;
				if (unitObjectAux.UnitObject.GetUniqueName().CompareTo(myUnitObject.GetUniqueName()) == 0)
				{
					// Returning right after Remove ends the enumeration, since continuing over a
					// modified Dictionary would throw.
					unitObjects.Remove(kvp.Key);
					return true;
				}
			}
			return false;
		}

		public bool RemoveUnitObject(string nameUnitObject)
		{
			if (unitObjects.ContainsKey(nameUnitObject))
			{
				unitObjects.Remove(nameUnitObject);
				return true;
			}
			return false;
		}
		#endregion
		#region USER VALIDATION FUNCTIONS

		/// <summary>
		/// With a function, the control is given ValidBaseUserFunction as its validator and the
		/// entry keeps the caller's function. The control's raw value is then converted before the
		/// caller sees it. A null function clears both. An unknown control changes nothing.
		/// </summary>
		private bool SetBaseUserValidFunction(UnitObjectEntry myUnitObject, UserValidation myFunction)
		{
			if (myUnitObject != null)
			{
				if (myFunction != null)
				{
					// Method-group conversion creates a delegate bound to this manager, so the
					// control calls back here with its own value and itself.
					myUnitObject.UnitObject.SetUserValidation(ValidBaseUserFunction);
					myUnitObject.SetValidation(myFunction.Invoke);
				}
				else
				{
					myUnitObject.UnitObject.SetUserValidation(null);
					myUnitObject.SetValidation(null);
				}
			}
			return false;
		}

		private bool SetBaseUserValidFunctionComplex(UnitObjectEntry myUnitObject, UserValidationComplex myFunction)
		{
			if (myUnitObject != null)
			{
				if (myFunction != null)
				{
					myUnitObject.UnitObject.SetUserValidationComplex(ValidBaseUserFunctionComplex);
					myUnitObject.SetValidationComplex(myFunction.Invoke);
				}
				else
				{
					myUnitObject.UnitObject.SetUserValidationComplex(null);
					myUnitObject.SetValidationComplex(null);
				}
			}
			return false;
		}

		public bool SetUserValidFunction(IUnitObject myUnitObject, UserValidation myFunction)
		{
			UnitObjectEntry unitObject = FindControlUnit(myUnitObject);
			return SetBaseUserValidFunction(unitObject, myFunction);
		}

		public bool SetUserValidFunctionComplex(IUnitObject myUnitObject, UserValidationComplex myFunction)
		{
			UnitObjectEntry unitObject = FindControlUnit(myUnitObject);
			return SetBaseUserValidFunctionComplex(unitObject, myFunction);
		}
		public bool SetUserValidFunction(string myUnitObject, UserValidation myFunction)
		{
			UnitObjectEntry unitObject = FindControlUnit(myUnitObject);
			return SetBaseUserValidFunction(unitObject, myFunction);
		}

		public bool SetUserValidFunctionComplex(string myUnitObject, UserValidationComplex myFunction)
		{
			UnitObjectEntry unitObject = FindControlUnit(myUnitObject);
			return SetBaseUserValidFunctionComplex(unitObject, myFunction);
		}

		/// <summary>
		/// Runs when the control validates. It converts the control's value with Units.Base using
		/// the entry's unit name and power, then asks the stored user function. An unregistered
		/// control passes as valid.
		/// </summary>
		private bool ValidBaseUserFunction(double myValue, IUnitObject myUnitObject)
		{
			UnitObjectEntry unitObject = FindControlUnit(myUnitObject);
			if (unitObject != null)
			{
				// Conversion here uses UnitName even when the entry has a display definition.
				double auxValue = ThisExtension.Units.Base(myValue, unitObject.UnitName, unitObject.Power2);
				return unitObject.Validate(auxValue);
			}
			return true;
		}

		/// <summary>
		/// Same flow as the single-value validator, applied element by element. Output order
		/// matches the control's list, and an empty list reaches the user function as empty.
		/// </summary>
		private bool ValidBaseUserFunctionComplex(List<double> myValue, IUnitObject myUnitObject)
		{
			UnitObjectEntry unitObject = FindControlUnit(myUnitObject);
			if (unitObject != null)
			{
				List<double> auxValue = new List<double>();
				double myVal, auxVal;
				foreach (double d in myValue)
				{
					myVal = d;
					auxVal = ThisExtension.Units.Base(myVal, unitObject.UnitName, unitObject.Power2);
					auxValue.Add(auxVal);
				}
				return unitObject.ValidateComplex(auxValue);
			}
			return true;
		}

		#endregion
		#region GET DATA

		public double GetDataInterface(string nameUnitObject)
		{
			return GetBaseDataInterface(FindControlUnit(nameUnitObject));
		}

		public double GetDataInterface(IUnitObject myUnitObject)
		{
			return GetBaseDataInterface(FindControlUnit(myUnitObject));
		}

		/// <summary>
		/// Reads the control's base value and converts it to the interface scale for the working
		/// context. A missing entry, a state other than Ok or Undefined, a Text control or any
		/// exception all yield 0, which callers cannot tell apart from a real zero.
		/// </summary>
		private double GetBaseDataInterface(UnitObjectEntry myUnitObject)
		{
			try
			{
				if (myUnitObject != null)
				{
					IUnitObject unitObject = myUnitObject.UnitObject;
					if ((unitObject.GetState() == EControlState.Ok || unitObject.GetState() == EControlState.Undefined) && unitObject.DataType != EControlType.Text)
					{
						// The base value is fetched through the control-based overload, which
						// looks the entry up again by unique name.
						double myValue = GetDataBase(unitObject);
						// Other selects the string context, any other type passes the enum context
						// to Units.Interface.
						if (contextWork == REXInterfaceType.Other)
						{
							return ThisExtension.Units.Interface(myValue, myUnitObject.UnitName, myUnitObject.Power2, contextWorkName);
						}
						else
						{
							return ThisExtension.Units.Interface(myValue, myUnitObject.UnitName, myUnitObject.Power2, contextWork);
						}

					}
				}
			}
			catch
			{ }
			return 0;
		}

		public List<double> GetComplexDataInterface(string nameUnitObject)
		{
			return GetBaseComplexDataInterface(FindControlUnit(nameUnitObject));
		}

		public List<double> GetComplexDataInterface(IUnitObject myUnitObject)
		{
			return GetBaseComplexDataInterface(FindControlUnit(myUnitObject));
		}

		/// <summary>
		/// Element-wise version of GetBaseDataInterface. Any failing case gives an empty list, and
		/// an exception mid-loop returns the values converted so far.
		/// </summary>
		private List<double> GetBaseComplexDataInterface(UnitObjectEntry myUnitObject)
		{
			List<double> myValues = new List<double>();
			try
			{
				if (myUnitObject != null)
				{
					IUnitObject unitObject = myUnitObject.UnitObject;
					if ((unitObject.GetState() == EControlState.Ok || unitObject.GetState() == EControlState.Undefined) && unitObject.DataType != EControlType.Text)
					{
						List<double> Values = GetComplexDataBase(unitObject);
						double Value;
						foreach (double d in Values)
						{
							Value = d;
							if (contextWork == REXInterfaceType.Other)
							{
								myValues.Add(ThisExtension.Units.Interface(Value, myUnitObject.UnitName, myUnitObject.Power2, contextWorkName));
							}
							else
							{
								myValues.Add(ThisExtension.Units.Interface(Value, myUnitObject.UnitName, myUnitObject.Power2, contextWork));
							}
						}
					}
				}
			}
			catch
			{ }
			return myValues;
		}

		public List<double> GetComplexDataBase(string nameUnitObject)
		{
			return GetBaseComplexDataBase(FindControlUnit(nameUnitObject));
		}

		public List<double> GetComplexDataBase(IUnitObject myUnitObject)
		{
			return GetBaseComplexDataBase(FindControlUnit(myUnitObject));
		}

		/// <summary>
		/// Reads the control's value list and converts each element to base. An entry with a usable
		/// display definition converts through CalculateToBase with that definition, otherwise
		/// through Units.Base with the unit name.
		/// </summary>
		private List<double> GetBaseComplexDataBase(UnitObjectEntry myUnitObject)
		{
			List<double> myValues = new List<double>();
			try
			{
				if (myUnitObject != null)
				{
					IUnitObject unitObject = myUnitObject.UnitObject;
					if ((unitObject.GetState() == EControlState.Ok || unitObject.GetState() == EControlState.Undefined) && unitObject.DataType != EControlType.Text)
					{
						List<double> complexValues = unitObject.GetComplexDoubleValue();
						double Value;
						foreach (double d in complexValues)
						{
							Value = d;
							// Checked per element, though the entry's display definition does not
							// change within the loop.
							if (HasDisplayDefinition(myUnitObject))
							{
								myValues.Add(ThisExtension.Units.CalculateToBase(Value, myUnitObject.Power2, myUnitObject.Display.UnitDefinition));
							}
							else
							{
								myValues.Add(ThisExtension.Units.Base(Value, myUnitObject.UnitName, myUnitObject.Power2));
							}
						}
					}
				}
			}
			catch
			{ }
			return myValues;
		}

		public double GetDataBase(string nameUnitObject)
		{
			return GetBaseDataBase(FindControlUnit(nameUnitObject));
		}

		public double GetDataBase(IUnitObject myUnitObject)
		{
			return GetBaseDataBase(FindControlUnit(myUnitObject));
		}

		/// <summary>
		/// Base value of a single-value control. Same choice as the complex version: display
		/// definition via CalculateToBase, else Units.Base. Failing cases and exceptions give 0.
		/// </summary>
		private double GetBaseDataBase(UnitObjectEntry myUnitObject)
		{
			try
			{
				if (myUnitObject != null)
				{
					IUnitObject unitObject = myUnitObject.UnitObject;
					if ((unitObject.GetState() == EControlState.Ok || unitObject.GetState() == EControlState.Undefined) && unitObject.DataType != EControlType.Text)
					{
						if (HasDisplayDefinition(myUnitObject))
						{
							return ThisExtension.Units.CalculateToBase(unitObject.GetValue(), myUnitObject.Power2, myUnitObject.Display.UnitDefinition);
						}
						else
						{
							return ThisExtension.Units.Base(unitObject.GetValue(), myUnitObject.UnitName, myUnitObject.Power2);
						}
					}
				}
			}
			catch
			{ }
			return 0;
		}

		public double GetDataDisplay(string nameUnitObject)
		{
			return GetBaseDataDisplay(FindControlUnit(nameUnitObject));
		}

		public double GetDataDisplay(IUnitObject myUnitObject)
		{
			return GetBaseDataDisplay(FindControlUnit(myUnitObject));
		}

		/// <summary>
		/// Returns the control's own number with no conversion, under the same state and type
		/// guards.
		/// </summary>
		private double GetBaseDataDisplay(UnitObjectEntry myUnitObject)
		{
			try
			{
				if (myUnitObject != null)
				{
					IUnitObject unitObject = myUnitObject.UnitObject;
					if ((unitObject.GetState() == EControlState.Ok || unitObject.GetState() == EControlState.Undefined) && unitObject.DataType != EControlType.Text)
					{
						return unitObject.GetValue();
					}
				}
			}
			catch
			{ }
			return 0;
		}

		public List<double> GetComplexDataDisplay(string nameUnitObject)
		{
			return GetBaseComplexDataDisplay(FindControlUnit(nameUnitObject));
		}

		public List<double> GetComplexDataDisplay(IUnitObject myUnitObject)
		{
			return GetBaseComplexDataDisplay(FindControlUnit(myUnitObject));
		}

		/// <summary>
		/// Returns the control's own list without conversion. Any failing case gives a new empty
		/// list.
		/// </summary>
		private List<double> GetBaseComplexDataDisplay(UnitObjectEntry myUnitObject)
		{
			try
			{
				if (myUnitObject != null)
				{
					IUnitObject unitObject = myUnitObject.UnitObject;
					if ((unitObject.GetState() == EControlState.Ok || unitObject.GetState() == EControlState.Undefined) && unitObject.DataType != EControlType.Text)
					{
						return unitObject.GetComplexDoubleValue();
					}
				}
			}
			catch
			{ }
			return new List<double>();
		}

		public string GetDataText(string nameUnitObject)
		{
			return GetBaseDataText(FindControlUnit(nameUnitObject));
		}

		public string GetDataText(IUnitObject myUnitObject)
		{
			return GetBaseDataText(FindControlUnit(myUnitObject));
		}

		/// <summary>
		/// Text is returned whatever the control's data type or state. An unknown name or control
		/// gives "".
		/// </summary>
		private string GetBaseDataText(UnitObjectEntry myUnitObject)
		{
			if (myUnitObject != null)
			{
				IUnitObject unitObject = myUnitObject.UnitObject;
				return unitObject.Text;
			}
			return "";
		}
		#endregion
		#region SET DATA

		public bool SetDataInterface(string nameUnitObject, double Value)
		{
			return SetBaseDataInterface(FindControlUnit(nameUnitObject), Value);
		}

		public bool SetDataInterface(IUnitObject myUnitObject, double Value)
		{
			return SetBaseDataInterface(FindControlUnit(myUnitObject), Value);
		}

		/// <summary>
		/// Converts an interface value to base for the working context, then writes it through
		/// SetBaseDataBase. Text controls and unknown entries return false and nothing is written.
		/// </summary>
		private bool SetBaseDataInterface(UnitObjectEntry myUnitObject, double Value)
		{
			if (myUnitObject != null)
			{
				IUnitObject unitObject = myUnitObject.UnitObject;
				if (unitObject.DataType != EControlType.Text)
				{
					// Raised before the write and cleared after, so the control's text-change
					// event is not passed on as user input. The nested SetBaseDataBase clears it
					// too.
					updateControl = true;
					if (contextWork == REXInterfaceType.Other)
					{
						Value = ThisExtension.Units.Base(Value, myUnitObject.UnitName, myUnitObject.Power2, contextWorkName);
					}
					else
					{
						Value = ThisExtension.Units.Base(Value, myUnitObject.UnitName, myUnitObject.Power2, contextWork);
					}
					SetBaseDataBase(myUnitObject, Value);
					updateControl = false;
					return true;
				}
			}
			return false;
		}

		public bool ValidateDataInterface(string nameUnitObject, double Value)
		{
			return PreValidateDataInterface(FindControlUnit(nameUnitObject), Value);
		}

		public bool ValidateDataInterface(IUnitObject myUnitObject, double Value)
		{
			return PreValidateDataInterface(FindControlUnit(myUnitObject), Value);
		}

		/// <summary>
		/// Checks an interface value without writing it. The value is taken to base here and then
		/// to the control's scale in PreValidateDataBase.
		/// </summary>
		private bool PreValidateDataInterface(UnitObjectEntry myUnitObject, double Value)
		{
			if (myUnitObject != null)
			{
				// Only controls that implement IUnitObject2 can validate a value. Others return
				// false, as if the value were invalid.
				IUnitObject2 unitObject = myUnitObject.UnitObject as IUnitObject2;
				if (unitObject == null)
				{
					return false;
				}
				if (unitObject.DataType != EControlType.Text)
				{

					if (contextWork == REXInterfaceType.Other)
					{
						Value = ThisExtension.Units.Base(Value, myUnitObject.UnitName, myUnitObject.Power2, contextWorkName);
					}
					else
					{
						Value = ThisExtension.Units.Base(Value, myUnitObject.UnitName, myUnitObject.Power2, contextWork);
					}
					return PreValidateDataBase(myUnitObject, Value);
				}
			}
			return false;
		}

		public bool SetComplexDataInterface(string nameUnitObject, List<double> Value)
		{
			return SetBaseComplexDataInterface(FindControlUnit(nameUnitObject), Value);
		}

		public bool SetComplexDataInterface(IUnitObject myUnitObject, List<double> Value)
		{
			return SetBaseComplexDataInterface(FindControlUnit(myUnitObject), Value);
		}

		/// <summary>
		/// Element-wise interface-to-base conversion, then SetBaseComplexDataBase writes the list.
		/// An empty input list writes an empty list.
		/// </summary>
		private bool SetBaseComplexDataInterface(UnitObjectEntry myUnitObject, List<double> Value)
		{
			if (myUnitObject != null)
			{
				IUnitObject unitObject = myUnitObject.UnitObject;
				if (unitObject.DataType != EControlType.Text)
				{
					updateControl = true;
					List<double> auxValue = new List<double>();
					double auxVal;
					foreach (double d in Value)
					{
						auxVal = d;
						if (contextWork == REXInterfaceType.Other)
						{
							auxValue.Add(ThisExtension.Units.Base(auxVal, myUnitObject.UnitName, myUnitObject.Power2, contextWorkName));
						}
						else
						{
							auxValue.Add(ThisExtension.Units.Base(auxVal, myUnitObject.UnitName, myUnitObject.Power2, contextWork));
						}
					}
					SetBaseComplexDataBase(myUnitObject, auxValue);
					updateControl = false;
					return true;
				}
			}
			return false;
		}

		public bool SetComplexDataBase(string nameUnitObject, List<double> Value)
		{
			return SetBaseComplexDataBase(FindControlUnit(nameUnitObject), Value);
		}

		public bool SetComplexDataBase(IUnitObject myUnitObject, List<double> Value)
		{
			return SetBaseComplexDataBase(FindControlUnit(myUnitObject), Value);
		}

		/// <summary>
		/// Converts each base value to the control's scale, using CalculateFromBase with the
		/// display definition when present, else Units.Display, and hands the whole list to
		/// SetComplexValue.
		/// </summary>
		private bool SetBaseComplexDataBase(UnitObjectEntry myUnitObject, List<double> Value)
		{
			if (myUnitObject != null)
			{
				IUnitObject unitObject = myUnitObject.UnitObject;
				if (unitObject.DataType != EControlType.Text)
				{
					updateControl = true;
					List<double> auxValue = new List<double>();
					double auxVal;
					foreach (double d in Value)
					{
						auxVal = d;
						if (HasDisplayDefinition(myUnitObject))
						{
							auxValue.Add(ThisExtension.Units.CalculateFromBase(auxVal, myUnitObject.Power2, myUnitObject.Display.UnitDefinition));
						}
						else
						{
							auxValue.Add(ThisExtension.Units.Display(auxVal, myUnitObject.UnitName, myUnitObject.Power2));
						}
					}
					unitObject.SetComplexValue(auxValue);
					updateControl = false;
					return true;
				}
			}
			return false;
		}

		public bool SetDataBase(string nameUnitObject, double Value)
		{
			return SetBaseDataBase(FindControlUnit(nameUnitObject), Value);
		}

		public bool SetDataBase(IUnitObject myUnitObject, double Value)
		{
			return SetBaseDataBase(FindControlUnit(myUnitObject), Value);
		}

		/// <summary>
		/// Inverse of GetBaseDataBase. Converts a base value to the control's scale and sets it.
		/// The return says only whether a write happened, not whether the control accepted the
		/// value.
		/// </summary>
		private bool SetBaseDataBase(UnitObjectEntry myUnitObject, double Value)
		{
			if (myUnitObject != null)
			{
				IUnitObject unitObject = myUnitObject.UnitObject;
				if (unitObject.DataType != EControlType.Text)
				{
					// Without this flag, the control's text change from SetValue would raise Ok or
					// Error events to subscribers.
					updateControl = true;
					if (HasDisplayDefinition(myUnitObject))
					{
						unitObject.SetValue(ThisExtension.Units.CalculateFromBase(Value, myUnitObject.Power2, myUnitObject.Display.UnitDefinition));
					}
					else
					{
						unitObject.SetValue(ThisExtension.Units.Display(Value, myUnitObject.UnitName, myUnitObject.Power2));
					}
					updateControl = false;
					return true;
				}
			}
			return false;
		}

		public bool ValidateDataBase(string nameUnitObject, double Value)
		{
			return PreValidateDataBase(FindControlUnit(nameUnitObject), Value);
		}

		public bool ValidateDataBase(IUnitObject myUnitObject, double Value)
		{
			return PreValidateDataBase(FindControlUnit(myUnitObject), Value);
		}

		/// <summary>
		/// Converts a base value to the control's scale as SetBaseDataBase would, and asks the
		/// control to validate it without setting it.
		/// </summary>
		private bool PreValidateDataBase(UnitObjectEntry myUnitObject, double Value)
		{
			if (myUnitObject != null)
			{
				IUnitObject2 unitObject = myUnitObject.UnitObject as IUnitObject2;
				if (unitObject == null)
				{
					return false;
				}
				if (unitObject.DataType != EControlType.Text)
				{
					// Raised during validation so any text change the control makes while checking
					// is not reported.
					updateControl = true;
					bool valid;
					if (HasDisplayDefinition(myUnitObject))
					{
						valid = unitObject.ValidateValue(ThisExtension.Units.CalculateFromBase(Value, myUnitObject.Power2, myUnitObject.Display.UnitDefinition));
					}
					else
					{
						valid = unitObject.ValidateValue(ThisExtension.Units.Display(Value, myUnitObject.UnitName, myUnitObject.Power2));
					}
					updateControl = false;
					return valid;
				}
			}
			return false;
		}

		public bool SetDataDisplay(string nameUnitObject, double Value)
		{
			return SetBaseDataDisplay(FindControlUnit(nameUnitObject), Value);
		}

		public bool SetDataDisplay(IUnitObject myUnitObject, double Value)
		{
			return SetBaseDataDisplay(FindControlUnit(myUnitObject), Value);
		}

		private bool SetBaseDataDisplay(UnitObjectEntry myUnitObject, double Value)
		{
			if (myUnitObject != null)
			{
				IUnitObject unitObject = myUnitObject.UnitObject;
				if (unitObject.DataType != EControlType.Text)
				{
					updateControl = true;
					unitObject.SetValue(Value);
					updateControl = false;
					return true;
				}
			}
			return false;
		}

		public bool ValidateDataDisplay(string nameUnitObject, double Value)
		{
			return PreValidateDataDisplay(FindControlUnit(nameUnitObject), Value);
		}

		public bool ValidateDataDisplay(IUnitObject myUnitObject, double Value)
		{
			return PreValidateDataDisplay(FindControlUnit(myUnitObject), Value);
		}

		/// <summary>
		/// No conversion. The value is assumed to already be in the control's scale.
		/// </summary>
		private bool PreValidateDataDisplay(UnitObjectEntry myUnitObject, double Value)
		{
			if (myUnitObject != null)
			{
				IUnitObject2 unitObject = myUnitObject.UnitObject as IUnitObject2;
				if (unitObject == null)
				{
					return false;
				}
				if (unitObject.DataType != EControlType.Text)
				{
					return unitObject.ValidateValue(Value);
				}
			}
			return false;
		}

		public bool SetComplexDataDisplay(string nameUnitObject, List<double> Value)
		{
			return SetBaseComplexDataDisplay(FindControlUnit(nameUnitObject), Value);
		}

		public bool SetComplexDataDisplay(IUnitObject myUnitObject, List<double> Value)
		{
			return SetBaseComplexDataDisplay(FindControlUnit(myUnitObject), Value);
		}

		/// <summary>
		/// Writes the list as given, with no unit conversion.
		/// </summary>
		private bool SetBaseComplexDataDisplay(UnitObjectEntry myUnitObject, List<double> Value)
		{
			if (myUnitObject != null)
			{
				IUnitObject unitObject = myUnitObject.UnitObject;
				if (unitObject.DataType != EControlType.Text)
				{
					updateControl = true;
					unitObject.SetComplexValue(Value);
					updateControl = false;
					return true;
				}
			}
			return false;
		}

		public string SetDataText(string nameUnitObject, string Value)
		{
			return SetBaseDataText(FindControlUnit(nameUnitObject), Value);
		}

		public string SetDataText(IUnitObject myUnitObject, string Value)
		{
			return SetBaseDataText(FindControlUnit(myUnitObject), Value);
		}

		/// <summary>
		/// Writes the string even to non-Text controls. The return value is "" in every case.
		/// </summary>
		private string SetBaseDataText(UnitObjectEntry myUnitObject, string Value)
		{
			if (myUnitObject != null)
			{
				IUnitObject unitObject = myUnitObject.UnitObject;
				unitObject.SetValue(Value);
			}
			return "";
		}

		public bool SetInterfaceMaxValue(string nameUnitObject, bool CheckVal, double baseVal)
		{
			return SetBaseInterfaceMaxValue(FindControlUnit(nameUnitObject), CheckVal, baseVal);
		}

		public bool SetInterfaceMaxValue(IUnitObject myUnitObject, bool CheckVal, double baseVal)
		{
			return SetBaseInterfaceMaxValue(FindControlUnit(myUnitObject), CheckVal, baseVal);
		}

		/// <summary>
		/// Sets the range-max check flag, then converts the given value with Units.I2D for the
		/// working context before storing it as RangeMax.
		/// </summary>
		private bool SetBaseInterfaceMaxValue(UnitObjectEntry myUnitObject, bool CheckVal, double baseVal)
		{
			if (myUnitObject != null)
			{
				updateControl = true;
				myUnitObject.UnitObject.RangeMaxCheck = CheckVal;
				if (contextWork == REXInterfaceType.Other)
				{
					// The entry's RangeMaxBase is not touched here. It changes only when
					// BeforeParamsChange takes a new snapshot.
					myUnitObject.UnitObject.RangeMax = ThisExtension.Units.I2D(baseVal, myUnitObject.UnitName, myUnitObject.Power2, contextWorkName);
				}
				else
				{
					myUnitObject.UnitObject.RangeMax = ThisExtension.Units.I2D(baseVal, myUnitObject.UnitName, myUnitObject.Power2, contextWork);
				}
				updateControl = false;
				return true;
			}
			return false;
		}

		public bool SetBaseMaxValue(string nameUnitObject, bool CheckVal, double baseVal)
		{
			return SetBaseBaseMaxValue(FindControlUnit(nameUnitObject), CheckVal, baseVal);
		}

		public bool SetBaseMaxValue(IUnitObject myUnitObject, bool CheckVal, double baseVal)
		{
			return SetBaseBaseMaxValue(FindControlUnit(myUnitObject), CheckVal, baseVal);
		}

		/// <summary>
		/// Converts a base value into the control's scale with Units.Display and stores it as
		/// RangeMax. InitUnitsControl uses this to restore the saved range.
		/// </summary>
		private bool SetBaseBaseMaxValue(UnitObjectEntry myUnitObject, bool CheckVal, double baseVal)
		{
			if (myUnitObject != null)
			{
				updateControl = true;
				myUnitObject.UnitObject.RangeMaxCheck = CheckVal;
				myUnitObject.UnitObject.RangeMax = ThisExtension.Units.Display(baseVal, myUnitObject.UnitName, myUnitObject.Power2);
				updateControl = false;
				return true;
			}
			return false;
		}

		public bool SetInterfaceMinValue(string nameUnitObject, bool CheckVal, double baseVal)
		{
			return SetBaseInterfaceMinValue(FindControlUnit(nameUnitObject), CheckVal, baseVal);
		}

		public bool SetInterfaceMinValue(IUnitObject myUnitObject, bool CheckVal, double baseVal)
		{
			return SetBaseInterfaceMinValue(FindControlUnit(myUnitObject), CheckVal, baseVal);
		}

		/// <summary>
		/// Minimum counterpart of SetBaseInterfaceMaxValue, with the same context choice for
		/// Units.I2D.
		/// </summary>
		private bool SetBaseInterfaceMinValue(UnitObjectEntry myUnitObject, bool CheckVal, double baseVal)
		{
			if (myUnitObject != null)
			{
				updateControl = true;
				myUnitObject.UnitObject.RangeMinCheck = CheckVal;
				if (contextWork == REXInterfaceType.Other)
				{
					myUnitObject.UnitObject.RangeMin = ThisExtension.Units.I2D(baseVal, myUnitObject.UnitName, myUnitObject.Power2, contextWorkName);
				}
				else
				{
					myUnitObject.UnitObject.RangeMin = ThisExtension.Units.I2D(baseVal, myUnitObject.UnitName, myUnitObject.Power2, contextWork);
				}
				updateControl = false;
				return true;
			}
			return false;
		}

		public bool SetBaseMinValue(string nameUnitObject, bool CheckVal, double baseVal)
		{
			return SetBaseBaseMinValue(FindControlUnit(nameUnitObject), CheckVal, baseVal);
		}

		public bool SetBaseMinValue(IUnitObject myUnitObject, bool CheckVal, double baseVal)
		{
			return SetBaseBaseMinValue(FindControlUnit(myUnitObject), CheckVal, baseVal);
		}

		/// <summary>
		/// Minimum counterpart of SetBaseBaseMaxValue, also used by InitUnitsControl.
		/// </summary>
		private bool SetBaseBaseMinValue(UnitObjectEntry myUnitObject, bool CheckVal, double baseVal)
		{
			if (myUnitObject != null)
			{
				updateControl = true;
				myUnitObject.UnitObject.RangeMinCheck = CheckVal;
				myUnitObject.UnitObject.RangeMin = ThisExtension.Units.Display(baseVal, myUnitObject.UnitName, myUnitObject.Power2);
				updateControl = false;
				return true;
			}
			return false;
		}

		#region INITIALIZATION CONTROL
		/// <summary>
		/// Second half of a parameter change. It reformats every control from its unit name and
		/// power and restores the values saved by BeforeParamsChange. Without that earlier call,
		/// entries restore their defaults of 0 and an empty list.
		/// </summary>
		public void AfterParamsChange()
		{
			foreach (UnitObjectEntry unitObject in unitObjects.Values)
			{
				InitUnitsControl(unitObject);
			}
		}
		#endregion

		/// <summary>
		/// Resets the control, then copies data type, separator, exponent flag, rounding increment
		/// and symbol from the definition onto it.
		/// </summary>
		private void SetDisplayUnits(IUnitObject myUnitObject, DisplayDefinition displayDefinition)
		{
			// Reset runs first, so every property below is applied to a freshly reset control.
			myUnitObject.Reset();
			EControlType type = EControlType.Text;
			// Power above 1 forces Double whatever the display type. For example, Fraction with
			// power 2 becomes Double, and Integer with power 1 stays Integer. Any unlisted display
			// type keeps Text.
			if (displayDefinition.DisplayType == REXUnitsDisplayTypes.Decimal || displayDefinition.Power > 1)
			{
				type = EControlType.Double;
			}
			else if (displayDefinition.DisplayType == REXUnitsDisplayTypes.Fraction)
			{
				type = EControlType.Fraction;
			}
			else if (displayDefinition.DisplayType == REXUnitsDisplayTypes.Integer)
			{
				type = EControlType.Integer;
			}
			else if (displayDefinition.DisplayType == REXUnitsDisplayTypes.Textual)
			{
				type = EControlType.Text;
			}
			myUnitObject.DataType = type;
			if (String.IsNullOrEmpty(displayDefinition.Separator))
			{
				myUnitObject.Separator = displayDefinition.Separator;
			}
			else
			{
				myUnitObject.Separator = displayDefinition.Separator;
			}
			myUnitObject.EngineeringFormat = displayDefinition.EngineeringFormat;
			myUnitObject.RoundingIncrement = displayDefinition.RoundingIncrement;
			myUnitObject.UnitSymbol = displayDefinition.UnitSymbol;
		}

		/// <summary>
		/// Builds a definition from the current unit database for this name and power, then formats
		/// the control with it. The definition is not stored.
		/// </summary>
		private void SetUnits(IUnitObject myUnitObject, string unitDefinition, double power)
		{
			DisplayDefinition displayDefinition = new DisplayDefinition(ThisExtension.Units, unitDefinition, power);
			SetDisplayUnits(myUnitObject, displayDefinition);
		}

		/// <summary>
		/// Restores one control after a unit change. Ranges and values saved as base numbers are
		/// converted back to the control's scale under the new settings.
		/// </summary>
		private bool InitUnitsControl(UnitObjectEntry myUnitObject)
		{
			IUnitObject myControl = myUnitObject.UnitObject;
			if (myControl != null)
			{
				// Check flags are read before SetUnits, which resets the control, and are written
				// back by the range setters below.
				bool maxVal = myUnitObject.UnitObject.RangeMaxCheck;
				bool minVal = myUnitObject.UnitObject.RangeMinCheck;
				SetUnits(myControl, myUnitObject.UnitName, myUnitObject.Power2);
				SetBaseBaseMaxValue(myUnitObject, maxVal, myUnitObject.RangeMaxBase);
				SetBaseBaseMinValue(myUnitObject, minVal, myUnitObject.RangeMinBase);
				// Complex controls restore the saved list and others the single value. Both go
				// through the control-based overloads, which find the entry again by unique name.
				if (myControl.Complex)
				{
					SetComplexDataBase(myControl, myUnitObject.ComplexDataBase);
				}
				else
				{
					SetDataBase(myControl, myUnitObject.DataBase);
				}
			}
			return false;
		}
		#endregion

		#region CALCULATE UNITS INFO
		/// <summary>
		/// First half of a parameter change. It snapshots every control's current value and range
		/// as base values so AfterParamsChange can redisplay them.
		/// </summary>
		public void BeforeParamsChange()
		{
			foreach (UnitObjectEntry unitObject in unitObjects.Values)
			{
				CalculateUnitsControl(unitObject);
			}
		}

		/// <summary>
		/// Stores the base value or list in the entry, plus both range limits converted with
		/// Units.Base. A control whose state blocks reading stores 0 or an empty list.
		/// </summary>
		private bool CalculateUnitsControl(UnitObjectEntry myUnitObject)
		{
			IUnitObject myControl = myUnitObject.UnitObject;
			if (myControl != null)
			{
				if (myControl.Complex)
				{
					myUnitObject.ComplexDataBase = GetComplexDataBase(myControl);
				}
				else
				{
					myUnitObject.DataBase = GetDataBase(myControl);
				}
				// Ranges always go through Units.Base with the unit name, even for entries with a
				// display definition.
				myUnitObject.RangeMinBase = ThisExtension.Units.Base(myControl.RangeMin, myUnitObject.UnitName, myUnitObject.Power2);
				myUnitObject.RangeMaxBase = ThisExtension.Units.Base(myControl.RangeMax, myUnitObject.UnitName, myUnitObject.Power2);
				return true;
			}
			return false;
		}

		#endregion
		#endregion

		//EVENTOS DE CONTROL
		#region EVENTOS DE CONTROL

		private void myUnitObject_TextChanged(object sender, EventArgs e)
		{
			// Programmatic writes raise updateControl, so only changes made while it is clear
			// reach subscribers.
			if (!updateControl)
			{
				// Raised while subscribers run, so a value they set on a control does not raise
				// these events again.
				updateControl = true;
				IUnitObject myUnitObject = (IUnitObject)sender;
				// A state other than Ok raises the error event. An Ok state raises the ok event.
				if (myUnitObject.GetState() != EControlState.Ok || myUnitObject.GetState() == EControlState.Undefined)
				{
					if (ControlUnitObjectErrorEvent != null)
					{
						ControlUnitObjectErrorEvent(myUnitObject);
					}
				}
				else
				{
					if (ControlUnitObjectOkEvent != null)
					{
						ControlUnitObjectOkEvent(myUnitObject);
					}
				}
			}
			// Cleared on every exit, including when the event arrives during a programmatic write.
			// That write's own worker also clears it afterwards.
			updateControl = false;
		}

		private void myUnitObject_EnabledChanged(object sender, EventArgs e)
		{
		}

		/// <summary>
		/// Forwards focus loss to subscribers with the control as argument. No state or value is
		/// changed.
		/// </summary>
		private void myUnitObject_LostFocus(object sender, EventArgs e)
		{
			IUnitObject myUnitObject = (IUnitObject)sender;
			if (ControlUnitObjectLostFocusEvent != null)
			{
				ControlUnitObjectLostFocusEvent(myUnitObject);
			}
		}
    	
		private void myUnitObject_PreviewKeyDown(object sender, PreviewKeyDownEventArgs e)
		{
			if (e.KeyCode == Keys.Return)
			{
				myUnitObject_LostFocus(sender, e);
			}
		}
		#endregion

		//PROPIEDADES DE CONTROL
		#region PROPIEDADES DE CONTROL

		private UnitObjectEntry FindControlUnit(IUnitObject myUnitObject)
		{
			// Linear scan comparing unique names with String.CompareTo, which is
			// culture-sensitive. The first entry whose control matches is returned, else null. A
			// null argument throws.
			foreach (KeyValuePair<string, UnitObjectEntry> kvp in unitObjects)
			{
				UnitObjectEntry unitObject = kvp.Value;
				if (unitObject.UnitObject.GetUniqueName().CompareTo(myUnitObject.GetUniqueName()) == 0)
				{
					return unitObject;
				}
			}
			return null;
		}

		private UnitObjectEntry FindControlUnit(string nameUnitObject)
		{
			UnitObjectEntry myUnitObject = null;
			// Direct key lookup by registration name. An unknown name gives null, which every
			// worker treats as "no entry".
			if (unitObjects.TryGetValue(nameUnitObject, out myUnitObject))
			{
				return myUnitObject;
			}
			return null;
		}

		/// <summary>
		/// Splits a Tag into unit name and power. The name ends at the first space, comma or
		/// period. The power is the first digit after that separator, and only one digit is read,
		/// so "UC_MM 12" gives power 1.
		/// </summary>
		private void GetUnitType(object Tag, out string unitDescription, out int power)
		{
			int pos = 0;
			unitDescription = "";
			power = 1;
			if (Tag != null)
			{
				string tagString = Tag.ToString();
				unitDescription = tagString;
				// If no separator is found, pos ends at the string length and the whole Tag is the
				// name. For example, "UC_MM2" gives name "UC_MM2" with power 1.
				for (pos = 0; pos < tagString.ToString().Length; pos++)
				{
					string caren = tagString.Substring(pos, 1);
					if (caren == " " || caren == "," || caren == ".")
					{
						// A separator at position 0 means no name. For example, ",3" gives an
						// empty name with power 3.
						if (pos >= 1)
						{
							unitDescription = tagString.Substring(0, pos);
							break;
						}
						else
						{
							unitDescription = "";
							break;
						}
					}
				}
				// Scanning starts one past the separator, so when no separator exists the loop
				// does not run and power stays 1.
				for (int i = pos + 1; i < tagString.Length; i++)
				{
					string caren = tagString.Substring(i, 1);
					int digit;
					if (int.TryParse(caren, out digit))
					{
						power = digit;
						break;
					}
				}
			}
		}
		#endregion
		
		/// <summary>
		/// A definition without a UnitDefinition, such as one built through SetUnits or
		/// ReadFromCategory, makes conversions fall back to the entry's unit name.
		/// </summary>
		private bool HasDisplayDefinition(UnitObjectEntry myUnitObject)
		{
			return myUnitObject.Display != null && !String.IsNullOrEmpty(myUnitObject.Display.UnitDefinition);
		}
		
		/// <summary>
		/// Representa la definición de las unidades de visualización.
		/// </summary>
		public class DisplayDefinition
		{
			/// <summary>
			/// Formato de unidad (un número de exponente específico puede ser añadido, por ejemplo: "UC_MM", o "UC_MM2")
			/// </summary>
			public string UnitDefinition;

			/// <summary>
			/// Potencia de unidad.
			/// </summary>
			public double Power = 1;

			/// <summary>
			/// Tipo de visualización
			/// </summary>
			public REXUnitsDisplayTypes DisplayType;

			/// <summary>
			/// Símbolo de unidad.
			/// </summary>
			public string UnitSymbol = "";

			/// <summary>
			/// Propiedad incremento de redondeo
			/// </summary>
			public double RoundingIncrement;

			/// <summary>
			/// Propiedad que indica si valor visualizado debe ser mostrado en formato exponencial.
			/// </summary>
			public bool EngineeringFormat;

			/// <summary>
			/// Propiedad cadena de separador decimal
			/// </summary>
			public string Separator = ".";

			/// <summary>
			/// Inicializa una nueva instancia de la clase <see cref="DisplayDefinition"/>.
			/// </summary>
			public DisplayDefinition() { }

			/// <summary>
			/// Inicializa una nueva instancia de la clase <see cref="DisplayDefinition"/>.
			/// </summary>
			/// <param name="Units">The units.</param>
			/// <param name="UnitName">Name of the unit.</param>
			/// <param name="Power">The power.</param>
			public DisplayDefinition(REXUnits Units, string UnitName, double Power)
			{
				// UnitDefinition is left null by this constructor, since ReadFromCategory does not
				// set it.
				ReadFromCategory(Units, UnitName, Power);
			}

			/// <summary>
			/// Inicializa una nueva instancia de la clase <see cref="DisplayDefinition"/>.
			/// </summary>
			/// <param name="Units">The units.</param>
			/// <param name="UnitType">Type of the unit.</param>
			/// <param name="Power">The power.</param>
			public DisplayDefinition(REXUnits Units, REXUnits.EnumUnits UnitType, double Power)
			{
				ReadFromCategory(Units, UnitType, Power);
			}

			/// <summary>
			/// Determina si el objeto especificado es igual al objeto actual.
			/// </summary>
			/// <param name="obj">Objeto que se va a comparar con el objeto actual.</param>
			/// <returns>
			/// true si el objeto especificado es igual al objeto actual; en caso contrario, false.
			/// </returns>
			public override bool Equals(object obj)
			{
				// Equal only when all seven fields match. Power and RoundingIncrement are compared
				// as exact doubles.
				DisplayDefinition comparable = obj as DisplayDefinition;

				if (comparable != null)
				{
					return comparable.DisplayType == this.DisplayType &&
						   comparable.EngineeringFormat == this.EngineeringFormat &&
						   comparable.Power == this.Power &&
						   comparable.RoundingIncrement == this.RoundingIncrement &&
						   comparable.Separator == this.Separator &&
						   comparable.UnitDefinition == this.UnitDefinition &&
						   comparable.UnitSymbol == this.UnitSymbol;
				}

				// For anything not a DisplayDefinition, defers to the base Equals comparison.
				return base.Equals(obj);
			}


			/// <summary>
			/// Lee el y obtiene el definition of a display from a database core definition.
			/// </summary>
			/// <param name="Units">The unidades.</param>
			/// <param name="UnitType">Un tipo de las unidades.</param>
			/// <param name="Power">Un poder(en general: 1 lineal, 2 areal, 3 volumen).</param>
			public void ReadFromCategory(REXUnits Units, REXUnits.EnumUnits UnitType, double Power)
			{
				ReadFromCategory(Units, REXUnits.GetUnitName(UnitType), Power);
			}

			/// <summary>
			/// Lee el y obtiene el definition of a display from a database core definition.
			/// </summary>
			/// <param name="Units">The unidades.</param>
			/// <param name="UnitName">El nombre de las unidades.</param>
			/// <param name="Power">Un pode (en general: 1 lineal, 2 areal, 3 volumen).</param>
			public void ReadFromCategory(REXUnits Units, string UnitName, double Power)
			{
				// An empty name or "UC_Text" is treated as textual without asking the unit
				// database for a display type. The remaining lookups still receive the name.
				if ((UnitName == "") || (UnitName == "UC_Text"))
				{
					this.DisplayType = REXUnitsDisplayTypes.Textual;
				}
				else
				{
					this.DisplayType = Units.UnitsBase.DisplayType(UnitName);
				}

				this.Power = Power;

				// Rounding, exponent flag, symbol and separator are all read from the current unit
				// settings, so a definition built after a settings change reflects the new
				// settings.
				this.RoundingIncrement = Units.UnitsBase.Precision(UnitName, Power);
				this.EngineeringFormat = Units.UnitsBase.Exponential(UnitName);
				this.UnitSymbol = Units.DisplayName(UnitName, Power);
				this.Separator = Units.UnitsBase.DecimalSeparatorDisplay;
			}
		}

	}
}
