/*
 * A Windows Forms test panel that shows a bridge extension's element hierarchy and lets a user
 * exercise its operations by hand. Reading builds a tree from Extension.Bridge in which every
 * node's Tag holds its BElement. Selecting a node fills a text dump and a parameter list whose
 * items hold IBParameter objects in their Tag. Buttons then act on those tagged objects or on the
 * whole bridge: pier add, insert and remove, a support slope toggle, calculate, validate,
 * serialize, create through the factory, and an analytical-model report at a typed station and
 * skew. Handlers that change the model call RefreshContent, which rebuilds the tree from scratch,
 * so the previous selection and parameter list are lost.
 */
using System;
using System.Collections.Generic;
using System.Windows.Forms;
using System.ComponentModel;
using System.Drawing;
using System.Text;

using REX.Bridges.Common.Extension;
using REX.Bridges.Common.Extension.Revit;
using REX.Bridges.Common.Bridge;
using REX.Bridges.Common.Bridge.ElementCategory;
using REX.Bridges.Common.Bridge.Interfaces;
using REX.Bridges.Common.Utilities;
using REX.Bridges.Common.Resources.Strings;
using BElementCategory = REX.Bridges.Common.Bridge.ElementCategory.BElementCategory;
using REX.Bridges.Common.Geometry;

namespace REX.Bridges.Common.Resources.Dialogs.Bridge
{
    /// <summary>
    /// Test control for the bridge extensions.
    /// </summary>
    public class BridgeTesterControl : REX.Bridges.Common.Resources.Dialogs.Common.BUserControl
    {
        /// <summary>
        /// Container disposed in Dispose when it is non-null.
        /// </summary>
        private IContainer components;
        private REX.Bridges.Common.Resources.Dialogs.Common.BLabel _FamilyFileLabel;
        private Button _ReadButton;
        private Label _ElementsLabel;
        private Label _ParametersLabel;
        /// <summary>
        /// Each node's Tag holds the BElement it shows; the handlers below cast it back without
        /// further checks beyond a type test.
        /// </summary>
        private TreeView _ElementsTreeView;
        private RichTextBox _DumpInfoRichTextBox;
        private Button _SerializeButton;
        private Button _DeserializeButton;
        /// <summary>
        /// Path used by both serialize and deserialize; it is passed through as typed.
        /// </summary>
        private TextBox textBox1;
        private SplitContainer splitContainer1;
        private Panel _ElementsPanel;
        private Panel _ReadPanel;
        private SplitContainer splitContainer2;
        private Panel _ButtonsPanel;
        private Button _CalculateButton;
        private Button _ValidateButton;
        private Button _ChangeCategoryButton;
        private Button _InsertButton;
        private Button _RemoveButton;
        private Button _AddPierButton;
        /// <summary>
        /// When checked, the parameter list shows only parameters whose Visible flag is set.
        /// </summary>
        private CheckBox checkBox1;
        /// <summary>
        /// Each item's Tag holds the IBParameter it shows, read back on double-click.
        /// </summary>
        private ListView _ParamtersListView;
        private Button _DeleteRoadButton;
        private Button _DeleteBridgeButton;
        private Button button13;
        private Button button12;
        private Button _CreateButton;
        private Button _ValidateRevitButton;
        private Label _SelectedElementLabel;
        private GroupBox groupBox1;
        /// <summary>
        /// Skew angle for the analytical report, typed in degrees and converted to radians before
        /// use.
        /// </summary>
        private TextBox tbAnalitical2;
        /// <summary>
        /// Station for the analytical report.
        /// </summary>
        private TextBox tbAnalitical1;
        private Button btncount;
        private Label label2;
        private Label label1;
        private Button button2;
        /// <summary>
        /// When checked, the Revit variant of the parameter list shows only parameters flagged
        /// RevitXml.
        /// </summary>
        private CheckBox checkBox2;
        private Button button3;
        private Button button4;

        /// <summary>
        /// Constructor.
        /// </summary>
        public BridgeTesterControl() : base()
        {
            this.InitializeComponent();
        }

        /// <summary>
        /// Constructor.
        /// </summary>
        public BridgeTesterControl(BExtension extension) : base(extension)
        {
            // Handlers reach the bridge, its data, the factory and the host context through the
            // Extension passed here to the base class.
            this.InitializeComponent();
        }

        private void _ReadButton_Click(object sender, EventArgs e)
        {
            // The tree is rebuilt first; the label below reads the extension's own selected
            // element, not the tree's selection.
            this.ReabrinoZa();

            this._SelectedElementLabel.Text = (this.Extension.ControlsBridge.SelectedElement != null) ?
                this.Extension.ControlsBridge.SelectedElement.Name : "No element selected.";
        }

        /// <summary>
        /// Clears the tree, parameter list and dump, then adds one node per top-level bridge
        /// element and fills each subtree through ReadElements. RefreshContent and deserialization
        /// both go through here, so any change to how nodes are built affects every refresh.
        /// </summary>
        private void ReabrinoZa()
        {
            this._ElementsTreeView.Nodes.Clear();
            this._ParamtersListView.Items.Clear();
            this._DumpInfoRichTextBox.Clear();

            //Bridge elements
            foreach (BElement element in this.Extension.Bridge.GetElements())
            {
                string text = element.ToString();
                TreeNode node = this._ElementsTreeView.Nodes.Add(text);
                
                // Green marks elements that implement IBCreatableElement, the same test
                // button2_Click uses to pick elements to list; all others are gray.
                if (element is IBCreatableElement)
                {
                    node.ForeColor = Color.Green;
                }
                else
                {
                    node.ForeColor = Color.Gray;
                }

                // This Tag is what the selection, remove, insert and category handlers cast back
                // to an element.
                node.Tag = element;

                this.ReadElements(element, node);
            }
        }

        /// <summary>
        /// Adds a node under parentNode for each child of element and recurses depth-first,
        /// colouring and tagging each node exactly as ReabrinoZa does; recursion ends at elements
        /// with no children.
        /// </summary>
        private void ReadElements(BElement element, TreeNode parentNode)
        {
            foreach (BElement childElement in element.GetElements())
            {
                string text = childElement.ToString();
                TreeNode node = parentNode.Nodes.Add(text);
                
                if (childElement is IBCreatableElement)
                {
                    node.ForeColor = Color.Green;
                }
                else
                {
                    node.ForeColor = Color.Gray;
                }
                
                node.Tag = childElement;
                
                ReadElements(childElement, node);
            }
        }

        /// <summary>
        /// The dump is filled before the parameter list; both read the tree's SelectedNode.
        /// </summary>
        private void _ElementsTreeView_AfterSelect(object sender, TreeViewEventArgs e)
        {
            this.ReadElementDetails();
            this.ReadParameters();
        }

        /// <summary>
        /// Rebuilds the parameter list for the selected node, applying checkBox1's visibility
        /// filter and greying read-only parameters. With no node selected the list is left empty.
        /// </summary>
        private void ReadParameters()
        {
            this._ParamtersListView.Items.Clear();

            TreeNode selectedNode = _ElementsTreeView.SelectedNode;
            if (selectedNode == null)
            {
                return;
            }
            BElement element = (BElement)selectedNode.Tag;

            foreach(IBParameter parameter in element.GetParameters())
            {
                ListViewItem item = null;

                // Checked shows only Visible parameters; unchecked shows all of them.
                if (checkBox1.Checked)
                {
                    if (parameter.Visible)
                    {
                        item = CreateParameterItem(parameter);
                    }
                }
                else
                {
                    item = CreateParameterItem(parameter);
                }

                // item stays null only for a parameter skipped by the filter, so only added items
                // get recoloured.
                if (item != null)
                {
                    if (parameter.ReadOnly)
                    {
                        item.ForeColor = Color.FromKnownColor(KnownColor.InactiveCaptionText);
                    }
                }
            }
        }

        /// <summary>
        /// Same as ReadParameters but filtered on RevitXml via checkBox2. Selecting another node
        /// afterwards repopulates the list through ReadParameters, which applies checkBox1's filter
        /// instead.
        /// </summary>
        private void ReadParametersRevit()
        {
            this._ParamtersListView.Items.Clear();

            TreeNode selectedNode = _ElementsTreeView.SelectedNode;
            if (selectedNode == null)
            {
                return;
            }
            BElement element = (BElement)selectedNode.Tag;

            foreach (IBParameter parameter in element.GetParameters())
            {
                ListViewItem item = null;

                if (this.checkBox2.Checked)
                {
                    if (parameter.RevitXml)
                    {
                        item = CreateParameterItem(parameter);
                    }
                }
                else
                {
                    item = CreateParameterItem(parameter);
                }

                if (item != null)
                {
                    if (parameter.ReadOnly)
                    {
                        item.ForeColor = Color.FromKnownColor(KnownColor.InactiveCaptionText);
                    }
                }
            }
        }

        /// <summary>
        /// Adds the item to the list itself and returns the added item so the caller can recolour
        /// it; text comes from the parameter's ToString.
        /// </summary>
        private ListViewItem CreateParameterItem(IBParameter parameter)
        {
            ListViewItem item = new ListViewItem();
            item.Text = parameter.ToString();
            item.Tag = parameter;

            return this._ParamtersListView.Items.Add(item);
        }

        private void ReadElementDetails()
        {
            this._DumpInfoRichTextBox.Clear();

            TreeNode selectedNode = this._ElementsTreeView.SelectedNode;
            // This assumes a node is selected. That holds because the method is only called from
            // AfterSelect. Every node's Tag is a BElement, set by ReabrinoZa and ReadElements.
            BElement element = (BElement)selectedNode.Tag;
            this._DumpInfoRichTextBox.Text = element.DumpInformation();
        }

        /// <summary>
        /// Writes the extension data to the path in textBox1; "Done!" appears only when no
        /// exception was thrown, otherwise the full exception text is shown.
        /// </summary>
        private void _SerializeButton_Click(object sender, EventArgs e)
        {
            bool success = false;

            try
            {
                // FilePath must be set before Serialize, which writes to that path.
                this.Extension.Data.FilePath = this.textBox1.Text;
                this.Extension.Data.Serialize(BDataSerializationType.RoadAnbrinoZa);
                success = true;
            }
            catch (Exception ex)
            {
                MessageBox.Show(ex.ToString());
            }

            if (success)
            {
                MessageBox.Show("Done!");
            }
        }

        /// <summary>
        /// Loads data from the path in textBox1, then rebuilds the tree so its nodes hold the newly
        /// loaded elements rather than the old ones.
        /// </summary>
        private void _DeserializeButton_Click(object sender, EventArgs e)
        {
            bool success = false;

            try
            {
                this.Extension.Data.FilePath = this.textBox1.Text;
                this.Extension.Data.Deserialize(BDataSerializationType.RoadAnbrinoZa);
                this.ReabrinoZa();
                success = true;
            }
            catch (Exception ex)
            {
                MessageBox.Show(ex.ToString());
            }

            if (success)
            {
                MessageBox.Show("Done!");
            }
        }

        /// <summary>
        /// The cast requires the bridge to implement IBridgeWithPiers; any other bridge makes this
        /// throw InvalidCastException.
        /// </summary>
        private void _AddPierButton_Click(object sender, EventArgs e)
        {
            ((IBridgeWithPiers)this.Extension.Bridge).AddPier();

            this.RefreshContent();
        }

        private void RefreshContent()
        {
            this.ReabrinoZa();
        }

        /// <summary>
        /// Acts only when the selected node holds a BPier; it removes the pier at that pier's Index
        /// and rebuilds the tree, which clears the selection.
        /// </summary>
        private void _RemoveButton_Click(object sender, EventArgs e)
        {
            if ((this._ElementsTreeView.SelectedNode != null) &&
                this._ElementsTreeView.SelectedNode.Tag is BPier)
            {
                BPier pier = (BPier)this._ElementsTreeView.SelectedNode.Tag;
                ((IBridgeWithPiers)this.Extension.Bridge).RemovePier(pier.Index);

                this.RefreshContent();
            }
        }

        /// <summary>
        /// Same checks as removal; a new pier is inserted at the selected pier's Index.
        /// </summary>
        private void _InsertButton_Click(object sender, EventArgs e)
        {
            if ((this._ElementsTreeView.SelectedNode != null) &&
                this._ElementsTreeView.SelectedNode.Tag is BPier)
            {
                BPier pier = (BPier)this._ElementsTreeView.SelectedNode.Tag;
                ((IBridgeWithPiers)this.Extension.Bridge).InsertPier(pier.Index);

                this.RefreshContent();
            }
        }

        /// <summary>
        /// Opens the parameter editor for the first selected item; nothing happens when no item is
        /// selected.
        /// </summary>
        private void _ParamtersListView_MouseDoubleClick(object sender, MouseEventArgs e)
        {
            if (this._ParamtersListView.SelectedItems != null &&
                this._ParamtersListView.SelectedItems.Count > 0)
            {
                IBParameter parameter = (IBParameter)this._ParamtersListView.SelectedItems[0].Tag;
                
                ParameterEditTesterForm dlg = new ParameterEditTesterForm(this.Extension);
                dlg.BParameter = parameter;
                // ShowDialog blocks until the editor closes, so the reload that follows shows the
                // edited values, filtered by checkBox1.
                dlg.ShowDialog();

                //Refresh
                this.ReadParameters();
            }
        }

        /// <summary>
        /// Toggles the selected support between two slope categories: a support in NoSlope becomes
        /// TwoSlopes, and any other support, including one in neither category, becomes NoSlope.
        /// </summary>
        private void _ChangeCategoryButton_Click(object sender, EventArgs e)
        {
            if (this._ElementsTreeView.SelectedNode != null &&
                this._ElementsTreeView.SelectedNode.Tag is BSupport)
            {
                BSupport support = (BSupport)this._ElementsTreeView.SelectedNode.Tag;

                if (support.Categories.Contains(BElementCategory.Slope.Sub.NoSlope))
                {
                    support.Update(BElementCategory.Slope.Sub.TwoSlopes);
                }
                else
                {
                    support.Update(BElementCategory.Slope.Sub.NoSlope);
                }

                this.RefreshContent();
            }
        }

        /// <summary>
        /// Calculation runs before validation so validation checks freshly derived values.
        /// </summary>
        private void _ValidateButton_Click(object sender, EventArgs e)
        {
            this.Extension.Bridge.CalculateBridge();
            Boolean valid = this.Extension.Bridge.ValidateBridge();

            if (valid)
            {
                MessageBox.Show("All parameters OK");
            }
            else
            {
                // Invalid results show the collected element messages, with their count in the
                // caption.
                BElementMessages messages = this.Extension.Bridge.ElementMessages;
                MessageBox.Show(messages.Text, "There were validation errors (" + messages.Count + ")");
            }
        }

        /// <summary>
        /// Recalculates the bridge and rebuilds the tree so nodes reflect recalculated elements.
        /// </summary>
        private void _CalculateButton_Click(object sender, EventArgs e)
        {
            this.Extension.Bridge.CalculateBridge();
            this.RefreshContent();
        }

        private void checkBox1_CheckedChanged(object sender, EventArgs e)
        {
            this.ReadParameters();
        }

        /// <summary>
        /// Deletes the bridge through the extension data; the tree is not rebuilt here and keeps
        /// showing the earlier nodes.
        /// </summary>
        protected virtual void OnDeleteBridgeButtonClick(object sender, EventArgs e)
        {
            this.Extension.Data.DeleteBridge();
        }

        /// <summary>
        /// Deletes the road through the extension data; like bridge deletion, the tree is left as
        /// it was.
        /// </summary>
        protected virtual void OnDeleteRoadButtonClick(object sender, EventArgs e)
        {
            this.Extension.Data.DeleteRoad();
        }

        /// <summary>
        /// Calculates, then passes the bridge to the factory when the host product type is
        /// REXFamilyEditor or REX; for any other type it throws after calculation has already run.
        /// </summary>
        private void _CreateButton_Click(object sender, EventArgs e)
        {
            this.Extension.Bridge.CalculateBridge();

            if (this.Extension.Context.Product.Type == Autodesk.REX.Common.REXInterfaceType.REXFamilyEditor)
            {
                this.Extension.Factory.Create(this.Extension.Bridge);
            }
            else if (this.Extension.Context.Product.Type == Autodesk.REX.Common.REXInterfaceType.REX)
            {
                this.Extension.Factory.Create(this.Extension.Bridge);
            }
            else
            {
                throw new Exception("Invalid context");
            }
        }

        /// <summary>
        /// Runs the Revit parameter check only inside the family editor, through the factory as
        /// BFactoryRevit; in other hosts the click has no effect.
        /// </summary>
        private void _ValidateRevitButton_Click(object sender, EventArgs e)
        {
            if (this.Extension.Context.Product.Type == Autodesk.REX.Common.REXInterfaceType.REXFamilyEditor)
            {
                BFactoryRevit factory = this.Extension.Factory as BFactoryRevit;
                factory.ValidateRevitParameters(this.Extension.Bridge);
            }
        }

        /// <summary>
        /// Unlike _ValidateButton_Click, a failing calculation is reported and validation still
        /// runs on whatever state the bridge was left in.
        /// </summary>
        private void _ValidateRevitParameters_Click(object sender, EventArgs e)
        {
            //Calculate

            try
            {
                this.Extension.Bridge.CalculateBridge();
            }
            catch (Exception)
            {
                MessageBox.Show("exception in CalculateBridge, click ok to perform validate");
            }

            //Validate
            Boolean valid = this.Extension.Bridge.ValidateBridge();

            if (valid)
            {
                MessageBox.Show("All parameters OK");
            }
            else
            {
                BElementMessages messages = this.Extension.Bridge.ElementMessages;
                MessageBox.Show(messages.Text, "There were validation errors (" + messages.Count + ")");
            }
        }

        private void button1_Click(object sender, EventArgs e)
        {

        }

        /// <summary>
        /// Wired to button13. Lists the Name and Location of each IBCreatableElement returned by
        /// BEx.GetAll over the bridge's elements, one per line.
        /// </summary>
        private void button2_Click(object sender, EventArgs e)
        {
            StringBuilder builder = new StringBuilder();

            foreach (BElement element in BEx.GetAll(this.Extension.Bridge.GetElements()))
            {
                if (element is IBCreatableElement)
                {
                    builder.AppendLine(element.Name + ": " + element.Location);
                }
            }

            MessageBox.Show(builder.ToString());
        }

        /// <summary>
        /// Wired to button4 in groupBox1; opens the analytical model form without blocking this
        /// control.
        /// </summary>
        private void button3_Click(object sender, EventArgs e)
        {
            BAnalyticalModelForm form = new BAnalyticalModelForm(this.Extension);
            form.Show();
        }

        /// <summary>
        /// Wired to button2; reports "OK" only when constructing REVITAPITEST does not throw,
        /// otherwise shows the exception and returns.
        /// </summary>
        private void button4_Click(object sender, EventArgs e)
        {
            try
            {
                REVITAPITEST t = new REVITAPITEST();
            }
            catch (Exception ex)
            {
                MessageBox.Show(ex.ToString());
                return;
            }

            MessageBox.Show("OK");
        }

        /// <summary>
        /// Cehcked change
        /// </summary>
        /// <param name="sender"></param>
        /// <param name="e"></param>
        private void checkBox2_CheckedChanged(object sender, EventArgs e)
        {
            // Reloads the parameter list with the RevitXml filter whenever checkBox2 is toggled.
            this.ReadParametersRevit();
        }

        /// <summary>
        /// Bridge class button
        /// </summary>
        /// <param name="sender"></param>
        /// <param name="e"></param>
        private void button3_Click_1(object sender, EventArgs e)
        {
            // Shows each bridge class name from BEnvironment on its own line.
            IList<String> classes = BEnvironment.GetBridgeClasses();

            StringBuilder b = new StringBuilder();

            foreach (String s in classes)
            {
                b.AppendLine(s);
            }

            MessageBox.Show(b.ToString());
        }

        /// <summary>
        /// Calculates the side offsets of the girder sets and shows the analytical model
        /// </summary>
        /// <param name="sender"></param>
        /// <param name="e"></param>
        private void btncount_Click(object sender, EventArgs e)
        {
            // Side offsets of every girder set are computed before the input is parsed and outside
            // the try, so a failure here is not reported in the Error box.
            foreach (BGirderSet gs in this.Extension.Bridge.GetElements().GetAll().AsEnumerable<BGirderSet>())
            {
                gs.CalculateElementsSideOffsets();
            }

            double skewStation = 0.0;
            double station = 0.0;

            try
            {
                skewStation = Convert.ToDouble(this.tbAnalitical2.Text);
                // Degrees to radians, e.g. 45 becomes 45 * pi / 180 = 0.785398.
                skewStation = skewStation * Math.PI / 180.0;

                station = Convert.ToDouble(this.tbAnalitical1.Text);

                string sMessage = "";

                StringBuilder stringBuilder = new StringBuilder();
                // The cross section is taken at the typed station and the skew in radians; the
                // header reports the section's own Station and the skew in radians.
                BCrossSection cs = this.Extension.Bridge.RoadWrapper.GetCrossSection(station, skewStation);

                stringBuilder.AppendLine("Analytical model for cross section: Station=" + cs.Station +
                    " SkewAngle=" + skewStation);

                // Only elements at this cross section are asked for a model, and only models that
                // are non-null and Exists are listed, each preceded by a dashed separator.
                foreach (BElement element in this.Extension.Bridge.GetElements(cs))
                {
                    BAnalyticalModel model = element.GetAnalyticalModel(cs);

                    if (model != null &&
                        model.Exists)
                    {
                        stringBuilder.AppendLine("-----------------------------------");
                        stringBuilder.AppendLine(model.ToString());
                    }
                }

                sMessage = stringBuilder.ToString();

                if (sMessage == "")
                {
                    sMessage = "No element in this station.";
                }

                System.Windows.Forms.MessageBox.Show(sMessage, "Info");
            }
            catch (System.Exception mssg)
            {
                // Only the exception message is shown here, not the stack trace as in the
                // serialize handlers.
                System.Windows.Forms.MessageBox.Show(mssg.Message, "Error");
            }
        }

        private void button2_Click_1(object sender, EventArgs e)
        {
        }

        /// <summary>
        /// Control Disposing resource release
        /// </summary>
        /// <param name="disposing">Parameter indicating disposing</param>
        protected override void Dispose(bool disposing)
        {
            // Designer components are released only on an explicit dispose and only when the
            // container was created.
            if (disposing && components != null)
            {
                components.Dispose();
            }
            base.Dispose(disposing);
        }

        /// <summary>
        /// Builds the layout with layout suspended, applies localized resources per control and
        /// wires events. Several buttons call handlers named after other buttons: button2 runs
        /// button4_Click, button4 runs button3_Click, button3 runs button3_Click_1, button13 runs
        /// button2_Click and button12 runs button1_Click. The dump box starts with the text of
        /// BParameterSymbol.FrontOffset.
        /// </summary>
        private void InitializeComponent()
        {
            System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(REX.Bridges.Common.Resources.Dialogs.Bridge.BridgeTesterControl));
            this._FamilyFileLabel = new REX.Bridges.Common.Resources.Dialogs.Common.BLabel();
            this._ReadButton = new System.Windows.Forms.Button();
            this._ElementsLabel = new System.Windows.Forms.Label();
            this._ParametersLabel = new System.Windows.Forms.Label();
            this._ElementsTreeView = new System.Windows.Forms.TreeView();
            this._DumpInfoRichTextBox = new System.Windows.Forms.RichTextBox();
            this._SerializeButton = new System.Windows.Forms.Button();
            this._DeserializeButton = new System.Windows.Forms.Button();
            this.textBox1 = new System.Windows.Forms.TextBox();
            this.splitContainer1 = new System.Windows.Forms.SplitContainer();
            this._ElementsPanel = new System.Windows.Forms.Panel();
            this._ReadPanel = new System.Windows.Forms.Panel();
            this._SelectedElementLabel = new System.Windows.Forms.Label();
            this.splitContainer2 = new System.Windows.Forms.SplitContainer();
            this._ParamtersListView = new System.Windows.Forms.ListView();
            this._ButtonsPanel = new System.Windows.Forms.Panel();
            this.button3 = new System.Windows.Forms.Button();
            this.button2 = new System.Windows.Forms.Button();
            this.checkBox2 = new System.Windows.Forms.CheckBox();
            this.groupBox1 = new System.Windows.Forms.GroupBox();
            this.button4 = new System.Windows.Forms.Button();
            this.label2 = new System.Windows.Forms.Label();
            this.label1 = new System.Windows.Forms.Label();
            this.tbAnalitical2 = new System.Windows.Forms.TextBox();
            this.tbAnalitical1 = new System.Windows.Forms.TextBox();
            this.btncount = new System.Windows.Forms.Button();
            this._ValidateRevitButton = new System.Windows.Forms.Button();
            this._CreateButton = new System.Windows.Forms.Button();
            this._DeleteRoadButton = new System.Windows.Forms.Button();
            this._DeleteBridgeButton = new System.Windows.Forms.Button();
            this.checkBox1 = new System.Windows.Forms.CheckBox();
            this._CalculateButton = new System.Windows.Forms.Button();
            this._ValidateButton = new System.Windows.Forms.Button();
            this._ChangeCategoryButton = new System.Windows.Forms.Button();
            this._InsertButton = new System.Windows.Forms.Button();
            this._RemoveButton = new System.Windows.Forms.Button();
            this._AddPierButton = new System.Windows.Forms.Button();
            this.button13 = new System.Windows.Forms.Button();
            this.button12 = new System.Windows.Forms.Button();
            this.splitContainer1.Panel1.SuspendLayout();
            this.splitContainer1.Panel2.SuspendLayout();
            this.splitContainer1.SuspendLayout();
            this._ElementsPanel.SuspendLayout();
            this._ReadPanel.SuspendLayout();
            this.splitContainer2.Panel1.SuspendLayout();
            this.splitContainer2.Panel2.SuspendLayout();
            this.splitContainer2.SuspendLayout();
            this._ButtonsPanel.SuspendLayout();
            this.groupBox1.SuspendLayout();
            this.SuspendLayout();
            // 
            // _FamilyFileLabel
            // 
            resources.ApplyResources(this._FamilyFileLabel, "_FamilyFileLabel");
            this._FamilyFileLabel.Name = "_FamilyFileLabel";
            // 
            // _ReadButton
            // 
            resources.ApplyResources(this._ReadButton, "_ReadButton");
            this._ReadButton.Name = "_ReadButton";
            this._ReadButton.UseVisualStyleBackColor = true;
            this._ReadButton.Click += new System.EventHandler(this._ReadButton_Click);
            // 
            // _ElementsLabel
            // 
            resources.ApplyResources(this._ElementsLabel, "_ElementsLabel");
            this._ElementsLabel.Name = "_ElementsLabel";
            // 
            // _ParametersLabel
            // 
            resources.ApplyResources(this._ParametersLabel, "_ParametersLabel");
            this._ParametersLabel.Name = "_ParametersLabel";
            // 
            // _ElementsTreeView
            // 
            resources.ApplyResources(this._ElementsTreeView, "_ElementsTreeView");
            this._ElementsTreeView.Name = "_ElementsTreeView";
            this._ElementsTreeView.AfterSelect += new System.Windows.Forms.TreeViewEventHandler(this._ElementsTreeView_AfterSelect);
            // 
            // _DumpInfoRichTextBox
            // 
            this._DumpInfoRichTextBox.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle;
            resources.ApplyResources(this._DumpInfoRichTextBox, "_DumpInfoRichTextBox");
            this._DumpInfoRichTextBox.Name = "_DumpInfoRichTextBox";
            this._DumpInfoRichTextBox.Text = BParameterSymbol.FrontOffset;
            // 
            // _SerializeButton
            // 
            resources.ApplyResources(this._SerializeButton, "_SerializeButton");
            this._SerializeButton.Name = "_SerializeButton";
            this._SerializeButton.UseVisualStyleBackColor = true;
            this._SerializeButton.Click += new System.EventHandler(this._SerializeButton_Click);
            // 
            // _DeserializeButton
            // 
            resources.ApplyResources(this._DeserializeButton, "_DeserializeButton");
            this._DeserializeButton.Name = "_DeserializeButton";
            this._DeserializeButton.UseVisualStyleBackColor = true;
            this._DeserializeButton.Click += new System.EventHandler(this._DeserializeButton_Click);
            // 
            // textBox1
            // 
            resources.ApplyResources(this.textBox1, "textBox1");
            this.textBox1.Name = "textBox1";
            // 
            // splitContainer1
            // 
            resources.ApplyResources(this.splitContainer1, "splitContainer1");
            this.splitContainer1.Name = "splitContainer1";
            // 
            // splitContainer1.Panel1
            // 
            this.splitContainer1.Panel1.Controls.Add(this._ElementsPanel);
            this.splitContainer1.Panel1.Controls.Add(this._ReadPanel);
            // 
            // splitContainer1.Panel2
            // 
            this.splitContainer1.Panel2.Controls.Add(this.splitContainer2);
            this.splitContainer1.Panel2.Controls.Add(this._ButtonsPanel);
            // 
            // _ElementsPanel
            // 
            this._ElementsPanel.Controls.Add(this._ElementsTreeView);
            this._ElementsPanel.Controls.Add(this._ElementsLabel);
            resources.ApplyResources(this._ElementsPanel, "_ElementsPanel");
            this._ElementsPanel.Name = "_ElementsPanel";
            // 
            // _ReadPanel
            // 
            this._ReadPanel.Controls.Add(this._SelectedElementLabel);
            this._ReadPanel.Controls.Add(this._FamilyFileLabel);
            this._ReadPanel.Controls.Add(this._ReadButton);
            resources.ApplyResources(this._ReadPanel, "_ReadPanel");
            this._ReadPanel.Name = "_ReadPanel";
            // 
            // _SelectedElementLabel
            // 
            resources.ApplyResources(this._SelectedElementLabel, "_SelectedElementLabel");
            this._SelectedElementLabel.Name = "_SelectedElementLabel";
            // 
            // splitContainer2
            // 
            resources.ApplyResources(this.splitContainer2, "splitContainer2");
            this.splitContainer2.Name = "splitContainer2";
            // 
            // splitContainer2.Panel1
            // 
            this.splitContainer2.Panel1.Controls.Add(this._DumpInfoRichTextBox);
            // 
            // splitContainer2.Panel2
            // 
            this.splitContainer2.Panel2.Controls.Add(this._ParamtersListView);
            this.splitContainer2.Panel2.Controls.Add(this._ParametersLabel);
            // 
            // _ParamtersListView
            // 
            resources.ApplyResources(this._ParamtersListView, "_ParamtersListView");
            this._ParamtersListView.Name = "_ParamtersListView";
            this._ParamtersListView.UseCompatibleStateImageBehavior = false;
            this._ParamtersListView.View = System.Windows.Forms.View.List;
            // 
            // _ButtonsPanel
            // 
            this._ButtonsPanel.Controls.Add(this.button3);
            this._ButtonsPanel.Controls.Add(this.button2);
            this._ButtonsPanel.Controls.Add(this.checkBox2);
            this._ButtonsPanel.Controls.Add(this.groupBox1);
            this._ButtonsPanel.Controls.Add(this._ValidateRevitButton);
            this._ButtonsPanel.Controls.Add(this._CreateButton);
            this._ButtonsPanel.Controls.Add(this._DeleteRoadButton);
            this._ButtonsPanel.Controls.Add(this._DeleteBridgeButton);
            this._ButtonsPanel.Controls.Add(this.checkBox1);
            this._ButtonsPanel.Controls.Add(this._CalculateButton);
            this._ButtonsPanel.Controls.Add(this._ValidateButton);
            this._ButtonsPanel.Controls.Add(this._ChangeCategoryButton);
            this._ButtonsPanel.Controls.Add(this._InsertButton);
            this._ButtonsPanel.Controls.Add(this._RemoveButton);
            this._ButtonsPanel.Controls.Add(this._AddPierButton);
            this._ButtonsPanel.Controls.Add(this._SerializeButton);
            this._ButtonsPanel.Controls.Add(this.textBox1);
            this._ButtonsPanel.Controls.Add(this._DeserializeButton);
            this._ButtonsPanel.Controls.Add(this.button13);
            this._ButtonsPanel.Controls.Add(this.button12);
            resources.ApplyResources(this._ButtonsPanel, "_ButtonsPanel");
            this._ButtonsPanel.Name = "_ButtonsPanel";
            // 
            // button3
            // 
            resources.ApplyResources(this.button3, "button3");
            this.button3.Name = "button3";
            this.button3.UseVisualStyleBackColor = true;
            this.button3.Click += new System.EventHandler(this.button3_Click_1);
            // 
            // button2
            // 
            resources.ApplyResources(this.button2, "button2");
            this.button2.Name = "button2";
            this.button2.UseVisualStyleBackColor = true;
            this.button2.Click += new System.EventHandler(this.button4_Click);
            // 
            // checkBox2
            // 
            resources.ApplyResources(this.checkBox2, "checkBox2");
            this.checkBox2.Name = "checkBox2";
            this.checkBox2.UseVisualStyleBackColor = true;
            this.checkBox2.CheckedChanged += new System.EventHandler(this.checkBox2_CheckedChanged);
            // 
            // groupBox1
            // 
            this.groupBox1.Controls.Add(this.button4);
            this.groupBox1.Controls.Add(this.label2);
            this.groupBox1.Controls.Add(this.label1);
            this.groupBox1.Controls.Add(this.tbAnalitical2);
            this.groupBox1.Controls.Add(this.tbAnalitical1);
            this.groupBox1.Controls.Add(this.btncount);
            resources.ApplyResources(this.groupBox1, "groupBox1");
            this.groupBox1.Name = "groupBox1";
            this.groupBox1.TabStop = false;
            // 
            // button4
            // 
            resources.ApplyResources(this.button4, "button4");
            this.button4.Name = "button4";
            this.button4.UseVisualStyleBackColor = true;
            this.button4.Click += new System.EventHandler(this.button3_Click);
            // 
            // label2
            // 
            resources.ApplyResources(this.label2, "label2");
            this.label2.Name = "label2";
            // 
            // label1
            // 
            resources.ApplyResources(this.label1, "label1");
            this.label1.Name = "label1";
            // 
            // tbAnalitical2
            // 
            resources.ApplyResources(this.tbAnalitical2, "tbAnalitical2");
            this.tbAnalitical2.Name = "tbAnalitical2";
            // 
            // tbAnalitical1
            // 
            resources.ApplyResources(this.tbAnalitical1, "tbAnalitical1");
            this.tbAnalitical1.Name = "tbAnalitical1";
            // 
            // btncount
            // 
            resources.ApplyResources(this.btncount, "btncount");
            this.btncount.Name = "btncount";
            this.btncount.UseVisualStyleBackColor = true;
            this.btncount.Click += new System.EventHandler(this.btncount_Click);
            // 
            // _ValidateRevitButton
            // 
            resources.ApplyResources(this._ValidateRevitButton, "_ValidateRevitButton");
            this._ValidateRevitButton.Name = "_ValidateRevitButton";
            this._ValidateRevitButton.UseVisualStyleBackColor = true;
            this._ValidateRevitButton.Click += new System.EventHandler(this._ValidateRevitButton_Click);
            // 
            // _CreateButton
            // 
            resources.ApplyResources(this._CreateButton, "_CreateButton");
            this._CreateButton.Name = "_CreateButton";
            this._CreateButton.UseVisualStyleBackColor = true;
            this._CreateButton.Click += new System.EventHandler(this._CreateButton_Click);
            // 
            // _DeleteRoadButton
            // 
            resources.ApplyResources(this._DeleteRoadButton, "_DeleteRoadButton");
            this._DeleteRoadButton.Name = "_DeleteRoadButton";
            this._DeleteRoadButton.UseVisualStyleBackColor = true;
            this._DeleteRoadButton.Click += new System.EventHandler(this.OnDeleteRoadButtonClick);
            // 
            // _DeleteBridgeButton
            // 
            resources.ApplyResources(this._DeleteBridgeButton, "_DeleteBridgeButton");
            this._DeleteBridgeButton.Name = "_DeleteBridgeButton";
            this._DeleteBridgeButton.UseVisualStyleBackColor = true;
            this._DeleteBridgeButton.Click += new System.EventHandler(this.OnDeleteBridgeButtonClick);
            // 
            // checkBox1
            // 
            resources.ApplyResources(this.checkBox1, "checkBox1");
            this.checkBox1.Name = "checkBox1";
            this.checkBox1.UseVisualStyleBackColor = true;
            this.checkBox1.CheckedChanged += new System.EventHandler(this.checkBox1_CheckedChanged);
            // 
            // _CalculateButton
            // 
            resources.ApplyResources(this._CalculateButton, "_CalculateButton");
            this._CalculateButton.Name = "_CalculateButton";
            this._CalculateButton.UseVisualStyleBackColor = true;
            this._CalculateButton.Click += new System.EventHandler(this._CalculateButton_Click);
            // 
            // _ValidateButton
            // 
            resources.ApplyResources(this._ValidateButton, "_ValidateButton");
            this._ValidateButton.Name = "_ValidateButton";
            this._ValidateButton.UseVisualStyleBackColor = true;
            this._ValidateButton.Click += new System.EventHandler(this._ValidateButton_Click);
            // 
            // _ChangeCategoryButton
            // 
            resources.ApplyResources(this._ChangeCategoryButton, "_ChangeCategoryButton");
            this._ChangeCategoryButton.Name = "_ChangeCategoryButton";
            this._ChangeCategoryButton.UseVisualStyleBackColor = true;
            this._ChangeCategoryButton.Click += new System.EventHandler(this._ChangeCategoryButton_Click);
            // 
            // _InsertButton
            // 
            resources.ApplyResources(this._InsertButton, "_InsertButton");
            this._InsertButton.Name = "_InsertButton";
            this._InsertButton.UseVisualStyleBackColor = true;
            this._InsertButton.Click += new System.EventHandler(this._InsertButton_Click);
            // 
            // _RemoveButton
            // 
            resources.ApplyResources(this._RemoveButton, "_RemoveButton");
            this._RemoveButton.Name = "_RemoveButton";
            this._RemoveButton.UseVisualStyleBackColor = true;
            this._RemoveButton.Click += new System.EventHandler(this._RemoveButton_Click);
            // 
            // _AddPierButton
            // 
            resources.ApplyResources(this._AddPierButton, "_AddPierButton");
            this._AddPierButton.Name = "_AddPierButton";
            this._AddPierButton.UseVisualStyleBackColor = true;
            this._AddPierButton.Click += new System.EventHandler(this._AddPierButton_Click);
            // 
            // button13
            // 
            resources.ApplyResources(this.button13, "button13");
            this.button13.Name = "button13";
            this.button13.UseVisualStyleBackColor = true;
            this.button13.Click += new System.EventHandler(this.button2_Click);
            // 
            // button12
            // 
            resources.ApplyResources(this.button12, "button12");
            this.button12.Name = "button12";
            this.button12.UseVisualStyleBackColor = true;
            this.button12.Click += new System.EventHandler(this.button1_Click);
            // 
            // BridgeTesterControl
            // 
            resources.ApplyResources(this, "$this");
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.Controls.Add(this.splitContainer1);
            this.Name = "BridgeTesterControl";
            this.splitContainer1.Panel1.ResumeLayout(false);
            this.splitContainer1.Panel2.ResumeLayout(false);
            this.splitContainer1.ResumeLayout(false);
            this._ElementsPanel.ResumeLayout(false);
            this._ElementsPanel.PerformLayout();
            this._ReadPanel.ResumeLayout(false);
            this._ReadPanel.PerformLayout();
            this.splitContainer2.Panel1.ResumeLayout(false);
            this.splitContainer2.Panel2.ResumeLayout(false);
            this.splitContainer2.Panel2.PerformLayout();
            this.splitContainer2.ResumeLayout(false);
            this._ButtonsPanel.ResumeLayout(false);
            this._ButtonsPanel.PerformLayout();
            this.groupBox1.ResumeLayout(false);
            this.groupBox1.PerformLayout();
            this.ResumeLayout(false);

        }
    }
}
