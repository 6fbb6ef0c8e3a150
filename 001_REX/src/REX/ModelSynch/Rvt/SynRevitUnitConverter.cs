/*
 * Converts lengths and points between Revit's internal feet and meters with the fixed factor
 * 0.3048, and replaces characters in names before they are used as Revit element names. The
 * FromApi methods multiply feet by 0.3048 and the ToApi methods divide meters by it. The 1to1
 * variants only copy coordinates between XYZ and REXxyz without scaling.
 */
using System;
using System.Linq;
using Autodesk.Revit.DB;
using Autodesk.Revit.UI;
using Autodesk.Revit.ApplicationServices;
using REX.Common.Geometry;
using REX.Common.Revit;
using REX.Common.Revit.Geometry;


namespace REX.ModelSynch.Rvt
{
    public class SynRevitUnitConverter
    {
        #region private variables
        Application rc;
        #endregion

        #region methods
        public SynRevitUnitConverter(Application revit)
        {
            this.rc = revit;
        }

        //Converts feet from Revit to meters
        public double ConvertFromApi(double value)
        {
            // 10 feet gives 3.048 meters.
            return value = value * 0.3048; 
        }
        //Converts XYZ Points from Revit to REXxyz points
        public REXxyz ConvertFromApi(XYZ point)
        {
            // Each coordinate is scaled separately, so (1, 2, 0) in feet becomes (0.3048, 0.6096,
            // 0).
            REXxyz pt = new REXxyz();
            pt.x = point.X * 0.3048;
            pt.y = point.Y * 0.3048;
            pt.z = point.Z * 0.3048;
            return pt;
        }
        //Converts XYZ Points from Revit to REXxyz points, does not change from feet to meters
        public REXxyz ConvertFromApi1to1(XYZ point)
        {
            // Values keep Revit's units; only the type changes from XYZ to REXxyz.
            REXxyz pt = new REXxyz();
            pt.x = point.X;
            pt.y = point.Y;
            pt.z = point.Z;
            return pt;
        }

        //Converts meters to feet for REvit
        public double ConvertToApi(double value)
        {
            // Inverse of ConvertFromApi: 3.048 meters gives 10 feet.
            return value = value / 0.3048; 
        }

        //Converts REXxyz points to xyz for revit
        public XYZ ConvertToApi(REXxyz point)
        {
            // (0.3048, 0, 1.524) in meters becomes (1, 0, 5) in feet.
            XYZ pt = new XYZ(point.x / 0.3048, point.y / 0.3048,  
                point.z / 0.3048);
            return pt;
        }

        //Converts REXxyz points to xyz for revit do not change from meters to feet
        public XYZ ConvertToApi1to1(REXxyz point)
        {
            XYZ pt = new XYZ(point.x, point.y,
                point.z);
            return pt;
        }

        //Converts xyz points to xyz for revit
        public XYZ ConvertToApi(XYZ point)
        {
            // The input XYZ is taken to hold meters even though it is a Revit type; passing a
            // point that is already in feet scales it a second time.
            XYZ pt = new XYZ(point.X / 0.3048, point.Y / 0.3048,
                point.Z / 0.3048);
            return pt;
        }

        //gets the length in meters of one display unit
        static double REXGetFootMeterConversion(DisplayUnitType eDUT)
        {
            // Returns meters per display unit: feet formats give 0.3048, inch formats 0.3048 / 12
            // = 0.0254, centimeters 0.01 and millimeters 0.001; meters, meters-centimeters and
            // every unlisted unit return 1.0, so an unknown unit is treated as meters.
            switch (eDUT)
            {
                case DisplayUnitType.DUT_DECIMAL_FEET:
                    return 0.3048;
                case DisplayUnitType.DUT_FEET_FRACTIONAL_INCHES:
                    return 0.3048;
                case DisplayUnitType.DUT_DECIMAL_INCHES:
                    return 0.3048 / 12;
                case DisplayUnitType.DUT_FRACTIONAL_INCHES:
                    return 0.3048 / 12;
                case DisplayUnitType.DUT_METERS:
                    return 1.0;
                case DisplayUnitType.DUT_CENTIMETERS:
                    return 0.01;
                case DisplayUnitType.DUT_MILLIMETERS:
                    return 0.001;
                case DisplayUnitType.DUT_METERS_CENTIMETERS:
                    return 1.0;
                default:
                    return 1.0;
            }
        }
        #endregion

        #region Clean a Revit name replacing characters with underscores 

        //remove illegal characters for a Revit name. Replace ilegal character  "�" "\" ";"
        public string CleanRvtName(string s)
        {
            // Each check replaces every occurrence of one character with an underscore; underscore
            // is never replaced itself, so the order of checks does not matter. Example: "Level 1:
            // [A]" becomes "Level 1_ _A_". A null s throws NullReferenceException on this first
            // IndexOf.
            if (s.IndexOf("�") != -1)
            {
                s = s.Replace("�", "_");
            }
            // Besides the characters named above, colon, braces, square brackets, pipe, angle
            // brackets, question mark, backquote and tilde are also replaced.
            if (s.IndexOf(@"\") != -1)
            {
                s = s.Replace(@"\", "_");
            }
            if (s.IndexOf(":") != -1)
            {
                s = s.Replace(":", "_");
            }
            if (s.IndexOf("{") != -1)
            {
                s = s.Replace("{", "_");
            }
            if (s.IndexOf("}") != -1)
            {
                s = s.Replace("}", "_");
            }
            if (s.IndexOf("[") != -1)
            {
                s = s.Replace("[", "_");
            }
            if (s.IndexOf("]") != -1)
            {
                s = s.Replace("]", "_");
            }
            if (s.IndexOf("|") != -1)
            {
                s = s.Replace("|", "_");
            }
            if (s.IndexOf(";") != -1)
            {
                s = s.Replace(";", "_");
            }
            if (s.IndexOf("<") != -1)
            {
                s = s.Replace("<", "_");
            }
            if (s.IndexOf(">") != -1)
            {
                s = s.Replace(">", "_");
            }
            if (s.IndexOf("?") != -1)
            {
                s = s.Replace("?", "_");
            }
            if (s.IndexOf("`") != -1)
            {
                s = s.Replace("`", "_");
            }
            if (s.IndexOf("~") != -1)
            {
                s = s.Replace("~", "_");
            }
            // When no character matched, Replace is never called and the same string instance
            // comes back.
            return s;
        }
        #endregion
    }
}
