/*
 * Links unit-aware EditBox controls to the extension's unit system, so callers read and write
 * values in internal units while the boxes show display units. Each bound box is stored in
 * bindings under a key, which is its name by default, together with the unit type and precision
 * read from its Tag. Every get and set method finds the binding by key, by box name or by
 * enumeration position, then converts through extension.Units. The updating flag is raised around
 * programmatic writes so OnTextChanged does not report them. Text changes raise ValueChanged or
 * ValueEdited, and losing focus or pressing Return raises ValueCommitted.
 */
using System;
using System.Collections.Generic;
using System.Windows.Forms;
using System.Runtime.CompilerServices;

using REX.Common;

using Autodesk.REX.Common;
using Autodesk.REX.Controls;
using Autodesk.REX.Controls.Common;
using Autodesk.REX.Controls.CREXEditbox;

namespace UnitBindings {
	internal partial class UnitBindingManager {
		/// <summary>
		/// Per-box record: the unit type and precision parsed from the Tag decide both how the box
		/// is set up and how its values are converted.
		/// </summary>
		private class EditBinding {
			public int Precision;
			public string UnitType;
			public EditBox Box;
		}

		public event ValueChangedHandler ValueChanged;
		public event ValueChangedHandler ValueEdited;
		public event ValueCommittedHandler ValueCommitted;

		/// <summary>
		/// True while this class writes to a box, so the TextChanged that follows raises no event.
		/// OnTextChanged clears it at the end of every call.
		/// </summary>
		private bool updating;
		private REX.Common.REXExtension extension;
		/// <summary>
		/// When contextWork is REX_UNKNOW_INT, conversions pass contextWorkName to extension.Units
		/// instead of contextWork.
		/// </summary>
		private REXInterfaceType contextWork;
		private string contextWorkName;
		private Dictionary<string, EditBinding> bindings;

		/// <summary>
		/// Enum context: contextWorkName is set to "Common", but conversions use the enum unless
		/// the enum passed in is REX_UNKNOW_INT.
		/// </summary>
		public UnitBindingManager(REX.Common.REXExtension extension, REXInterfaceType contextWork) {
			this.extension = extension;
			this.contextWork = contextWork;
			contextWorkName = "Common";
			bindings = new Dictionary<string, EditBinding>();
		}
		/// <summary>
		/// Named context: contextWork becomes REX_UNKNOW_INT, which makes every conversion use the
		/// name.
		/// </summary>
		public UnitBindingManager(REX.Common.REXExtension extension, string contextWorkName) {
			this.extension = extension;
			contextWork = REXInterfaceType.REX_UNKNOW_INT;
			this.contextWorkName = contextWorkName;
			bindings = new Dictionary<string, EditBinding>();
		}
		public UnitBindingManager(REX.Common.REXExtension extension, int CountTexBox, REXInterfaceType contextWork) {
			this.extension = extension;
			this.contextWork = contextWork;
			contextWorkName = "Common";
			bindings = new Dictionary<string, EditBinding>();
		}
		public UnitBindingManager(REX.Common.REXExtension extension, int CountTexBox, string contextWorkName) {
			this.extension = extension;
			contextWork = REXInterfaceType.REX_UNKNOW_INT;
			this.contextWorkName = contextWorkName;
			bindings = new Dictionary<string, EditBinding>();
		}

		/// <summary>
		/// Event handlers added by BindEditBoxKeyed stay attached to the boxes.
		/// </summary>
		public void ClearBindings() {
			updating = false;
			bindings.Clear();
		}
		public void BindUserControl(UserControl control) {
			BindControls(control.Controls);
		}
		/// <summary>
		/// Walks the control tree depth first, so EditBoxes nested in panels or group boxes are
		/// bound too, each under its own name.
		/// </summary>
		public void BindControls(Control.ControlCollection controls) {
			EditBox editBox;
			foreach (Control c in controls) {
				editBox = c as EditBox;
				if (editBox != null) {
					BindEditBox(editBox);
				}
				if (c.Controls.Count > 0) {
					BindControls(c.Controls);
				}
			}
		}
		public bool BindEditBoxWithIndex(int index, EditBox box) {
			return BindEditBox(box);
		}
		public bool BindEditBox(EditBox box) {
			return BindEditBoxKeyed(box, "");
		}
		/// <summary>
		/// The box is configured before the key check, so a key that is already taken still leaves
		/// the box with handlers and unit settings but returns false. Example: Tag "UC_Length 3"
		/// gives unit type UC_Length and precision 3, and the box becomes NUMBERS because the
		/// precision is above 1.
		/// </summary>
		public bool BindEditBoxKeyed(EditBox box, string key) {
			if (null != box) {
				EditBinding binding = new EditBinding();
				int precision = 1;
				string param = "";
				box.TextChanged += OnTextChanged;
				box.LostFocus += OnLostFocus;
				box.PreviewKeyDown += OnPreviewKeyDown;
				box.EnabledChanged += OnEnabledChanged;
				ParseTag(box.Tag, out param, out precision);
				binding.Box = box;
				binding.Precision = precision;
				binding.UnitType = param;
				box.EngineeringFormat = extension.Units.UnitsBase.Exponential(param);
				REXUnitsDisplayTypes type = extension.Units.UnitsBase.DisplayType(param);
				// A precision above 1 forces NUMBERS whatever the display type, so the branches
				// below only decide at precision 0 or 1.
				if (type == REXUnitsDisplayTypes.DT_TIME || precision > 1) {
					box.DataType = EditBox.EControlType.NUMBERS;
				} else if (type == REXUnitsDisplayTypes.DT_INTEGER) {
					box.DataType = EditBox.EControlType.INTEGER_NUMBERS;
				} else if (type == REXUnitsDisplayTypes.DT_BOOLEAN) {
					box.DataType = EditBox.EControlType.NATURAL_NUMBERS;
				} else {
					box.DataType = EditBox.EControlType.TEXT;
				}
				// An empty unit type (including a null Tag) or UC_Text always gives a text box,
				// overriding the choice above.
				if (param == "" || param == "UC_Text") {
					box.DataType = EditBox.EControlType.TEXT;
				}
				box.Separator = extension.Units.UnitsBase.DecimalSeparatorDisplay;
				string displayName = extension.Units.DisplayName(param, (double)precision);
				// The rounding step and the unit symbol both come from the unit type and precision
				// parsed from the Tag.
				box.RoundingIncrement = extension.Units.UnitsBase.Precision(param, (double)precision);
				box.UnitSymbol = displayName;
				box.RememberCorrect = true;
				if (key == "") {
					key = box.Name;
				}
				if (false == bindings.ContainsKey(key)) {
					bindings.Add(key, binding);
					return true;
				}
			}
			return false;
		}
		public bool SetRangeMaxByName(string name, bool check, double value) {
			return ApplyRangeMax(FindBinding(name), check, value);
		}
		public bool SetRangeMaxByIndex(int index, bool check, double value) {
			return ApplyRangeMax(FindBindingAt(index), check, value);
		}
		public bool SetRangeMaxByBox(EditBox box, bool check, double value) {
			return ApplyRangeMax(FindBinding(box), check, value);
		}
		/// <summary>
		/// The limit is given in internal units and turned into the box's display units with I2D
		/// before it is stored. The Display variants pass it through Units.Display instead, with no
		/// work context.
		/// </summary>
		private bool ApplyRangeMax(EditBinding binding, bool check, double value) {
			if (null != binding) {
				updating = true;
				binding.Box.RangeMaxCheck = check;
				if (contextWork == REXInterfaceType.REX_UNKNOW_INT) {
					binding.Box.RangeMax = extension.Units.I2D(value, binding.UnitType, (double)binding.Precision, contextWorkName);
				} else {
					binding.Box.RangeMax = extension.Units.I2D(value, binding.UnitType, (double)binding.Precision, contextWork);
				}
				updating = false;
				return true;
			}
			return false;
		}
		public bool SetDisplayRangeMaxByName(string name, bool check, double value) {
			return ApplyDisplayRangeMax(FindBinding(name), check, value);
		}
		public bool SetDisplayRangeMaxByIndex(int index, bool check, double value) {
			return ApplyDisplayRangeMax(FindBindingAt(index), check, value);
		}
		public bool SetDisplayRangeMaxByBox(EditBox box, bool check, double value) {
			return ApplyDisplayRangeMax(FindBinding(box), check, value);
		}
		private bool ApplyDisplayRangeMax(EditBinding binding, bool check, double value) {
			if (null != binding) {
				updating = true;
				binding.Box.RangeMaxCheck = check;
				binding.Box.RangeMax = extension.Units.Display(value, binding.UnitType, (double)binding.Precision);
				updating = false;
				return true;
			}
			return false;
		}
		public bool SetRangeMinByName(string name, bool check, double value) {
			return ApplyRangeMin(FindBinding(name), check, value);
		}
		public bool SetRangeMinByIndex(int index, bool check, double value) {
			return ApplyRangeMin(FindBindingAt(index), check, value);
		}
		public bool SetRangeMinByBox(EditBox box, bool check, double value) {
			return ApplyRangeMin(FindBinding(box), check, value);
		}
		/// <summary>
		/// Same steps as ApplyRangeMax, but for the lower limit.
		/// </summary>
		private bool ApplyRangeMin(EditBinding binding, bool check, double value) {
			if (null != binding) {
				updating = true;
				binding.Box.RangeMinCheck = check;
				if (contextWork == REXInterfaceType.REX_UNKNOW_INT) {
					binding.Box.RangeMin = extension.Units.I2D(value, binding.UnitType, (double)binding.Precision, contextWorkName);
				} else {
					binding.Box.RangeMin = extension.Units.I2D(value, binding.UnitType, (double)binding.Precision, contextWork);
				}
				updating = false;
				return true;
			}
			return false;
		}
		public bool SetDisplayRangeMinByName(string name, bool check, double value) {
			return ApplyDisplayRangeMin(FindBinding(name), check, value);
		}
		public bool SetDisplayRangeMinByIndex(int index, bool check, double value) {
			return ApplyDisplayRangeMin(FindBindingAt(index), check, value);
		}
		public bool SetDisplayRangeMinByBox(EditBox box, bool check, double value) {
			return ApplyDisplayRangeMin(FindBinding(box), check, value);
		}
		private bool ApplyDisplayRangeMin(EditBinding binding, bool check, double value) {
			if (null != binding) {
				updating = true;
				binding.Box.RangeMinCheck = check;
				binding.Box.RangeMin = extension.Units.Display(value, binding.UnitType, (double)binding.Precision);
				updating = false;
				return true;
			}
			return false;
		}
		[SpecialName]
		public int GetBindingCount() {
			return bindings.Count;
		}
		public double GetValueByName(string name) {
			return GetValue(FindBinding(name));
		}
		public double GetValueByIndex(int index) {
			return GetValue(FindBindingAt(index));
		}
		public double GetValueByBox(EditBox box) {
			return GetValue(FindBinding(box));
		}
		/// <summary>
		/// Returns 0 when the binding is missing, when the box is TEXT, or when its state is
		/// neither EDIT_VALUE_TOCHANGE nor CORRECT, so 0 cannot tell an invalid entry from a real
		/// zero. Otherwise the shown value is converted to internal units with D2I.
		/// </summary>
		private double GetValue(EditBinding binding) {
			if (null != binding) {
				EditBox o = binding.Box;
				if (o.GetState() == EControlState.EDIT_VALUE_TOCHANGE || o.GetState() == EControlState.CORRECT) {
					if (EditBox.EControlType.TEXT != o.DataType) {
						if (contextWork == REXInterfaceType.REX_UNKNOW_INT) {
							return extension.Units.D2I(o.GetValue(), binding.UnitType, (double)binding.Precision, contextWorkName);
						}
						return extension.Units.D2I(o.GetValue(), binding.UnitType, (double)binding.Precision, contextWork);
					}
				}
			}
			return 0d;
		}
		public double GetBaseValueByName(string name) {
			return GetBaseValue(FindBinding(name));
		}
		public double GetBaseValueByIndex(int index) {
			return GetBaseValue(FindBindingAt(index));
		}
		public double GetBaseValueByBox(EditBox box) {
			return GetBaseValue(FindBinding(box));
		}
		/// <summary>
		/// Same checks as GetValue, but the value is converted with Units.Base and no work context.
		/// </summary>
		private double GetBaseValue(EditBinding binding) {
			if (null != binding) {
				EditBox o = binding.Box;
				if (o.GetState() == EControlState.EDIT_VALUE_TOCHANGE || o.GetState() == EControlState.CORRECT) {
					if (EditBox.EControlType.TEXT != o.DataType) {
						return extension.Units.Base(o.GetValue(), binding.UnitType, (double)binding.Precision);
					}
				}
			}
			return 0d;
		}
		public bool SetValueByName(string name, double value) {
			return SetValue(FindBinding(name), value);
		}
		public bool SetValueByIndex(int index, double value) {
			return SetValue(FindBindingAt(index), value);
		}
		public bool SetValueByBox(EditBox box, double value) {
			return SetValue(FindBinding(box), value);
		}
		/// <summary>
		/// TEXT boxes are refused with false. Otherwise the value is treated as internal units and
		/// converted with I2D before it is written.
		/// </summary>
		private bool SetValue(EditBinding binding, double value) {
			if (null != binding) {
				EditBox o = binding.Box;
				if (EditBox.EControlType.TEXT != o.DataType) {
					updating = true;
					if (contextWork == REXInterfaceType.REX_UNKNOW_INT) {
						o.SetValue(extension.Units.I2D(value, binding.UnitType, (double)binding.Precision, contextWorkName));
					} else {
						o.SetValue(extension.Units.I2D(value, binding.UnitType, (double)binding.Precision, contextWork));
					}
					updating = false;
					return true;
				}
			}
			return false;
		}
		public bool SetDisplayValueByName(string name, double value) {
			return SetDisplayValue(FindBinding(name), value);
		}
		public bool SetDisplayValueByIndex(int index, double value) {
			return SetDisplayValue(FindBindingAt(index), value);
		}
		public bool SetDisplayValueByBox(EditBox box, double value) {
			return SetDisplayValue(FindBinding(box), value);
		}
		/// <summary>
		/// Same checks as SetValue, but the value is converted with Units.Display and no work
		/// context.
		/// </summary>
		private bool SetDisplayValue(EditBinding binding, double value) {
			if (null != binding) {
				EditBox o = binding.Box;
				if (EditBox.EControlType.TEXT != o.DataType) {
					updating = true;
					o.SetValue(extension.Units.Display(value, binding.UnitType, (double)binding.Precision));
					updating = false;
					return true;
				}
			}
			return false;
		}
		public double GetRawValueByName(string name) {
			return GetRawValue(FindBinding(name));
		}
		public double GetRawValueByIndex(int index) {
			return GetRawValue(FindBindingAt(index));
		}
		public double GetRawValueByBox(EditBox box) {
			return GetRawValue(FindBinding(box));
		}
		/// <summary>
		/// Returns the number exactly as the box holds it, with no unit conversion, behind the same
		/// state and type checks as GetValue.
		/// </summary>
		private double GetRawValue(EditBinding binding) {
			if (null != binding) {
				EditBox o = binding.Box;
				if (o.GetState() == EControlState.EDIT_VALUE_TOCHANGE || o.GetState() == EControlState.CORRECT) {
					if (EditBox.EControlType.TEXT != o.DataType) {
						return o.GetValue();
					}
				}
			}
			return 0d;
		}
		public bool SetRawValueByName(string name, double value) {
			return SetRawValue(FindBinding(name), value);
		}
		public bool SetRawValueByIndex(int index, double value) {
			return SetRawValue(FindBindingAt(index), value);
		}
		public bool SetRawValueByBox(EditBox box, double value) {
			return SetRawValue(FindBinding(box), value);
		}
		/// <summary>
		/// Writes the value with no conversion. Like the other numeric setters, it refuses TEXT
		/// boxes and raises updating around the write.
		/// </summary>
		private bool SetRawValue(EditBinding binding, double value) {
			if (null != binding) {
				EditBox o = binding.Box;
				if (EditBox.EControlType.TEXT != o.DataType) {
					updating = true;
					o.SetValue(value);
					updating = false;
					return true;
				}
			}
			return false;
		}
		public string GetTextByName(string name) {
			return GetText(FindBinding(name));
		}
		public string GetTextByIndex(int index) {
			return GetText(FindBindingAt(index));
		}
		public string GetTextByBox(EditBox box) {
			return GetText(FindBinding(box));
		}
		private string GetText(EditBinding binding) {
			if (null != binding) {
				EditBox o = binding.Box;
				return o.Text;
			}
			return "";
		}
		public string SetTextByName(string name, string text) {
			return SetText(FindBinding(name), text);
		}
		public string SetTextByIndex(int index, string text) {
			return SetText(FindBindingAt(index), text);
		}
		public string SetTextByBox(EditBox box, string text) {
			return SetText(FindBinding(box), text);
		}
		/// <summary>
		/// Writes to any box type and does not raise updating around the write, unlike the numeric
		/// setters. The result is an empty string in every case.
		/// </summary>
		private string SetText(EditBinding binding, string text) {
			if (null != binding) {
				EditBox o = binding.Box;
				o.SetValue(text);
			}
			return "";
		}
		/// <summary>
		/// The index is the key's position in the dictionary's enumeration, or -1 if absent. The
		/// ByIndex methods count the same way.
		/// </summary>
		public int GetIndexOfName(string name) {
			return IndexOfName(name);
		}
		public int GetIndexOfBox(EditBox box) {
			return IndexOfBox(box);
		}
		/// <summary>
		/// Raises ValueEdited only when the box state is EDIT_VALUE_TOCHANGE and not CORRECT, and
		/// ValueChanged otherwise; both pass the box's enumeration position and its text. updating
		/// is held during the call so writes made from a handler do not re-enter, and it is cleared
		/// afterwards.
		/// </summary>
		private void OnTextChanged(object editBox, System.EventArgs e) {
			if (false == updating) {
				updating = true;
				EditBox o = (EditBox)editBox;
				int boxIndex = GetIndexOfBox(o);
				if (0 <= boxIndex) {
					if (o.GetState() != EControlState.EDIT_VALUE_TOCHANGE || o.GetState() == EControlState.CORRECT) {
						if (null != ValueChanged) {
							ValueChanged(editBox, boxIndex, o.Text);
						}
					} else {
						if (null != ValueEdited) {
							ValueEdited(editBox, boxIndex, o.Text);
						}
					}
				}
			}
			updating = false;
		}
		/// <summary>
		/// Sets updating so that the next TextChanged raises no event. That call, or any numeric
		/// setter, clears the flag again.
		/// </summary>
		private void OnEnabledChanged(object editBox, EventArgs e) {
			updating = true;
		}
		private void OnLostFocus(object sender, System.EventArgs e) {
			EditBox o = (EditBox)sender;
			int boxIndex = GetIndexOfBox(o);
			if (0 <= boxIndex) {
				if (null != ValueCommitted) {
					ValueCommitted(sender, boxIndex);
				}
			}
		}
		/// <summary>
		/// Return commits the value the same way as leaving the box.
		/// </summary>
		private void OnPreviewKeyDown(object sender, PreviewKeyDownEventArgs e) {
			if (Keys.Return == e.KeyCode) {
				OnLostFocus(sender, e);
			}
		}
		/// <summary>
		/// Matches by box name, not by key or by reference, so a box stored under a custom key is
		/// still found. When two bound boxes share a name, the first one enumerated wins.
		/// </summary>
		private EditBinding FindBinding(EditBox box) {
			Dictionary<string, EditBinding>.Enumerator enumerator = bindings.GetEnumerator();
			while (enumerator.MoveNext()) {
				KeyValuePair<string, EditBinding> pair = enumerator.Current;
				EditBinding result = pair.Value;
				if (0 == result.Box.Name.CompareTo(box.Name)) {
					return result;
				}
			}
			return null;
		}
		/// <summary>
		/// Looks up by key only, so a box bound under a custom key is not found here by its name.
		/// </summary>
		private EditBinding FindBinding(string name) {
			EditBinding result = null;
			if (bindings.TryGetValue(name, out result)) {
				return result;
			}
			return null;
		}
		/// <summary>
		/// Walks the enumeration up to the index. An index out of range gives null, which the
		/// callers turn into false, 0 or an empty string.
		/// </summary>
		private EditBinding FindBindingAt(int index) {
			if (index >= 0 && index < bindings.Count) {
				Dictionary<string, EditBinding>.Enumerator e = bindings.GetEnumerator();
				int position = 0;
				while (e.MoveNext()) {
					if (position == index) {
						return e.Current.Value;
					}
					position++;
				}
			}
			return null;
		}
		/// <summary>
		/// Counts positions from 0 in enumeration order and returns -1 when no bound box has that
		/// name.
		/// </summary>
		private int IndexOfBox(EditBox box) {
			Dictionary<string, EditBinding>.Enumerator enumerator = bindings.GetEnumerator();
			int position = -1;
			while (enumerator.MoveNext()) {
				position++;
				KeyValuePair<string, EditBinding> pair = enumerator.Current;
				EditBinding value = pair.Value;
				if (0 == value.Box.Name.CompareTo(box.Name)) {
					return position;
				}
			}
			return -1;
		}
		private int IndexOfName(string name) {
			Dictionary<string, EditBinding>.Enumerator enumerator = bindings.GetEnumerator();
			int position = -1;
			while (enumerator.MoveNext()) {
				position++;
				if (enumerator.Current.Key == name) {
					return position;
				}
			}
			return -1;
		}
		/// <summary>
		/// Splits the Tag into a unit type taken before the first space, comma or dot, and a
		/// precision taken from the first digit after it. A null Tag gives "" and 1, and a Tag that
		/// starts with a separator gives an empty unit type.
		/// </summary>
		private void ParseTag(object tag, out string prefix, out int precision) {
			int separatorIndex = 0;
			prefix = "";
			precision = 1;
			if (null != tag) {
				string text = tag.ToString();
				prefix = text;
				separatorIndex = 0;
				// Stops at the first space, comma or dot. If none is found, separatorIndex ends at the
				// length, so the digit search below never runs.
				while (separatorIndex < text.ToString().Length) {
					string character = text.Substring(separatorIndex, 1);
					if (" " == character || "," == character || "." == character) {
						if (separatorIndex >= 1) {
							prefix = text.Substring(0, separatorIndex);
						} else {
							prefix = "";
						}
						break;
					}
					separatorIndex++;
				}
				// Only one character is parsed, so "X 12" yields 1, not 12. Each failed TryParse
				// writes 0 into precision, so "X,a" ends with precision 0.
				for (int i = separatorIndex + 1; i < text.Length; i++) {
					string s = text.Substring(i, 1);
					if (int.TryParse(s, out precision)) {
						return;
					}
				}
			}
		}
	}
}
