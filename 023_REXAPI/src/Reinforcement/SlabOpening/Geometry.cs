/*
 * Stores an opening's height, width and radius together with the slab and structural-layer
 * thicknesses. All five are doubles that the constructor sets to zero through Clear. The class
 * holds them side by side without checking which ones apply, so a caller may fill height and
 * width, radius, or all three.
 */
namespace REX.API.Reinforcement.SlabOpening
{
    public class Geometry
    {
        #region Variables

        private double _height;
        private double _width;
        private double _radius;
        private double _slabThickness;
        private double _structuralLayerThickness;

        #endregion

        #region Constructors

        public Geometry()
        {
            Clear();
        }

        #endregion

        #region Properties

        public double Height
        {
            get { return _height; }
            set { _height = value; }
        }

        public double Width
        {
            get { return _width; }
            set { _width = value; }
        }

        public double Radius
        {
            get { return _radius; }
            set { _radius = value; }
        }

        public double SlabThickness
        {
            get { return _slabThickness; }
            set { _slabThickness = value; }
        }

        public double StructuralLayerThickness
        {
            get { return _structuralLayerThickness; }
            set { _structuralLayerThickness = value; }
        }

        #endregion

        #region Methods

        /// <summary>
        /// Resets the five fields in a different order from their declaration; each field is
        /// independent, so the order has no effect.
        /// </summary>
        public void Clear()
        {
            _height = 0;
            _width = 0;
            _radius = 0;
            _structuralLayerThickness = 0;
            _slabThickness = 0;
        }

        #endregion
    }
}
