/*
 * Helps build Windows Forms tool strips: finding items by Name, inserting buttons or menu items
 * after an existing command with optional separators, and hiding redundant separators.
 * AddToolStripItem uses GetControl to locate the reference item. The reference item's owner
 * decides whether the new item goes into a drop-down menu or the top-level strip.
 * HideToolStripSeparators can be run after items are added or hidden to tidy the visible layout.
 */
using System.Windows.Forms;
using System.Drawing;
using System.Collections.Generic;

namespace REX.Shared.Common
{
    public class REXUISupport
    {
        public REXUISupport()
        {
        }

        static public ToolStripItem GetControl(ToolStrip Ctrl, string Name)
        {
            // Searches depth first in item order, descending into drop-down children, and returns
            // the first item whose Name matches, or null.
            foreach (ToolStripItem Itm in Ctrl.Items)
            {
                ToolStripItem Ret = GetControl(Itm, Name);
                if (Ret != null)
                {
                    return Ret;
                }
            }

            return null;
        }

        static public ToolStripItem GetControl(ToolStripItem Ctrl, string Name)
        {
            if (Ctrl.Name == Name)
            {
                return Ctrl;
            }

            // Only drop-down items such as menu items have children to search; other items match
            // by their own name or not at all.
            ToolStripDropDownItem Itm = Ctrl as ToolStripDropDownItem;
            if (Itm != null && Itm.DropDownItems != null && Itm.DropDownItems.Count > 0 )
            {
                foreach (ToolStripItem SubItm in Itm.DropDownItems)
                {
                    ToolStripItem Ret = GetControl(SubItm, Name);
                    if (Ret != null)
                    {
                        return Ret;
                    }
                }
            }

            return null;
        }

        static public void HideToolStripSeparators(ToolStrip Container)
        {
            int LastSeparator = -1;
            int LastItem      = -1;
            // Only visible items count, so separators with only hidden items between them are
            // treated as adjacent. Within a run of adjacent separators, all but the last are
            // hidden, and a separator that ends the visible items is hidden after the loop. For
            // example, [A, sep1, sep2, B, sep3] leaves sep1 and sep3 hidden. Separators are never
            // made visible again.
            for (int i = 0; i < Container.Items.Count; i++)
            {
                ToolStripItem Itm = Container.Items[i];
                if (Itm.Visible)
                {
                    if (Itm is ToolStripSeparator)
                    {
                        // LastItem is set for separators too, so at the end LastSeparator >=
                        // LastItem means the last visible item is a separator.
                        LastItem = i;
                        if (LastSeparator != -1)
                        {
                            Container.Items[LastSeparator].Visible = false;
                        }
                        LastSeparator = i;
                    }
                    else {

                        if (LastItem == -1 && LastSeparator != -1)
                        {
                            Container.Items[LastSeparator].Visible = false;
                            LastSeparator = -1;
                        }

                        if (LastSeparator != -1)
                        {
                            LastSeparator = -1;
                        }
                        LastItem = i;
                    }

                }
            }
            if (LastItem != -1 && LastSeparator != -1 && LastSeparator >= LastItem)
            {
                Container.Items[LastSeparator].Visible = false;
            }
        }

        static public ToolStripItem AddToolStripItem(ToolStrip Container, string InsertAfterCommandName, string Name, string Description, Image Image, bool SeparatorLeft, bool SeparatorRight, ToolStripItemDisplayStyle DisplayStyle)
        {
            return AddToolStripItem(Container, InsertAfterCommandName, Name, Description, Image, SeparatorLeft, SeparatorRight, DisplayStyle, null);
        }

        static public ToolStripItem AddToolStripItem(ToolStrip Container, string InsertAfterCommandName, string Name, string Description, Image Image, bool SeparatorLeft, bool SeparatorRight, ToolStripItemDisplayStyle DisplayStyle, List<string> HideCommands)
        {
            int InsertIndex = -1;
            ToolStripDropDownMenu DropDownMemu = null;
            if (!string.IsNullOrEmpty(InsertAfterCommandName))
            {
                ToolStripItem ItmRef = GetControl(Container, InsertAfterCommandName);
                if (ItmRef != null)
                {
                    // This is an exact type comparison: only an owner whose type is exactly
                    // ToolStripDropDownMenu counts as a drop-down. The new item then becomes a
                    // ToolStripMenuItem in that menu; otherwise a ToolStripButton goes into
                    // Container.Items.
                    if (ItmRef.Owner.GetType().Equals(typeof(ToolStripDropDownMenu)))
                    {
                        DropDownMemu = (ToolStripDropDownMenu)ItmRef.Owner;
                    }

                    if (DropDownMemu != null)
                    {
                        InsertIndex = DropDownMemu.Items.IndexOf(ItmRef);
                    }
                    else
                    {
                        // If the reference item is not a direct item of Container, IndexOf gives
                        // -1 and the new item is appended as if no reference were given.
                        InsertIndex = Container.Items.IndexOf(ItmRef);
                    }
                }
            }

            ToolStripItem Itm;
            ToolStripItemCollection Items;
            if (DropDownMemu != null)
            {
                Itm = new ToolStripMenuItem(Description, Image);
                Items = DropDownMemu.Items;
            }
            else
            {
                Itm = new ToolStripButton(Description, Image);
                Items = Container.Items;
            }
            Itm.Name = Name;
            Itm.DisplayStyle = DisplayStyle;
            if (InsertIndex != -1)
            {
                // Moves past the reference item; for [Open, Save] with Open as reference,
                // insertion starts at index 1.
                InsertIndex++;
                if (SeparatorLeft)
                {
                    bool DontAddMoreSeparators = false;
                    // A left separator is skipped when one already precedes the position or the
                    // collection is empty. It is also skipped when HideCommands is given and
                    // nothing before the position is a non-separator outside HideCommands.
                    if (InsertIndex > 0 && Items[InsertIndex - 1].GetType().Equals(typeof(ToolStripSeparator)))
                    {
                        DontAddMoreSeparators = true;
                    }
                    if (Items.Count == 0)
                    {
                        DontAddMoreSeparators = true;
                    }
                    if (InsertIndex > 0 && HideCommands != null)
                    {
                        bool HasVisibleNonSeparators = false;
                        for (int i = InsertIndex - 1; i >= 0; i--) //do not use last item which has been added
                        {
                            if (!HideCommands.Contains(Items[i].Name) && !(Items[i] is ToolStripSeparator))
                            {
                                HasVisibleNonSeparators = true;
                                break;
                            }
                        }
                        if (!HasVisibleNonSeparators)
                        {
                            DontAddMoreSeparators = true;
                        }
                    }
                    if (!DontAddMoreSeparators)
                    {
                        Items.Insert(InsertIndex, new ToolStripSeparator());
                        // The index advances past each inserted element, so with both separators
                        // requested, inserting X after Open turns [Open, Save] into [Open, sep, X,
                        // sep, Save].
                        InsertIndex++;
                    }
                }

                Items.Insert(InsertIndex, Itm);
                InsertIndex++;

                if (SeparatorRight)
                {
                    bool DontAddMoreSeparators = false;
                    // A right separator is skipped when a separator already follows or the new
                    // item is the only one. It is also skipped when HideCommands is given and no
                    // non-separator outside HideCommands lies from InsertIndex + 1 onward.
                    if (InsertIndex < Items.Count && Items[InsertIndex].GetType().Equals(typeof(ToolStripSeparator)))
                    {
                        DontAddMoreSeparators = true;
                    }
                    if (Items.Count == 1)
                    {
                        DontAddMoreSeparators = true;
                    }
                    if (InsertIndex < Items.Count && HideCommands != null)
                    {
                        bool HasVisibleNonSeparators = false;
                        for (int i = InsertIndex + 1; i < Items.Count; i++) //do not use last item which has been added
                        {
                            if (!HideCommands.Contains(Items[i].Name) && !(Items[i] is ToolStripSeparator))
                            {
                                HasVisibleNonSeparators = true;
                                break;
                            }
                        }
                        if (!HasVisibleNonSeparators)
                        {
                            DontAddMoreSeparators = true;
                        }
                    }
                    if (!DontAddMoreSeparators)
                    {
                        Items.Insert(InsertIndex, new ToolStripSeparator());
                    }
                }
            }
            else
            {
                // With no usable reference the item is appended. Since InsertIndex is -1 here, the
                // left separator is skipped only for an empty collection, and a right separator is
                // always appended.
                if (SeparatorLeft)
                {
                    bool DontAddMoreSeparators = false;
                    if (InsertIndex > 0 && Items[InsertIndex - 1].GetType().Equals(typeof(ToolStripSeparator)))
                    {
                        DontAddMoreSeparators = true;
                    }
                    if (Items.Count == 0)
                    {
                        DontAddMoreSeparators = true;
                    }
                    if (!DontAddMoreSeparators)
                    {
                        Items.Add(new ToolStripSeparator());
                    }
                }

                Items.Add(Itm);

                if (SeparatorRight)
                {
                    Items.Add(new ToolStripSeparator());
                }
            }

            return Itm;
        }
    }
}
