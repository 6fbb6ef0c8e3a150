/*
 * Wraps a REX extension object to show debug message boxes and to drive the host's progress tool.
 * Messages appear only when the debug flag was passed at construction; the one-argument
 * constructor turns it off. ShowProgress sets the header and step count before showing the
 * progress display.
 */
using System.Windows.Forms;
using REX.Common;
using Autodesk.REX.Common;

namespace ProgressReporting
{
    /// <summary>
    /// Msg интерфейс кеширующий экстеншен
    /// Для запуска передать параметр debug (bool)
    /// </summary>
    internal class ProgressReporter
    {
        //Locals
        protected REXExtensionObject HostExtension;  //REX extension
        protected bool debugMode;
        
        internal ProgressReporter(REXExtensionObject ext) : this(ext, false) 
        {}

        internal ProgressReporter(REXExtensionObject ext, bool debug)
        {
            HostExtension = ext;
            debugMode = debug;
        }

        //Для дебага
        internal void ShowMessage(string caption, string text)
        {
            // With debugMode off the call does nothing, so callers can leave their message calls
            // in place.
            if (debugMode) 
            {
                MessageBox.Show(text, caption);
            }
        }

        //Показ прогресса
        internal void ShowProgress(string header, int steps)
        {
            GetProgressTool().Header = header;
            GetProgressTool().Steps = steps;
            GetProgressTool().Show(steps);
        }



        #region Работа с REX Extension



        /// <summary>
        /// Resolved afresh through the extension chain on every call rather than cached.
        /// </summary>
        protected IREXProgress GetProgressTool() 
        { return HostExtension.ThisExtension.System.SystemBase.Tools.Prograss; }

        #endregion


        // Virtual functions
        public virtual void OnRefresh()
        {}
    }

}
