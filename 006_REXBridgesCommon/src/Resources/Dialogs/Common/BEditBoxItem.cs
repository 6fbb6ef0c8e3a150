using System;

using Autodesk.REX.Controls.Common;

namespace REX.Bridges.Common.Resources.Dialogs.Common
{
	/// <summary>
	/// Represents control for editing of <see cref="object"/> items.
	/// </summary>
	public struct BEditBoxItem : IBEditBoxItem
	{
		/// <summary>
		/// Value is read-only: the interface setter ignores assignments, and the error, validation
		/// and refresh members are fixed no-ops.
		/// </summary>
		private readonly object valueCore;

		/// <summary>
		/// Initializes a new instance of the <see cref="BEditBoxItem"/> structure.
		/// </summary>
		/// <param name="value"></param>
		public BEditBoxItem(object value)
		{
			this.valueCore = value;
		}

		static BEditBoxItem()
		{
		}

		public object Value
		{
			get { return valueCore; }
		}

		/// <summary>
		/// Will clear the display buffer and refresh the display data
		/// </summary>
		void IBEditBoxItem.Refresh()
		{
		}

		/// <summary>
		/// Will be fired if the ErrorText has been changed manually.
		/// </summary>
		event EventHandler IBEditBoxItem.ErrorTextChanged
		{
			add { }
			remove { }
		}
		#region IBEditBoxItem Members

		/// <summary>
		/// Returns ErrorText set by user call SetErrorText method.
		/// </summary>
		string IBEditBoxItem.ErrorText
		{
			// No error text is ever reported and ErrorTextChanged keeps no handlers, so
			// subscribing to it has no effect.
			get { return null; }
		}

		/// <summary>
		/// Determines what happen after validation was performed.
		/// </summary>
		UserValidation IBEditBoxItem.UserValidation
		{
			get { return default(UserValidation); }
		}
		#endregion
		#region IBEditBoxItem Members


		/// <summary>
		/// Returns a value stored in the object.
		/// </summary>
		object IBEditBoxItem.Value
		{
			get
			{
				return Value;
			}
			set
			{
			}
		}
		#endregion
	}
}
