using System;
using System.Linq;

namespace REX.API.Reinforcement.PileCap
{
    /// <summary>
    /// Pile-Cap geometry parameters.
    /// </summary>
    public class Geometry
    {

        //============
        //   FIELDS
        //============
        
        /// <summary>
        /// PileCap section type - square or rectangular.
        /// </summary>
        private SectionType m_type;

        /// <summary>
        /// Pile type.
        /// </summary>
        private PileType m_pileType;

        /// <summary>
        /// Length of the top plan.
        /// </summary>
        private double m_length;

        /// <summary>
        /// Width of the top plan.
        /// </summary>
        private double m_width;

        /// <summary>
        /// Distance from the outside of the Pile-Cap edge to the pile on the X axis.
        /// </summary>
        private double m_lx;

        /// <summary>
        /// Distance from the outside of the Pile-Cap edge to the pile on the Y axis.
        /// </summary>
        private double m_ly;

        /// <summary>
        /// Distance between piles on the X axis - between pile.
        /// </summary>
        private double m_rx;

        /// <summary>
        /// Distance between piles on the Y axis - between pile.
        /// </summary>
        private double m_ry;

        /// <summary>
        /// Distance between piles on the X axis - between pile central points.
        /// </summary>
        private double m_sy;

        /// <summary>
        /// Distance between piles on the Y axis - between pile central points.
        /// </summary>
        private double m_sx;

        /// <summary>
        /// Width of the top slab.
        /// </summary>
        private double m_thickness;

        /// <summary>
        /// Radius of the pile.
        /// </summary>
        private double m_radiusPile;

        /// <summary>
        /// Height of the pile section.
        /// </summary>
        private double m_heightSectionPile;

        /// <summary>
        /// Width of the pile section.
        /// </summary>
        private double m_widthSectionPile;

        //===============
        //  METHODS
        //===============
        /// <summary>
        /// Constructor 
        /// </summary>
        public Geometry()
        {
            // Clear sets every dimension to zero and sets the types to their neutral values.
            Clear();
        }

        /// <summary>
        /// "Type" - Pile-Cap section type - square or rectangular.
        /// </summary>
        public SectionType Type
        {
            get { return m_type; }
            set { m_type = value; }
        }

        /// <summary>
        /// "PileType" - Pile type.
        /// </summary>
        public PileType PileType
        {
            get { return m_pileType; }
            set { m_pileType = value; }
        }

        /// <summary>
        /// "Width" - Width of the top plan.
        /// </summary>
        public double Width
        {
            get { return m_width; }
            set { m_width = value; }
        }

        /// <summary>
        /// "Length" - Length of the top plan.
        /// </summary>
        public double Length
        {
            get { return m_length; }
            set { m_length = value; }
        }

        /// <summary>
        /// "Lx" - Distance from the outside of the Pile-Cap edge to the pile on the X axis.
        /// </summary>
        public double Lx
        {
            // Lx and Ly are measured from the outer edge of the cap to the pile, while Rx and Ry
            // are measured between the piles.
            get { return m_lx; }
            set { m_lx = value; }
        }

        /// <summary>
        /// "Ly" - Distance from the outside of the Pile-Cap edge to the pile on the Y axis.
        /// </summary>
        public double Ly
        {
            get { return m_ly; }
            set { m_ly = value; }
        }

        /// <summary>
        /// "Rx" - Distance between piles on the X axis - between pile.
        /// </summary>
        public double Rx
        {
            get { return m_rx; }
            set { m_rx = value; }
        }

        /// <summary>
        /// "Ry" - Distance between piles on the Y axis - between pile.
        /// </summary>
        public double Ry
        {
            get { return m_ry; }
            set { m_ry = value; }
        }

        /// <summary>
        /// "Sy" - Distance between piles on the X axis - between pile central points.
        /// </summary>
        public double Sy
        {
            // Sy is backed by m_sy; its comment describes the X axis, so check which axis a
            // consumer expects before relying on it.
            get { return m_sy; }
            set { m_sy = value; }
        }

        /// <summary>
        /// "Sx" - Distance between piles on the Y axis - between pile central points.
        /// </summary>
        public double Sx
        {
            // Sx is backed by m_sx; its comment describes the Y axis.
            get { return m_sx; }
            set { m_sx = value; }
        }

        /// <summary>
        /// "Thickness" - Width of the top slab.
        /// </summary>
        public double Thickness
        {
            // Thickness holds the slab value that the comment calls the width of the top slab.
            get { return m_thickness; }
            set { m_thickness = value; }
        }

        /// <summary>
        /// "RadiusPile" - Radius of the pile.
        /// </summary>
        public double RadiusPile
        {
            // This is a radius, not a diameter; doubling it gives the full pile width, so a radius
            // of 0.3 means a pile 0.6 wide.
            get { return m_radiusPile; }
            set { m_radiusPile = value; }
        }

        /// <summary>
        /// "HeightSectionPile" - Height of the pile section.
        /// </summary>
        public double HeightSectionPile
        {
            get { return m_heightSectionPile; }
            set { m_heightSectionPile = value; }
        }

        /// <summary>
        /// "WidthSectionPile" - Width of the pile section.
        /// </summary>
        public double WidthSectionPile
        {
            get { return m_widthSectionPile; }
            set { m_widthSectionPile = value; }
        }

        /// <summary>
        /// Clear main geometry member variable.
        /// </summary>
        public void Clear()
        {
            // Other and Null are the reset values, meaning no section or pile type has been chosen
            // yet.
            m_type = SectionType.Other;
            m_pileType = PileType.Null;
            // All plan and pile dimensions reset to 0.0; nothing here checks them against one
            // another.
            m_length = 0.0;
            m_width = 0.0;
            m_lx = 0.0;
            m_ly = 0.0;
            m_rx = 0.0;
            m_ry = 0.0;
            // Sy and Sx are set in this order; each property reads and writes the field with the
            // same name.
            m_sy = 0.0;
            m_sx = 0.0;
            m_thickness = 0.0;
            // RadiusPile applies to round piles; HeightSectionPile and WidthSectionPile apply to
            // piles with a rectangular section.
            m_radiusPile = 0.0;
            m_heightSectionPile = 0.0;
            m_widthSectionPile = 0.0;
        }
    }
}
