/*
 * Wraps the labelled profile editor together with a member-number combo that is used when a joint
 * connection does not have the standard definition type. SetupDialog stores the section and the
 * refresh delegate and passes both to the inner editor. SetConnection then binds the profile and
 * the connection; for a non-standard definition it shows the member combo and disables the inner
 * editor. SetSecondProfile adds a second profile whose bar number becomes the combo's second
 * entry. allow_changing is raised while code fills the combo, so the selection handler does not
 * swap profiles during setup.
 */
using System;
using System.Windows.Forms;
using REX.Common.Robot.Tools;
using REX.Common.Robot.Components;
using ControlUnitHelpers;

namespace REX.Common.Robot.Components
{
	
	public class UserControlRobotElemWithLabels:REXExtensionControl
	{
		private System.ComponentModel.IContainer components;
		public System.Windows.Forms.Label memberLabel;
		public UserCtrlProfileWithLabels usrCtrlProfileLabels;
		public System.Windows.Forms.ComboBox memberNoComboBox;
		
		private RobotOM.RJointConnectionInfo m_ConnInfo;
		private RobotOM.RJointProfile m_SectProfA;
		private RobotOM.RJointProfile m_SectProfB;
		private SectionParams m_SectionA;
		private SectionParams m_SectionB;
		/// <summary>
		/// Decides whether ComboBox_BarNumber lists the second profile's bar; SetConnection resets
		/// it to false.
		/// </summary>
		private bool second_profile_mode;
		private SetDialogDelegate SetDialogDelegate;
		/// <summary>
		/// True while code fills the combo; the selection handler returns early while it is set.
		/// </summary>
		private bool allow_changing;
		private RobotOM.RobotApplication m_Robot;
		private REXUnits m_Units;
		
		#region Определения, конструкторы, поля и свойства класса
		public UserControlRobotElemWithLabels(REXExtension Ext,RobotOM.IRJointComponentType type):base(Ext)
		{
			
			
			InitializeComponent();
			// Gives the inner editor its extension and component type; the parameterless
			// constructor leaves both unset.
			usrCtrlProfileLabels.SetParameters(Ext,type);
			
		}
		
		public UserControlRobotElemWithLabels() {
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
			System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(UserControlRobotElemWithLabels));
			this.usrCtrlProfileLabels = new UserCtrlProfileWithLabels();
			this.memberLabel = new System.Windows.Forms.Label();
			this.memberNoComboBox = new System.Windows.Forms.ComboBox();
			this.SuspendLayout();
			// 
			// usrCtrlProfileLabels
			// 
			resources.ApplyResources(this.usrCtrlProfileLabels, "usrCtrlProfileLabels");
			this.usrCtrlProfileLabels.Name = "usrCtrlProfileLabels";
			this.usrCtrlProfileLabels.ThisExtension = null;
			// 
			// memberLabel
			// 
			resources.ApplyResources(this.memberLabel, "memberLabel");
			this.memberLabel.Name = "memberLabel";
			this.memberLabel.UseWaitCursor = true;
			// 
			// memberNoComboBox
			// 
			this.memberNoComboBox.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
			this.memberNoComboBox.FormattingEnabled = true;
			resources.ApplyResources(this.memberNoComboBox, "memberNoComboBox");
			this.memberNoComboBox.Name = "memberNoComboBox";
			this.memberNoComboBox.SelectedIndexChanged += new System.EventHandler(this.memberNoComboBox_SelectedIndexChanged);
			// 
			// UserControlRobotElemWithLabels
			// 
			resources.ApplyResources(this, "$this");
			this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
			this.Controls.Add(this.memberNoComboBox);
			this.Controls.Add(this.usrCtrlProfileLabels);
			this.Controls.Add(this.memberLabel);
			this.Name = "UserControlRobotElemWithLabels";
			this.ResumeLayout(false);
		}
		#endregion
		
		
		#region Инструменты для работы с контролом "профиль" (изменение данных, дополнительный профиль)
		
		//Поддержка второго профиля
		public void SetSecondProfile(SectionParams section,RobotOM.RJointProfile profile,RobotOM.RobotApplication RobotApp, REXUnits units) {
			second_profile_mode=true;
			allow_changing=true;
			//устанавливаем второй профиль
			m_SectProfB=profile;
			m_SectionB=section;
			
			//устанавливаем необходимые для чтения данных данные
			m_Robot=RobotApp;
			m_Units=units;
			
			ComboBox_BarNumber();
			// Lowered after filling, so any later selection by the user runs the swap in the
			// handler.
			allow_changing=false;	//Уже показали - больше не трогать
		}
		#endregion
		
		#region Вступление...Далее - начинается работа с диалоговыми окнами

		
		//сюда передается делегат на метод обновления дназначенных для редактирования данных
		internal void SetupDialog(SectionParams LayourtSection,SetDialogDelegate Sddel) {
			
			ControlExtensions.ApplyUnitNamesToUserControl(ThisExtension,this);
			
			this.m_SectionA=LayourtSection;
			
			this.SetDialogDelegate=Sddel;

			
			// The same SectionParams object and delegate are shared with the inner editor, so both
			// read and write one section.
			usrCtrlProfileLabels.SetupDialog(LayourtSection,Sddel);
								
		}
		
		//основаня инициализация, ля данных соединения
		internal void SetConnection(RobotOM.RJointProfile profile,RobotOM.RJointConnectionInfo JointInfo) {
			
			allow_changing=true;
			
			//ссылка на данные о профиле и соединении, с которым работает диалог
			m_ConnInfo=JointInfo;
			m_SectProfA=profile;
			second_profile_mode=false;
			
			usrCtrlProfileLabels.SetDialog(m_SectProfA, m_ConnInfo);
			
			//Если соединение не вставить в стандартное
			if (m_ConnInfo!=null && m_ConnInfo.DefType!=RobotOM.IRJointConnectionDefType.I_JJCDT_STANDARD) {
				
				
				//делаем видимыми элементы выбора вставленных профилей
				memberLabel.Show();
				memberNoComboBox.Show();
				
				//инициализируем выбор профилей
				ComboBox_BarNumber();

				
				//делаем недоступными элементы стандартного выбора профиля
				usrCtrlProfileLabels.Enabled=false;
				
			}
			else
			{
				//иначе все наоборот
				memberLabel.Hide();
				// Also reached when m_ConnInfo is null, so a missing connection gets the standard
				// editor.
				memberNoComboBox.Hide();
				
				usrCtrlProfileLabels.Enabled=true;
			}
			
			allow_changing=false;
			
		}
		//заполнение второго комбо-бокса
		private void ComboBox_BarNumber() {
			//очищаем колекцию
			memberNoComboBox.Items.Clear();
			
			//первый уровень
			memberNoComboBox.Items.Add(m_SectProfA.BarNumber.ToString());
			// Selecting index 0 raises SelectedIndexChanged, but both callers have allow_changing
			// set at this point, so the handler ignores it; the second bar is appended after the
			// selection is made.
			memberNoComboBox.SelectedIndex=0;
			
			//второй
			if (second_profile_mode)
				memberNoComboBox.Items.Add(m_SectProfB.BarNumber.ToString());
			
		}
		
		//обновление данных с диалога в этот класс
		public void SetData()
		{
			// Only the inner editor's SetData runs; the member choice is already held in the
			// profile objects through the swap.
			usrCtrlProfileLabels.SetData();
		}
		#endregion
		
		#region Изменение профиля
		
		
		//считывание данных с диалога
		private void memberNoComboBox_SelectedIndexChanged(object sender, EventArgs e)
		{
			//выбрали в списке (сменили)
			
			if (allow_changing==true)
				return;
			
			
			
			//It's time to make a mass swap :-)
			double temp_a=m_SectProfA.Angle;
			// Example: A holds bar 5 and B holds bar 8; any selection change makes A bar 8 and B
			// bar 5, and the next change swaps them back. The combo item texts stay the same.
			int temp_bar=m_SectProfA.BarNumber;
			string temp_mat=m_SectProfA.Material;
			string temp_sect=m_SectProfA.Section;
			
			// Angle, bar number, material and section are exchanged, and each later change swaps them
			// back again.
			m_SectProfA.Angle=m_SectProfB.Angle;
			m_SectProfA.BarNumber=m_SectProfB.BarNumber;
			m_SectProfA.Material=m_SectProfB.Material;
			m_SectProfA.Section=m_SectProfB.Section;
			
			m_SectProfB.Angle=temp_a;
			m_SectProfB.BarNumber=temp_bar;
			m_SectProfB.Material=temp_mat;
			m_SectProfB.Section=temp_sect;
			
			//Считываем данные с коннекта
			RobotDataManagers.ReadSectionData(m_ConnInfo.Node, m_SectProfA,ref m_SectionA,m_Robot,m_Units,RobotOM.IRJointConnectionDefType.I_JJCDT_NONE);
			// Both sections are read again from the connection node with definition type
			// I_JJCDT_NONE; m_ConnInfo and the delegate must already be set by SetConnection and
			// SetupDialog.
			RobotDataManagers.ReadSectionData(m_ConnInfo.Node, m_SectProfB,ref m_SectionB,m_Robot,m_Units,RobotOM.IRJointConnectionDefType.I_JJCDT_NONE);
			SetDialogDelegate();
			
		}
		#endregion
		
		
	}
}
