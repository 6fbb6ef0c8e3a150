using Autodesk.REX.Common;
using REX.Common;
using REX.Common.Robot.Layout;
using System;
using System.ComponentModel;
using System.Drawing;
using System.Windows.Forms;
using REX.DSteelConnColumnB.Resources.Strings;
using REX.DSteelConnColumnB.Resources.Dialogs.Revit;
using ColumnBaseJoint;

namespace REX.DSteelConnColumnB.Resources.Dialogs
{
  public class MainForm : REXExtensionForm {
    private IContainer components;
    private Button ButtonOK;
    private Button ButtonCancel;
    private Panel Buttons;
    private Button ButtonClose;
    private LinkLabel Help;
    private LinkLabel About;
    private Panel MainPanel;
    private Button ButtonApply;

    public MainForm() {}

    public MainForm(REXExtension Ext) : base(Ext) {
      InitializeComponent();

      if (base.ThisExtension.ThisApplication.Context2.Product.Type != REXInterfaceType.META) {
        ButtonApply.Hide();
        return;
      }
      About.Visible = false;
    }

    protected override void Dispose(bool disposing) {
      if (disposing && components != null) {
        components.Dispose();
      }
      base.Dispose(disposing);
    }
    private void InitializeComponent()
    {
        System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(MainForm));
        this.ButtonOK = new System.Windows.Forms.Button();
        this.ButtonCancel = new System.Windows.Forms.Button();
        this.Buttons = new System.Windows.Forms.Panel();
        this.ButtonApply = new System.Windows.Forms.Button();
        this.About = new System.Windows.Forms.LinkLabel();
        this.Help = new System.Windows.Forms.LinkLabel();
        this.ButtonClose = new System.Windows.Forms.Button();
        this.MainPanel = new System.Windows.Forms.Panel();
        this.Buttons.SuspendLayout();
        this.SuspendLayout();
        // 
        // ButtonOK
        // 
        resources.ApplyResources(this.ButtonOK, "ButtonOK");
        this.ButtonOK.DialogResult = System.Windows.Forms.DialogResult.OK;
        this.ButtonOK.Name = "ButtonOK";
        this.ButtonOK.UseVisualStyleBackColor = true;
        this.ButtonOK.Click += new System.EventHandler(this.ButtonOK_Click);
        // 
        // ButtonCancel
        // 
        resources.ApplyResources(this.ButtonCancel, "ButtonCancel");
        this.ButtonCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel;
        this.ButtonCancel.Name = "ButtonCancel";
        this.ButtonCancel.UseVisualStyleBackColor = true;
        // 
        // Buttons
        // 
        this.Buttons.Controls.Add(this.ButtonApply);
        this.Buttons.Controls.Add(this.About);
        this.Buttons.Controls.Add(this.Help);
        this.Buttons.Controls.Add(this.ButtonClose);
        this.Buttons.Controls.Add(this.ButtonCancel);
        this.Buttons.Controls.Add(this.ButtonOK);
        resources.ApplyResources(this.Buttons, "Buttons");
        this.Buttons.Name = "Buttons";
        // 
        // ButtonApply
        // 
        resources.ApplyResources(this.ButtonApply, "ButtonApply");
        this.ButtonApply.Name = "ButtonApply";
        this.ButtonApply.UseVisualStyleBackColor = true;
        this.ButtonApply.Click += new System.EventHandler(this.ButtonApply_Click);
        // 
        // About
        // 
        resources.ApplyResources(this.About, "About");
        this.About.Name = "About";
        this.About.TabStop = true;
        this.About.LinkClicked += new System.Windows.Forms.LinkLabelLinkClickedEventHandler(this.About_Click);
        // 
        // Help
        // 
        resources.ApplyResources(this.Help, "Help");
        this.Help.Name = "Help";
        this.Help.TabStop = true;
        this.Help.LinkClicked += new System.Windows.Forms.LinkLabelLinkClickedEventHandler(this.Help_Click);
        // 
        // ButtonClose
        // 
        resources.ApplyResources(this.ButtonClose, "ButtonClose");
        this.ButtonClose.DialogResult = System.Windows.Forms.DialogResult.Cancel;
        this.ButtonClose.Name = "ButtonClose";
        this.ButtonClose.UseVisualStyleBackColor = true;
        this.ButtonClose.Click += new System.EventHandler(this.ButtonClose_Click);
        // 
        // MainPanel
        // 
        resources.ApplyResources(this.MainPanel, "MainPanel");
        this.MainPanel.Name = "MainPanel";
        // 
        // MainForm
        // 
        this.AcceptButton = this.ButtonApply;
        resources.ApplyResources(this, "$this");
        this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
        this.CancelButton = this.ButtonClose;
        this.Controls.Add(this.MainPanel);
        this.Controls.Add(this.Buttons);
        this.Name = "MainForm";
        this.Move += new System.EventHandler(this.OnMove);
        this.FormClosing += new System.Windows.Forms.FormClosingEventHandler(this.OnFormClosing);
        this.Buttons.ResumeLayout(false);
        this.Buttons.PerformLayout();
        this.ResumeLayout(false);

    }

    private void ButtonApply_Click(object sender, EventArgs e) {
      DialogResult = DialogResult.None;
      var command = new REXCommand(REXCommandType.CalculateAndShowResults);
      ThisExtension.Command(ref command);
    }

    private void ButtonOK_Click(object sender, EventArgs e) {
      var command = new REXCommand(REXCommandType.CalculateAndAccept);
      ThisExtension.Command(ref command);
      DialogResult = DialogResult.OK; // after the command: Mono closes a modal form as soon as its DialogResult is set
    }

    private void ButtonClose_Click(object sender, EventArgs e) {
      DialogResult = DialogResult.Cancel;
      var command = new REXCommand(REXCommandType.CheckUserJoin) { CommandObject = false };
      ThisExtension.Command(ref command);
    }

    private void OnFormClosing(object sender, FormClosingEventArgs e) {
      DialogResult = DialogResult.Cancel;
      var command = new REXCommand(REXCommandType.CheckUserJoin) { CommandObject = true };
      if ((bool) ThisExtension.Command(ref command)) {
        e.Cancel = false;
      } else {
        e.Cancel = true;
      }
    }

    private void Help_Click(object sender, LinkLabelLinkClickedEventArgs e) {
      var command = new REXCommand(REXCommandType.OpenHelp);
      ThisExtension.Command(ref command);
    }

    private void About_Click(object sender, LinkLabelLinkClickedEventArgs e) {
      var command = new REXCommand(REXCommandType.OpenAbout);
      ThisExtension.Command(ref command);
    }

    private void OnMove(object sender, EventArgs e) {
      if (this.ThisApplication.Context2.Product.Type == REXInterfaceType.META) {
        var ext = (ColumnBaseExtension) ThisExtension;
        ext.ThisData.Global.Location.X = this.Location.X;
        ext.ThisData.Global.Location.Y = this.Location.Y;
        RobotLayout.DialogLocation(ext.RobotFactoryAccess.GetApplication(), ref ext.ThisData.Global.Location, true);
      }
    }
  }
}
