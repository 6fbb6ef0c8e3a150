using System.Windows.Forms;

namespace REX.Common
{
    /// <summary>
    /// Async command client; running the command only raises the connection flag on the shared
    /// access object.
    /// </summary>
    public class SOLRADEXClient : Autodesk.REX.Common.REXAsyncCommandClient
    {
        // Access object whose connection flag is set when the command runs
        private REXRCADAccess solradexAccess;

        /// <summary>
        /// Constructor
        /// </summary>
        /// <param name="SOLRADEXAccess">Access object whose connection flag is set by Run().</param>
        public SOLRADEXClient(REXRCADAccess SOLRADEXAccess)
        {
            solradexAccess = SOLRADEXAccess;
        }

        /// <summary>
        /// Run() is called by the command processor and sets the connection flag of the access object.
        /// </summary>
        public override void Run(Autodesk.REX.Common.REXAsyncCommandEventArgs eventArgs)
        {
            // Setting this flag is the whole effect of the command; the access object reads it to
            // know the command ran.
            solradexAccess.connectionFlag = true;
        }
    }
}
