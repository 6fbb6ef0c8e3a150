using System;
using Autodesk.REX.Common;

namespace REX.DReinfBeam
{
    /// <summary>
    /// Start of the beam reinforcement module in the analysis program: the program calls Run on the
    /// RC beam that is open in its RC beam module (the same start as the column's).
    /// </summary>
    public class ExtensionModule
    {
        private Application m_App;

        /// <summary>
        /// Starts the extension as a dialog in the analysis program; false when the engine, the
        /// extension or the start fails.
        /// </summary>
        public bool Run()
        {
            try
            {
                m_App = new Application();
                REXContext context = new REXContext();
                context.Control.Mode = REXMode.REX_MODE_USER;
                context.Control.ControlMode = REXControlMode.REX_CONTROL_MODE_DIALOG;
                context.Product.Type = REXInterfaceType.REX_INTERFACE_ROBOT;
                context.Control.Parent = null;
                if (!new REXEnvironment(EngineLocator.GetEngineName()).LoadEngine(ref context))
                    return false;
                if (!m_App.Create(ref context))
                    return false;
                return m_App.Show();
            }
            catch (Exception)
            {
                return false;
            }
        }
    }
}
