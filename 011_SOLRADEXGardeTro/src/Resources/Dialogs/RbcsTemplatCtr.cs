/*
 * A Windows Forms user control that groups a template combo box with save-as-template and database
 * buttons. The constructor registers the instance in GardeTro.RbcsTemplate before building its
 * controls. InitTemplate then hands either one structure or a collection of structures, together
 * with the two buttons and the combo, to a new TemplateController.
 */
namespace SOLRADEX.GardeTro.Resources.Dialogs
{
    using System.ComponentModel;
    using System.Drawing;
    using System.Windows.Forms;
    using SOLRADEX.GardeTro.Resources.Strings;
    using TemplateManager;

    public class RbcsTemplatCtr : UserControl
    {
        private IContainer components;
        private Label lblTmpl;
        public ComboBox cmbTmpl;
        public Button btnDB;
        public Button btnSaveAsTmpl;
        private GroupBox gpTemplate;
        private TemplateController templateController;
        private RbcsStructure structure;
        private RbcsCollection<RbcsStructure> structures;

        /// <summary>
        /// Assigned before InitializeComponent, so code that reads GardeTro.RbcsTemplate during
        /// construction sees null child controls. Each new instance replaces the previous one.
        /// </summary>
        public RbcsTemplatCtr()
        {
            GardeTro.RbcsTemplate = this;
            this.InitializeComponent();
        }

        protected override void Dispose(bool disposing)
        {
            if (disposing && (this.components != null))
            {
                this.components.Dispose();
            }
            base.Dispose(disposing);
        }

        /// <summary>
        /// Button captions come from RbcsRes after ApplyResources, so those strings override any
        /// text in the resources.
        /// </summary>
        private void InitializeComponent()
        {
            ComponentResourceManager resources = new ComponentResourceManager(typeof(RbcsTemplatCtr));
            this.lblTmpl = new Label();
            this.cmbTmpl = new ComboBox();
            this.btnDB = new Button();
            this.btnSaveAsTmpl = new Button();
            this.gpTemplate = new GroupBox();
            this.gpTemplate.SuspendLayout();
            base.SuspendLayout();
            resources.ApplyResources(this.lblTmpl, "lblTmpl");
            this.lblTmpl.Name = "lblTmpl";
            this.cmbTmpl.BackColor = SystemColors.Window;
            this.cmbTmpl.DropDownStyle = ComboBoxStyle.DropDownList;
            resources.ApplyResources(this.cmbTmpl, "cmbTmpl");
            this.cmbTmpl.FormattingEnabled = true;
            this.cmbTmpl.Name = "cmbTmpl";
            resources.ApplyResources(this.btnDB, "btnDB");
            this.btnDB.Name = "btnDB";
            this.btnDB.Text = RbcsRes.ButtonDb;
            this.btnDB.UseVisualStyleBackColor = true;
            resources.ApplyResources(this.btnSaveAsTmpl, "btnSaveAsTmpl");
            this.btnSaveAsTmpl.Name = "btnSaveAsTmpl";
            this.btnSaveAsTmpl.Text = RbcsRes.ButtonSaveAsTemplate;
            this.btnSaveAsTmpl.UseVisualStyleBackColor = true;
            this.gpTemplate.Controls.Add(this.lblTmpl);
            this.gpTemplate.Controls.Add(this.cmbTmpl);
            this.gpTemplate.Controls.Add(this.btnSaveAsTmpl);
            this.gpTemplate.Controls.Add(this.btnDB);
            resources.ApplyResources(this.gpTemplate, "gpTemplate");
            this.gpTemplate.Name = "gpTemplate";
            this.gpTemplate.TabStop = false;
            resources.ApplyResources(this, "$this");
            base.AutoScaleMode = AutoScaleMode.Font;
            base.Controls.Add(this.gpTemplate);
            base.Name = "RbcsTemplatCtr";
            this.gpTemplate.ResumeLayout(false);
            this.gpTemplate.PerformLayout();
            base.ResumeLayout(false);
        }

        /// <summary>
        /// Each call replaces templateController. The controller receives a ref to this control's
        /// structure field, not to the caller's variable.
        /// </summary>
        public void InitTemplate(ref RbcsStructure strCnn)
        {
            this.structure = strCnn;
            this.templateController = new TemplateController(ref this.structure, this.btnSaveAsTmpl, this.btnDB, this.cmbTmpl);
        }

        /// <summary>
        /// The collection overload works the same way but stores the collection in structures and
        /// passes that field by ref.
        /// </summary>
        public void InitTemplate(ref RbcsCollection<RbcsStructure> strCnn)
        {
            this.structures = strCnn;
            this.templateController = new TemplateController(ref this.structures, this.btnSaveAsTmpl, this.btnDB, this.cmbTmpl);
        }
    }
}
