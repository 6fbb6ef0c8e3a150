// REX.ContentGenerator (the program's own content generator): the descriptions that a family type
// carries, i.e. what a module asks for (a section, a material, a rebar bar type, a hook) and what is read
// back from the host. Lengths are in metres, densities in kg/m3, stresses and moduli in Pa.
using System;
using System.Collections;
using System.Collections.Generic;
using System.Reflection;

namespace REX.ContentGenerator.Families
{
    /// <summary>
    /// Base of every description. Enumerating it gives the public properties of type double that
    /// it declares, in declaration order (the named values of the description).
    /// </summary>
    [Serializable]
    public class REXDescription : IEnumerable
    {
        public IEnumerator GetEnumerator()
        {
            foreach (PropertyInfo p in GetType().GetProperties(BindingFlags.Public | BindingFlags.Instance))
                if (p.PropertyType == typeof(double) && p.CanRead && p.GetIndexParameters().Length == 0)
                    yield return p;
        }

        /// <summary>A member-wise copy of the description; nested descriptions are copied too.</summary>
        public virtual REXDescription Clone()
        {
            REXDescription copy = (REXDescription)MemberwiseClone();
            foreach (FieldInfo f in GetType().GetFields(BindingFlags.Public | BindingFlags.NonPublic | BindingFlags.Instance))
            {
                REXDescription nested = f.GetValue(this) as REXDescription;
                if (nested != null) f.SetValue(copy, nested.Clone());
            }
            return copy;
        }
    }

    /// <summary>
    /// A description that comes from a database of the content generator: the database's name and
    /// the folder it is read from, and the name of the item in it.
    /// </summary>
    [Serializable]
    public class REXDBDescription : REXDescription
    {
        public REXDBDescription() { }

        public REXDBDescription(string dbName) { DBName = dbName ?? string.Empty; }

        /// <summary>The database name, as its file is named in the catalogues, e.g. "EUROpro".</summary>
        public string DBName = string.Empty;

        /// <summary>The folder or file the database is read from; empty for the database shipped with the program.</summary>
        public string Directory = string.Empty;

        /// <summary>The name of the item in the database, e.g. "HEB 100" or "S235".</summary>
        public virtual string GetName() { return string.Empty; }
    }

    /// <summary>
    /// The names of a database item: its name in the database, its name in the BIM host and its shape.
    /// </summary>
    [Serializable]
    public class REXDBItemNames : REXDescription
    {
        public string NAME = string.Empty;
        /// <summary>The item's other name (alias) in the database.</summary>
        public string NAME1 = string.Empty;
        public string NAME_REVIT = string.Empty;
        public string SHAPE_TYPE = string.Empty;

        /// <summary>The first, second and third number of the item's name in millimetres ("L 100x80x10": 100, 80, 10).</summary>
        public double DIM1;
        public double DIM2;
        public double DIM3;
    }

    /// <summary>
    /// The dimensions of a section. Which of them matter depends on the shape: b and h for a rectangle,
    /// d for a circle, b, h, tw and tf for I, T and L shapes, t for the wall of a tube.
    /// </summary>
    [Serializable]
    public class REXSectionParamDimensions : REXDescription
    {
        public double b { get; set; }
        public double h { get; set; }
        public double d { get; set; }
        public double tw { get; set; }
        public double tf { get; set; }
        public double t { get; set; }
        public double b1 { get; set; }
        public double b2 { get; set; }
        public double h1 { get; set; }
        public double h2 { get; set; }
        public double tf1 { get; set; }
        public double tf2 { get; set; }
        public double l1 { get; set; }
        public double l2 { get; set; }
        /// <summary>The distances from the centroid to the section's edges: +y (vy), -y (vpy), +z (vz), -z (vpz).</summary>
        public double vy { get; set; }
        public double vpy { get; set; }
        public double vz { get; set; }
        public double vpz { get; set; }
        /// <summary>The lengths and thicknesses of the plates of a four-plate section.</summary>
        public double P1_L { get; set; }
        public double P1_T { get; set; }
        public double P2_L { get; set; }
        public double P2_T { get; set; }
        public double P3_L { get; set; }
        public double P3_T { get; set; }
        public double P4_L { get; set; }
        public double P4_T { get; set; }
    }

    /// <summary>
    /// The dimensions of a database section as the section database names them: H (height), B (width),
    /// EA (web thickness), ES (flange thickness), T (wall thickness), D (diameter) and the centroid
    /// distances VY, VPY, VZ, VPZ.
    /// </summary>
    [Serializable]
    public class REXSectionDBDimensions : REXDescription
    {
        public double H { get; set; }
        public double B { get; set; }
        public double EA { get; set; }
        public double ES { get; set; }
        public double T { get; set; }
        public double D { get; set; }
        public double VY { get; set; }
        public double VPY { get; set; }
        public double VZ { get; set; }
        public double VPZ { get; set; }

        /// <summary>The same dimensions under the names of a parametric section.</summary>
        public REXSectionParamDimensions ToParam()
        {
            return new REXSectionParamDimensions { h = H, b = B, tw = EA, tf = ES, t = T, d = D, vy = VY, vpy = VPY, vz = VZ, vpz = VPZ };
        }

        public static REXSectionDBDimensions FromParam(REXSectionParamDimensions p)
        {
            return new REXSectionDBDimensions { H = p.h, B = p.b, EA = p.tw, ES = p.tf, T = p.t, D = p.d, VY = p.vy, VPY = p.vpy, VZ = p.vz, VPZ = p.vpz };
        }
    }

    /// <summary>
    /// The section characteristics of a database section (area, moments of inertia ...).
    /// </summary>
    [Serializable]
    public class REXSectionCharacteristics : REXDescription
    {
        public double A { get; set; }
        public double IX { get; set; }
        public double IY { get; set; }
        public double IZ { get; set; }
    }

    /// <summary>
    /// A section from the section database: its names, shape, dimensions and characteristics.
    /// </summary>
    [Serializable]
    public class REXSectionDBDescription : REXDBDescription
    {
        public REXSectionDBDescription() { }

        public REXSectionDBDescription(string dbName) : base(dbName) { }

        public REXDBItemNames Description = new REXDBItemNames();

        public ESectionType SectionType;

        public REXSectionDBDimensions Dimensions = new REXSectionDBDimensions();

        public REXSectionCharacteristics Characteristics = new REXSectionCharacteristics();

        /// <summary>The numbers of the section's name in millimetres (Description.DIM1 ...).</summary>
        public double DIM1 { get { return Description.DIM1; } set { Description.DIM1 = value; } }
        public double DIM2 { get { return Description.DIM2; } set { Description.DIM2 = value; } }
        public double DIM3 { get { return Description.DIM3; } set { Description.DIM3 = value; } }

        /// <summary>The section's full name: its name, or its series and sizes ("HEA 200").</summary>
        public override string GetName() { return ContentDatabase.SectionName(Description); }
    }

    /// <summary>
    /// The mechanical characteristics of a material: E (Young's modulus), NU (Poisson's ratio),
    /// KIRCHOFF (shear modulus), RO (unit weight, N/m3), LX (thermal expansion), RE (yield or characteristic
    /// strength), RT (tensile strength), CS (compressive strength), GMEAN, DAMPCOEF and the reduction
    /// factors RE_*.
    /// </summary>
    [Serializable]
    public class REXMaterialCharacteristics : REXDescription
    {
        public double E { get; set; }
        public double NU { get; set; }
        public double KIRCHOFF { get; set; }
        public double RO { get; set; }
        public double LX { get; set; }
        public double RE { get; set; }
        public double RT { get; set; }
        public double CS { get; set; }
        public double GMEAN { get; set; }
        public double DAMPCOEF { get; set; }
        public double RE_AXCOMP { get; set; }
        public double RE_AXTENS { get; set; }
        public double RE_BENDING { get; set; }
        public double RE_SHEAR { get; set; }
        public double RE_TRCOMPR { get; set; }
        public double RE_TRTENS { get; set; }
    }

    /// <summary>
    /// A material from the material database: its names, kind and characteristics.
    /// </summary>
    [Serializable]
    public class REXMaterialDBDescription : REXDBDescription
    {
        public REXMaterialDBDescription() { }

        public REXMaterialDBDescription(string dbName) : base(dbName) { }

        public REXDBItemNames Description = new REXDBItemNames();

        public EMaterial MaterialType;

        public REXMaterialCharacteristics Characteristics = new REXMaterialCharacteristics();

        /// <summary>The material's name.</summary>
        public string Name { get { return Description.NAME; } set { Description.NAME = value ?? string.Empty; } }

        public override string GetName() { return Description.NAME; }
    }

    /// <summary>
    /// A parametric section: its shape and its dimensions at the start and, when it is tapered, at the end.
    /// </summary>
    [Serializable]
    public class REXSectionParamDescription : REXDescription
    {
        public ESectionType SectionType;

        public bool Tapered;

        public REXSectionParamDimensions Dimensions = new REXSectionParamDimensions();

        public REXSectionParamDimensions DimensionsEnd = new REXSectionParamDimensions();

        /// <summary>Area and moments of inertia of the start section, set by CalculateCharacteristics.</summary>
        public REXSectionCharacteristics Characteristics = new REXSectionCharacteristics();

        /// <summary>
        /// Sets the centroid distances (vy, vpy, vz, vpz) from the shape and dimensions, then the characteristics.
        /// </summary>
        public void CalculataMainAxisAndCharacteristics()
        {
            SectionProperties.SetCentroidDistances(SectionType, Dimensions);
            if (Tapered) SectionProperties.SetCentroidDistances(SectionType, DimensionsEnd);
            CalculateCharacteristics();
        }

        /// <summary>Sets the area and the moments of inertia about the centroid axes of the start section.</summary>
        public void CalculateCharacteristics()
        {
            SectionProperties.SetCharacteristics(SectionType, Dimensions, Characteristics);
        }
    }

    /// <summary>
    /// Area, centroid and moments of inertia of the parametric shapes, from their rectangles: a T is a
    /// flange b x tf on a web tw x h, an L a leg b x tf and a leg tw x (h - tf), an I two flanges b x tf on
    /// a web tw x (h - 2 tf).
    /// </summary>
    internal static class SectionProperties
    {
        // Rectangles as (width along y, height along z, y of centre, z of centre), z up from the bottom and
        // y from the left edge.
        private static List<double[]> Rectangles(ESectionType type, REXSectionParamDimensions d)
        {
            List<double[]> r = new List<double[]>();
            switch (type)
            {
                case ESectionType.T:
                    r.Add(new[] { d.tw, d.h, d.b / 2, d.h / 2 });
                    r.Add(new[] { d.b, d.tf, d.b / 2, d.h + d.tf / 2 });
                    break;
                case ESectionType.L:
                    r.Add(new[] { d.b, d.tf, d.b / 2, d.tf / 2 });
                    r.Add(new[] { d.tw, d.h - d.tf, d.tw / 2, d.tf + (d.h - d.tf) / 2 });
                    break;
                case ESectionType.I:
                    r.Add(new[] { d.b, d.tf, d.b / 2, d.tf / 2 });
                    r.Add(new[] { d.tw, d.h - 2 * d.tf, d.b / 2, d.h / 2 });
                    r.Add(new[] { d.b, d.tf, d.b / 2, d.h - d.tf / 2 });
                    break;
                default:
                    r.Add(new[] { d.b, d.h, d.b / 2, d.h / 2 });
                    break;
            }
            return r;
        }

        private static bool IsRound(ESectionType type) { return type == ESectionType.Phi || type == ESectionType.CableRound || type == ESectionType.Tube; }

        private static double Width(ESectionType type, REXSectionParamDimensions d) { return IsRound(type) ? d.d : d.b; }

        private static double Height(ESectionType type, REXSectionParamDimensions d)
        {
            return IsRound(type) ? d.d : type == ESectionType.T ? d.h + d.tf : d.h;
        }

        public static void SetCentroidDistances(ESectionType type, REXSectionParamDimensions d)
        {
            double width = Width(type, d), height = Height(type, d);
            double cy = width / 2, cz = height / 2;
            if (!IsRound(type))
            {
                double a = 0, sy = 0, sz = 0;
                foreach (double[] r in Rectangles(type, d)) { double ar = r[0] * r[1]; a += ar; sy += ar * r[2]; sz += ar * r[3]; }
                if (a > 0) { cy = sy / a; cz = sz / a; }
            }
            d.vpy = cy; d.vy = width - cy;
            d.vpz = cz; d.vz = height - cz;
        }

        public static void SetCharacteristics(ESectionType type, REXSectionParamDimensions d, REXSectionCharacteristics c)
        {
            if (IsRound(type))
            {
                double r = d.d / 2, ri = type == ESectionType.Tube && d.t > 0 && d.t < r ? r - d.t : 0.0;
                c.A = Math.PI * (r * r - ri * ri);
                c.IY = c.IZ = Math.PI * (Math.Pow(r, 4) - Math.Pow(ri, 4)) / 4;
                c.IX = c.IY + c.IZ;
                return;
            }
            if (type == ESectionType.Box && d.t > 0 && 2 * d.t < d.b && 2 * d.t < d.h)
            {
                double bi = d.b - 2 * d.t, hi = d.h - 2 * d.t;
                c.A = d.b * d.h - bi * hi;
                c.IY = (d.b * Math.Pow(d.h, 3) - bi * Math.Pow(hi, 3)) / 12;
                c.IZ = (d.h * Math.Pow(d.b, 3) - hi * Math.Pow(bi, 3)) / 12;
                c.IX = 2 * d.t * Math.Pow((d.b - d.t) * (d.h - d.t), 2) / (d.b + d.h - 2 * d.t);
                return;
            }
            double a = 0, sy = 0, sz = 0;
            List<double[]> rects = Rectangles(type, d);
            foreach (double[] r in rects) { double ar = r[0] * r[1]; a += ar; sy += ar * r[2]; sz += ar * r[3]; }
            c.A = a;
            if (a <= 0) { c.IY = c.IZ = c.IX = 0; return; }
            double cy = sy / a, cz = sz / a, iy = 0, iz = 0, ix = 0;
            foreach (double[] r in rects)
            {
                double ar = r[0] * r[1];
                iy += r[0] * Math.Pow(r[1], 3) / 12 + ar * Math.Pow(r[3] - cz, 2);
                iz += r[1] * Math.Pow(r[0], 3) / 12 + ar * Math.Pow(r[2] - cy, 2);
                double lo = Math.Min(r[0], r[1]), hi = Math.Max(r[0], r[1]);
                ix += hi * Math.Pow(lo, 3) / 3;
            }
            c.IY = iy; c.IZ = iz; c.IX = rects.Count == 1 ? ix * 0.5 : ix;
        }
    }

    /// <summary>
    /// The hook lengths of a bar for the three standard hook angles.
    /// </summary>
    [Serializable]
    public class REXRebarHookLengths : REXDescription
    {
        public double Angle90 { get; set; }
        public double Angle135 { get; set; }
        public double Angle180 { get; set; }

        /// <summary>The hook length for an angle in degrees (sign ignored); 0 for any other angle.</summary>
        public double ForAngle(double degrees)
        {
            switch ((int)Math.Round(Math.Abs(degrees)))
            {
                case 90: return Angle90;
                case 135: return Angle135;
                case 180: return Angle180;
                default: return 0.0;
            }
        }
    }

    /// <summary>
    /// A rebar bar type: which bar of which bar database is asked for (BarSize and Steel, the key of the
    /// lookup) and, once found, its diameters and hook lengths.
    /// </summary>
    [Serializable]
    public class REXRebarBarTypeDescription : REXDBDescription
    {
        public REXRebarBarTypeDescription() { }

        /// <summary>A request for a bar of the named bar database.</summary>
        public REXRebarBarTypeDescription(string dbName) : base(dbName) { }

        /// <summary>A copy of another request (and of what was found for it).</summary>
        public REXRebarBarTypeDescription(REXRebarBarTypeDescription source)
        {
            if (source == null) return;
            REXRebarBarTypeDescription copy = (REXRebarBarTypeDescription)source.Clone();
            DBName = copy.DBName; Directory = copy.Directory; BarSize = copy.BarSize; Steel = copy.Steel;
            BarDiameter = copy.BarDiameter; StandardBendDiamBar = copy.StandardBendDiamBar; StandardBendDiamHook = copy.StandardBendDiamHook;
            StirrupBendDiamBar = copy.StirrupBendDiamBar; StirrupBendDiamHook = copy.StirrupBendDiamHook;
            BarHook = copy.BarHook; StirrupHook = copy.StirrupHook;
        }

        /// <summary>The bar size (the bar's name in the database, e.g. "12").</summary>
        public string BarSize = string.Empty;

        /// <summary>The steel grade of the bar.</summary>
        public string Steel = string.Empty;

        public double BarDiameter;
        public double StandardBendDiamBar;
        public double StandardBendDiamHook;
        public double StirrupBendDiamBar;
        public double StirrupBendDiamHook;

        public REXRebarHookLengths BarHook = new REXRebarHookLengths();
        public REXRebarHookLengths StirrupHook = new REXRebarHookLengths();

        /// <summary>The name of the bar type in the host: size, then steel when there is one.</summary>
        public override string GetName()
        {
            return string.IsNullOrEmpty(Steel) ? BarSize : BarSize + " " + Steel;
        }
    }

    /// <summary>
    /// A rebar hook type: its angle, the side it turns to and whether it is a stirrup or seismic hook.
    /// </summary>
    [Serializable]
    public class REXRebarHookDescription : REXDescription
    {
        public EHookAngles Angle;
        public EHookOrient HookOrient;
        public bool Stirrup;
        public bool Seismic;

        /// <summary>The name of the hook type in the host, e.g. "Standard - 90 deg." or "Stirrup/Tie - 135 deg.".</summary>
        public string GetName()
        {
            string kind = Seismic ? "Stirrup/Tie Seismic" : Stirrup ? "Stirrup/Tie" : "Standard";
            return kind + " - " + (int)Angle + " deg.";
        }
    }
}
