using Autodesk.REX.Common;
using REX.Common;
using REX.DSteelConnColumnB.Resources.Strings;
using UnitBindings;
using System.ComponentModel;
using System.Drawing;
using System.Windows.Forms;
using ControlUnitHelpers;
using ColumnBaseJoint;

namespace REX.DSteelConnColumnB.Resources.Dialogs.Revit
{
  public class UserControlRevitElem : REXExtensionControl {
    public enum ElemType { MAIN, SECOND };

    private IContainer components;
    private Label typeLabel;
    private Label familyLabel;
    private Label materialLabel;
    private Data data;
    private UnitBindingManager elementDialog;
    private ElemType elemType;

    public UserControlRevitElem(REXExtension Ext, ElemType elemType) : base(Ext) {
      this.elemType = elemType;
      this.InitializeComponent();
    }

    protected override void Dispose(bool disposing) {
      if (disposing && components != null) {
        components.Dispose();
      }
      base.Dispose(disposing);
    }

    private Autodesk.REX.Controls.CREXEditbox.EditBox familyEdit;
    private Autodesk.REX.Controls.CREXEditbox.EditBox typeEdit;
    private Autodesk.REX.Controls.CREXEditbox.EditBox materialEdit;
  private void InitializeComponent()
  {
      System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(UserControlRevitElem));
      this.typeEdit = new Autodesk.REX.Controls.CREXEditbox.EditBox();
      this.familyEdit = new Autodesk.REX.Controls.CREXEditbox.EditBox();
      this.typeLabel = new System.Windows.Forms.Label();
      this.familyLabel = new System.Windows.Forms.Label();
      this.materialLabel = new System.Windows.Forms.Label();
      this.materialEdit = new Autodesk.REX.Controls.CREXEditbox.EditBox();
      this.SuspendLayout();
      // 
      // typeEdit
      // 
      this.typeEdit.BackColor = System.Drawing.SystemColors.Window;
      this.typeEdit.ColorBackgroundDisabled = System.Drawing.Color.LightGray;
      this.typeEdit.CorrectValue = "";
      this.typeEdit.DataType = Autodesk.REX.Controls.CREXEditbox.EditBox.EControlType.EDT_String;
      this.typeEdit.Epsilon = 0D;
      this.typeEdit.InvalidCharacters = "";
      resources.ApplyResources(this.typeEdit, "typeEdit");
      this.typeEdit.Name = "typeEdit";
      this.typeEdit.OnDisableAction = Autodesk.REX.Controls.CREXEditbox.EditBox.EOnDisable.Blank;
      this.typeEdit.RangeMax = 0D;
      this.typeEdit.RangeMin = 0D;
      this.typeEdit.ReadOnly = true;
      this.typeEdit.RememberCorrect = false;
      this.typeEdit.RoundingFractional = Autodesk.REX.Controls.CREXEditbox.EFractialRound.To8;
      this.typeEdit.RoundingIncrement = 0.01D;
      this.typeEdit.Separator = ",";
      // 
      // familyEdit
      // 
      this.familyEdit.BackColor = System.Drawing.SystemColors.Window;
      this.familyEdit.ColorBackgroundDisabled = System.Drawing.Color.LightGray;
      this.familyEdit.CorrectValue = "";
      this.familyEdit.Cursor = System.Windows.Forms.Cursors.Arrow;
      this.familyEdit.DataType = Autodesk.REX.Controls.CREXEditbox.EditBox.EControlType.EDT_String;
      this.familyEdit.Epsilon = 0D;
      this.familyEdit.InvalidCharacters = "";
      resources.ApplyResources(this.familyEdit, "familyEdit");
      this.familyEdit.Name = "familyEdit";
      this.familyEdit.OnDisableAction = Autodesk.REX.Controls.CREXEditbox.EditBox.EOnDisable.Blank;
      this.familyEdit.RangeMax = 0D;
      this.familyEdit.RangeMin = 0D;
      this.familyEdit.ReadOnly = true;
      this.familyEdit.RememberCorrect = false;
      this.familyEdit.RoundingFractional = Autodesk.REX.Controls.CREXEditbox.EFractialRound.To8;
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
      // materialEdit
      // 
      this.materialEdit.BackColor = System.Drawing.SystemColors.Window;
      this.materialEdit.ColorBackgroundDisabled = System.Drawing.Color.LightGray;
      this.materialEdit.CorrectValue = "";
      this.materialEdit.DataType = Autodesk.REX.Controls.CREXEditbox.EditBox.EControlType.EDT_String;
      this.materialEdit.Epsilon = 0D;
      this.materialEdit.InvalidCharacters = "";
      resources.ApplyResources(this.materialEdit, "materialEdit");
      this.materialEdit.Name = "materialEdit";
      this.materialEdit.OnDisableAction = Autodesk.REX.Controls.CREXEditbox.EditBox.EOnDisable.Blank;
      this.materialEdit.RangeMax = 0D;
      this.materialEdit.RangeMin = 0D;
      this.materialEdit.ReadOnly = true;
      this.materialEdit.RememberCorrect = false;
      this.materialEdit.RoundingFractional = Autodesk.REX.Controls.CREXEditbox.EFractialRound.To8;
      this.materialEdit.RoundingIncrement = 0.01D;
      this.materialEdit.Separator = ",";
      // 
      // UserControlRevitElem
      // 
      resources.ApplyResources(this, "$this");
      this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
      this.Controls.Add(this.materialEdit);
      this.Controls.Add(this.typeEdit);
      this.Controls.Add(this.familyEdit);
      this.Controls.Add(this.typeLabel);
      this.Controls.Add(this.familyLabel);
      this.Controls.Add(this.materialLabel);
      this.Name = "UserControlRevitElem";
      this.ResumeLayout(false);
      this.PerformLayout();

  }

    public void SetLayout()
  {
    var ext = (ColumnBaseExtension) ThisExtension;
    ControlExtensions.ApplyUnitNamesToUserControl(ext, this);
  }
    public void SetDialog() {
      this.data = ((ColumnBaseExtension) this.ThisExtension).ThisData;
      this.elementDialog = new UnitBindingManager(this.ThisExtension, 3, REXInterfaceType.Revit);
      this.elementDialog.BindEditBoxWithIndex(0, familyEdit);
      this.elementDialog.BindEditBoxWithIndex(1, typeEdit);
      this.elementDialog.BindEditBoxWithIndex(2, materialEdit);

      if (this.elemType == ElemType.MAIN) {
        this.elementDialog.SetTextByIndex(0, this.data.Column.familyName);
        this.elementDialog.SetTextByIndex(1, this.data.Column.name);
        this.elementDialog.SetTextByIndex(2, this.data.Column.materialName.Length > 0 ? this.data.Column.materialName : "default");
      }
    }

    public void SetData() { }
  }
}
