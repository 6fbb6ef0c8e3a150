using System.Drawing;
using Autodesk.AutoCAD.Colors;

namespace REX.Bridges.Common.Utilities
{
    /// <summary>
    /// Class to add extension methods to Civil3D types and elements.
    /// </summary>
    public static class BExCivil3D
    {
        /// <summary>
        /// Convert a Color to civil3d Color.
        /// </summary>
        /// <param name="value">The Color value.</param>
        /// <returns></returns>
        public static Autodesk.AutoCAD.Colors.Color AsCivil(this System.Drawing.Color value)
        {
            // FromColor carries over the red, green and blue values of the drawing colour; the
            // alpha channel has no place in the returned colour.
            var color = Autodesk.AutoCAD.Colors.Color.FromColor(value);
            return color;
        }
    }
}
