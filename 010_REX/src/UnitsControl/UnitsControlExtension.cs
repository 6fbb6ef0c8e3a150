using REX.Common;
using Autodesk.REX.Common;

namespace UnitsControl
{
    /// <summary>
    /// Class for extension access to units
    /// </summary>
    class UnitsControlExtension : REXExtensionObject, IREXExtensionAccessUnitsControl
    {
        private IREXExtensionAccessUnitsControl unitsControl;

        /// <summary>
        /// Constructor for Template extension object
        /// </summary>
        /// <param name="Ext">Reference to extension data</param>
        public UnitsControlExtension(REXExtension Ext)
            : base(Ext)
        {
        }

        /// <summary>
        /// Setup of information and data on all units.
        /// </summary>
        /// <returns>Returns true on success, and false on failure</returns>
        public bool Setup()
        {
            bool rv = true;

            // Without a COM host no control is made and Setup returns true with nothing done.
            if (ThisExtension.RCAD.IsCOMObject)
            {
                unitsControl = new ReinforcementUnits.ReinforcementUnitsControl(this);
            }

            // A control made by an earlier Setup call is reused here.
            if (null != unitsControl)
                return unitsControl.Setup();

            return rv;
        }

        /// <summary>
        /// Updates data in engine after any changes in DisplayX settings is made.
        /// </summary>
        public void Update()
        {
            Setup();
        }

    }
}
