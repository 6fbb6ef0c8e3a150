namespace ToolStripHelpers
{
    using System;
    using System.Collections.Generic;
    using System.Drawing;
    using System.Windows.Forms;

    internal class ToolStripHelper
    {
        /// <summary>
        /// Searches top-level items in order and each drop-down depth first, returning the first
        /// item whose Name matches, or null.
        /// </summary>
        public static ToolStripItem FindItemByName(ToolStrip toolStrip, string sName)
        {
            foreach (ToolStripItem item in toolStrip.Items)
            {
                ToolStripItem item2 = FindItemRecursive(item, sName);
                if (item2 != null)
                {
                    return item2;
                }
            }
            return null;
        }

        /// <summary>
        /// parentItem must not be null. Only ToolStripDropDownItem items are descended into; any
        /// other item kind ends that branch.
        /// </summary>
        public static ToolStripItem FindItemRecursive(ToolStripItem parentItem, string sName)
        {
            if (parentItem.Name == sName)
            {
                return parentItem;
            }
            ToolStripDropDownItem item = parentItem as ToolStripDropDownItem;
            if ((item != null) && ((item.DropDownItems != null) && (item.DropDownItems.Count != 0)))
            {
                foreach (ToolStripItem item2 in item.DropDownItems)
                {
                    ToolStripItem item3 = FindItemRecursive(item2, sName);
                    if (item3 != null)
                    {
                        return item3;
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
            int index = -1;
            int num2 = -1;
            for (int i = 0; i < toolStrip.Items.Count; i++)
            {
                ToolStripItem item = toolStrip.Items[i];
                if (item.Visible)
                {
                    if (item is ToolStripSeparator)
                    {
                        // A separator is still pending, so no visible item came between the two
                        // and the earlier one is hidden.
                        if (index != -1)
                        {
                            toolStrip.Items[index].Visible = false;
                        }
                        index = i;
                    }
                    else
                    {
                        if ((num2 == -1) && (index != -1))
                        {
                            toolStrip.Items[index].Visible = false;
                            index = -1;
                        }
                        if (index != -1)
                        {
                            index = -1;
                        }
                        num2 = i;
                    }
                }
            }
            // index >= num2 means the last visible item is the pending separator.
            if ((index != -1) && (index >= num2))
            {
                toolStrip.Items[index].Visible = false;
            }
        }

        public static ToolStripItem AddItem(ToolStrip toolStrip, string sName, string sNewName, string sText, System.Drawing.Image imgImage, bool bBeforeSeparator, bool bAfterSeparator, ToolStripItemDisplayStyle eDisplayStyle)
        {
            return AddItemAt(toolStrip, sName, sNewName, sText, imgImage, bBeforeSeparator, bAfterSeparator, eDisplayStyle, null);
        }

        /// <summary>
        /// With sName found, the new item goes right after it: a ToolStripMenuItem inside a
        /// drop-down menu, otherwise a ToolStripButton. With sName empty or not found, the item is
        /// appended to toolStrip.Items.
        /// </summary>
        public static ToolStripItem AddItemAt(ToolStrip toolStrip, string sName, string sNewName, string sText, System.Drawing.Image imgImage, bool bBeforeSeparator, bool bAfterSeparator, ToolStripItemDisplayStyle eDisplayStyle, List<string> ignoredNames)
        {
            int index = -1;
            ToolStripDropDownMenu ownerItem = null;
            if (!string.IsNullOrEmpty(sName))
            {
                ToolStripItem item = FindItemByName(toolStrip, sName);
                if (item != null)
                {
                    // Exact type match. An owner of a derived type takes the toolstrip branch,
                    // where IndexOf is -1 for a nested item, so the new item is appended instead.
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
            ToolStripItem item2 = null;
            ToolStripItemCollection items = null;
            if (ownerItem != null)
            {
                item2 = new ToolStripMenuItem(sText, imgImage);
                items = ownerItem.Items;
            }
            else
            {
                item2 = new ToolStripButton(sText, imgImage);
                items = toolStrip.Items;
            }
            item2.Name = sNewName;
            item2.DisplayStyle = eDisplayStyle;
            if (index != -1)
            {
                // index now points just past the anchor item.
                index++;
                if (bBeforeSeparator)
                {
                    // No leading separator when one already precedes the slot, or when every
                    // earlier item is a separator or listed in ignoredNames.
                    bool flag = false;
                    if ((index > 0) && items[index - 1].GetType().Equals(typeof(ToolStripSeparator)))
                    {
                        flag = true;
                    }
                    if (items.Count == 0)
                    {
                        flag = true;
                    }
                    if ((index > 0) && (ignoredNames != null))
                    {
                        bool flag2 = false;
                        for (int i = index - 1; i >= 0; i--)
                        {
                            if (!ignoredNames.Contains(items[i].Name) && !(items[i] is ToolStripSeparator))
                            {
                                flag2 = true;
                                break;
                            }
                        }
                        if (!flag2)
                        {
                            flag = true;
                        }
                    }
                    if (!flag)
                    {
                        items.Insert(index, new ToolStripSeparator());
                        // The separator took the slot, so the new item moves one place right.
                        index++;
                    }
                }
                items.Insert(index, item2);
                index++;
                if (bAfterSeparator)
                {
                    // No trailing separator when one already follows, when the new item is the
                    // only item, or when the items scanned from two places after it are all
                    // separators or ignored.
                    bool flag3 = false;
                    if ((index < items.Count) && items[index].GetType().Equals(typeof(ToolStripSeparator)))
                    {
                        flag3 = true;
                    }
                    if (items.Count == 1)
                    {
                        flag3 = true;
                    }
                    if ((index < items.Count) && (ignoredNames != null))
                    {
                        bool flag4 = false;
                        for (int j = index + 1; j < items.Count; j++)
                        {
                            if (!ignoredNames.Contains(items[j].Name) && !(items[j] is ToolStripSeparator))
                            {
                                flag4 = true;
                                break;
                            }
                        }
                        if (!flag4)
                        {
                            flag3 = true;
                        }
                    }
                    if (!flag3)
                    {
                        items.Insert(index, new ToolStripSeparator());
                    }
                }
                return item2;
            }
            // Here index is -1, so only an empty collection suppresses the leading separator.
            if (bBeforeSeparator)
            {
                bool flag5 = false;
                if ((index > 0) && items[index - 1].GetType().Equals(typeof(ToolStripSeparator)))
                {
                    flag5 = true;
                }
                if (items.Count == 0)
                {
                    flag5 = true;
                }
                if (!flag5)
                {
                    items.Add(new ToolStripSeparator());
                }
            }
            items.Add(item2);
            if (bAfterSeparator)
            {
                // On append the trailing separator is always added, with no check for a following
                // one.
                items.Add(new ToolStripSeparator());
            }
            return item2;
        }
    }
}
