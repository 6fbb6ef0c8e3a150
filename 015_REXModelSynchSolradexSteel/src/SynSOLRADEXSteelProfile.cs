/*
 * Holds the data for one steel profile; SynSOLRADEXSteelProfileCreator.Load fills it and its
 * Create methods read it. A straight profile is given by origin, direction, normal and length.
 * When m_bend is true, the bulge, end point and bend normal describe the bent path instead. Three
 * computed properties derive verticality, the end point and a placement matrix from the stored
 * vectors.
 */
using System;

using System.Windows.Forms;
using System.Runtime;

using SOLRADEX;
using SOLRADEX.GardeTro;
using RBCSGeometry = SOLRADEX.GardeTro.RBCSGeometry;

using AutoCAD;
using REX.ContentGenerator;
using REX.ContentGenerator.PrimitiveParts;

namespace REX.ModelSynch.SolradexSteel
{
    public class SynSOLRADEXSteelProfile
    {
        // info in profile struct
        public RBCSGeometry.Point3d m_orgin = new RBCSGeometry.Point3d();
        public string m_section;
        public double m_length;
        public string m_material;
        public RBCSGeometry.Vector3d m_normal = new RBCSGeometry.Vector3d();
        public RBCSGeometry.Vector3d m_direction = new RBCSGeometry.Vector3d();
 
        /// <summary>
        /// The creator writes m_offsetY and m_offsetZ to the DX and DY parameters and reads them
        /// back from the same ones.
        /// </summary>
        public double m_offsetY;
        public double m_offsetZ;
        public double m_rotate;
        public long id;
        public string m_family;

        /// <summary>
        /// Load fills these four, each multiplied by m_scale.
        /// </summary>
        public double m_Vpy;
        public double m_Vpz;
        public double m_Vy;
        public double m_Vz;

        public double m_scale;


        public bool m_bend;
        public double m_bulge;
        public RBCSGeometry.Point3d m_end = new RBCSGeometry.Point3d();
        public RBCSGeometry.Vector3d m_bendNormal = new RBCSGeometry.Vector3d();

        public SynSOLRADEXSteelProfile()
        {
            m_bend = false;
        }

        public bool IsVertical
        {
            get
            {
                // Vertical means the direction has no X or Y component larger than 0.0001 in
                // magnitude; for example, (0.00005, 0, 1) counts as vertical.
                if (Math.Abs(m_direction.X) < 0.0001 && Math.Abs(m_direction.Y) < 0.0001)
                    return true;
                else
                    return false;
            }
        }

        public RBCSGeometry.Point3d endPoint 
        {
            get
            {
                RBCSGeometry.Point3d pt = new RBCSGeometry.Point3d(m_orgin);
                // For example, origin (0,0,0), direction (1,0,0) and length 5 give (5,0,0); with a
                // non-unit direction the distance scales with the direction's length.
                pt.Move(m_direction * m_length);
                return pt;
            }
        }

        public RBCSGeometry.Matrix matrix 
        {
            get
            {
                RBCSGeometry.Vector3d v3 = new RBCSGeometry.Vector3d();
                // The third axis is m_normal.ProdVector(m_direction), and the matrix takes origin,
                // direction, that vector and normal in this order.
                v3 = m_normal.ProdVector(m_direction);
                RBCSGeometry.Matrix m = new RBCSGeometry.Matrix(m_orgin, m_direction, v3, m_normal);
                return m;
            }
        }
    };
}
