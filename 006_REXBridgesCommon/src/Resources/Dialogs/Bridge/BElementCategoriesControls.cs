/*
 * Three panels for an element's tab. BElementCheckBoxesControl wraps one check box and raises its
 * CheckedChanged again as CopyFromFirstCheckBoxCheckedChanged. BElementCategoriesControl builds
 * one drop-down for each visible category of the element, fills it with the bridge's supported
 * categories of that kind, and calls Element.Update with the entry the user picks; it rebuilds
 * itself when the element raises CategoriesChanged. BElementCategoriesImageControl shows the
 * bridge's image for the element and reloads it on a "Categories" property change. Both
 * element-bound controls move their event subscription from the old element to the new one when
 * Element is assigned.
 */
using System;
using System.Collections.Generic;
using System.ComponentModel;
using System.Drawing;
using System.Windows.Forms;
using REX.Bridges.Common.Bridge;
using REX.Bridges.Common.Bridge.ElementCategory;
using REX.Bridges.Common.Extension;
using REX.Bridges.Common.Resources.Dialogs.Common;
using ControlTexts = REX.Bridges.Common.Resources.Strings.BElementControls;

namespace REX.Bridges.Common.Resources.Dialogs.Bridge
{
	#region BElementCheckBoxesControl

	/// <summary>
	/// The check boxes above an element's tab: "copy from first", which makes the element follow the first
	/// element of its kind.
	/// </summary>
	public class BElementCheckBoxesControl : BFlowLayoutPanel
	{
		private readonly CheckBox _CopyFromFirstCheckBox;

		/// <summary>
		/// Occurs when the check of the "copy from first" box changes.
		/// </summary>
		public event EventHandler CopyFromFirstCheckBoxCheckedChanged;

		public BElementCheckBoxesControl()
		{
			_CopyFromFirstCheckBox = new CheckBox();
			_CopyFromFirstCheckBox.AutoSize = true;
			_CopyFromFirstCheckBox.Name = "_CopyFromFirstCheckBox";
			_CopyFromFirstCheckBox.Text = ControlTexts.BElementCheckBoxesControl_CopyFromFirstCheckBox;
			_CopyFromFirstCheckBox.CheckedChanged += OnCopyFromFirstCheckBoxCheckedChanged;
			Controls.Add(_CopyFromFirstCheckBox);
		}

		/// <summary>
		/// These defaults only tell the designer when a value needs saving. They match the default
		/// state of a new CheckBox.
		/// </summary>
		[DefaultValue(false)]
		public virtual bool CopyFromFirstChecked
		{
			get { return _CopyFromFirstCheckBox.Checked; }
			set { _CopyFromFirstCheckBox.Checked = value; }
		}

		[DefaultValue(true)]
		public virtual bool CopyFromFirstEnabled
		{
			get { return _CopyFromFirstCheckBox.Enabled; }
			set { _CopyFromFirstCheckBox.Enabled = value; }
		}

		[DefaultValue(true)]
		public virtual bool CopyFromFirstVisible
		{
			get { return _CopyFromFirstCheckBox.Visible; }
			set { _CopyFromFirstCheckBox.Visible = value; }
		}

		protected virtual void OnCopyFromFirstCheckBoxCheckedChanged(object sender, EventArgs e)
		{
			// With no subscriber the change is simply not passed on.
			if (CopyFromFirstCheckBoxCheckedChanged != null)
			{
				// The sender is this panel, not the inner check box, and the event arguments are
				// passed on unchanged.
				CopyFromFirstCheckBoxCheckedChanged(this, e);
			}
		}
	}

	#endregion BElementCheckBoxesControl

	#region BElementCategoriesControl

	/// <summary>
	/// One list per kind of category the element shows: choosing an entry gives the element that category.
	/// </summary>
	public class BElementCategoriesControl : BFlowLayoutPanel
	{
		private BElement _Element;
		/// <summary>
		/// True while the lists are rebuilt. It blocks the combo handler, so setting SelectedIndex
		/// during a fill never calls Element.Update, and it blocks the element handler, so a change
		/// raised during a fill does not start a second rebuild.
		/// </summary>
		private bool _Filling;

		[Browsable(false)]
		[DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
		public virtual BElement Element
		{
			get { return _Element; }
			set
			{
				// Assigning the same element again does nothing, not even a rebuild. The old
				// element is unsubscribed before the new one is subscribed, so only one element
				// ever feeds the panel.
				if (_Element != value)
				{
					if (_Element != null)
					{
						_Element.CategoriesChanged -= OnElementCategoriesChanged;
					}
					_Element = value;
					if (_Element != null)
					{
						_Element.CategoriesChanged += OnElementCategoriesChanged;
					}
					RefreshCategories();
				}
			}
		}

		/// <summary>
		/// Rebuilds the lists from the element's visible categories.
		/// </summary>
		public virtual void RefreshCategories()
		{
			_Filling = true;
			try
			{
				// The old lists are removed before the null check, so a null element leaves the
				// panel empty. The early return still runs the finally block, which resets
				// _Filling.
				Controls.Clear();
				if (_Element == null)
				{
					return;
				}
				foreach (BElementCategory category in _Element.Categories.GetVisible())
				{
					ComboBox comboBox = new ComboBox();
					comboBox.DropDownStyle = ComboBoxStyle.DropDownList;
					comboBox.Width = 190;
					// An entry is selected only where it equals the current category. If none is
					// equal, SelectedIndex stays -1 and the list shows nothing. If several are
					// equal, the last one wins.
					foreach (BElementCategory item in _Element.Bridge.GetSupportedCategoriesForElementType(_Element.GetType(), category.ElementCategoryType))
					{
						comboBox.Items.Add(new CategoryItem(item, _Element.Bridge.GetCategoryComboText(item)));
						if (item.Equals(category))
						{
							comboBox.SelectedIndex = comboBox.Items.Count - 1;
						}
					}
					// The handler is attached after the selection is set, so the first selection
					// does not reach it.
					comboBox.SelectedIndexChanged += OnComboBoxSelectedIndexChanged;
					Controls.Add(comboBox);
				}
			}
			finally
			{
				_Filling = false;
			}
		}

		private void OnComboBoxSelectedIndexChanged(object sender, EventArgs e)
		{
			if (_Filling || _Element == null)
			{
				return;
			}
			// SelectedItem is null when nothing is chosen, so the cast gives null and no update
			// happens.
			CategoryItem item = ((ComboBox)sender).SelectedItem as CategoryItem;
			if (item != null)
			{
				_Element.Update(item.Category);
			}
		}

		private void OnElementCategoriesChanged(object sender, ListChangedEventArgs e)
		{
			if (!_Filling)
			{
				RefreshCategories();
			}
		}

		private sealed class CategoryItem
		{
			public CategoryItem(BElementCategory category, string text)
			{
				Category = category;
				Text = text;
			}

			public BElementCategory Category { get; private set; }

			public string Text { get; private set; }

			public override string ToString()
			{
				// The combo box shows this string. When the bridge gives no text, the category's
				// own ToString is shown instead.
				return Text ?? Category.ToString();
			}
		}
	}

	#endregion BElementCategoriesControl

	#region BElementCategoriesImageControl

	/// <summary>
	/// The picture of an element's categories; it changes with them.
	/// </summary>
	public class BElementCategoriesImageControl : BImagePanel
	{
		private BElement _Element;

		public BElementCategoriesImageControl()
			: base()
		{
		}

		public BElementCategoriesImageControl(BExtension extension)
			: base(extension)
		{
		}

		[Browsable(false)]
		[DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
		public virtual BElement Element
		{
			get { return _Element; }
			set
			{
				if (_Element != value)
				{
					if (_Element != null)
					{
						_Element.PropertyChanged -= OnElementPropertyChanged;
					}
					_Element = value;
					if (_Element != null)
					{
						_Element.PropertyChanged += OnElementPropertyChanged;
					}
					// Also runs when the element is set to null, which clears the image through
					// GetImage.
					RefreshImage();
				}
			}
		}

		/// <summary>
		/// Shows the image again.
		/// </summary>
		public virtual void RefreshImage()
		{
			Image = GetImage();
			Invalidate();
		}

		/// <summary>
		/// A change of the element's categories changes its image.
		/// </summary>
		protected virtual void OnElementPropertyChanged(object sender, PropertyChangedEventArgs e)
		{
			// Any other property change leaves the image as it is.
			if (e.PropertyName == "Categories")
			{
				RefreshImage();
			}
		}

		/// <summary>
		/// The image the bridge gives the element's categories.
		/// </summary>
		protected virtual Image GetImage()
		{
			if (Element != null)
			{
				return Element.Bridge.GetElementCategoriesImage(Element);
			}
			return null;
		}
	}

	#endregion BElementCategoriesImageControl
}
