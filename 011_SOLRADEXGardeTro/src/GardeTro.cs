using System;
using System.Collections.Generic;
using Autodesk.SOLRADEX.Root;
using Autodesk.SOLRADEX.Root.Collections;
using Autodesk.SOLRADEX.Root.Collections.Database;
using Autodesk.SOLRADEX.Root.DbObjects;
using Autodesk.SOLRADEX.Steel;
using Autodesk.SOLRADEX.Steel.DbObjects;
using Autodesk.SOLRADEX.Steel.Collections;
using Autodesk.SOLRADEX.Steel.Collections.Database;
using Autodesk.SOLRADEX.Geometry;
using Autodesk.SOLRADEX.Common;
using Autodesk.SOLRADEX.Common.DbObjects;
using Autodesk.SOLRADEX.Common.Collections.Database;
using SOLRADEX.GardeTro.RBCSParts;
using System.Drawing;
using SOLRADEX.GardeTro.Resources.Dialogs;
using SOLRADEX.GardeTro.Resources.Strings;

namespace SOLRADEX.GardeTro
{
    /// <summary>
    /// Define Gardetro static members
    /// </summary>
    public static class GardeTro
    {
        #region Members
        static IRbctDotAutoCAD acad;
        static IRbctDotRcad rcad;
        static RbcsSOLRADEXCommand aCommd;
        static RbcsSOLRADEXProcessor aProcessor;
        static RbcsCollection<int> modifyCollection = null;


        static bool isEventsHide = false;
        static int units = 0;

        static int prec = 0;
        static string regProf = "";
        static string regMate = "";
        static string regConn = "";
        static string regUObj = "";
        static string regLang = "";
        static string regTemp = "";
        static string matProf = "";
        static string matPlate = "";
        static string matBolt = "";
        static string matUObj = "";
        static string famProf = "";
        static string famPlate = "";
        static string famUObj = "";

        /// <summary>
        /// Becomes a comma for inch drawings and a space for metric ones in Init.
        /// </summary>
        static char listSep = ' ';

        /// <summary>
        /// Tolerances for comparing points and vectors. Vectors use the tighter one.
        /// </summary>
        static double equalPoint = 1e-10;
        static double equalVector = 1e-12;

        //SOLRADEX RBCS <-> References dll
        static RbcsTemplatCtr template = null;

        #endregion

        /// <summary>
        /// Looks up a text of the library's string resources by its name (command keywords and
        /// prompts).
        /// </summary>
        public static string GetString(string name)
        {
            return RbcsRes.ResourceManager.GetString(name, RbcsRes.Culture);
        }

        public static Icon SolradexIcon()
        {
            return RbcsRes.SolradexIcon;
        }
        public static Bitmap HideImg()
        {
            return RbcsRes.HideBitmap;
        }
        public static Bitmap DefNewImg()
        {
            return RbcsRes.DefNewBitmap;
        }
        public static Bitmap MatchPropImg()
        {
            return RbcsRes.MatchPropBitmap;
        }

        public static RbcsTemplatCtr RbcsTemplate
        {
            get { return template; }
            set { template = value; }
        }

        /// <summary>
        /// Get Default List Separator
        /// </summary>
        public static char ListSeparator
        {
            get { return listSep; }
        }

        /// <summary>
        /// Error in length determination
        /// </summary>
        public static double EqualPoint
        {
            get { return equalPoint; }
        }

        /// <summary>
        /// Error in length determination
        /// </summary>
        public static double EqualVector
        {
            get { return equalVector; }
        }

        /// <summary>
        /// Convert metric to inch
        /// </summary>
        /// <param name="val">Value to convert</param>
        /// <param name="toInch">Direction</param>
        /// <returns></returns>
        public static double ConvertToInch(double val, bool toInch)
        {
            if (toInch)
                return val / 25.4;
            else
                return val * 25.4;
        }

        /// <summary>
        /// Path to Profile Dictionary file
        /// </summary>
        public static string pathProf
        {
            get { return regProf; }
        }
        /// <summary>
        /// Path to Material Dictionary file
        /// </summary>
        public static string pathMate
        {
            get { return regMate; }
        }
        /// <summary>
        /// Path to Connection file
        /// </summary>
        public static string pathConn
        {
            get { return regConn; }
        }
        /// <summary>
        /// Path to UserObject file
        /// </summary>
        public static string pathUObj
        {
            get { return regUObj; }
        }
        /// <summary>
        /// Path to Language file
        /// </summary>
        public static string pathLang
        {
            get { return regLang; }
        }
        /// <summary>
        /// Path to User Temp Folder
        /// </summary>
        public static string pathTemp
        {
            get { return regTemp; }
        }

        /// <summary>
        /// Events for parameters change management
        /// </summary>
        public static bool HideParameterEvents
        {
            get { return isEventsHide; }
            set { isEventsHide = value; }
        }

        /// <summary>
        /// Detect Unit type
        /// </summary>
        public static int RbcsUnits
        {
            get { return units; }
            set { GardeTro.units = value; }
        }

        /// <summary>
        /// Default material Profile
        /// </summary>
        public static string DfPrMat
        {
            get { return matProf; }
        }

        /// <summary>
        /// Default material Plate
        /// </summary>
        public static string DfPlMat
        {
            get { return matPlate; }
        }

        /// <summary>
        /// Default material Bolt
        /// </summary>
        public static string DfBlMat
        {
            get { return matBolt; }
        }

        /// <summary>
        /// Default material user object
        /// </summary>
        public static string DfUserObjMat
        {
            get { return matUObj; }
        }

        /// <summary>
        /// Default Family name for Profile
        /// </summary>
        public static string DfFamPr
        {
            get { return famProf; }
        }

        /// <summary>
        /// Default Family name for Plate
        /// </summary>
        public static string DfFamPl
        {
            get { return famPlate; }
        }

        /// <summary>
        /// Default Family name for User Object
        /// </summary>
        public static string DfFamUserObj
        {
            get { return famUObj; }
        }

        /// <summary>
        /// Decimal point resolution
        /// </summary>
        public static int UniPrec
        {
            get { return prec; }
        }

        /// <summary>
        /// Get Access to AutoCAD
        /// </summary>
        public static IRbctDotAutoCAD Acad
        {
            get { return acad; }
        }

        /// <summary>
        /// Get Access to RBCS
        /// </summary>
        public static IRbctDotRcad Rcad
        {
            get { return rcad; }
        }

        /// <summary>
        /// Get Access to RBCS SOLRADEX Processor
        /// </summary>
        public static RbcsSOLRADEXProcessor SOLRADEXProcessor
        {
            get { return aProcessor; }
        }

        /// <summary>
        /// Get Access to SOLRADEX BCS command class
        /// </summary>
        public static RbcsSOLRADEXCommand SOLRADEXCommand
        {
            get { return aCommd; }
        }

        /// <summary>
        /// Setter and getter for Modify command collection
        /// </summary>
        public static RbcsCollection<int> ModifyCollection
        {
            get { return modifyCollection; }
            set { modifyCollection = value; }
        }



        /// <summary>
        /// Make RBCS stuff to be accessible
        /// </summary>
        public static void Init(IRbctDotAutoCAD acad, IRbctDotRcad solradex)
        {
            rcad = solradex;
            GardeTro.acad = acad;
            aProcessor = new RbcsSOLRADEXProcessor(GardeTro.acad, rcad);
            aCommd = new RbcsSOLRADEXCommand();

            // initiate 'hide parameters events' property
            HideParameterEvents = true;


            // get a measurement system, if mesurement units are different 0 - inch, 1 - metric 
            object o = GardeTro.acad.ActiveDocument.GetVariable("MEASUREMENT");
            // Any value other than "0" is treated as metric. The drawing must have an active
            // document, or this throws.
            if (o.ToString() == "0")
            {
                GardeTro.units = 0; // inch
                prec = 2;
                listSep = ',';
            }
            else
            {
                GardeTro.units = 1; // metric 
                prec = 0;
                listSep = ' ';
            }

            // The numbers pick entries within each path group as the host numbers them; the order
            // here has no meaning.
            IRbctDotAppSet applSet = GardeTro.rcad.GetAppSet(eRBCT_APPLICATION.RBCT_APP_RBDESIGN);
            regProf = applSet.GetAppPath("PATHDATA", 0);
            regMate = applSet.GetAppPath("PATHDATA", 1);
            regConn = applSet.GetAppPath("PATHDATA", 3);
            regUObj = applSet.GetAppPath("PATHOBJSTEEL", 12);
            regLang = applSet.GetAppPath("PATHRES", 0);
            regTemp = applSet.GetPathDataUser(0);

            // Both helpers read through Rcad, so they must run after rcad is set.
            getDefaultMaterial();
            getDefaultClasses();
        }

        /// <summary>
        /// Set default Material
        /// </summary>
        private static void getDefaultMaterial()
        {
            // profile
            GardeTro.matProf = Rcad.GetSteelMaterialDictionary().GetDefaultMaterial(eRBCS_OBJ.RBCS_OBJ_PROF_STD);

            // plate
            GardeTro.matPlate = Rcad.GetSteelMaterialDictionary().GetDefaultMaterial(eRBCS_OBJ.RBCS_OBJ_PLATE);

            // bolt
            GardeTro.matBolt = Rcad.GetSteelMaterialDictionary().GetDefaultMaterial(eRBCS_OBJ.RBCS_OBJ_BOLT);

            // user object
            GardeTro.matUObj = Rcad.GetSteelMaterialDictionary().GetDefaultMaterial(eRBCS_OBJ.RBCS_OBJ_UOBJ);
        }

        /// <summary>
        /// Get default families
        /// </summary>
        private static void getDefaultClasses()
        {
            IRbcsDotService service = Rcad.GetSteelService();
            IRbcsDotFamilyManager man = service.GetFamilyManager();
            List<Family> fam = man.GetFamilies(Family.ePartType.PART_PROFILE);
            GardeTro.famProf = fam[0].Name;
            fam = man.GetFamilies(Family.ePartType.PART_PLATE);
            GardeTro.famPlate = fam[0].Name;
            fam = man.GetFamilies(Family.ePartType.PART_USER_OBJ);
            GardeTro.famUObj = fam[0].Name;
        }
    }
}
