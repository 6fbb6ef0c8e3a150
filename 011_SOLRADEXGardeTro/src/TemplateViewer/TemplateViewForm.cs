/*
 * Shows a fixed-size dialog with two detail lists. The upper list holds database rows (database,
 * name, description) and has Set Default, Add, Create and Remove buttons. The lower list holds
 * template rows (name, N, Q, M). The form keeps no data of its own: each action builds a
 * TemplateEventArgs, raises one of the public events so a subscriber can fill it, and then reads
 * it back, usually through SetListTemplate. The events are raised without any checks, and loading
 * the form raises DataRequested, so handlers are expected to be attached before the form is shown.
 */
using System;
using System.Windows.Forms;
using System.ComponentModel;
using System.Drawing;
using SOLRADEX.GardeTro.Resources.Strings;
using ListViewEvents;


namespace TemplateViewer
{
    ///<summary>
    ///<para>Used the development of Reinforced Concrete Column API.</para>
    ///<para>Defines TemplateViewForm class that derives from the System.Windows.Form.</para>
    ///</summary>
    ///
    internal class TemplateViewForm : Form
    {

        #region Private Fields

        /// <summary>
        /// Container released in Dispose when it is non-null; the constructor does not assign it.
        /// </summary>
        IContainer m_container;

        GroupBox m_gboxDataBase;
        GroupBox m_gboxTemplate;
        Button m_btnClose;

        Button m_btnSetDef;
        Button m_btnAdd;
        Button m_btnCreate;
        Button m_btnRemove;
        ListView m_lstDataBase;
        ListView m_lstTemplate;

        /// <summary>
        /// Each event gets a fresh TemplateEventArgs and the form acts on the result only when
        /// GetHandled returns true afterwards; DataRequested, AddRequested, CreateRequested,
        /// RemoveRequested and SetDefaultRequested refill both lists, while TemplateSelected
        /// refills only the template list.
        /// </summary>
        public event EventHandler<TemplateEventArgs> DataRequested;
        public event EventHandler<TemplateEventArgs> AddRequested;
        public event EventHandler<TemplateEventArgs> CreateRequested;
        public event EventHandler<TemplateEventArgs> TemplateSelected;
        public event EventHandler<TemplateEventArgs> RemoveRequested;
        public event EventHandler<TemplateEventArgs> SetDefaultRequested;

        #endregion


        #region Construct / Dispose
        
        ///<summary>
        /// Create a new TemplateViewForm object.
        ///</summary>
        public TemplateViewForm()
        {
            this.m_gboxDataBase   = new GroupBox();
            this.m_lstDataBase = new ListView();
            this.m_btnSetDef = new Button();
            this.m_btnAdd = new Button();
            this.m_btnCreate = new Button();
            this.m_btnRemove = new Button();
            this.m_gboxTemplate = new GroupBox();
            this.m_lstTemplate = new ListView();
            this.m_btnClose = new Button();
            // Layout is suspended while the controls are sized and nested, so the positions below
            // are applied in one pass when ResumeLayout runs at the end.
            this.m_gboxDataBase.SuspendLayout();
            this.m_gboxTemplate.SuspendLayout();
            this.SuspendLayout();
            // 
            // m_gboxDataBase
            // 
            this.m_gboxDataBase.Controls.Add(this.m_lstDataBase);
            this.m_gboxDataBase.Controls.Add(this.m_btnSetDef);
            this.m_gboxDataBase.Controls.Add(this.m_btnAdd);
            this.m_gboxDataBase.Controls.Add(this.m_btnCreate);
            this.m_gboxDataBase.Controls.Add(this.m_btnRemove);
            this.m_gboxDataBase.FlatStyle = FlatStyle.Flat;
            this.m_gboxDataBase.Location = new System.Drawing.Point(2, 2);
            this.m_gboxDataBase.Name = "gpDataBase";
            this.m_gboxDataBase.Size = new System.Drawing.Size(445, 200);
            this.m_gboxDataBase.TabIndex = 0;
            this.m_gboxDataBase.TabStop = false;
            this.m_gboxDataBase.Text = RbcsRes.DataBaseGroupTitle;
            // 
            // m_lstDataBase
            // 
            this.m_lstDataBase.BorderStyle = BorderStyle.FixedSingle;
            this.m_lstDataBase.Location = new System.Drawing.Point(6, 15);
            this.m_lstDataBase.Name = "lstDataBase";
            this.m_lstDataBase.Size = new System.Drawing.Size(432, 150);
            this.m_lstDataBase.TabIndex = 8;
            this.m_lstDataBase.UseCompatibleStateImageBehavior = false;
            // Clicking any header only flips the sort order; the clicked column index is not used.
            this.m_lstDataBase.ColumnClick += new ColumnClickEventHandler(m_lstDataBase_ColumnClick);
            // A row click asks the subscriber for that row's templates through TemplateSelected.
            this.m_lstDataBase.Click += new EventHandler(m_lstDataBase_Click);
            // 
            // m_btnSetDef
            // 
            this.m_btnSetDef.FlatStyle = FlatStyle.Flat;
            this.m_btnSetDef.Location = new System.Drawing.Point(345, 169);
            this.m_btnSetDef.Name = "btnSetDef";
            this.m_btnSetDef.Size = new System.Drawing.Size(94, 25);
            this.m_btnSetDef.TabIndex = 7;
            this.m_btnSetDef.Text = RbcsRes.ButtonSetDefault;
            this.m_btnSetDef.UseVisualStyleBackColor = true;
            this.m_btnSetDef.Click += new EventHandler(m_btnSetDef_Click);
            // 
            // m_btnAdd
            // 
            this.m_btnAdd.FlatStyle = FlatStyle.Flat;
            this.m_btnAdd.Location = new System.Drawing.Point(6, 169);
            this.m_btnAdd.Name = "btnAdd";
            this.m_btnAdd.Size = new System.Drawing.Size(94, 25);
            this.m_btnAdd.TabIndex = 6;
            this.m_btnAdd.Text = RbcsRes.ButtonAdd;
            this.m_btnAdd.UseVisualStyleBackColor = true;
            this.m_btnAdd.Click += new EventHandler(m_btnAdd_Click);
            // 
            // m_btnCreate
            // 
            this.m_btnCreate.FlatStyle = FlatStyle.Flat;
            this.m_btnCreate.Location = new System.Drawing.Point(119, 169);
            this.m_btnCreate.Name = "btnCreate";
            this.m_btnCreate.Size = new System.Drawing.Size(94, 25);
            this.m_btnCreate.TabIndex = 5;
            this.m_btnCreate.Text = RbcsRes.ButtonCreate;
            this.m_btnCreate.UseVisualStyleBackColor = true;
            this.m_btnCreate.Click += new EventHandler(m_btnCreate_Click);
            // 
            // m_btnRemove
            // 
            this.m_btnRemove.FlatStyle = FlatStyle.Flat;
            this.m_btnRemove.Location = new System.Drawing.Point(232, 169);
            this.m_btnRemove.Name = "btnRemove";
            this.m_btnRemove.Size = new System.Drawing.Size(94, 25);
            this.m_btnRemove.TabIndex = 4;
            this.m_btnRemove.Text = RbcsRes.ButtonRemove;
            this.m_btnRemove.UseVisualStyleBackColor = true;
            this.m_btnRemove.Click += new EventHandler(m_btnRemove_Click);
            // 
            // m_gboxTemplate
            // 
            this.m_gboxTemplate.Controls.Add(this.m_lstTemplate);
            this.m_gboxTemplate.FlatStyle = FlatStyle.Flat;
            this.m_gboxTemplate.Location = new System.Drawing.Point(2, 205);
            this.m_gboxTemplate.Name = "gpTemplates";
            this.m_gboxTemplate.Size = new System.Drawing.Size(445, 220);
            this.m_gboxTemplate.TabIndex = 1;
            this.m_gboxTemplate.TabStop = false;
            this.m_gboxTemplate.Text = RbcsRes.TemplateGroupTitle;
            // 
            // m_lstTemplate
            // 
            this.m_lstTemplate.BorderStyle = BorderStyle.FixedSingle;
            this.m_lstTemplate.Location = new System.Drawing.Point(6, 15);
            this.m_lstTemplate.Name = "lstTemplate";
            this.m_lstTemplate.Size = new System.Drawing.Size(432, 200);
            this.m_lstTemplate.TabIndex = 9;
            this.m_lstTemplate.UseCompatibleStateImageBehavior = false;
            this.m_lstTemplate.ColumnClick += new ColumnClickEventHandler(m_lstTemplate_ColumnClick);
            // 
            // m_btnClose
            // 
            this.m_btnClose.FlatStyle = FlatStyle.Flat;
            this.m_btnClose.Location = new System.Drawing.Point(327, 431);
            this.m_btnClose.Name = "btnClose";
            this.m_btnClose.Size = new System.Drawing.Size(120, 25);
            this.m_btnClose.TabIndex = 3;
            this.m_btnClose.Text = RbcsRes.ButtonClose;
            this.m_btnClose.UseVisualStyleBackColor = true;
            this.m_btnClose.Click += new EventHandler(m_btnClose_Click);
            // 
            // TemplateViewForm
            // 
            this.AutoScaleDimensions = new System.Drawing.SizeF(6F, 13F);
            this.AutoScaleMode = AutoScaleMode.Font;
            // Fits the three stacked controls: the database box spans 2 to 202, the template box
            // 205 to 425, and the Close button 431 to 456 in height.
            this.ClientSize = new System.Drawing.Size(449, 461);
            this.Controls.Add(this.m_btnClose);
            this.Controls.Add(this.m_gboxTemplate);
            this.Controls.Add(this.m_gboxDataBase);
            this.FormBorderStyle = FormBorderStyle.FixedSingle;
            this.Icon = RbcsRes.SolradexIcon;
            this.Name = "frmTmplView";
            this.MaximizeBox = false;
            this.MinimizeBox = false;
            this.ShowInTaskbar = false;
            this.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen;
            this.Text = RbcsRes.TemplateViewFormTitle;
            // Columns and initial data are set up on Load rather than in the constructor, so
            // subscribers attached between construction and Show receive DataRequested.
            this.Load += new System.EventHandler(m_frmTmplView_InitForm);
            // Passing false resumes layout without forcing an immediate layout pass.
            this.m_gboxDataBase.ResumeLayout(false);
            this.m_gboxTemplate.ResumeLayout(false);
            this.ResumeLayout(false);

        }

        ///<summary>
        ///<para>Releases all of resources.</para>
        ///</summary>
        ///
        protected override void Dispose(bool b)
        {
            // Only the owned container is released, and only when called with b true; base.Dispose
            // then releases the child controls.
            if (b && m_container != null)
            {
                m_container.Dispose();
            }

            base.Dispose(b);
        }

        #endregion

        void m_btnClose_Click(object sender, EventArgs e)
        {
            Close();
        }

        void m_frmTmplView_InitForm(object sender,EventArgs e)
        {
            // Details view is needed for the column headers added below to be shown.
            m_lstDataBase.View = View.Details;
            // Each of the three columns gets a third of the list's width at load time; with the
            // designed width of 432 and no font scaling, that is 144 pixels each.
            m_lstDataBase.Columns.Add(RbcsRes.LabelDataBase , m_lstDataBase.Width / 3, HorizontalAlignment.Left);
            m_lstDataBase.Columns.Add(RbcsRes.LabelName , m_lstDataBase.Width / 3, HorizontalAlignment.Left);
            m_lstDataBase.Columns.Add(RbcsRes.LabelDescription , m_lstDataBase.Width / 3, HorizontalAlignment.Left);
            m_lstDataBase.FullRowSelect = true;

            m_lstTemplate.View = View.Details;
            // The template list splits its width into four columns, giving 108 pixels each at the
            // designed width of 432.
            m_lstTemplate.Columns.Add(RbcsRes.LabelName , m_lstTemplate.Width / 4, HorizontalAlignment.Left);
            m_lstTemplate.Columns.Add(RbcsRes.LabelN , m_lstTemplate.Width / 4, HorizontalAlignment.Left);
            m_lstTemplate.Columns.Add(RbcsRes.LabelQ , m_lstTemplate.Width / 4, HorizontalAlignment.Left);
            m_lstTemplate.Columns.Add(RbcsRes.LabelM , m_lstTemplate.Width / 4, HorizontalAlignment.Left);
            m_lstTemplate.FullRowSelect = true;

            // Built with no arguments, so the DataRequested subscriber supplies all the data that
            // SetListTemplate then reads.
            TemplateEventArgs e1 = new TemplateEventArgs();
            DataRequested(sender,e1);

            SetListTemplate(e1);
        }

        void m_btnAdd_Click(object sender,EventArgs e)
        {
            // The temporary ListView is never shown; it only carries names to the subscriber, one
            // item per database row, with item text taken from the second column (the name).
            ListView lstDataBase = new ListView();

            foreach (ListViewItem item in m_lstDataBase.Items)
            {
                lstDataBase.Items.Add(item.SubItems[1].Text);
            }

            // The flag is false here and true in the Create handler; apart from that and the event
            // raised, Add and Create build identical arguments from every row, not just the
            // selected ones.
            TemplateEventArgs e1 = new TemplateEventArgs(lstDataBase,false);
            AddRequested(sender,e1);
            SetListTemplate(e1);
        }

        void m_btnCreate_Click(object sender,EventArgs e)
        {
            ListView lstDataBase = new ListView();

            foreach (ListViewItem item in m_lstDataBase.Items)
            {
                lstDataBase.Items.Add(item.SubItems[1].Text);
            }

            TemplateEventArgs e1 = new TemplateEventArgs(lstDataBase,true);
            CreateRequested(sender,e1);
            SetListTemplate(e1);
        }

        void m_lstDataBase_Click(object sender,EventArgs e)
        {
            // Uses the first selected row's second column, the name, as the key for the
            // subscriber; with multiple rows selected, only the lowest selected index is sent.
            TemplateEventArgs e1 = new TemplateEventArgs(m_lstDataBase.Items[m_lstDataBase.SelectedIndices[0]].SubItems[1].Text);
            TemplateSelected(sender,e1);
            // When the subscriber declines, the template list is emptied so it never shows
            // templates from an earlier selection.
            if (e1.GetHandled())
            {
                m_lstTemplate.Items.Clear();
                // Rows are copied column by column into new items, because an item already owned
                // by one ListView cannot be added to another; four columns are read from each
                // source row.
                foreach (ListViewItem item in e1.GetOtherListView().Items)
                {
                    ListViewItem original = new ListViewItem();
                    original.SubItems[0].Text = item.SubItems[0].Text;
                    original.SubItems.Add(item.SubItems[1].Text);
                    original.SubItems.Add(item.SubItems[2].Text);
                    original.SubItems.Add(item.SubItems[3].Text);
                    m_lstTemplate.Items.Add(original);
                    original = null;
                }
            }
            else
            {
                // Clearing also covers the case where the selected row has no templates.
                m_lstTemplate.Items.Clear();
            }
        }

        void m_lstDataBase_ColumnClick(object sender,ColumnClickEventArgs e)
        {
            // Any state other than Ascending, including the initial None, becomes Ascending, so
            // the first header click sorts ascending and later clicks alternate; ListView sorting
            // orders rows by their first column text.
            if(m_lstDataBase.Sorting == SortOrder.Ascending)
                m_lstDataBase.Sorting = SortOrder.Descending;
            else
                m_lstDataBase.Sorting = SortOrder.Ascending;
        }

        void m_lstTemplate_ColumnClick(object sender,ColumnClickEventArgs e)
        {
            if(m_lstTemplate.Sorting == SortOrder.Ascending)
                m_lstTemplate.Sorting = SortOrder.Descending;
            else
                m_lstTemplate.Sorting = SortOrder.Ascending;
        }
        void m_btnRemove_Click(object sender,EventArgs e)
        {
            ListView lstDataBase = new ListView();

            // Unlike Add and Create, Remove sends only the selected rows' names; with nothing
            // selected, the subscriber receives an empty list.
            foreach (ListViewItem item in m_lstDataBase.SelectedItems)
            {
                lstDataBase.Items.Add(item.SubItems[1].Text);
            }

            TemplateEventArgs e1 = new TemplateEventArgs(lstDataBase,false);
            RemoveRequested(sender,e1);
            SetListTemplate(e1);
        }

        void m_btnSetDef_Click(object sender,EventArgs e)
        {
            ListView lstDataBase = new ListView();

            // Set Default also sends only the selected names, with the flag false, like Remove.
            foreach (ListViewItem item in m_lstDataBase.SelectedItems)
            {
                lstDataBase.Items.Add(item.SubItems[1].Text);
            }

            TemplateEventArgs e1 = new TemplateEventArgs(lstDataBase,false);
            SetDefaultRequested(sender,e1);
            SetListTemplate(e1);
        }

        /// <summary>
        /// Shared by load and every button: after a subscriber has handled e1, both lists are
        /// rebuilt from its two list views, and it can also name a row to reselect.
        /// </summary>
        void SetListTemplate(TemplateEventArgs e1)
        {
            // If the subscriber did not mark e1 handled, both lists are left exactly as they were.
            if (e1.GetHandled())
            {
                // The database list is fully replaced rather than merged, so any rows the
                // subscriber leaves out disappear.
                m_lstDataBase.Items.Clear();
                foreach (ListViewItem item in e1.GetListView().Items)
                {
                    // A fresh ListViewItem starts with one subitem, the item's own text, so
                    // setting SubItems[0] sets column one and the two Adds fill columns two and
                    // three; only three columns are read from each source row.
                    ListViewItem original = new ListViewItem();
                    original.SubItems[0].Text = item.SubItems[0].Text;
                    original.SubItems.Add(item.SubItems[1].Text);
                    original.SubItems.Add(item.SubItems[2].Text);

                    m_lstDataBase.Items.Add(original);
                    original = null;
                }
                // Focus is given first so that the selection made next is shown as active.
                m_lstDataBase.Focus();

                // A non-empty name asks for a row to be reselected: any existing selection is
                // cleared and the first matching row found by FindItemWithText is selected, for
                // example the entry just added.
                if (e1.GetName() != "")
                {
                    ListViewItem listViewItem = m_lstDataBase.FindItemWithText(e1.GetName());
                    m_lstDataBase.SelectedItems.Clear();
                    listViewItem.Selected = true;
                }

                // The template list is rebuilt from the second list view in e1, reading four
                // columns per row to match the Name, N, Q and M headers.
                m_lstTemplate.Items.Clear();
                foreach (ListViewItem item in e1.GetOtherListView().Items)
                {
                    ListViewItem original = new ListViewItem();
                    original.SubItems[0].Text = item.SubItems[0].Text;
                    original.SubItems.Add(item.SubItems[1].Text);
                    original.SubItems.Add(item.SubItems[2].Text);
                    original.SubItems.Add(item.SubItems[3].Text);
                    m_lstTemplate.Items.Add(original);
                    original = null;
                }
            }
        }
    }
}
