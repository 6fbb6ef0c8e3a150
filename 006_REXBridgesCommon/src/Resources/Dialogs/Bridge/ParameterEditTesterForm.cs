/*
 * Hosts edit controls for one IBParameter in a test dialog. The form's layout comes from its
 * resources. Assigning BParameter rebuilds the second panel with two BEditBoxParameterControl
 * instances, both built from the form's Extension and the same parameter.
 */
using System.ComponentModel;
using System.Drawing;
using System.Windows.Forms;
using REX.Bridges.Common.Bridge;
using REX.Bridges.Common.Extension;
using REX.Bridges.Common.Utilities;

namespace REX.Bridges.Common.Resources.Dialogs.Bridge
{
    /// <summary>
    /// Test window showing edit controls for an <see cref="IBParameter"/>.
    /// </summary>
    public class ParameterEditTesterForm : BExtensionForm
    {
        #region Instances

        private System.ComponentModel.IContainer components;
        private System.Windows.Forms.Panel panel1;
        private System.Windows.Forms.Panel panel2;
        private IBParameter bParameter;
        #endregion

        public ParameterEditTesterForm() : base() { InitializeComponent(); }
        public ParameterEditTesterForm(BExtension Ext)
            : base(Ext)
        {
            InitializeComponent();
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
            System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(ParameterEditTesterForm));
            this.panel1 = new System.Windows.Forms.Panel();
            this.panel2 = new System.Windows.Forms.Panel();
            this.SuspendLayout();
            // 
            // panel1
            // 
            resources.ApplyResources(this.panel1, "panel1");
            this.panel1.Name = "panel1";
            // 
            // panel2
            // 
            resources.ApplyResources(this.panel2, "panel2");
            this.panel2.Name = "panel2";
            // 
            // ParameterEditTesterForm
            // 
            resources.ApplyResources(this, "$this");
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.Controls.Add(this.panel2);
            this.Controls.Add(this.panel1);
            this.Name = "ParameterEditTesterForm";
            this.ResumeLayout(false);
        }

        #region Properties
        /// <summary>
        /// Gets or sets <see cref="IBParameter"/>.
        /// </summary>
        public IBParameter BParameter
        {
            get { return bParameter; }
            // The panel is cleared only when a parameter was already set, so the first assignment
            // adds to an empty panel. Each later assignment replaces both edit controls. Both new
            // controls receive the same parameter and are docked differently, one at the top and
            // one filling the rest.
            set
            {
                if (bParameter != null)
                { // container already contains controls --> Clear
                    panel2.Controls.Clear();
                }
                bParameter = value;
                var edit1 = new BEditBoxParameterControl(Extension, bParameter);
                panel2.Controls.Add(edit1);
                edit1.Dock = DockStyle.Top;
                var edit2 = new BEditBoxParameterControl(Extension, bParameter);
                panel2.Controls.Add(edit2);
                edit2.Dock = DockStyle.Fill;
            }
        }
        #endregion
    }
}
