using System.Windows.Forms;
using Autodesk.REX.Common;

namespace REX.DInventor2Robot
{
    /// <summary>
    /// The progress window of one transfer, shown through the engine's progress tool. The header
    /// names the add-in's export (in the analysis program's wording or the neutral one); each step
    /// moves the bar one place on and shows what is being done. Without the engine's tool every call
    /// does nothing.
    /// </summary>
    public class progress
    {
        private readonly IREXProgress m_Progress;
        private readonly string m_Header;
        private readonly int m_Steps;
        private IWin32Window m_Owner;
        private bool m_Shown;

        public progress(IREXProgress Progress, bool RobotMode, extMode Mode)
        {
            m_Progress = Progress;
            m_Header = RobotMode ?
                REX.DInventor2Robot.Resources.Strings.Texts.ProgressIfaSave() :
                REX.DInventor2Robot.Resources.Strings.Texts.ProgressIfaSaveInvariant();
            // save: export; load: open, conversion, drawing; import: export, open, conversion, drawing
            switch (Mode)
            {
                case extMode.SAVE_RTD:
                    m_Steps = 1;
                    break;
                case extMode.LOAD_RTD:
                    m_Steps = 3;
                    break;
                default:
                    m_Steps = 4;
                    break;
            }
        }

        /// <summary>Shows the window over the owner; it starts at the first step.</summary>
        public void show(IWin32Window Owner)
        {
            m_Owner = Owner;
            if (m_Progress == null)
                return;
            m_Progress.Header = m_Header;
            m_Progress.Show(Owner, m_Steps);
            m_Shown = true;
        }

        /// <summary>Shows the window again where it stood, after a dialog of the run hid it.</summary>
        public void show()
        {
            if (m_Progress == null || m_Shown)
                return;
            int position = m_Progress.Position;
            m_Progress.Header = m_Header;
            m_Progress.Show(m_Owner, m_Steps);
            m_Progress.Position = position;
            m_Shown = true;
        }

        public void step(string Text)
        {
            if (m_Progress == null)
                return;
            m_Progress.Step(Text);
        }

        public void hide()
        {
            if (m_Progress == null)
                return;
            m_Progress.Hide();
            m_Shown = false;
        }
    }
}
