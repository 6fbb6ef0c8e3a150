using Autodesk.REX.Common;
using REX.Common;
using Autodesk.REX.Controls.CREXEditbox;
using SteelColumnConnections;


namespace REX.DSteelConnColumnC.Resources.Dialogs.Revit
{
    public class UserControlRevitElem : REXExtensionControl
    {
        //Controls
        private Autodesk.REX.Controls.CREXEditbox.EditBox typeEdit;
        private Autodesk.REX.Controls.CREXEditbox.EditBox familyEdit;

        private System.Windows.Forms.Label typeLabel;
        private System.Windows.Forms.Label familyLabel;
        private System.Windows.Forms.Label materialLabel;
        private System.Windows.Forms.ComboBox materialCombo;


        //Components
        private System.ComponentModel.IContainer components;

        // Helper objects
        private ConnectionModel.ConnectionData dialog;
        private ParameterBinder editBoxValues;

        private ElemType elemType;
        public enum ElemType { MAIN, SECOND };

        public UserControlRevitElem(REXExtension Ext, ElemType elemType)
            : base(Ext)
        {
            this.elemType = elemType;
            InitializeComponent();
        }

        public void SetLayout()
        {
            LayoutHelper.Instance.ApplyLayout((SteelConnectionExtension)ThisExtension, this);
        }

        /// <summary>
        /// Sets data from dialog class to form
        /// </summary>
        public void SetDialog()
        {
            dialog = ((SteelConnectionExtension)ThisExtension).GetConnectionData();
            this.editBoxValues = new ParameterBinder((SteelConnectionExtension)ThisExtension, 2, REXInterfaceType.REX_GS);

            this.editBoxValues.AddEditBoxControl(0, familyEdit);
            this.editBoxValues.AddEditBoxControl(1, typeEdit);

            if (elemType == ElemType.MAIN)
            {
                this.editBoxValues.SetValue(0, dialog.Element.familyName);
                this.editBoxValues.SetValue(1, dialog.Element.name);

                materialCombo.Items.Add(dialog.Element.materialName.Length > 0
                                         ? dialog.Element.materialName
                                         : "default");
                materialCombo.SelectedIndex = 0;
            }
            else if (elemType == ElemType.SECOND && materialCombo.Items.Count > 0)
                materialCombo.SelectedIndex = 0;
        }

        public void SetData()
        {
        }

        /// <summary>
        /// Clean up any resources being used.
        /// </summary>
        /// <param name="disposing">true if managed resources should be disposed; otherwise, false.</param>
        protected override void Dispose(bool disposing)
        {
            if (disposing && (components != null))
            {
                components.Dispose();
            }
            base.Dispose(disposing);
        }

        private void InitializeComponent()
        {
            System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(UserControlRevitElem));
            this.typeEdit = new Autodesk.REX.Controls.CREXEditbox.EditBox();
            this.familyEdit = new Autodesk.REX.Controls.CREXEditbox.EditBox();
            this.typeLabel = new System.Windows.Forms.Label();
            this.familyLabel = new System.Windows.Forms.Label();
            this.materialLabel = new System.Windows.Forms.Label();
            this.materialCombo = new System.Windows.Forms.ComboBox();
            this.SuspendLayout();
            // 
            // typeEdit
            // 
            this.typeEdit.BackColor = System.Drawing.SystemColors.Window;
            this.typeEdit.ColorBackgroundDisabled = System.Drawing.SystemColors.Control;
            this.typeEdit.CorrectValue = "";
            this.typeEdit.DataType = default(Autodesk.REX.Controls.CREXEditbox.EditBox.EControlType);
            this.typeEdit.Epsilon = 0D;
            this.typeEdit.InvalidCharacters = "";
            resources.ApplyResources(this.typeEdit, "typeEdit");
            this.typeEdit.Name = "typeEdit";
            this.typeEdit.OnDisableAction = default(Autodesk.REX.Controls.CREXEditbox.EditBox.EOnDisable);
            this.typeEdit.RangeMax = 0D;
            this.typeEdit.RangeMin = 0D;
            this.typeEdit.ReadOnly = true;
            this.typeEdit.RememberCorrect = false;
            this.typeEdit.RoundingFractional = default(Autodesk.REX.Controls.CREXEditbox.EFractialRound);
            this.typeEdit.RoundingIncrement = 0.01D;
            this.typeEdit.Separator = ",";
            // 
            // familyEdit
            // 
            this.familyEdit.BackColor = System.Drawing.SystemColors.Window;
            this.familyEdit.ColorBackgroundDisabled = System.Drawing.SystemColors.Control;
            this.familyEdit.CorrectValue = "";
            this.familyEdit.Cursor = System.Windows.Forms.Cursors.Arrow;
            this.familyEdit.DataType = default(Autodesk.REX.Controls.CREXEditbox.EditBox.EControlType);
            this.familyEdit.Epsilon = 0D;
            this.familyEdit.InvalidCharacters = "";
            resources.ApplyResources(this.familyEdit, "familyEdit");
            this.familyEdit.Name = "familyEdit";
            this.familyEdit.OnDisableAction = default(Autodesk.REX.Controls.CREXEditbox.EditBox.EOnDisable);
            this.familyEdit.RangeMax = 0D;
            this.familyEdit.RangeMin = 0D;
            this.familyEdit.ReadOnly = true;
            this.familyEdit.RememberCorrect = false;
            this.familyEdit.RoundingFractional = default(Autodesk.REX.Controls.CREXEditbox.EFractialRound);
            this.familyEdit.RoundingIncrement = 0.01D;
            this.familyEdit.Separator = ",";
            // 
            // typeLabel
            // 
            resources.ApplyResources(this.typeLabel, "typeLabel");
            this.typeLabel.Name = "typeLabel";
            // 
            // familyLabel
            // 
            resources.ApplyResources(this.familyLabel, "familyLabel");
            this.familyLabel.Name = "familyLabel";
            this.familyLabel.UseWaitCursor = true;
            // 
            // materialLabel
            // 
            resources.ApplyResources(this.materialLabel, "materialLabel");
            this.materialLabel.Name = "materialLabel";
            // 
            // materialCombo
            // 
            this.materialCombo.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
            this.materialCombo.FormattingEnabled = true;
            resources.ApplyResources(this.materialCombo, "materialCombo");
            this.materialCombo.Name = "materialCombo";
            // 
            // UserControlRevitElem
            // 
            resources.ApplyResources(this, "$this");
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.Controls.Add(this.typeEdit);
            this.Controls.Add(this.familyEdit);
            this.Controls.Add(this.typeLabel);
            this.Controls.Add(this.familyLabel);
            this.Controls.Add(this.materialLabel);
            this.Controls.Add(this.materialCombo);
            this.Name = "UserControlRevitElem";
            this.ResumeLayout(false);
            this.PerformLayout();

        }
    }
}
