/*
 * Finds, adds and tidies items on a Windows Forms ToolStrip. FindItemByName and FindItemRecursive
 * search the strip depth-first through drop-down submenus. AddToolItemGrouped uses that search to
 * find an anchor and inserts a new button or menu item right after it, with optional separators,
 * or appends the item to the strip when no anchor is found. HideRedundantSeparators is a separate
 * pass that hides leading, trailing and doubled separators among the visible items.
 */
using System;
using System.Collections.Generic;
using System.Windows.Forms;
using System.Drawing;

namespace ToolStripTools
{
    internal class ToolStripHelper
    {
        public ToolStripHelper()
        {
        }

        public static ToolStripItem FindItemByName(ToolStrip toolStrip, string name)
        {
            // Returns the first match in order, checking each top-level item and its whole submenu
            // before moving on to the next top-level item; returns null when nothing matches.
            foreach (ToolStripItem toolStripItem1 in toolStrip.Items)
            {
                ToolStripItem toolStripItem2 = ToolStripHelper.FindItemRecursive(toolStripItem1, name);
                if (toolStripItem2 != null)
                    return toolStripItem2;
            }
            return (ToolStripItem)null;
        }

        public static ToolStripItem FindItemRecursive(ToolStripItem item, string name)
        {
            // The item is checked before its children, so a parent wins over a child with the same
            // name.
            if (item.Name == name)
                return item;
            ToolStripDropDownItem toolStripDropDownItem = item as ToolStripDropDownItem;
            if (toolStripDropDownItem != null && toolStripDropDownItem.DropDownItems != null && toolStripDropDownItem.DropDownItems.Count != 0)
            {
                foreach (ToolStripItem toolStripItem1 in toolStripDropDownItem.DropDownItems)
                {
                    ToolStripItem toolStripItem2 = ToolStripHelper.FindItemRecursive(toolStripItem1, name);
                    if (toolStripItem2 != null)
                        return toolStripItem2;
                }
            }

            return (ToolStripItem)null;
        }

        public static void HideRedundantSeparators(ToolStrip toolStrip)
        {
            // index1 holds the last visible separator not yet followed by a visible item, and
            // index2 holds the last visible non-separator. Hidden items are ignored entirely.
            int index1 = -1;
            int index2 = -1;
            for (int index3 = 0; index3 < toolStrip.Items.Count; ++index3)
            {
                ToolStripItem toolStripItem = toolStrip.Items[index3];                    
                if (toolStripItem.Visible)
                {
                    if (toolStripItem is ToolStripSeparator)
                    {
                        // Of two separators with nothing visible between them, the earlier one is
                        // hidden.
                        if (index1 != -1)
                            toolStrip.Items[index1].Visible = false;
                        index1 = index3;
                    }
                    else
                    {
                        // A separator before the first visible item is hidden.
                        if (index2 == -1 && index1 != -1)
                        {
                            toolStrip.Items[index1].Visible = false;
                            index1 = -1;
                        }
                        if (index1 != -1)
                            index1 = -1;
                        index2 = index3;
                    }
                }
            }
            // A separator after the last visible item is hidden. For example, Sep, A, Sep, Sep, B,
            // Sep leaves only A, the separator just before B, and B visible.
            if (index1 == -1 || index1 < index2)
                return;
            toolStrip.Items[index1].Visible = false;
        }

        public static ToolStripItem AddToolItem(ToolStrip toolStrip, string anchorName, string itemName, string text, Image image, bool separatorBefore, bool separatorAfter, ToolStripItemDisplayStyle displayStyle)
        {
            // Passes no group names, so each separator decision looks only at the item next to the
            // insertion point and at the collection size.
            return ToolStripHelper.AddToolItemGrouped(toolStrip, anchorName, itemName, text, image, separatorBefore, separatorAfter, displayStyle, (List<string>)null);
        }

        public static ToolStripItem AddToolItemGrouped(ToolStrip toolStrip, string anchorName, string itemName, string text, Image image, bool separatorBefore, bool separatorAfter, ToolStripItemDisplayStyle displayStyle, List<string> groupNames)
        {
            int index1 = -1;
            ToolStripDropDownMenu toolStripDropDownMenu = null;
            // An empty or null anchor name, or an anchor that is not found, leaves index1 at -1
            // and selects the append path below.
            if (!string.IsNullOrEmpty(anchorName))
            {
                ToolStripItem toolStripItem = ToolStripHelper.FindItemByName(toolStrip, anchorName);
                if (toolStripItem != null)
                {
                    // Only an owner whose type is exactly ToolStripDropDownMenu counts as a menu.
                    // For any other owner, the anchor's index in the strip's top-level items is
                    // used, which is -1 when the anchor lives somewhere else.
                    if (toolStripItem.Owner.GetType().Equals(typeof(ToolStripDropDownMenu)))
                        toolStripDropDownMenu = (ToolStripDropDownMenu)toolStripItem.Owner;
                    if (toolStripDropDownMenu != null)
                        index1 = toolStripDropDownMenu.Items.IndexOf(toolStripItem);
                    else
                        index1 = toolStrip.Items.IndexOf(toolStripItem);
                }
            }
            ToolStripItem toolStripItem1;
            ToolStripItemCollection itemCollection;
            // A menu gets a ToolStripMenuItem and the top-level strip gets a ToolStripButton, each
            // built with the given text and image.
            if (toolStripDropDownMenu != null)
            {
                toolStripItem1 = (ToolStripItem)new ToolStripMenuItem(text, image);
                itemCollection = toolStripDropDownMenu.Items;
            }
            else
            {
                toolStripItem1 = (ToolStripItem)new ToolStripButton(text, image);
                itemCollection = toolStrip.Items;
            }
            toolStripItem1.Name = itemName;
            toolStripItem1.DisplayStyle = displayStyle;
            if (index1 != -1)
            {
                // The insertion point is just after the anchor.
                ++index1;
                if (separatorBefore)
                {
                    bool flag = false;
                    // A leading separator is skipped when the item before the insertion point is
                    // already a separator, or when the collection is empty. With groupNames, it is
                    // also skipped when everything before the insertion point is a group member or
                    // a separator. For example, with groupNames A and B, items A, B and anchor B,
                    // index1 is 2, and since both earlier items belong to the group no separator
                    // is added.
                    if (index1 > 0 && itemCollection[index1 - 1].GetType().Equals(typeof(ToolStripSeparator)))
                        flag = true;
                    if (itemCollection.Count == 0)
                        flag = true;
                    if (index1 > 0 && groupNames != null)
                    {
                        bool isItem = false;
                        for (int index2 = index1 - 1; index2 >= 0; --index2)
                        {
                            if (!groupNames.Contains(itemCollection[index2].Name) && !(itemCollection[index2] is ToolStripSeparator))
                            {
                                isItem = true;
                                break;
                            }
                        }
                        if (!isItem)
                            flag = true;
                    }
                    if(!flag)
                    {
                        itemCollection.Insert(index1, (ToolStripItem)new ToolStripSeparator());
                        // Steps past the new separator so the item lands after it.
                        ++index1;
                    }
                }
                itemCollection.Insert(index1, toolStripItem1);
                // index1 now points just after the new item, where a trailing separator would go.
                ++index1;
                if (separatorAfter)
                {
                    bool flag = false;
                    // A trailing separator is skipped when the next item is already a separator,
                    // when the new item is the only item, or, with groupNames, when the scan from
                    // index1 + 1 onward finds nothing but group members and separators. When the
                    // new item is last, neither check applies, so a separator is added after it.
                    if (index1 < itemCollection.Count && itemCollection[index1].GetType().Equals(typeof(ToolStripSeparator)))
                        flag = true;
                    if (itemCollection.Count == 1)
                        flag = true;
                    if (index1 < itemCollection.Count && groupNames != null)
                    {
                        bool isItem = false;
                        for (int index2 = index1 + 1; index2 < itemCollection.Count; ++index2)
                        {
                            if (!groupNames.Contains(itemCollection[index2].Name) && !(itemCollection[index2] is ToolStripSeparator))
                            {
                                isItem = true;
                                break;
                            }
                        }
                        if (!isItem)
                            flag = true;
                    }
                    if(!flag)
                        itemCollection.Insert(index1, (ToolStripItem)new ToolStripSeparator());
                }
            }
            else
            {
                // Without an anchor index1 is -1, so the previous-item check never applies and
                // only an empty collection suppresses the leading separator. A requested trailing
                // separator is always appended. On this path the new item is always a
                // ToolStripButton added to the strip's top-level items.
                if (separatorBefore)
                {
                    bool flag = false;
                    if (index1 > 0 && itemCollection[index1 - 1].GetType().Equals(typeof(ToolStripSeparator)))
                        flag = true;
                    if (itemCollection.Count == 0)
                        flag = true;
                    if (!flag)
                        itemCollection.Add((ToolStripItem)new ToolStripSeparator());
                }
                itemCollection.Add(toolStripItem1);
                if (separatorAfter)
                    itemCollection.Add((ToolStripItem)new ToolStripSeparator());
            }
            return toolStripItem1;
        }
    }
}
