using System;
using System.Collections.Generic;
using System.Windows.Forms;
using System.Drawing;
using System.Reflection;
using System.ComponentModel;

namespace REX.Common
{
    /// <summary>
    /// This class represents the UI of REX
    /// </summary>
    public partial class REXUI
    {

        /// <summary>
        /// Bit flags combined into the long passed to SetupControl, so every value must stay a
        /// distinct power of two. The value -1 is not a layout; SetupControl treats it as "leave
        /// everything as it is".
        /// </summary>
        [FlagsAttribute]
        public enum SetupOptions
        {
            None = 0,
            List = 1,
            TabDialog = 2,
            TabView = 4,
            TabNote = 8,
            DialogBottom = 16,
            Status = 32,
            Menu = 64,
            ToolBar = 128,
            ToolBarInner = 256,
            ToolMenu = 512,
            ActivateControl = 1024,
            FormFixed = 2048,
            VSplitFixed = 4096,
            HSplitFixed = 8192,
            DisableDocking = 16384,
            ToolbarIncrementForm = 32768,
            AutoSizeForm = 65536
        }

        //
        // Container and UI control names
        public static string NameHSplit = "HSplit";
        public static string NameVSplit = "VSplit";
        public static string NameList = "ListView";
        public static string NameToolbox = "Toolbox";

        public static string NameListImageListLarge = "ListImageListLarge";
        public static string NameListImageListSmall = "ListImageListSmall";
        public static string NameStatus = "Status";
        public static string NameStatusProgress = "StatusProgress";
        public static string NameStatusLabel = "StatusLabel";
        public static string NameStatusHeaderLabel = "StatusHeaderLabel";

        public static string NameMenu = "Menu";
        public static string NameToolBar = "ToolBar";
        public static string NameToolMenu = "ToolMenu";
        public static string NameToolBarInner = "ToolBarInner";
        public static string NameTabControl = "TabControl";
        public static string NameTabView = "TabView";
        public static string NameTabDialog = "TabDialog";
        public static string NameTabNote = "TabNote";

        public static string NameDialog = "DialogContainer";
        public static string NameView = "ViewContainer";
        public static string NameNote = "NoteContainer";

        public static string NameMainPanel = "MainPanel";
        public static string NameLogo = "Logo";
        public static string NameRightContainer = "ToolStripContainerInner";

        /// <summary>
        /// Holds only the tab bits (TabView, TabDialog, TabNote) of the last completed setup. A
        /// change in these bits forces the tab pages to be rebuilt even when a single tab is
        /// requested.
        /// </summary>
        private long lastOptionFlags = 0; //Must change per layout
        private Form mainForm = null;
        private REXExtensionControl mainControl = null;
        private Panel dialogPanel = null;
        private Panel viewPanel = null;
        private Panel notePanel = null;

        private bool toolbarsIncremented = false;
        private bool formAutoSized = false; //Form should be auto-sized to show correct amount of content
                                            //This flag should be set only first time Setup() is called

        // When toolbar is added to menu form, its size is incremented by new size,
        // When toolbar is close, existing size has to be reduced by original size,
        // this flag will let us know if addition was done already.
        // When this is set to true, Form needs to be made larger

        private bool reset = true;
        /// <summary>
        /// Number of tab slots requested by the last completed setup.
        /// </summary>
        private int controlsShown = -1;
        private string currentLayoutName = "";

        /// <summary>
        /// One entry per option that maps to a named control. SavedSplitterDistance uses 0 to mean
        /// "nothing saved yet".
        /// </summary>
        private struct ControlSlot
        {
            public string ControlName;
            public long OptionFlag;
            /// <summary>
            /// Filled on the first lookup and reused afterwards. A TabPage removed from the
            /// TabControl can no longer be found by name, so without this cache it could never be
            /// put back.
            /// </summary>
            public object CachedControl;
            public long SavedSplitterDistance; // It is difficult to restore to last size but we can keep the size now

            public ControlSlot(SetupOptions id, string control)
            {
                this.ControlName = control;
                this.OptionFlag = (Int32)id;
                this.CachedControl = null;
                this.SavedSplitterDistance = 0;
            }
        };

        /// <summary>
        /// The order of the tab entries does not decide tab order; the insert indexes in
        /// SetupControl do. The List entry must keep its own branch because it drives the vertical
        /// splitter and the toolbox.
        /// </summary>
        private ControlSlot[] mainCtrl =
        {   
            new ControlSlot(SetupOptions.TabView, NameTabView),
            new ControlSlot(SetupOptions.TabDialog, NameTabDialog),
            new ControlSlot(SetupOptions.TabNote, NameTabNote),
            new ControlSlot(SetupOptions.DialogBottom, NameDialog),
            new ControlSlot(SetupOptions.Status, NameStatus),
            new ControlSlot(SetupOptions.ToolBar, NameToolBar),
            new ControlSlot(SetupOptions.ToolBarInner, NameToolBarInner),
            new ControlSlot(SetupOptions.Menu, NameMenu),
            new ControlSlot(SetupOptions.ToolMenu, NameToolMenu),
            new ControlSlot(SetupOptions.List, NameList)
        };

        internal List<string> hiddenCommands = new List<string>();
        internal List<string> toolStripNames = new List<string>();

        /// <summary>
        /// Default constructor
        /// </summary>
        public REXUI()
        {
            dialogPanel = null;
            viewPanel = null;
            notePanel = null;
            // Toolstrips are placed left to right in registration order by ApplyHiddenCommands, so
            // the tool menu comes before the toolbar.
            AddToolStrip(NameToolMenu);
            AddToolStrip(NameToolBar);
        }

        public PictureBox GetLogo()
        {
            if (MainForm != null)
            {
                Control c = FindControl(MainForm, NameLogo);
                if (c != null)
                {
                    // Throws InvalidCastException if a control named Logo is not a PictureBox.
                    return (PictureBox)c;
                }
            }
            return null;
        }

        public void SetLogo(Image LogoImage)
        {
            PictureBox pic = GetLogo();
            if (pic != null)
            {
                pic.Image = LogoImage;
            }
        }

        public Form MainForm
        {
            get { return mainForm; }
            set { mainForm = value; }
        }

        public REXExtensionControl MainControl
        {
            get { return mainControl; }
            set { mainControl = value; }
        }

        /// <summary>
        /// This method checks if specific control is hidden in Form
        /// </summary>
        /// <param name="Name">Control name</param>
        /// <returns>true if control is hidden, false otherwise</returns>
        public bool FindHiddenCommand(string Name)
        {
            bool hidden = false;
            // Exact, case-sensitive name match.
            foreach (string s in this.hiddenCommands)
            {
                if (s == Name)
                {
                    hidden = true;
                    break;
                }
            }
            return hidden;
        }

        /// <summary>
        /// This method hides specific control from the Form
        /// </summary>
        /// <param name="Name">Control Name</param>
        public void HideCommand(string Name)
        {
            // Only records the name. Nothing is hidden on screen until ApplyHiddenCommands runs.
            if (!FindHiddenCommand(Name))
            {
                hiddenCommands.Add(Name);
            }
        }

        /// <summary>
        /// This method add toolStrip to the list of toolstrips
        /// </summary>
        /// <param name="Name"></param>
        public void AddToolStrip(string Name)
        {
            // No duplicate check; a name added twice is positioned twice.
            toolStripNames.Add(Name);
        }

        /// <summary>
        /// This method stores current state in LayoutItem
        /// </summary>
        /// <param name="Options"></param>
        /// <param name="LayoutItem"></param>
        public void RememberControl(long Options, REXLayoutItem LayoutItem)
        {
            TabControl tabControl = (TabControl)FindControl(NameTabControl);
            if (tabControl == null)
            {
                return;
            }
            // A hidden tab control keeps the previously stored ActiveTabPage in the layout item.
            if (tabControl.Visible)
            {
                LayoutItem.ActiveTabPage = tabControl.SelectedIndex;
            }
        }

        /// <summary>
        /// This method hides controls for specific ToolStripItem
        /// </summary>
        /// <param name="Item"> ToolStripItem to hide</param>
        private void EnsureToolStripItemVisibility(ToolStripItem Item)
        {
            // This only ever hides items; an item taken off the hidden list is not shown again
            // here.
            if (FindHiddenCommand(Item.Name))
            {
                Item.Visible = false;
                return;
            }
            if (Item as ToolStripMenuItem != null)
            {
                ToolStripMenuItem mainItem = (ToolStripMenuItem)Item;
                if (FindHiddenCommand(Item.Name))
                {
                    Item.Visible = false;
                    return;
                }
                // Recurses so that nested submenu items are checked at every depth.
                if (mainItem.DropDownItems != null && mainItem.DropDownItems.Count > 0)
                {
                    foreach (ToolStripItem ts in mainItem.DropDownItems)
                    {
                        EnsureToolStripItemVisibility(ts);
                    }
                }
            }
        }

        /// <summary>
        /// This method iterates throught MenuStrip and all menus to ensure that all
        /// ToolStripItems are correctly hidden according to hidden member
        /// It also check toolstrips, toolstrips ToolStripButtons and toolstrips ToolStripDropDownButtons,
        /// ToolStripDropDownButtons DropDownItems to ensure correct visibility
        /// </summary>
        internal void ApplyHiddenCommands()
        {
            // When nothing is hidden, item visibility is left alone but the strips are still
            // positioned below.
            if (hiddenCommands.Count > 0)
            {
                MenuStrip menu = GetMenu();
                if (menu == null)
                {
                    // Without a menu strip the method returns before the toolstrips are
                    // positioned.
                    return;
                }
                foreach (ToolStripItem item in menu.Items)
                {
                    EnsureToolStripItemVisibility(item);
                }
                // The tool menu, toolbar and inner toolbar must all exist; each one's Items is
                // read without a null check.
                for (int i = 0; i < 3; i++)
                {
                    ToolStrip toolStrip;
                    if (i == 0)
                    {
                        toolStrip = GetMenuBar();
                    }
                    else if (i == 1)
                    {
                        toolStrip = GetToolBar();
                    }
                    else
                    {
                        toolStrip = GetToolBarInner();
                    }
                    foreach (ToolStripItem item in toolStrip.Items)
                    {
                        // It is not possible to hide ToolStripDropDownButton dropdown buttons so we have to loop
                        // trough submenu and hide individual submenu items
                        if (item.GetType().Name == "ToolStripDropDownButton")
                        {
                            ToolStripDropDownButton dropDown = (ToolStripDropDownButton)item;
                            foreach (ToolStripItem subItem in dropDown.DropDownItems)
                            {
                                if (FindHiddenCommand(subItem.Name))
                                {
                                    subItem.Visible = false;
                                }
                            }
                        }
                        if (FindHiddenCommand(item.Name))
                        {
                            item.Visible = false;
                        }
                    }
                }
            }
            // Lays the registered strips side by side with a 1 pixel gap. For example, widths 200
            // and 150 give X positions 0 and 201.
            int location = 0; //Current location on X axis
            foreach (string tName in toolStripNames)
            {
                ToolStrip ts = (ToolStrip)FindControl(tName);
                if (ts != null)
                {
                    ts.Location = new Point(location, 0);
                    location = location + ts.Width + 1;
                }
            }
        }

        /// <summary>
        /// This method manipulates REXFrame to change it's layout and view according to current layout
        /// </summary>
        /// <param name="Options"></param>
        public void SetupControl(long Options)
        {
            SetupControl(Options, null);
        }

        /// <summary>
        /// This method manipulates REXFrame to change it's layout and view according to current layout
        /// </summary>
        /// <param name="Options"></param>
        public void SetupControl(long Options, REXLayoutItem LayoutItem)
        {
            if (Options == -1) // No need to setup layout if is is -1
            {
                return;
            }
            // An empty layout name never matches, so unnamed layouts are always set up again.
            if (LayoutItem != null && currentLayoutName == LayoutItem.Name && currentLayoutName != "")
            {
                return; //it's same layout, no need to setup anything
            }
            
            // Grab all layout critical controls
            TabControl tabControl = (TabControl)FindControl(NameTabControl);
            SplitContainer hSplit = (SplitContainer)FindControl(NameHSplit);
            SplitContainer vSplit = (SplitContainer)FindControl(NameVSplit);
            ToolStripContainer tContainer = (ToolStripContainer)FindControl(NameRightContainer);
            Autodesk.REX.Controls.CREXToolbox.HostToolbox toolbox = GetToolbox();
            // Panels are looked up once and kept. They are later reparented between tab pages, the
            // content holder and the split panel, and the fields keep them reachable wherever they
            // end up.
            if (dialogPanel == null)
            {
                dialogPanel = (Panel)FindControl(NameDialog);
            }
            if (viewPanel == null)
            {
                viewPanel = (Panel)FindControl(NameView);
            }
            if (notePanel == null)
            {
                notePanel = (Panel)FindControl(NameNote);
            }
            Panel _dialogPanel = dialogPanel;
            Panel _viewPanel = viewPanel;
            Panel _notePanel = notePanel;
            // If any of these is missing the call does nothing and reset stays true.
            if (tabControl == null || hSplit == null || vSplit == null || _dialogPanel == null ||
                _viewPanel == null || _notePanel == null || tContainer == null)
            {
                return;
            }
                
            // Get Content holder, this is place for control elements (Tabs, Dialog, View, Note)
            Control contentHolder = tContainer.ContentPanel;

            bool tabsChanged = false;
            // Next should go though list of main controls and check which are visible
            // This step is necessary because design of the layout required to know if in tabs there is
            // more than one item which will require some tab display otherwise we could just have single
            // control visible
            int tabCount = 0;

            // First pass: count the requested tabs and collect their bits. The second pass needs
            // both before it moves any tab page.
            long lastOption = 0;
            for (int i = 0; i < mainCtrl.GetLength(0); i++)
            {
                bool show = ((Options & mainCtrl[i].OptionFlag) != 0); //requested status
                if (mainCtrl[i].OptionFlag == (Int32)SetupOptions.TabView || mainCtrl[i].OptionFlag == (Int32)SetupOptions.TabNote ||
                    mainCtrl[i].OptionFlag == (Int32)SetupOptions.TabDialog)
                {
                    if (show == true)
                    {
                        tabCount++;
                        lastOption |= mainCtrl[i].OptionFlag;
                    }
                }
            }
            
            for (int i = 0; i < mainCtrl.GetLength(0); i++)
            {
                bool show = ((Options & mainCtrl[i].OptionFlag) != 0); //requested status
                Control _csControl = FindControl(mainCtrl[i].ControlName);
                if (mainCtrl[i].CachedControl == null) //Save to remember next time
                {
                    mainCtrl[i].CachedControl = _csControl;
                }
                else // we can take this from CachedControl
                {
                    _csControl = (System.Windows.Forms.Control)mainCtrl[i].CachedControl;
                }

                // Tab slots are rebuilt only when more than one tab is requested, on the first
                // run, or when the set of tab bits changed. Otherwise a tab slot falls through to
                // the plain visibility toggle at the end of the chain.
                if ((mainCtrl[i].OptionFlag == (Int32)SetupOptions.TabView || 
                    mainCtrl[i].OptionFlag == (Int32)SetupOptions.TabNote ||
                    mainCtrl[i].OptionFlag == (Int32)SetupOptions.TabDialog) &&
                    (tabCount > 1 || reset || lastOptionFlags != lastOption))
                {
                    // Here comes tricky layout
                    // We need to remove this from tabs if tab count is 1
                    // If Tab Count is more than 1 we need to put this tab in tab control and show it if it's active
                    // if not active we don't have to do nothing
                    // If control is in tab control and it doesn't need to be there remove it

                    if (_csControl == null)
                    { // There is no control, what we shod do here ?? 
                        continue;
                    }
                    TabPage tabPage = (TabPage)_csControl;
                    // After the first run, a requested page that is already in the tab control is
                    // left untouched, which keeps its selection state.
                    if (reset == false) //control multiplexing is enabled
                    {
                        if (show == true && tabControl.TabPages.Contains(tabPage))
                        {
                            continue; //Control is already in tab control, no need to move it
                        }
                    }
                    tabsChanged = true;
                    // Detaches the panels from the page. They are attached again further down by
                    // AddControlUpdateState, so that step must follow this loop.
                    tabPage.Controls.Clear();
                    if (show == false)
                    { // This is important point, if control is removed from TabControl, we need to remove it from controls also
                        // Otherwise we get memory leak and long hours of debuging
                        tabControl.TabPages.Remove(tabPage);
                    }
                    else
                    { // Insert tab page into tabcontrol in right order
                        // Worked order with all three tabs requested and no pages present: View is
                        // added ([View]), Dialog is inserted at 0 ([Dialog, View]), and Note finds
                        // only 2 pages and is appended ([Dialog, View, Note]).
                        int index = -1;
                        if (mainCtrl[i].OptionFlag == (Int32)SetupOptions.TabDialog)
                        {
                            if (tabControl.TabPages.Count > 0) { index = 0; }
                        }
                        if (mainCtrl[i].OptionFlag == (Int32)SetupOptions.TabView)
                        {
                            if (tabControl.TabPages.Count > 1) { index = 1; }
                        }
                        if (mainCtrl[i].OptionFlag == (Int32)SetupOptions.TabNote)
                        {
                            if (tabControl.TabPages.Count > 2) { index = 2; }
                        }

                        if (!tabControl.TabPages.Contains(tabPage))
                        { // Currently it is not there
                            if (index >= 0)
                            {
                                tabControl.TabPages.Insert(index, tabPage);
                            }
                            else
                            {
                                tabControl.TabPages.Add(tabPage); //simple add
                            }
                        }
                    }
                }
                //Bottom dialog
                else if (mainCtrl[i].OptionFlag == (Int32)SetupOptions.DialogBottom)
                {
                    if (show == false)
                    {
                        // Saved only once, so hiding the dialog again does not overwrite the size
                        // to restore with the collapsed size.
                        if (mainCtrl[i].SavedSplitterDistance == 0)
                        {
                            mainCtrl[i].SavedSplitterDistance = hSplit.SplitterDistance;
                        }
                        if (hSplit.IsSplitterFixed == false)
                        {
                            // The minimum sizes are cleared first; otherwise a splitter distance
                            // equal to the full height would fall outside the allowed range.
                            // Fixing the splitter afterwards stops the user from dragging the
                            // collapsed pane open.
                            hSplit.Panel1MinSize = 0;
                            hSplit.Panel2MinSize = 0;
                            if (hSplit.Height >= 0) { hSplit.SplitterDistance = hSplit.Height; }
                            hSplit.IsSplitterFixed = true;
                        }
                        
                    }
                    else
                    {
                        // Restores only a collapse made here (saved size present and splitter
                        // fixed). The minimum sizes stay at 0 afterwards.
                        if (show == true && mainCtrl[i].SavedSplitterDistance != 0 && hSplit.IsSplitterFixed)
                        {
                            if ((int)mainCtrl[i].SavedSplitterDistance >= 0) { hSplit.SplitterDistance = (int)mainCtrl[i].SavedSplitterDistance; }
                            hSplit.IsSplitterFixed = false;
                        }
                    }
                }
                else if (mainCtrl[i].OptionFlag == (Int32)SetupOptions.List) //Get control for customization
                {
                    if (show == false)
                    {
                        if (mainCtrl[i].SavedSplitterDistance == 0)
                        {
                            mainCtrl[i].SavedSplitterDistance = vSplit.SplitterDistance;
                        }
                        if (vSplit.IsSplitterFixed == false)
                        {
                            vSplit.Panel1MinSize = 0;
                            vSplit.Panel2MinSize = 0;
                            // Collapses the list pane to one pixel rather than to zero.
                            vSplit.SplitterDistance = 1;
                            vSplit.IsSplitterFixed = true;
                        }
                    }
                    else
                    {
                        if (show == true && mainCtrl[i].SavedSplitterDistance != 0 && vSplit.IsSplitterFixed)
                        {
                            if ((int)mainCtrl[i].SavedSplitterDistance >= 0) { vSplit.SplitterDistance = (int)mainCtrl[i].SavedSplitterDistance; }
                            vSplit.IsSplitterFixed = false;
                        }
                    }
                    // The toolbox follows the List option.
                    if (toolbox != null && (toolbox.Visible != show || reset))
                    {
                        toolbox.Visible = show;
                    }
                }
                else
                {
                    // Status, menus and toolbars land here, and so do tab slots that were not
                    // rebuilt above. This branch only toggles Visible.
                    if (_csControl != null)
                    {
                        if (_csControl.Visible != show || reset)
                        {
                            _csControl.Visible = show;
                        }
                    }
                }
            }
            
            if (tabsChanged)
            {
                // With fewer than two pages no tabs are drawn. Clearing the pages also makes the
                // later page lookups fail, so the panels go straight into the content holder.
                if (tabControl.TabPages.Count < 2)
                {
                    tabControl.Visible = false;
                    tabControl.TabPages.Clear();
                }
                else
                {
                    tabControl.Visible = true;
                    tabControl.Dock = DockStyle.Fill;
                    tabControl.Update();
                }
            }

            // Setup controls that need to be passed into layoutDialog to be visible
            if (LayoutItem != null && LayoutItem.Dialog != null)
            {
                // Passing true replaces whatever the previous layout placed in the dialog panel.
                AddControlUpdateState(_dialogPanel, LayoutItem.Dialog, true);
                if ((Options & (Int32)SetupOptions.DialogBottom) != 0)
                {
                    // Sizes the bottom pane to the layout's dialog height. If the split is not
                    // taller than that height, the form first grows by the shortfall; a 300 pixel
                    // split with a 350 pixel dialog adds 50 pixels.
                    if (hSplit.SplitterDistance != (hSplit.Height - LayoutItem.DefaultDialogSize.Height))
                    {
                        if (hSplit.Height - LayoutItem.DefaultDialogSize.Height <= 0)
                        {
                            this.mainForm.Height = this.mainForm.Height + (LayoutItem.DefaultDialogSize.Height - hSplit.Height);
                        }
                        hSplit.SplitterDistance = hSplit.Height - LayoutItem.DefaultDialogSize.Height;
                    }
                }
            }
            else
            {
                // Without a layout dialog the panel is emptied so the previous layout's control
                // does not linger.
                if (_dialogPanel.Controls.Count > 0)
                {
                    _dialogPanel.Controls.Clear();
                }
            }
            // View
            if (LayoutItem != null && LayoutItem.View != null)
            {
                AddControlUpdateState(_viewPanel, LayoutItem.View, true);
            }
            else
            {
                if (_viewPanel.Controls.Count > 0)
                {
                    _viewPanel.Controls.Clear();
                }
            }

            // Bottom dialog always has to be layed out for design time
            if ((Options & (Int32)SetupOptions.HSplitFixed) != 0)
            {
                if (hSplit.IsSplitterFixed == false)
                {
                    hSplit.IsSplitterFixed = true;
                }
            }
            if ((Options & (Int32)SetupOptions.VSplitFixed) != 0)
            {
                if (vSplit.IsSplitterFixed == false)
                {
                    vSplit.IsSplitterFixed = true;
                }
            }
            
            if ((Options & (Int32)SetupOptions.FormFixed) != 0)
            {
                // A fixed form also loses its minimize and maximize boxes; the sizable branch
                // gives them back.
                if (mainForm.FormBorderStyle != FormBorderStyle.FixedDialog || reset)
                {
                    mainForm.FormBorderStyle = FormBorderStyle.FixedDialog;
                    mainForm.MaximizeBox = false;
                    mainForm.MinimizeBox = false;
                }
            }                
            else
            {
                if (mainForm.FormBorderStyle != FormBorderStyle.Sizable || reset)
                {
                    mainForm.FormBorderStyle = FormBorderStyle.Sizable;
                    mainForm.MaximizeBox = true;
                    mainForm.MinimizeBox = true;
                }
            }

            // Next put Dialog View and Note into right place
            if ((Options & (Int32)SetupOptions.TabDialog) != 0)
            {
                TabPage tabPage = (TabPage)FindControl(tabControl, NameTabDialog);
                Control cc;
                if (tabPage != null)
                {
                    cc = tabPage;
                }
                else
                {
                    cc = contentHolder;
                }
                AddControlUpdateState(cc, _dialogPanel);
            }
            else if ((Options & (Int32)SetupOptions.DialogBottom) != 0)
            {
                AddControlUpdateState(hSplit.Panel2, _dialogPanel);
            }
            else
            {
                // Hidden but left in its current parent.
                _dialogPanel.Visible = false;
            }
            
            if ((Options & (Int32)SetupOptions.TabView) != 0)
            {
                TabPage tabPage = (TabPage)FindControl(tabControl, NameTabView);
                if (tabPage != null)
                {
                    AddControlUpdateState(tabPage, _viewPanel);
                }
                else
                {
                    AddControlUpdateState(contentHolder, _viewPanel);
                }
            }
            else
            {
                _viewPanel.Visible = false;
            }
            
            if ((Options & (Int32)SetupOptions.TabNote) != 0)
            {
                //Search for TabNote visible
                TabPage tabPage = (TabPage)FindControl(tabControl, NameTabNote);
                if (tabPage != null)
                {
                    AddControlUpdateState(tabPage, _notePanel);
                }
                else
                {
                    AddControlUpdateState(contentHolder, _notePanel);
                }
            }
            else
            {
                _notePanel.Visible = false;
            }

            // The stored tab is selected only when the pages were rebuilt. SelectTab throws if
            // ActiveTabPage is outside the current page count.
            if (LayoutItem != null)
            { //Select active tab
                if (tabControl.Visible == true)
                {
                    if (tabsChanged == true)
                    {
                        tabControl.Refresh();
                        tabControl.SelectTab(LayoutItem.ActiveTabPage);
                        tabControl.SelectedTab.Refresh();
                    }
                }
            }

            // disable docking if requested
            bool gripStyle = ((Options & (Int32)SetupOptions.DisableDocking) == 0);
            GetMenuBar().GripStyle = (gripStyle == true) ? ToolStripGripStyle.Visible : ToolStripGripStyle.Hidden;
            GetMenu().GripStyle = (gripStyle == true) ? ToolStripGripStyle.Visible : ToolStripGripStyle.Hidden;
            GetToolBar().GripStyle = (gripStyle == true) ? ToolStripGripStyle.Visible : ToolStripGripStyle.Hidden;
            GetToolBarInner().GripStyle = (gripStyle == true) ? ToolStripGripStyle.Visible : ToolStripGripStyle.Hidden;

            if (mainForm != null)
            {
                // Grows the form for the toolbars only once per instance; toolbarsIncremented
                // blocks any later increase.
                if ((Options & (Int32)SetupOptions.ToolbarIncrementForm) != 0)
                {
                    //Adding toolstrip height
                    if (toolbarsIncremented == false)
                    {
                        int addedHeight = 0;
                        if ((Options & (Int32)SetupOptions.Menu) != 0)
                        {
                            addedHeight = this.GetMenu().Height;
                        }
                        if ((Options & (Int32)SetupOptions.ToolMenu) != 0)
                        {
                            addedHeight += this.GetMenuBar().Height;
                        }
                        if ((Options & (Int32)SetupOptions.ToolBar) != 0)
                        {
                            addedHeight += this.GetToolBar().Height;
                        }
                        if ((Options & (Int32)SetupOptions.ToolBarInner) != 0)
                        {
                            addedHeight += this.GetToolBarInner().Height;
                        }
                        if (addedHeight > 0)
                        {
                            mainForm.Height += addedHeight;
                            toolbarsIncremented = true;
                        }
                    }
                }
                //Hiding Menu bar
                if (((Options & (Int32)SetupOptions.ToolMenu) != 0) ||
                    ((Options & (Int32)SetupOptions.Menu) != 0))
                {
                    Control cnt = this.GetHelpLink();
                    if (cnt != null) { cnt.Visible = false; }
                    cnt = this.GetAboutLink();
                    if (cnt != null) { cnt.Visible = false; }
                    PictureBox logo = GetLogo();
                    if (logo != null)
                    {
                        logo.Location = new Point(logo.Location.Y, 10);
                    }
                }
                if ((Options & (Int32)SetupOptions.AutoSizeForm) != 0)
                {
                    if (formAutoSized == false)
                    {
                        //This should be only done once when Form opens
                        formAutoSized = true;
                    }
                }
            }
            // Disable commands if requested
            if (LayoutItem != null && LayoutItem.DisableCommands != null)
            {
                MenuStrip menu = GetMenu();
                foreach ( ToolStripItem tsi in menu.Items)
                {
                    bool enable = true;
                    foreach ( string disable in LayoutItem.DisableCommands)
                    {
                        if (disable == tsi.Name)
                        {
                            enable = false;
                            break;
                        }
                    }
                    if (tsi.Enabled != enable || reset) { tsi.Enabled = enable; }
                }
                for (int i = 0; i < 3; i++)
                {
                    ToolStrip toolBar;
                    if (i == 0)
                    {
                        toolBar = GetMenuBar();
                    }
                    else if (i == 1)
                    {
                        toolBar = GetToolBar();
                    }
                    else
                    {
                        toolBar = GetToolBarInner();
                    }
                    foreach (ToolStripItem tsi in toolBar.Items)
                    {
                        // Toolbar items not on the hidden list are made visible again, so the
                        // hidden list always wins over a previous layout.
                        if (FindHiddenCommand(tsi.Name) == false)
                        {
                            tsi.Visible = true;
                        }
                        bool enable = true;
                        foreach (string disable in LayoutItem.DisableCommands)
                        {
                            if (disable == tsi.Name)
                            {
                                enable = false;
                                break;
                            }
                        }
                        if (tsi.Enabled != enable || reset) { tsi.Enabled = enable; }
                        // Drop-down sub-items get enabled state only; their visibility is handled
                        // by ApplyHiddenCommands.
                        if (tsi is ToolStripDropDownButton)
                        {
                            ToolStripDropDownButton dropDownButton = (ToolStripDropDownButton)tsi;
                            foreach (ToolStripItem subTsi in dropDownButton.DropDownItems)
                            {
                                enable = true;
                                foreach (string disable in LayoutItem.DisableCommands)
                                {
                                    if (disable == subTsi.Name)
                                    {
                                        enable = false;
                                        break;
                                    }
                                }
                                if (subTsi.Enabled != enable || reset) { subTsi.Enabled = enable; }
                            }
                        }
                    }
                }
            }
            // Reached only when setup completes, so early returns keep reset true. A call without
            // a layout item clears the stored name, so a following call with any layout is set up
            // again.
            reset = false;
            this.controlsShown = tabCount;
            if (LayoutItem != null)
            {
                this.currentLayoutName = LayoutItem.Name;
            }
            else
            {
                this.currentLayoutName = "";
            }
            lastOptionFlags = lastOption;
        }

        /// <summary>
        /// This method adds user control to MainPanel and sets it dock property to full
        /// </summary>
        /// <param name="userControl">User control to aded into Main Panel</param>
        internal void AddToMainPanel(UserControl userControl)
        {
            // Does nothing when no MainPanel exists under the main form. MainForm must be set.
            Control c = FindMainPanel();
            if (c != null)
            {
                c.Controls.Add(userControl);
                userControl.Dock = DockStyle.Fill;
                userControl.Update();
            }
        }

        /// <summary>
        /// This method calculates size difference of the current layout and requested layout
        /// </summary>
        /// <param name="curSize">Current control layout size</param>
        /// <param name="setSize">Layout that will be shown size</param>
        /// <param name="Options">Layout checked options to be able to determine which controls are missing</param>
        internal void ResizeFormForLayout(Size curSize, Size setSize, long Options)
        {
            // Resizes the form by the difference between the current content size and the target
            // size. It uses the tab control's client area when more than one tab is requested and
            // the content holder otherwise.
            TabControl tabControl = (TabControl)FindControl(NameTabControl);
            if (tabControl == null)
            {
                return;
            }
            ToolStripContainer tContainer = (ToolStripContainer)FindControl(NameRightContainer);
            if (tContainer == null)
            {
                return;
            }
            Control contentHolder = tContainer.ContentPanel;
            if (contentHolder == null)
            {
                return;
            }
            //Get size of options
            int tabCount = 0;
            if ((Options & (Int32)SetupOptions.TabView) != 0)
            {
                tabCount++;
            }
            if ((Options & (Int32)SetupOptions.TabDialog) != 0)
            {
                tabCount++;
            }
            if ((Options & (Int32)SetupOptions.TabNote) != 0)
            {
                tabCount++;
            }
            
            int widthDif = 0;
            int heightDif = 0;
            //Difference for options for content control
            if (tabCount > 1)
            {
                // Example: current width 600, tab client width 580 and Padding.X 6 give 600 - 580
                // + 12 + 2 = 34 pixels more.
                widthDif = curSize.Width - tabControl.ClientRectangle.Width + tabControl.Padding.X * 2 + 2;
                heightDif = curSize.Height - tabControl.ClientRectangle.Height + tabControl.Padding.Y * 2 + 2;
            }
            else
            {
                widthDif = curSize.Width - contentHolder.Size.Width;
                heightDif = curSize.Height - contentHolder.Size.Height;
            }
            // Dialog Bottom
            if ((Options & (Int32)SetupOptions.DialogBottom) != 0)
            {
                SplitContainer hSplit = (SplitContainer)FindControl(NameHSplit);
                if (hSplit != null)
                {
                    // The bottom dialog can only widen the form, but it can shrink the height. A
                    // 200 pixel Panel2 with a target height of 150 gives -50.
                    widthDif += (setSize.Width - hSplit.Panel2.Width > 0) ? setSize.Width - hSplit.Panel2.Width : 0;
                    heightDif += (setSize.Height - hSplit.Panel2.Height);
                
                }
            }

            // Set calculated values
            mainForm.Size = new Size(mainForm.Size.Width + widthDif, mainForm.Size.Height + heightDif);
        }

        public Autodesk.REX.Controls.CREXToolbox.HostToolbox GetToolbox()
        {
            Control c = FindControl(NameToolbox);
            // Throws InvalidCastException if a control named Toolbox has another type.
            return (Autodesk.REX.Controls.CREXToolbox.HostToolbox)c;
        }

        public void HideHelpLink()
        {
            Control c = GetHelpLink();
            if (c != null)
            {
                c.Visible = false;
            }
        }

        public void HideAboutLink()
        {
            Control c = GetAboutLink();
            if (c != null)
            {
                c.Visible = false;
            }
        }

        public Control GetHelpLink()
        {
            return FindControl(mainForm, "Help");
        }

        /// <summary>
        /// Gets link control 
        /// </summary>
        public Control GetAboutLink()
        {
            return FindControl(mainForm, "About");
        }

        public Control GetDialog()
        {
            Control c = FindControl(NameDialog);
            // An empty name returns the first direct child, which is the control hosted in the
            // container.
            return FindControl(c, "");
        }

        public Control GetNote()
        {
            Control c = FindControl(NameNote);
            return FindControl(c, "");
        }

        public WebBrowser GetNoteWebBrowser()
        {
            return (WebBrowser)GetNote();
        }

        /// <summary>
        /// Reads a Components property from MainControl by reflection. Any failure, such as a null
        /// MainControl or a missing property, returns null instead of throwing.
        /// </summary>
        public ImageList GetImageList(string TagName)
        {
            try
            {
                IContainer components = (IContainer)(MainControl.GetType().InvokeMember(
                "Components",
                            BindingFlags.GetProperty,
                            null,
                            MainControl,
                            null));
                if (components != null)
                {
                    foreach (IComponent c in components.Components)
                    {
                        // Exact type match, so subclasses of ImageList are skipped.
                        if (c.GetType() == typeof(ImageList))
                        {
                            // A non-string Tag makes this cast throw, which ends the search with
                            // null.
                            if ((string)((ImageList)c).Tag == TagName)
                            {
                                return (ImageList)c;
                            }
                        }
                    }
                }
            }
            catch (Exception)
            {
                //Perhaps control is embeded
            }
            return null;
        }

        public ImageList GetImageListLarge()
        {
            return GetImageList(NameListImageListLarge);
        }

        public ImageList GetImageListSmall()
        {
            return GetImageList(NameListImageListSmall);
        }

        public Control GetViewer()
        {
            Control c = (Panel)FindControl(NameView);
            return FindControl(c, "");
        }

        /// <summary>
        /// This method searches for MenuStrip object in controls and return it if found
        /// </summary>
        /// <returns>MenuStrip or null if not found</returns>
        public MenuStrip GetMenu()
        {
            return (MenuStrip)FindControl(NameMenu);
        }

        /// <summary>
        /// This method searches for MenuBarStrip object in controls and return it if found. MenuBarStrip is toolStrip that is on top of the other toolStrip.
        /// </summary>
        /// <returns>MenuBarStrip or null if not found</returns>
        public ToolStrip GetMenuBar()
        {
            return (ToolStrip)FindControl(NameToolMenu);
        }

        /// <summary>
        /// This method searches for ToolBar object in controls and return it if found
        /// </summary>
        /// <returns>ToolbarStrip or null if not found</returns>
        public ToolStrip GetToolBar()
        {
            return (ToolStrip)FindControl(NameToolBar);
        }

        /// <summary>
        /// This method searches for ToolBarInnerStrip object in controls and return it if found
        /// ToolBarInnerStrip is ToolStrip that resides in ContentHolder
        /// </summary>
        /// <returns>ToolbarStrip or null if not found</returns>
        public ToolStrip GetToolBarInner()
        {
            return (ToolStrip)FindControl(NameToolBarInner);
        }

        public StatusStrip GetStatus()
        {
            return (StatusStrip)FindControl(NameStatus);
        }

        public ToolStripProgressBar GetStatusProgress()
        {
            // Searches nested items. Indexing [0] throws when no item has this name.
            return (ToolStripProgressBar)GetStatus().Items.Find(NameStatusProgress, true)[0];
        }

        public ToolStripLabel GetStatusLabel()
        {
            return (ToolStripLabel)GetStatus().Items.Find(NameStatusLabel, true)[0];
        }

        public ToolStripLabel GetStatusHeaderLabel()
        {
            return (ToolStripLabel)GetStatus().Items.Find(NameStatusHeaderLabel, true)[0];
        }

        public Form GetForm()
        {
            return mainForm;
        }

        private REXWebBrowser webBrowser = null;

        /// <summary>
        /// This method loads URL into webbrowser, also has some optimization logic to prevent 
        /// multiple loading and reloading to many times
        /// </summary>
        /// <param name="URL">URL of content</param>
        public void LoadNoteUrl(string URL)
        {
            // One REXWebBrowser instance is reused. The browser control is looked up again on
            // every call, so a replaced note control is picked up.
            if (webBrowser == null)
            {
                webBrowser = new REXWebBrowser();
            }
            webBrowser.URL = URL;
            webBrowser.Browser = GetNoteWebBrowser();
            webBrowser.Start();
        }

        /// <summary>
        /// This method finds MainPanel control
        /// </summary>
        /// <returns></returns>
        private Control FindMainPanel()
        {
            Control[] controls = mainForm.Controls.Find(NameMainPanel, true);
            if (controls != null && controls.GetLength(0) > 0)
            {
                return controls[0];
            }
            return null;
        }

        /// <summary>
        /// Searches below the main control, not the whole form.
        /// </summary>
        private Control FindControl(string Name)
        {
            return FindControl(mainControl, Name);
        }

        private Control FindControl(Control control, string Name)
        {
            if (Name != "")
            {
                // Recursive search; the first match in search order is returned when names repeat.
                Control[] controls = control.Controls.Find(Name, true);
                if (controls.GetLength(0) > 0)
                {
                    return controls[0];
                }
            }
            else
            {
                if (control.Controls.Count > 0)
                {
                    return control.Controls[0];
                }
            }
            return null;
        }

        /// <summary>
        /// Same behaviour as the Control overload. A Form argument binds here because it is the
        /// more specific type.
        /// </summary>
        private Control FindControl(Form control, string Name)
        {
            if (Name != "")
            {
                Control[] controls = control.Controls.Find(Name, true);
                if (controls.GetLength(0) > 0)
                {
                    return controls[0];
                }
            }
            else
            {
                if (control.Controls.Count > 0)
                {
                    return control.Controls[0];
                }
            }
            return null;
        }

        private void AddControlUpdateState(Control mainControl, Control control)
        {
            AddControlUpdateState(mainControl, control, false);
        }

        private void AddControlUpdateState(Control mainControl, Control control, bool first)
        {
            // Visibility and docking are applied even when the control is already in place,
            // because an earlier layout may have hidden it.
            if (control.Visible == false)
            {
                control.Visible = true;
            }
            if (mainControl.Visible == false)
            {
                mainControl.Visible = true;
            }
            if (control.Dock != System.Windows.Forms.DockStyle.Fill)
            {
                control.Dock = System.Windows.Forms.DockStyle.Fill;
            }
            // Already parented here: nothing to move, and the existing siblings are kept.
            if (mainControl.Controls.Contains(control) == true)
            {
                return;
            }
            if (first == true)
            {
                mainControl.Controls.Clear();
            }
            // Adding to a new parent removes the control from its old one, which is how panels
            // move between tab pages, the content holder and the split panel.
            mainControl.Controls.Add(control);
        }
    }
}
