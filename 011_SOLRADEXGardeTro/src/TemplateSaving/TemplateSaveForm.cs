/*
 * Collects a template's name, number, quantity and mark in four text boxes. OK packs them into
 * event arguments and raises Saved, and the form closes with an OK result only if the handler sets
 * ShouldClose. Cancel closes it through its Cancel dialog result.
 */
using System;
using System.Windows.Forms;
using System.ComponentModel;
using System.Drawing;
using TemplateSaveEvents;
using SOLRADEX.GardeTro.Resources.Strings;


namespace TemplateSaving
{
    ///<summary>
    ///<para>Asks for the name, number, quantity and mark of a new template of a connection's
    ///parameters. OK raises Saved; the form closes only when the handler reports that the
    ///template was saved.</para>
    ///</summary>
    internal class TemplateSaveForm : Form
    {
        #region Private Fields

        IContainer m_container;

        Label m_lblName;
        Label m_lblNumber;
        Label m_lblQuantity;
        Label m_lblMark;
        TextBox m_txtName;
        TextBox m_txtNumber;
        TextBox m_txtQuantity;
        TextBox m_txtMark;
        Button m_btnOk;
        Button m_btnCancel;

        /// <summary>
        /// The handler reads the typed values and sets ShouldClose after a successful save.
        /// </summary>
        public event EventHandler<TemplateSaveEventArgs> Saved;

        #endregion

        public TemplateSaveForm()
        {
            InitializeComponent();
        }

        protected override void Dispose(bool disposing)
        {
            if (disposing && m_container != null)
            {
                m_container.Dispose();
            }
            base.Dispose(disposing);
        }

        /// <summary>
        /// Rows are laid out 28 pixels apart, so the quantity row (index 2) has its label at y 71
        /// and its box at y 68.
        /// </summary>
        void InitializeComponent()
        {
            m_container = new Container();
            m_lblName = new Label();
            m_lblNumber = new Label();
            m_lblQuantity = new Label();
            m_lblMark = new Label();
            m_txtName = new TextBox();
            m_txtNumber = new TextBox();
            m_txtQuantity = new TextBox();
            m_txtMark = new TextBox();
            m_btnOk = new Button();
            m_btnCancel = new Button();
            SuspendLayout();

            Label[] labels = { m_lblName, m_lblNumber, m_lblQuantity, m_lblMark };
            TextBox[] boxes = { m_txtName, m_txtNumber, m_txtQuantity, m_txtMark };
            string[] captions = { RbcsRes.LabelName, RbcsRes.LabelN, RbcsRes.LabelQ, RbcsRes.LabelM };
            for (int i = 0; i < labels.Length; i++)
            {
                labels[i].Text = captions[i];
                labels[i].Location = new Point(12, 15 + i * 28);
                labels[i].Size = new Size(80, 20);
                boxes[i].Location = new Point(96, 12 + i * 28);
                boxes[i].Size = new Size(200, 20);
                boxes[i].Name = "m_txt" + i;
                Controls.Add(labels[i]);
                Controls.Add(boxes[i]);
            }

            m_btnOk.Text = RbcsRes.ButtonOk;
            m_btnOk.Location = new Point(140, 128);
            m_btnOk.Size = new Size(75, 23);
            m_btnOk.Click += new EventHandler(m_btnOk_Click);

            m_btnCancel.Text = RbcsRes.ButtonClose;
            m_btnCancel.Location = new Point(221, 128);
            m_btnCancel.Size = new Size(75, 23);
            m_btnCancel.DialogResult = DialogResult.Cancel;

            Controls.Add(m_btnOk);
            Controls.Add(m_btnCancel);
            AcceptButton = m_btnOk;
            CancelButton = m_btnCancel;
            ClientSize = new Size(308, 163);
            FormBorderStyle = FormBorderStyle.FixedDialog;
            MaximizeBox = false;
            MinimizeBox = false;
            ShowInTaskbar = false;
            StartPosition = FormStartPosition.CenterParent;
            Name = "TemplateSaveForm";
            Text = RbcsRes.TemplateSaveFormTitle;
            ResumeLayout(false);
            PerformLayout();
        }

        void m_btnOk_Click(object sender, EventArgs e)
        {
            TemplateSaveEventArgs e1 = new TemplateSaveEventArgs(m_txtName.Text, m_txtNumber.Text, m_txtQuantity.Text, m_txtMark.Text);
            Saved(this, e1);
            // If ShouldClose is left false, the form stays open with the typed values kept.
            if (e1.GetShouldClose())
            {
                DialogResult = DialogResult.OK;
                Close();
            }
        }
    }
}
