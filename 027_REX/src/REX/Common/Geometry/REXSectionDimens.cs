using Autodesk.REX.Common.ObjModel;
using REX.Common.Robot.Tools;

namespace REX.Common.Geometry
{
    /// <summary>
    /// Different Dimensions of a REXSection object.
    /// </summary>
	public class REXSectionDimens
	{
        /// <summary>
        /// Top flange width.
        /// </summary>
        public double b = 0;
        /// <summary>
        /// Bottom flange width.
        /// </summary>
        public double b2 = 0;
        /// <summary>
        /// Width of the top flange.
        /// </summary>
        public double bf = 0;
        /// <summary>
        /// Width of the bottom flange.
        /// </summary>
        public double bf2 = 0;

        /// <summary>
        /// Radius of the upper fillet if an angle. Or external radius in case of Tube or Round profile.
        /// </summary>
        public double r = 0;
        /// <summary>
        /// Radius of the bottom fillet if an angle.
        /// </summary>
        public double r2 = 0;
        /// <summary>
        /// For cold-formed profiles the internal radius, otherwise the overall depth (height) of section (for round section it is equal of overall diameter).
        /// </summary>
        public double h = 0;
        /// <summary>
        /// For cold-formed profiles the radius of the end of the profile.
        /// </summary>
        public double r3 = 0;

        /// <summary>
        /// Thickness of the web for a channel
        /// </summary>
        public double tw = 0;
        /// <summary>
        /// Thickness of the top and bottom flanges for a channel, or thickness of the wall in the case of Tube profile.
        /// </summary>
        public double tf = 0;

        /// <summary>
        /// Overall height of the lip of a cold form channel section.
        /// </summary>
        public double c = 0;

        /// <summary>
        /// Area.
        /// </summary>
        public double A = 0;
        /// <summary>
        /// Inertia Moment Z.
        /// </summary>
        public double Iz = 0;
        /// <summary>
        /// Inertia Moment Y.
        /// </summary>
        public double Iy = 0;
        /// <summary>
        /// Neutral axis position in respect with Z axe.
        /// </summary>
        public double Zg = 0;
        /// <summary>
        /// Neutral axis position in respect with Y axe.
        /// </summary>
        public double Yg = 0;
    }
}
