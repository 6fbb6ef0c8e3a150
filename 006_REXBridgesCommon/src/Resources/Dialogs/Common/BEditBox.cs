using System;
using System.ComponentModel;
using System.Windows.Forms;

using Autodesk.REX.Common;
using Autodesk.REX.Controls;
using Autodesk.REX.Controls.Common;

using DisplayDefinition = REX.Common.REXDFM.DisplayDefinition;
using static REX.Common.REXUnits;
using REX.Bridges.Common.Extension;
using REX.Bridges.Common.Geometry;
using REX.Bridges.Common.Utilities;

namespace REX.Bridges.Common.Resources.Dialogs.Common
{
	/// <summary>
	/// Represents a <see cref="REXEditBox"/> control that implements the <see cref="IBExtensionControl"/> and <see cref="IBUnitObjectExtensionControl"/> interfaces.
	/// <seealso cref="BExtensionControl"/>
	/// <seealso cref="BUnitObjectExtensionControl"/>
	/// </summary>
	public class BEditBox : REXEditBox, IBUnitObjectExtensionControl
	{
		private static readonly Padding DefaultMarginCore;
		private static readonly Padding DefaultPaddingCore;
		private DisplayDefinition unitsDefinitionCore;
		private BExtension extensionCore;
		private int updateCountCore;
		private bool looseFocusOnEnterCore;
		private BUnitType unitTypeCore = BUnitType.Length;
		private bool validateOnLostFocusCore = true;
		private string correctText = BDefaultValue.Forms.BUnitObjectExtensionControl.CorrectText;
		private double correctValue2;

		/// <summary>
		/// Initializes a new instance of the <see cref="BEditBox"/> class.
		/// </summary>
		public BEditBox()
		{
			// Values are right-aligned so that numbers in a column of edit boxes line up on their
			// last digit.
			TextAlign = HorizontalAlignment.Right;
		}

		static BEditBox()
		{
			DefaultMarginCore = BDefaultValue.Forms.BEditBox.BMargin;
			DefaultPaddingCore = BDefaultValue.Forms.BEditBox.BPadding;
		}

		/// <summary>
		/// Updates the display format definition manager.
		/// </summary>
		/// <param name="remove"><b>true</b> to remove the unit object, <b>false</b> otherwise.</param>
		public virtual void UpdateDFM(bool remove)
		{
			// Both branches go through the extension's display definition manager, so without an
			// extension nothing can be registered or removed.
			if (Extension == null)
				BException.ThrowArgumentNullException(BException.ArgumentName.Extension);

			if (remove)
				Extension.DFM.RemoveUnitObject(this);
			else
			{
				// Registration needs a definition; reading UnitsDefinition here may resolve it
				// from the extension's units bridge first.
				if (UnitsDefinition == null)
				{
					BException.ThrowArgumentNullException("UnitsDefinition");
					return;
				}

				Extension.DFM.AddDisplayUnitObject(this, UnitsDefinition);
			}
		}

		/// <summary>
		/// Occurs when the <see cref="Extension"/> was changed.
		/// </summary>
		protected virtual void OnExtensionChanged()
		{
		}

		/// <summary>
		/// Gets or sets the <see cref="REX.Common.REXDFM.DisplayDefinition"/> associated with the <see cref="BEditBox"/> control when a <see cref="Autodesk.REX.Controls.Common.IUnitObject"/> is added into the <see cref="REX.Common.REXDFM.DisplayDefinitionManager"/> object.
		/// </summary>
		/// <value>
		/// Type: <see cref="REX.Common.REXDFM.DisplayDefinition"/>
		/// <para>
		/// The <see cref="REX.Common.REXDFM.DisplayDefinition"/> that corresponds to the <see cref="BEditBox"/> control.
		/// </para>
		/// </value>
		[TypeConverter(typeof(ExpandableObjectConverter))]
		public virtual DisplayDefinition UnitsDefinition
		{
			get
			{
				// The definition is resolved lazily from the extension for the current UnitType
				// and then cached, so a later change to UnitType does not replace an already
				// cached definition.
				if ((unitsDefinitionCore == null) && (Extension != null))
					unitsDefinitionCore = this.Extension.UnitsBridge.GetDisplayDefinition(UnitType);

				return unitsDefinitionCore;
			}
			set
			{
				// A null value is only stored while no definition is cached yet; once one is
				// cached, a null value reaches Equals and leaves the cached definition in place.
				if ((unitsDefinitionCore == null) || (!unitsDefinitionCore.Equals(value)))
				{
					unitsDefinitionCore = value;
				}
			}
		}

		/// <summary>
		/// Gets or sets the type of geometric unit that the control is going to display.
		/// </summary>
		/// <value>
		/// Type: <see cref="BUnitType"/>
		/// <para>
		/// The type of geometric unit that the control is going to display.
		/// </para>
		/// </value>
		public virtual BUnitType UnitType
		{
			get
			{
				return unitTypeCore;
			}
			set
			{
				if (unitTypeCore != value)
				{
					unitTypeCore = value;
				}
			}
		}

		protected override Padding DefaultMargin
		{
			get
			{
				return DefaultMarginCore;
			}
		}

		protected override Padding DefaultPadding
		{
			get
			{
				return DefaultPaddingCore;
			}
		}

		/// <summary>
		/// Gets a reference to the BridgeStyler's Extension for this bridge in a bridge project.
		/// </summary>
		/// <value>
		/// Type: <see cref="BExtension"/>
		/// <para>
		/// A reference to the current <see cref="BExtension"/>.
		/// </para>
		/// </value>
		[DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
		[Browsable(false)]
		public virtual BExtension Extension
		{
			get
			{
				// The extension is searched for only while an extension parent object can be
				// found, so a box not yet placed under such a parent keeps returning null and
				// searches again on the next read.
				if ((extensionCore == null) && (ExtensionParentObject != null))
					Extension = BExtensionControl.FindExtension(this);
				
				return extensionCore;
			}
			set
			{
				if (extensionCore != value)
				{
					extensionCore = value;

					// The hook runs only on a real change, including a change to null.
					OnExtensionChanged();
				}
			}
		}

		/// <summary>
		/// Gets the <see cref="IBExtensionObject"/> that is the parent control or a child control.
		/// If the <see cref="IBExtensionObject"/> cannot be found, it will return null (Nothing in Visual Basic).
		/// </summary>
		/// <value>
		/// Type: <see cref="IBExtensionObject"/>
		/// <para>
		/// The <see cref="IBExtensionObject"/> that is the parent control or a child control.
		/// </para>
		/// </value>
		[DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
		[Browsable(false)]
		public virtual IBExtensionObject ExtensionParentObject
		{
			get
			{
				return BExtensionControl.FindExtensionParentObject(this);
			}
		}

		/// <summary>
		/// Gets a reference to the <see cref="REX.Common.REXApplication"/> represented by the REX object.
		/// </summary>
		/// <value>
		/// Type: <see cref="REX.Common.REXApplication"/>
		/// <para>
		/// The <see cref="REX.Common.REXApplication"/> represented by the REX object.
		/// </para>
		/// </value>
		[Browsable(false)]
		[DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
		public virtual REX.Common.REXApplication ThisApplication
		{
			get
			{
				// These accessors assume Extension is not null; reading them before the box can
				// find its extension throws a NullReferenceException.
				return Extension.ThisApplication;
			}
		}

		/// <summary>
		/// Gets a reference to the current REXContext.
		/// </summary>
		/// <value>
		/// Type: <see cref="Autodesk.REX.Common.REXContext"/>
		/// <para>
		/// A reference to the current REXContext.
		/// </para>
		/// </value>
		[DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
		[Browsable(false)]
		public virtual Autodesk.REX.Common.REXContext ThisContext
		{
			get
			{
				return Extension.ThisContext;
			}
		}

		/// <summary>
		/// Gets a reference to the current REXExtension.
		/// </summary>
		/// <value>
		/// Type: <see cref="REX.Common.REXExtension"/>
		/// <para>
		/// A reference to the current REXExtension.
		/// </para>
		/// </value>
		[DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
		[Browsable(false)]
		public virtual REX.Common.REXExtension ThisExtension
		{
			get
			{
				return Extension;
			}
		}

		/// <summary>
		/// Gets or sets the current number of BeginUpdate/EndUpdate method calls.
		/// </summary>
		/// <value>
		/// Type: <see cref="System.Int32"/>
		/// <para>
		/// The value will be 0 if the BeginUpdate method has not been called.
		/// </para>
		/// </value>
		protected virtual int UpdateCountCore
		{
			get { return updateCountCore; }
			set { updateCountCore = value; }
		}
		#region IBUnitObjectExtensionControl

		/// <summary>
		/// Gets the internal database value of the <see cref="Text" /> property of the control.
		/// This method will detect the <see cref="UnitsDefinition" /> definition that represents the control.
		/// </summary>
		/// <value>
		/// Returns the internal database value of the <see cref="Text" /> property of the control.
		/// </value>
		public virtual double GetValueBase()
		{
			double databaseValue;

			// The current text is pushed into the display definition manager before the base value
			// is read, so the result always reflects what is typed, not a value set earlier.
			Extension.DFM.SetDataText(this, this.Text);
			databaseValue = Extension.DFM.GetDataBase(this);

			Extension.DFM.SetDataText(this, this.Text);
			databaseValue = Extension.DFM.GetDataBase(this);

			return databaseValue;
		}

		public virtual void SetErrorText(string errorText)
		{
			BExtensionControl.SetErrorText(this, this, errorText);
		}

		/// <summary>
		/// Sets the internal database value for the <see cref="Text" /> property of the control.
		/// This method will detect the <see cref="UnitsDefinition" /> definition that represents the control after it sets the value.
		/// </summary>
		/// <param name="value">The internal database value for the <see cref="Text" /> property of the control.</param>
		public virtual void SetValueBase(double value)
		{
			// The value is handed to the display definition manager, which formats the text for
			// this box in its display units.
			Extension.DFM.SetDataBase(this, value);
			Extension.DFM.GetDataBase(this);

			Extension.DFM.SetDataBase(this, value);
			Extension.DFM.GetDataBase(this);
		}

		/// <summary>
		/// Gets or sets the updated value of the object in the <see cref="REX.Common.REXDFM.DisplayDefinitionManager" /> object, without taking into account the units.
		/// <code>
		/// editBox.Text = "25" // Feet
		/// </code>
		/// <code>
		/// editBox.ValueBase // Set to 7.62 (meters)
		/// </code>
		/// </summary>
		public double ValueBase
		{
			get
			{
				return GetValueBase();
			}
			set
			{
				SetValueBase(value);
			}
		}
		#endregion

		#region IUnitObject

		/// <summary>
		/// Validates the value entered by the user, based on the type of the object passed as a parameter.
		/// </summary>
		/// <returns>
		/// Type: <see cref="System.Boolean"/>
		/// <para>
		/// This parameter will be true if the validation is success, false otherwise.
		/// </para>
		/// </returns>
		public virtual bool ValidateControl()
		{
			bool result = ValidateControl(this.Text);

			return result;
		}

		/// <summary>
		/// Gets the value in the current database, compensating data with data in the <see cref="REX.Common.REXUnits.Units"/> object.
		/// </summary>
		/// <returns>
		/// Type: <see cref="System.Double"/>
		/// <para>
		/// This parameter contains the value in the current database, compensating data with data in the <see cref="REX.Common.REXUnits.Units"/> object.
		/// </para>
		/// </returns>
		public double GetValueDisplay()
		{
			double result = Extension.DFM.GetDataDisplay(this);
			return result;
		}

		/// <summary>
		/// REX determines the internal value entered by the user and answers a double value representing the value without units scale or extra precision digits.
		/// </summary>
		/// <returns>
		/// Type: <see cref="System.Double"/>
		/// <para>
		/// This parameter contains the internal value entered by the user.
		/// </para>
		/// </returns>
		public double GetValueInterface()
		{
			double result = Extension.DFM.GetDataInterface(this);
			return result;
		}

		/// <summary>
		/// Returns the text in the Text attribute
		/// </summary>
		/// <returns></returns>
		public string GetValueText()
		{
			string result = Extension.DFM.GetDataText(this);
			return result;
		}

		/// <summary>
		/// Validates the value entered by the user, based on the type of the object passed as a parameter.
		/// </summary>
		/// <param name="setCorrectValue"></param>
		public virtual void ValidateControl2(bool setCorrectValue)
		{
			// The result of validation is not used here; with setCorrectValue the text is replaced
			// by the last valid text, or the box is reset when none is remembered.
			ValidateControl(Text);

			if (setCorrectValue)
			{
				if (!string.IsNullOrEmpty(CorrectValue))
					SetValue(CorrectValue);
				else
					Reset();
			}
		}

		/// <summary>
		/// Gets or sets a value indicating whether the Changed value should be validated when the <see cref="BEditBox.LostFocus" /> event occurs.
		/// </summary>
		public virtual bool ValidateOnLostFocus
		{
			get { return validateOnLostFocusCore; }
			set { validateOnLostFocusCore = value; }
		}

		protected override void OnLostFocus(EventArgs e)
		{
			// Validation runs before the base handler so that LostFocus subscribers see the
			// corrected text.
			if (ValidateOnLostFocus)
				ValidateControl2(true);

			base.OnLostFocus(e);
		}

		/// <summary>
		/// Selects the next available control and makes it the active control.
		/// </summary>
		/// <param name="forward"></param>
		/// <param name="tabStopOnly"></param>
		/// <param name="nested"></param>
		/// <param name="wrap">
		/// Type: <see cref="System.Boolean"/>
		/// <para>
		/// true to cycle through the <see cref="Control.TabIndex"/> order; false to stop at the last control in the order.
		/// </para>
		/// </param>
		/// <returns>
		/// Type: <see cref="System.Boolean"/>
		/// <para>
		/// true if a control is selected; otherwise, false.
		/// </para>
		/// </returns>
		protected bool SelectNextControlCore(bool forward, bool tabStopOnly, bool nested, bool wrap)
		{
			Control startParent = this;
			// Walk up until an ancestor has a control after this one in tab order, so Enter can
			// leave a nested container instead of stopping at its last child.
			while ((startParent.Parent != null) && (startParent.GetNextControl(this, forward) == null))
				startParent = startParent.Parent;
			
			return startParent.SelectNextControl(this, forward, tabStopOnly, nested, wrap);
		}

		protected override bool ProcessDialogKey(Keys keyData)
		{
			if (LooseFocusOnEnter)
			{
				if (keyData == Keys.Return)
				{
					// Enter keeps the last valid text and moves on, wrapping round the tab order;
					// Escape validates without restoring text and keeps focus by selecting all of
					// it.
					ValidateControl2(true);

					SelectNextControlCore(true, true, true, true);

					// Returning true marks the key as handled, so the form's default or cancel
					// button does not also react to Enter or Escape.
					return true;
				}

				if (keyData == Keys.Escape)
				{
					ValidateControl2(false);
					SelectAll();
				  
					return true;
				}
			}

			return base.ProcessDialogKey(keyData);
		}

		[DefaultValue(false)]
		public virtual bool LooseFocusOnEnter
		{
			get { return looseFocusOnEnterCore; }
			set { looseFocusOnEnterCore = value; }
		}

		public virtual double ValueParseObject(object value)
		{
			double result = 0;

			string convertedValue = BEx.AsString(value);
			// A non-string number is formatted in the box's own format first, so it is parsed
			// exactly as if the user had typed it.
			if (!(value is string) && BEx.IsDouble(value))
			{
				double val = BEx.AsDouble(value);
				convertedValue = base.ValueFormat(val);
			}
			
			result = base.ValueParse(convertedValue);

			return result;
		}

		public virtual string CorrectText
		{
			get { return correctText; }
		}

		public virtual double CorrectValue2
		{
			get { return correctValue2; }
		}

		public virtual double CorrectValue2Base
		{
			get
			{
				// The last valid display value is converted to a base value with this box's
				// UnitType, not with UnitsDefinition.
				double result = Extension.UnitsBridge.FromDisplay(CorrectValue2, UnitType);

				return result;
			}
		}

		public virtual void ClearCorrectValues()
		{
			correctText = BDefaultValue.Forms.BUnitObjectExtensionControl.CorrectText;
			correctValue2 = 0;
		}

		protected override void OnTextChanged(EventArgs e)
		{
			// Only non-empty valid text is remembered; typing invalid text keeps the previous
			// correct text and value, which Enter or losing focus restores.
			if (!string.IsNullOrEmpty(Text) && ValidateValue(Text))
			{
				correctText = ValueFormat(Text);
				correctValue2 = ValueParse(Text);
			}

			base.OnTextChanged(e);
		}

		#endregion

		#region IBUnitObjectExtensionControl Members


		/// <summary>
		/// Sets the units filter to show only a particular unit type on the <see cref="BEditBox.UnitType"/> control.
		/// Also, it will create a new <see cref="DisplayDefinition"/> object on the <see cref="BEditBox.UnitsDefinition"/> property.
		/// </summary>
		/// <param name="enumUnits">The enumeration type of <see cref="EnumUnits"/> to filter the units of a specific type.</param>
		public virtual void SetUnits(EnumUnits enumUnits)
		{
			// The new definition uses a scale of 1.0 and replaces any cached one, so UnitType no
			// longer decides the displayed units after this call.
			UnitsDefinition = new DisplayDefinition(Extension.Units, enumUnits, 1.0d);
		}
		#endregion
	}
}
