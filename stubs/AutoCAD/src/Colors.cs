// Stand-in for the CAD host's colour type (Autodesk.AutoCAD.Colors): a true colour.
namespace Autodesk.AutoCAD.Colors
{
    public sealed class Color
    {
        private readonly System.Drawing.Color m_Value;

        private Color(System.Drawing.Color value)
        {
            m_Value = value;
        }

        public static Color FromColor(System.Drawing.Color value)
        {
            return new Color(value);
        }

        public System.Drawing.Color ColorValue
        {
            get { return m_Value; }
        }

        public override string ToString()
        {
            return m_Value.R + "," + m_Value.G + "," + m_Value.B;
        }
    }
}
