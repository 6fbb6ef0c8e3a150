/*
 * Starts the extension as a user-mode dialog inside Robot with no parent window. The engine named
 * by EngineLocator is loaded first, then the application is created, and only then is it shown.
 * Each step must succeed before the next one runs; a failure, or any exception, makes Run return
 * false.
 */
namespace REX.DSteelConnColumnC
{
    using Autodesk.REX.Common;
    using Autodesk.REX.Controls;
    using System;
    using System.Windows.Forms;

    public class ExtensionModule
    {
        private Application m_App;

        public bool Run()
        {
            bool flag;
            try
            {
                this.m_App = new Application();
                REXContext context = new REXContext();
                context.Control.Mode = REXMode.REX_MODE_USER;
                context.Control.ControlMode = REXControlMode.REX_CONTROL_MODE_DIALOG;
                context.Product.Type = REXInterfaceType.REX_INTERFACE_ROBOT;
                context.Control.Parent = null;
                if (!new REXEnvironment(EngineLocator.GetColumnConnectionEngineName()).LoadEngine(ref context))
                {
                    return false;
                }
                if (!this.m_App.Create(ref context))
                {
                    return false;
                }
                this.m_App.Show();
                flag = true;
            }
            catch (Exception)
            {
                flag = false;
            }
            return flag;
        }
    }
}
