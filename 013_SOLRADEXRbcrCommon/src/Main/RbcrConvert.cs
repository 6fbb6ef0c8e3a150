using System;
using ADSK = Autodesk;
using ADSK_PREF = SOLRADEX.RbcrCommon.Main.RbcrPref;
using ADSK_COMM = Autodesk.SOLRADEX.Common;
using ADSK_ROOT = Autodesk.SOLRADEX.Root;
using SOLRADEX_BOUND = SOLRADEX.RbcrCommon.Types.RbcrBoundary;
using SOLRADEX_PRTAR = SOLRADEX.RbcrCommon.Types.RbcrPointArray;
using SOLRADEX_PRT = SOLRADEX.RbcrCommon.Types.RbcrPoint;
using SOLRADEX_QLAY = SOLRADEX.RbcrCommon.Types.RbcrLayer;
using SOLRADEX_2DCURVE = SOLRADEX.RbcrCommon.Structures.Rbcr2DCurve;

namespace SOLRADEX.RbcrCommon.Main
{
     /// <summary>
    /// 
    /// Access to the unit conversion services of rebar. So through this class you can
    /// convert values, points and boundaries between units, and numbers to and from text.
    /// 
    /// 
    /// </summary>
    public static class RbcrConvert
    {
        #region Private fields

        /// <summary>
        /// Created once by Init and used only by the string conversions. The unit multipliers are
        /// computed locally and do not use it.
        /// </summary>
        private static ADSK_ROOT.IRbctDotUnitUtil UnitUtilObj;
        #endregion

        /// <summary>
        /// Initialize all the services that provides this class, If this method returns <i>false</i>, all the 
        /// services will not work.
        /// </summary>
        /// <returns>Returns true if the class initialization is ok, false otherwise.</returns>
        internal static bool Init()
        {
            // Needs RbcrSys.Solradex to exist first, so this must run after the system object is set
            // up.
            if (RbcrSys.Solradex == null)
                return false;

            UnitUtilObj = RbcrSys.Solradex.GetUnitUtil(ADSK_ROOT.eRBCT_APPLICATION.eRBCT_APPLICATION_AUTO_CAD);

            // A null util object leaves NumericToString and StringToNumeric returning false. The
            // FromTo conversions still work.
            return UnitUtilObj != null;
        }

        #region Conversion services FromTo

        /// <summary>
        /// Converts a double array value from a given source unit to a given result unit.
        /// </summary>
        /// <param name="value">Double input array.</param>
        /// <param name="sourcERbcrUnit">Units of the input paramenter (value).</param>
        /// <param name="destUnit">Unit to convert from the values to convert</param>
        /// <returns>Input values double[] of input value param,  
        /// given units (source unit) converted to destUnits.</returns>
        public static double[] FromTo(double[] value, ERbcrUnit sourcERbcrUnit, ERbcrUnit destUnit)
        {
            // The bool result is dropped. On failure this returns null.
            double[] outPut;
            RbcrConvert.FromTo(value, sourcERbcrUnit, destUnit, out outPut);
            return outPut;
        }

        /// <summary>
        /// Converts a double array value from a given source unit to a given result unit.
        /// </summary>
        /// <param name="value">Double input array.</param>
        /// <param name="sourcERbcrUnit">Units of the input paramenter (value).</param>
        /// <param name="destUnit">Unit to convert from the values to convert</param>
        /// <param name="result">Input values double[] of input value param,  
        /// given units (source unit) converted to destUnits.</param>
        /// <returns>  <b>true</b> if success, <b>false</b> otherwise. </returns>
        public static bool FromTo(double[] value, ERbcrUnit sourcERbcrUnit, ERbcrUnit destUnit, out double[] result)
        {
            // result stays null on every failing path.
            result = null;

            if (value == null)
            {
                RbcrError.Code = ERbcrErrorCode.ParameterNull;
                return false;
            }

            double multiplier;

            // Mixing categories, such as length into mass, fails here. No RbcrError code is set in
            // that case.
            if(!checkUnits(sourcERbcrUnit, destUnit, out multiplier))
                return false;

            // A new array is always produced, so the input is never changed. An empty input gives
            // an empty output.
            result = new double[value.Length];

            // Every element gets the same factor, so an array of x,y,z coordinates scales
            // uniformly.
            for (int i = 0; i < result.Length; i++)
                result[i] = multiplier * value[i];

            return true;
        }

        /// <summary>
        /// Converts a double value from a given source unit to a given result unit.
        /// </summary>
        /// <param name="value">Object to convert from.</param>
        /// <param name="sourcERbcrUnit">Units of the input paramenter (value).</param>
        /// <param name="destUnit">Unit to convert from the values to convert</param>
        /// <returns>Input value double of input value param,  
        /// given units (source unit) converted to destUnits.</returns>
        public static double FromTo(double value, ERbcrUnit sourcERbcrUnit, ERbcrUnit destUnit)
        {
            // The bool result is dropped. On failure this returns double.NegativeInfinity, the
            // sentinel set in the overload below, not zero.
            double outPut;
            RbcrConvert.FromTo(value, sourcERbcrUnit, destUnit, out outPut);
            return outPut;
        }

        /// <summary>
        /// Converts a double value from a given source unit to a given result unit.
        /// </summary>
        /// <param name="value">Double value to convert from.</param>
        /// <param name="sourcERbcrUnit">Units of the input paramenter.</param>
        /// <param name="destUnit">Unit to convert from the value to convert</param>
        /// <param name="result">Result value in destUnit param.</param>
        /// <returns>true if success, false otherwise.</returns>
        public static bool FromTo(double value, ERbcrUnit sourcERbcrUnit, ERbcrUnit destUnit, out double result)
        {
            // NegativeInfinity marks failure for callers that ignore the return value.
            result = double.NegativeInfinity;

            double[] MyResult;

            // The scalar goes through the array overload so both use the same multiplier.
            double[] valueAry = new double[1] { value };

            if (!FromTo(valueAry, sourcERbcrUnit, destUnit, out MyResult))
                return false;

            if (MyResult == null)
                return false;

            if (MyResult.Length < 1)
                return false;

            result = MyResult[0];

            return true;
        }

        /// <summary>
        /// Converts a <see cref="RbcrPointArray"/> value from a given source unit to a given result unit.
        /// </summary>
        /// <param name="value">RbcrPointArray value to convert from.</param>
        /// <param name="sourcERbcrUnit">Units of the input paramenter.</param>
        /// <param name="destUnit">Units to convert from value.</param>
        /// <returns>Input value RbcrPointArray of input value param,  
        /// given units (source unit) converted to destUnits.</returns>
        public static SOLRADEX_PRTAR FromTo(SOLRADEX_PRTAR value, ERbcrUnit sourcERbcrUnit, ERbcrUnit destUnit)
        {
            // The bool result is dropped. On failure this returns null.
            SOLRADEX_PRTAR result;
            RbcrConvert.FromTo(value, sourcERbcrUnit, destUnit, out result);
            return result;
        }

        /// <summary>
        /// Converts a <see cref="RbcrPointArray"/> value from a given source unit to a given result unit.
        /// </summary>
        /// <param name="value">RbcrPointArray value to convert from.</param>
        /// <param name="sourcERbcrUnit">Units of the input paramenter.</param>
        /// <param name="destUnit">Unit to convert from the values to convert</param>
        /// <param name="result">Result returned value.</param>
        /// <returns>true if success, false otherwise.</returns>
        public static bool FromTo(SOLRADEX_PRTAR value, ERbcrUnit sourcERbcrUnit, ERbcrUnit destUnit, out SOLRADEX_PRTAR result)
        {
            // result stays null on every failing path.
            result = null;

            double [] arrayPrts;

            // asArray flattens the points into one coordinate array; the array overload scales it
            // and the points are rebuilt from it.
            if(!FromTo(value.asArray(),sourcERbcrUnit,destUnit,out arrayPrts))
                return false;

            if (arrayPrts == null)
                return false;

            result = new SOLRADEX_PRTAR(arrayPrts);

            return true;
        }

        /// <summary>
        /// Converts a <see cref="RbcrPoint"/> value from a given source unit to a given result unit.
        /// </summary>
        /// <param name="value">RbcrPointArray value to convert from.</param>
        /// <param name="sourcERbcrUnit">Units of the input paramenter.</param>
        /// <param name="destUnit">Unit to convert from the values to convert</param>
        /// <returns>Input value RbcrPointArray of input value param,  
        /// given units (source unit) converted to destUnits.</returns>
        public static SOLRADEX_PRT FromTo(SOLRADEX_PRT value, ERbcrUnit sourcERbcrUnit, ERbcrUnit destUnit)
        {
            // The bool result is dropped. On failure this returns null.
            SOLRADEX_PRT result;
            RbcrConvert.FromTo(value, sourcERbcrUnit, destUnit, out result);
            return result;
        }
        
        /// <summary>
        /// Converts a <see cref="RbcrPoint"/> value from a given source unit to a given result unit.
        /// </summary>
        /// <param name="value">RbcrPointArray value to convert from.</param>
        /// <param name="sourcERbcrUnit">Units of the input paramenter.</param>
        /// <param name="destUnit">Unit to convert from the values to convert</param>
        /// <param name="result">Result returned value.</param>
        /// <returns>true if success, false otherwise.</returns>
        public static bool FromTo(SOLRADEX_PRT value, ERbcrUnit sourcERbcrUnit, ERbcrUnit destUnit, out SOLRADEX_PRT result)
        {
            result = null;

            double[] arrayPrts;

            // All three coordinates are scaled by the same length factor.
            if (!FromTo(value.asArray(), sourcERbcrUnit, destUnit, out arrayPrts))
                return false;

            if (arrayPrts == null)
                return false;

            result = new SOLRADEX_PRT(arrayPrts);

            return true;
        }

        /// <summary>
        /// Converts a <see cref="RbcrBoundary"/> value from a given source unit to a given result unit.
        /// </summary>
        /// <param name="value">RbcrBoundary value to convert from.</param>
        /// <param name="sourcERbcrUnit">Units of the input paramenter.</param>
        /// <param name="destUnit">Unit to convert from the values to convert</param>
        /// <returns>Input value RbcrBoundary of input value param,  
        /// given units (source unit) converted to destUnits.</returns>
        public static SOLRADEX_BOUND FromTo(SOLRADEX_BOUND value, ERbcrUnit sourcERbcrUnit, ERbcrUnit destUnit)
        {
            // The bool result is dropped. On failure this returns null.
            SOLRADEX_BOUND result;
            RbcrConvert.FromTo(value, sourcERbcrUnit, destUnit, out result);
            return result;
        }

        /// <summary>
        /// Converts a <see cref="RbcrBoundary"/> value from a given source unit to a given result unit.
        /// </summary>
        /// <param name="value">RbcrBoundary value to convert from.</param>
        /// <param name="sourcERbcrUnit">Units of the input paramenter.</param>
        /// <param name="destUnit">Unit to convert from the values to convert</param>
        /// <param name="result">Result returned value.</param>
        /// <returns>true if success, false otherwise.</returns>
        public static bool FromTo(SOLRADEX_BOUND value, ERbcrUnit sourcERbcrUnit, ERbcrUnit destUnit, out SOLRADEX_BOUND result)
        {
            // result stays null on every failing path.
            result = null;

            if (value == null)
            {
                RbcrError.Code = ERbcrErrorCode.ParameterNull;
                return false;
            }

            // Creates an array of points with bounday Min and Max points
            SOLRADEX_PRTAR prts = new SOLRADEX_PRTAR();

            // Min goes in first and Max second; the result is rebuilt from arrayPrts[0] and [1] in
            // that same order.
            prts.Add(value.Min);
            // A positive multiplier keeps Min below Max after scaling, so the corners stay in
            // their roles.
            prts.Add(value.Max);

            SOLRADEX_PRTAR arrayPrts;
            if(!FromTo(prts, sourcERbcrUnit, destUnit, out arrayPrts))
                return false;
            
            if ( arrayPrts == null)
                return false;

            // Both corners are needed to build the boundary; fewer than two points is treated as a
            // failure.
            if (arrayPrts.Count < 2)
                return false;

            result = new SOLRADEX_BOUND(arrayPrts[0], arrayPrts[1]);

            return true;
        }


        /// <summary>
        /// Converts a RbctDotPoint3d value from a given source unit to a given result unit.
        /// </summary>
        /// <param name="value">RbctDotPoint3d value to convert from.</param>
        /// <param name="sourcERbcrUnit">Units of the input paramenter.</param>
        /// <param name="destUnit">Unit to convert from the values to convert</param>
        /// <returns>Input value RbctDotPoint3d of input value param,  
        /// given units (source unit) converted to destUnits.</returns>
        public static ADSK_COMM.RbctDotPoint3d FromTo(ADSK_COMM.RbctDotPoint3d value, ERbcrUnit sourcERbcrUnit, ERbcrUnit destUnit)
        {
            // The bool result is dropped. On failure this returns null.
            ADSK_COMM.RbctDotPoint3d result;
            RbcrConvert.FromTo(value, sourcERbcrUnit, destUnit, out result);
            return result;
        }

        /// <summary>
        /// Converts a RbctDotPoint3d value from a given source unit to a given result unit.
        /// </summary>
        /// <param name="value">RbctDotPoint3d value to convert from.</param>
        /// <param name="sourcERbcrUnit">Units of the input paramenter.</param>
        /// <param name="destUnit">Unit to convert from the values to convert</param>
        /// <param name="result">Result returned value.</param>
        /// <returns>true if success, false otherwise.</returns>
        public static bool FromTo(ADSK_COMM.RbctDotPoint3d value, ERbcrUnit sourcERbcrUnit, ERbcrUnit destUnit, out ADSK_COMM.RbctDotPoint3d result)
        {
            result = null;

            // Written as null == value; a null point fails with ParameterNull.
            if (null == value)
            {
                RbcrError.Code = ERbcrErrorCode.ParameterNull;
                return false;
            }

            SOLRADEX_PRT outPut;
            // The point is converted through RbcrPoint so it gets the same length factor as every
            // other point type.
            if(!FromTo(new SOLRADEX_PRT(value.x, value.y, value.z), sourcERbcrUnit, destUnit, out outPut))
                return false;
                
            if (null == outPut)
                return false;

            // A new RbctDotPoint3d is returned, so the input point is left unchanged.
            result = new ADSK_COMM.RbctDotPoint3d(outPut.X, outPut.Y, outPut.Z);

            return true;
        }

        #endregion

        #region Conversion UserToWork / WorkToUser
        
        /// <summary>
        /// Converts a double array from user units to work untis.
        /// </summary>
        /// <param name="value">A double array to convert from.</param>
        /// <returns>A double array in work uits.</returns>
        public static double[] UserToWork(double[] value)
        {
            // User and Work units are read from RbcrPref on every call, so changing the
            // preferences affects later conversions.
            return FromTo(value, ADSK_PREF.Units.User, ADSK_PREF.Units.Work);
        }
        
        /// <summary>
        /// Converts a double array from user units to work units and returns if it is correct or not.
        /// </summary>
        /// <param name="value">A double array to convert from.</param>
        /// <param name="result">Converted double array in work units.</param>
        /// <returns>true if value was converted is not, false otherwise.</returns>
        public static bool UserToWork(double[] value, out double[] result)
        {
            // Fails when the User and Work units belong to different categories.
            return FromTo(value, ADSK_PREF.Units.User, ADSK_PREF.Units.Work, out result);
        }

        /// <summary>
        /// Converts a double value from user units to work units.
        /// </summary>
        public static double UserToWork(double value)
        {
            // Returns NegativeInfinity if the preference units cannot be converted.
            return FromTo(value, ADSK_PREF.Units.User, ADSK_PREF.Units.Work);
        }

        /// <summary>
        /// Converts a double value from user units to work units.
        /// </summary>
        public static bool UserToWork(double value, out double result)
        {
            // result is NegativeInfinity on failure.
            return FromTo(value, ADSK_PREF.Units.User, ADSK_PREF.Units.Work, out result);
        }

        /// <summary>
        /// Converts RbcrPointArray value from user units to work units.
        /// </summary>
        public static SOLRADEX_PRTAR UserToWork(SOLRADEX_PRTAR value)
        {
            // Returns null on failure.
            return FromTo(value, ADSK_PREF.Units.User, ADSK_PREF.Units.Work);
        }

        /// <summary>
        /// Converts RbcrPointArray value from user units to work units.
        /// </summary>
        public static bool UserToWork(SOLRADEX_PRTAR value, out SOLRADEX_PRTAR result)
        {
            // result is null on failure.
            return FromTo(value, ADSK_PREF.Units.User, ADSK_PREF.Units.Work, out result);
        }

        /// <summary>
        /// Converst a <see cref="RbcrPoint"/> value from user units to work units.
        /// </summary>
        public static SOLRADEX_PRT UserToWork(SOLRADEX_PRT value)
        {
            // Returns null on failure.
            return FromTo(value, ADSK_PREF.Units.User, ADSK_PREF.Units.Work);
        }

        /// <summary>
        /// Converst a <see cref="RbcrPoint"/> value from user units to work units.
        /// </summary>
        public static bool UserToWork(SOLRADEX_PRT value, out SOLRADEX_PRT result)
        {
            // result is null on failure.
            return FromTo(value, ADSK_PREF.Units.User, ADSK_PREF.Units.Work, out result);
        }

        /// <summary>
        /// Converst a <see cref="RbcrBoundary"/> value from user units to work units.
        /// </summary>
        public static SOLRADEX_BOUND UserToWork(SOLRADEX_BOUND value)
        {
            // Returns null on failure or when value is null.
            return FromTo(value, ADSK_PREF.Units.User, ADSK_PREF.Units.Work);
        }

        /// <summary>
        /// Converst a <see cref="RbcrBoundary"/> value from user units to work units.
        /// </summary>
        public static bool UserToWork(SOLRADEX_BOUND value, out SOLRADEX_BOUND result)
        {
            // result is null on failure or when value is null.
            return FromTo(value, ADSK_PREF.Units.User, ADSK_PREF.Units.Work, out result);
        }

        /// <summary>
        /// Converst a RbctDotPoint3d value from user units to work units.
        /// </summary>
        public static ADSK_COMM.RbctDotPoint3d UserToWork(ADSK_COMM.RbctDotPoint3d value)
        {
            // Returns null on failure or when value is null.
            return FromTo(value, ADSK_PREF.Units.User, ADSK_PREF.Units.Work);
        }

        /// <summary>
        /// Converst a RbctDotPoint3d value from user units to work units.
        /// </summary>
        public static bool UserToWork(ADSK_COMM.RbctDotPoint3d value, out ADSK_COMM.RbctDotPoint3d result)
        {
            // result is null on failure or when value is null.
            return FromTo(value, ADSK_PREF.Units.User, ADSK_PREF.Units.Work, out result);
        }
        #region 

        /// <summary>
        /// Converts a double array from work units to user units.
        /// </summary>
        public static double[] WorkToUser(double[] value)
        {
            // The reverse of UserToWork. Returns null on failure.
            return FromTo(value, ADSK_PREF.Units.Work, ADSK_PREF.Units.User);
        }

        /// <summary>
        /// Converts a double array from work units to user units.
        /// </summary>
        public static bool WorkToUser(double[] value, out double[] result)
        {
            // result is null on failure.
            return FromTo(value, ADSK_PREF.Units.Work, ADSK_PREF.Units.User, out result);
        }

        /// <summary>
        /// Converts a double value from work units to user units.
        /// </summary>
        public static double WorkToUser(double value)
        {
            // Returns NegativeInfinity on failure.
            return FromTo(value, ADSK_PREF.Units.Work, ADSK_PREF.Units.User);
        }
        
        /// <summary>
        /// Converts a double value from work units to user units.
        /// </summary>
        public static bool WorkToUser(double value, out double result)
        {
            // result is NegativeInfinity on failure.
            return FromTo(value, ADSK_PREF.Units.Work, ADSK_PREF.Units.User, out result);
        }

        /// <summary>
        /// Converst RbcrPointArray value from work units to user units.
        /// </summary>
        public static SOLRADEX_PRTAR WorkToUser(SOLRADEX_PRTAR value)
        {
            // Returns null on failure.
            return FromTo(value, ADSK_PREF.Units.Work, ADSK_PREF.Units.User);
        }

        /// <summary>
        /// Converst RbcrPointArray value from work units to user units.
        /// </summary>
        public static bool WorkToUser(SOLRADEX_PRTAR value, out SOLRADEX_PRTAR result)
        {
            // result is null on failure.
            return FromTo(value, ADSK_PREF.Units.Work, ADSK_PREF.Units.User, out result);
        }
        
        /// <summary>
        /// Converst RbcrPoint value from work units to user units.
        /// </summary>
        public static SOLRADEX_PRT WorkToUser(SOLRADEX_PRT value)
        {
            // Returns null on failure.
            return FromTo(value, ADSK_PREF.Units.Work, ADSK_PREF.Units.User);
        }

        /// <summary>
        /// Converst RbcrPoint value from work units to user units.
        /// </summary>
        public static bool WorkToUser(SOLRADEX_PRT value, out SOLRADEX_PRT result)
        {
            // result is null on failure.
            return FromTo(value, ADSK_PREF.Units.Work, ADSK_PREF.Units.User, out result);
        }
        

        /// <summary>
        /// Converts RbcrBoundary value from work units to user units.
        /// </summary>
        public static SOLRADEX_BOUND WorkToUser(SOLRADEX_BOUND value)
        {
            // Returns null on failure or when value is null.
            return FromTo(value, ADSK_PREF.Units.Work, ADSK_PREF.Units.User);
        }

        /// <summary>
        /// Converts RbcrBoundary value from work units to user units.
        /// </summary>
        public static bool WorkToUser(SOLRADEX_BOUND value, out SOLRADEX_BOUND result)
        {
            // result is null on failure or when value is null.
            return FromTo(value, ADSK_PREF.Units.Work, ADSK_PREF.Units.User, out result);
        }

        /// <summary>
        /// Converts RbctDotPoint3d value from work units to user units.
        /// </summary>
        public static ADSK_COMM.RbctDotPoint3d WorkToUser(ADSK_COMM.RbctDotPoint3d value)
        {
            // Returns null on failure or when value is null.
            return FromTo(value, ADSK_PREF.Units.Work, ADSK_PREF.Units.User);
        }

        /// <summary>
        /// Converts RbctDotPoint3d value from work units to user units.
        /// </summary>
        public static bool WorkToUser(ADSK_COMM.RbctDotPoint3d value, out ADSK_COMM.RbctDotPoint3d result)
        {
            // result is null on failure or when value is null.
            return FromTo(value, ADSK_PREF.Units.Work, ADSK_PREF.Units.User, out result);
        }

        #endregion

        #endregion

        #region Numeric to String and String to Numeric Methods

        /// <summary>
        /// Converts a double value to a formatted string using the specified type and
        /// no precision. The format used to interpret the coordinates and return
        /// the string is that specified by the user in the Options dialog box.
        /// </summary>
        /// <param name="value">The double number to convert</param>
        /// <param name="text">Text result.</param>
        /// <param name="etype">Specifies the type of the conversion.</param>
        /// <returns>True if success, false otherwise.</returns>
        public static bool NumericToString(double value, out string text, ADSK_ROOT.eRBCT_UNITS_TYPE etype)
        {
            // Precision 0 is passed on to the unit util unchanged.
            return NumericToString(value, out text, etype, 0);
        }

        /// <summary>
        /// Converts a double value given in decimal coordinates to a formatted string
        /// using the specified data. The format used to interpret the coordinates and return
        /// the string is that specified by the user in the Options dialog box.
        /// </summary>
        /// <param name="value">The double number to convert</param>
        /// <param name="text">Text result.</param>
        /// <param name="iprec"> Specifies the precision to be used.</param>
        /// <returns> True if success, false otherwise.</returns>
        public static bool NumericToString(double value, out string text, int iprec)
        {
            // Decimal is the type used when only a precision is given.
            return NumericToString(value, out text, ADSK_ROOT.eRBCT_UNITS_TYPE.eDecimal, iprec);
        }

        /// <summary>
        /// Converts a double value given in RBCT_UNIT coordinates to a formatted string
        /// using the specified data. The format used to interpret the coordinates and return
        /// the string is that specified by the user in the Options dialog box.
        /// </summary>
        /// <param name="value">The double number to convert</param>
        /// <param name="text">Text result.</param>
        /// <param name="etype">Specifies whether the string returned is in
        /// decimal or an architectural coordinate.</param>
        /// <param name="iprec">Specifies the precision to be used.</param>
        /// <returns>True if success, false otherwise. </returns>
        public static bool NumericToString(double value, out string text, ADSK_ROOT.eRBCT_UNITS_TYPE etype, int iprec)
        {
            // text stays null when the util object is missing.
            text = null;

            // Before a successful Init this always returns false.
            if (UnitUtilObj == null)
                return false;
            
            // The output is passed by ref because the util fills it in. Its bool result is
            // returned as is.
            return UnitUtilObj.Numeric2String(value, ref text, etype, iprec);
        }


        /// <summary>
        /// Converts a formatted string to a double value. The format
        /// used to interpret the formatted string is that used by the CAD
        /// operator in the Options dialog box.
        /// </summary>
        /// <param name="text">Text to convert.</param>
        /// <param name="value">Double value result.</param>
        /// <returns>True if success, false otherwise.</returns>
        public static bool StringToNumeric(string text, out double value)
        {
            // Decimal is the type assumed when none is given.
            return StringToNumeric(text, out value, ADSK_ROOT.eRBCT_UNITS_TYPE.eDecimal);
        }
        
        /// <summary>
        ///  Converts a formatted string to a double value. The format
        /// used to interpret the formatted string is that used by the CAD
        /// operator in the Options dialog box.
        /// </summary>
        /// <param name="text">Text to convert.</param>
        /// <param name="value">Double value result.</param>
        /// <param name="etype">Specifies the type of coordinate for the form of the double
        /// to return.</param>
        /// <returns> True if success, false otherwise. </returns>
        public static bool StringToNumeric(string text, out double value, ADSK_ROOT.eRBCT_UNITS_TYPE etype)
        {
            // value is 0 when the util object is missing, so callers must check the bool rather
            // than the value.
            value = 0;

            if (UnitUtilObj == null)
                return false;

            // Parsing follows the util's rules for etype; a failure is shown by its bool result.
            return UnitUtilObj.String2Numeric(text, ref value, etype);
        }

        #endregion        

        

        #region Private methods

        /// <summary>
        /// Returns the factor that turns source values into dest values. false means the two units
        /// belong to different categories.
        /// </summary>
        private static bool checkUnits(ERbcrUnit source, ERbcrUnit dest, out double multiplier)
        {
            // Equal units always succeed with a factor of 1, even if a unit falls in no category.
            multiplier = 1;

            // Return if there's no need to convert
            if (source == dest)
                return true;

            // If conversion is needed
            if (ADSK_PREF.Units.isLength(source) && ADSK_PREF.Units.isLength(dest))
            {
                // Lengths are converted through millimetres.
                multiplier = lengthMultiplier(source, dest);
                return true;
            }
            else if (ADSK_PREF.Units.isArea(source) && ADSK_PREF.Units.isArea(dest))
            {
                // Areas are converted through square millimetres.
                multiplier = areaMultiplier(source, dest);
                return true;
            }
            else if (ADSK_PREF.Units.isMass(source) && ADSK_PREF.Units.isMass(dest))
            {
                // Masses are converted through kilograms.
                multiplier = massMultiplier(source, dest);
                return true;
            }
            else if (ADSK_PREF.Units.isForce(source) && ADSK_PREF.Units.isForce(dest))
            {
                // Forces are converted through the unit that pounds-force are defined against.
                multiplier = forceMultiplier(source, dest);
                return true;
            }

            // You cannot convert between Length, Area, Mass or Force
            return false;
        }

        /// <summary>
        /// Each unit is taken into millimetres by srcMultiplier and out of them by dstMultiplier.
        /// Example: 250 CM becomes 250 × 10 / 1000 = 2.5 M.
        /// </summary>
        private static double lengthMultiplier(ERbcrUnit source, ERbcrUnit dest)
        {
            // ranges in millimeters
            const double meterRange = 1000;
            // A range is how many millimetres one unit holds.
            const double decimeterRange = 100;
            const double centimeterRange = 10;
            const double inchRange = 25.4;
            // 1 FT = 12 × 25.4 = 304.8 mm, so FT to IN is 304.8 / 25.4 = 12.
            const double footRange = inchRange * 12;

            // multipliers
            double srcMultiplier = ADSK_PREF.Units.isImperial ? 1 / inchRange : 1.0;
            // The imperial starting values 1/25.4 and 25.4 always multiply to 1, so isImperial
            // never changes the result.
            double dstMultiplier = ADSK_PREF.Units.isImperial ? inchRange : 1.0;
            
            // A source unit not listed here, such as millimetres, keeps a range of 1 and is
            // treated as millimetres.
            if (source == ERbcrUnit.CM) srcMultiplier *= centimeterRange;
            else if (source == ERbcrUnit.DM) srcMultiplier *= decimeterRange;
            else if (source == ERbcrUnit.M) srcMultiplier *= meterRange;
            else if (source == ERbcrUnit.IN) srcMultiplier *= inchRange;
            else if (source == ERbcrUnit.FT) srcMultiplier *= footRange;

            // A dest unit not listed here is also treated as millimetres, so MM to M gives 1/1000.
            if (dest == ERbcrUnit.CM) dstMultiplier /= centimeterRange;
            else if (dest == ERbcrUnit.DM) dstMultiplier /= decimeterRange;
            else if (dest == ERbcrUnit.M) dstMultiplier /= meterRange;
            else if (dest == ERbcrUnit.IN) dstMultiplier /= inchRange;
            else if (dest == ERbcrUnit.FT) dstMultiplier /= footRange;

            // The product is sourceRange / destRange, for example M to IN = 1000 / 25.4 ≈ 39.37.
            return srcMultiplier * dstMultiplier;
        }

        /// <summary>
        /// Same scheme as lengthMultiplier, with every range squared.
        /// </summary>
        private static double areaMultiplier(ERbcrUnit source, ERbcrUnit dest)
        {
            // ranges in millimeters
            const double meterRange = 1000;
            // A range is millimetres per unit, squared before use.
            const double decimeterRange = 100;
            const double centimeterRange = 10;
            const double inchRange = 25.4;
            const double footRange = inchRange * 12;

            // multipliers
            double srcMultiplier = ADSK_PREF.Units.isImperial ? Math.Pow(1 / inchRange, 2) : 1.0;
            // The imperial starting values, (1/25.4)² and 25.4², cancel, so isImperial does not
            // change the result.
            double dstMultiplier = ADSK_PREF.Units.isImperial ? Math.Pow(inchRange, 2) : 1.0;
            
            // An unlisted source unit counts as square millimetres. Example: M2 to CM2 = 1,000,000
            // / 100 = 10,000.
            if (source == ERbcrUnit.CM2) srcMultiplier *= Math.Pow(centimeterRange, 2);
            else if (source == ERbcrUnit.DM2) srcMultiplier *= Math.Pow(decimeterRange, 2);
            else if (source == ERbcrUnit.M2) srcMultiplier *= Math.Pow(meterRange, 2);
            else if (source == ERbcrUnit.IN2) srcMultiplier *= Math.Pow(inchRange, 2);
            else if (source == ERbcrUnit.FT2) srcMultiplier *= Math.Pow(footRange, 2);

            // An unlisted dest unit counts as square millimetres. Example: FT2 to IN2 = 92903.04 /
            // 645.16 = 144.
            if (dest == ERbcrUnit.CM2) dstMultiplier /= Math.Pow(centimeterRange, 2);
            else if (dest == ERbcrUnit.DM2) dstMultiplier /= Math.Pow(decimeterRange, 2);
            else if (dest == ERbcrUnit.M2) dstMultiplier /= Math.Pow(meterRange, 2);
            else if (dest == ERbcrUnit.IN2) dstMultiplier /= Math.Pow(inchRange, 2);
            else if (dest == ERbcrUnit.FT2) dstMultiplier /= Math.Pow(footRange, 2);

            // The product is the source area in mm² divided by the dest area in mm².
            return srcMultiplier * dstMultiplier;
        }

        /// <summary>
        /// Ranges are kilograms per unit, and any unit not listed counts as kilograms.
        /// </summary>
        private static double massMultiplier(ERbcrUnit source, ERbcrUnit dest)
        {
            // Ranges in kilograms
            const double T = 1000;
            // LB and USTONS are rounded values, so converting back and forth is not exact: 1
            // USTONS gives 907.2 / 0.4536 = 2000 LB.
            const double LB = 0.4536;
            const double USTONS = 907.2;

            // multipliers
            double srcMultiplier = ADSK_PREF.Units.isImperial ? 1 / LB : 1.0;
            // The imperial starting values 1/LB and LB cancel, so isImperial does not change the
            // result.
            double dstMultiplier = ADSK_PREF.Units.isImperial ? LB : 1.0;
            
            // Example: T to LB = 1000 / 0.4536 ≈ 2204.6.
            if (source == ERbcrUnit.T) srcMultiplier *= T;
            else if (source == ERbcrUnit.LB) srcMultiplier *= LB;
            else if (source == ERbcrUnit.USTONS) srcMultiplier *= USTONS;

            // Example: USTONS to T = 907.2 / 1000 = 0.9072.
            if (dest == ERbcrUnit.T) dstMultiplier /= T;
            else if (dest == ERbcrUnit.LB) dstMultiplier /= LB;
            else if (dest == ERbcrUnit.USTONS) dstMultiplier /= USTONS;

            // The product is kilograms per source unit divided by kilograms per dest unit.
            return srcMultiplier * dstMultiplier;
        }

        private static double forceMultiplier(ERbcrUnit source, ERbcrUnit dest)
        {
            // LBF is the number of pounds-force in one base force unit; its reciprocal, about
            // 4.448, is the number of base units in one pound-force.
            double LBF = 0.2248089431128759;
            
            // multipliers
            double srcMultiplier = ADSK_PREF.Units.isImperial ? LBF : 1.0;
            // The imperial starting values multiply to about 1, so isImperial has practically no
            // effect.
            double dstMultiplier = ADSK_PREF.Units.isImperial ? 4.4482216150000005 : 1.0;
            
            // Only LBF is handled; any other force unit counts as the base unit, so source LBF
            // scales by about 4.448.
            if (source == ERbcrUnit.LBF) srcMultiplier /= LBF;
            
            // Example: converting 10 base units to LBF gives 10 × 0.2248 ≈ 2.248.
            if (dest == ERbcrUnit.LBF) dstMultiplier *= LBF;

            // Between two units that are not LBF, the factor is 1, or almost 1 when isImperial is
            // set.
            return srcMultiplier * dstMultiplier;
        }
        #endregion
    }
   
}
