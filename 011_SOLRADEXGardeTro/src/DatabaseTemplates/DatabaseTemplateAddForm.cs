/*
 * Lays out two sets of controls in the same area, the name and description boxes and the file
 * list, and Load shows only one set. Both events are raised with no null check, so each needs a
 * handler attached before the form is shown. OK builds a one-item list either from the typed text
 * or from the selected file row.
 */
using System;
using System.Windows.Forms;
using System.ComponentModel;
using System.Drawing;
using DatabaseListEvents;
using SOLRADEX.GardeTro.Resources.Strings;


namespace DatabaseTemplates
{
    ///<summary>
    ///<para>Adds a template database to a connection's list. On load it raises DataRequested:
    ///the handler says whether a new database is to be named (name fixed: the user types a name
    ///and a description) or an existing one chosen (the handler lists the template files found).
    ///OK raises Confirmed with the database as the first item of the list; the form closes when
    ///the handler reports it registered.</para>
    ///</summary>
    internal class DatabaseTemplateAddForm : Form
    {
        #region Private Fields

        IContainer m_container;

        /// <summary>
        /// Set from the DataRequested answer during Load and read again by OK to decide where the
        /// database item comes from.
        /// </summary>
        bool m_nameFixed;
        Label m_lblName;
        Label m_lblDiscription;
        TextBox m_txtName;
        TextBox m_txtDiscription;
        ListView m_lstFiles;
        Button m_btnOk;
        Button m_btnCancel;

        public event EventHandler<DatabaseListEventArgs> DataRequested;
        public event EventHandler<DatabaseListEventArgs> Confirmed;

        #endregion

        public DatabaseTemplateAddForm()
        {
            InitializeComponent();
        }

        protected override void Dispose(bool disposing)
        {
            if (disposing && m_container != null)
            {
                // The container is disposed only on explicit disposal, not when called from a
                // finalizer.
                m_container.Dispose();
            }
            base.Dispose(disposing);
        }

        void InitializeComponent()
        {
            m_container = new Container();
            m_lblName = new Label();
            m_lblDiscription = new Label();
            m_txtName = new TextBox();
            m_txtDiscription = new TextBox();
            m_lstFiles = new ListView();
            m_btnOk = new Button();
            m_btnCancel = new Button();
            SuspendLayout();

            m_lblName.Text = RbcsRes.LabelName;
            m_lblName.Location = new Point(12, 15);
            m_lblName.Size = new Size(80, 20);
            m_txtName.Location = new Point(96, 12);
            m_txtName.Size = new Size(300, 20);
            m_lblDiscription.Text = RbcsRes.LabelDescription;
            m_lblDiscription.Location = new Point(12, 43);
            m_lblDiscription.Size = new Size(80, 20);
            m_txtDiscription.Location = new Point(96, 40);
            m_txtDiscription.Size = new Size(300, 20);

            // File, name and description of each database found; one is chosen.
            m_lstFiles.Location = new Point(12, 12);
            m_lstFiles.Size = new Size(384, 150);
            m_lstFiles.View = View.Details;
            m_lstFiles.FullRowSelect = true;
            m_lstFiles.MultiSelect = false;
            m_lstFiles.HideSelection = false;
            m_lstFiles.Columns.Add(RbcsRes.LabelDataBase, 128, HorizontalAlignment.Left);
            m_lstFiles.Columns.Add(RbcsRes.LabelName, 128, HorizontalAlignment.Left);
            m_lstFiles.Columns.Add(RbcsRes.LabelDescription, 124, HorizontalAlignment.Left);

            m_btnOk.Text = RbcsRes.ButtonOk;
            m_btnOk.Location = new Point(240, 172);
            m_btnOk.Size = new Size(75, 23);
            m_btnOk.Click += new EventHandler(m_btnOk_Click);

            m_btnCancel.Text = RbcsRes.ButtonClose;
            m_btnCancel.Location = new Point(321, 172);
            m_btnCancel.Size = new Size(75, 23);
            m_btnCancel.DialogResult = DialogResult.Cancel;

            Controls.Add(m_lblName);
            Controls.Add(m_txtName);
            Controls.Add(m_lblDiscription);
            Controls.Add(m_txtDiscription);
            Controls.Add(m_lstFiles);
            Controls.Add(m_btnOk);
            Controls.Add(m_btnCancel);
            AcceptButton = m_btnOk;
            CancelButton = m_btnCancel;
            ClientSize = new Size(408, 207);
            FormBorderStyle = FormBorderStyle.FixedDialog;
            MaximizeBox = false;
            MinimizeBox = false;
            ShowInTaskbar = false;
            StartPosition = FormStartPosition.CenterParent;
            Name = "DatabaseTemplateAddForm";
            Text = RbcsRes.TemplateAddDbFormTitle;
            Load += new EventHandler(DatabaseTemplateAddForm_Load);
            ResumeLayout(false);
            PerformLayout();
        }

        void DatabaseTemplateAddForm_Load(object sender, EventArgs e)
        {
            DatabaseListEventArgs e1 = new DatabaseListEventArgs();
            // A new args object carries the defaults: name not fixed, not loaded, an empty list.
            DataRequested(this, e1);
            m_nameFixed = e1.GetNameFixed();

            // Naming a new database shows the two boxes; choosing one shows the list of files.
            m_lblName.Visible = m_nameFixed;
            m_txtName.Visible = m_nameFixed;
            m_lblDiscription.Visible = m_nameFixed;
            m_txtDiscription.Visible = m_nameFixed;
            m_lstFiles.Visible = !m_nameFixed;

            // Clearing first means that a repeated Load does not add the rows twice.
            m_lstFiles.Items.Clear();
            // Rows are copied only when the handler marks them as loaded; otherwise the list stays
            // empty.
            if (!m_nameFixed && e1.GetLoaded())
            {
                // Rows are rebuilt, because a ListViewItem can belong to only one ListView.
                foreach (ListViewItem item in e1.GetItems().Items)
                {
                    // The first subitem becomes the row text and each further column is added as
                    // text, so only strings are copied.
                    ListViewItem row = new ListViewItem(item.SubItems[0].Text);
                    for (int i = 1; i < item.SubItems.Count; i++)
                    {
                        row.SubItems.Add(item.SubItems[i].Text);
                    }
                    m_lstFiles.Items.Add(row);
                }
            }
        }

        void m_btnOk_Click(object sender, EventArgs e)
        {
            // A fresh list that holds just the one chosen item is sent to the handler.
            ListView lstDataBase = new ListView();
            ListViewItem chosen = new ListViewItem();
            if (m_nameFixed)
            {
                // A new ListViewItem already has one subitem, so index 0 can be set without adding
                // it first.
                chosen.SubItems[0].Text = m_txtName.Text;
                chosen.SubItems.Add(m_txtDiscription.Text);
            }
            else
            {
                if (m_lstFiles.SelectedItems.Count == 0)
                {
                    // With nothing selected, OK does nothing and the form stays open.
                    return;
                }
                ListViewItem file = m_lstFiles.SelectedItems[0];
                // The name comes from the second column and the description from the third. For
                // example, the row "a.xml", "Main", "Store" gives the item "Main" with "Store"; a
                // row of only two columns gives an empty description.
                chosen.SubItems[0].Text = file.SubItems[1].Text;
                chosen.SubItems.Add(file.SubItems.Count > 2 ? file.SubItems[2].Text : "");
            }
            lstDataBase.Items.Add(chosen);

            DatabaseListEventArgs e1 = new DatabaseListEventArgs(lstDataBase, m_nameFixed);
            Confirmed(this, e1);
            // If the handler does not report that the database was registered, the form stays open
            // so the user can choose again.
            if (e1.GetLoaded())
            {
                DialogResult = DialogResult.OK;
                Close();
            }
        }
    }
}
