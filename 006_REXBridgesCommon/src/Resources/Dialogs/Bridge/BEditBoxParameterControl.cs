/*
 * Binds one IBParameter to a label and an edit box in both directions. When the box is validated,
 * its base-unit value is written to the parameter unless the parameter is read-only. The
 * parameter's ValueChanged event writes the value back into the box. _Updating is true while
 * ShowValue fills the box, so that fill is never written back to the parameter.
 */
using System;
using System.Windows.Forms;
using REX.Bridges.Common.Bridge;
using REX.Bridges.Common.Extension;
using REX.Bridges.Common.Resources.Dialogs.Common;

namespace REX.Bridges.Common.Resources.Dialogs.Bridge
{
	/// <summary>
	/// One parameter of an element: its text and an edit box in the parameter's units. A value the user
	/// confirms goes to the parameter; a change of the parameter shows in the box.
	/// </summary>
	public class BEditBoxParameterControl : BUserControl, IBParameterControl
	{
		private readonly IBParameter _Parameter;
		private readonly BLabel _Label;
		private readonly BEditBox _EditBox;
		private bool _Updating;

		public BEditBoxParameterControl(BExtension extension, IBParameter parameter)
			: base(extension)
		{
			_Parameter = parameter;

			_Label = new BLabel();
			_Label.Name = "_Label";
			_Label.Text = parameter.Text;
			_Label.Dock = DockStyle.Fill;
			_Label.TextAlign = System.Drawing.ContentAlignment.MiddleLeft;

			_EditBox = new BEditBox();
			_EditBox.Name = "_EditBox";
			_EditBox.Dock = DockStyle.Right;
			_EditBox.Width = 100;

			Controls.Add(_Label);
			Controls.Add(_EditBox);
			// Six more than the edit box's height, which leaves room around the box.
			Height = _EditBox.Height + 6;

			// The units are set before ShowValue, so the first value already shows in the
			// parameter's units.
			_EditBox.SetUnits(parameter.EnumUnits);
			ShowValue();
			// The handlers are attached only after the first value is shown, so the first fill
			// triggers neither of them.
			_EditBox.Validated += OnEditBoxValidated;
			_Parameter.ValueChanged += OnParameterValueChanged;
		}

		public IBParameter Parameter
		{
			get { return _Parameter; }
		}

		public BEditBox EditBox
		{
			get { return _EditBox; }
		}

		private void ShowValue()
		{
			_Updating = true;
			try
			{
				_EditBox.SetValueBase(_Parameter.Value);
			}
			finally
			{
				_Updating = false;
			}
		}

		private void OnEditBoxValidated(object sender, EventArgs e)
		{
			if (!_Updating && !_Parameter.ReadOnly)
			{
				_Parameter.Value = _EditBox.GetValueBase();
			}
		}

		private void OnParameterValueChanged(object sender, EventArgs e)
		{
			ShowValue();
		}

		protected override void Dispose(bool disposing)
		{
			if (disposing)
			{
				// The parameter's event holds a reference to this control, so it is removed here.
				// The edit box's handler goes away together with the child box.
				_Parameter.ValueChanged -= OnParameterValueChanged;
			}
			base.Dispose(disposing);
		}
	}
}
