// The program's own missing code: the toolbox of the extension window (Autodesk.REX.Controls.CREXToolbox):
// the list on the side of the main form from which the user opens the module's pages. Items stand alone
// or in tabs (categories) that open and close; choosing an item raises SelectItem.
using System;
using System.Collections.ObjectModel;
using System.Drawing;
using System.Drawing.Drawing2D;
using System.Windows.Forms;

namespace Autodesk.REX.Controls.CREXToolbox
{
	/// <summary>
	/// Signature of the SelectItem handlers; the toolbox passes itself as sender.
	/// </summary>
	public delegate void ItemSelectionEventHandler(object sender, ItemSelectionEventArgs e);

	/// <summary>The item the user chose.</summary>
	public class ItemSelectionEventArgs : EventArgs
	{
		/// <summary>
		/// Set once by the constructor; the event arguments never change the chosen item.
		/// </summary>
		private readonly Toolbox.Item item;

		public ItemSelectionEventArgs(Toolbox.Item item)
		{
			this.item = item;
		}

		public Toolbox.Item Item
		{
			get { return item; }
		}
	}

	/// <summary>
	/// A custom-drawn control. Every paint, hover and click rebuilds the row layout from the Items
	/// and Categories collections, and selection changes flow through SelectAndRaise.
	/// </summary>
	public class Toolbox : Control
	{
		/// <summary>How a part of the toolbox is painted.</summary>
		public enum ColorStyle
		{
			/// <summary>
			/// Fill paints nothing for None, fills with the top colour alone for Color, and blends
			/// top to bottom for the two gradients.
			/// </summary>
			None,
			Color,
			GradientVert,
			GradientHorz,
		}

		/// <summary>An entry of the toolbox: a page of the module.</summary>
		public class Item
		{
			/// <summary>
			/// The collections set these back-references. An item in the toolbox's own Items gets
			/// owner set and tab null; an item in a tab's Items gets tab set and owner null.
			/// </summary>
			internal Toolbox owner;
			internal Tab tab;

			public string Text { get; set; }
			public string Name { get; set; }
			public Image Image { get; set; }
			public object Tag { get; set; }

			public Item()
			{
				Text = "";
				Name = "";
			}

			/// <summary>The toolbox that shows the item; null while it is in none.</summary>
			public Toolbox Toolbox
			{
				// A tabbed item reaches its toolbox through the tab, so it has none until that tab
				// sits in some toolbox's Categories.
				get { return tab != null ? tab.owner : owner; }
			}

			public bool Selected
			{
				// Compares by reference with the toolbox's selection, so only this exact instance
				// counts as selected.
				get { return Toolbox != null && Toolbox.selectedItem == this; }
			}

			/// <summary>Makes the item the chosen one and raises the toolbox's SelectItem.</summary>
			public void Select()
			{
				// Does nothing, and raises no event, when the item belongs to no toolbox.
				Toolbox box = Toolbox;
				if (box != null)
					box.SelectAndRaise(this);
			}
		}

		/// <summary>A category of items, which opens and closes.</summary>
		public class Tab
		{
			internal Toolbox owner;
			private readonly ItemCollection items;
			/// <summary>
			/// Tabs start open, so a new tab's items are laid out at once.
			/// </summary>
			private bool opened = true;

			public string Text { get; set; }
			public string Name { get; set; }
			public object Tag { get; set; }
			public bool AllowDelete { get; set; }

			public Tab()
			{
				Text = "";
				Name = "";
				// Created with no owner; Changed looks up the toolbox through the tab each time,
				// so these items reach whichever toolbox the tab is added to later.
				items = new ItemCollection(null, this);
			}

			public ItemCollection Items
			{
				get { return items; }
			}

			public bool Opened
			{
				get { return opened; }
				set
				{
					// Repaints on every set, even when the value does not change; a tab in no
					// toolbox only stores the flag.
					opened = value;
					if (owner != null)
						owner.Invalidate();
				}
			}
		}

		/// <summary>
		/// Keeps each item's owner and tab references in step with membership and repaints the
		/// toolbox after every change.
		/// </summary>
		public class ItemCollection : Collection<Item>
		{
			private readonly Toolbox owner;
			private readonly Tab tab;

			internal ItemCollection(Toolbox owner, Tab tab)
			{
				this.owner = owner;
				this.tab = tab;
			}

			protected override void InsertItem(int index, Item item)
			{
				item.owner = owner;
				item.tab = tab;
				base.InsertItem(index, item);
				Changed();
			}

			protected override void SetItem(int index, Item item)
			{
				item.owner = owner;
				item.tab = tab;
				base.SetItem(index, item);
				Changed();
			}

			protected override void RemoveItem(int index)
			{
				// References are cleared before the base removal, while this[index] still points
				// at the leaving item.
				this[index].owner = null;
				this[index].tab = null;
				base.RemoveItem(index);
				Changed();
			}

			protected override void ClearItems()
			{
				foreach (Item item in this)
				{
					item.owner = null;
					item.tab = null;
				}
				base.ClearItems();
				Changed();
			}

			private void Changed()
			{
				// Resolves the toolbox at the time of the change. Nothing is repainted when a
				// tab's collection belongs to a tab in no toolbox.
				Toolbox box = owner ?? (tab != null ? tab.owner : null);
				if (box != null)
					box.Invalidate();
			}
		}

		/// <summary>
		/// Its owner is always the constructing toolbox, so the Invalidate calls below need no null
		/// check.
		/// </summary>
		public class TabCollection : Collection<Tab>
		{
			private readonly Toolbox owner;

			internal TabCollection(Toolbox owner)
			{
				this.owner = owner;
			}

			protected override void InsertItem(int index, Tab tab)
			{
				tab.owner = owner;
				base.InsertItem(index, tab);
				owner.Invalidate();
			}

			protected override void SetItem(int index, Tab tab)
			{
				tab.owner = owner;
				base.SetItem(index, tab);
				owner.Invalidate();
			}

			protected override void RemoveItem(int index)
			{
				this[index].owner = null;
				base.RemoveItem(index);
				owner.Invalidate();
			}

			protected override void ClearItems()
			{
				foreach (Tab tab in this)
					tab.owner = null;
				base.ClearItems();
				owner.Invalidate();
			}
		}

		private readonly ItemCollection items;
		private readonly TabCollection categories;
		/// <summary>
		/// Changed only by SelectAndRaise.
		/// </summary>
		private Item selectedItem;
		/// <summary>
		/// Set by OnMouseMove and cleared by OnMouseLeave; only item rows count, never tab headers.
		/// </summary>
		private Item hoverItem;

		public Toolbox()
		{
			items = new ItemCollection(this, null);
			categories = new TabCollection(this);
			// The control paints everything itself in OnPaint, double-buffered, and is repainted
			// whole on each resize.
			SetStyle(ControlStyles.AllPaintingInWmPaint | ControlStyles.OptimizedDoubleBuffer | ControlStyles.ResizeRedraw | ControlStyles.UserPaint, true);
			ItemHeight = 24;
			TabHeight = 22;
			TabFont = Font;
			ShowAll = true;
			AllowToolboxItems = true;
			BackColorGradientStart = SystemColors.Window;
			BackColorGradientEnd = SystemColors.Window;
			ItemHoverColor = SystemColors.ControlLight;
			ItemHoverColorBottom = SystemColors.ControlLight;
			ItemSelectColor = SystemColors.Highlight;
			ItemSelectColorBottom = SystemColors.Highlight;
			ItemSelectHoverColor = SystemColors.Highlight;
			ItemSelectHoverColorBottom = SystemColors.Highlight;
			ItemSelectBorderColor = SystemColors.ControlDark;
			TabColorStyle = ColorStyle.Color;
			TabSelectColorBottom = SystemColors.Control;
			DrawTabUnderline = ColorStyle.None;
			BorderColor = SystemColors.ControlDark;
		}

		/// <summary>The user chose an item, or Item.Select was called.</summary>
		public event ItemSelectionEventHandler SelectItem;

		/// <summary>The items outside any tab.</summary>
		public ItemCollection Items
		{
			get { return items; }
		}

		/// <summary>The tabs.</summary>
		public TabCollection Categories
		{
			get { return categories; }
		}

		public Item SelectedItem
		{
			get { return selectedItem; }
		}

		public bool ShowAll { get; set; }
		public bool ShowPointer { get; set; }
		/// <summary>
		/// When false, clicking a tab header leaves it as it is.
		/// </summary>
		public bool AllowTabsActions { get; set; }
		/// <summary>
		/// When false, the toolbox's own Items are not laid out, so they are neither drawn nor
		/// clickable.
		/// </summary>
		public bool AllowToolboxItems { get; set; }
		public bool DrawCollapsedIcon { get; set; }
		public bool DrawTabLevel { get; set; }
		/// <summary>
		/// Any value but None draws the same one-pixel line in BorderColor; the style itself picks
		/// no look.
		/// </summary>
		public ColorStyle DrawTabUnderline { get; set; }
		public int ItemHeight { get; set; }
		public int TabHeight { get; set; }
		public Font TabFont { get; set; }
		public Color BackColorGradientStart { get; set; }
		public Color BackColorGradientEnd { get; set; }
		public Color ItemHoverColor { get; set; }
		public Color ItemHoverColorBottom { get; set; }
		public Color ItemSelectColor { get; set; }
		public Color ItemSelectColorBottom { get; set; }
		public Color ItemSelectHoverColor { get; set; }
		public Color ItemSelectHoverColorBottom { get; set; }
		public Color ItemSelectBorderColor { get; set; }
		public ColorStyle TabColorStyle { get; set; }
		public Color TabSelectColorBottom { get; set; }
		public Color BorderColor { get; set; }

		/// <summary>
		/// Opens a closed tab first so the chosen row is visible, then repaints. The event is
		/// raised even when the item was already selected.
		/// </summary>
		internal void SelectAndRaise(Item item)
		{
			selectedItem = item;
			if (item.tab != null && !item.tab.Opened)
				item.tab.Opened = true;
			Invalidate();
			if (SelectItem != null)
				SelectItem(this, new ItemSelectionEventArgs(item));
		}

		#region Layout and painting

		/// <summary>One row of the toolbox as drawn: a tab header or an item.</summary>
		private struct Row
		{
			public Rectangle Bounds;
			public Tab Tab;
			public Item Item;
		}

		/// <summary>
		/// Lays rows top to bottom at the control's full width: the loose items first, then each
		/// tab's header followed by its items. For example, with two loose items and ItemHeight 24,
		/// the first tab header starts at 48, and with TabHeight 22 its items start at 70.
		/// </summary>
		private System.Collections.Generic.List<Row> Rows()
		{
			System.Collections.Generic.List<Row> rows = new System.Collections.Generic.List<Row>();
			int top = 0;
			if (AllowToolboxItems)
			{
				foreach (Item item in items)
				{
					rows.Add(new Row { Bounds = new Rectangle(0, top, Width, ItemHeight), Item = item });
					top += ItemHeight;
				}
			}
			foreach (Tab tab in categories)
			{
				rows.Add(new Row { Bounds = new Rectangle(0, top, Width, TabHeight), Tab = tab });
				top += TabHeight;
				// A closed tab contributes only its header row, whatever ShowAll is.
				if (!tab.Opened && !ShowAll)
					continue;
				if (!tab.Opened)
					continue;
				foreach (Item item in tab.Items)
				{
					rows.Add(new Row { Bounds = new Rectangle(0, top, Width, ItemHeight), Item = item });
					top += ItemHeight;
				}
			}
			return rows;
		}

		/// <summary>
		/// Empty rectangles are skipped because LinearGradientBrush throws on a zero-sized
		/// rectangle, which occurs when the control has no width.
		/// </summary>
		private static void Fill(Graphics g, Rectangle r, Color top, Color bottom, ColorStyle style)
		{
			if (r.Width <= 0 || r.Height <= 0)
				return;
			if (style == ColorStyle.GradientVert || style == ColorStyle.GradientHorz)
			{
				using (LinearGradientBrush brush = new LinearGradientBrush(r, top, bottom, style == ColorStyle.GradientVert ? LinearGradientMode.Vertical : LinearGradientMode.Horizontal))
					g.FillRectangle(brush, r);
			}
			else if (style != ColorStyle.None)
			{
				using (SolidBrush brush = new SolidBrush(top))
					g.FillRectangle(brush, r);
			}
		}

		protected override void OnPaint(PaintEventArgs e)
		{
			Graphics g = e.Graphics;
			// The background is always a vertical blend; with the default colours, both Window, it
			// looks solid.
			Fill(g, ClientRectangle, BackColorGradientStart, BackColorGradientEnd, ColorStyle.GradientVert);
			foreach (Row row in Rows())
			{
				if (row.Tab != null)
				{
					// Tab headers always blend from SystemColors.Control at the top to
					// TabSelectColorBottom.
					Fill(g, row.Bounds, SystemColors.Control, TabSelectColorBottom, TabColorStyle);
					TextRenderer.DrawText(g, row.Tab.Text, TabFont ?? Font, row.Bounds, ForeColor, TextFormatFlags.VerticalCenter | TextFormatFlags.Left | TextFormatFlags.EndEllipsis);
					if (DrawTabUnderline != ColorStyle.None)
					{
						using (Pen pen = new Pen(BorderColor))
							g.DrawLine(pen, row.Bounds.Left, row.Bounds.Bottom - 1, row.Bounds.Right, row.Bounds.Bottom - 1);
					}
					continue;
				}
				// A row can be both selected and hovered; that case uses the SelectHover colour
				// pair below.
				bool selected = row.Item == selectedItem;
				bool hover = row.Item == hoverItem;
				if (selected)
				{
					Fill(g, row.Bounds, hover ? ItemSelectHoverColor : ItemSelectColor, hover ? ItemSelectHoverColorBottom : ItemSelectColorBottom, ColorStyle.GradientVert);
					using (Pen pen = new Pen(ItemSelectBorderColor))
						g.DrawRectangle(pen, row.Bounds.Left, row.Bounds.Top, row.Bounds.Width - 1, row.Bounds.Height - 1);
				}
				else if (hover)
				{
					Fill(g, row.Bounds, ItemHoverColor, ItemHoverColorBottom, ColorStyle.GradientVert);
				}
				int left = row.Bounds.Left + 4;
				if (row.Item.Image != null)
				{
					// The icon is a square no taller than the row minus 2. For example, a 32-pixel
					// image in a 24-pixel row gives 22, drawn 1 pixel down, and the text starts at
					// 4+22+4 = 30.
					int size = Math.Min(row.Bounds.Height - 2, row.Item.Image.Height);
					g.DrawImage(row.Item.Image, new Rectangle(left, row.Bounds.Top + (row.Bounds.Height - size) / 2, size, size));
					left += size + 4;
				}
				// Clamped to 0 so a narrow control cannot produce a negative text width.
				Rectangle text = new Rectangle(left, row.Bounds.Top, Math.Max(0, row.Bounds.Right - left), row.Bounds.Height);
				TextRenderer.DrawText(g, row.Item.Text, Font, text, ForeColor, TextFormatFlags.VerticalCenter | TextFormatFlags.Left | TextFormatFlags.EndEllipsis);
			}
			// Drawn last so the rows cannot paint over the border.
			using (Pen pen = new Pen(BorderColor))
				g.DrawRectangle(pen, 0, 0, Width - 1, Height - 1);
			base.OnPaint(e);
		}

		/// <summary>
		/// Rows never overlap, so the first hit is the only one; points below the last row yield
		/// null.
		/// </summary>
		private Row? RowAt(Point p)
		{
			foreach (Row row in Rows())
			{
				if (row.Bounds.Contains(p))
					return row;
			}
			return null;
		}

		protected override void OnMouseMove(MouseEventArgs e)
		{
			Row? row = RowAt(e.Location);
			Item hover = row.HasValue ? row.Value.Item : null;
			// Repaints only when the hovered item actually changes, not on every mouse move.
			if (hover != hoverItem)
			{
				hoverItem = hover;
				Invalidate();
			}
			base.OnMouseMove(e);
		}

		protected override void OnMouseLeave(EventArgs e)
		{
			hoverItem = null;
			Invalidate();
			base.OnMouseLeave(e);
		}

		protected override void OnMouseClick(MouseEventArgs e)
		{
			Row? row = RowAt(e.Location);
			if (row.HasValue)
			{
				// Clicking an item selects it and raises SelectItem even if it is already
				// selected; clicking a header toggles it only when AllowTabsActions is set.
				if (row.Value.Item != null)
					row.Value.Item.Select();
				else if (row.Value.Tab != null && AllowTabsActions)
					row.Value.Tab.Opened = !row.Value.Tab.Opened;
			}
			Focus();
			base.OnMouseClick(e);
		}

		#endregion
	}

	/// <summary>The toolbox that the extension window hosts (the control named "Toolbox").</summary>
	public class HostToolbox : Toolbox
	{
	}
}
