/*
 * Stores slab thickness and structural-layer thickness for a slab corner. The constructor calls
 * Clear, so both start at zero, and Clear can later reset them again.
 */
namespace REX.API.Reinforcement.SlabCorner
{
    public class Geometry
    {
        #region Variables

        private double _thicknessSlab;
        private double _thicknessStructuralLayer;

        #endregion

        #region Constructors

        public Geometry()
        {
            Clear();
        }

        #endregion

        #region Properties

        public double ThicknessSlab
        {
            get { return _thicknessSlab; }
            set { _thicknessSlab = value; }
        }

        public double ThicknessStructuralLayer
        {
            get { return _thicknessStructuralLayer; }
            set { _thicknessStructuralLayer = value; }
        }

        #endregion

        #region Methods

        /// <summary>
        /// Zero is only the reset value; nothing in this class checks that a thickness is positive.
        /// </summary>
        public void Clear()
        {
            _thicknessSlab = 0;
            _thicknessStructuralLayer = 0;
        }

        #endregion
    }
}
