/*
 * Helpers that find tool-strip items by name through nested drop-downs and hide redundant
 * separators. They also insert a new button or menu item after a named command with optional
 * separators, leaving out a separator where it would double up or border only hidden commands.
 */
using System;

using System.Collections.Generic;
using System.Windows.Forms;
using System.Drawing;

namespace REX.Common
{
	internal class REXUISupport
	{
		/// <summary>
		/// Searches top-level items in order and descends into each one's drop-down before moving
		/// on; returns the first item whose Name matches exactly.
		/// </summary>
		static public ToolStripItem GetControl(ToolStrip Ctrl, string Name)
		{
			foreach (ToolStripItem item in Ctrl.Items)
			{
				ToolStripItem it = GetControl(item, Name);
				if (it != null)
					return it;
			}
			return null;
		}

		static public ToolStripItem GetControl(ToolStripItem Ctrl, string Name)
		{
			if (Ctrl.Name == Name)
				return Ctrl;
			// Only drop-down items have children; for any other item the search stops at the item
			// itself.
			ToolStripDropDownItem DItem = Ctrl as ToolStripDropDownItem;
			if(DItem != null)
				if (DItem.DropDownItems != null)
					if(DItem.DropDownItems.Count > 0)
					{
						foreach (ToolStripItem item in DItem.DropDownItems)
						{
							ToolStripItem it = GetControl(item, Name);
							if (it != null)
								return it;
						}
					}
				
			return null;
		}

		/// <summary>
		/// Hides redundant visible separators. In a run of separators with no visible item between
		/// them, all but the last are hidden, and a separator after the last visible item is
		/// hidden. E.g. A, sep1, sep2, B, sep3 leaves A, sep2, B. Items already hidden are skipped,
		/// and nothing is made visible again.
		/// </summary>
		static public void HideToolStripSeparators(ToolStrip Container)
		{
			int SeparatorVisible = -1;
			int LastVisible = -1;
			for (int ctrl = 0; ctrl < Container.Items.Count; ctrl++)
			{
				ToolStripItem item = Container.Items[ctrl];
				if (item.Visible == true)
				{
					if (item is ToolStripSeparator)
					{
						LastVisible = ctrl;
						if (SeparatorVisible != -1)
							Container.Items[SeparatorVisible].Visible = false;
						SeparatorVisible = ctrl;
					}
					else
					{
						if(LastVisible == -1)
						{
							if (SeparatorVisible != -1)
							{
								Container.Items[SeparatorVisible].Visible = false;
								SeparatorVisible = -1;
							}
						}
						if (SeparatorVisible != -1)
							SeparatorVisible = -1;
						LastVisible = ctrl;
					}
				}
			}
			// A separator still pending at this point has no visible item after it.
			if (LastVisible != -1)
				if( SeparatorVisible != -1)
					if (SeparatorVisible >= LastVisible)
						Container.Items[SeparatorVisible].Visible = false;
		}

		/// <summary>
		/// Overload without hidden commands, so the separator checks look only at the direct
		/// neighbours.
		/// </summary>
		static public ToolStripItem AddToolStripItem(ToolStrip Container, string InsertAfterCommandName, String Name, string Description, Image Image, bool SeparatorLeft, bool SeparatorRight, ToolStripItemDisplayStyle DisplayStyle)
		{
			return AddToolStripItem(Container, InsertAfterCommandName, Name, Description, Image, SeparatorLeft, SeparatorRight, DisplayStyle, null);
		}
		/// <summary>
		/// Inserts the new item right after the named command, or appends it when no name is given
		/// or no item has that name. Returns the created item, with Description as its text.
		/// </summary>
		static public ToolStripItem AddToolStripItem(ToolStrip Container, string InsertAfterCommandName, String Name, string Description, Image Image, bool SeparatorLeft, bool SeparatorRight, ToolStripItemDisplayStyle DisplayStyle, List<string> HideCommands)
		{
			int Index = -1;
			ToolStripDropDownMenu OwnerMenu = null;

			if (!string.IsNullOrEmpty(InsertAfterCommandName))
			{
				ToolStripItem Itm = GetControl(Container, InsertAfterCommandName);
				if (Itm != null)
				{
					// Only an owner whose type is exactly ToolStripDropDownMenu gets a menu item
					// placed in that menu. Otherwise the anchor's index is looked up in
					// Container.Items, which gives -1 for an item nested elsewhere, so the new
					// button is appended.
					if(Itm.Owner.GetType().Equals(typeof(ToolStripDropDownMenu)))
					{
						OwnerMenu = (ToolStripDropDownMenu)Itm.Owner;
					}
					if(OwnerMenu != null)
					{
						Index = OwnerMenu.Items.IndexOf(Itm);
					}
					else
					{
						Index = Container.Items.IndexOf(Itm);
					}
				}
			}

			ToolStripItem Item;
			ToolStripItemCollection ItemList;
			
			if(OwnerMenu != null)
			{
				Item = new ToolStripMenuItem(Description, Image);
				ItemList = OwnerMenu.Items;
			}
			else
			{
				Item = new ToolStripButton(Description, Image);
				ItemList = Container.Items;
			}
			Item.Name = Name;
			Item.DisplayStyle = DisplayStyle;

			if (Index != -1)
			{
				// Index now points just past the anchor, at the insertion slot.
				Index++;
				if (SeparatorLeft)
				{
					//Set direction
					//Direction left to right
					bool Left = false;
					// No left separator when the item before is already one, when the list is
					// empty, or, with HideCommands, when everything before is a hidden command or
					// a separator. E.g. HideCommands {"Open"} and items [Open], inserting after
					// Open: no separator.
					if(Index > 0)
						if (ItemList[Index - 1].GetType().Equals(typeof(ToolStripSeparator)))
						{
							Left = true;
						}
					if (ItemList.Count == 0)
					{
						Left = true;
					}
					//Direction right to left
					if(Index > 0 && HideCommands != null)
					{
						bool Find = false;
						for(int i = Index -1; i >=0; i--)
						{
							if ((HideCommands.Contains(ItemList[i].Name) == false) &&
								(ItemList[i] is ToolStripSeparator == false))
							{
								Find = true;
								break;
							}
						}
						if (Find == false)
						{
							Left = true;
						}
					}

					if (Left == false)
					{
						ItemList.Insert(Index, (ToolStripItem)(new ToolStripSeparator()));
						// Moves past the new separator so the item lands to its right.
						Index++;
					}
				}
				ItemList.Insert(Index, Item);
				Index++;
				if (SeparatorRight)
				{
					//Set direction
					//Direction left to right
					bool RightL = false;
					// No right separator when the next item is already a separator or the new item
					// is alone. With HideCommands the scan starts at Index + 1, one past the
					// neighbour just checked.
					if (Index < ItemList.Count)
					{
						if (ItemList[Index].GetType().Equals(typeof(ToolStripSeparator)))
						{
							RightL = true;
						}
					}
					if (ItemList.Count == 1)
					{
						RightL = true;
					}
					//Direction right to left
					if (Index < ItemList.Count && HideCommands != null)
					{
						bool Find = false;
						for (int i = Index + 1; i < ItemList.Count; i++)
						{
							if ((HideCommands.Contains(ItemList[i].Name) == false) &&
								(ItemList[i] is ToolStripSeparator == false))
							{
								Find = true;
								break;
							}
						}
						if (Find == false)
						{
							RightL = true;
						}
					}

					if (RightL == false)
					{
						ItemList.Insert(Index, (ToolStripItem)(new ToolStripSeparator()));
					}
				}
			}
			else
			{
				// Without an anchor Index is -1, so only an empty list can suppress the left
				// separator, and the right separator is always added.
				if (SeparatorLeft)
				{
					bool Left = false;
					if (Index > 0)
						if (ItemList[Index - 1].GetType().Equals(typeof(ToolStripSeparator)))
						{
							Left = true;
						}
					if (ItemList.Count == 0)
					{
						Left = true;
					}
					if (Left == false)
					{
						ItemList.Add((ToolStripItem)(new ToolStripSeparator()));
					}
				}
				ItemList.Add(Item);
				if (SeparatorRight)
				{
					ItemList.Add((ToolStripItem)(new ToolStripSeparator()));
				}
			}

			return Item;
		}
	}
}
