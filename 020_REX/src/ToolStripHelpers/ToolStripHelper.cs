/*
 * Searches, tidies and extends Windows Forms tool strips. FindItemByName walks the top-level items
 * and, depth-first, the drop-down items beneath them. AddItemAt uses it to locate an anchor item
 * and inserts a new button or menu item right after it, optionally framed by separators; when no
 * anchor is found, the item is appended at the end. HideDuplicateSeparators hides redundant
 * visible separators among the top-level items.
 */
namespace ToolStripHelpers
{
    using System;
    using System.Collections.Generic;
    using System.Drawing;
    using System.Windows.Forms;

    internal class ToolStripHelper
    {
        public static ToolStripItem FindItemByName(ToolStrip toolStrip, string sName)
        {
            // The first match in depth-first pre-order wins: a same-named item inside an earlier
            // item's drop-down is found before a later top-level item.
            foreach (ToolStripItem item in toolStrip.Items)
            {
                ToolStripItem found = FindItemRecursive(item, sName);
                if (found != null)
                {
                    return found;
                }
            }
            return null;
        }

        public static ToolStripItem FindItemRecursive(ToolStripItem parentItem, string sName)
        {
            if (parentItem.Name == sName)
            {
                return parentItem;
            }
            // Only ToolStripDropDownItem subclasses, such as menu items, have children to search;
            // any other item ends the branch.
            ToolStripDropDownItem dropDown = parentItem as ToolStripDropDownItem;
            if ((dropDown != null) && ((dropDown.DropDownItems != null) && (dropDown.DropDownItems.Count != 0)))
            {
                foreach (ToolStripItem child in dropDown.DropDownItems)
                {
                    ToolStripItem found = FindItemRecursive(child, sName);
                    if (found != null)
                    {
                        return found;
                    }
                }
            }
            return null;
        }

        /// <summary>
        /// Hidden items are skipped, so separators with only hidden items between them count as
        /// adjacent. Of two adjacent visible separators the earlier is hidden, and a separator that
        /// starts or ends the visible items is hidden too.
        /// </summary>
        public static void HideDuplicateSeparators(ToolStrip toolStrip)
        {
            // index holds the visible separator still waiting to see what follows it, or -1 if
            // there is none.
            int index = -1;
            // lastItemIndex is the last visible non-separator item seen, or -1 before the first
            // one.
            int lastItemIndex = -1;
            // Only top-level items are examined; separators inside drop-downs are left as they
            // are.
            for (int i = 0; i < toolStrip.Items.Count; i++)
            {
                ToolStripItem item = toolStrip.Items[i];
                // ToolStripItem.Visible reads false while the owning strip is not shown, so on an
                // undisplayed strip no item passes this test and nothing is hidden.
                if (item.Visible)
                {
                    if (item is ToolStripSeparator)
                    {
                        if (index != -1)
                        {
                            toolStrip.Items[index].Visible = false;
                        }
                        index = i;
                    }
                    else
                    {
                        // Trace for Sep0, A, Sep2, Sep3, B, Sep5, all visible: Sep0 is hidden here
                        // at A, Sep2 is hidden when Sep3 arrives, and Sep5 is hidden after the
                        // loop, leaving A, Sep3, B.
                        if ((lastItemIndex == -1) && (index != -1))
                        {
                            toolStrip.Items[index].Visible = false;
                            index = -1;
                        }
                        if (index != -1)
                        {
                            // A visible item after a separator keeps that separator shown.
                            index = -1;
                        }
                        lastItemIndex = i;
                    }
                }
            }
            // index >= lastItemIndex means the last visible item is the pending separator.
            if ((index != -1) && (index >= lastItemIndex))
            {
                toolStrip.Items[index].Visible = false;
            }
        }

        public static ToolStripItem AddItem(ToolStrip toolStrip, string sName, string sNewName, string sText, System.Drawing.Image imgImage, bool bBeforeSeparator, bool bAfterSeparator, ToolStripItemDisplayStyle eDisplayStyle)
        {
            // Same as AddItemAt with no ignored names.
            return AddItemAt(toolStrip, sName, sNewName, sText, imgImage, bBeforeSeparator, bAfterSeparator, eDisplayStyle, null);
        }

        public static ToolStripItem AddItemAt(ToolStrip toolStrip, string sName, string sNewName, string sText, System.Drawing.Image imgImage, bool bBeforeSeparator, bool bAfterSeparator, ToolStripItemDisplayStyle eDisplayStyle, List<string> ignoredNames)
        {
            int index = -1;
            ToolStripDropDownMenu ownerItem = null;
            if (!string.IsNullOrEmpty(sName))
            {
                ToolStripItem item = FindItemByName(toolStrip, sName);
                if (item != null)
                {
                    // The owner type must be exactly ToolStripDropDownMenu. An anchor in any other
                    // owner is looked up among the top-level items; if it is not there, IndexOf
                    // gives -1 and the new item is appended to the strip.
                    if (item.Owner.GetType().Equals(typeof(ToolStripDropDownMenu)))
                    {
                        ownerItem = (ToolStripDropDownMenu) item.Owner;
                    }
                    if (ownerItem != null)
                    {
                        index = ownerItem.Items.IndexOf(item);
                    }
                    else
                    {
                        index = toolStrip.Items.IndexOf(item);
                    }
                }
            }
            ToolStripItem newItem = null;
            ToolStripItemCollection items = null;
            // Inside a drop-down menu the new item is a ToolStripMenuItem; elsewhere it is a
            // ToolStripButton in the strip's own items.
            if (ownerItem != null)
            {
                newItem = new ToolStripMenuItem(sText, imgImage);
                items = ownerItem.Items;
            }
            else
            {
                newItem = new ToolStripButton(sText, imgImage);
                items = toolStrip.Items;
            }
            newItem.Name = sNewName;
            newItem.DisplayStyle = eDisplayStyle;
            if (index != -1)
            {
                // Insertion starts just after the anchor. Example: items A, B, with anchor B, both
                // separators requested and no ignored names, give A, B, separator, new item,
                // separator.
                index++;
                if (bBeforeSeparator)
                {
                    bool skipLeading = false;
                    if ((index > 0) && items[index - 1].GetType().Equals(typeof(ToolStripSeparator)))
                    {
                        skipLeading = true;
                    }
                    if (items.Count == 0)
                    {
                        skipLeading = true;
                    }
                    // With ignoredNames, the leading separator is also dropped when everything
                    // before the new position is ignored or is a separator, since it would then
                    // separate nothing.
                    if ((index > 0) && (ignoredNames != null))
                    {
                        bool otherItemBefore = false;
                        for (int i = index - 1; i >= 0; i--)
                        {
                            if (!ignoredNames.Contains(items[i].Name) && !(items[i] is ToolStripSeparator))
                            {
                                otherItemBefore = true;
                                break;
                            }
                        }
                        if (!otherItemBefore)
                        {
                            skipLeading = true;
                        }
                    }
                    if (!skipLeading)
                    {
                        items.Insert(index, new ToolStripSeparator());
                        index++;
                    }
                }
                items.Insert(index, newItem);
                index++;
                if (bAfterSeparator)
                {
                    bool skipTrailing = false;
                    // The trailing separator is skipped when a separator already follows, when the
                    // new item is the only item, or, with ignoredNames, when nothing beyond the
                    // item right after the new one is a non-ignored non-separator.
                    if ((index < items.Count) && items[index].GetType().Equals(typeof(ToolStripSeparator)))
                    {
                        skipTrailing = true;
                    }
                    if (items.Count == 1)
                    {
                        skipTrailing = true;
                    }
                    if ((index < items.Count) && (ignoredNames != null))
                    {
                        bool otherItemAfter = false;
                        for (int j = index + 1; j < items.Count; j++)
                        {
                            if (!ignoredNames.Contains(items[j].Name) && !(items[j] is ToolStripSeparator))
                            {
                                otherItemAfter = true;
                                break;
                            }
                        }
                        if (!otherItemAfter)
                        {
                            skipTrailing = true;
                        }
                    }
                    if (!skipTrailing)
                    {
                        items.Insert(index, new ToolStripSeparator());
                    }
                }
                return newItem;
            }
            // With no anchor, index is -1, so the previous-item test never applies and only an
            // empty collection suppresses the leading separator; the trailing separator is always
            // appended.
            if (bBeforeSeparator)
            {
                bool skipLeading = false;
                if ((index > 0) && items[index - 1].GetType().Equals(typeof(ToolStripSeparator)))
                {
                    skipLeading = true;
                }
                if (items.Count == 0)
                {
                    skipLeading = true;
                }
                if (!skipLeading)
                {
                    items.Add(new ToolStripSeparator());
                }
            }
            items.Add(newItem);
            if (bAfterSeparator)
            {
                items.Add(new ToolStripSeparator());
            }
            return newItem;
        }
    }
}
