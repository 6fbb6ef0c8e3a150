using System;
using System.Collections.Generic;
using System.ComponentModel;
using System.Drawing;
using System.Windows.Forms;

using REX.Bridges.Common.Extension;
using REX.Bridges.Common.Native;

namespace REX.Bridges.Common.Resources.Dialogs.Common
{
	/// <summary>
	/// Represents a <see cref="FlowLayoutPanel"/> control that implements the <see cref="System.ComponentModel.IExtenderProvider"/> and <see cref="IBExtensionControl"/> interfaces.
	/// <seealso cref="BExtensionControl"/>
	/// </summary>
	[ProvideProperty("Stretch", typeof(Control))]
	public class BFlowLayoutPanel : FlowLayoutPanel, IExtenderProvider, IBExtensionControl
	{
		private static readonly Padding DefaultMarginCore;
		private static readonly Size DefaultMaximumSizeCore;
		private static readonly Size DefaultMinimumSizeCore;
		private static readonly Padding DefaultPaddingCore;
		private static readonly Size DefaultSizeCore;
		private BExtension extensionCore;
		private bool loadedCore;
		private int updateCountCore;
		private List<Control> stretchExtendeesCore;
		private bool trimToMaxCore;
		private bool trimToLastCore;
		private EventHandler loadCore;
		private bool suppressStretch;
		private bool suppressTrimToLast;

		/// <summary>
		/// Initializes a new instance of the <see cref="BFlowLayoutPanel"/> class.
		/// </summary>
		public BFlowLayoutPanel()
		{
			InitializeComponent();
		}

		public BFlowLayoutPanel(BExtension extension) : this()
		{
			this.extensionCore = extension;
		}

		static BFlowLayoutPanel()
		{
			DefaultMarginCore = BDefaultValue.Forms.BFlowLayoutPanel.BMargin;
			DefaultMaximumSizeCore = BDefaultValue.Forms.BFlowLayoutPanel.BMaximumSize;
			DefaultMinimumSizeCore = BDefaultValue.Forms.BFlowLayoutPanel.BMinimumSize;
			DefaultPaddingCore = BDefaultValue.Forms.BFlowLayoutPanel.BPadding;
			DefaultSizeCore = BDefaultValue.Forms.BFlowLayoutPanel.BSize;
		}

		protected override void OnControlAdded(ControlEventArgs e)
		{
			// Stretch widths are computed before the new child is hooked, then the panel is
			// trimmed to include it.
			StretchControls();

			e.Control.SizeChanged += OnControlSizeChanged;
			Trim();

			base.OnControlAdded(e);
		}

		protected virtual void OnControlSizeChanged(object sender, EventArgs e)
		{
			Trim();
		}

		protected override void OnControlRemoved(ControlEventArgs e)
		{
			// The handler is detached so a control moved to another parent no longer resizes this
			// panel.
			e.Control.SizeChanged -= OnControlSizeChanged;
			Trim();

			base.OnControlRemoved(e);
		}

		private void InitializeComponent()
		{
			base.BackColor = BackColor;
		}

		/// <summary>
		/// Starts the paint process for this control.
		/// </summary>
		public virtual void BeginUpdate()
		{
			// Before a handle exists the call is ignored and the counter is not raised, so the
			// matching EndUpdate returns false.
			if (IsHandleCreated)
			{
				// Only the first nested call suspends painting; EndUpdate resumes it when the
				// count drops back to zero.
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
			// An EndUpdate without a matching BeginUpdate returns false and leaves the count at
			// zero.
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
		/// Gets whether the extendee should try to inflate to fill the parent control.
		/// </summary>
		/// <param name="extendee">The control to extend.</param>
		[DisplayName("Stretch")]
		[DefaultValue(false)]
		public virtual bool GetStretch(Control extendee)
		{
			return ((extendee != null) && (stretchExtendeesCore != null) && StretchExtendeesCore.Contains(extendee));
		}

		public virtual void SetStretch(Control extendee, bool value)
		{
			if (extendee != null)
			{
				if (value)
				{
					// Adding an extendee stretches at once; removing one leaves its current size
					// as it is.
					if ((stretchExtendeesCore == null) || (!StretchExtendeesCore.Contains(extendee)))
					{
						StretchExtendeesCore.Add(extendee);
						StretchControls();
					}
				}
				else
				{
					if ((stretchExtendeesCore != null) && (StretchExtendeesCore.Contains(extendee)))
						StretchExtendeesCore.Remove(extendee);
				}
			}
		}

		/// <summary>
		/// Triggers the OnSizeChanged event.
		/// </summary>
		/// <param name="e">Event args.</param>
		protected override void OnSizeChanged(EventArgs e)
		{
			base.OnSizeChanged(e);
			
			if (this.Visible)
			{
				StretchControls();
				Trim();
			}
		}

		/// <summary>
		/// Triggers the VisibleChanged event.
		/// </summary>
		/// <param name="e">Event args.</param>
		protected override void OnVisibleChanged(EventArgs e)
		{
			base.OnVisibleChanged(e);
		
			if (this.Visible)
			{
				StretchControls();
				Trim();
			}
		}

		public virtual void StretchControls()
		{
			if (suppressStretch)
				return;
			
			// The flag blocks re-entry, since resizing the panel or a child raises size events
			// that call back here.
			suppressStretch = true;
			if (this.Visible)
			{
				List<Control> visibleControls = new List<Control>();
				foreach (Control c in Controls)
				{
					if (c.Visible)
						visibleControls.Add(c);
				}

				if ((FlowDirection == FlowDirection.BottomUp) || (FlowDirection == FlowDirection.TopDown))
				{
					int width;
					if (TrimToMax)
					{
						width = 0;
						if (visibleControls.Count > 0)
						{
							foreach (Control z in visibleControls)
							{
								// In vertical flow the panel width becomes the widest child plus
								// its margins and the panel padding; e.g. widths 100 and 120,
								// margins 6, padding 4 give 130, and stretched children then get
								// 130 - 6 - 4 = 120.
								int currentWidth = z.Width + z.Margin.Horizontal + Padding.Horizontal;
								if (currentWidth > width)
									width = currentWidth;
							}
						}

						if (Width != width)
							Width = width;
					}
					else
						width = ClientSize.Width;

					foreach (Control x in visibleControls)
					{
						if (GetStretch(x))
						{
							// A stretched child fills the width minus its own margin and the panel
							// padding.
							int w = width - x.Margin.Horizontal - Padding.Horizontal;
							if (w != x.Width)
								x.Width = w;
						}
					}
				}
				else
				{
					int height;
					if (TrimToMax)
					{
						height = 0;
						if (visibleControls.Count > 0)
						{
							foreach (Control x in visibleControls)
							{
								// In horizontal flow the same rule applies to heights; with no
								// visible children the panel shrinks to 0.
								int currentHeight = x.Height + x.Margin.Vertical + Padding.Vertical;
								if (currentHeight > height)
									height = currentHeight;
							}
						}

						if (Height != height)
							Height = height;
					}
					else
						height = ClientSize.Height;

					foreach (Control x in visibleControls)
					{
						if (GetStretch(x))
						{
							int h = height - x.Margin.Vertical - Padding.Vertical;
							if (x.Height != h)
								x.Height = h;
						}
					}
				}
			}

			suppressStretch = false;
		}

		public virtual void Trim()
		{
			if (suppressTrimToLast)
				return;
			
			// The flag stops the size events raised by the resizing below from trimming again.
			suppressTrimToLast = true;
			if (TrimToLast)
			{
				int r = 0;
				if ((FlowDirection == FlowDirection.BottomUp) || (FlowDirection == FlowDirection.TopDown))
				{
					// The border size, Height minus ClientSize.Height, is added so that the client
					// area exactly fits every child, hidden ones included.
					r = Padding.Vertical + (Height - ClientSize.Height);
					foreach (Control x in Controls)
						r += x.Height + x.Margin.Vertical;

					if (Height != r)
						Height = r;
				}
				else if ((FlowDirection == FlowDirection.LeftToRight) || (FlowDirection == FlowDirection.RightToLeft))
				{
					// Unlike the vertical case, no border size is added to the width.
					r = Padding.Horizontal;
					foreach (Control x in Controls)
						r += x.Width + x.Margin.Horizontal;

					if (Width != r)
						Width = r;
				}
			}

			suppressTrimToLast = false;
		}

		protected override void OnCreateControl()
		{
			base.OnCreateControl();
			
			// Load is raised once the handle-backed control is created; Loaded stays true
			// afterwards.
			OnLoad();
		}

		protected virtual void OnLoad()
		{
			loadedCore = true;
			
			if (loadCore != null)
				loadCore(this, EventArgs.Empty);
		}

		/// <summary>
		/// Occurs when the <see cref="Extension"/> was changed.
		/// </summary>
		protected virtual void OnExtensionChanged()
		{
		}

		public event EventHandler Load
		{
			add
			{
				loadCore += value;
			}
			remove
			{
				loadCore -= value;
			}
		}

		[DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
		[Browsable(false)]
		public new Color BackColor
		{
			get
			{
				// The panel always reports a transparent background so the parent shows through;
				// the hidden property cannot be set.
				return Color.Transparent;
			}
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
		/// Gets a reference to the Extension for this bridge in a bridge project.
		/// </summary>
		[DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
		[Browsable(false)]
		public virtual BExtension Extension
		{
			get
			{
				// The search repeats on every read while no extension is found.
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
		[Browsable(false)]
		public virtual IBExtensionObject ExtensionParentObject
		{
			get
			{
				return BExtensionControl.FindExtensionParentObject(this);
			}
		}

		[Browsable(false)]
		public virtual bool Loaded
		{
			get
			{
				return loadedCore;
			}
		}

		/// <summary>
		/// Gets a reference to the REXAplication represented by the REX object.
		/// </summary>
		[Browsable(false)]
		public virtual REX.Common.REXApplication ThisApplication
		{
			get
			{
				return Extension.ThisApplication;
			}
		}

		/// <summary>
		/// Gets a reference to the current REXContext.
		/// </summary>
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

		protected virtual List<Control> StretchExtendeesCore
		{
			get
			{
				if (stretchExtendeesCore == null)
					stretchExtendeesCore = new List<Control>();

				return stretchExtendeesCore;
			}
		}

		[DefaultValue(false)]
		public virtual bool TrimToMax
		{
			get { return trimToMaxCore; }
			set
			{
				if (trimToMaxCore != value)
				{
					trimToMaxCore = value;

					StretchControls();
				}
			}
		}

		[DefaultValue(false)]
		public virtual bool TrimToLast
		{
			get { return trimToLastCore; }
			set
			{
				if (trimToLastCore != value)
				{
					trimToLastCore = value;

					Trim();
				}
			}
		}
		#region IExtenderProvider Members


		bool IExtenderProvider.CanExtend(object extendee)
		{
			Control control = extendee as Control;
			// Stretch is offered only for direct children of this panel.
			return ((control != null) && (control.Parent == this));
		}
		#endregion

		public virtual Size GetPreferedSize()
		{
			int width = 0;
			int height = 0;

			if ((FlowDirection == FlowDirection.BottomUp) || (FlowDirection == FlowDirection.TopDown))
			{
				foreach (Control x in Controls)
				{
					// The size ignores the cross-axis margins of children and adds the panel
					// padding once; e.g. vertical children 50x20 and 80x30 with margin 6 give 80 x
					// 62 before padding.
					width = Math.Max(width, x.Width);
					height += x.Height + x.Margin.Vertical;
				}
			}
			else
			{
				foreach (Control x in Controls)
				{
					height = Math.Max(height, x.Height);
					width += x.Width + x.Margin.Horizontal;
				}
			}

			width += Padding.Horizontal;
			height += Padding.Vertical;

			return new Size(width, height);
		}
	}
}
