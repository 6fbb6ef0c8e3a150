using Autodesk.REX.Common;
using REX.Common;
using REX.Common.Robot.Tools;
using REX.ContentGenerator.Families;
using REX.DSteelConnColumnB.Resources.Strings;
using System.Collections.Generic;
using System.ComponentModel;
using System.Windows.Forms;
using ColumnBaseJoint;

namespace REX.DSteelConnColumnB.Resources.Dialogs.Revit {
  public class UserCtrlProfile : REXExtensionControl {
    public delegate void SectionChangedDelegate();

    private IContainer components;
    private Label materialLabel;
    private ComboBox comboBoxSection;
    private ComboBox comboBoxMaterial;
    private Label sectionlabel;
    private SectionParams section;
    private SectionChangedDelegate setSectionChangedDelegate;

    public UserCtrlProfile() {
      ThisExtension = GetColumnExtension();
      InitializeComponent();
      materialLabel.Text = Texts.LblMaterial();
      sectionlabel.Text = Texts.LblProfile();
    }

    public UserCtrlProfile(REXExtension Ext) : this() {
      ThisExtension = Ext;
    }

    protected override void Dispose(bool disposing) {
      if (disposing && components != null) {
        components.Dispose();
      }
      base.Dispose(disposing);
    }
  private void InitializeComponent()
  {
      System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(UserCtrlProfile));
      this.materialLabel = new System.Windows.Forms.Label();
      this.comboBoxSection = new System.Windows.Forms.ComboBox();
      this.comboBoxMaterial = new System.Windows.Forms.ComboBox();
      this.sectionlabel = new System.Windows.Forms.Label();
      this.SuspendLayout();
      // 
      // materialLabel
      // 
      resources.ApplyResources(this.materialLabel, "materialLabel");
      this.materialLabel.Name = "materialLabel";
      // 
      // comboBoxSection
      // 
      this.comboBoxSection.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
      this.comboBoxSection.FormattingEnabled = true;
      resources.ApplyResources(this.comboBoxSection, "sectionCombo");
      this.comboBoxSection.Name = "sectionCombo";
      this.comboBoxSection.SelectedIndexChanged += new System.EventHandler(this.comboBoxSection_SelectedIndexChanged);
      // 
      // comboBoxMaterial
      // 
      this.comboBoxMaterial.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
      this.comboBoxMaterial.FormattingEnabled = true;
      resources.ApplyResources(this.comboBoxMaterial, "materialCombo");
      this.comboBoxMaterial.Name = "materialCombo";
      this.comboBoxMaterial.SelectedIndexChanged += new System.EventHandler(this.comboBoxMaterial_SelectedIndexChanged);
      // 
      // sectionlabel
      // 
      resources.ApplyResources(this.sectionlabel, "sectionlabel");
      this.sectionlabel.Name = "sectionlabel";
      // 
      // UserCtrlProfile
      // 
      resources.ApplyResources(this, "$this");
      this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
      this.Controls.Add(this.comboBoxMaterial);
      this.Controls.Add(this.sectionlabel);
      this.Controls.Add(this.comboBoxSection);
      this.Controls.Add(this.materialLabel);
      this.Name = "UserCtrlProfile";
      this.ResumeLayout(false);
      this.PerformLayout();

  }

    internal ColumnBaseExtension GetColumnExtension()
  {
      return (ColumnBaseExtension) this.ThisExtension;
  }
    internal ComboBox GetSectionComboBox() {
      return this.comboBoxSection;
    }
    internal ComboBox GetMaterialComboBox() {
      return this.comboBoxMaterial;
    }

    internal void AddSectionItem(string activeProfile) {
      if (activeProfile == null) {
        return;
      }
      comboBoxSection.SelectedIndexChanged -= this.comboBoxSection_SelectedIndexChanged;
      int num = comboBoxSection.Items.IndexOf(activeProfile);
      if (num < 0) {
        num = comboBoxSection.Items.Add(activeProfile);
      }
      comboBoxSection.SelectedIndexChanged += new System.EventHandler(this.comboBoxSection_SelectedIndexChanged);
    }

    internal void AddSectionItems(string[] sections) {
      if (sections == null || sections.Length == 0) {
        return;
      }
      comboBoxSection.SelectedIndexChanged -= this.comboBoxSection_SelectedIndexChanged;
      comboBoxSection.Items.AddRange(sections);
      comboBoxSection.SelectedIndexChanged += new System.EventHandler(this.comboBoxSection_SelectedIndexChanged);
    }

    internal void SelectMaterial(string material) {
      if (material == null) {
        return;
      }
      int num = comboBoxMaterial.Items.IndexOf(material);
      if (num < 0) {
        num = 0;
      }
      comboBoxMaterial.SelectedIndex = num;
    }

    internal void AddAndSelectMaterial(string DefaultMaterial) {
      if (DefaultMaterial == null) {
        return;
      }
      int num = comboBoxMaterial.Items.IndexOf(DefaultMaterial);
      if (num < 0) {
        num = comboBoxMaterial.Items.Add(DefaultMaterial);
      }
      comboBoxMaterial.SelectedIndex = num;
    }

    internal void SelectSection(string activeProfile) {
      if (activeProfile == null) {
        return;
      }
      int num = comboBoxSection.Items.IndexOf(activeProfile);
      if (num < 0) {
        num = 0;
      }
      comboBoxSection.SelectedIndex = num;
    }

    public void SetLayout(SectionParams section, SectionChangedDelegate setSection) {
      this.section = section;
      setSectionChangedDelegate = setSection;
    }

    public void SetDialog() {
      if (this.GetSectionComboBox().Items.Count > 0) {
        if (section != null) {
          this.SelectSection(section.name);
        } else {
          GetSectionComboBox().SelectedIndex = 0;
        }
      }
      if (section != null) {
        this.AddAndSelectMaterial(section.materialName);
      }
    }

    public void SetData() {
      if (section != null) {
        if (comboBoxMaterial.SelectedItem != null) {
          section.materialName = comboBoxMaterial.SelectedItem.ToString();
        }
        if (comboBoxSection.SelectedItem != null) {
          section.name = comboBoxSection.SelectedItem.ToString();
        }
      }
    }

    private void comboBoxSection_SelectedIndexChanged(object sender, System.EventArgs e) {
      if (comboBoxSection.SelectedIndex < 0) {
        return;
      }
      if (section != null) {
        var item = GetColumnExtension().RevitFactoryAccess.GetSettings().GetSection(comboBoxSection.SelectedItem.ToString());
        if (item != null) {
          section.name = item.Parameters.GetName();
          section.familyName = item.FamilyName;
          section.shapeType = CatalogLoading.SteelCatalogLoader.ShapeCode(item.Parameters.Description.SHAPE_TYPE);
          section.type = CatalogLoading.SteelCatalogLoader.ShapeCode(item.Parameters.Description.SHAPE_TYPE);
          if (GetColumnExtension().RevitFactoryAccess.GetSettings().IsHSection(CatalogLoading.SteelCatalogLoader.ShapeCode(item.Parameters.Description.SHAPE_TYPE))) {
            section.Dimens.b = item.Parameters.Dimensions.B;
            section.Dimens.h = item.Parameters.Dimensions.H;
          } else if (GetColumnExtension().RevitFactoryAccess.GetSettings().IsLSection(CatalogLoading.SteelCatalogLoader.ShapeCode(item.Parameters.Description.SHAPE_TYPE))) {
            section.Dimens.bf = item.Parameters.Dimensions.VPY;
            section.Dimens.bf2 = item.Parameters.Dimensions.VY;
            section.Dimens.b = section.Dimens.bf + section.Dimens.bf2;
            section.Dimens.hadd = item.Parameters.Dimensions.VPZ;
            section.Dimens.hadd2 = item.Parameters.Dimensions.VZ;
            section.Dimens.h = section.Dimens.hadd + section.Dimens.hadd2;
          }
          section.Dimens.tw = item.Parameters.Dimensions.EA;
          section.Dimens.tf = item.Parameters.Dimensions.ES;
        }
      }

      if (setSectionChangedDelegate != null) {
        setSectionChangedDelegate();
      }
    }

    private void comboBoxMaterial_SelectedIndexChanged(object sender, System.EventArgs e) {
      if (comboBoxMaterial.SelectedIndex < 0) {
        return;
      }

      if (section != null) {
        section.materialName = comboBoxMaterial.SelectedItem.ToString();
      }
    }
  }
}
