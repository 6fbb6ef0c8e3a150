using System;

using Autodesk.REX.Common;

namespace REX.DSteelConnTubeTruss
{
    /// <summary>
    /// The main entry point for the .NET Extension.
    /// </summary>
    public class ExtensionModule
    {
        private Application m_Application;

        /// <summary>
        /// Constructor.
        /// </summary>
        public ExtensionModule()
        {
        }

        /// <summary>
        /// Connects the environment and the application.
        /// </summary>
        /// <returns>Returns True on succes, or False in case of a failure.</returns>
        public bool Run()
        {
            try
            {
                m_Application = new Application();

                // Define context
                REXContext context = new REXContext();
                // Auxiliary mode, key-in control and API interface are set before the engine loads
                // because LoadEngine and Create both read this context.
                context.Control.Mode = REXMode.MODE_AUX; // MODE_AUTONOMOUS / MODE_INTEGRATED / MODE_AUX
                context.Control.ControlMode = REXControlMode.CONTROL_KEYIN; //CONTROL_FORM / CONTROL_KEYIN / CONTROL_AUTO 
                context.Product.Type = REXInterfaceType.INTRF_API; // INTRF_USER / INTRF_API / INTRF_AUTOINT
                // No parent window is set, so the dialog has no owner form.
                context.Control.Parent = null;

                // Prepare the environment
                string engineName = EngineLocator.GetTubeTrussEngineName();
                REXEnvironment environment = new REXEnvironment(engineName);

                // Load the context
                if (environment.LoadEngine(ref context) == false ||
                    m_Application.Create(ref context) == false)
                    return false;

                // Only reached after the engine and the application have both loaded without
                // error.
                m_Application.Show();
            }
            catch (Exception)
            {
                // Any exception during start-up, including one from Show, is turned into a false
                // result, so the caller never sees the cause.
                return false;
            }

            return true;
        }
    }
}
