/*
 * Keeps an ordered list of layout items (groups and selectable layouts) and mirrors it into the
 * host toolbox of a REXUI. ToolboxSetup rebuilds the toolbox: visible groups become tabs, other
 * visible items become entries in their group's tab or at top level, one entry is selected, and
 * the UI is set up with that item's options ORed with ConstOptions. Selecting a layout asks the UI
 * to remember the controls of the previous one and to set up the new one, and it updates
 * CurrentLayout. m_DisableEvents is raised while selection is changed in code, so the toolbox
 * select handlers return at once instead of running a second time.
 */
using System;
using System.Collections.Generic;
using System.Windows.Forms;
using Autodesk.REX.Controls.CREXToolbox;
using Autodesk.REX.Controls;
using System.Drawing;

namespace REX.Common
{
    using CREXToolbox = Autodesk.REX.Controls.CREXToolbox;
    public class REXLayout
    {
        /// <summary>
        /// UI that supplies the toolbox and image list and receives SetupControl, RememberControl
        /// and resize calls.
        /// </summary>
        private REXUI m_UI;

        /// <summary>
        /// Order matters: it sets toolbox order, and a group must come before its items for them to
        /// be placed in its tab.
        /// </summary>
        private List<REXLayoutItem> m_REXLayout = new List<REXLayoutItem>();
        /// <summary>
        /// Layout last selected through Select(REXLayoutItem); it is null until then, or after a
        /// name that is not found.
        /// </summary>
        private REXLayoutItem CurrentLayout = null;

        /// <summary>
        /// True while ToolboxSetup or ToolboxSelectLayout change the selection in code;
        /// ToolboxSelect and ToolboxDeSelect check it and return.
        /// </summary>
        private bool m_DisableEvents;

        private long m_DefaultOptions;
        public REXLayout(REXUI UI)
        {
            m_UI = UI;

            // DefaultOptions is used only when the toolbox ends up empty; ConstOptions starts at 0
            // and is ORed into every setup and remember call.
            m_DefaultOptions = 641L;
            m_ConstOptions = 0L;
            m_DisableEvents = false;
        }

        /// <summary>
        /// Disposes all controls from REXLayout. This function will be called by REXDialog.
        /// </summary> 
        public void DisposeControls()
        {
            for (int i = 0; i < Count; i++)
            {
                if (m_REXLayout[i].Dialog != null)
                {
                    m_REXLayout[i].Dialog.Dispose();
                    // Each reference is set to null after disposal, so calling DisposeControls a
                    // second time disposes nothing twice.
                    m_REXLayout[i].Dialog = null;
                }
                if (m_REXLayout[i].View != null)
                {
                    m_REXLayout[i].View.Dispose();
                    m_REXLayout[i].View = null;
                }
            }

            // The UI's main control and main form are disposed as well, so the UI cannot be reused
            // after this call.
            if (m_UI.MainControl != null)
            {
                m_UI.MainControl.Dispose();
                m_UI.MainControl = null;
            }
            if (m_UI.MainForm != null)
            {
                m_UI.MainForm.Dispose();
                m_UI.MainForm = null;
            }
        }

        /// <summary>
        /// Only empties the list; controls held by the items are not disposed.
        /// </summary>
        public void Clear()
        {
            m_REXLayout.Clear();
        }

        #region Setup
        public long DefaultOptions
        {
            get
            {
                return m_DefaultOptions;
            }
            set
            {
                m_DefaultOptions = value;
            }
        }

        private long m_ConstOptions;

        /// <summary>
        /// Bits that every SetupControl and RememberControl call adds to the item's own options,
        /// and the starting value of the sum in CalculateMainControlSize.
        /// </summary>
        public long ConstOptions
        {
            get
            {
                return m_ConstOptions;
            }
            set
            {
                m_ConstOptions = value;
            }
        }
        /// <summary>
        /// Same value as ConstOptions, viewed through the REXUI.SetupOptions enum.
        /// </summary>
        public REXUI.SetupOptions ConstOptionsByEnum
        {
            get
            {
                return (REXUI.SetupOptions)m_ConstOptions;
            }
            set
            {
                m_ConstOptions = (int)value;
            }
        }
        #endregion

        #region Basic Layout Setup
        /// <summary>
        /// Add Dialog layout  
        /// </summary>
        public void AddLayout_Dialog(string Name, string GroupName,
                string Description, Control Dialog, Image LayoutImage)
        {
            // Each AddLayout_ helper appends a selectable item whose option value is fixed by the
            // helper, so the helper chosen decides how the UI is set up.
            m_REXLayout.Add(
                new REXLayoutItem(REXLayoutItem.LayoutType.Layout, Name, GroupName,
                Description, 2L, Dialog, null, LayoutImage));
        }

        /// <summary>
        /// Add Dialog layout with Menu 
        /// </summary>
        public void AddLayout_Dialog_Menu(string Name, string GroupName,
                string Description, Control Dialog, Image LayoutImage)
        {
            m_REXLayout.Add(
                new REXLayoutItem(REXLayoutItem.LayoutType.Layout, Name, GroupName,
                Description, 66L, Dialog, null, LayoutImage));
        }

        /// <summary>
        /// Add Dialog layout with MenuStrip and ToolBar 
        /// </summary>
        public void AddLayout_Dialog_ToolBarMenu_ToolBar(string Name, string GroupName,
        string Description, Control Dialog, Image LayoutImage)
        {
            m_REXLayout.Add(
                new REXLayoutItem(REXLayoutItem.LayoutType.Layout, Name, GroupName,
                Description, 642L, Dialog, null, LayoutImage));
        }

        /// <summary>
        /// Add OptionsList, Menu, RightDialog layout 
        /// </summary>
        public void AddLayout_OptionsList_Menu_RightDialog(string Name, string GroupName,
                string Description, Control Dialog, Image LayoutImage)
        {
            m_REXLayout.Add(
                new REXLayoutItem(REXLayoutItem.LayoutType.Layout, Name, GroupName,
                Description, 67L, Dialog, null, LayoutImage));
        }
        /// <summary>
        /// add OptionsList, Menu, RightDialogAndViewOnTabs layout 
        /// </summary>
        public void AddLayout_OptionsList_Menu_RightDialogAndViewOnTabs(string Name, string GroupName,
                string Description, Control Dialog, Control View, Image LayoutImage)
        {
            m_REXLayout.Add(
                new REXLayoutItem(REXLayoutItem.LayoutType.Layout, Name, GroupName,
                Description, 71L, Dialog, View, LayoutImage));
        }

        /// <summary>
        /// add OptionsList, Menu, RightDialogAndViewAndHtmlNoteOnTabs layout 
        /// </summary>
        public void AddLayout_OptionsList_Menu_RightDialogAndViewAndHtmlNoteOnTabs(string Name, string GroupName,
                string Description, Control Dialog, Control View, Image LayoutImage)
        {
            m_REXLayout.Add(
                new REXLayoutItem(REXLayoutItem.LayoutType.Layout, Name, GroupName,
                Description, 79L, Dialog, View, LayoutImage));
        }
        /// <summary>
        /// add OptionsList, Menu, BottomDialog, RightDialog layout 
        /// </summary>
        public void AddLayout_OptionsList_Menu_BottomDialog_RightDialog(string Name, string GroupName,
                string Description, Control Dialog, Control BottomDialog, Image LayoutImage)
        {
            // Unlike the other helpers, BottomDialog goes in the argument position the others use
            // for Dialog, and Dialog in the position used for View.
            m_REXLayout.Add(
                new REXLayoutItem(REXLayoutItem.LayoutType.Layout, Name, GroupName,
                Description, 85L, BottomDialog, Dialog, LayoutImage));
        }

        /// <summary>
        /// add OptionsList, Menu, BottomDialog, RightDialogAndHtmlNoteOnTabs layout 
        /// </summary>
        public void AddLayout_OptionsList_Menu_BottomDialog_RightDialogAndHtmlNoteOnTabs(string Name, string GroupName,
                string Description, Control Dialog,Control BottomDialog, Image LayoutImage)
        {
            m_REXLayout.Add(
                new REXLayoutItem(REXLayoutItem.LayoutType.Layout, Name, GroupName,
                Description, 93L, BottomDialog,Dialog, LayoutImage));
        }

        /// <summary>
        /// add OptionsList, Menu, Toolbar, RightDialog layout 
        /// </summary>
        public void AddLayout_OptionsList_ToolBarMenu_ToolBar_RightDialog(string Name, string GroupName,
                string Description, Control Dialog, Image LayoutImage)
        {
            m_REXLayout.Add(
                new REXLayoutItem(REXLayoutItem.LayoutType.Layout, Name, GroupName,
                Description, 643L, Dialog, null, LayoutImage));
        }

        /// <summary>
        /// add OptionsList, Menu, Toolbar, RightDialogAndViewOnTabs layout 
        /// </summary>
        public void AddLayout_OptionsList_ToolBarMenu_ToolBar_RightDialogAndViewOnTabs(string Name, string GroupName,
                string Description, Control Dialog, Control View, Image LayoutImage)
        {
            m_REXLayout.Add(
                new REXLayoutItem(REXLayoutItem.LayoutType.Layout, Name, GroupName,
                Description, 647L, Dialog, View, LayoutImage));
        }

        /// <summary>
        /// add OptionsList, Menu, Toolbar, BottomDialog, RightDialog layout 
        /// </summary>
        public void AddLayout_OptionsList_ToolBarMenu_ToolBar_BottomDialog_RightDialog(string Name, string GroupName,
                string Description, Control Dialog, Control BottomDialog, Image LayoutImage)
        {
            m_REXLayout.Add(
                new REXLayoutItem(REXLayoutItem.LayoutType.Layout, Name, GroupName,
                Description, 661L, BottomDialog, Dialog, LayoutImage));
        }

        /// <summary>
        /// add OptionsList, Menu, ToolBar, BottomDialog, RightDialogAndHtmlNoteOnTabs layout 
        /// </summary>
        public void AddLayout_OptionsList_ToolBarMenu_ToolBar_BottomDialog_RightDialogAndHtmlNoteOnTabs(string Name, string GroupName,
                string Description, Control BottomDialog, Control Dialog, Image LayoutImage)
        {
            // Its parameters come in the opposite order from
            // AddLayout_OptionsList_ToolBarMenu_ToolBar_BottomDialog_RightDialog, so callers must
            // pass the bottom dialog first.
            m_REXLayout.Add(
                new REXLayoutItem(REXLayoutItem.LayoutType.Layout, Name, GroupName,
                Description, 669L, BottomDialog, Dialog, LayoutImage));
        }
        #endregion

        #region REXLayout Visibility Properties
        /// <summary>
        /// Returns layout index (or -1).
        /// </summary> 
        public int GetLayoutIndex(string LayoutName)
        {
            // Linear search with exact, case-sensitive name comparison; the first match wins when
            // names repeat.
            for (int i = 0; i < m_REXLayout.Count; i++)
            {
                if (m_REXLayout[i].Name == LayoutName)
                {
                    return i;
                }
            }

            return -1;
        }
        /// <summary>
        /// Inserts right after the named item. Example with [A,B,C]: after "A" gives [A,X,B,C];
        /// after "C" (the last) or after an unknown name appends, giving [A,B,C,X].
        /// </summary>
        public void AddLayout(REXLayoutItem LayoutItem, string PreviousLayoutName)
        {
            int idx = GetLayoutIndex(PreviousLayoutName);
            if ((idx >= 0) && (idx < m_REXLayout.Count - 1))
                m_REXLayout.Insert(idx + 1, LayoutItem);
            else
                AddLayout(LayoutItem);
        }
        /// <summary>
        /// Index -1 inserts at the front; PreviousLayoutIndex must be at most Count-1, or
        /// List.Insert throws ArgumentOutOfRangeException.
        /// </summary>
        public void AddLayout(REXLayoutItem LayoutItem, int PreviousLayoutIndex)
        {
            m_REXLayout.Insert(PreviousLayoutIndex + 1, LayoutItem);
        }
        /// <summary>
        /// Index may range from 0 to Count; Count appends.
        /// </summary>
        public void InsertLayout(REXLayoutItem LayoutItem, int Index)
        {
            m_REXLayout.Insert(Index, LayoutItem);
        }
        public void AddLayout(REXLayoutItem LayoutItem)
        {
            m_REXLayout.Add(LayoutItem);
        }
        #endregion

        #region REXToolbox Handling

        /// <summary>
        /// Update all toolbox items
        /// </summary> 
        public void ToolboxUpdate()
        {
            // Rebuilds the whole toolbox; there is no partial update.
            ToolboxSetup();
        }

        /// <summary>
        /// Setup toolbox categories for different REXLayout Items
        /// </summary> 
        public void ToolboxSetup()
        {
            // Without a toolbox nothing happens, not even SetupControl.
            CREXToolbox.HostToolbox Toolbox = m_UI.GetToolbox();

            if (Toolbox == null)
                return;

            Toolbox.SuspendLayout();

            Toolbox.TabStop = true;

            // Clearing both collections first means every call starts from an empty toolbox.
            Toolbox.Categories.Clear();
            Toolbox.Items.Clear();


            // Layout for all visible Toolbox items -> Show all
            Toolbox.ShowAll = true;
            Toolbox.ShowPointer = false;
            Toolbox.AllowTabsActions = false;
            Toolbox.AllowToolboxItems = true;
            Toolbox.DrawCollapsedIcon = false;
            Toolbox.DrawTabLevel = false;
            Toolbox.DrawTabUnderline = CREXToolbox.Toolbox.ColorStyle.Color;

            // Toolbox height accordning to icon height
            Toolbox.ItemHeight = 34;
            // Matches ItemHeight so tabs and entries have the same row height.
            Toolbox.TabHeight = 34;

            // Toolbox Font
            Toolbox.TabFont = new Font("Tahoma", 9, FontStyle.Bold);
            Toolbox.Font = new Font("Tahoma", 8, FontStyle.Regular);

            // Style for all Toolbox items
            Toolbox.BackColorGradientEnd = SystemColors.Window;
            Toolbox.BackColorGradientStart = SystemColors.Window;

            // Mouse Item Hover Colors
            Toolbox.ItemHoverColor = Color.FromArgb(((int)(((byte)(226)))), ((int)(((byte)(233)))),
                 ((int)(((byte)(245)))));
            Toolbox.ItemHoverColorBottom = Color.FromArgb(((int)(((byte)(181)))), ((int)(((byte)(197)))),
               ((int)(((byte)(255)))));

            // Toolbox Item Select Color
            Toolbox.ItemSelectColor = Color.FromArgb(((int)(((byte)(240)))), ((int)(((byte)(240)))), ((int)(((byte)(240)))));
            Toolbox.ItemSelectColorBottom = Color.FromArgb(((int)(((byte)(220)))), ((int)(((byte)(220)))), ((int)(((byte)(220)))));
            Toolbox.ItemSelectHoverColor = Toolbox.ItemSelectColor;
            Toolbox.ItemSelectHoverColorBottom = Toolbox.ItemSelectColorBottom;
            Toolbox.ItemSelectHoverColorBottom = Toolbox.ItemSelectColorBottom;

            // Toolbox Tab Style
            Toolbox.TabColorStyle = CREXToolbox.Toolbox.ColorStyle.GradientVert;
            Toolbox.TabSelectColorBottom = Color.Lavender;

            // Toolbox Borders 
            Toolbox.ItemSelectBorderColor = Color.FromArgb((int)(SystemColors.Control.R * 0.8),
                (int)(SystemColors.Control.G * 0.8), (int)(SystemColors.Control.B * 0.8));
            // Borders use the system control color scaled by 0.8 on each channel.
            Toolbox.BorderColor = Toolbox.ItemSelectBorderColor;

            long Options;
            Size AllControlsSize;
            Size AllBottomControlsSize;

            // The sizes and the OR of all options are computed here, before any entry is selected,
            // for the resize call at the end.
            CalculateMainControlSize(out AllControlsSize, out AllBottomControlsSize, out Options);

            if (Count > 0)
            {
                // Picks the first Layout-type item when nothing was selected yet or the selected
                // item has been removed from the list, for example after RemoveLayout.
                if ((!m_REXLayout.Contains(CurrentLayout)) || (CurrentLayout == null))
                {
                    // set CurrentLayout to first selectable item
                    foreach (REXLayoutItem item in m_REXLayout)
                    {
                        if (item.Type == REXLayoutItem.LayoutType.Layout)
                        {
                            CurrentLayout = item;
                            break;
                        }
                    }
                }
            }

            // Only visible items reach the toolbox; the tab or entry Tag keeps the REXLayoutItem
            // for the select handlers.
            for (int i = 0; i < Count; i++)
            {
                if ((m_REXLayout[i].Type == REXLayoutItem.LayoutType.Group) && m_REXLayout[i].Visible)
                {
                    CREXToolbox.Toolbox.Tab tab = new CREXToolbox.Toolbox.Tab();
                    tab.Text = m_REXLayout[i].Description;
                    tab.Name = m_REXLayout[i].Name;
                    tab.Tag = m_REXLayout[i];
                    // remove all predefined items
                    tab.Items.Clear();
                    tab.AllowDelete = false;
                    tab.Opened = true;
                    Toolbox.Categories.Add(tab);
                }
                else
                {
                    if (m_REXLayout[i].Visible)
                    {
                        CREXToolbox.Toolbox.Tab tab = null;
                        // Add Toolbox items
                        CREXToolbox.Toolbox.Item item = new CREXToolbox.Toolbox.Item();
                        item.Text = m_REXLayout[i].Description;
                        item.Name = m_REXLayout[i].Name;

                        // Only tabs already added are searched, so the group item must come
                        // earlier in the list; if no tab matches, the entry goes to the top level.
                        if (m_REXLayout[i].GroupName != "")
                        {
                            foreach (CREXToolbox.Toolbox.Tab t in Toolbox.Categories)
                            {
                                if (t.Name == m_REXLayout[i].GroupName)
                                {
                                    tab = t;
                                    break;
                                }
                            }
                        }

                        // An ImageIndex other than -1 picks an image from the UI's large image
                        // list; a LayoutImage, if set, replaces it.
                        if (m_REXLayout[i].ImageIndex != -1)
                        {
                            ImageList imgList = m_UI.GetImageListLarge();
                            if (imgList != null)
                                item.Image = imgList.Images[m_REXLayout[i].ImageIndex];
                        }
                        if (m_REXLayout[i].LayoutImage != null)
                            item.Image = m_REXLayout[i].LayoutImage;
                        item.Tag = m_REXLayout[i];
                        if (tab == null)
                        {
                            Toolbox.Items.Add(item);
                        }
                        else
                            tab.Items.Add(item);
                    }
                }
            }
            // Raised for the rest of the rebuild so the selects below cannot call back into Select
            // or DeSelect through the toolbox handlers.
            m_DisableEvents = true;
            if (Toolbox.Items.Count > 0 || Toolbox.Categories.Count > 0)
            {
                Autodesk.REX.Controls.CREXToolbox.Toolbox.Item current = null;

                // The current layout keeps its selection if it is still shown; an invisible one
                // yields no entry and the fallback below is used.
                if (CurrentLayout != null)
                {
                    current = ToolboxGetItem(CurrentLayout.Name);
                    if (current != null)
                        current.Select();
                }

                // Fallback: first top-level entry, or, when there are none, the first entry of the
                // first tab that has any; CurrentLayout itself is not changed here.
                if (current == null)
                {
                    if (Toolbox.Items.Count == 0)
                    {
                        foreach (CREXToolbox.Toolbox.Tab tab in Toolbox.Categories)
                        {
                            if (tab.Items.Count > 0)
                            {
                                tab.Items[0].Select();
                                current = tab.Items[0];
                                tab.Opened = true;
                                break;
                            }
                        }
                    }
                    else
                    {
                        Toolbox.Items[0].Select();
                        current = Toolbox.Items[0];
                    }
                }
                if (current != null)
                {
                    // Sets up the UI for the chosen entry without DeSelect, so RememberControl is
                    // not called during a rebuild.
                    REXLayoutItem LI = (REXLayoutItem)current.Tag;
                    if (LI != null)
                    {
                        m_UI.SetupControl(LI.Options | ConstOptions, LI);
                    }
                }
            }
            else
                m_UI.SetupControl(DefaultOptions);

            // Resizes the form only if some item's options, or ConstOptions, have the 65536 bit
            // set.
            if ((Options & 65536L) != 0)
                m_UI.ResizeFormForLayout(AllControlsSize, AllBottomControlsSize, Options);

            Toolbox.ResumeLayout();
            // Reset only after ResumeLayout, so any events raised during layout are also ignored.
            m_DisableEvents = false;
        }

        /// <summary>
        /// Returns the largest width and height among main controls and among bottom dialogs of
        /// visible, non-group items, plus the OR of ConstOptions and every item's options. Example
        /// with ConstOptions 0: A (options 2, Dialog 300x200), then B (options 85, Dialog 400x100,
        /// View 500x300). After A the sum is 2 and 2 &amp; 16 is 0, so A's Dialog counts as main:
        /// 300x200. After B the sum is 87 and 87 &amp; 16 is 16, so B's Dialog counts as bottom:
        /// 400x100, and B's View raises main to 500x300.
        /// </summary>
        public void CalculateMainControlSize(out Size AllControlsSize, out Size AllBottomControlsSize, out long SumOptions)
        {
            SumOptions = ConstOptions;

            AllControlsSize = new Size(0, 0);
            AllBottomControlsSize = new Size(0, 0);

            // Precalculates AllControlsSize
            for (int i = 0; i < Count; i++)
            {
                REXLayoutItem Layout = m_REXLayout[i];
                // The sum is ORed before the bit test and builds up across items, including groups
                // and hidden ones, so once any item sets bit 16, the Dialog of every later item
                // counts as a bottom dialog.
                SumOptions |= Layout.Options;
                if ((Layout.Type != REXLayoutItem.LayoutType.Group) && (m_REXLayout[i].Visible))
                {
                    Control[] controls = new Control[2];

                    //Bottom Controls
                    if ((SumOptions & 16L) == 0)
                        controls[0] = Layout.Dialog;
                    else
                        if (((Layout.Options & 16L) != 0) ||
                           ((SumOptions & 16L) != 0))
                    {
                        // A bottom dialog is measured here and not placed in controls, so it never
                        // adds to the main size.
                        if (Layout.Dialog != null)
                        {
                            if (Layout.Dialog.Height > AllBottomControlsSize.Height)
                                AllBottomControlsSize.Height = Layout.Dialog.Height;
                            if (Layout.Dialog.Width > AllBottomControlsSize.Width)
                                AllBottomControlsSize.Width = Layout.Dialog.Width;
                        }
                    }
                    else
                        controls[0] = null;

                    // Main Controls (View, Dialog)
                    controls[1] = Layout.View;

                    // Width and height are maximized separately, so the result can be wider and
                    // taller than any single control.
                    for (int j = 0; j < controls.Length; j++)
                        if (controls[j] != null)
                        {
                            if (controls[j].Height > AllControlsSize.Height)
                                AllControlsSize.Height = controls[j].Height;
                            if (controls[j].Width > AllControlsSize.Width)
                                AllControlsSize.Width = controls[j].Width;
                        }
                }
            }
        }
        /// <summary>
        /// Handler for a toolbox entry being selected: it sets up the UI for the entry's layout and
        /// gives focus back to the toolbox.
        /// </summary>
        public void ToolboxSelect(Autodesk.REX.Controls.CREXToolbox.Toolbox.Item TBI)
        {
            if (m_DisableEvents)
                return;

            REXLayoutItem Layout = (REXLayoutItem)TBI.Tag;

            Select(Layout);

            TBI.Toolbox.Focus();
        }
        /// <summary>
        /// Lets the UI remember the controls of the layout being left; it is skipped while events
        /// are disabled.
        /// </summary>
        public void ToolboxDeSelect(Autodesk.REX.Controls.CREXToolbox.Toolbox.Item TBI)
        {
            if (m_DisableEvents)
                return;

            REXLayoutItem Layout = (REXLayoutItem)TBI.Tag;

            DeSelect(Layout);
        }
        /// <summary>
        /// Tag is set to the REXLayoutItem by ToolboxSetup; entries built elsewhere may carry
        /// another object, and the cast would then throw.
        /// </summary>
        public REXLayoutItem GetLayoutItem(Autodesk.REX.Controls.CREXToolbox.Toolbox.Item TBI)
        {
            return (REXLayoutItem)TBI.Tag;
        }

        /// <summary>
        /// Same as ToolboxSelect, including the m_DisableEvents check.
        /// </summary>
        public void Select(Autodesk.REX.Controls.CREXToolbox.Toolbox.Item TBI)
        {
            ToolboxSelect(TBI);
        }
        public void DeSelect(Autodesk.REX.Controls.CREXToolbox.Toolbox.Item TBI)
        {
            ToolboxDeSelect(TBI);
        }

        /// <summary>
        /// Treats null and empty as equal, so an entry with no name matches a search for "" or
        /// null.
        /// </summary>
        private bool CompareName(string a, string b)
        {
            if (string.IsNullOrEmpty(a) && string.IsNullOrEmpty(b))
                return true;
            else
                return (a == b);
        }
        /// <summary>
        /// Changes the current layout by name and then highlights the matching toolbox entries
        /// without letting their events re-run Select.
        /// </summary>
        public void ToolboxSelectLayout(string Name)
        {
            CREXToolbox.HostToolbox Toolbox = m_UI.GetToolbox();

            if (Toolbox == null)
                return;

            // Does nothing when the named layout is already current. An unknown name still
            // deselects the current layout and sets CurrentLayout to null.
            if ((CurrentLayout == null) || (CurrentLayout.Name != Name))
            {
                DeSelect(CurrentLayout);
                Select(GetItem(Name));
                // The earlier flag value is saved and restored, so a call made during ToolboxSetup
                // leaves events disabled until that rebuild ends.
                bool disableEvents = m_DisableEvents;
                m_DisableEvents = true;
                foreach (Autodesk.REX.Controls.CREXToolbox.Toolbox.Tab Tab in Toolbox.Categories)
                {

                    foreach (Autodesk.REX.Controls.CREXToolbox.Toolbox.Item item in Tab.Items)
                    {
                        if (CompareName(item.Name, Name))
                            item.Select();
                    }
                }

                //Tool Box Items outside of tabs
                foreach (Autodesk.REX.Controls.CREXToolbox.Toolbox.Item item in Toolbox.Items)
                {
                    if (CompareName(item.Name, Name))
                        item.Select();

                }
                m_DisableEvents = disableEvents;
            }
        }
        /// <summary>
        /// Removes at most one matching entry from each tab and one from the top level.
        /// </summary>
        public void ToolboxRemoveLayout(string Name)
        {
            CREXToolbox.HostToolbox Toolbox = m_UI.GetToolbox();

            if (Toolbox == null)
                return;

            foreach (Autodesk.REX.Controls.CREXToolbox.Toolbox.Tab Tab in Toolbox.Categories)
            {

                foreach (Autodesk.REX.Controls.CREXToolbox.Toolbox.Item item in Tab.Items)
                {
                    if (CompareName(item.Name, Name))
                    {
                        Tab.Items.Remove(item);
                        // Breaking right after Remove stops the loop over a collection that has
                        // just changed.
                        break;
                    }
                }
            }

            //Tool Box Items outside of tabs
            foreach (Autodesk.REX.Controls.CREXToolbox.Toolbox.Item item in Toolbox.Items)
            {
                if (CompareName(item.Name, Name))
                {
                    Toolbox.Items.Remove(item);
                    break;
                }
            }
        }
        /// <summary>
        /// Tabs are searched before top-level entries, and the first match is returned.
        /// </summary>
        public Autodesk.REX.Controls.CREXToolbox.Toolbox.Item ToolboxGetItem(string Name)
        {
            CREXToolbox.HostToolbox Toolbox = m_UI.GetToolbox();

            if (Toolbox == null)
                return null;

            foreach (Autodesk.REX.Controls.CREXToolbox.Toolbox.Tab Tab in Toolbox.Categories)
            {

                foreach (Autodesk.REX.Controls.CREXToolbox.Toolbox.Item item in Tab.Items)
                {
                    if (CompareName(item.Name, Name))
                        return item;
                }
            }

            //Tool Box Items outside of tabs
            foreach (Autodesk.REX.Controls.CREXToolbox.Toolbox.Item item in Toolbox.Items)
            {
                if (CompareName(item.Name, Name))
                    return item;

            }

            return null;
        }

        /// <summary>
        /// Rebuilds only while the toolbox is visible.
        /// </summary>
        public void Update()
        {
            CREXToolbox.HostToolbox Toolbox = m_UI.GetToolbox();
            if ((Toolbox != null) && Toolbox.Visible)
                ToolboxUpdate();
        }
        /// <summary>
        /// With a visible toolbox this rebuilds twice, once here and once in Update.
        /// </summary>
        public void Setup()
        {
            CREXToolbox.HostToolbox Toolbox = m_UI.GetToolbox();

            if (Toolbox != null)
                ToolboxSetup();

            Update();
        }

        /// <summary>
        /// With no toolbox, the current layout is not changed.
        /// </summary>
        public void SelectLayout(string Name)
        {
            CREXToolbox.HostToolbox Toolbox = m_UI.GetToolbox();

            if (Toolbox != null)
                ToolboxSelectLayout(Name);
        }
        /// <summary>
        /// Removes the first list item with that name and then its toolbox entry; CurrentLayout is
        /// kept, and the next ToolboxSetup replaces it because it is no longer in the list.
        /// </summary>
        public void RemoveLayout(string Name)
        {
            for (int i = 0; i < Count; i++)
            {
                if (m_REXLayout[i].Name == Name)
                {
                    m_REXLayout.RemoveAt(i);
                    break;
                }
            }

            CREXToolbox.HostToolbox Toolbox = m_UI.GetToolbox();

            if (Toolbox != null)
                ToolboxRemoveLayout(Name);
        }

        #endregion

        #region REXLayout Handling

        /// <summary>
        /// A null item clears CurrentLayout without calling the UI.
        /// </summary>
        public void Select(REXLayoutItem LI)
        {
            if (LI != null)
                m_UI.SetupControl(LI.Options | ConstOptions, LI);

            // Set even when LI is null; ToolboxSetup then falls back to the first Layout-type
            // item.
            CurrentLayout = LI;
        }
        /// <summary>
        /// Does not change CurrentLayout; Select sets it right after in ToolboxSelectLayout.
        /// </summary>
        public void DeSelect(REXLayoutItem LI)
        {
            if (LI != null)
                m_UI.RememberControl(LI.Options | ConstOptions, LI);
        }
        #endregion

        #region Property
        public int Count
        {
            get
            {
                return m_REXLayout.Count;
            }
        }
        /// <summary>
        /// Last layout selected; it can name an item that is no longer in the list until the next
        /// ToolboxSetup.
        /// </summary>
        public REXLayoutItem Current
        {
            get
            {
                return CurrentLayout;
            }
        }

        /// <summary>
        /// Read-only, so callers can only test the flag; it is changed by ToolboxSetup and
        /// ToolboxSelectLayout.
        /// </summary>
        public bool DisableEvents
        {
            get
            {
                return m_DisableEvents;
            }
        }
        #endregion

        /// <summary>
        /// Same exact-name search as GetLayoutIndex, returning the item or null.
        /// </summary>
        public REXLayoutItem GetItem(string Name)
        {
            for (int i = 0; i < Count; i++)
            {
                if (m_REXLayout[i].Name == Name)
                    return m_REXLayout[i];
            }
            return null;
        }
    }
}
