using System;
using System.ComponentModel;
using System.Drawing;
using System.Drawing.Design;
using System.Windows.Forms;
using Autodesk.REX.Common;
using REX.Bridges.Common.Bridge;
using REX.Bridges.Common.Collections;
using REX.Bridges.Common.Extension;
using REX.Bridges.Common.Resources.Dialogs.Common;
using REX.Bridges.Common.Resources.Strings;

namespace REX.Bridges.Common.Resources.Dialogs.Bridge
{
	#region BElementControl

	#region BElementControl

	/// <summary>
	/// Nonspecific user control to represent <see cref="BElement"/> instances.
	/// </summary>
	public class BElementControl : BUserControl, IBBridgeControl, IBElementControl
	{
		#region Events

		#region ElementChanged

		/// <summary>
		/// Occurs when property <see cref="Element"/> value changes.
		/// </summary>
		public virtual event EventHandler ElementChanged;

		#endregion ElementChanged

		#endregion Events

		#region Constructors

		/// <summary>
		/// Initializes new instance of <see cref="BElementControl"/> class without specified extension.
		/// </summary>
		public BElementControl()
			: base()
		{
			InitializeComponent();
			InitializeBElementControl();
		}

		/// <summary>
		/// Initializes new instance of <see cref="BElementControl"/> class with specified extension.
		/// </summary>
		/// <param name="extension">
		/// Specified extension associated with the new instance.<para>
		/// type: <see cref="BExtension"/></para>
		/// </param>
		public BElementControl(BExtension extension)
			: base(extension)
		{
			InitializeComponent();
			InitializeBElementControl();
		}

		/// <summary>
		/// Creates and lays out all child controls.
		/// </summary>
		private void InitializeComponent()
		{
			_SplitPanel = new BSplitPanel();
			_LeftTableLayoutPanel = new TableLayoutPanel();
			_CheckBoxesControlCore = new BElementCheckBoxesControl();
			_CategoriesControlCore = new BElementCategoriesControl();
			_FamilyTypeControlCore = new BFamilyTypeControl();
			_ParametersControlCore = new BParametersControl();
			_LinkLabelsControlCore = new BElementLinkLabelsControl();
			_RightTableLayoutPanel = new TableLayoutPanel();
			_CategoriesImageControlCore = new BElementCategoriesImageControl();
			_SplitPanel.Panel1.SuspendLayout();
			_SplitPanel.Panel2.SuspendLayout();
			_SplitPanel.SuspendLayout();
			_LeftTableLayoutPanel.SuspendLayout();
			_RightTableLayoutPanel.SuspendLayout();
			this.SuspendLayout();

			// _SplitPanel
			_SplitPanel.Location = new Point(0, 0);
			_SplitPanel.Name = "_SplitPanel";
			_SplitPanel.Panel1.Controls.Add(_LeftTableLayoutPanel);
			_SplitPanel.Panel2.Controls.Add(_RightTableLayoutPanel);
			_SplitPanel.Size = new Size(618, 414);
			_SplitPanel.SplitterDistance = 206;
			_SplitPanel.TabIndex = 0;

			// _LeftTableLayoutPanel
			_LeftTableLayoutPanel.ColumnCount = 1;
			_LeftTableLayoutPanel.ColumnStyles.Add(new ColumnStyle(SizeType.Percent, 100f));
			_LeftTableLayoutPanel.Controls.Add(_CheckBoxesControlCore, 0, 0);
			_LeftTableLayoutPanel.Controls.Add(_CategoriesControlCore, 0, 1);
			_LeftTableLayoutPanel.Controls.Add(_FamilyTypeControlCore, 0, 2);
			_LeftTableLayoutPanel.Controls.Add(_ParametersControlCore, 0, 3);
			_LeftTableLayoutPanel.Controls.Add(_LinkLabelsControlCore, 0, 4);
			_LeftTableLayoutPanel.Dock = DockStyle.Fill;
			_LeftTableLayoutPanel.Location = new Point(0, 0);
			_LeftTableLayoutPanel.Name = "_LeftTableLayoutPanel";
			_LeftTableLayoutPanel.RowCount = 5;
			_LeftTableLayoutPanel.RowStyles.Add(new RowStyle());
			_LeftTableLayoutPanel.RowStyles.Add(new RowStyle());
			_LeftTableLayoutPanel.RowStyles.Add(new RowStyle());
			_LeftTableLayoutPanel.RowStyles.Add(new RowStyle(SizeType.Percent, 100f));
			_LeftTableLayoutPanel.RowStyles.Add(new RowStyle());
			_LeftTableLayoutPanel.Size = new Size(206, 414);
			_LeftTableLayoutPanel.TabIndex = 0;

			// _CheckBoxesControlCore
			_CheckBoxesControlCore.Anchor = AnchorStyles.Top | AnchorStyles.Bottom | AnchorStyles.Left | AnchorStyles.Right;
			_CheckBoxesControlCore.Location = new Point(3, 3);
			_CheckBoxesControlCore.Name = "_CheckBoxesControlCore";
			_CheckBoxesControlCore.Size = new Size(200, 30);
			_CheckBoxesControlCore.TabIndex = 0;
			_CheckBoxesControlCore.TrimToMax = true;

			// _CategoriesControlCore
			_CategoriesControlCore.Anchor = AnchorStyles.Top | AnchorStyles.Bottom | AnchorStyles.Left | AnchorStyles.Right;
			_CategoriesControlCore.Element = null;
			_CategoriesControlCore.Location = new Point(3, 39);
			_CategoriesControlCore.Name = "_CategoriesControlCore";
			_CategoriesControlCore.Size = new Size(200, 0);
			_CategoriesControlCore.TabIndex = 1;
			_CategoriesControlCore.TrimToMax = true;
			_CategoriesControlCore.Visible = false;

			// _FamilyTypeControlCore
			((Control)_FamilyTypeControlCore).Anchor = AnchorStyles.Top | AnchorStyles.Bottom | AnchorStyles.Left | AnchorStyles.Right;
			_FamilyTypeControlCore.Element = null;
			((Control)_FamilyTypeControlCore).Location = new Point(3, 45);
			((Control)_FamilyTypeControlCore).Name = "_FamilyTypeControlCore";
			((Control)_FamilyTypeControlCore).Size = new Size(200, 54);
			((Control)_FamilyTypeControlCore).TabIndex = 2;
			_FamilyTypeControlCore.ThisExtension = null;

			// _ParametersControlCore
			_ParametersControlCore.Anchor = AnchorStyles.Top | AnchorStyles.Bottom | AnchorStyles.Left | AnchorStyles.Right;
			_ParametersControlCore.AutoScroll = true;
			_ParametersControlCore.Element = null;
			_ParametersControlCore.FlowDirection = FlowDirection.TopDown;
			_ParametersControlCore.Location = new Point(3, 105);
			_ParametersControlCore.Name = "_ParametersControlCore";
			_ParametersControlCore.Size = new Size(200, 277);
			_ParametersControlCore.TabIndex = 3;
			_ParametersControlCore.WrapContents = false;

			// _LinkLabelsControlCore
			_LinkLabelsControlCore.Anchor = AnchorStyles.Top | AnchorStyles.Bottom | AnchorStyles.Left | AnchorStyles.Right;
			_LinkLabelsControlCore.Location = new Point(3, 388);
			_LinkLabelsControlCore.Name = "_LinkLabelsControlCore";
			_LinkLabelsControlCore.Size = new Size(200, 23);
			_LinkLabelsControlCore.TabIndex = 4;
			_LinkLabelsControlCore.TrimToMax = true;

			// _RightTableLayoutPanel
			_RightTableLayoutPanel.ColumnCount = 1;
			_RightTableLayoutPanel.ColumnStyles.Add(new ColumnStyle(SizeType.Percent, 100f));
			_RightTableLayoutPanel.Controls.Add(_CategoriesImageControlCore, 0, 0);
			_RightTableLayoutPanel.Dock = DockStyle.Fill;
			_RightTableLayoutPanel.Location = new Point(0, 0);
			_RightTableLayoutPanel.Name = "_RightTableLayoutPanel";
			_RightTableLayoutPanel.RowCount = 1;
			_RightTableLayoutPanel.RowStyles.Add(new RowStyle(SizeType.Percent, 100f));
			_RightTableLayoutPanel.Size = new Size(408, 414);
			_RightTableLayoutPanel.TabIndex = 0;

			// _CategoriesImageControlCore
			_CategoriesImageControlCore.Anchor = AnchorStyles.Top | AnchorStyles.Bottom | AnchorStyles.Left | AnchorStyles.Right;
			_CategoriesImageControlCore.BackColor = Color.White;
			_CategoriesImageControlCore.BorderColor = Color.Black;
			_CategoriesImageControlCore.Element = null;
			_CategoriesImageControlCore.Image = null;
			_CategoriesImageControlCore.ImagePadding = new Padding(0);
			_CategoriesImageControlCore.Location = new Point(3, 3);
			_CategoriesImageControlCore.Name = "_CategoriesImageControlCore";
			_CategoriesImageControlCore.Size = new Size(402, 408);
			_CategoriesImageControlCore.TabIndex = 0;

			// this
			this.Controls.Add(_SplitPanel);
			this.Name = "BElementControl";
			this.Size = new Size(618, 414);
			_SplitPanel.Panel1.ResumeLayout(false);
			_SplitPanel.Panel2.ResumeLayout(false);
			_SplitPanel.ResumeLayout(false);
			_LeftTableLayoutPanel.ResumeLayout(false);
			_RightTableLayoutPanel.ResumeLayout(false);
			this.ResumeLayout(false);
		}

		/// <summary>
		/// Initializes all values and local variables.
		/// </summary>
		private void InitializeBElementControl()
		{
			// BackColor and Dock are hidden by getters that return Transparent and Fill. Copying
			// them to the base members fixes these values on the control.
			base.BackColor = BackColor;
			base.Dock = Dock;
		}

		#endregion Constructors

		#region Protected methods

		#region SplitPanel

		/// <summary>
		/// Occurs when <see cref="BSplitPanel.SplitterMoved"/> occurrs.
		/// </summary>
		/// <param name="sender">The source of the event.</param>
		/// <param name="e">A <see cref="SplitterEventArgs"/> that contains the event data.</param>
		protected virtual void OnSplitPanelSplitterMoved(object sender, SplitterEventArgs e)
		{
			// SplitterMoved also fires when the distance is set in code, for example from the
			// shared value below. The moving flag limits saving to drags by the user, so a
			// programmatic change does not write itself back to the shared setting.
			if (_SplitterMoving)
			{
				Extension.ControlsBridge.ElementControlSplitterDistance = _SplitPanel.SplitterDistance;
			}
			// The flag is cleared after every move so the next programmatic change is not mistaken
			// for a drag.
			_SplitterMoving = false;
		}

		/// <summary>
		/// Occurs when <see cref="BSplitPanel.SplitterMoving"/> occurrs.
		/// </summary>
		/// <param name="sender">The source of the event.</param>
		/// <param name="e">A <see cref="SplitterCancelEventArgs"/> that contains the event data.</param>
		protected virtual void OnSplitPanelSplitterMoving(object sender, SplitterCancelEventArgs e)
		{
			_SplitterMoving = true;
		}

		#endregion SplitPanel
		#region ControlsBridge

		/// <summary>
		/// Occurs when <see cref="BExtension.ControlsBridge"/> property's <see cref="BControlsBridge.ElementControlSplitterDistance"/> property's value has changed.
		/// </summary>
		/// <param name="sender">The source of the event.</param>
		/// <param name="e">A <see cref="EventArgs"/> that contains the event data.</param>
		protected virtual void OnControlsBridgeElementControlSplitterDistanceChanged(object sender, EventArgs e)
		{
			// Every element control listens to the same shared distance, so dragging one splitter
			// moves the splitters on all other tabs too.
			_SplitPanel.SplitterDistance = Extension.ControlsBridge.ElementControlSplitterDistance;
		}

		#endregion ControlsBridge

		#region Own

		/// <summary>
		/// Occurs when <see cref="ElementChanged"/> event has changed.
		/// </summary>
		protected virtual void OnElementChanged()
		{
			EventHandler eventHandler = ElementChanged;

			if (eventHandler != null)
			{
				eventHandler.Invoke(this, EventArgs.Empty);
			}
		}

		/// <summary>
		/// Occurrs when <see cref="BVisibleControl.Extension"/> has changed.
		/// </summary>
		protected override void OnExtensionChanged()
		{
			// Handlers are attached each time the extension changes, without detaching earlier
			// ones. Re-assigning the extension leads to repeated handler calls.
			if (Extension != null && Extension.ControlsBridge != null)
			{
				OnElementChanged();

				// The saved distance is applied before the handlers are attached, so this initial
				// set does not reach OnSplitPanelSplitterMoved.
				_SplitPanel.SplitterDistance = Extension.ControlsBridge.ElementControlSplitterDistance;
				_SplitPanel.SplitterMoved += new SplitterEventHandler(OnSplitPanelSplitterMoved);
				_SplitPanel.SplitterMoving += new SplitterCancelEventHandler(OnSplitPanelSplitterMoving);
				Extension.ControlsBridge.ElementControlSplitterDistanceChanged += new EventHandler(OnControlsBridgeElementControlSplitterDistanceChanged);
			}
		}

		#endregion Own

		#endregion Protected methods

		#region Non public fields

		/// <summary>
		/// The container to organize all controls.<para>
		/// type: <see cref="BSplitPanel"/></para>
		/// </summary>
		private BSplitPanel _SplitPanel;

		/// <summary>
		/// The container to organize controls on the left side.<para>
		/// type: <see cref="TableLayoutPanel"/></para>
		/// </summary>
		private TableLayoutPanel _LeftTableLayoutPanel;

		/// <summary>
		/// The container to organize controls on the right side.<para>
		/// type: <see cref="TableLayoutPanel"/></para>
		/// </summary>
		private TableLayoutPanel _RightTableLayoutPanel;

		/// <summary>
		/// Like CheckBox to determine whether control is on or off.<para>
		/// type: <see cref="BElementCheckBoxesControl"/></para>
		/// </summary>
		private BElementCheckBoxesControl _CheckBoxesControlCore;

		/// <summary>
		/// Core control to edit element's categories.<para>
		/// type: <see cref="BElementCategoriesControl"/></para>
		/// </summary>
		private BElementCategoriesControl _CategoriesControlCore;

		/// <summary>
		/// Core control to edit element's family type.<para>
		/// type: <see cref="BFamilyTypeControl"/></para>
		/// </summary>
		private BFamilyTypeControl _FamilyTypeControlCore;

		/// <summary>
		/// Core control to edit element's parameters.<para>
		/// type: <see cref="BParametersControl"/></para>
		/// </summary>
		private BParametersControl _ParametersControlCore;

		/// <summary>
		/// Core control to display element's category image.<para>
		/// type: <see cref="BElementCategoriesImageControl"/></para>
		/// </summary>
		private BElementCategoriesImageControl _CategoriesImageControlCore;

		/// <summary>
		/// Core control to represent link labels.<para>
		/// type: <see cref="BElementLinkLabelsControl"/></para>
		/// </summary>
		private BElementLinkLabelsControl _LinkLabelsControlCore;

		/// <summary>
		/// Determines whether value, equals to <c>true</c>, when <see cref="BSplitPanel.SplitterMoving"/> events occurred. 
		/// Otherwise is equal to <c>false</c>.
		/// </summary>
		private bool _SplitterMoving = false;

		#endregion Non public fields

		#region Public properties

		/// <summary>
		/// Specifies the <see cref="BBridge"/> associated with <see cref="Extension"/>.<para>
		/// type: <see cref="BBridge"/></para>
		/// </summary>
		public virtual BBridge Bridge
		{
			get { return this.Extension.Bridge; }
		}

		#region Core controls

		/// <summary>
		/// Gets a control to edit element's categories.<para>
		/// type: <see cref="BElementCategoriesControl"/></para>
		/// </summary>
		protected virtual BElementCategoriesControl CategoriesControlCore
		{
			get { return _CategoriesControlCore; }
		}

		/// <summary>
		/// Gets a control to edit element's parameters.<para>
		/// type: <see cref="BParametersControl"/></para>
		/// </summary>
		protected virtual BParametersControl ParametersControlCore
		{
			get { return _ParametersControlCore; }
		}

		/// <summary>
		/// Gets a control to edit element's family type.<para>
		/// type: <see cref="BFamilyTypeControl"/></para>
		/// </summary>
		protected virtual BFamilyTypeControl FamilyTypeControlCore
		{
			get { return _FamilyTypeControlCore; }
		}

		/// <summary>
		/// Gets a control to display element's category image.<para>
		/// type: <see cref="BElementCategoriesImageControl"/></para>
		/// </summary>
		protected virtual BElementCategoriesImageControl CategoriesImageControlCore
		{
			get { return _CategoriesImageControlCore; }
		}

		/// <summary>
		/// Gets a control to represent link labels.<para>
		/// type: <see cref="BElementLinkLabelsControl"/></para>
		/// </summary>
		protected virtual BElementLinkLabelsControl LinkLabelsControlCore
		{
			get { return _LinkLabelsControlCore; }
		}

		/// <summary>
		/// Gets a control to determine whether control is on or off.<para>
		/// type: <see cref="BElementCheckBoxesControl"/></para>
		/// </summary>
		protected virtual BElementCheckBoxesControl CheckBoxesControlCore
		{
			get { return _CheckBoxesControlCore; }
		}

		#endregion Core controls

		/// <summary>
		/// Gets or sets deprecated property.
		/// </summary>
		[Browsable(false)]
		public new Color BackColor
		{
			get { return Color.Transparent; }
		}

		/// <summary>
		/// Gets or sets deprecated property.
		/// </summary>
		[Browsable(false)]
		public new DockStyle Dock
		{
			get { return DockStyle.Fill; }
		}

		#endregion Public properties

		#region Public explicit IBElementControl interface implementation

		/// <summary>
		/// The non-generic control never holds an element. The generic subclass supplies the real
		/// one.
		/// </summary>
		BElement IBElementControl.Element
		{
			get { return null; }
		}

		string IBElementControl.Name
		{
			get { return this.Name; }
		}

		#endregion	
	}

	#endregion BElementControl

	#region BElementControl<T>

	/// <summary>
	/// Generic user control for one <see cref="BElement"/>.
	/// </summary>
	/// <typeparam name="T"><seealso cref="BElement"/></typeparam>
	public class BElementControl<T> : BElementControl, IBElementControl<T> where T : BElement
	{
		#region Constructors

		/// <summary>
		/// Initializes new instance of <see cref="BElementControl<T>"/> class without specified extension.
		/// </summary>
		public BElementControl()
			: base()
		{
			CheckBoxesControlCore.CopyFromFirstCheckBoxCheckedChanged += OnCopyFromFirstCheckBoxCheckedChanged;
			LinkLabelsControlCore.MoreParametersLinkLabelClick += OnMoreParametersLinkLabelClick;
		}

		#endregion Constructors

		#region Protected methods

		#region Core controls

		/// <summary>
		/// Occurs when <see cref="BElement.NameChanged"/> event occurs.
		/// </summary>
		/// <param name="sender">The source of the event.</param>
		/// <param name="e">A <see cref="EventArgs"/> that contains the event data.</param>
		protected virtual void OnElementNameChanged(object sender, EventArgs e)
		{
			// The tab title follows the element name. The handler reads the current Element, not
			// the sender.
			Text = Element.Name;
		}

		/// <summary>
		/// Occurs when <see cref="BLinkLabelsControl.MoreParametersLinkLabelClick"/> event occurs.
		/// </summary>
		/// <param name="sender">The source of the event.</param>
		/// <param name="e">A <see cref="EventArgs"/> that contains the event data.</param>
		protected virtual void OnMoreParametersLinkLabelClick(object sender, EventArgs e)
		{
			// The form opens only when the extension has a controls bridge.
			if (this.Extension.ControlsBridge != null)
			{
				this.Extension.ControlsBridge.ShowMoreParametersForm(Element);
			}
		}

		/// <summary>
		/// Occurs when <see cref="BElementCheckBoxesControl.CopyFromFirstCheckBoxCheckedChanged"/> event occurs.
		/// </summary>
		/// <param name="sender">The source of the event.</param>
		/// <param name="e">A <see cref="EventArgs"/> that contains the event data.</param>
		protected virtual void OnCopyFromFirstCheckBoxCheckedChanged(object sender, EventArgs e)
		{
			bool argOldValue;
			bool argNewValue;

			argOldValue = Element.AsIBElementWithFirst.CopyFromFirst;
			argNewValue = CheckBoxesControlCore.CopyFromFirstChecked;

			// The flag is written before the copy so the element already reports CopyFromFirst
			// while CopyDataFromFirst runs.
			Element.AsIBElementWithFirst.CopyFromFirst = argNewValue;

			// Data is copied only on the false-to-true transition. Re-checking an already set
			// flag, or unchecking it, copies nothing. Unchecking keeps the data that was copied
			// earlier.
			if (argNewValue && !argOldValue)
			{
				Element.AsIBElementWithFirst.CopyDataFromFirst();
			}
			// While copying from the first element, its editors are disabled, so the copied values
			// cannot be edited here.
			EnableGUI(!argNewValue);
		}

		#endregion Core controls

		protected virtual void EnableGUI(bool enable)
		{
			LinkLabelsControlCore.Enabled = enable;
			CategoriesControlCore.Enabled = enable;
			ParametersControlCore.Enabled = enable;
			((Control)FamilyTypeControlCore).Enabled = enable;
		}

		protected override void OnElementChanged()
		{
			// Suspend layouts for all controls
			BeginUpdate();

			// Set the text for control
			this.Text = (this.Element == null) ? (null) : (this.Element.Name);

			// Link Element.NameChanged to OnElementNameChanged
			if (this.Element != null)
			{
				Element.NameChanged += new EventHandler(OnElementNameChanged);
			}

			// Invoke event
			base.OnElementChanged();

			// CategoriesControlCore.Element <- Element
			CategoriesControlCore.Element = this.Element;

			// FamilyTypeControlCore.Element <- Element
			FamilyTypeControlCore.Element = this.Element;

			// ParametersControlCore.Element <- Element
			ParametersControlCore.Element = this.Element;

			// CategoriesImageControlCore.Element <- Element
			CategoriesImageControlCore.Element = this.Element;

			// LinkLabelsControlCore.MoreParametersLinkLabelVisible <- this.Element.HasMoreParameters
			if (this.Extension.ProductType == REXInterfaceType.Revit)
			{
				// Set the visible of label to the proper value...
				if (this.Element != null && this.Element.HasMoreParameters)
				{
					LinkLabelsControlCore.MoreParametersLinkLabelEnabled = true;
					LinkLabelsControlCore.MoreParametersLinkLabelVisible = true;
				}
			}
			else
			{
				// Hide this label
				LinkLabelsControlCore.MoreParametersLinkLabelVisible = false;
			}

			// Refresh element CheckBoxesControlCore only
			if (this.Element != null)
			{
				SetCheckBoxesControlCore();
			}

			#region Hack to update CopyFromFirst and CheckBoxControlCore

			if (_Element != null)
			{
				// PropertyChanged is subscribed each time this runs; the Element setter removes it
				// from the old element, but a second run for the same element (OnExtensionChanged)
				// doubles the check-box refresh per notification.
				_Element.PropertyChanged += new PropertyChangedEventHandler(_Element_PropertyChanged);
			}

			#endregion Hack to update CopyFromFirst and CheckBoxControlCore

			// Resume layouts for all controls
			EndUpdate(true);
		}

		private void SetCheckBoxesControlCore()
		{
			// The check box is shown only when the element uses the first-element mechanism. For
			// the first element itself it is hidden again below, because it has nothing to copy
			// from.
			this.CheckBoxesControlCore.CopyFromFirstVisible = this.Element.EnableBElementWithFirstMechanism;
			if (this.Element.EnableBElementWithFirstMechanism)
			{
				if (this.Element.AsIBElementWithFirst.IsFirst)
				{
					this.CheckBoxesControlCore.CopyFromFirstVisible = false;
					// The first element always stays editable, whatever its own CopyFromFirst
					// value is.
					this.EnableGUI(true);
				}
				else
				{
					this.CheckBoxesControlCore.CopyFromFirstEnabled = true;
					this.CheckBoxesControlCore.CopyFromFirstChecked = this.Element.AsIBElementWithFirst.CopyFromFirst;
					// For later elements the editors follow the check box, so a restored
					// CopyFromFirst value also restores the disabled state.
					this.EnableGUI(!this.CheckBoxesControlCore.CopyFromFirstChecked);
				}
			}
		}

		private void _Element_PropertyChanged(object sender, PropertyChangedEventArgs e)
		{
			if (e.PropertyName == "IsFirst")
			{
				this.SetCheckBoxesControlCore();
			}
			if (e.PropertyName == "CopyFromFirst")
			{
				this.SetCheckBoxesControlCore();
			}
		}

		#endregion Protected methods

		#region Non public fields

		/// <summary>
		/// Specifies the <see cref="BElement"/> associated with <see cref="BElementControl<T>"/> instance.<para>
		/// type: T</para>
		/// </summary>
		private T _Element = null;

		/// <summary>
		/// Specifies the <see cref="Control"/> associated with <see cref="BElement"/>.<para>
		/// type: <see cref="Control"/></para>
		/// </summary>
		private Control _PreviousParent;

		#endregion Non public fields

		#region Public properties

		/// <summary>
		/// Gets or sets the <see cref="BElement"/> instance, associated with <see cref="BElementControl<T>"/> class instance.<para>
		/// type: T</para>
		/// </summary>
		public virtual T Element
		{
			get { return _Element; }
			set
			{
				// The change handler runs only when the new value differs by reference. Before the
				// handle exists, nothing is refreshed, so child controls keep their old element
				// until the element is set again after handle creation.
				if (_Element != value)
				{
					// The old element's handlers are removed, so its later changes no longer reach
					// this control.
					if (_Element != null)
					{
						_Element.NameChanged -= OnElementNameChanged;
						_Element.PropertyChanged -= _Element_PropertyChanged;
					}
					_Element = value;

					// Assigning the element before the handle is created leaves the tab title,
					// child editors and check boxes untouched.
					if (this.IsHandleCreated)
					{
						this.OnElementChanged();
					}
				}
			}
		}

		#endregion Public properties

		#region Public explicit IBElementControl interface implementation

		BElement IBElementControl.Element
		{
			get { return Element; }
		}
		
		string IBElementControl.Name
		{
			get { return this.Name; }
		}

		#endregion
	}

	#endregion BElementControl<T>

	#endregion BElementControl

	#region BElementFamilyControl

	/// <summary>
	/// BElementFamilyControl
	/// </summary>
	public class BElementFamilyControl : BPanel
	{}

	#endregion BElementFamilyControl

	#region BElementFamilyImageControl

	/// <summary>
	/// Special control to display element's family image.
	/// </summary>
	public class BElementFamilyImageControl : BElementCategoriesImageControl
	{
		#region Constructors

		/// <summary>
		/// Initializes new instance of <see cref="BElementFamilyImageControl"/> class without specified extension.
		/// </summary>
		public BElementFamilyImageControl()
			: base()
		{ }

		/// <summary>
		/// Initializes new instance of <see cref="BElementFamilyImageControl"/> class with specified extension.
		/// </summary>
		/// <param name="extension"> 
		/// Initializes new instance of <see cref="BElementFamilyImageControl"/> class with 
		/// specified extension.<para>
		/// Type: <see cref="BExtension"/></para> 
		/// </param>
		public BElementFamilyImageControl(BExtension extension)
			: base(extension)
		{ }

		#endregion Constructors

		#region Protected methods

		/// <summary>
		/// Occurrs when the value of a property changes.
		/// </summary>
		/// <param name="sender">The source of the event.</param>
		/// <param name="e">A <see cref="PropertyChangedEventArgs"/> argument, named e, contains the name of the property that changed.</param>
		protected override void OnElementPropertyChanged(object sender, PropertyChangedEventArgs e)
		{
			// Only a family-name change reloads the image. Other properties leave it as it is.
			if (e.PropertyName == "FamilyName")
			{
				RefreshImage();
			}
		}

		/// <summary>
		/// Returns image associated with <see cref="BElement.Revit.FamilyImage"/> property.
		/// </summary>
		/// <returns> Image associated with <see cref="BElement.Revit.FamilyImage"/> property.</returns>
		protected override Image GetImage()
		{
			if (Element != null)
			{
				return this.Element.Revit.FamilyImage;
			}
			return null;
		}

		#endregion Protected methods
	}

	#endregion BElementFamilyImageControl

	#region BElementLinkLabelsControla

	/// <summary>
	/// Special control to represent link labels.
	/// </summary>
	public class BElementLinkLabelsControl : BFlowLayoutPanel
	{
		#region Events

		#region MoreParametersLinkLabelClick

		/// <summary>
		/// Occurs when <see cref="MoreParametersLinkLabelCore"/> is clicked.
		/// </summary>
		public virtual event EventHandler MoreParametersLinkLabelClick;

		#endregion MoreParametersLinkLabelClick

		#endregion Events

		#region Constructors

		/// <summary>
		/// Initializes new instance of <see cref="BElementLinkLabelsControl"/> class without specified extension.
		/// </summary>
		public BElementLinkLabelsControl()
			: base()
		{
			InitializeBElementLinkLabelsControl();
		}

		/// <summary>
		/// Initializes new instance of <see cref="BElementLinkLabelsControl"/> class with specified extension.
		/// </summary>
		/// <param name="extension">
		/// Specified extension associated with the new instance.<para>
		/// type: <see cref="BExtension"/></para>
		/// </param>
		public BElementLinkLabelsControl(BExtension extension)
			: base(extension)
		{
			InitializeBElementLinkLabelsControl();
		}

		/// <summary>
		/// Initializes all values and local variables.
		/// </summary>
		private void InitializeBElementLinkLabelsControl()
		{
			_MoreParametersLinkLabelCore = new LinkLabel();
			this.SuspendLayout();

			// _MoreParametersLinkLabelCore
			_MoreParametersLinkLabelCore.Click += OnMoreParametersLinkLabelClick;
			_MoreParametersLinkLabelCore.Name = "_MoreParametersLinkLabelCore";
			_MoreParametersLinkLabelCore.Text = BElementControls.BElementLinkLabelsControl_MoreParametersLinkLabel;
			_MoreParametersLinkLabelCore.TextAlign = ContentAlignment.MiddleLeft;
			this.Controls.Add(_MoreParametersLinkLabelCore);

			this.FlowDirection = FlowDirection.LeftToRight;
			this.TrimToMax = true;
			this.ResumeLayout(false);
		}

		#endregion Constructors

		#region Protected methods

		protected virtual void OnMoreParametersLinkLabelClick(object sender, EventArgs e)
		{
			EventHandler eventHandler = MoreParametersLinkLabelClick;

			if (eventHandler != null)
			{
				eventHandler.Invoke(this, EventArgs.Empty);
			}
		}

		protected override void OnVisibleChanged(EventArgs e)
		{
			base.OnVisibleChanged(e);

			// Controls are stretched only when the panel becomes visible, since hidden panels have
			// no useful width.
			if (this.Visible)
			{
				this.StretchControls();
			}
		}

		#endregion Protected methods

		#region Protected properties

		protected virtual LinkLabel MoreParametersLinkLabelCore
		{
			get { return _MoreParametersLinkLabelCore; }
		}

		#endregion Protected properties

		#region Public properties

		/// <summary>
		/// Gets or sets a value indicating whether <see cref="MoreParametersLinkLabelCore"/> is enabled.
		/// </summary>
		[DefaultValue(true)]
		public virtual bool MoreParametersLinkLabelEnabled
		{
			get { return MoreParametersLinkLabelCore.Enabled; }
			set { MoreParametersLinkLabelCore.Enabled = value; }
		}

		/// <summary>
		/// Gets or sets a value indicating whether <see cref="MoreParametersLinkLabelCore"/> is visible.
		/// </summary>
		[DefaultValue(true)]
		public virtual bool MoreParametersLinkLabelVisible
		{
			get { return MoreParametersLinkLabelCore.Visible; }
			set { MoreParametersLinkLabelCore.Visible = value; }
		}

		#endregion Public properties

		#region Non public fields

		private LinkLabel _MoreParametersLinkLabelCore;

		#endregion Non public fields
	}

	#endregion BElementLinkLabelsControla

	#region BElementsControl

	#region BElementsControl

	#region BElementsControl<TElement, TBottomControl>

	/// <summary>
	/// Base class for all 'BElements_Control' classes. This class represents a <see cref="BTabPanel"/>-based class, which can contain a set of <see cref="BElementControl{T}"/> instances.
	/// </summary>
	/// <typeparam name="TElement"><seealso cref="BElement"/></typeparam>
	/// <typeparam name="TBottomControl"><seealso cref="Control"/></typeparam>
	public abstract class BElementsControl<TElement, TBottomControl> : BElementsControlBase<TElement, TBottomControl>
		where TElement : BElement
		where TBottomControl : Control, new()
	{
		#region Constructors

		/// <summary>
		/// Class constructor.
		/// </summary>
		public BElementsControl(BExtension extension)
			: base(extension)
		{
			Initialize();
		}

		#endregion Constructors

		#region Protected methods

		/// <summary>
		/// Creates new element instance.
		/// </summary>
		/// <param name="element">Specified <see cref="BElement"/> value.<para>
		/// Type: <see cref="BElement"/></para></param>
		/// <returns>If succeess, the new element instance, otherwise null.</returns>
		protected abstract IBElementControl<TElement> NewElementControl(TElement element);

		/// <summary>
		/// Gets the list of elements represented by this control.
		/// </summary>
		public abstract BBindingList<TElement> Elements { get; }

		/// <summary>
		/// Initializes control's events.
		/// </summary>
		private void Initialize()
		{
			// The extension passed to the constructor must have Data set, or subscribing here
			// throws.
			Extension.Data.BridgeChanged += new EventHandler(OnExtensionDataBridgeChanged);
			Extension.Data.BridgeChanging += new EventHandler(OnExtensionDataBridgeChanging);
		}

		protected virtual void OnExtensionDataBridgeChanging(object sender, EventArgs e)
		{
			OnExtensionDataBridgeChanging();
		}

		protected virtual void OnExtensionDataBridgeChanging()
		{
			if (this.Bridge != null && Elements != null)
			{
				// Reset event handler
				Elements.ListChanged -= new ListChangedEventHandler(OnElementsListChanged);
			}
		}

		protected virtual void OnExtensionDataBridgeChanged(object sender, EventArgs e)
		{
			OnExtensionDataBridgeChanged();
		}

		protected virtual void OnExtensionDataBridgeChanged()
		{
			if (this.Bridge != null && Elements != null)
			{
				// Set event handler
				Elements.ListChanged += new ListChangedEventHandler(OnElementsListChanged);

				// Update
				UpdateElementControls(new ListChangedEventArgs(ListChangedType.Reset, 0));
			}
		}

		protected virtual void OnElementsListChanged(object sender, ListChangedEventArgs e)
		{
			UpdateElementControls(e);
		}

		/// <summary>
		/// Updates layout to synchronize with the element list.
		/// </summary>
		protected virtual void UpdateElementControls(ListChangedEventArgs e)
		{
			if (e.ListChangedType == ListChangedType.ItemAdded)
			{
				// Get element
				TElement element = Elements[e.NewIndex];

				// Create new element control for element and set extension
				IBElementControl<TElement> argElementControl = this.NewElementControl(element);
				if (argElementControl != null)
				{
					argElementControl.Extension = this.Extension;
				}

				// Insert tab
				TabPanel.InsertTab(e.NewIndex, argElementControl as Control);
			}
			else if (e.ListChangedType == ListChangedType.ItemDeleted)
			{
				// Dispose control
				Control argElementControl = this.TabPanel.GetTab(e.NewIndex);
				// The tab is read before it is removed, so the right control is disposed after it
				// leaves the panel.
				this.TabPanel.RemoveTab(e.NewIndex);
				// This throws if the tab at that index held a null control.
				argElementControl.Dispose();
			}
			else if (e.ListChangedType == ListChangedType.Reset)
			{
				// Clear all tabs
				this.TabPanel.ClearTabs();
				// Tabs are inserted at increasing indices so their order matches the element list.
				int index = 0;

				// Add all tabs..
				foreach (TElement argElement in Elements)
				{
					// Create new element control for element and set extension
					IBElementControl<TElement> argElementControl = this.NewElementControl(argElement);
					if (argElementControl != null)
					{
						argElementControl.Extension = this.Extension;
					}

					// Insert tab
					TabPanel.InsertTab(index, argElementControl as Control);

					// Increment 'index'
					index += 1;
				}
			}
		}

		#endregion Protected methods
	}

	#endregion BElementsControl<TElement, TBottomControl>

	#endregion BElementsControl

	#region BElementsControlBase<TElement, TBottomControl>

	/// <summary>
	/// Base class for all 'BElements_Control' classes. This class represents two <see cref="BTabPanel"/> or <see cref="BSplitPanel"/>-based class, which can contain a set of <see cref="BElement"/> instances.
	/// </summary>
	/// <typeparam name="TElement"><seealso cref="BElement"/></typeparam>
	/// <typeparam name="TBottomControl"><seealso cref="Control"/></typeparam>
	public class BElementsControlBase<TElement, TBottomControl> : BPanel, IBBridgeControl, IBElementsControl
		where TElement : BElement
		where TBottomControl : Control, new()
	{
		#region Constructors

		/// <summary>
		/// Initializes new instance of <see cref="BElementsControlBase<TElement, TBottomControl>"/> class without specified extension.
		/// </summary>
		public BElementsControlBase()
			: base()
		{
			InitializeControl();
		}

		/// <summary>
		/// Initializes new instance of <see cref="BElementsControlBase<TElement, TBottomControl>"/> class with specified extension.
		/// </summary>
		/// <param name="extension">
		/// Specified extension associated with the new instance.<para>
		/// type: <see cref="BExtension"/></para>
		/// </param>
		public BElementsControlBase(BExtension extension)
			: base(extension)
		{
			InitializeControl();
		}

		/// <summary>
		/// Initializes all values and local variables.
		/// </summary>
		private void InitializeControl()
		{
			_SplitPanel = new BSplitPanel();
			_TabPanel = new BTabPanel();
			_TabPanel.SuspendLayout();
			_SplitPanel.SuspendLayout();
			this.SuspendLayout();

			// _TabPanel
			_TabPanel.Dock = DockStyle.Fill;
			_TabPanel.Name = "_TabPanel";
			_TabPanel.SelectedIndexChanged += new EventHandler(OnTabPanelSelectedIndexChanged);

			// _SplitPanel
			_SplitPanel.Name = "_SplitPanel";
			_SplitPanel.Orientation = Orientation.Horizontal;
			_SplitPanel.Panel1.Controls.Add(_TabPanel);
			// The bottom half stays collapsed until a non-null bottom control is set.
			_SplitPanel.Panel2Collapsed = true;
			this.Controls.Add(_SplitPanel);

			// this
			base.Name = this.Name;

			// A bottom control is created only when a subclass overrides UseCreateControl to
			// return true. The base returns false.
			if (this.UseCreateControl)
			{
				// This runs from the base constructor, so an override that reads subclass fields
				// sees them before the subclass constructor has set them.
				this.BottomControl = Activator.CreateInstance<TBottomControl>();
			}

			_TabPanel.ResumeLayout(false);
			_SplitPanel.ResumeLayout(false);
			this.ResumeLayout(false);
		}

		#endregion Constructors

		#region Protected methods

		protected virtual void OnTabPanelSelectedIndexChanged(object sender, EventArgs e)
		{
			OnSelectedTabChanged();
		}

		protected virtual void OnSelectedTabChanged()
		{
			if (this.Extension.ControlsBridge != null)
			{
				this.Extension.ControlsBridge.SetSelected(this);
			}
		}

		#endregion Protected methods

		#region Non public fields

		/// <summary>
		/// Specifies the tab panel holding one tab per element.<para>
		/// Type: <see cref="BTabPanel"/></para>
		/// </summary>
		private BTabPanel _TabPanel;

		/// <summary>
		/// Specifies the container holding the tab panel and the <see cref="BottomControl"/>.<para>
		/// Type: <see cref="BSplitPanel"/></para>
		/// </summary>
		private BSplitPanel _SplitPanel;

		/// <summary>
		/// Specifies the <see cref="Control"/> associated with <see cref="BottomControl"/> property.<para>
		/// Type: <see cref="Control"/></para>
		/// </summary>
		private Control _BottomControl = null;

		#endregion Non public fields

		#region Public properties

		/// <summary>
		/// Sets a new <see cref="BottomControl"/> instance.
		/// </summary>
		/// <param name="value">If <c>null</c>, the <see cref="BottomControl"/> property gets hidden, otherwise the new instance of <see cref="BottomControl"/> property created.</param>
		public virtual void SetBottomControl(Control value)
		{
			if (_BottomControl != value)
			{
				_BottomControl = value;

				_SplitPanel.Panel2.Controls.Clear();
				if (_BottomControl != null)
				{
					// Wrapping
					Control argControl = _BottomControl;
					// This condition is true for any control that is not both types at once, so
					// the wrapping almost always takes place.
					if (!(argControl is BSingleTabPanel) || !(argControl is BTabPanel))
					{
						// The bottom control is wrapped in a single-tab panel unless it is both a
						// BSingleTabPanel and a BTabPanel. The wrapper takes the control as its
						// child, so the control is moved out of any previous parent.
						argControl = new BSingleTabPanel() { Controls = { _BottomControl }, Dock = DockStyle.Fill, Name = "_SingleTabPanel", UseShadow = false };
					}

					// Set dock
					_BottomControl.Dock = DockStyle.Fill;

					// Add
					_SplitPanel.Panel2.Controls.Add(argControl);

					// Show
					_SplitPanel.Panel2Collapsed = false;
				}
				else
				{
					// Hide
					_SplitPanel.Panel2Collapsed = true;
				}
			}
		}

		/// <summary>
		/// Specifies the <see cref="BBridge"/> associated with <see cref="Extension"/>.<para>
		/// type: <see cref="BBridge"/></para>
		/// </summary>
		public virtual BBridge Bridge
		{
			get { return this.Extension.Bridge; }
		}

		/// <summary>
		/// Gets an access to <see cref="BTabPanel"/>.<para>
		/// type: <see cref="BTabPanel"/></para>
		/// </summary>
		protected virtual BTabPanel TabPanel
		{
			get { return _TabPanel; }
		}

		/// <summary>
		/// Gets an access to <see cref="BSplitPanel"/>.<para>
		/// type: <see cref="BSplitPanel"/></para>
		/// </summary>
		protected virtual BSplitPanel SplitPanel
		{
			get { return _SplitPanel; }
		}

		public virtual Control BottomControl
		{
			get { return _BottomControl; }
			set { SetBottomControl(value); }
		}

		public virtual bool UseCreateControl
		{
			get { return false; }
		}

		public virtual IBElementControl SelectedElementControl
		{
			// Tabs that are not BElementControl, including null inserted tabs, give null here.
			get { return _TabPanel.SelectedTab as BElementControl; }
		}

		#region Public virtual properties

		/// <summary>
		/// Gets the name of the control.
		/// </summary>
		[Browsable(false), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
		public virtual new String Name
		{
			// Every instance reports the same fixed name, whatever Control.Name holds.
			get { return "BElementsControl"; }
		}

		#endregion Public virtual properties

		#endregion Public properties
	}

	#endregion BElementsControlBase<TElement, TBottomControl>

	#endregion BElementsControl
}
