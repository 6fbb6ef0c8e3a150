/*
 * Shows a joint connection's number and name in two editable combo boxes and writes the user's
 * edits back to that connection. SetLayout has to run first to take the Robot application from the
 * extension; until then SetDialog and UpdateJointsNoName return at once and JointInfo stays null.
 * SetDialog fetches the connection info, refills both lists from every connection in the project
 * and selects the current values. SetData copies the typed number and name into that same info
 * object and sets its type to I_JJT_NONE when either differs, which is what WasChanged reports.
 */
using System;
using System.ComponentModel;
using System.Drawing;
using System.Windows.Forms;

namespace REX.Common.Robot.Components
{
    public class UserControlJointNoName : REXExtensionControl
    {
        private System.ComponentModel.IContainer components;
        private System.Windows.Forms.Label NameLabel;
        private System.Windows.Forms.ComboBox NameComboBox;
        private System.Windows.Forms.ComboBox NumberComboBox;
        private System.Windows.Forms.Label NumberLabel;
        private System.Windows.Forms.Label label1;
        private System.Windows.Forms.Label label2;

        /// <summary>
        /// Extension passed to the constructor; SetLayout reads the Robot application from it.
        /// </summary>
        private REXExtension ReXExtension;
        private RobotOM.RobotApplication m_Robot;
        /// <summary>
        /// Connection info fetched by SetDialog; SetData edits this object, and JointInfo and
        /// WasChanged expose it.
        /// </summary>
        private RobotOM.RJointConnectionInfo m_ConnInfo;

        public UserControlJointNoName(REXExtension Ext)
            : base(Ext)
        {
            this.InitializeComponent();
            ReXExtension= Ext;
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
            System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(UserControlJointNoName));
            this.NameLabel = new System.Windows.Forms.Label();
            this.NameComboBox = new System.Windows.Forms.ComboBox();
            this.NumberComboBox = new System.Windows.Forms.ComboBox();
            this.NumberLabel = new System.Windows.Forms.Label();
            this.label1 = new System.Windows.Forms.Label();
            this.label2 = new System.Windows.Forms.Label();
            this.SuspendLayout();
            // 
            // NameLabel
            // 
            resources.ApplyResources(this.NameLabel, "NameLabel");
            this.NameLabel.Name = "NameLabel";
            // 
            // NameComboBox
            // 
            this.NameComboBox.FormattingEnabled = true;
            resources.ApplyResources(this.NameComboBox, "NameComboBox");
            this.NameComboBox.Name = "NameComboBox";
            // 
            // NumberComboBox
            // 
            this.NumberComboBox.FormattingEnabled = true;
            resources.ApplyResources(this.NumberComboBox, "NumberComboBox");
            this.NumberComboBox.Name = "NumberComboBox";
            // 
            // NumberLabel
            // 
            resources.ApplyResources(this.NumberLabel, "NumberLabel");
            this.NumberLabel.Name = "NumberLabel";
            // 
            // label1
            // 
            resources.ApplyResources(this.label1, "label1");
            this.label1.Name = "label1";
            // 
            // label2
            // 
            resources.ApplyResources(this.label2, "label2");
            this.label2.Name = "label2";
            // 
            // UserControlJointNoName
            // 
            resources.ApplyResources(this, "$this");
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.Controls.Add(this.label2);
            this.Controls.Add(this.NameLabel);
            this.Controls.Add(this.NameComboBox);
            this.Controls.Add(this.NumberComboBox);
            this.Controls.Add(this.label1);
            this.Controls.Add(this.NumberLabel);
            this.Name = "UserControlRobotJointNoName";
            this.ResumeLayout(false);
            this.PerformLayout();
        }

        public RobotOM.RJointConnectionInfo JointInfo
        {
            get { return m_ConnInfo; }
        }


        public bool WasChanged
        {
            get
            {
                // True once SetData has changed the number or the name, because both branches set
                // Type to I_JJT_NONE; also true if the fetched connection already had that type.
                return m_ConnInfo != null && m_ConnInfo.Type == RobotOM.IRJointConnectionType.I_JJT_NONE;
            }
        }

        /// <summary>
        /// Appends without clearing and skips entries FindStringExact already finds, so repeat
        /// calls add only new numbers and names; SetDialog clears the lists before calling it.
        /// </summary>
        public void UpdateJointsNoName()
        {

            if (m_Robot == null) return;
            //Собираем все названия в соединениях

            //формируем коллекцию из соединений
            RobotOM.RJointConnectionServer jcs = m_Robot.Project.Connections;

            RobotOM.RJointConnectionInfo ci;

            RobotOM.IRobotNumbersArray arr = jcs.GetAllNumbers();

            // The numbers array is read 1-based, from 1 through Count inclusive.
            for (int i = 1; i <= arr.Count; i++)
            {
                int curIndex = arr.Get(i);

                ci = jcs.GetInfo(curIndex);

                if (ci != null)
                {
                    //Если такой номер не содержится в списке NumberComboBox 

                    if (NumberComboBox.FindStringExact(ci.Number.ToString()) < 0)
                    {
                        //добавляем информацию из этого соединения в списки
                        NumberComboBox.Items.Add(ci.Number);
                    }

                    if (NameComboBox.FindStringExact(ci.Name) < 0)
                    {
                        NameComboBox.Items.Add(ci.Name);
                    }
                }
            }
        }

        public void SetLayout()
        {

            m_Robot = ReXExtension.Robot.RobotApplication as RobotOM.RobotApplication;

        }

        public void SetDialog()
        {

            if (m_Robot == null)
                return;

            RobotOM.RJointConnectionServer jcs = m_Robot.Project.Connections;

            // If this returns null, the lists are still refilled but nothing is selected, and
            // SetData then does nothing.
            m_ConnInfo = jcs.GetInfo(-1);

            // Cleared first so that entries from an earlier call do not stay in the lists.
            NumberComboBox.Items.Clear();
            NameComboBox.Items.Clear();

            UpdateJointsNoName();


            if (m_ConnInfo != null)
            {
                //устанавливаем текущее значение в комбо-бокс
                NumberComboBox.SelectedItem = m_ConnInfo.Number;
                NameComboBox.SelectedItem = m_ConnInfo.Name;
            }
        }




        /// <summary>
        /// Example: the number box shows "12" and the connection holds 7, so Number becomes 12,
        /// Type becomes I_JJT_NONE, and 12 is added and selected if it is not yet listed; the name
        /// is then checked the same way on its own.
        /// </summary>
        public void SetData()
        {
            //Считывание с диалога
            if (m_ConnInfo != null)
            {

                // Empty or non-numeric text leaves the connection's number as it is.
                int number;
                if (!Int32.TryParse(NumberComboBox.Text, out number))
                    number = m_ConnInfo.Number;
                string name = NameComboBox.Text;


                //проверяем на уже инициализированую информацию о соединение (если было изменено имя или номер)
                if (m_ConnInfo.Number != number)
                {
                    m_ConnInfo.Number = number;
                    m_ConnInfo.Type = RobotOM.IRJointConnectionType.I_JJT_NONE;

                    //добавляем в основные списки

                    if (NumberComboBox.FindStringExact(number.ToString()) < 0)
                    {
                        NumberComboBox.Items.Add(number);
                        NumberComboBox.SelectedItem = number;
                    }

                }



                // string.Equals is ordinal and case-sensitive, so "a" against "A" counts as a
                // change, and a null stored name always counts as one.
                if (!name.Equals(m_ConnInfo.Name))
                {
                    m_ConnInfo.Name = name;
                    m_ConnInfo.Type = RobotOM.IRJointConnectionType.I_JJT_NONE;

                    if (NameComboBox.FindStringExact(name) < 0)
                    {
                        NameComboBox.Items.Add(name);
                        NameComboBox.SelectedItem = name;
                    }
                }

            }
        }
    }
}
