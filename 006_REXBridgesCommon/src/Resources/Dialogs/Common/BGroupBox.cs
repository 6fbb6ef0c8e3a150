using System.Windows.Forms;
using System.Drawing;

using REX.Bridges.Common.Extension;
using REX.Bridges.Common.Native;

namespace REX.Bridges.Common.Resources.Dialogs.Common
{
	/// <summary>
	/// Represents a <see cref="GroupBox"/> control that implements the <see cref="IBExtensionControl"/> interface.
	/// <seealso cref="BExtensionControl"/>
	/// </summary>
	public class BGroupBox : GroupBox, IBExtensionControl
	{
		private static readonly Padding DefaultMarginCore;
		private static readonly Size DefaultMaximumSizeCore;
		private static readonly Size DefaultMinimumSizeCore;
		private static readonly Padding DefaultPaddingCore;
		private static readonly Size DefaultSizeCore;
		private BExtension extensionCore;
		private int updateCountCore;

		/// <summary>
		/// Initializes a new instance of the <see cref="BGroupBox"/> class.
		/// </summary>
		public BGroupBox()
		{
		}

		static BGroupBox()
		{
			DefaultMarginCore = BDefaultValue.Forms.BGroupBox.BMargin;
			DefaultMaximumSizeCore = BDefaultValue.Forms.BGroupBox.BMaximumSize;
			DefaultMinimumSizeCore = BDefaultValue.Forms.BGroupBox.BMinimumSize;
			DefaultPaddingCore = BDefaultValue.Forms.BGroupBox.BPadding;
			DefaultSizeCore = BDefaultValue.Forms.BGroupBox.BSize;
		}

		/// <summary>
		/// Starts the paint process for this control.
		/// </summary>
		public virtual void BeginUpdate()
		{
			// Same nesting rule as the flow panel: calls made before the handle exists are not
			// counted.
			if (IsHandleCreated)
			{
				if (UpdateCountCore == 0)
					BUser32.BeginUpdate(this);

				UpdateCountCore++;
			}
		}

		/// <summary>
		/// Ends the paint process for this control.
		/// </summary>
		/// <param name="refresh">To refresh the control after EndUpdate is called.</param>
		/// <returns>
		/// Type: <see cref="System.Boolean"/>
		/// <para>
		/// Returns true if EndUpdate is called, false otherwise.
		/// </para>
		/// </returns>
		public virtual bool EndUpdate(bool refresh)
		{
			// An unmatched EndUpdate returns false instead of letting the count go negative.
			if (UpdateCountCore <= 0)
				return false;

			UpdateCountCore--;

			if (UpdateCountCore == 0)
			{
				BUser32.EndUpdate(this);

				if (refresh)
					Refresh();
			}

			return true;
		}

		/// <summary>
		/// Ends the paint process for this control.
		/// </summary>
		/// <returns>
		/// Type: <see cref="System.Boolean"/>
		/// <para>
		/// Returns true if EndUpdate is called, false otherwise.
		/// </para>
		/// </returns>
		public virtual bool EndUpdate()
		{
			return EndUpdate(true);
		}

		/// <summary>
		/// Occurs when the <see cref="Extension"/> was changed.
		/// </summary>
		protected virtual void OnExtensionChanged()
		{
		}

		protected override Padding DefaultMargin
		{
			get
			{
				return DefaultMarginCore;
			}
		}

		protected override Size DefaultMaximumSize
		{
			get
			{
				return DefaultMaximumSizeCore;
			}
		}

		protected override Size DefaultMinimumSize
		{
			get
			{
				return DefaultMinimumSizeCore;
			}
		}

		protected override Padding DefaultPadding
		{
			get
			{
				return DefaultPaddingCore;
			}
		}

		protected override Size DefaultSize
		{
			get
			{
				return DefaultSizeCore;
			}
		}

		/// <summary>
		/// Gets a reference to the BridgeStyler's Extension for this bridge in a bridge project.
		/// </summary>
		public virtual BExtension Extension
		{
			get
			{
				// Unlike BEditBox, the search does not wait for a parent object and repeats on
				// each read while it returns null.
				if (extensionCore == null)
					Extension = BExtensionControl.FindExtension(this);
				
				return extensionCore;
			}
			set
			{
				if (extensionCore != value)
				{
					extensionCore = value;

					OnExtensionChanged();
				}
			}
		}

		/// <summary>
		/// Gets the <see cref="IBExtensionObject"/> that is the parent control or a child control.
		/// If the <see cref="IBExtensionObject"/> cannot be found, it will return null (Nothing in Visual Basic).
		/// </summary>
		public virtual IBExtensionObject ExtensionParentObject
		{
			get
			{
				return BExtensionControl.FindExtensionParentObject(this);
			}
		}

		/// <summary>
		/// Gets a reference to the REXAplication represented by the REX object.
		/// </summary>
		public virtual REX.Common.REXApplication ThisApplication
		{
			get
			{
				// These accessors throw a NullReferenceException while no extension can be found.
				return Extension.ThisApplication;
			}
		}

		/// <summary>
		/// Gets a reference to the current REXContext.
		/// </summary>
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
	}
}
