/*
 * Builds a fixed tree of WinForms controls whose names and image-list tags are REXUI constants, so
 * renaming a part or moving it to another parent can hide it from the engine. A derived control
 * passes its page count, and SetImageList puts one image per page into both lists. The menu, tool
 * bars and status bar start hidden.
 */
using System.ComponentModel;
using System.Drawing;
using System.Windows.Forms;
using Autodesk.REX.Controls.CREXToolbox;
namespace REX.Common
{
    /// <summary>
    /// The frame of a module's main control, shared by the modules: their MainForm hosts it in its
    /// MainPanel; the engine's REXUI finds its parts by name: the page toolbox on the left, the dialog,
    /// view and note containers (in tabs) on the right, the menu, tool bars and status bar. A module's
    /// MainControl derives from it and gives its number of pages.
    /// </summary>
    public class REXModuleMainControl : REXExtensionMainControl
    {
        /// <summary>Pages of the extension in layout order; their image index is their position.</summary>
        private readonly int pageCount;

        /// <summary>
        /// The two image lists are created inside this container, so Dispose frees them through it;
        /// the other controls are freed as children of this control.
        /// </summary>
        private IContainer components;
        private ImageList imageListLarge;
        private ImageList imageListSmall;
        private MenuStrip menu;
        private ToolStrip toolMenu;
        private ToolStrip toolBar;
        private ToolStrip toolBarInner;
        private StatusStrip status;
        private ToolStripStatusLabel statusHeaderLabel;
        private ToolStripStatusLabel statusLabel;
        private ToolStripProgressBar statusProgress;
        private SplitContainer vSplit;
        private HostToolbox toolbox;
        private ToolStripContainer toolStripContainerInner;
        private SplitContainer hSplit;
        private TabControl tabControl;
        private TabPage tabDialog;
        private TabPage tabView;
        private TabPage tabNote;
        private Panel dialogContainer;
        private Panel viewContainer;
        private Panel noteContainer;

        protected REXModuleMainControl(int PageCount)
        {
            pageCount = PageCount;
            InitializeComponent();
        }

        protected REXModuleMainControl(REXExtension Ext, int PageCount)
            : base(Ext)
        {
            pageCount = PageCount;
            InitializeComponent();
        }

        /// <summary>
        /// Read by REXUI.GetImageList, which looks for the image lists tagged ListImageListLarge and
        /// ListImageListSmall among these components.
        /// </summary>
        public override IContainer Components
        {
            get { return components; }
        }

        /// <summary>
        /// Fills the page image lists, one image per page (the layout items take their image
        /// index from their page position). The page icons are not in the project, so each page
        /// gets a blank placeholder.
        /// </summary>
        public void SetImageList()
        {
            // Clearing first means a repeated call still leaves exactly pageCount images in each
            // list instead of adding another set.
            imageListLarge.Images.Clear();
            imageListSmall.Images.Clear();
            for (int i = 0; i < pageCount; i++)
            {
                // Each bitmap takes its list's size, 32 by 32 or 16 by 16; with 3 pages each list
                // holds images 0, 1 and 2.
                imageListLarge.Images.Add(new Bitmap(imageListLarge.ImageSize.Width, imageListLarge.ImageSize.Height));
                imageListSmall.Images.Add(new Bitmap(imageListSmall.ImageSize.Width, imageListSmall.ImageSize.Height));
            }
        }

        protected override void Dispose(bool disposing)
        {
            if (disposing && components != null)
            {
                components.Dispose();
            }
            base.Dispose(disposing);
        }

        /// <summary>
        /// Layout is suspended on every container before docks and sizes are set, and resumed at
        /// the end, so it is computed once. Panel1 of vSplit is fixed, so on resize the toolbox
        /// keeps its 150 pixels and the pages get the rest. Choosing a page in the toolbox raises
        /// SelectItem, which goes to Toolbox_SelectItem.
        /// </summary>
        private void InitializeComponent()
        {
            this.components = new System.ComponentModel.Container();
            this.imageListLarge = new System.Windows.Forms.ImageList(this.components);
            this.imageListSmall = new System.Windows.Forms.ImageList(this.components);
            this.menu = new System.Windows.Forms.MenuStrip();
            this.toolMenu = new System.Windows.Forms.ToolStrip();
            this.toolBar = new System.Windows.Forms.ToolStrip();
            this.toolBarInner = new System.Windows.Forms.ToolStrip();
            this.status = new System.Windows.Forms.StatusStrip();
            this.statusHeaderLabel = new System.Windows.Forms.ToolStripStatusLabel();
            this.statusLabel = new System.Windows.Forms.ToolStripStatusLabel();
            this.statusProgress = new System.Windows.Forms.ToolStripProgressBar();
            this.vSplit = new System.Windows.Forms.SplitContainer();
            this.toolbox = new Autodesk.REX.Controls.CREXToolbox.HostToolbox();
            this.toolStripContainerInner = new System.Windows.Forms.ToolStripContainer();
            this.hSplit = new System.Windows.Forms.SplitContainer();
            this.tabControl = new System.Windows.Forms.TabControl();
            this.tabDialog = new System.Windows.Forms.TabPage();
            this.tabView = new System.Windows.Forms.TabPage();
            this.tabNote = new System.Windows.Forms.TabPage();
            this.dialogContainer = new System.Windows.Forms.Panel();
            this.viewContainer = new System.Windows.Forms.Panel();
            this.noteContainer = new System.Windows.Forms.Panel();
            this.vSplit.Panel1.SuspendLayout();
            this.vSplit.Panel2.SuspendLayout();
            this.vSplit.SuspendLayout();
            this.toolStripContainerInner.ContentPanel.SuspendLayout();
            this.toolStripContainerInner.TopToolStripPanel.SuspendLayout();
            this.toolStripContainerInner.SuspendLayout();
            this.hSplit.Panel1.SuspendLayout();
            this.hSplit.SuspendLayout();
            this.tabControl.SuspendLayout();
            this.status.SuspendLayout();
            this.SuspendLayout();
            // 
            // imageListLarge
            // 
            this.imageListLarge.ColorDepth = System.Windows.Forms.ColorDepth.Depth32Bit;
            this.imageListLarge.ImageSize = new System.Drawing.Size(32, 32);
            this.imageListLarge.Tag = REXUI.NameListImageListLarge;
            // 
            // imageListSmall
            // 
            this.imageListSmall.ColorDepth = System.Windows.Forms.ColorDepth.Depth32Bit;
            this.imageListSmall.ImageSize = new System.Drawing.Size(16, 16);
            this.imageListSmall.Tag = REXUI.NameListImageListSmall;
            // 
            // menu
            // 
            this.menu.Name = REXUI.NameMenu;
            this.menu.Visible = false;
            // 
            // toolMenu
            // 
            this.toolMenu.Name = REXUI.NameToolMenu;
            this.toolMenu.Visible = false;
            // 
            // toolBar
            // 
            this.toolBar.Name = REXUI.NameToolBar;
            this.toolBar.Visible = false;
            // 
            // toolBarInner
            // 
            this.toolBarInner.Dock = System.Windows.Forms.DockStyle.None;
            this.toolBarInner.Name = REXUI.NameToolBarInner;
            this.toolBarInner.Visible = false;
            // 
            // status
            // 
            this.status.Items.AddRange(new System.Windows.Forms.ToolStripItem[] {
                this.statusHeaderLabel,
                this.statusLabel,
                this.statusProgress});
            this.status.Name = REXUI.NameStatus;
            this.status.Visible = false;
            this.statusHeaderLabel.Name = REXUI.NameStatusHeaderLabel;
            this.statusLabel.Name = REXUI.NameStatusLabel;
            this.statusLabel.Spring = true;
            this.statusProgress.Name = REXUI.NameStatusProgress;
            // 
            // vSplit: the page toolbox on the left, the pages on the right
            // 
            this.vSplit.Dock = System.Windows.Forms.DockStyle.Fill;
            this.vSplit.FixedPanel = System.Windows.Forms.FixedPanel.Panel1;
            this.vSplit.Name = REXUI.NameVSplit;
            this.vSplit.Orientation = System.Windows.Forms.Orientation.Vertical;
            this.vSplit.Panel1.Controls.Add(this.toolbox);
            this.vSplit.Panel2.Controls.Add(this.toolStripContainerInner);
            this.vSplit.Size = new System.Drawing.Size(640, 460);
            this.vSplit.SplitterDistance = 150;
            // 
            // toolbox
            // 
            this.toolbox.Dock = System.Windows.Forms.DockStyle.Fill;
            this.toolbox.Name = REXUI.NameToolbox;
            this.toolbox.SelectItem += new Autodesk.REX.Controls.CREXToolbox.ItemSelectionEventHandler(this.Toolbox_SelectItem);
            // 
            // toolStripContainerInner: the inner tool bar over the content
            // 
            this.toolStripContainerInner.ContentPanel.Controls.Add(this.hSplit);
            this.toolStripContainerInner.Dock = System.Windows.Forms.DockStyle.Fill;
            this.toolStripContainerInner.Name = REXUI.NameRightContainer;
            this.toolStripContainerInner.TopToolStripPanel.Controls.Add(this.toolBarInner);
            // 
            // hSplit: the pages above, the bottom dialog below
            // 
            this.hSplit.Dock = System.Windows.Forms.DockStyle.Fill;
            this.hSplit.Name = REXUI.NameHSplit;
            this.hSplit.Orientation = System.Windows.Forms.Orientation.Horizontal;
            this.hSplit.Panel1.Controls.Add(this.tabControl);
            this.hSplit.Size = new System.Drawing.Size(486, 435);
            this.hSplit.SplitterDistance = 400;
            // 
            // tabControl
            // 
            this.tabControl.Controls.Add(this.tabDialog);
            this.tabControl.Controls.Add(this.tabView);
            this.tabControl.Controls.Add(this.tabNote);
            this.tabControl.Dock = System.Windows.Forms.DockStyle.Fill;
            this.tabControl.Name = REXUI.NameTabControl;
            // 
            // tabDialog, tabView, tabNote
            // 
            this.tabDialog.Controls.Add(this.dialogContainer);
            this.tabDialog.Name = REXUI.NameTabDialog;
            this.tabView.Controls.Add(this.viewContainer);
            this.tabView.Name = REXUI.NameTabView;
            this.tabNote.Controls.Add(this.noteContainer);
            this.tabNote.Name = REXUI.NameTabNote;
            // 
            // dialogContainer, viewContainer, noteContainer
            // 
            this.dialogContainer.Dock = System.Windows.Forms.DockStyle.Fill;
            this.dialogContainer.Name = REXUI.NameDialog;
            this.viewContainer.Dock = System.Windows.Forms.DockStyle.Fill;
            this.viewContainer.Name = REXUI.NameView;
            this.noteContainer.Dock = System.Windows.Forms.DockStyle.Fill;
            this.noteContainer.Name = REXUI.NameNote;
            // 
            // MainControl
            // 
            this.Controls.Add(this.vSplit);
            this.Controls.Add(this.toolBar);
            this.Controls.Add(this.toolMenu);
            this.Controls.Add(this.menu);
            this.Controls.Add(this.status);
            this.Name = "MainControl";
            this.Size = new System.Drawing.Size(640, 460);
            this.vSplit.Panel1.ResumeLayout(false);
            this.vSplit.Panel2.ResumeLayout(false);
            this.vSplit.ResumeLayout(false);
            this.toolStripContainerInner.ContentPanel.ResumeLayout(false);
            this.toolStripContainerInner.TopToolStripPanel.ResumeLayout(false);
            this.toolStripContainerInner.TopToolStripPanel.PerformLayout();
            this.toolStripContainerInner.ResumeLayout(false);
            this.toolStripContainerInner.PerformLayout();
            this.hSplit.Panel1.ResumeLayout(false);
            this.hSplit.ResumeLayout(false);
            this.tabControl.ResumeLayout(false);
            this.status.ResumeLayout(false);
            this.status.PerformLayout();
            this.ResumeLayout(false);
            this.PerformLayout();
        }
    }
}
