/*
 * Edits one joint profile through a section button and a material drop-down, in SteelConn or
 * LTFrame3D mode. SetParameters or the constructor supplies the extension and component type.
 * SetupDialog takes the Robot application, the shared SectionParams and the refresh delegate.
 * SetDialog(profile, info) binds the profile and connection, fills the materials, and shows the
 * section name and material from SectionParams. SetData copies the button text and combo text back
 * into that SectionParams. Only in SteelConn mode does the button open the Robot component editor,
 * read the section again and call the delegate.
 */
using System;
using System.Collections.Generic;
using System.Windows.Forms;
using System.Drawing;
using REX.Common.Robot.Tools;
using ControlUnitHelpers;

namespace REX.Common.Robot.Components
{
    /// <summary>
    /// Класс описывает встраиваемый на диалоговое окно пользовательский контрол, позволяющий пользователю
    /// выбирать тип профиля и его материал.
    /// </summary>
    public class UserCtrlProfile : REXExtensionControl
    {
        //режим контрола (для работы в качестве 3-D фрейма он будет отличаться)
        public enum ControlMode
        {
            /// <summary>
            /// Value 0 is the enum default, so the parameterless constructor leaves the control in
            /// SteelConn mode.
            /// </summary>
            SteelConn = 0,
            LTFrame3D = 1
        }

        private System.ComponentModel.IContainer components;
        public System.Windows.Forms.Button sectionButton;
        public System.Windows.Forms.ComboBox materialCombo;

        private ControlMode m_ControlMode;
        /// <summary>
        /// The public field and the Section property refer to the same object; SetupDialog replaces
        /// it with the caller's section.
        /// </summary>
        public SectionParams m_Section;
        private RobotOM.RJointProfile m_SectProfA;
        private RobotOM.RobotApplication m_Robot;
        private RobotOM.RJointConnectionInfo m_ConnInfo;
        private RobotOM.IRJointComponentType m_ComponentType;
        private SetDialogDelegate SetDialogDelegate;

        public UserCtrlProfile(ControlMode controlMode_, REXExtension Ext)
            : base(Ext)
        {
            m_ControlMode = controlMode_;

            //Задать начальные значения прокатного сечения и материала для контрола

            if (m_ControlMode == ControlMode.LTFrame3D)
            {
                // In LTFrame3D mode the Robot application and an empty section are set up at once,
                // so SetDialog has a name and a material to show before any section is passed in.
                m_Robot = this.ThisExtension.Robot.RobotApplication as RobotOM.RobotApplication;

                Section = new SectionParams();
                Section.name = "";
                Section.materialName = "";
            }
            InitializeComponent();
        }

        /// <summary>
        /// Конструктор для совместимости 
        /// </summary>
        public UserCtrlProfile()
        {
            // The mode stays SteelConn and m_Section stays null until SetupDialog supplies one.
            InitializeComponent();
        }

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
            System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(UserCtrlProfile));
            this.sectionButton = new System.Windows.Forms.Button();
            this.materialCombo = new System.Windows.Forms.ComboBox();
            this.SuspendLayout();
            // 
            // sectionButton
            // 
            resources.ApplyResources(this.sectionButton, "sectionButton");
            this.sectionButton.Name = "sectionButton";
            this.sectionButton.UseVisualStyleBackColor = true;
            this.sectionButton.Click += new System.EventHandler(this.sectionButton_Click);
            // 
            // materialCombo
            // 
            this.materialCombo.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
            this.materialCombo.FormattingEnabled = true;
            resources.ApplyResources(this.materialCombo, "materialCombo");
            this.materialCombo.Name = "materialCombo";
            // 
            // UserCtrlProfile
            // 
            resources.ApplyResources(this, "$this");
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.Controls.Add(this.materialCombo);
            this.Controls.Add(this.sectionButton);
            this.Name = "UsrCtrlProfile";
            this.ResumeLayout(false);
        }

        //Профиль (уголок, двутавр, швеллер, круг)
        public SectionParams Section
        {
            get { return m_Section; }
            set { m_Section = value; }
        }

        //Данные о профиле
        public RobotOM.RJointProfile Profile
        {
            get { return m_SectProfA; }
            set
            {
                // Only material and section are copied into the existing profile object, so
                // SetDialog must have bound m_SectProfA first; angle and bar number are left as
                // they are.
                m_SectProfA.Material = value.Material;
                m_SectProfA.Section = value.Section;
            }
        }

        //Тип компонента
        public RobotOM.IRJointComponentType Type
        {
            get { return m_ComponentType; }
            set { m_ComponentType = value; }
        }

        //установка режима работы
        public void SetParameters(REXExtension Ext, RobotOM.IRJointComponentType type)
        {
            ThisExtension = Ext;
            m_ComponentType = type;
        }

        #region Обобщение

        internal void SetupDialog(SectionParams LayourtSection, SetDialogDelegate Sddel)
        {
            //применяем к контролу названия единиц измерения
            ControlExtensions.ApplyUnitNamesToUserControl(ThisExtension, this);

            
            // Overwrites the application taken in the constructor, in both modes.
            m_Robot = this.ThisExtension.Robot.RobotApplication as RobotOM.RobotApplication;

            this.m_Section = LayourtSection;

            this.SetDialogDelegate = Sddel;
        }

        public void SetDialog()
        {

        }

        //Создание диалога на основе текущего окна ввода
        public void SetDialog(RobotOM.RJointProfile profile, RobotOM.RJointConnectionInfo JointInfo)
        {
            //ссылка на данные о профиле и соединении, с которым работает диалог
            m_SectProfA = profile;
            m_ConnInfo = JointInfo;

            string[] materials = new string[1];

            // The array is passed by ref for LoadSteelMaterials to fill; AddRange then adds
            // whatever it holds.
            RobotDataManagers.LoadSteelMaterials(ref materials, m_Robot);
            materialCombo.Items.Clear();

            //заполняем список материалов
            materialCombo.Items.AddRange(materials);

            string material;

            int index = 0;

            sectionButton.Text = m_Section.name;

            material = m_Section.materialName;

            index = materialCombo.Items.IndexOf(material);

            // A material that is not in the loaded list is appended and selected, so the stored
            // value is always shown; for example, a missing "S235" goes to the end of the list and
            // becomes the selection.
            if (index < 0)
            {
                materialCombo.Items.Add(material);
                materialCombo.SelectedIndex = materialCombo.Items.IndexOf(material);
            }
            else
            {
                materialCombo.SelectedIndex = index;
            }

        }

        //получение данных с диалога
        public void SetData()
        {
            // Writes into the shared SectionParams that the parent control and the delegate read;
            // with a DropDownList, Text is the selected item.
            m_Section.materialName = materialCombo.Text;
            m_Section.name = sectionButton.Text;

        }

        #endregion Обобщение

        #region Инструментарий для рабты с профилем

        //для установки профиля
        private void sectionButton_Click(object sender, EventArgs e)
        {

            // In LTFrame3D mode the button does nothing.
            if (m_ControlMode == ControlMode.SteelConn)
            {
                m_SectProfA.EditComponent(m_ComponentType);

                // Needs m_ConnInfo from SetDialog, since the connection's node and definition type
                // select the data to read.
                RobotDataManagers.ReadSectionData(m_ConnInfo.Node, m_SectProfA, ref m_Section, m_Robot, this.ThisExtension.Units, m_ConnInfo.DefType);

                // The material text is saved before the delegate runs and restored after it, so
                // the user's choice is kept whatever the delegate does to the combo; with a
                // DropDownList, setting Text selects only an item that matches.
                string temp = materialCombo.Text;

                SetDialogDelegate();

                materialCombo.Text = temp;
            }
        }

        #endregion Установка профиля
    }
}
