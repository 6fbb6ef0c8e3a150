/*
 * Stirrup settings panel for a spread footing, built on the REX extension control. LoadData reads
 * the stirrup parameters from the footing data held by the extension host, fills the shape, bar
 * item, angle and icon combos, and picks a picture from the footing and column geometry. SaveData
 * writes the current selections back. LoadData must run before any member that touches footingData
 * or parameterBinder. The check box greys out or re-enables every child control, restores or
 * clears the selections, and then asks the reinforcement sync to update. The diameter box editBox2
 * is a plain text box for the STATIC and COR product types and a combo filled from the catalog
 * diameters otherwise, and isTextMode chooses between those paths.
 */
using System;
using System.Collections.ObjectModel;
using System.Drawing;
using System.Windows.Forms;
using REX.Common;
using REX.DReinfFootingSpread;
using REX.DReinfFootingSpread.Resources.Images;
using FootingReinforcement;
using Measurement;
using Geometry;
using RexExtensions;
using Autodesk.REX.Controls;
using ImageComboControls;
namespace Footing.StirrupControls {
    internal class StirrupControl : REXExtensionControl {
        private System.ComponentModel.IContainer components = null;
        private System.Windows.Forms.GroupBox groupBox1;
        private Autodesk.REX.Controls.REXComboBox editBox2;
        private System.Windows.Forms.Label label5;
        private System.Windows.Forms.Label label2;
        private Autodesk.REX.Controls.CREXEditbox.EditBox editBox1;
        private System.Windows.Forms.GroupBox groupBox2;
        private System.Windows.Forms.CheckBox checkBox1;
        private Autodesk.REX.Controls.REXPictureBox pictureBox1;
        private ItemComboBox comboBox3;
        private System.Windows.Forms.Label label15;
        private ItemComboBox comboBox1;
        private System.Windows.Forms.Label label16;
        private ItemComboBox comboBox4;
        private System.Windows.Forms.Label label13;
        private ImageComboBox comboBoxImage1;
        private System.Windows.Forms.Label label14;
        private System.Windows.Forms.ImageList imageList1;
        private Autodesk.REX.Controls.CREXEditbox.EditBox editBox3;
        private System.Windows.Forms.Label label17;
        #region Fields
        /// <summary>
        /// False while LoadData runs, so the editBox2 handlers and ApplyDiameterValue ignore events
        /// raised while combos are filled and the check box is set. It becomes true only at the end
        /// of loading.
        /// </summary>
        private bool isLoaded = false;
        /// <summary>
        /// Position in comboBoxImage1. FillImageList adds exactly one item, so after a fill the
        /// only valid value is 0.
        /// </summary>
        int imageIndex;
        private BarBendingShape selectedShape;
        BarItem selectedBarItem;
        PolarSegment selectedAngle;
        NamedDistance selectedDiameter;
        /// <summary>
        /// Set to true in LoadData when the product type is STATIC or COR. It decides whether
        /// editBox2 is read as typed text or as a catalog combo.
        /// </summary>
        bool isTextMode = false;
        private FootingReinforcementData footingData;
        private ParameterBinder parameterBinder;
        #endregion
        /// <summary>
        /// The designer only styles editBox2 as a whole, so its inner edit box gets right alignment
        /// and its enabled and disabled colours here.
        /// </summary>
        public StirrupControl(REXExtension Ext) : base(Ext) {
            InitializeComponent();
            
            editBox2.EditBox.TextAlign=HorizontalAlignment.Right;
            editBox2.EditBox.ColorBackgroundDisabled=SystemColors.Control;
            editBox2.EditBox.ColorBackgroundStandard=SystemColors.Window;

            comboBox3.ColorBackgroundStandard=SystemColors.Window;
            
        }
        static StirrupControl() {}
        protected override void Dispose(bool disposing) {
            if (disposing && (components != null)) {
                components.Dispose();
            }
            base.Dispose(disposing);
        }
        /// <summary>
        /// Layout and texts come from the resource file. The Tag values matter later:
        /// SetControlsState recognises editBox3 by "UC_SectionDiam", and comboBox3's non-null Tag
        /// sends it down the colour-only branch there. checkBox1 starts checked.
        /// </summary>
        private void InitializeComponent() {
            this.components=new System.ComponentModel.Container();
            System.ComponentModel.ComponentResourceManager resources=new System.ComponentModel.ComponentResourceManager(typeof(StirrupControl));
            this.pictureBox1=new Autodesk.REX.Controls.REXPictureBox();
            this.groupBox1=new System.Windows.Forms.GroupBox();
            this.editBox3=new Autodesk.REX.Controls.CREXEditbox.EditBox();
            this.editBox1=new Autodesk.REX.Controls.CREXEditbox.EditBox();
            this.label5=new System.Windows.Forms.Label();
            this.comboBoxImage1=new ImageComboBox();
            this.label17=new System.Windows.Forms.Label();
            this.label16=new System.Windows.Forms.Label();
            this.comboBox4=new ItemComboBox();
            this.label15=new System.Windows.Forms.Label();
            this.label14=new System.Windows.Forms.Label();
            this.label13=new System.Windows.Forms.Label();
            this.comboBox3=new ItemComboBox();
            this.comboBox1=new ItemComboBox();
            this.label2=new System.Windows.Forms.Label();
            this.checkBox1=new System.Windows.Forms.CheckBox();
            this.imageList1=new System.Windows.Forms.ImageList(this.components);
            this.groupBox2=new System.Windows.Forms.GroupBox();
            this.editBox2=new Autodesk.REX.Controls.REXComboBox();
            ((System.ComponentModel.ISupportInitialize)(this.pictureBox1)).BeginInit();
            this.groupBox1.SuspendLayout();
            this.groupBox2.SuspendLayout();
            this.SuspendLayout();
            
            this.pictureBox1.BackColor=System.Drawing.Color.White;
            resources.ApplyResources(this.pictureBox1, "pictureBox1");
            this.pictureBox1.BorderStyle=System.Windows.Forms.BorderStyle.FixedSingle;
            this.pictureBox1.InitialImage=null;
            this.pictureBox1.Name="pictureBox1";
            this.pictureBox1.TabStop=false;
            
            this.groupBox1.Controls.Add(this.editBox3);
            this.groupBox1.Controls.Add(this.editBox1);
            this.groupBox1.Controls.Add(this.label5);
            this.groupBox1.Controls.Add(this.comboBoxImage1);
            this.groupBox1.Controls.Add(this.label17);
            this.groupBox1.Controls.Add(this.label16);
            this.groupBox1.Controls.Add(this.comboBox4);
            this.groupBox1.Controls.Add(this.label15);
            this.groupBox1.Controls.Add(this.label14);
            this.groupBox1.Controls.Add(this.label13);
            this.groupBox1.Controls.Add(this.comboBox3);
            this.groupBox1.Controls.Add(this.comboBox1);
            resources.ApplyResources(this.groupBox1, "groupBox1");
            this.groupBox1.Name="groupBox1";
            this.groupBox1.TabStop=false;
            
            this.editBox3.ColorBackgroundDisabled=System.Drawing.SystemColors.Control;
            this.editBox3.ColorBackgroundStandard=System.Drawing.SystemColors.Window;
            this.editBox3.CorrectValue="";
            this.editBox3.DataType=Autodesk.REX.Controls.CREXEditbox.EditBox.EControlType.NO_CHECK;
            resources.ApplyResources(this.editBox3, "editBox3");
            this.editBox3.Epsilon=0D;
            this.editBox3.InvalidCharacters="";
            this.editBox3.Name="editBox3";
            this.editBox3.OnDisableAction=Autodesk.REX.Controls.CREXEditbox.EditBox.EOnDisable.Clear;
            this.editBox3.RangeMax=0D;
            this.editBox3.RangeMin=0D;
            this.editBox3.RememberCorrect=false;
            this.editBox3.RoundingFractional=Autodesk.REX.Controls.CREXEditbox.EFractialRound.none;
            this.editBox3.RoundingIncrement=0.01D;
            this.editBox3.Separator=".";
            this.editBox3.Tag="UC_SectionDiam";
            
            this.editBox1.ColorBackgroundDisabled=System.Drawing.SystemColors.Control;
            this.editBox1.ColorBackgroundStandard=System.Drawing.SystemColors.Window;
            this.editBox1.CorrectValue="";
            this.editBox1.DataType=Autodesk.REX.Controls.CREXEditbox.EditBox.EControlType.NO_CHECK;
            this.editBox1.Epsilon=0D;
            this.editBox1.InvalidCharacters="";
            resources.ApplyResources(this.editBox1, "editBox1");
            this.editBox1.Name="editBox1";
            this.editBox1.OnDisableAction=Autodesk.REX.Controls.CREXEditbox.EditBox.EOnDisable.RestoreCorrect;
            this.editBox1.RangeMax=0D;
            this.editBox1.RangeMin=0D;
            this.editBox1.RememberCorrect=false;
            this.editBox1.RoundingFractional=Autodesk.REX.Controls.CREXEditbox.EFractialRound.none;
            this.editBox1.RoundingIncrement=0.01D;
            this.editBox1.Separator=".";
            this.editBox1.Tag="UC_SectionDim";
            
            resources.ApplyResources(this.label5, "label5");
            this.label5.Name="label5";
            
            this.comboBoxImage1.DrawMode=System.Windows.Forms.DrawMode.OwnerDrawFixed;
            this.comboBoxImage1.DropDownStyle=System.Windows.Forms.ComboBoxStyle.DropDownList;
            this.comboBoxImage1.FormattingEnabled=true;
            resources.ApplyResources(this.comboBoxImage1, "comboBoxImage1");
            this.comboBoxImage1.Name="comboBoxImage1";
            this.comboBoxImage1.SelectedIndexChanged+=new System.EventHandler(this.comboBoxImage1_SelectedIndexChanged);
            
            resources.ApplyResources(this.label17, "label17");
            this.label17.Name="label17";
            
            resources.ApplyResources(this.label16, "label16");
            this.label16.Name="label16";
            
            this.comboBox4.DropDownStyle=System.Windows.Forms.ComboBoxStyle.DropDownList;
            this.comboBox4.FormattingEnabled=true;
            resources.ApplyResources(this.comboBox4, "comboBox4");
            this.comboBox4.Name="comboBox4";
            this.comboBox4.SelectedIndexChanged+=new System.EventHandler(this.comboBox4_SelectedIndexChanged);
            
            resources.ApplyResources(this.label15, "label15");
            this.label15.Name="label15";
            
            resources.ApplyResources(this.label14, "label14");
            this.label14.Name="label14";
            
            resources.ApplyResources(this.label13, "label13");
            this.label13.Name="label13";
            
            this.comboBox3.DropDownStyle=System.Windows.Forms.ComboBoxStyle.DropDownList;
            this.comboBox3.FormattingEnabled=true;
            resources.ApplyResources(this.comboBox3, "comboBox3");
            this.comboBox3.Name="comboBox3";
            this.comboBox3.Tag="N";
            this.comboBox3.SelectedIndexChanged+=new System.EventHandler(this.comboBox3_SelectedIndexChanged);
            
            this.comboBox1.DropDownStyle=System.Windows.Forms.ComboBoxStyle.DropDownList;
            this.comboBox1.FormattingEnabled=true;
            resources.ApplyResources(this.comboBox1, "comboBox1");
            this.comboBox1.Name="comboBox1";
            this.comboBox1.SelectedIndexChanged+=new System.EventHandler(this.comboBox1_SelectedIndexChanged);
            
            resources.ApplyResources(this.label2, "label2");
            this.label2.Name="label2";
            
            resources.ApplyResources(this.checkBox1, "checkBox1");
            this.checkBox1.Checked=true;
            this.checkBox1.CheckState=System.Windows.Forms.CheckState.Checked;
            this.checkBox1.Name="checkBox1";
            this.checkBox1.UseVisualStyleBackColor=true;
            this.checkBox1.CheckedChanged+=new System.EventHandler(this.checkBox1_CheckedChanged);
            
            this.imageList1.ColorDepth=System.Windows.Forms.ColorDepth.Depth32Bit;
            resources.ApplyResources(this.imageList1, "imageList1");
            this.imageList1.TransparentColor=System.Drawing.Color.Transparent;
            
            this.groupBox2.Controls.Add(this.editBox2);
            this.groupBox2.Controls.Add(this.label2);
            this.groupBox2.Controls.Add(this.checkBox1);
            resources.ApplyResources(this.groupBox2, "groupBox2");
            this.groupBox2.Name="groupBox2";
            this.groupBox2.TabStop=false;
            
            this.editBox2.BackColor=System.Drawing.Color.LightCoral;
            this.editBox2.ColorBackgroundDisabled=System.Drawing.SystemColors.Control;
            this.editBox2.ColorBackgroundStandard=System.Drawing.SystemColors.Window;
            this.editBox2.Complex=false;
            this.editBox2.ComplexSeparator=",";
            this.editBox2.ComplexSpaceSeparator=false;
            this.editBox2.ComplexUnitOnEnd=false;
            this.editBox2.CorrectValue="";
            this.editBox2.DataType=Autodesk.REX.Controls.Common.EControlType.NO_CHECK;
            this.editBox2.DrawMode=System.Windows.Forms.DrawMode.OwnerDrawFixed;
            this.editBox2.DropDownWidthLimit=400;
            this.editBox2.Epsilon=0D;
            this.editBox2.InvalidCharacters="";
            resources.ApplyResources(this.editBox2, "editBox2");
            this.editBox2.MaxTokens=0;
            this.editBox2.MinTokens=0;
            this.editBox2.Name="editBox2";
            this.editBox2.OnDisableAction=Autodesk.REX.Controls.Common.EOnDisable.Clear;
            this.editBox2.OriginalTextOnEnter=false;
            this.editBox2.RangeMax=0D;
            this.editBox2.RangeMin=0D;
            this.editBox2.RememberCorrect=true;
            this.editBox2.RoundingFractional=Autodesk.REX.Controls.Common.EFractialRound.none;
            this.editBox2.RoundingIncrement=0.01D;
            this.editBox2.Separator=".";
            this.editBox2.Tag="UC_SectionDim";
            this.editBox2.TextBoxMode=false;
            this.editBox2.SelectedIndexChanged+=new System.EventHandler(this.editBox2_SelectedIndexChanged);
            this.editBox2.TextChanged+=new System.EventHandler(this.editBox2_TextChanged);
            
            resources.ApplyResources(this, "$this");
            this.AutoScaleMode=System.Windows.Forms.AutoScaleMode.Font;
            this.Controls.Add(this.groupBox2);
            this.Controls.Add(this.groupBox1);
            this.Controls.Add(this.pictureBox1);
            this.Name="UserControlStirrup";
            ((System.ComponentModel.ISupportInitialize)(this.pictureBox1)).EndInit();
            this.groupBox1.ResumeLayout(false);
            this.groupBox1.PerformLayout();
            this.groupBox2.ResumeLayout(false);
            this.groupBox2.PerformLayout();
            this.ResumeLayout(false);
            
        }
        /// <summary>
        /// Rebuilds the binder and all combo contents from the stored stirrup parameters. The order
        /// matters: the combos are filled before the stored items are selected, and the handlers
        /// are unlocked only at the end.
        /// </summary>
        public void LoadData() {
            isLoaded=false;
            ExtensionHost host=(ExtensionHost)ThisExtension;
            footingData=host.GetFootingData();
            parameterBinder=new ParameterBinder(host,3,host.ThisApplication.Context2.Product.Type);
            FootingReinforcementData.StirrupParams stirrups=footingData.Stirrups;
            parameterBinder.Bind(editBox1,"space");
            // A throwaway edit box that is never added to Controls gives the binder a control for
            // the "cover" parameter without showing it.
            Autodesk.REX.Controls.CREXEditbox.EditBox coverBox=new Autodesk.REX.Controls.CREXEditbox.EditBox();
            coverBox.Name="temp1";
            parameterBinder.Bind(coverBox,"cover");
            
            // In text mode the unit conversion and the limits go on the inner EditBox and the box
            // is narrowed. Otherwise they go on the combo itself. In both cases the range runs
            // from BaseCover() up to MaxSpacing().
            if(host.ThisApplication.Context2.Product.Type==Autodesk.REX.Common.REXInterfaceType.STATIC||host.ThisApplication.Context2.Product.Type==Autodesk.REX.Common.REXInterfaceType.COR) {
                isTextMode=true;
                this.editBox2.TextBoxMode=true;
                this.editBox2.Size=new Size(85,21);
                ThisExtension.DFM.AddUnitObject(editBox2.EditBox,REX.Common.REXUnits.EnumUnits.Dimensions_SectionDim,1);
                ThisExtension.DFM.SetBaseMaxValue(this.editBox2.EditBox,true,stirrups.MaxSpacing());
                ThisExtension.DFM.SetBaseMinValue(this.editBox2.EditBox,true,stirrups.BaseCover());
            } else {
                this.editBox2.TextBoxMode=false;
                this.editBox2.Size=new Size(132,21);
                ThisExtension.DFM.AddUnitObject(editBox2,REX.Common.REXUnits.EnumUnits.Dimensions_SectionDim,1);
                ThisExtension.DFM.SetBaseMaxValue(this.editBox2,true,stirrups.MaxSpacing());
                ThisExtension.DFM.SetBaseMinValue(this.editBox2,true,stirrups.BaseCover());
            }
            parameterBinder.Bind(editBox3,"fi");
            
            // The spacing field is limited to the range from DoubleCover() up to
            // MaxStirrupSpacing() before the stored spacing is written into it.
            parameterBinder.SetMaxValue("space",true,stirrups.MaxStirrupSpacing());
            parameterBinder.SetMinValue("space",true,stirrups.DoubleCover());
            parameterBinder.SetValue("space",stirrups.SpacingValue);
            if(isTextMode) {
                ThisExtension.DFM.SetDataBase(this.editBox2.EditBox,stirrups.MinSpacing);
            } else {
                // When FillHookCombo returns false, the stored MinSpacing is written into the
                // combo directly instead.
                if(!footingData.FillHookCombo(editBox2,footingData.Catalog.GetDiameters(),stirrups.HookChoice)) ThisExtension.DFM.SetDataBase(editBox2,stirrups.MinSpacing);
            }
            
            FillCombos();
            UpdatePicture();
            imageIndex=stirrups.SecondaryIndex;
            // Clamps a stored index that no longer fits the icon list. For example, a stored 2
            // with one icon becomes 0, and the corrected value is written back.
            if(imageIndex>=this.comboBoxImage1.Items.Count||imageIndex<0) imageIndex=0;
            stirrups.SecondaryIndex=imageIndex;
            this.selectedShape=stirrups.Layout;
            selectedBarItem=stirrups.BarChoice;
            this.selectedAngle=stirrups.BarType;
            // With no stored hook choice, an unnamed distance built from MinSpacing stands in, so
            // ApplyDiameterValue always has a value to show.
            selectedDiameter=stirrups.HookChoice!=null?(stirrups.HookChoice):new NamedDistance("",stirrups.MinSpacing);
            
            if(this.comboBox1.Items.Count>0) this.comboBox1.SelectItem(this.selectedShape);
            if(this.comboBox4.Items.Count>0) this.comboBox4.SelectItem(selectedAngle);
            if(this.comboBoxImage1.Items.Count>0) this.comboBoxImage1.SelectedIndex=imageIndex;
            // Forcing true first means a stored false always raises CheckedChanged, so the
            // disabled state is applied again even if the box was already unchecked. A stored true
            // raises the event only if the box was unchecked before.
            this.checkBox1.Checked=true;
            this.checkBox1.Checked=stirrups.IsAutoSpacing;

            parameterBinder.ValueChanged+=OnBinderValueChanged;
            parameterBinder.ValueReset+=OnBinderValueReset;
            
            // The unlock comes before ApplyDiameterValue, because that method returns early while
            // isLoaded is false.
            isLoaded=true;
            ApplyDiameterValue();
        }
        /// <summary>
        /// Does nothing until LoadData has set footingData and parameterBinder. Indices are found
        /// again through catalog lookups on the selected objects.
        /// </summary>
        public void SaveData() {
            if(footingData!=null&&parameterBinder!=null) {
                FootingReinforcementData.StirrupParams stirrups=footingData.Stirrups;
                stirrups.Index=GetSectionIndex();
                stirrups.LayoutIndex=GetBarItemIndex();
                stirrups.BarIndex=GetAngleIndex();
                stirrups.SecondaryIndex=this.imageIndex;
                // SecondaryIndex and SpacingIndex both take the same icon index.
                stirrups.SpacingIndex=GetImageIndex();  
                stirrups.BarType=selectedAngle;
                stirrups.Layout=selectedShape;
                stirrups.BarChoice=selectedBarItem;
                stirrups.LayoutName=selectedShape.GetName();
                stirrups.BarName=selectedBarItem.GetBar().GetName();
                stirrups.HookName=selectedAngle.GetName();
                stirrups.SpacingValue=parameterBinder.GetValue("space");
                // In text mode the typed value is stored. In combo mode the selected catalog
                // distance is stored, and the existing value is kept if there is no selection.
                if(isTextMode) {
                    stirrups.MinSpacing=ThisExtension.DFM.GetDataBase(this.editBox2.EditBox);
                } else {
                    if(selectedDiameter!=null) stirrups.MinSpacing=selectedDiameter.distance;
                }
                stirrups.HookChoice=selectedDiameter;
                stirrups.HookIndex=GetDiameterIndex();
                if(!isTextMode) {
                    if(selectedDiameter!=null) stirrups.HookNameAlt=selectedDiameter.GetName();
                }
                stirrups.IsAutoSpacing=this.checkBox1.Checked;
            }
        }
        /// <summary>
        /// Enabling runs LoadData again, which reloads the stored values and creates a new binder.
        /// Disabling touches only the top-level controls, and every one except the group boxes gets
        /// a window background.
        /// </summary>
        public void SetEnabled(bool enabled) {
            if(enabled) {
                foreach(Control control in this.Controls) control.Enabled=true;
                LoadData();
            } else {
                foreach(Control control in this.Controls) {
                    control.Enabled=false;
                    if(!(control is GroupBox)) control.BackColor=SystemColors.Window;
                }
            }
        }
        public void RedrawFooting() {
            UpdatePicture();
        }
        public void NotifyChanged() {
            ControlBinder.Notify((ExtensionHost)ThisExtension,this);
        }
        /// <summary>
        /// The catalog index of the selected shape. It depends on LoadData or comboBox1 having set
        /// selectedShape.
        /// </summary>
        internal int GetSectionIndex() {
            return footingData.Catalog.IndexOfShape(selectedShape);
        }
        int GetBarItemIndex() {
            return selectedShape.IndexOfItem(selectedBarItem);
        }
        int GetAngleIndex() {
            return footingData.Catalog.IndexOfAngle(selectedAngle);
        }
        /// <summary>
        /// Returns the icon index as it is. SaveData stores it in two fields.
        /// </summary>
        int GetImageIndex() {
            return imageIndex;
        }
        int GetDiameterIndex() {
            return footingData.Catalog.IndexOfDiameter(selectedDiameter);
        }
        /// <summary>
        /// Chooses its branch by editBox2.TextBoxMode, not by isTextMode. In combo mode the value
        /// stored in the box is read only when no diameter is selected.
        /// </summary>
        public double GetDiameterValue() {
            if(editBox2.TextBoxMode) {
                return ThisExtension.DFM.GetDataBase(editBox2.EditBox);
            } else {
                if(selectedDiameter!=null) return selectedDiameter.distance; else return ThisExtension.DFM.GetDataBase(editBox2);
            }
        }
        public bool IsStirrupEnabled() {
            return this.checkBox1.Checked;
        }
        /// <summary>
        /// Clears and refills the shape and angle combos and the icon list. comboBox3 is only
        /// cleared here, and FillBarItems refills it when the comboBox1 selection changes.
        /// </summary>
        private void FillCombos() {
            FillImageList();
            this.comboBox1.Items.Clear();
            this.comboBox3.Items.Clear();
            this.comboBox4.Items.Clear();
            // editBox3 shows the bar diameter through the "fi" binding and is always left disabled
            // here.
            this.editBox3.Enabled=false;
            // comboBox3 can be edited only when the footing data needs a rebar update or the
            // product type is STATIC. Otherwise it stays disabled with a window background.
            if(footingData.NeedsRebarUpdate()||((ExtensionHost)ThisExtension).ThisApplication.Context2.Product.Type==Autodesk.REX.Common.REXInterfaceType.STATIC) {
                this.comboBox3.Enabled=true;
            } else {
                this.comboBox3.Enabled=false;
                this.comboBox3.BackColor=SystemColors.Window;
            }
            ReadOnlyCollection<BarBendingShape> shapes=footingData.Catalog.GetShapes();
            this.comboBox1.FillShapes(shapes);
            // Text mode takes the static angle list from the catalog, and combo mode takes the
            // full angle list.
            ReadOnlyCollection<PolarSegment> angles=isTextMode?footingData.Catalog.GetStaticAngles():footingData.Catalog.GetAngles();
            this.comboBox4.FillAngles(angles);
        }
        /// <summary>
        /// Chooses the picture first by footing type, then by column type, then by the sync
        /// variant. For example, a T-section footing with a rectangular column and variant 1 shows
        /// StirrupTSectionRectangle1. Circular columns, and rectangular footings with the default
        /// column type, ignore the variant. A variant other than 0, 1 or 2 leaves the current image
        /// in place.
        /// </summary>
        private void UpdatePicture() {
            ExtensionHost host=(ExtensionHost)ThisExtension;
            ReinforcementSync sync=host.GetReinforcementSync();
            DataGeometry geometry=footingData.Geometry;
            if(geometry.typeFooting==TypeFooting.RECTANGLE) {
                // default(TypeColumn) is the enum's zero value.
                if(geometry.typeColumn==default(TypeColumn)) {
                    pictureBox1.BackgroundImage=Images.StirrupRectangleDefault();
                } else if(geometry.typeColumn==TypeColumn.CIRCLE) {
                    pictureBox1.BackgroundImage=Images.StirrupRectangleCircle();
                } else if(geometry.typeColumn==TypeColumn.RECTANGLE) {
                    if(sync.GetVariant()==0) {
                        pictureBox1.BackgroundImage=Images.StirrupRectangleRectangle0();
                    } else if(sync.GetVariant()==1) {
                        pictureBox1.BackgroundImage=Images.StirrupRectangleRectangle1();
                    } else if(sync.GetVariant()==2) {
                        pictureBox1.BackgroundImage=Images.StirrupRectangleRectangle2();
                    }
                } else if(geometry.typeColumn==TypeColumn.OTHER) {
                    pictureBox1.BackgroundImage=Images.StirrupRectangleOther();
                }
            } else if(geometry.typeFooting==TypeFooting.T_SECTION) {
                if(geometry.typeColumn==default(TypeColumn)) {
                    if(sync.GetVariant()==0) {
                        pictureBox1.BackgroundImage=Images.StirrupTSectionDefault0();
                    } else if(sync.GetVariant()==1) {
                        pictureBox1.BackgroundImage=Images.StirrupTSectionDefault1();
                    } else if(sync.GetVariant()==2) {
                        pictureBox1.BackgroundImage=Images.StirrupTSectionDefault2();
                    }
                } else if(geometry.typeColumn==TypeColumn.CIRCLE) {
                    pictureBox1.BackgroundImage=Images.StirrupTSectionCircle();
                } else if(geometry.typeColumn==TypeColumn.RECTANGLE) {
                    if(sync.GetVariant()==0) {
                        pictureBox1.BackgroundImage=Images.StirrupTSectionRectangle0();
                    } else if(sync.GetVariant()==1) {
                        pictureBox1.BackgroundImage=Images.StirrupTSectionRectangle1();
                    } else if(sync.GetVariant()==2) {
                        pictureBox1.BackgroundImage=Images.StirrupTSectionRectangle2();
                    }
                } else if(geometry.typeColumn==TypeColumn.OTHER) {
                    if(sync.GetVariant()==0) {
                        pictureBox1.BackgroundImage=Images.StirrupTSectionOther0();
                    } else if(sync.GetVariant()==1) {
                        pictureBox1.BackgroundImage=Images.StirrupTSectionOther1();
                    } else if(sync.GetVariant()==2) {
                        pictureBox1.BackgroundImage=Images.StirrupTSectionOther2();
                    }
                } 
            } else if(geometry.typeFooting==TypeFooting.TRAPEZOID) {
                if(geometry.typeColumn==default(TypeColumn)) {
                    if(sync.GetVariant()==0) {
                        pictureBox1.BackgroundImage=Images.StirrupTrapezoidDefault0();
                    } else if(sync.GetVariant()==1) {
                        pictureBox1.BackgroundImage=Images.StirrupTrapezoidDefault1();
                    } else if(sync.GetVariant()==2) {
                        pictureBox1.BackgroundImage=Images.StirrupTrapezoidDefault2();
                    }
                } else if(geometry.typeColumn==TypeColumn.CIRCLE) {
                    pictureBox1.BackgroundImage=Images.StirrupTrapezoidCircle();
                } else if(geometry.typeColumn==TypeColumn.RECTANGLE) {
                    if(sync.GetVariant()==0) {
                        pictureBox1.BackgroundImage=Images.StirrupTrapezoidRectangle0();
                    } else if(sync.GetVariant()==1) {
                        pictureBox1.BackgroundImage=Images.StirrupTrapezoidRectangle1();
                    } else if(sync.GetVariant()==2) {
                        pictureBox1.BackgroundImage=Images.StirrupTrapezoidRectangle2();
                    }
                } else if(geometry.typeColumn==TypeColumn.OTHER) {
                    if(sync.GetVariant()==0) {
                        pictureBox1.BackgroundImage=Images.StirrupTrapezoidOther0();
                    } else if(sync.GetVariant()==1) {
                        pictureBox1.BackgroundImage=Images.StirrupTrapezoidOther1();
                    } else if(sync.GetVariant()==2) {
                        pictureBox1.BackgroundImage=Images.StirrupTrapezoidOther2();
                    }
                } 
            }
        }
        /// <summary>
        /// Refills the item combo from the shape selected in shapeCombo and writes that shape's
        /// diameter to the named binder parameter. If the catalog has no bars, the items stay empty
        /// and the diameter written is 0. With no shape selected, the item combo is only cleared.
        /// </summary>
        private void FillBarItems(ItemComboBox shapeCombo,ItemComboBox itemCombo,BarItem preferredItem,string parameterName) {
            BarBendingShape shape=shapeCombo.GetSelectedItem() as BarBendingShape;
            itemCombo.Items.Clear();
            if(shape!=null) {
                double diameter=0;
                if(footingData.Catalog.GetBarCount()>0) {
                    diameter=shape.GetDiameter();
                    itemCombo.FillItems(shape.GetItems());
                }
                parameterBinder.SetValue(parameterName,diameter);
                // Tries the preferred item first. If nothing ends up selected but items exist, the
                // first one is chosen, so a preferred item missing from the new shape falls back
                // to index 0.
                if(preferredItem!=null&&itemCombo.Items.Count>0) itemCombo.SelectItem(preferredItem);
                if(itemCombo.GetSelectedItem()==null&&itemCombo.Items.Count>0) itemCombo.SelectedIndex=0;
            }
        }
        /// <summary>
        /// Walks the control tree recursively and enables or greys each control according to its
        /// type.
        /// </summary>
        private void SetControlsState(Control.ControlCollection controls,bool enabled) {
            Autodesk.REX.Controls.CREXEditbox.EditBox editBox=null;
            NumericUpDown numericUpDown=null;
            Autodesk.REX.Controls.REXComboBox rexComboBox;
            Label label=null;
            ComboBox comboBox=null;
            foreach(Control control in controls) {
                editBox=control as Autodesk.REX.Controls.CREXEditbox.EditBox;
                numericUpDown=control as NumericUpDown;
                if(numericUpDown!=null) {
                    if(enabled) {
                        numericUpDown.Enabled=enabled;
                        numericUpDown.BackColor=SystemColors.Window;
                    } else {
                        numericUpDown.BackColor=SystemColors.Control;
                        numericUpDown.Enabled=enabled;
                    }
                } else if(editBox!=null) {
                    // The edit box tagged "UC_SectionDiam" (editBox3) never has its Enabled state
                    // changed here, so it keeps the disabled state FillCombos gave it. Only its
                    // disable action switches to Clear when enabling.
                    editBox.OnDisableAction=Autodesk.REX.Controls.CREXEditbox.EditBox.EOnDisable.RestoreCorrect;
                    if(editBox.Tag.ToString()!="UC_SectionDiam") {
                        editBox.Enabled=enabled;
                    } else {
                        if(enabled) editBox.OnDisableAction=Autodesk.REX.Controls.CREXEditbox.EditBox.EOnDisable.Clear;
                    }
                }
                label=control as Label;
                if(label!=null) {
                    if(enabled) {
                        label.ForeColor=SystemColors.ControlText;
                    } else {
                        label.ForeColor=SystemColors.ControlDark;
                    }
                }
                // REXComboBox has its own branch, which styles both the combo and its inner
                // EditBox. While disabled the disable action is Leave, and while enabled it is
                // Clear.
                rexComboBox=control as Autodesk.REX.Controls.REXComboBox;
                if(rexComboBox!=null) {
                    if(enabled) {
                        rexComboBox.Enabled=enabled;
                        rexComboBox.BackColor=SystemColors.Window;                        
                        rexComboBox.OnDisableAction=Autodesk.REX.Controls.Common.EOnDisable.Clear;
                        rexComboBox.EditBox.Enabled=enabled;
                        rexComboBox.EditBox.BackColor=SystemColors.Window;                        
                        rexComboBox.EditBox.OnDisableAction=Autodesk.REX.Controls.Common.EOnDisable.Clear;
                    } else {                        
                        rexComboBox.BackColor=SystemColors.Control;
                        rexComboBox.Enabled=enabled;
                        rexComboBox.OnDisableAction=Autodesk.REX.Controls.Common.EOnDisable.Leave;
                        rexComboBox.EditBox.BackColor=SystemColors.Control;
                        rexComboBox.EditBox.Enabled=enabled;
                        rexComboBox.EditBox.OnDisableAction=Autodesk.REX.Controls.Common.EOnDisable.Leave;
                    }                    
                } else {
                    comboBox=control as ComboBox;
                    if(comboBox!=null) {
                        // A tagged ComboBox (comboBox3) outside text mode only changes colour
                        // here, because its Enabled state is set by FillCombos and
                        // checkBox1_CheckedChanged.
                        if(comboBox.Tag!=null&&!isTextMode) {
                            if(enabled) {
                                comboBox.BackColor=SystemColors.Window;
                            } else {
                                comboBox.BackColor=SystemColors.Control;
                            }
                        } else {
                            if(enabled) {
                                comboBox.Enabled=enabled;
                                comboBox.BackColor=SystemColors.Window;
                            } else {
                                comboBox.BackColor=SystemColors.Control;
                                comboBox.Enabled=enabled;
                            }
                        }
                    }
                }
                // Goes down into containers such as the group boxes, so their children are handled
                // too.
                if(control.Controls.Count>0) SetControlsState(control.Controls,enabled);
            }
        }
        /// <summary>
        /// Unchecking only clears the visible selections. The selected fields keep their values, so
        /// checking the box again puts the same items back. Setting comboBox1 to -1 also empties
        /// comboBox3 through its handler.
        /// </summary>
        private void RestoreSelections() {
            if(this.checkBox1.Checked) {
                if(this.comboBox1.Items.Count>0) comboBox1.SelectItem(selectedShape);
                if(comboBox4.Items.Count>0) comboBox4.SelectItem(selectedAngle);
                if(comboBoxImage1.Items.Count>0) comboBoxImage1.SelectedIndex=imageIndex;
            } else {
                this.comboBox1.SelectedIndex=-1;
                comboBox4.SelectedIndex=-1;
                comboBoxImage1.SelectedIndex=-1;
            }
        }
        public void OnRefreshRequested() {
            RefreshPicture();
        }
        /// <summary>
        /// Pushes selectedDiameter into editBox2 after loading. selectedDiameter is never null
        /// after LoadData. When the stirrup is disabled, combo mode clears the selection, and text
        /// mode leaves the text unchanged.
        /// </summary>
        public void ApplyDiameterValue() {
            if(!isLoaded) return;
            if(IsStirrupEnabled()) {
                if(isTextMode) {
                    ThisExtension.DFM.SetDataBase(this.editBox2.EditBox,this.selectedDiameter.distance);
                } else {
                    if(!footingData.FillHookCombo(editBox2,footingData.Catalog.GetDiameters(),selectedDiameter)) ThisExtension.DFM.SetDataBase(this.editBox2,this.selectedDiameter.distance);
                }
            } else {
                if(!isTextMode) this.editBox2.SelectedIndex=-1;
            }
        }
        /// <summary>
        /// The icon depends on the column type, so the list is rebuilt and the index reset to 0
        /// before the picture is redrawn.
        /// </summary>
        public void ResetShapeSelection() {
            if(!isLoaded) return;
            FillImageList();
            imageIndex=0;
            if(this.comboBoxImage1.Items.Count>0) this.comboBoxImage1.SelectedIndex=imageIndex;
            RefreshPicture();
        }
        private void RefreshPicture() {
            UpdatePicture();
        }
        /// <summary>
        /// Always holds exactly one icon, circular or rectangular by column type, and one combo
        /// item that points at image 0.
        /// </summary>
        private void FillImageList() {
            this.imageList1.Images.Clear();
            if(footingData.Geometry.typeColumn==TypeColumn.CIRCLE) {
                this.imageList1.Images.Add(Images.StirrupIconCircle());
            } else {
                this.imageList1.Images.Add(Images.StirrupIconRectangle());
            }
            comboBoxImage1.Items.Clear();
            comboBoxImage1.SetImageList(imageList1);
            comboBoxImage1.Items.Add(new REX.Common.Engine.Controls.ImageComboItem(0));
        }
        private void OnBinderValueChanged(object sender,int index,string name) {

        }
        private void OnBinderValueReset(object sender,int index) {

        }
        /// <summary>
        /// A cleared selection (-1) keeps the last shape but still calls FillBarItems. With no
        /// shape selected, that only empties comboBox3. Each call also writes the shape's diameter
        /// to "fi".
        /// </summary>
        private void comboBox1_SelectedIndexChanged(object sender,EventArgs e) {
            if(this.comboBox1.SelectedIndex>=0) {
                this.selectedShape=this.comboBox1.GetSelectedItem() as BarBendingShape;
            }
            FillBarItems(this.comboBox1,this.comboBox3,selectedBarItem,"fi");
        }
        private void comboBox4_SelectedIndexChanged(object sender,EventArgs e) {
            if(this.comboBox4.SelectedIndex>=0) {
                this.selectedAngle=this.comboBox4.GetSelectedItem() as PolarSegment;
            }
        }
        private void comboBox3_SelectedIndexChanged(object sender,EventArgs e) {
            if(this.comboBox3.SelectedIndex>=0) {
                selectedBarItem=this.comboBox3.GetSelectedItem() as BarItem;
            }
        }
        private void comboBoxImage1_SelectedIndexChanged(object sender,EventArgs e) {
            if(comboBoxImage1.SelectedIndex>=0) {
                imageIndex=comboBoxImage1.SelectedIndex;
            }
        }
        /// <summary>
        /// The order matters. Controls are enabled or greyed first, then the selections are
        /// restored or cleared, then the diameter is reapplied. comboBox3 is forced off when
        /// checked, and the sync updates last. During LoadData, ApplyDiameterValue returns early
        /// because isLoaded is still false.
        /// </summary>
        private void checkBox1_CheckedChanged(object sender,EventArgs e) {
            SetControlsState(this.Controls,checkBox1.Checked);
            RestoreSelections();
            ApplyDiameterValue();
            if(checkBox1.Checked) this.comboBox3.Enabled=false;
            ReinforcementSync sync=((ExtensionHost)ThisExtension).GetReinforcementSync();
            sync.Update();
        }
        /// <summary>
        /// Takes the catalog diameter at the same position as the combo index. This relies on the
        /// combo being filled from GetDiameters() in catalog order.
        /// </summary>
        private void editBox2_SelectedIndexChanged(object sender,EventArgs e) {
            if(isLoaded&&!editBox2.TextBoxMode) {
                if(editBox2.SelectedIndex>=0) {
                    selectedDiameter=footingData.Catalog.GetDiameter(editBox2.SelectedIndex);
                }
            }
        }
        /// <summary>
        /// Values at or below 0.0001 are ignored, so the previous selectedDiameter stays. For
        /// example, a typed 0 changes nothing. A valid value replaces the selection with an unnamed
        /// distance.
        /// </summary>
        private void editBox2_TextChanged(object sender,EventArgs e) {
            if(isLoaded) {
                if(isTextMode) {
                    double diameter=ThisExtension.DFM.GetDataBase(editBox2.EditBox);
                    if(diameter>0.0001) {
                        selectedDiameter=new NamedDistance("",ThisExtension.DFM.GetDataBase(this.editBox2.EditBox));
                    }
                } else {
                    double diameter=ThisExtension.DFM.GetDataBase(editBox2);
                    if(diameter>0.0001) selectedDiameter=new NamedDistance("",ThisExtension.DFM.GetDataBase(this.editBox2));
                }
            }
        }
    }
}
