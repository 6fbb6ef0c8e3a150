using System.Windows;
using System.Xml.Serialization;
using Autodesk.Revit.DB;
using Autodesk.Revit.UI;
using REX.Shared.Common.Geometry;

namespace REX.Shared.Common.Geometry
{
    /// <summary>
    /// Tuzemná (CZ) a Europská(EU) reprezentace rozměrů jednotlivých typů profilů pro Revit
    /// </summary>
    public class REXSectionDimens
    {
        #region C R E A T E  &  D E S T R O Y  -------------------------------------------
        /// <summary>
        /// Konstruktor pro vyčištění rozměrů
        /// </summary>
        public REXSectionDimens()
        {
            // Clear is the only initialiser, so a new instance starts with every dimension at
            // zero; a field added later must also be reset in Clear or it will keep its value
            // across resets.
            Clear();
        }
        #endregion --------------------------------------------------------------------------

        #region M E T H O D S  --------------------------------------------------------------
        /// <summary>
        /// Vyčištění dat
        /// </summary>
        public void Clear()
        {
            // Resets all fifteen fields to 0.0; zero is the same state a new instance starts in,
            // so zero serves as "not given" for the optional second values such as bf2 and tf2.
            b = 0.0;
            h = 0.0;
            bf = 0.0;
            bf2 = 0.0;
            tf = 0.0;
            tf2 = 0.0;
            tw = 0.0;
            rad = 0.0;
            b2 = 0.0;
            w = 0.0;
            w2 = 0.0;
            hadd = 0.0;
            hadd2 = 0.0;
            r = 0.0;
            r2 = 0.0;
        }
        #endregion --------------------------------------------------------------------------
        /// <summary>
        /// Šířka [mm]
        /// </summary>
        public double b;

        /// <summary>
        /// Výška [mm]
        /// </summary>
        public double h;

        /// <summary>
        /// Šířka příruby [mm]
        /// </summary>
        public double bf;

        /// <summary>
        /// Šířka příruby [mm] - není vždy zadaná
        /// </summary>
        public double bf2;

        /// <summary>
        /// Tloušťka příruby [mm]
        /// </summary>
        public double tf;

        /// <summary>
        /// Tloušťka příruby [mm] - není vždy zadaná
        /// </summary>
        public double tf2;

        /// <summary>
        /// Tloušťka stěny [mm]
        /// </summary>
        public double tw;

        /// <summary>
        /// Zaoblení stěny [mm]
        /// </summary>
        public double rad;

        /// <summary>
        /// Šířka přidruživá [mm]
        /// </summary>
        public double b2;

        /// <summary>
        /// šířka průřezu pro profil L [mm]
        /// </summary>
        public double w;
        /// <summary>
        /// Second width paired with w; it stays 0.0 unless it is set.
        /// </summary>
        public double w2;

        /// <summary>
        /// výška průřezu pro profil ZA a ZU [mm]
        /// </summary>
        public double hadd;
        /// <summary>
        /// Second height paired with hadd; it stays 0.0 unless it is set.
        /// </summary>
        public double hadd2;

        /// <summary>
        /// zaoblení [mm]
        /// </summary>
        public double r;
        /// <summary>
        /// Second radius paired with r; it stays 0.0 unless it is set.
        /// </summary>
        public double r2;
    }
}
