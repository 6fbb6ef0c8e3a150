// The program's own missing code: the unit-aware numeric edit box of the module pages
// (Autodesk.REX.Controls.REXEditBox). It holds its value in display units; REX.Common.REXDFM converts
// that value to and from the program's base units. An entry that is not a number of its type, is out
// of its range or fails the user validation is refused: the value stays, and on leaving the box the
// last correct text comes back (RememberCorrect).
using System;
using System.Collections.Generic;
using System.ComponentModel;
using System.Drawing;
using System.Globalization;
using System.Windows.Forms;
using Autodesk.REX.Controls.Common;

namespace Autodesk.REX.Controls
{
	public class REXEditBox : TextBox, IUnitObject, IUnitObject2, IUnitObject3
	{
		private static int instanceCount;
		private readonly string uniqueId;

		private EControlType dataType = EControlType.Double;
		private EOnDisable onDisableAction = EOnDisable.Keep;
		private EFractialRound roundingFractional = EFractialRound.None;
		private double roundingIncrement;
		private string separator = ".";
		private bool engineeringFormat;
		private string unitSymbol = "";
		private bool complex;
		private string complexSeparator = ";";
		private bool complexSpaceSeparator;
		private bool complexUnitOnEnd;
		private int minTokens;
		private int maxTokens;
		private string correctValue = "";
		private bool correctKnown;
		private double correctNumber;
		private List<double> correctList = new List<double>();
		private bool rememberCorrect = true;
		private bool originalTextOnEnter;
		private double epsilon;
		private string invalidCharacters = "";
		private double rangeMin;
		private double rangeMax;
		private bool rangeMinCheck;
		private bool rangeMaxCheck;
		private Color colorBackgroundStandard = SystemColors.Window;
		private Color colorBackgroundNeutral = SystemColors.Window;
		private Color colorBackgroundDisabled = SystemColors.Control;
		private Color colorBackgroundError = Color.FromArgb(255, 200, 200);

		private double value;
		private List<double> complexValues = new List<double>();
		private EControlState state = EControlState.Undefined;
		private bool updating;
		private string textOnEnter;
		private string textBeforeDisable;
		private UserValidation userValidation;
		private UserValidationComplex userValidationComplex;

		public REXEditBox()
		{
			uniqueId = (++instanceCount).ToString(CultureInfo.InvariantCulture);
		}

		#region Properties

		[DefaultValue(EControlType.Double)]
		public EControlType DataType
		{
			get { return dataType; }
			set { dataType = value; RefreshText(); }
		}

		[DefaultValue(EOnDisable.Keep)]
		public EOnDisable OnDisableAction
		{
			get { return onDisableAction; }
			set { onDisableAction = value; }
		}

		[DefaultValue(EFractialRound.None)]
		public EFractialRound RoundingFractional
		{
			get { return roundingFractional; }
			set { roundingFractional = value; RefreshText(); }
		}

		/// <summary>The increment the shown value is rounded to (0.01: two decimals); 0 for none.</summary>
		public double RoundingIncrement
		{
			get { return roundingIncrement; }
			set { roundingIncrement = Math.Abs(value); RefreshText(); }
		}

		/// <summary>The decimal separator that the box shows and reads.</summary>
		public string Separator
		{
			get { return separator; }
			set { separator = string.IsNullOrEmpty(value) ? "." : value; RefreshText(); }
		}

		public bool EngineeringFormat
		{
			get { return engineeringFormat; }
			set { engineeringFormat = value; RefreshText(); }
		}

		/// <summary>The display unit's symbol; an entry may end with it.</summary>
		public string UnitSymbol
		{
			get { return unitSymbol; }
			set { unitSymbol = value ?? ""; RefreshText(); }
		}

		/// <summary>True when the box holds a list of values.</summary>
		public bool Complex
		{
			get { return complex; }
			set { complex = value; }
		}

		public string ComplexSeparator
		{
			get { return complexSeparator; }
			set { complexSeparator = string.IsNullOrEmpty(value) ? ";" : value; }
		}

		/// <summary>True when a space also separates the values of a complex entry.</summary>
		public bool ComplexSpaceSeparator
		{
			get { return complexSpaceSeparator; }
			set { complexSpaceSeparator = value; }
		}

		/// <summary>True when a complex entry shows the unit symbol once, after its last value.</summary>
		public bool ComplexUnitOnEnd
		{
			get { return complexUnitOnEnd; }
			set { complexUnitOnEnd = value; }
		}

		/// <summary>The fewest values of a complex entry (0: no limit).</summary>
		public int MinTokens
		{
			get { return minTokens; }
			set { minTokens = value; }
		}

		/// <summary>The most values of a complex entry (0: no limit).</summary>
		public int MaxTokens
		{
			get { return maxTokens; }
			set { maxTokens = value; }
		}

		/// <summary>The last correct text.</summary>
		public string CorrectValue
		{
			get { return correctValue; }
			set { correctValue = value ?? ""; correctKnown = false; }
		}

		/// <summary>True when a refused entry gives way to the last correct text on leaving the box.</summary>
		[DefaultValue(true)]
		public bool RememberCorrect
		{
			get { return rememberCorrect; }
			set { rememberCorrect = value; }
		}

		/// <summary>True when Escape brings back the text the box had when it was entered.</summary>
		public bool OriginalTextOnEnter
		{
			get { return originalTextOnEnter; }
			set { originalTextOnEnter = value; }
		}

		/// <summary>The tolerance of the range checks.</summary>
		public double Epsilon
		{
			get { return epsilon; }
			set { epsilon = Math.Abs(value); }
		}

		/// <summary>Characters that cannot be typed into the box.</summary>
		public string InvalidCharacters
		{
			get { return invalidCharacters; }
			set { invalidCharacters = value ?? ""; }
		}

		public double RangeMin
		{
			get { return rangeMin; }
			set { rangeMin = value; }
		}

		public double RangeMax
		{
			get { return rangeMax; }
			set { rangeMax = value; }
		}

		public bool RangeMinCheck
		{
			get { return rangeMinCheck; }
			set { rangeMinCheck = value; }
		}

		public bool RangeMaxCheck
		{
			get { return rangeMaxCheck; }
			set { rangeMaxCheck = value; }
		}

		public Color ColorBackgroundStandard
		{
			get { return colorBackgroundStandard; }
			set { colorBackgroundStandard = value; UpdateColor(); }
		}

		public Color ColorBackgroundNeutral
		{
			get { return colorBackgroundNeutral; }
			set { colorBackgroundNeutral = value; UpdateColor(); }
		}

		public Color ColorBackgroundDisabled
		{
			get { return colorBackgroundDisabled; }
			set { colorBackgroundDisabled = value; UpdateColor(); }
		}

		public Color ColorBackgroundError
		{
			get { return colorBackgroundError; }
			set { colorBackgroundError = value; UpdateColor(); }
		}

		[Browsable(false), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
		public EControlState ControlState
		{
			get { return state; }
		}

		#endregion

		#region IUnitObject

		public string GetUniqueName()
		{
			return (string.IsNullOrEmpty(Name) ? GetType().Name : Name) + "#" + uniqueId;
		}

		public EControlState GetState()
		{
			return state;
		}

		/// <summary>Back to the default display settings; a refused entry is cleared, a correct value stays.</summary>
		public virtual void Reset()
		{
			if (state == EControlState.Error)
			{
				state = EControlState.Undefined;
				WriteText("");
			}
			dataType = EControlType.Double;
			roundingFractional = EFractialRound.None;
			roundingIncrement = 0;
			separator = ".";
			engineeringFormat = false;
			unitSymbol = "";
			rangeMinCheck = false;
			rangeMaxCheck = false;
			RefreshText();
		}

		/// <summary>The last correct value, in display units.</summary>
		public double GetValue()
		{
			return value;
		}

		/// <summary>Shows a value given in display units.</summary>
		public void SetValue(double value)
		{
			this.value = value;
			complexValues = new List<double> { value };
			state = EControlState.Ok;
			WriteText(FormatValue(value));
			RememberText();
		}

		/// <summary>
		/// Takes a text as if it were typed: a correct one is committed, a refused one stays shown in the
		/// Error state (the value does not change).
		/// </summary>
		public void SetValue(string text)
		{
			text = text ?? "";
			if (Text == text)
				EvaluateText();
			else
				Text = text;
			if (state == EControlState.Ok)
				Commit();
		}

		public List<double> GetComplexDoubleValue()
		{
			return new List<double>(complex ? complexValues : new List<double> { value });
		}

		public void SetComplexValue(List<double> values)
		{
			complexValues = values == null ? new List<double>() : new List<double>(values);
			value = complexValues.Count > 0 ? complexValues[0] : 0;
			state = EControlState.Ok;
			WriteText(FormatComplex(complexValues));
			RememberText();
		}

		public void SetUserValidation(UserValidation function)
		{
			userValidation = function;
		}

		public void SetUserValidationComplex(UserValidationComplex function)
		{
			userValidationComplex = function;
		}

		public void AddTextChangedHandler(EventHandler handler)
		{
			TextChanged += handler;
		}

		public void AddLostFocusHandler(EventHandler handler)
		{
			LostFocus += handler;
		}

		public void AddEnabledChangedHandler(EventHandler handler)
		{
			EnabledChanged += handler;
		}

		/// <summary>True when a value in display units would be taken (type, range, user validation).</summary>
		public bool ValidateValue(double value)
		{
			return CheckValue(value);
		}

		/// <summary>True when a typed text would be taken, without showing the result.</summary>
		public bool ValidateValue(string text)
		{
			double parsed;
			List<double> parsedList;
			return Evaluate(text, out parsed, out parsedList);
		}

		/// <summary>Checks a text as an entry and shows the result (state and colour); true when it is taken.</summary>
		public virtual bool ValidateControl(string text)
		{
			double parsed;
			List<double> parsedList;
			bool valid = Evaluate(text, out parsed, out parsedList);
			if (text == Text)
				EvaluateText();
			return valid;
		}

		#endregion

		#region Checking and committing

		/// <summary>Reads a text as the box would; false when it must be refused.</summary>
		private bool Evaluate(string text, out double parsed, out List<double> parsedList)
		{
			parsed = 0;
			parsedList = new List<double>();
			if (text == null)
				text = "";
			foreach (char c in invalidCharacters)
			{
				if (text.IndexOf(c) >= 0)
					return false;
			}
			if (dataType == EControlType.Text)
				return true;
			if (complex)
			{
				string unit = complexUnitOnEnd ? unitSymbol : "";
				string all = text.Trim();
				if (unit.Length > 0 && all.EndsWith(unit, StringComparison.Ordinal))
					all = all.Substring(0, all.Length - unit.Length);
				List<string> separators = new List<string> { complexSeparator };
				if (complexSpaceSeparator)
					separators.Add(" ");
				foreach (string token in all.Split(separators.ToArray(), StringSplitOptions.RemoveEmptyEntries))
				{
					double v;
					if (!ReadNumber(token, out v) || !CheckRange(v))
						return false;
					parsedList.Add(v);
				}
				if (parsedList.Count == 0 || (minTokens > 0 && parsedList.Count < minTokens) || (maxTokens > 0 && parsedList.Count > maxTokens))
					return false;
				parsed = parsedList[0];
				return userValidationComplex == null || userValidationComplex(parsedList, this);
			}
			if (!ReadNumber(text, out parsed))
				return false;
			parsedList.Add(parsed);
			return CheckValue(parsed);
		}

		private bool ReadNumber(string text, out double parsed)
		{
			if (!NumberText.TryParse(text, separator, unitSymbol, out parsed))
				return false;
			if (dataType == EControlType.Integer && Math.Abs(parsed - Math.Round(parsed)) > 1e-9)
				return false;
			return true;
		}

		private bool CheckRange(double v)
		{
			if (rangeMinCheck && v < rangeMin - epsilon)
				return false;
			if (rangeMaxCheck && v > rangeMax + epsilon)
				return false;
			return true;
		}

		private bool CheckValue(double v)
		{
			if (dataType == EControlType.Integer && Math.Abs(v - Math.Round(v)) > 1e-9)
				return false;
			if (!CheckRange(v))
				return false;
			return complex ? (userValidationComplex == null || userValidationComplex(new List<double> { v }, this))
				: (userValidation == null || userValidation(v, this));
		}

		/// <summary>
		/// Ends an entry: a correct one is taken and shown rounded, a refused one gives way to the last
		/// correct text when RememberCorrect is set (the value never changes on a refused entry).
		/// </summary>
		public virtual bool Commit()
		{
			if (state == EControlState.Error)
			{
				if (rememberCorrect)
					RestoreCorrectText();
				return false;
			}
			if (state == EControlState.Ok)
			{
				if (dataType != EControlType.Text)
					WriteText(complex ? FormatComplex(complexValues) : FormatValue(value));
				RememberText();
			}
			return true;
		}

		/// <summary>Keeps the shown text as the last correct one, with its value.</summary>
		private void RememberText()
		{
			correctValue = Text;
			correctNumber = value;
			correctList = new List<double>(complexValues);
			correctKnown = true;
		}

		/// <summary>Shows the last correct text again, with its value.</summary>
		private void RestoreCorrectText()
		{
			double parsed;
			List<double> parsedList;
			if (correctKnown)
			{
				value = correctNumber;
				complexValues = new List<double>(correctList);
				state = EControlState.Ok;
			}
			else if (Evaluate(correctValue, out parsed, out parsedList))
			{
				value = parsed;
				complexValues = parsedList;
				state = EControlState.Ok;
			}
			else
			{
				state = EControlState.Undefined;
			}
			WriteText(correctValue);
		}

		#endregion

		#region Text

		private int Denominator
		{
			get { return (int)roundingFractional; }
		}

		private string FormatValue(double v)
		{
			if (dataType == EControlType.Text)
				return v.ToString(CultureInfo.InvariantCulture);
			return NumberText.Format(v, dataType, roundingIncrement, Denominator, engineeringFormat, separator);
		}

		private string FormatComplex(List<double> values)
		{
			string join = complexSeparator == " " ? " " : complexSeparator + (complexSpaceSeparator ? " " : "");
			List<string> parts = new List<string>();
			foreach (double v in values)
				parts.Add(FormatValue(v));
			string text = string.Join(join, parts.ToArray());
			if (complexUnitOnEnd && unitSymbol.Length > 0 && text.Length > 0)
				text += " " + unitSymbol;
			return text;
		}

		/// <summary>A value in display units written as the box shows it.</summary>
		public string ValueFormat(double v)
		{
			return FormatValue(v);
		}

		/// <summary>A typed text written as the box shows it; a text that is no number stays as it is.</summary>
		public string ValueFormat(string text)
		{
			double parsed = ValueParse(text);
			return double.IsNaN(parsed) ? text : FormatValue(parsed);
		}

		/// <summary>A text read as the box reads it; NaN when it is not a number.</summary>
		public double ValueParse(string text)
		{
			double parsed;
			return NumberText.TryParse(text, separator, unitSymbol, out parsed) ? parsed : double.NaN;
		}

		/// <summary>Writes the text without taking it as an entry.</summary>
		private void WriteText(string text)
		{
			updating = true;
			try
			{
				Text = text;
			}
			finally
			{
				updating = false;
			}
			UpdateColor();
		}

		/// <summary>Shows the value again after a display setting changed.</summary>
		private void RefreshText()
		{
			if (state == EControlState.Ok && dataType != EControlType.Text && Text.Length > 0)
			{
				WriteText(complex ? FormatComplex(complexValues) : FormatValue(value));
				RememberText();
			}
		}

		private void UpdateColor()
		{
			if (!Enabled)
			{
				if (onDisableAction == EOnDisable.Gray)
					BackColor = colorBackgroundDisabled;
				return;
			}
			if (state == EControlState.Error)
				BackColor = colorBackgroundError;
			else if (state == EControlState.Undefined && Text.Length == 0)
				BackColor = colorBackgroundNeutral;
			else
				BackColor = colorBackgroundStandard;
		}

		#endregion

		#region Events

		protected override void OnTextChanged(EventArgs e)
		{
			if (!updating)
				EvaluateText();
			base.OnTextChanged(e);
		}

		/// <summary>Reads the shown text: a correct entry becomes the value, a refused one sets Error.</summary>
		private void EvaluateText()
		{
			double parsed;
			List<double> parsedList;
			if (Text.Trim().Length == 0 && !correctKnown && dataType != EControlType.Text)
			{
				// nothing entered yet: neither a value nor an error
				state = EControlState.Undefined;
			}
			else if (Evaluate(Text, out parsed, out parsedList))
			{
				state = EControlState.Ok;
				value = parsed;
				complexValues = parsedList;
			}
			else
			{
				state = EControlState.Error;
			}
			UpdateColor();
		}

		protected override void OnEnter(EventArgs e)
		{
			textOnEnter = Text;
			base.OnEnter(e);
		}

		protected override void OnValidating(CancelEventArgs e)
		{
			Commit();
			base.OnValidating(e);
		}

		protected override void OnLeave(EventArgs e)
		{
			Commit();
			base.OnLeave(e);
		}

		protected override void OnKeyPress(KeyPressEventArgs e)
		{
			if (!char.IsControl(e.KeyChar) && invalidCharacters.IndexOf(e.KeyChar) >= 0)
				e.Handled = true;
			base.OnKeyPress(e);
		}

		protected override void OnKeyDown(KeyEventArgs e)
		{
			if (e.KeyCode == Keys.Return)
			{
				Commit();
			}
			else if (e.KeyCode == Keys.Escape && originalTextOnEnter && textOnEnter != null)
			{
				Text = textOnEnter;
				e.Handled = true;
			}
			base.OnKeyDown(e);
		}

		protected override void OnEnabledChanged(EventArgs e)
		{
			if (!Enabled)
			{
				switch (onDisableAction)
				{
					case EOnDisable.Clear:
						textBeforeDisable = Text;
						WriteText("");
						break;
					case EOnDisable.RestoreCorrect:
						RestoreCorrectText();
						break;
					case EOnDisable.Hide:
						Visible = false;
						break;
				}
			}
			else
			{
				if (onDisableAction == EOnDisable.Clear && textBeforeDisable != null)
				{
					WriteText(textBeforeDisable);
					textBeforeDisable = null;
				}
				else if (onDisableAction == EOnDisable.Hide)
				{
					Visible = true;
				}
			}
			UpdateColor();
			base.OnEnabledChanged(e);
		}

		#endregion
	}
}
