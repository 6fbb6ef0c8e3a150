// The program's own missing code: the unit-aware combo box of the module pages
// (Autodesk.REX.Controls.REXComboBox). It offers a list of values; in TextBoxMode its EditBox lies over
// the list and takes a typed value instead. Its value, in display units, is the typed value or the
// selected item read as a number; REX.Common.REXDFM converts it like an edit box's.
using System;
using System.Collections.Generic;
using System.ComponentModel;
using System.Drawing;
using System.Windows.Forms;
using Autodesk.REX.Controls.Common;

namespace Autodesk.REX.Controls
{
	public class REXComboBox : ComboBox, IUnitObject, IUnitObject2, IUnitObject3
	{
		private readonly REXEditBox editBox;
		private bool textBoxMode;
		private bool listValidation;
		private int dropDownWidthLimit;
		private EOnDisable onDisableAction = EOnDisable.Keep;

		public REXComboBox()
		{
			editBox = new REXEditBox();
			editBox.BorderStyle = BorderStyle.None;
			editBox.Visible = false;
			editBox.TextChanged += delegate { if (textBoxMode) OnTextChanged(EventArgs.Empty); };
			Controls.Add(editBox);
			PlaceEditBox();
		}

		#region Properties

		/// <summary>The edit box that takes a typed value in TextBoxMode.</summary>
		[Browsable(false), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
		public REXEditBox EditBox
		{
			get { return editBox; }
		}

		/// <summary>True when a value is typed in the edit box rather than chosen from the list.</summary>
		public bool TextBoxMode
		{
			get { return textBoxMode; }
			set
			{
				textBoxMode = value;
				editBox.Visible = value;
				PlaceEditBox();
				if (value)
					editBox.BringToFront();
			}
		}

		/// <summary>True when a chosen item must also pass the range and user validation.</summary>
		public bool ListValidation
		{
			get { return listValidation; }
			set { listValidation = value; }
		}

		/// <summary>The widest the drop-down list grows to fit its items (0: the box's width).</summary>
		public int DropDownWidthLimit
		{
			get { return dropDownWidthLimit; }
			set { dropDownWidthLimit = value; }
		}

		public EControlType DataType
		{
			get { return editBox.DataType; }
			set { editBox.DataType = value; }
		}

		public EOnDisable OnDisableAction
		{
			get { return onDisableAction; }
			set { onDisableAction = value; editBox.OnDisableAction = value; }
		}

		public EFractialRound RoundingFractional
		{
			get { return editBox.RoundingFractional; }
			set { editBox.RoundingFractional = value; }
		}

		public double RoundingIncrement
		{
			get { return editBox.RoundingIncrement; }
			set { editBox.RoundingIncrement = value; }
		}

		public string Separator
		{
			get { return editBox.Separator; }
			set { editBox.Separator = value; }
		}

		/// <summary>A value in display units written as the box shows it.</summary>
		public string ValueFormat(double v)
		{
			return editBox.ValueFormat(v);
		}

		/// <summary>A typed text written as the box shows it; a text that is no number stays as it is.</summary>
		public string ValueFormat(string text)
		{
			return editBox.ValueFormat(text);
		}

		/// <summary>A text read as the box reads it; NaN when it is not a number.</summary>
		public double ValueParse(string text)
		{
			return editBox.ValueParse(text);
		}

		public bool EngineeringFormat
		{
			get { return editBox.EngineeringFormat; }
			set { editBox.EngineeringFormat = value; }
		}

		public string UnitSymbol
		{
			get { return editBox.UnitSymbol; }
			set { editBox.UnitSymbol = value; }
		}

		public bool Complex
		{
			get { return editBox.Complex; }
			set { editBox.Complex = value; }
		}

		public string ComplexSeparator
		{
			get { return editBox.ComplexSeparator; }
			set { editBox.ComplexSeparator = value; }
		}

		public bool ComplexSpaceSeparator
		{
			get { return editBox.ComplexSpaceSeparator; }
			set { editBox.ComplexSpaceSeparator = value; }
		}

		public bool ComplexUnitOnEnd
		{
			get { return editBox.ComplexUnitOnEnd; }
			set { editBox.ComplexUnitOnEnd = value; }
		}

		public int MinTokens
		{
			get { return editBox.MinTokens; }
			set { editBox.MinTokens = value; }
		}

		public int MaxTokens
		{
			get { return editBox.MaxTokens; }
			set { editBox.MaxTokens = value; }
		}

		public string CorrectValue
		{
			get { return editBox.CorrectValue; }
			set { editBox.CorrectValue = value; }
		}

		public bool RememberCorrect
		{
			get { return editBox.RememberCorrect; }
			set { editBox.RememberCorrect = value; }
		}

		public bool OriginalTextOnEnter
		{
			get { return editBox.OriginalTextOnEnter; }
			set { editBox.OriginalTextOnEnter = value; }
		}

		public double Epsilon
		{
			get { return editBox.Epsilon; }
			set { editBox.Epsilon = value; }
		}

		public string InvalidCharacters
		{
			get { return editBox.InvalidCharacters; }
			set { editBox.InvalidCharacters = value; }
		}

		public double RangeMin
		{
			get { return editBox.RangeMin; }
			set { editBox.RangeMin = value; }
		}

		public double RangeMax
		{
			get { return editBox.RangeMax; }
			set { editBox.RangeMax = value; }
		}

		public bool RangeMinCheck
		{
			get { return editBox.RangeMinCheck; }
			set { editBox.RangeMinCheck = value; }
		}

		public bool RangeMaxCheck
		{
			get { return editBox.RangeMaxCheck; }
			set { editBox.RangeMaxCheck = value; }
		}

		public Color ColorBackgroundStandard
		{
			get { return editBox.ColorBackgroundStandard; }
			set { editBox.ColorBackgroundStandard = value; }
		}

		public Color ColorBackgroundDisabled
		{
			get { return editBox.ColorBackgroundDisabled; }
			set { editBox.ColorBackgroundDisabled = value; }
		}

		#endregion

		#region IUnitObject

		public string GetUniqueName()
		{
			return (string.IsNullOrEmpty(Name) ? GetType().Name : Name) + "#" + editBox.GetUniqueName();
		}

		/// <summary>The typed text in TextBoxMode, else the combo box's text.</summary>
		string IUnitObject.Text
		{
			get { return textBoxMode ? editBox.Text : Text; }
			set
			{
				if (textBoxMode)
					editBox.Text = value;
				else
					Text = value;
			}
		}

		public EControlState GetState()
		{
			if (textBoxMode)
				return editBox.GetState();
			if (SelectedIndex < 0)
				return EControlState.Undefined;
			if (DataType == EControlType.Text)
				return EControlState.Ok;
			double v;
			if (!ReadItem(out v))
				return EControlState.Error;
			return !listValidation || ValidateValue(v) ? EControlState.Ok : EControlState.Error;
		}

		public void Reset()
		{
			editBox.Reset();
		}

		/// <summary>The value in display units: the typed one, or the chosen item's.</summary>
		public double GetValue()
		{
			double v;
			if (!textBoxMode && ReadItem(out v))
				return v;
			return editBox.GetValue();
		}

		/// <summary>Shows a value in display units: typed, or by choosing the item that holds it.</summary>
		public void SetValue(double value)
		{
			editBox.SetValue(value);
			if (textBoxMode)
				return;
			for (int i = 0; i < Items.Count; i++)
			{
				double v;
				if (ReadText(GetItemText(Items[i]), out v) && Math.Abs(v - value) <= Math.Max(Epsilon, 1e-9 * Math.Max(1, Math.Abs(value))))
				{
					SelectedIndex = i;
					return;
				}
			}
		}

		public void SetValue(string text)
		{
			if (textBoxMode)
				editBox.SetValue(text);
			else
				SelectedIndex = FindStringExact(text);
		}

		public List<double> GetComplexDoubleValue()
		{
			return textBoxMode ? editBox.GetComplexDoubleValue() : new List<double> { GetValue() };
		}

		public void SetComplexValue(List<double> values)
		{
			editBox.SetComplexValue(values);
		}

		public void SetUserValidation(UserValidation function)
		{
			editBox.SetUserValidation(function);
		}

		public void SetUserValidationComplex(UserValidationComplex function)
		{
			editBox.SetUserValidationComplex(function);
		}

		public void AddTextChangedHandler(EventHandler handler)
		{
			TextChanged += handler;
			SelectedIndexChanged += handler;
		}

		public void AddLostFocusHandler(EventHandler handler)
		{
			LostFocus += handler;
			editBox.LostFocus += handler;
		}

		public void AddEnabledChangedHandler(EventHandler handler)
		{
			EnabledChanged += handler;
		}

		public bool ValidateValue(double value)
		{
			return editBox.ValidateValue(value);
		}

		/// <summary>True when a typed text would be taken, without showing the result.</summary>
		public bool ValidateValue(string text)
		{
			return editBox.ValidateValue(text);
		}

		public virtual bool ValidateControl(string text)
		{
			return editBox.ValidateControl(text);
		}

		#endregion

		private bool ReadItem(out double v)
		{
			v = 0;
			return SelectedIndex >= 0 && SelectedIndex < Items.Count && ReadText(GetItemText(Items[SelectedIndex]), out v);
		}

		private bool ReadText(string text, out double v)
		{
			return NumberText.TryParse(text, Separator, UnitSymbol, out v);
		}

		private void PlaceEditBox()
		{
			if (editBox == null)
				return;
			int button = SystemInformation.VerticalScrollBarWidth;
			editBox.Location = new Point(2, 2);
			editBox.Width = Math.Max(10, ClientSize.Width - button - 4);
		}

		protected override void OnSizeChanged(EventArgs e)
		{
			base.OnSizeChanged(e);
			PlaceEditBox();
		}

		protected override void OnDropDown(EventArgs e)
		{
			if (dropDownWidthLimit > 0)
			{
				int width = Width;
				using (Graphics g = CreateGraphics())
				{
					foreach (object item in Items)
						width = Math.Max(width, (int)g.MeasureString(GetItemText(item), Font).Width + SystemInformation.VerticalScrollBarWidth);
				}
				DropDownWidth = Math.Min(width, Math.Max(Width, dropDownWidthLimit));
			}
			base.OnDropDown(e);
		}

		/// <summary>In TextBoxMode an item chosen from the list is taken as if it were typed.</summary>
		protected override void OnSelectedIndexChanged(EventArgs e)
		{
			if (textBoxMode && SelectedIndex >= 0)
				editBox.SetValue(GetItemText(Items[SelectedIndex]));
			base.OnSelectedIndexChanged(e);
		}

		protected override void OnEnabledChanged(EventArgs e)
		{
			editBox.Enabled = Enabled;
			if (!Enabled && onDisableAction == EOnDisable.Clear && !textBoxMode)
				SelectedIndex = -1;
			base.OnEnabledChanged(e);
		}
	}
}
