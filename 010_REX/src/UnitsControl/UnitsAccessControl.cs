namespace UnitsControl
{
    internal class UnitsAccessControl : REX.Common.IREXExtensionAccessUnitsControl
    {
        #region Private variables
        private UnitsControl.UnitsControlExtension unitsControl;
        #endregion

        #region Methods
        /// <summary>
        /// There is nothing to set up, so this always returns true.
        /// </summary>
        public bool Setup()
        {
            return true;
        }
        #endregion

        #region Events
        /// <summary>
        /// A units change only reruns Setup, which does nothing.
        /// </summary>
        public void Update()
        {
            Setup();
        }
        #endregion

        #region Constructors
        public UnitsAccessControl(UnitsControl.UnitsControlExtension UnitsControl)
        {
            unitsControl = UnitsControl;
        }
        #endregion
    }
}
