namespace ReinforcementBars
{
    internal partial class BarsPanel
    {
        private System.ComponentModel.IContainer components;

        private System.Windows.Forms.GroupBox groupBox1;
        private System.Windows.Forms.GroupBox groupBox2;
        private System.Windows.Forms.Label label1;
        private ComboBinding.BindableComboBox uc_CMB_Type;
        private System.Windows.Forms.Label label2;
        private ComboBinding.BindableComboBox uc_Bar_Main;
        private ComboBinding.BindableComboBox uc_Rebar_Shear;
        private System.Windows.Forms.Label label4;
        private System.Windows.Forms.Label label7;
        private System.Windows.Forms.Label label12;
        private System.Windows.Forms.Label label11;
        private System.Windows.Forms.Label label9;
        private System.Windows.Forms.Label label13;
        private System.Windows.Forms.Label label8;
        private System.Windows.Forms.Label label16;
        private System.Windows.Forms.Label label19;
        private System.Windows.Forms.Label label18;
        private System.Windows.Forms.Label label17;
        private ComboBinding.BindableComboBox uc_CMB_Bar_Closed_start;
        private System.Windows.Forms.Label label20;
        private System.Windows.Forms.Label label5;
        private Autodesk.REX.Controls.REXPictureBox pictureBox1;
        private ImageComboControls.ImageComboBox comboBoxImage1;
        private System.Windows.Forms.Label label6;
        private ComboBinding.BindableComboBox uc_CMB_Bar_Ties;
        private System.Windows.Forms.Label label27;
        private ComboBinding.BindableComboBox uc_CMB_Bar_Closed_middle;
        private System.Windows.Forms.ImageList imageList1;
        private System.Windows.Forms.Label label29;
        private System.Windows.Forms.Label label31;
        private ComboBinding.BindableComboBox uc_CMB_ShearDiam;
        private Autodesk.REX.Controls.CREXEditbox.EditBox uc_SectionDiam;
        private Autodesk.REX.Controls.CREXEditbox.EditBox uc_Coeff;
        private Autodesk.REX.Controls.CREXEditbox.EditBox uc_ReinfMain_Diameter;
        private System.Windows.Forms.NumericUpDown uc_BarMain_Count;
        private System.Windows.Forms.NumericUpDown uc_BarShear_Count;
        private System.Windows.Forms.NumericUpDown uc_ReinfShear_StartNumber;
        private System.Windows.Forms.Label label3;
        private System.Windows.Forms.Label label23;
        private Autodesk.REX.Controls.CREXEditbox.EditBox uc_L1Val;
        private REX.Common.Engine.Controls.REXIndexLabel uc_L1Label;
        private REX.Common.Engine.Controls.REXIndexLabel uc_L2Label;
        private Autodesk.REX.Controls.CREXEditbox.EditBox uc_L2Val;
        private REX.Common.Engine.Controls.REXIndexLabel uc_L3Label;
        private Autodesk.REX.Controls.CREXEditbox.EditBox uc_L3Val;
        private System.Windows.Forms.Label label10;
        private ComboBinding.BindableComboBox uc_CMB_Bar_Closed_end;
        private PlainUnitModel.RebarHook topBarPreset;
        private RebarModel.BarSet topDiameter;
        private GroupedUnitModel.RebarBend topBarSelected;
        private PlainUnitModel.RebarHook mountPreset;
        private RebarModel.BarSet bottomDiameter;
        private GroupedUnitModel.RebarBend bottomBarSelected;
        private PlainUnitModel.RebarHook stirrupPreset;
        private PlainUnitModel.RebarHook tiePreset;
        private int comboImages;
        private ReinforcedColumn.ColumnReinforcementData Rudsection;
        private DimensionEditing.DimensionManager edit_Boxes;
        private bool canSetValues;
        private bool isThisRevit;
    }
}
