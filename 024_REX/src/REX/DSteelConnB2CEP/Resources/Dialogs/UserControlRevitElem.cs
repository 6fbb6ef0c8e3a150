using System.ComponentModel;
using System.Drawing;
using System.Windows.Forms;
using Autodesk.REX.Controls.CREXEditbox;
using REX.Common;
using ExtensionAccessor;

namespace REX.DSteelConnB2CEP.Resources.Dialogs
{
    /// <summary>
    /// Shows, read only, the family, type and material of a joined member picked in the host:
    /// the column (MAIN) or the beam (SECOND) of the end-plate joint.
    /// </summary>
    public class UserControlRevitElem : REXExtensionControl
    {
        public enum ElemType { MAIN, SECOND };

        private IContainer components;
        private Label familyLabel;
        private Label typeLabel;
        private Label materialLabel;
        private EditBox familyEdit;
        private EditBox typeEdit;
        private EditBox materialEdit;
        private ElemType elemType;

        public UserControlRevitElem(REXExtension Ext, ElemType elemType)
            : base(Ext)
        {
            this.elemType = elemType;
            this.InitializeComponent();
        }

        protected override void Dispose(bool disposing)
        {
            if (disposing && components != null)
            {
                components.Dispose();
            }
            base.Dispose(disposing);
        }

        private void InitializeComponent()
        {
            this.components = new System.ComponentModel.Container();
            this.familyLabel = new System.Windows.Forms.Label();
            this.typeLabel = new System.Windows.Forms.Label();
            this.materialLabel = new System.Windows.Forms.Label();
            this.familyEdit = new Autodesk.REX.Controls.CREXEditbox.EditBox();
            this.typeEdit = new Autodesk.REX.Controls.CREXEditbox.EditBox();
            this.materialEdit = new Autodesk.REX.Controls.CREXEditbox.EditBox();
            this.SuspendLayout();

            Label[] labels = { this.familyLabel, this.typeLabel, this.materialLabel };
            EditBox[] edits = { this.familyEdit, this.typeEdit, this.materialEdit };
            string[] names = { "family", "type", "material" };
            string[] captions = { "Family", "Type", "Material" };
            for (int i = 0; i < labels.Length; i++)
            {
                labels[i].Name = names[i] + "Label";
                labels[i].Text = captions[i];
                labels[i].Location = new System.Drawing.Point(3, 6 + i * 26);
                labels[i].Size = new System.Drawing.Size(70, 20);
                edits[i].Name = names[i] + "Edit";
                edits[i].DataType = Autodesk.REX.Controls.CREXEditbox.EditBox.EControlType.EDT_String;
                edits[i].ReadOnly = true;
                edits[i].BackColor = System.Drawing.SystemColors.Window;
                edits[i].Location = new System.Drawing.Point(76, 3 + i * 26);
                edits[i].Size = new System.Drawing.Size(150, 20);
                this.Controls.Add(labels[i]);
                this.Controls.Add(edits[i]);
            }

            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.Name = "UserControlRevitElem";
            this.Size = new System.Drawing.Size(230, 82);
            this.ResumeLayout(false);
            this.PerformLayout();
        }

        public void SetLayout()
        {
        }

        /// <summary>
        /// Fills the boxes from the joint data: the column for MAIN, the beam's section for
        /// SECOND. A member with no material name shows "default".
        /// </summary>
        public void SetDialog()
        {
            Data data = ((SteelConnectionExtension)this.ThisExtension).ThisData;
            var section = this.elemType == ElemType.MAIN ? data.Column : data.Beam.Section;
            this.familyEdit.Text = section.familyName;
            this.typeEdit.Text = section.name;
            this.materialEdit.Text = section.materialName.Length > 0 ? section.materialName : "default";
        }

        /// <summary>
        /// The detailing host shows the same members as the BIM host.
        /// </summary>
        public void SetDialog_SOLRADEX()
        {
            this.SetDialog();
        }

        /// <summary>
        /// The boxes are read only, so nothing goes back into the data.
        /// </summary>
        public void SetData()
        {
        }
    }
}
