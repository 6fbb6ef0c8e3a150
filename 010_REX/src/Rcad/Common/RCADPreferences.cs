namespace Rcad.Common
{
	using System;

	using RBCTCOMSERVERLib;

	/// <summary>
	/// Class wich contains definitions of Autodesk preferences
	/// </summary>
	public class RCADPreferences
	{
		#region Autodesk preferences fields

		/// <summary>
		/// RBCR preferences
		/// </summary>
		public RCADPrefRBCR RBCR;

		/// <summary>
		/// Settings for units of measurement
		/// </summary>
		public RCADPrefJobUnits Unit;

		/// <summary>
		/// Settings for precission measurement
		/// </summary>
		public RCADPrefJobPrecision Prec;

		/// <summary>
		/// Settings for materials
		/// </summary>
		public RCADPrefMaterial Material;

		/// <summary>
		/// Styles of tabels, descriptions and dimensions
		/// </summary>
		public RCADPrefStyleShape Shape;

		/// <summary>
		/// Styles of tabels, descriptions and dimensions
		/// </summary>
		public RCADPrefStyleDistribution Distr;

		/// <summary>
		/// Styles of tabels, descriptions and dimensions
		/// </summary>
		public RCADPrefStylePulledBar Pull;

		/// <summary>
		/// Dimension style settings
		/// </summary>
		public RCADPrefDimensions Dim;

		/// <summary>
		/// Symbol style settings
		/// </summary>
		public RCADPrefSymbol Symbol;

		#endregion

		#region Private Fields

		private RBCTCOMSERVERLib.RbctRcad m_Rcad = null;

		#endregion

		#region Constructor

		/// <summary>
		/// RCADPreferences Constructor
		/// </summary>
		/// <param name="_Rcad"></param>
		/// <param name="_Acad"></param>
		public RCADPreferences(RBCTCOMSERVERLib.RbctRcad _Rcad, RBCTCOMSERVERLib.RbctAutoCAD _Acad): 
			this(_Rcad, _Acad, false)
		{
		}

		/// <summary>
		/// RCADPreferences Constructor
		/// </summary>
		/// <param name="_Rcad"></param>
		/// <param name="_Acad"></param>
		public RCADPreferences(RBCTCOMSERVERLib.RbctRcad _Rcad, RBCTCOMSERVERLib.RbctAutoCAD _Acad, bool bDebug)
		{
			// retrive AutodDesk object that represents preferences settings
			m_Rcad = _Rcad;

			// local initialization
			this.Unit = new RCADPrefJobUnits(_Rcad);
			// Unit must be built first: Prec, Material and RBCR read it in their constructors, and
			// Material calls this.Convert, which reads this.Unit.Work and this.Unit.Imperial.
			this.Prec = new RCADPrefJobPrecision(_Rcad, this.Unit);
			// Material is built before RBCR because RBCR reads NormDesign and NormRnf from it.
			this.Material = new RCADPrefMaterial(_Rcad, this, this.Unit);
			// Style objects keep a reference to this instance and convert their raw sizes through
			// ToWorkUnit on every read, so they always follow the current Unit.
			this.Shape = new RCADPrefStyleShape(_Rcad, this);
			this.Distr = new RCADPrefStyleDistribution(_Rcad, this);
			this.Pull = new RCADPrefStylePulledBar(_Rcad, this);
			this.Dim = new RCADPrefDimensions(_Acad, this);
			// RBCR needs Unit for the line scale and Material for the norm names, so it comes
			// after both.
			this.RBCR = new RCADPrefRBCR(_Rcad, this.Unit, this.Material, bDebug);
			this.Symbol = new RCADPrefSymbol(_Rcad, this);
		}

		#endregion

		#region SetSymbolStyle

		/// <summary>
		/// SetSymbolStyle
		/// </summary>
		/// <param name="Rcad"></param>
		public void SetSymbolStyle(RBCTCOMSERVERLib.RbctRcad _Rcad)
		{
			// Replaces the whole symbol style object with a fresh read of the section symbol
			// defaults; other styles keep what they read at construction.
			this.Symbol = new RCADPrefSymbol(_Rcad, this);
		}
		#endregion

        #region Unit conversion functions

        /// <summary>
        /// Converts values from user unit to job unit
        /// </summary>
        /// <param name="_value">Array of values to convert</param>
        /// <returns>Array of converted values</returns>
        public double[] Convert(double[] _value)
        {
            return Convert(_value, this.Unit.User, this.Unit.Work);
        }

        /// <summary>
        /// Converts values from user unit to job unit
        /// </summary>
        /// <param name="_value">Array of values to convert</param>
        /// <returns>Array of converted values</returns>
        public double[] Convert(double[] _value, EUnit srcUnit, EUnit destUnit)
        {
            // Returns the same array instance, not a copy, so a caller that changes the result
            // also changes its input when the units match.
            if (srcUnit == destUnit) return _value;

            // The conversion has two stages through millimetres (or kilograms for mass units). For
            // example, metric CM to M with value 5 gives 5 * 10 = 50 mm, then 50 / 1000 = 0.05 m.
            double scale, scaleSrcToMM, scaleMMToDest;

            // get scale

            scale = (this.Unit.Imperial) ? 0.0393700787401574803 : 1.0;
            // The choice between the length and mass base is made from srcUnit only; destUnit must
            // be of the same kind for the result to mean anything.
            if (srcUnit == EUnit.KG || srcUnit == EUnit.T || srcUnit == EUnit.LB || srcUnit == EUnit.USTONS)
                scale = (this.Unit.Imperial) ? 2.204585537918871 : 1.0;

            // A source unit not listed here, such as MM or KG, keeps the base scale, so it is
            // treated as already being in the base unit.
            if (srcUnit == EUnit.CM)
                scale *= 10;
            else if (srcUnit == EUnit.DM)
                scale *= 100;
            else if (srcUnit == EUnit.M)
                scale *= 1000; 
            else if (srcUnit == EUnit.IN)
                scale *= 25.40000000000000;
            else if (srcUnit == EUnit.FT)
                scale *= 304.79999999999995;
            else if (srcUnit == EUnit.T)
                scale *= 1000;
            else if (srcUnit == EUnit.LB)
                scale *= 0.4536;
            else if (srcUnit == EUnit.USTONS)
                scale *= 907.2;


            // Results go into a new array, so the input is left untouched whenever the units
            // differ. An empty input gives an empty result.
            double[] realValues = new double[_value.Length];
            for (int i = 0; i < realValues.Length; i++)
            {
                realValues[i] = _value[i] * scale;
            }


            // Second stage: from the base unit to destUnit. The mass test again looks at srcUnit,
            // so both stages use the same kind of base.
            scale = (this.Unit.Imperial) ? 25.40000000000000 : 1.0;
            if (srcUnit == EUnit.KG || srcUnit == EUnit.T || srcUnit == EUnit.LB || srcUnit == EUnit.USTONS)
                scale = (this.Unit.Imperial) ? 0.4536 : 1.0;

            // A destination unit not listed here, such as MM or KG, is left at the base scale.
            if (destUnit == EUnit.CM)
                scale /= 10;
            else if (destUnit == EUnit.DM)
                scale /= 100.0;
            else if (destUnit == EUnit.M)
                scale /= 1000.0;
            else if (destUnit == EUnit.IN)
                scale /= 25.40000000000000;
            else if (destUnit == EUnit.FT)
                scale /= 304.79999999999995;
            else if (destUnit == EUnit.T)
                scale /= 1000.0;
            else if (destUnit == EUnit.LB)
                scale /= 0.4536;
            else if (destUnit == EUnit.USTONS)
                scale /= 907.2;

            for (int i = 0; i < realValues.Length; i++)
            {
                realValues[i] *= scale;
            }

            return realValues;
        }

        /// <summary>
        /// Converts value from user unit to job unit
        /// </summary>
        /// <param name="_value">Value to convert</param>
        /// <returns>Converted value</returns>
        public double Convert(double _value)
        {
            // Converts from the current user unit to the work unit. User starts equal to Work, so
            // this returns the value unchanged until User is set.
            return this.Convert(_value, this.Unit.User, this.Unit.Work);
        }

        /// <summary>
        /// Converts value from user unit to job unit
        /// </summary>
        /// <param name="_value">Value to convert</param>
        /// <returns>Converted value</returns>
        public double Convert(double _value, EUnit srcUnit, EUnit destUnit)
        {
            // A single value is wrapped in a one-element array so it shares the same scaling as
            // the array overload.
            if (srcUnit == destUnit) return _value;

            double[] ret = { _value };
            ret = this.Convert(ret, srcUnit, destUnit);
            return ret[0];
        }

        /// <summary>
        /// Converts values from user unit to job unit
        /// </summary>
        /// <param name="_value">Array of points to convert</param>
        /// <returns>Array of converted points</returns>
        public RCADPointArray Convert(RCADPointArray _value)
        {
            return this.Convert(_value, this.Unit.User, this.Unit.Work);
        }

        /// <summary>
        /// Converts values from user unit to job unit
        /// </summary>
        /// <param name="_value">Array of points to convert</param>
        /// <returns>Array of converted points</returns>
        public RCADPointArray Convert(RCADPointArray _value, EUnit srcUnit, EUnit destUnit)
        {
            if (srcUnit == destUnit) return _value;

            // The points are converted into a copy, so the caller's array is not modified.
            RCADPointArray pnts = new RCADPointArray(_value);
            for (int i = 0; i < pnts.Count; i++)
            {
                // Each point goes through the single-point overload, which converts all of its
                // coordinates with the same scale.
                pnts[i] = this.Convert(pnts[i], srcUnit, destUnit);
            }
            return pnts;
        }

        /// <summary>
        /// Converts value from user unit to job unit
        /// </summary>
        /// <param name="_value">Value to convert</param>
        /// <returns>Converted value</returns>
        public RCADPoint Convert(RCADPoint _point)
        {
            return this.Convert(_point, this.Unit.User, this.Unit.Work);
        }

        /// <summary>
        /// Converts value from user unit to job unit
        /// </summary>
        /// <param name="_value">Value to convert</param>
        /// <returns>Converted value</returns>
        public RCADPoint Convert(RCADPoint _point, EUnit srcUnit, EUnit destUnit)
        {
            if (srcUnit == destUnit) return _point;

            // Every coordinate in ToArray is scaled by the same factor.
            return new RCADPoint(this.Convert(_point.ToArray(), srcUnit, destUnit));
        }

        /// <summary>
        /// Converts value from user unit to job unit
        /// </summary>
        /// <param name="_value">Value to convert</param>
        /// <returns>Converted value</returns>
        public RCADBoundary Convert(RCADBoundary _boundary)
        {
            return this.Convert(_boundary, this.Unit.User, this.Unit.Work);
        }

        /// <summary>
        /// Converts value from user unit to job unit
        /// </summary>
        /// <param name="_value">Value to convert</param>
        /// <returns>Converted value</returns>
        public RCADBoundary Convert(RCADBoundary _boundary, EUnit srcUnit, EUnit destUnit)
        {
            if (srcUnit == destUnit) return _boundary;

            // Only the Min and Max corners are converted, and a new boundary is built from them.
            RCADPoint pnt1 = new RCADPoint(this.Convert(_boundary.Min.ToArray(), srcUnit, destUnit));
            RCADPoint pnt2 = new RCADPoint(this.Convert(_boundary.Max.ToArray(), srcUnit, destUnit));

            return new RCADBoundary(pnt1, pnt2);
        }


        #endregion

        #region INTERNAL methods

		/// <summary>
		/// Conversion from internal dimensions to displayed dimensions
		/// </summary>
		/// <param name="a"></param>
		/// <returns></returns>
		internal double ToWorkUnit(double a)
		{
			// Raw style sizes are taken as inches in imperial mode and as millimetres otherwise,
			// and are converted to the job work unit.
			if (this.Unit.Imperial) 
				return this.Convert(a, EUnit.IN, this.Unit.Work);
			else 
				return this.Convert(a, EUnit.MM, this.Unit.Work);
		}
		
		#endregion

        #region String conversions

        /// <summary>
        /// Converts string to double using unit type defined as ERbctUnitsType.eWLength
        /// </summary>
        /// <param name="value">value in string</param>
        /// <param name="result">result of conversion</param>
        /// <returns>True if success</returns>
        public bool StringToNumeric(string value, out double result)
        {
            // Parses using the work length unit type.
            return this.StringToNumeric(value, out result, ERbctUnitsType.eWLength);
        }

        /// <summary>
        /// Converts string to double using defined unit type
        /// </summary>
        /// <param name="value">value in string</param>
        /// <param name="result">result of conversion</param>
        /// <param name="unittype">unit type, i.e. ERbctUnitsType.eWLength</param>
        /// <returns>True if success</returns>
        public bool StringToNumeric(string value, out double result, ERbctUnitsType unittype)
        {
            bool bResult = false;
            result = 0;
            // The unit utility reports success as status 1; any other status makes this return
            // false with result left at 0 or whatever the call wrote into it.
            long stat = m_Rcad.GetUnitUtil(ERbctAppplication.eAppRB).String2Numeric(value, ref result, unittype);

            if (stat == 1) bResult = true;

            return bResult;
        }


        /// <summary>
        /// Converts double to string using unit type defined as ERbctUnitsType.eWLength
        /// </summary>
        /// <param name="value">value as double</param>
        /// <param name="result">result of conversion</param>
        /// <returns>True if success</returns>
        public bool NumericToString(double value, out string result)
        {
            // Precision -1 is passed through to the unit utility unchanged.
            return this.NumericToString(value, out result, ERbctUnitsType.eWLength, -1);
        }

        /// <summary>
        /// Converts double to string using defined unit type
        /// </summary>
        /// <param name="value">value in double</param>
        /// <param name="result">result of conversion</param>
        /// <param name="unittype">unit type, i.e. ERbctUnitsType.eWLength</param>
        /// <returns>True if success</returns>
        public bool NumericToString(double value, out string result, ERbctUnitsType unittype)
        {
            return this.NumericToString(value, out result, unittype, -1);
        }


        /// <summary>
        /// Converts double to string using unit type defined as ERbctUnitsType.
        /// </summary>
        /// <param name="value">value in double</param>
        /// <param name="result">result of conversion</param>
        /// <param name="precission">precission</param>
        /// <returns>True if success</returns>
        public bool NumericToString(double value, out string result, int precission)
        {
            return this.NumericToString(value, out result, ERbctUnitsType.eWLength, precission);
        }

        /// <summary>
        /// Converts double to string using defined unit type
        /// </summary>
        /// <param name="value">value in double</param>
        /// <param name="result">result of conversion</param>
        /// <param name="unittype">unit type, i.e. ERbctUnitsType.eWLength</param>
        /// <param name="precission">precission</param>
        /// <returns>True if success</returns>
        public bool NumericToString(double value, out string result, ERbctUnitsType unittype, int precission)
        {
            bool bResult = false;
            result = null;
            // On failure the result may remain null; check the return value before using it.
            long stat = m_Rcad.GetUnitUtil(ERbctAppplication.eAppRB).Numeric2String(value, ref result, unittype, precission);

            if (stat == 1) bResult = true;

            return bResult;
        }

        /// <summary>
        /// Converts double to string using unit type defined as ERbctUnitsType.eWLength
        /// </summary>
        /// <param name="value">value as double</param>
        /// <returns>String representation of value</returns>
        public string GetNumericToString(double value)
        {
            return this.GetNumericToString(value, ERbctUnitsType.eWLength, -1);
        }

        /// <summary>
        /// Converts double to string using unit type defined as ERbctUnitsType.
        /// </summary>
        /// <param name="value">value in double.</param>
        /// <param name="precission">precission</param>
        /// <returns>String representation of value</returns>
        public string GetNumericToString(double value, int precission)
        {
            return this.GetNumericToString(value, ERbctUnitsType.eWLength, precission);
        }

        /// <summary>
        /// Converts double to string using defined unit type
        /// </summary>
        /// <param name="value">value in double</param>
        /// <param name="unittype">unit type, i.e. ERbctUnitsType.eWLength</param>
        /// <returns>String representation of value</returns>
        public string GetNumericToString(double value, ERbctUnitsType unittype)
        {
            return this.GetNumericToString(value, unittype, -1);
        }

        /// <summary>
        /// Converts double to string using defined unit type
        /// </summary>
        /// <param name="value">value in double</param>
        /// <param name="unittype">unit type, i.e. ERbctUnitsType.eWLength</param>
        /// <param name="precission">precission</param>
        /// <returns>String representation of value</returns>
        public string GetNumericToString(double value, ERbctUnitsType unittype, int precission)
        {
            string returnValue = null;
            // The status is ignored here, so a failed conversion can return null.
            m_Rcad.GetUnitUtil(ERbctAppplication.eAppRB).Numeric2String(value, ref returnValue, unittype, precission);

            return returnValue;
        }

        /// <summary>
        /// Converts string to double using unit type defined as ERbctUnitsType.eWLength
        /// </summary>
        /// <param name="value">value in string</param>
        /// <returns>Double representation of value</returns>
        public double GetStringToNumeric(string value)
        {
            return this.GetStringToNumeric(value, ERbctUnitsType.eWLength);
        }

        /// <summary>
        /// Converts string to double using defined unit type
        /// </summary>
        /// <param name="value">value in string</param>
        /// <param name="unittype">unit type, i.e. ERbctUnitsType.eWLength</param>
        /// <returns>Double representation of value</returns>
        public double GetStringToNumeric(string value, ERbctUnitsType unittype)
        {
            double returnValue = 0;
            // The status is ignored here, so a failed parse returns 0, which cannot be told apart
            // from a parsed zero.
            m_Rcad.GetUnitUtil(ERbctAppplication.eAppRB).String2Numeric(value, ref returnValue, unittype);
            return returnValue;
        }

        #endregion

        #region Properties

        /// <summary>
        /// Scale
        /// </summary>
        public double Scale
        {
            get
            {
                return RBCR.Scale;
            }
        }

        /// <summary>
        /// Scale factor
        /// </summary>
        public double ScaleFactor
        {
            get
            {
                return RBCR.ScaleFactor;
            }
        }

        #endregion

        #region Autodesk preferences

        /// <summary>
		/// A class that exposes Autodesk's dimension styles.
		/// </summary>
		public class RCADPrefDimensions
		{
			private double m_DimTxt, m_DimGap, m_DimExo;
			private RCADPreferences m_Pref = null;
			/// <summary>
			/// RCADPrefDimensions Constructor
			/// </summary>
			/// <param name="_Acad"></param>
			/// <param name="_pref"></param>
			public RCADPrefDimensions(RBCTCOMSERVERLib.RbctAutoCAD _Acad, RCADPreferences _pref)
			{
				try
				{					
					this.m_Pref = _pref;
					// The variables are unboxed as double; any other type throws, and the error is
					// wrapped in the exception below.
					this.m_DimTxt = (double)_Acad.ActiveDocument.GetVariable("DIMTXT");
					this.m_DimGap = (double)_Acad.ActiveDocument.GetVariable("DIMGAP");
					this.m_DimExo = (double)_Acad.ActiveDocument.GetVariable("DIMEXO");
				}
				catch (Exception e)
				{
					throw new System.Exception("RCAD preferences exception: error in initializing dimension styles.", e);
				}
			}

			/// <summary>
			/// Dimension text height
			/// </summary>
			public double TxtSize
			{
				// Values are stored raw and converted on each read, so they follow the current
				// unit settings.
				get { return m_Pref.ToWorkUnit(m_DimTxt);}
			}

			/// <summary>
			/// Distance between the text and the dimension line
			/// </summary>
			public double TxtDist
			{
				get { return m_Pref.ToWorkUnit(m_DimGap);}
			}

			/// <summary>
			/// Extension line extension
			/// </summary>
			public double ExtLine
			{
				get { return m_Pref.ToWorkUnit(m_DimExo);}
			}
		}

		/// <summary>
		/// Class for reading reinforcement job settings form Autodesk.
		/// </summary>
		public class RCADPrefJobPrecision
		{
			private short m_Cover;
			private short m_Spacing;
			private short m_Length;
			private short m_Area;
			private short m_Mass;			
            private short m_formPrecision;
			
            /// <summary>
			/// Constructor
			/// </summary>
			/// <param name="_Rcad">Requires reference to Autodesk.</param>
			/// <param name="_Unit">Requires RCADPrefJobUnits class that should be initialized earlier.</param>
			public RCADPrefJobPrecision(RbctRcad _Rcad, RCADPrefJobUnits _Unit)
			{
				try
				{
					// retrive seting file from AutoDesk
					IRbcrJobSettings jobSet;
					try
					{
						// Any failure is rethrown and then wrapped again by the outer handler,
						// which gives two layers of inner exceptions.
						jobSet = _Rcad.GetReinforcementJobSettings();
					}
					catch (Exception e)
					{
						throw new System.Exception("RCAD preferences exception: Can't get job settings.", e);
					}

					// retrive seting for cover precision, format: cover[@RBCR_PAR_PREC]
					IRbctAttribute att = jobSet.Units.GetAttribute("RBCR_ATT_DEF_COVER", -1);
					// Index -1 is passed to GetAttribute for every unit attribute read here. The
					// long value is narrowed to short.
					this.m_Cover = (short)att.GetLongValue("RBCR_PAR_PREC");
					
					// retrive seting for spacing precision, format: spacing[@RBCR_PAR_PREC]
					att = jobSet.Units.GetAttribute("RBCR_ATT_DEF_SPACE", -1);
					this.m_Spacing = (short)att.GetLongValue("RBCR_PAR_PREC");

					// retrive seting for length precision, format: length[@RBCR_PAR_PREC]
					att = jobSet.Units.GetAttribute("RBCR_ATT_DEF_LENGTH", -1);
					this.m_Length = (short)att.GetLongValue("RBCR_PAR_PREC");

					// retrive seting for area precision, format: area[@RBCR_PAR_PREC]
					att = jobSet.Units.GetAttribute("RBCR_ATT_DEF_SURFACE", -1);
					this.m_Area = (short)att.GetLongValue("RBCR_PAR_PREC");

					// retrive seting for mass precision, format: mass[@RBCR_PAR_PREC]
					att = jobSet.Units.GetAttribute("RBCR_ATT_DEF_MASS", -1);
					this.m_Mass = (short)att.GetLongValue("RBCR_PAR_PREC");
					
                    // retrive seting for Form scale
                    if (_Unit.Work == EUnit.M)
                        m_formPrecision = 3;
                    else if (_Unit.Work == EUnit.CM)
                        m_formPrecision = 1;
                    else if (_Unit.Work == EUnit.MM)
                        m_formPrecision = 0;
                    else
                        m_formPrecision = 5;
				}
				catch (Exception e)
				{
					throw new System.Exception("RCAD preferences exception: error in initializing job units precission.", e);
				}
			}

			/// <summary>
			/// Precission for Cover.
			/// </summary>
			public short Cover
			{
				get { return m_Cover;}
			}

			/// <summary>
			/// Precission for Spacing.
			/// </summary>
			public short Spacing
			{
				get { return m_Spacing;}
			}

			/// <summary>
			/// Precission for Length.
			/// </summary>
			public short Length
			{
				get { return m_Length;}
			}

			/// <summary>
			/// Precission for Area.
			/// </summary>
			public short Area
			{
				get { return m_Area;}
			}

			/// <summary>
			/// Precission for Mass.
			/// </summary>
			public short Mass
			{
				get { return m_Mass;}
			}
			/// <summary>
			/// Digits for form values, chosen from the work unit when the object is built: M gives
			/// 3, CM gives 1, MM gives 0, and any other unit gives 5.
			/// </summary>
			public short Form
			{
				get { return m_formPrecision;}
			}
		}

		/// <summary>
		/// Class for reading reinforcement job settings form Autodesk.
		/// </summary>
		public class RCADPrefJobUnits
		{
			private bool m_Imperial;
			private EUnit m_UserUnit;
			private EUnit m_WorkUnit;
			private EUnit m_Form;
			private EUnit m_Cover;
			private EUnit m_Spacing;
			private EUnit m_Length;
			private EUnit m_Area;
			private EUnit m_Mass;

            /// <summary>
            /// Constructor
            /// </summary>
            /// <param name="_Rcad">Requires reference to Autodesk.</param>
            public RCADPrefJobUnits(RbctRcad _Rcad)
            {
                try
                {                    
                    // get imperial mode
                    this.m_Imperial = _Rcad.GetUnitUtil(ERbctAppplication.eAppRB).IsImperialUnitModeOn() == 1;

                    // retrive seting file from AutoDesk
                    IRbcrJobSettings jobSet;
                    try
                    {
                        jobSet = _Rcad.GetReinforcementJobSettings();
                    }
                    catch (Exception e)
                    {
                        throw new System.Exception("RCAD preferences exception: Can't get job settings.", e);
                    }

                    // retrive seting for work unit
                    IRbctAttribute att = jobSet.Units.GetAttribute("RBCR_ATT_WORK", -1);
                    // Work and Form are read from the same attribute. The name is passed through
                    // RemoveUnicodeCharacters and upper-cased so that it can match the EUnit
                    // member names. A name with no matching member makes Enum.Parse throw, and the
                    // error is wrapped below.
                    this.m_WorkUnit = m_Form = (EUnit)Enum.Parse(typeof(EUnit), RemoveUnicodeCharacters(att.GetStringValue("RBCR_PAR_NAME")).ToUpper());
                    
                    // retrive seting for cover units
                    att = jobSet.Units.GetAttribute("RBCR_ATT_DEF_COVER", -1);
                    this.m_Cover = (EUnit)Enum.Parse(typeof(EUnit), RemoveUnicodeCharacters(att.GetStringValue("RBCR_PAR_NAME")).ToUpper());

                    // retrive seting for spacing units
                    att = jobSet.Units.GetAttribute("RBCR_ATT_DEF_SPACE", -1);
                    this.m_Spacing = (EUnit)Enum.Parse(typeof(EUnit), RemoveUnicodeCharacters(att.GetStringValue("RBCR_PAR_NAME")).ToUpper());

                    // retrive seting for length units
                    att = jobSet.Units.GetAttribute("RBCR_ATT_DEF_LENGTH", -1);
                    this.m_Length = (EUnit)Enum.Parse(typeof(EUnit), RemoveUnicodeCharacters(att.GetStringValue("RBCR_PAR_NAME")).ToUpper());

                    // retrive seting for area units
                    att = jobSet.Units.GetAttribute("RBCR_ATT_DEF_SURFACE", -1);
                    this.m_Area = (EUnit)Enum.Parse(typeof(EUnit), RemoveUnicodeCharacters(att.GetStringValue("RBCR_PAR_NAME")).ToUpper());

                    // retrive seting for mass units
                    att = jobSet.Units.GetAttribute("RBCR_ATT_DEF_MASS", -1);
                    this.m_Mass = (EUnit)Enum.Parse(typeof(EUnit), RemoveUnicodeCharacters(att.GetStringValue("RBCR_PAR_NAME")).ToUpper());


                    // User defaults to Work, so the parameterless Convert overloads do nothing
                    // until User is changed.
                    this.m_UserUnit = this.Work; // default initialization
                }
                catch (Exception e)
                {
                    throw new System.Exception("RCAD preferences exception: error in initializing job units.", e);
                }
            }

			/// <summary>
			/// Job set imperial.
			/// </summary>
			public bool Imperial
			{
				get { return m_Imperial;}
			}

			/// <summary>
			/// Current user units.
			/// </summary>
			public EUnit User
			{
				get { return m_UserUnit;}
				// Changing User changes the source unit of every parameterless Convert overload on
				// the owning preferences.
				set { this.m_UserUnit=value;}
			}

            /// <summary>
            /// Current work units.
            /// </summary>
            public EUnit Work
			{
				get { return m_WorkUnit;}
			}
			
            /// <summary>
			/// Current bar FORm unit.
			/// </summary>
			public EUnit Form
			{
				get { return m_Form;}
			}

			/// <summary>
			/// Current bar cover unit.
			/// </summary>
			public EUnit Cover
			{
				get { return m_Cover;}
			}


			/// <summary>
			/// Current bar spacing unit.
			/// </summary>
			public EUnit Spacing
			{
				get { return m_Spacing;}
			}


			/// <summary>
			/// Current bar length unit.
			/// </summary>
			public EUnit Length
			{
				get { return m_Length;}
			}


			/// <summary>
			/// Current bar area unit.
			/// </summary>
			public EUnit Area
			{
				get { return m_Area;}
			}


			/// <summary>
			/// Current bar mass unit.
			/// </summary>
			public EUnit Mass
			{
				get { return m_Mass;}
			}

			/// <summary>
			/// Removes unicode characters.
			/// </summary>
			/// <param name="a">Input string with unicode characters.</param>
			/// <returns>Output string without unicode characters.</returns>
			string RemoveUnicodeCharacters(string a)
			{
				string ret;
				// Throws on a null input, which the constructor's handler then wraps.
				ret = a.Substring(0,a.Length);
				// Each listed code point is replaced with the given Latin letter, so a unit name
				// written with those characters still matches an EUnit name after ToUpper.
				ret = ret.Replace(char.ConvertFromUtf32(1084), "m");
				ret = ret.Replace(char.ConvertFromUtf32(1052), "M");
				ret = ret.Replace(char.ConvertFromUtf32(1089), "c");
				ret = ret.Replace(char.ConvertFromUtf32(1057), "C");
				ret = ret.Replace(char.ConvertFromUtf32(1082), "k");
				ret = ret.Replace(char.ConvertFromUtf32(1050), "K");
				ret = ret.Replace(char.ConvertFromUtf32(1075), "g");
				ret = ret.Replace(char.ConvertFromUtf32(1043), "G");
				ret = ret.Replace(char.ConvertFromUtf32(1080), "i");
				ret = ret.Replace(char.ConvertFromUtf32(1048), "I");
				ret = ret.Replace(char.ConvertFromUtf32(1085), "n");
				ret = ret.Replace(char.ConvertFromUtf32(1053), "N");
				ret = ret.Replace(char.ConvertFromUtf32(1092), "f");
				ret = ret.Replace(char.ConvertFromUtf32(1060), "F");
				ret = ret.Replace(char.ConvertFromUtf32(1090), "t");
				ret = ret.Replace(char.ConvertFromUtf32(1058), "T");
				return ret;
			}
		}

		/// <summary>
		/// Class for reading reinforcement job materials from Autodesk.
		/// </summary>
		public class RCADPrefMaterial
		{
			private string m_NormRnf;
			private string m_NormDesign;
			private string m_BarDBFile;
			private string m_BarDBPath;
			private string m_ShapeDB;
			private double m_BarLapLong;
			private double m_BarLapTrans;
			private double m_BarLapDist;
			private string m_WireFabricDB;
			private string m_WireFabricSteel;
			private int m_ConcreteClass;
			private double m_Cover;
			private string m_BarSteel;
			private string m_StirrupSteel;

			/// <summary>
			/// Constructor.
			/// </summary>
			/// <param name="_Rcad">Requires reference to Autodesk.</param>
			/// <param name="Pref">Requires RCADPreferences class that should be initialized earlier.</param>
			/// <param name="Unit">Requires RCADPrefJobUnits class that should be initialized earlier.</param>
			public RCADPrefMaterial(RbctRcad _Rcad, RCADPreferences Pref, RCADPrefJobUnits Unit)
			{
				try
				{
					// retrive seting file from AutoDesk
					IRbcrJobSettings jobSet;
					try
					{
						jobSet = _Rcad.GetReinforcementJobSettings();
					}
					catch (Exception e)
					{
						throw new System.Exception("RCAD preferences exception: Can't get job settings.", e);
					}

					// retrive seting for reinforcement norm, format: Materials[@NormRnf]
					this.m_NormRnf = jobSet.Norms.Reinforce;
					
					// retrive seting for design norm, format: Materials[@NormDesign]
					this.m_NormDesign = jobSet.Norms.Drawing;

					// retrive seting for rebar database name, format: Materials[@BarDBFile]
					if (jobSet.Materials.BarDataBaseFile != null)
						this.m_BarDBFile = jobSet.Materials.BarDataBaseFile + ".xml";

                    // retrive seting shape database and rebar database path
                    {
                        // Shape database name and rebar path are set only when the service is
                        // returned. Otherwise they stay null, and GetDbaseNameAndPath then returns
                        // false.
                        RBCTCOMSERVERLib.IRbcrDbEditService editor = _Rcad.GetReinforcementDbEditService();
                        if (editor != null)
                        {
                            // The ".xml" suffix is added here and removed again by
                            // GetDbaseNameAndPath when withExtension is false.
                            m_ShapeDB = editor.GetBarShapeDbFileName() + ".xml";

                            // Receives BarDB, which already ends in ".xml", or null if the job has
                            // no bar database file.
                            m_BarDBPath = editor.GetDbPathAndFile(BarDB);
                            // Keeps only the directory part. If there is no backslash, or it is at
                            // index 0, the full returned string is kept.
                            int x = m_BarDBPath.LastIndexOf("\\");
                            if (x > 0)
                                m_BarDBPath = m_BarDBPath.Substring(0, x);
                        }
                    }

					// retrive seting for Cover, format: Materials[@ReinforcementCover]
					this.m_Cover = Pref.Convert(jobSet.Materials.ReinforcementCover,Unit.Work, Unit.Cover);

					// retrive seting for TransReinfSteelBend, format: Materials[@TransReinfSteelBend]
					this.m_BarLapTrans = jobSet.Materials.TranReinfSteelBend;

					// retrive seting for DistReinfSteelBend, format: Materials[@DistReinfSteelBend]
					this.m_BarLapDist = jobSet.Materials.DistReinfSteelBend;

					// retrive seting for LongReinfSteelBend, format: Materials[@LongReinfSteelBend]
					this.m_BarLapLong = jobSet.Materials.LongReinfSteelBend;

					// retrive seting for WireFabricDB name, format: Materials[@MeshDataBaseFile]
					this.m_WireFabricDB = jobSet.Materials.MeshDataBaseFile;

					// retrive seting for Wire Fabric Steel Class, format: Materials[@MashReinfSteelClaas]
					this.m_WireFabricSteel = jobSet.Materials.MashReinfSteelClaas;

					// retrive seting for ConcreteClass, format: Materials[@ConcreteClass]
					this.m_ConcreteClass = jobSet.Materials.ConcreteClass;

					// retrive seting for Longitudinal Rebar Steel Class, format: Materials[@LongReinfSteelClass]
					this.m_BarSteel = jobSet.Materials.LongReinfSteelClass;

					// retrive seting for Transversal(Stirrups) Rebar Steel Class, format: Materials[@TranReinfSteelClass]
					this.m_StirrupSteel = jobSet.Materials.TranReinfSteelClass;
				}
				catch(Exception e)
				{
					throw new System.Exception("RCAD preferences exception: error in initializing materials.", e);
				}
			}

			/// <summary>
			/// Name of applied Norm for reinforcemnet.
			/// </summary>
			public string NormRnf
			{
				get { return m_NormRnf; }
			}

			/// <summary>
			/// Name of applied Norm for design.
			/// </summary>
			public string NormDesign
			{
				get { return m_NormDesign; }
			}

			/// <summary>
			/// Rebar database file name.
			/// </summary>
			public string BarDB
			{
				get { return m_BarDBFile; }
			}
			/// <summary>
			/// Rebar database path.
			/// </summary>
			public string BarDBPath
			{
				get { return m_BarDBPath; }
			}

			/// <summary>
			/// Shape database file name.
			/// </summary>
			public string ShapeDB
			{
				get { return m_ShapeDB; }
			}

			/// <summary>
			/// BarLapLong
			/// </summary>
			public double BarLapLong
			{
				get { return m_BarLapLong; }
			}

			/// <summary>
			/// BarLapTrans
			/// </summary>
			public double BarLapTrans
			{
				get { return m_BarLapTrans; }
			}

			/// <summary>
			/// BarLapDist
			/// </summary>
			public double BarLapDist
			{
				get { return m_BarLapDist; }
			}

			
			/// <summary>
			/// Wirefabric database file name.
			/// </summary>
			public string WireFabricDB
			{
				get { return m_WireFabricDB; }
			}

			/// <summary>
			/// Wirefabric database steel name.
			/// </summary>
			public string WireFabricSteel
			{
				get { return m_WireFabricSteel; }
			}

			/// <summary>
			/// Concrete class.
			/// </summary>
			public int ConcreteClass
			{
				get { return m_ConcreteClass; }
			}

			/// <summary>
			/// Cover.
			/// </summary>
			public double Cover
			{
				get { return m_Cover; }
			}

			/// <summary>
			/// Longitudinal rebar steel class.
			/// </summary>
			public string BarSteel
			{
				get { return m_BarSteel; }
			}

			/// <summary>
			/// Transversal (Stirrups) rebar steel class.
			/// </summary>
			public string StirrupSteel
			{
				get { return m_StirrupSteel; }
			}

			/// <summary>
			/// Function provided fo convinience of extracting database name through preferences reference only
			/// </summary>
			/// <param name="rebarDbName">to be filled with name of rebar database</param>
			/// <param name="shapeDbName">to be filled with name of shape database</param>
			/// <param name="path">to be filled with path to database</param>
			/// <returns>true if OK, else false</returns>
            public bool GetDbaseNameAndPath(out string rebarDbName, out string shapeDbName, out string path)
            {
                // Names are returned without the extension.
                return GetDbaseNameAndPath(out rebarDbName, out shapeDbName, out path, false);
            }
            /// <summary>
			/// Function provided fo convinience of extracting database name through preferences reference only
			/// </summary>
			/// <param name="rebarDbName">to be filled with name of rebar database</param>
			/// <param name="shapeDbName">to be filled with name of shape database</param>
			/// <param name="path">to be filled with path to database</param>
            /// <param name="withExtension">if false 'xml' extension is cut off</param>
            /// <returns>true if OK, else false</returns>
            public bool GetDbaseNameAndPath(out string rebarDbName, out string shapeDbName, out string path, bool withExtension)
            {
                rebarDbName = BarDB;
                shapeDbName = ShapeDB;
                path = BarDBPath;

                // The out values are assigned before this check, so callers get whatever is set
                // even when false is returned.
                if (BarDB == null || ShapeDB == null || BarDBPath == null)
                {
                    return false;
                }

                if (!withExtension)
                {
                    // Removes exactly the four characters of ".xml" or ".mdb". The comparison is
                    // case-sensitive, so other spellings are kept.
                    if (rebarDbName.EndsWith(".xml") || rebarDbName.EndsWith(".mdb")) rebarDbName = rebarDbName.Remove(rebarDbName.Length - 4);
                    if (shapeDbName.EndsWith(".xml") || shapeDbName.EndsWith(".mdb")) shapeDbName = shapeDbName.Remove(shapeDbName.Length - 4);
                }

                // Returns true only when all three values are non-empty; the length tests use the
                // stored values, not the trimmed ones.
                return (BarDB.Length != 0 && ShapeDB.Length != 0 && BarDBPath.Length != 0);
            }
		}
		
		/// <summary>
		/// Class for reading Autodesk preferences.
		/// </summary>
		public class RCADPrefRBCR
		{
			private RbctRcad m_Rcad;

			private int m_AcadLang;
			private bool m_CommandLine; 
			private bool m_TableUpdate;
			private EFoldDiam m_BarDiamType;
			private bool m_EqualRnfCheck;
			private bool m_ShapeBar;
			private bool m_PullBar;
			private bool m_Dim;
			private bool m_OpenTable;
            private bool m_identifyCode;
            private bool m_BarCode;
			private double m_LineScale;

            /// <summary>
            /// Reference scale for ScaleFactor. For example, a viewport scale of 0.02 gives Scale
            /// 50 and ScaleFactor 50 / 20 = 2.5.
            /// </summary>
            public const double DEF_SCALE = 20.0;

			/// <summary>
			/// Constructor.
			/// </summary>
			/// <param name="_Rcad">Requires reference to Autodesk.</param>
			/// <param name="_Unit">Requires RCADPrefJobUnits as reference.</param>
			/// <param name="_PrefMat">Requires RCADPrefMaterial as reference.</param>
			public RCADPrefRBCR(RbctRcad _Rcad, RCADPrefJobUnits _Unit, RCADPrefMaterial _PrefMat):this(_Rcad, _Unit, _PrefMat, false)
			{}

		    /// <summary>
			/// Constructor.
			/// </summary>
			/// <param name="_Rcad">Requires reference to Autodesk.</param>
			/// <param name="_Unit">Requires RCADPrefJobUnits as reference.</param>
			/// <param name="_PrefMat">Requires RCADPrefMaterial as reference.</param>
            /// <param name="bDebug">Requires boolean bDebug</param>
            public RCADPrefRBCR(RbctRcad _Rcad, RCADPrefJobUnits _Unit, RCADPrefMaterial _PrefMat, bool bDebug)
			{
				this.m_Rcad = _Rcad;
				IRbctPreferencesData prefData;
				try
				{
					// retrive seting from Autodesk, format: Context/RBCR_GENERAL[@]
					prefData = m_Rcad.GetPreferencesData(ERbctAppplication.eAppRB);
					this.m_AcadLang = (int)prefData.GetLongValue("RBCR_INTERNATIONAL", "RBCR_LANG");
					// Convert.ToBoolean treats any non-zero value as true.
					this.m_CommandLine = System.Convert.ToBoolean(prefData.GetLongValue("RBCR_GENERAL", "RBCR_COMMAND"));
					this.m_TableUpdate = System.Convert.ToBoolean(prefData.GetLongValue("RBCR_GENERAL", "RBCR_PAR_TABLE_UPDATE"));
					// The long value is parsed as a numeric string, so Enum.Parse accepts it even
					// if no EFoldDiam member has that value.
					this.m_BarDiamType = (EFoldDiam)Enum.Parse(typeof(EFoldDiam), System.Convert.ToString(prefData.GetLongValue("RBCR_GENERAL", "RBCR_PAR_BARFLEX_DIAM")));
					this.m_EqualRnfCheck = System.Convert.ToBoolean(prefData.GetLongValue("RBCR_GENERAL", "RBCR_PAR_EQREIN_MSG"));
					// The stored flag is the inverse of the setting: a non-zero
					// RBCR_PAR_MACRTAB_ONE gives false.
					this.m_OpenTable = (System.Convert.ToBoolean(prefData.GetLongValue("RBCR_GENERAL", "RBCR_PAR_MACRTAB_ONE")))? false:true;
                    
					// retrive seting from Autodesk, format: RebarSpec[@BarShapeCodeIdentfy]
                    IRbcrJobSettings j = m_Rcad.GetReinforcementJobSettings();
                    // Also non-zero means true.
                    this.m_identifyCode = System.Convert.ToBoolean(j.Options.BarShapeCodeIdentfy);
				}
				catch (Exception e)
				{
					// Only the message text of the original exception is kept; there is no inner
					// exception.
					throw new System.Exception(RCADTXT.ExceptionString() + e.Message);	
				}

				// retrive defo styles
				RBCTCOMSERVERLib.IRbctDbEditService editor = ((RBCTCOMSERVERLib.IRbctRcad)_Rcad).GetDbEditService();
				RBCTCOMSERVERLib.IRbcrDbEditor dscStyle =
					editor.CreateReinforcementEditor(ERbcrObjectType.eRbcrObjDescriptionElement, ERbcrEditorType.eRbcrDbEditorDescMain);
				try
				{
					// The editor is created and opened for reading before its data is read; Erase
					// comes before Close on the success path.
					dscStyle.Create();
					dscStyle.Open((int)EOpenMode.eForRead);
					RBCTCOMSERVERLib.IRbctData data = dscStyle.GetData();
					RBCTCOMSERVERLib.IRbctAttribute att = data.GetAttribute("RBCR_ATT_STYLE",0);
					data = att.GetDataPointerValue("RBCR_PAR_OBJECTDATA");
					att = data.GetAttribute("RBCR_ATT_DESC_ELEM");
					string s1 = att.GetStringValue("RBCR_PAR_DESC_TEMPLATE");
					string secondary = att.GetStringValue("RBCR_PAR_DESC_TEMPLATE2");

					// Bar shapes are shown if either description template contains the "%sch"
					// token; the second template is checked only when the first has no match.
					this.m_ShapeBar = s1.Contains("%sch");			    
					if (!this.m_ShapeBar) this.m_ShapeBar = secondary.Contains("%sch");
			
					// Same rule for the "%code" token.
					this.m_BarCode = s1.Contains("%code");
					if (!this.m_BarCode) this.m_BarCode = secondary.Contains("%code");

					dscStyle.Erase();
					dscStyle.Close();
				}
				catch
				{
					// On any failure only the shape flag is reset; m_BarCode keeps any value set
					// before the failure, or false.
					if (dscStyle != null) dscStyle.Close();
					this.m_ShapeBar =  false;
				}

				// Releases the COM editor on both paths, once the try block is done.
				if (dscStyle != null) System.Runtime.InteropServices.Marshal.ReleaseComObject(dscStyle);
				dscStyle = null;

				// pulled bar drawing norms
				if (_PrefMat.NormDesign == "PN-EN ISO 3766:2006" || _PrefMat.NormDesign == "PN-ISO 4066:1994" || _PrefMat.NormDesign == "EC2 - Italian NAD" ||
					_PrefMat.NormDesign == "DM 9/96" || _PrefMat.NormDesign == "ISO 3766:2003" || _PrefMat.NormDesign == "O-Norm EN ISO 4066")
					this.m_PullBar =  true;
				else 
					this.m_PullBar =  false;

				// Dimensions are off only for reinforcement norms whose name starts with "BAEL". A
				// null NormRnf throws here, and this line is outside the try block.
				if (_PrefMat.NormRnf.StartsWith("BAEL")) this.m_Dim = false;
				else this.m_Dim = true;

				// Line scale is relative to millimetres: M gives 0.001, CM gives 0.1, and any
				// other unit keeps 1.
				m_LineScale = 1;
				if (_Unit.Work == EUnit.M) this.m_LineScale = 0.001;
				if (_Unit.Work == EUnit.CM) this.m_LineScale = 0.1;
			}

			/// <summary>
			/// Language.
			/// </summary>
			public int Language
			{
				get { return this.m_AcadLang; }
			}
			
			/// <summary>
			/// Command lines only.
			/// </summary>
			public bool CommandLineOnly
			{
				get { return m_CommandLine; }
			}

			/// <summary>
			/// Automatically updtae reinforcement table.
			/// </summary>
			public bool AutoTableUpdate
			{
				get { return m_TableUpdate; }
			}
			
			/// <summary>
			/// Typical bar folding diameter.
			/// </summary>
			public EFoldDiam FoldDiamDefType
			{
				get { return m_BarDiamType; }
			}

			/// <summary>
			/// Using equivalent reinforcement.
			/// </summary>
			public bool EqualRnfMsg
			{
				get { return m_EqualRnfCheck; }
			}

			/// <summary>
			/// BarShape
			/// </summary>
			public bool BarShape
			{
				get { return m_ShapeBar; }
			}

			/// <summary>
			/// BarPull
			/// </summary>
			public bool BarPull
			{
				get { return m_PullBar; }
			}

			/// <summary>
			/// Using Autodesk dimensioning style.
			/// </summary>
			public bool DrawDimensions
			{
				get { return m_Dim; }
			}

			/// <summary>
			/// Reinforcement table location
			/// </summary>
			public bool LocalTable
			{
				get { return m_OpenTable; }
			}

            /// <summary>
			/// Reinforcement Line Scale in drawing (in reinforcement work units)
			/// </summary>
			public double LineScale
            {
                get { return this.m_LineScale; }
			}

            /// <summary>
            /// Is Autoshape correction on
            /// </summary>
            public bool AutoShapeBar
            {
                  get { return this.m_identifyCode; }
            }

            /// <summary>
            /// BarCode
            /// </summary>
            public bool BarCode
            {
                get { return m_BarCode; }
            }

			/// <summary>
			/// Scale.
			/// </summary>
            public double Scale
			{
				get 
				{
					// The value is the reciprocal of the working viewport scale; a scale of 0 is
					// returned as 0 instead of being divided.
					double ii = this.m_Rcad.GetDrawingContextMngr().GetWorkingViewportScale();
					if (0.0 != ii) { ii = 1 / ii;};
					return ii;
				}
			}

			/// <summary>
			/// This is Scale divided by DEF_SCALE.
			/// </summary>
			public double ScaleFactor
			{
				get 
				{
					return this.Scale / DEF_SCALE;
				}
			}


		}


		/// <summary>
		/// A class that exposes Autodesk's distribution styles.
		/// </summary>
		public class RCADPrefStyleDistribution
		{
			/// <summary>
			/// The comment gives 0, 1, 2, but the value is used directly as an array index, so it
			/// must be less than the number of RBCR_ATT_DESC_POS attributes.
			/// </summary>
			private byte m_active;				// active style (0, 1, 2)
			
			private byte[] m_TabShp;			// table shape (0, 1, 2)
			private double[] m_TabSize; 		// table height/width
			private double[] m_TabPos;			// Table position
			private byte[] m_TabNum;
			private double[] m_TabNumSize;		// Table number size
			
			private double[] m_DescTxtSize;		// Distribution description text size
			private double[] m_DescTxtDist;		// Distribution description text distance
			private byte[] m_DescTxtPos;		// Distribution description text postition
			
			private double[] m_DescLineMark1;
			private double[] m_DescLineMark2;
			private bool[] m_DescLineHasSpace;
			private double[] m_DescLineSpace;
			
			private double[] m_DescShpSize;		// Distribution description shape size
			private double[] m_DescShpPos;		// Distribution description shape distance
			
			private double[] m_DescTabDistMult;
			private  RCADPreferences m_Pref = null;
            /// <summary>
			/// Constructor.
			/// </summary>
			/// <param name="_Rcad">Requires RbctRcad as reference.</param>
			/// <param name="_pref">Requires RCADPreferences as reference.</param>
            public RCADPrefStyleDistribution(RbctRcad _Rcad, RCADPreferences _pref)
			{
				this.m_Pref = _pref;
				
				IRbcrDescriptionStyleIterator sit = null;
				try
				{
					string curStyle = _Rcad.GetReinforcementJobSettings().BarStyle.ViewDescription;
					RBCTCOMSERVERLib.IRbcrDbEditService editor = ((RBCTCOMSERVERLib.IRbctRcad)_Rcad).GetReinforcementDbEditService();
					sit = editor.CreateDescriptionStyleIterator("RBCR_OBJ_DESC_REIN_VIEW");

					sit.Reset();
					// Moves forward until the style name matches the job's view description style.
					// If none matches, the loop stops at the end and whatever data the iterator
					// holds there is used.
					while((curStyle != sit.name) && (0 == sit.IsEnd()))
					{
						sit.Next();
					}

					IRbctData data = sit.GetData();
					IRbctAttribute att = data.GetAttribute("RBCR_ATT_DESC_SWITCH");		// distribution table styles
					byte active = (byte)att.GetLongValue("RBCR_PAR_DESC_SWITCH");
			

					// initialize 
					int n = data.GetAttributeNumber("RBCR_ATT_DESC_POS");

					this.m_active = active;

					this.m_TabShp = new byte[n];
					this.m_TabSize = new double[n];
					this.m_TabNum = new byte[n]; 
					this.m_TabNumSize = new double[n];
					this.m_TabPos = new double[n];

					this.m_DescTxtSize = new double[n];
					this.m_DescTxtDist = new double[n];
					this.m_DescTxtPos = new byte[n];

					this.m_DescLineMark1 = new double[n];
					this.m_DescLineMark2 = new double[n];
					this.m_DescLineHasSpace = new bool[n];
					this.m_DescLineSpace = new double[n];

					this.m_DescShpSize = new double[n];
					this.m_DescShpPos = new double[n];

					this.m_DescTabDistMult = new double[n];

					for(short i = 0; i < n; i++)
					{
						att = data.GetAttribute("RBCR_ATT_DESC_POS", i);	// tabela rasporeda
						this.m_TabShp[i] = (byte)att.GetLongValue("RBCR_PAR_DESC_SHP");
						this.m_TabSize[i] = att.GetDoubleValue("RBCR_PAR_DESC_SIZ");
						this.m_TabNum[i] = (byte)att.GetLongValue("RBCR_PAR_DESC_NPOS");
						this.m_TabNumSize[i] = att.GetDoubleValue("RBCR_PAR_DESC_NSIZ");

						att = data.GetAttribute("RBCR_ATT_DESC_DTEXT", i);	// tekst
						this.m_DescTxtSize[i] = att.GetDoubleValue("RBCR_PAR_DESC_SIZ");
						this.m_DescTxtDist[i] = att.GetDoubleValue("RBCR_PAR_DESC_POS");
						this.m_DescTxtPos[i] = (byte)att.GetLongValue("RBCR_PAR_DESC_SIDEPOS");

						att = data.GetAttribute("RBCR_ATT_DESC_JLINE", i);	// linija s kotom
						this.m_DescLineMark1[i] = att.GetDoubleValue("RBCR_PAR_DESC_MSIZ1");
						this.m_DescLineMark2[i] = att.GetDoubleValue("RBCR_PAR_DESC_MSIZ2");
						// Only a value of exactly 1 counts as true.
						this.m_DescLineHasSpace[i] = (att.GetLongValue("RBCR_PAR_DESC_HAVE_RDIST") == 1) ? true : false;
						this.m_DescLineSpace[i] = att.GetDoubleValue("RBCR_PAR_DESC_RDIST");

						// This value is read from the RBCR_ATT_DESC_JLINE attribute, not from the
						// table attribute.
						this.m_DescTabDistMult[i] = att.GetDoubleValue("RBCR_PAR_DESC_ADDSIZES");

						att = data.GetAttribute("RBCR_ATT_DESC_SHAPE", i);	// simboli armature
						this.m_DescShpSize[i] = att.GetDoubleValue("RBCR_PAR_DESC_SIZ");
						this.m_DescShpPos[i] = att.GetDoubleValue("RBCR_PAR_DESC_POS");
					}

					// release iterators
					System.Runtime.InteropServices.Marshal.ReleaseComObject(sit);
					sit = null;
				}
				catch (System.Exception e)
				{
					if (sit != null) System.Runtime.InteropServices.Marshal.ReleaseComObject(sit);
					sit = null;					
					throw new System.Exception("RCAD preferences exception: error in initializing distribution styles.", e);
				}
			}

			/// <summary>
			/// Active style.
			/// </summary>
			public byte Active
			{
				get { return m_active;}
			}

			/// <summary>
			/// Takes Active styles for table shape.
			/// </summary>
			/// <returns>Takes Active styles for table shape.</returns>
			public byte TabShp()
			{
				// Uses the active style index.
				return TabShp((int)this.Active);
			}

			/// <summary>
			/// Takes supplied style for table shape.
			/// </summary>
			/// <param name="n">Style identification.</param>
			/// <returns>Required style for table shape.</returns>
			public byte TabShp(int n)
			{
				// No negative fallback here: a negative or out-of-range n throws
				// IndexOutOfRangeException.
				return this.m_TabShp[n];
			}

			/// <summary>
			/// Takes Active table size.
			/// </summary>
			/// <returns>Takes Active table sizes.</returns>
			public double TabSize()
			{
				return TabSize((int)this.Active);
			}

			/// <summary>
			/// Takes supplied table size.
			/// </summary>
			/// <param name="n">Style identification.</param>
			/// <returns>Style of required table size.</returns>
			public double TabSize(int n)
			{
				// A negative n falls back to the active style; the value is converted to the work
				// unit when read.
				if (n < 0)
					return m_Pref.ToWorkUnit(this.m_TabSize[(int)this.Active]);
				else
					return m_Pref.ToWorkUnit(this.m_TabSize[n]);
			}
			
			/// <summary>
			/// Gets Active style for table position.
			/// </summary>
			/// <returns>Active style for table position.</returns>
			public byte TabPos()
			{
				return TabPos((int)this.Active);
			}

			/// <summary>
			/// Takes Active style for table position.
			/// </summary>
			/// <param name="n">Style identification.</param>
			/// <returns>Active style for table position.</returns>
			public byte TabPos(int n)
			{
				// Returns the RBCR_PAR_DESC_NPOS value stored in m_TabNum. There is no negative
				// fallback.
				return this.m_TabNum[n];
			}

			/// <summary>
			/// Takes Active style for table number size.
			/// </summary>
			/// <returns>Active style for table number size.</returns>
			public double TabNumSize()
			{
				return TabNumSize((int)this.Active);
			}

			/// <summary>
			/// Takes supplied style for table number size.
			/// </summary>
			/// <param name="n">Style identification.</param>
			/// <returns>Required style for table number size.</returns>
			public double TabNumSize(int n)
			{
				if (n < 0)
					return m_Pref.ToWorkUnit(this.m_TabNumSize[(int)this.Active]);
				else
					return m_Pref.ToWorkUnit(this.m_TabNumSize[n]);
			}

			/// <summary>
			/// Takes Active style for description text size.
			/// </summary>
			/// <returns>Active style for description text size.</returns>
			public double DescTxtSize()
			{
				return DescTxtSize((int)this.Active);
			}

			/// <summary>
			/// Takes supplied style for description text size.
			/// </summary>
			/// <param name="n">Style identification.</param>
			/// <returns>Required style for description text size.</returns>
			public double DescTxtSize(int n)
			{
				if (n < 0)
					return m_Pref.ToWorkUnit(this.m_DescTxtSize[(int)this.Active]);
				else
					return m_Pref.ToWorkUnit(this.m_DescTxtSize[n]);
			}

			/// <summary>
			/// Takes Active style for description text distance.
			/// </summary>
			/// <returns>Active style for description text distance.</returns>
			public double DescTxtDist()
			{
				return DescTxtDist((int)this.Active);
			}

			/// <summary>
			/// Takes supplied style for description text distance.
			/// </summary>
			/// <param name="n">Style identification.</param>
			/// <returns>Required style for description text distance.</returns>
			public double DescTxtDist(int n)
			{
				if (n < 0)
					return m_Pref.ToWorkUnit(this.m_DescTxtDist[(int)this.Active]);
				else
					return m_Pref.ToWorkUnit(this.m_DescTxtDist[n]);
			}

			/// <summary>
			/// Takes Active style for description text position.
			/// </summary>
			/// <returns>Active style for description text position.</returns>
			public byte DescTxtPos()
			{
				return DescTxtPos((int)this.Active);
			}

			/// <summary>
			/// Takes supplied style for description text position.
			/// </summary>
			/// <param name="n">Style identification.</param>
			/// <returns>Required style for description text position.</returns>
			public byte DescTxtPos(int n)
			{
				// No negative fallback here.
				return this.m_DescTxtPos[n];
			}

			/// <summary>
			/// Takes Active style for description line mark 1.
			/// </summary>
			/// <returns>Active style for description line mark 1.</returns>
			public double DescLineMark1()
			{
				return DescLineMark1((int)this.Active);
			}

			/// <summary>
			/// Takes supplied style for description line mark 1.
			/// </summary>
			/// <param name="n">Style identification.</param>
			/// <returns>Required style for description line mark 1.</returns>
			public double DescLineMark1(int n)
			{
				if (n < 0)
					return m_Pref.ToWorkUnit(this.m_DescLineMark1[(int)this.Active]);
				else
					return m_Pref.ToWorkUnit(this.m_DescLineMark1[n]);
			}

			/// <summary>
			/// Takes Active style for description line mark 2.
			/// </summary>
			/// <returns>Active style for description line mark 2.</returns>
			public double DescLineMark2()
			{
				return DescLineMark2((int)this.Active);
			}

			/// <summary>
			/// Takes supplied style for description line mark 2.
			/// </summary>
			/// <param name="n">Style identification.</param>
			/// <returns>Required style for description line mark 2.</returns>
			public double DescLineMark2(int n)
			{
				if (n < 0)
					return m_Pref.ToWorkUnit(this.m_DescLineMark2[(int)this.Active]);
				else
					return m_Pref.ToWorkUnit(this.m_DescLineMark2[n]);
			}

			/// <summary>
			/// Function requested description line has space.
			/// </summary>
			/// <returns>description line has space</returns>
			public bool DescLineHasSpace()
			{
				return DescLineHasSpace((int)this.Active);
			}

			/// <summary>
			/// Function requested description line has space.
			/// </summary>
			/// <param name="n">Style identification.</param>
			/// <returns>Required description line has space.</returns>
			public bool DescLineHasSpace(int n)
			{
				// No negative fallback here.
				return this.m_DescLineHasSpace[n];
			}

			/// <summary>
			/// Description line space.
			/// </summary>
			/// <returns>Description line space.</returns>
			public double DescLineSpace()
			{
				return DescLineSpace((int)this.Active);
			}

			/// <summary>
			/// Description line space.
			/// </summary>
			/// <param name="n">Style identification.</param>
			/// <returns>Required description line space.</returns>
			public double DescLineSpace(int n)
			{
				if (n < 0)
					return m_Pref.ToWorkUnit(this.m_DescLineSpace[(int)this.Active]);
				else
					return m_Pref.ToWorkUnit(this.m_DescLineSpace[n]);
			}

			/// <summary>
			/// Takes Active style for description shape size.
			/// </summary>
			/// <returns>Active style for description shape size.</returns>
			public double DescShpSize()
			{
				return DescShpSize((int)this.Active);
			}

			/// <summary>
			/// Takes supplied style for description shape size.
			/// </summary>
			/// <param name="n">Style identification.</param>
			/// <returns>Required style for description shape size.</returns>
			public double DescShpSize(int n)
			{
				if (n < 0)
					return m_Pref.ToWorkUnit(this.m_DescShpSize[(int)this.Active]);
				else
					return m_Pref.ToWorkUnit(this.m_DescShpSize[n]);
			}

			/// <summary>
			/// DescShpPos
			/// </summary>
			/// <returns></returns>
			public double DescShpPos()
			{
				return DescShpPos((int)this.Active);
			}

			/// <summary>
			/// DescShpPos
			/// </summary>
			/// <param name="n"></param>
			/// <returns></returns>
			public double DescShpPos(int n)
			{
				if (n < 0)
					return m_Pref.ToWorkUnit(this.m_DescShpPos[(int)this.Active]);
				else
					return m_Pref.ToWorkUnit(this.m_DescShpPos[n]);
			}

			/// <summary>
			/// DescTabDistMult
			/// </summary>
			/// <returns></returns>
			public double DescTabDistMult()
			{
				return DescTabDistMult((int)this.Active);
			}

			/// <summary>
			/// DescTabDistMult
			/// </summary>
			/// <param name="n"></param>
			/// <returns></returns>
			public double DescTabDistMult(int n)
			{
				if (n < 0)
					return m_Pref.ToWorkUnit(this.m_DescTabDistMult[(int)this.Active]);
				else
					return m_Pref.ToWorkUnit(this.m_DescTabDistMult[n]);
			}
		}

		/// <summary>
		/// A class that exposes Autodesk's pulled bar styles.
		/// </summary>
		public class RCADPrefStylePulledBar
		{
			private byte m_TabShp;
			private double m_TabSize;
			private double m_TabNumSize;
			private double m_TxtSize;
			private double m_TxtDist;
			private double m_SegTxtSize;
			private double m_SegTxtDist; 
			private RCADPreferences m_Pref = null;
		
			/// <summary>
			/// Constructor.
			/// </summary>
			/// <param name="_Rcad">Reference to RbctRcad.</param>
			/// <param name="_pref">Reference to RCADPreferences.</param>
			public RCADPrefStylePulledBar(RbctRcad _Rcad, RCADPreferences _pref)
			{
				this.m_Pref = _pref;
                RBCTCOMSERVERLib.IRbcrDescriptionStyleIterator sit = null;
                try
                {
                    string currStyle = _Rcad.GetReinforcementJobSettings().BarStyle.SchemDescription;
                    string primaryStyle = "RBCR_OBJ_DESC_SCHEM";

                    RBCTCOMSERVERLib.IRbcrDbEditService editor = ((RBCTCOMSERVERLib.IRbctRcad)_Rcad).GetReinforcementDbEditService();
                    sit = editor.CreateDescriptionStyleIterator(primaryStyle);
                    sit.Reset();

                    // Same name search as in the distribution styles. If no name matches, the data
                    // at the iterator's end is used.
                    while ((currStyle != sit.name) && (0 == sit.IsEnd()))
                    {
                        sit.Next();
                    }

                    IRbctData data = sit.GetData();
                    // Reads the attribute without an index, unlike the indexed reads in the
                    // distribution styles.
                    IRbctAttribute att = data.GetAttribute("RBCR_ATT_DESC_POS");	// main style
                    this.m_TabShp = (byte)att.GetLongValue("RBCR_PAR_DESC_SHP");
                    this.m_TabSize = att.GetDoubleValue("RBCR_PAR_DESC_SIZ");
                    this.m_TabNumSize = att.GetDoubleValue("RBCR_PAR_DESC_NSIZ");

                    att = data.GetAttribute("RBCR_ATT_DESC_DTEXT");
                    this.m_TxtSize = att.GetDoubleValue("RBCR_PAR_DESC_SIZ");
                    this.m_TxtDist = att.GetDoubleValue("RBCR_PAR_DESC_POS");

                    att = data.GetAttribute("RBCR_ATT_DESC_ALEN");
                    this.m_SegTxtSize = att.GetDoubleValue("RBCR_PAR_DESC_SIZ");
                    this.m_SegTxtDist = att.GetDoubleValue("RBCR_PAR_DESC_POS");

                    // release iterators
                    System.Runtime.InteropServices.Marshal.ReleaseComObject(sit);
                    sit = null;
                }
                catch (Exception e)
                {
                    if (sit != null) System.Runtime.InteropServices.Marshal.ReleaseComObject(sit);
                    sit = null;
                    throw new System.Exception("RCAD preferences exception: error in initializing pulled bar styles.", e);
                }
			}

			/// <summary>
			/// Takes Active style for table shape.
			/// </summary>
			/// <returns>Active style for table shape.</returns>
			public byte TabShp
			{
				get
				{
					return this.m_TabShp;
				}
			}

			/// <summary>
			/// Takes Active style for table size.
			/// </summary>
			/// <returns>Active style for table size.</returns>
			public double TabSize
			{
				get
				{
					return m_Pref.ToWorkUnit(this.m_TabSize);
				}
			}

			/// <summary>
			/// Takes active style for table number size.
			/// </summary>
			/// <returns>Active style for table number size.</returns>
			public double TabNumSize
			{
				get
				{
					return m_Pref.ToWorkUnit(this.m_TabNumSize);
				}
			}

			/// <summary>
			/// Takes Active style for text size.
			/// </summary>
			/// <returns>Active style for text size.</returns>
			public double TxtSize
			{
				get
				{
					return m_Pref.ToWorkUnit(this.m_TxtSize);
				}
			}

			/// <summary>
			/// Takes Active style for text distance.
			/// </summary>
			/// <returns>Active style for text distance.</returns>
			public double TxtDist
			{
				get
				{
					return m_Pref.ToWorkUnit(this.m_TxtDist);
				}
			}

			/// <summary>
			/// Takes Active style for text segment size.
			/// </summary>
			/// <returns>Active style for text segment size.</returns>
			public double SegTxtSize
			{
				get
				{
					return m_Pref.ToWorkUnit(this.m_SegTxtSize);
				}
			}

			/// <summary>
			/// Takes Active style for text segment distance.
			/// </summary>
			/// <returns>Active style for text segment distance.</returns>
			public double SegTxtDist
			{
				get
				{
					return m_Pref.ToWorkUnit(this.m_SegTxtDist);
				}
			}
		}

		/// <summary>
		/// A class that exposes Autodesk's shape styles.
		/// </summary>
		public class RCADPrefStyleShape
		{
			private byte m_TabShape;
			private double m_TabSize;
			private byte m_TabPos;
			private double m_TabNumSize;
			private double m_DescTxtSize;
			private double m_DescTxtDist;
			private byte m_DescTxtPos;
			private double m_DescArrSize;
			private double m_ShpSize;
			private double m_ShpDist;
			private double m_ShpTxtSize;
			private bool m_ShpTxtAdd;
			private RCADPreferences m_Pref = null;

			/// <summary>
			/// Constructor.
			/// </summary>
			/// <param name="_Rcad">Reference to reinforcement database.</param>
			/// <param name="_pref">Autodesk preferences.</param>
			public RCADPrefStyleShape(RBCTCOMSERVERLib.RbctRcad _Rcad, Rcad.Common.RCADPreferences _pref)
			{
				this.m_Pref = _pref;
                RBCTCOMSERVERLib.IRbcrDescriptionStyleIterator sit = null;
                try
                {
                    string currStyle = _Rcad.GetReinforcementJobSettings().BarStyle.SchapeDescription;
                    string primaryStyle = "RBCR_OBJ_DESC_SHAPE";

                    RBCTCOMSERVERLib.IRbcrDbEditService editor = ((RBCTCOMSERVERLib.IRbctRcad)_Rcad).GetReinforcementDbEditService();
                    sit = editor.CreateDescriptionStyleIterator(primaryStyle);

                    sit.Reset();
                    // Same name search against the job's shape description style.
                    while ((currStyle != sit.name) && (0 == sit.IsEnd()))
                    {
                        sit.Next();
                    }

                    IRbctData data = sit.GetData();
                    IRbctAttribute att = data.GetAttribute("RBCR_ATT_DESC_POS");					// main style
                    this.m_TabShape = (byte)att.GetLongValue("RBCR_PAR_DESC_SHP");
                    this.m_TabSize = att.GetDoubleValue("RBCR_PAR_DESC_SIZ");
                    this.m_TabPos = (byte)att.GetLongValue("RBCR_PAR_DESC_NPOS");
                    this.m_TabNumSize = att.GetDoubleValue("RBCR_PAR_DESC_NSIZ");

                    att = data.GetAttribute("RBCR_ATT_DESC_TEXT");
                    this.m_DescTxtSize = att.GetDoubleValue("RBCR_PAR_DESC_SIZ");
                    this.m_DescTxtDist = att.GetDoubleValue("RBCR_PAR_DESC_POS");
                    this.m_DescTxtPos = (byte)att.GetLongValue("RBCR_PAR_DESC_SIDEPOS");

                    att = data.GetAttribute("RBCR_ATT_DESC_LINE");
                    this.m_DescArrSize = att.GetDoubleValue("RBCR_PAR_DESC_ESIZ");

                    att = data.GetAttribute("RBCR_ATT_DESC_SHAPE");
                    this.m_ShpSize = att.GetDoubleValue("RBCR_PAR_DESC_SIZ");
                    this.m_ShpDist = att.GetDoubleValue("RBCR_PAR_DESC_POS");
                    this.m_ShpTxtSize = att.GetDoubleValue("RBCR_PAR_DESC_TXT_SIZ");
                    // Only a value of exactly 1 counts as true.
                    this.m_ShpTxtAdd = (att.GetLongValue("RBCR_PAR_DESC_ADDSIZES") == 1) ? true : false;

                    // release iterators
                    System.Runtime.InteropServices.Marshal.ReleaseComObject(sit);
                    sit = null;
                }
                catch (System.Exception e)
                {
                    if (sit != null) System.Runtime.InteropServices.Marshal.ReleaseComObject(sit);
                    sit = null;
                    throw new System.Exception("RCAD preferences exception: error in initializing shape styles.", e);

                }
			}

			#region Properties

			/// <summary>
			/// Shape of the reinforcement table.
			/// </summary>
			public byte TabShape
			{
				get { return this.m_TabShape;}
			}

			/// <summary>
			/// Size of the reinforcement table
			/// </summary>
			public double TabSize
			{	get { return m_Pref.ToWorkUnit(this.m_TabSize);}}

			/// <summary>
			/// The position of reinforcement table.
			/// </summary>
			public byte TabPos
			{
				get { return this.m_TabPos;}
			}

			/// <summary>
			/// Size of the reinforcement table numbers.
			/// </summary>
			public double TabNumSize
			{	get { return m_Pref.ToWorkUnit(this.m_TabNumSize);}}
			
			/// <summary>
			/// Size of text in the reinforcement table.
			/// </summary>
			public double DescTxtSize
			{	get { return m_Pref.ToWorkUnit(this.m_DescTxtSize);}}
			
			/// <summary>
			/// The Distance of text in the reinforcement table.
			/// </summary>
			public double DescTxtDist
			{	get { return m_Pref.ToWorkUnit(this.m_DescTxtDist);}}
			
			/// <summary>
			/// The Position of text in the reinforcement table.
			/// </summary>
			public byte DescTxtPos
			{
				get { return this.m_DescTxtPos;}
			}

			/// <summary>
			/// The arrow size of the description line.
			/// </summary>
			public double DescArrSize
			{	get { return m_Pref.ToWorkUnit(this.m_DescArrSize);}}

			/// <summary>
			/// The size of bar shape in Reinforcement table.
			/// </summary>
			public double ShpSize
			{	get { return m_Pref.ToWorkUnit(this.m_ShpSize);}}
			
			/// <summary>
			/// The distance of bar shape in Reinforcement table.
			/// </summary>
			public double ShpDist
			{	get { return m_Pref.ToWorkUnit(this.m_ShpDist);}}

			/// <summary>
			/// The size of bar shape text in Reinforcement table.
			/// </summary>
			public double ShpTxtSize
			{	get { return m_Pref.ToWorkUnit(this.m_ShpTxtSize);}}

			/// <summary>
			/// The usage of bar shape in Reinforcement table.
			/// </summary>
			public bool ShpTxtAdd
			{
				get { return this.m_ShpTxtAdd;}
			}
			
			#endregion

		}

		/// <summary>
		/// Symbol style settings class.
		/// </summary>
		public class RCADPrefSymbol
		{
			/// <summary>
			/// Holds the owning preferences, which are used for ToWorkUnit, not the COM object.
			/// </summary>
			RCADPreferences m_Rcad = null;

			private double m_SectSize;
			private double m_SectTxtSize;
			private double m_SectDescTxtSize;

			/// <summary>
			/// Initialization.
			/// </summary>
			/// <param name="_Rcad"></param>
			/// <param name="pref"></param>
            public RCADPrefSymbol(RBCTCOMSERVERLib.RbctRcad _Rcad, RCADPreferences pref)
			{				
				m_Rcad = pref;

				IRbctSymbolStyleIterator sit = null;
				try
				{
					RBCTCOMSERVERLib.IRbctDbEditService editor = _Rcad.GetDbEditService();
					sit = editor.CreateSymbolStyleIterator("RBCT_OBJ_SYMBOL_STYLE_SECTION");
				
					// Reads the iterator's default section symbol style data; the iterator is not
					// moved to a named style.
					IRbctData data = sit.GetDefaultData();
					IRbctAttribute att = data.GetAttribute("RBCT_ATT_SECTION_DESC_TEXT");
					this.m_SectDescTxtSize = att.GetDoubleValue("RBCT_PAR_SIZE");

					att = data.GetAttribute("RBCT_ATT_SECTION_MARK_TEXT");
					this.m_SectTxtSize = att.GetDoubleValue("RBCT_PAR_SIZE");

					att = data.GetAttribute("RBCT_ATT_SECTION_MARK_STYLE");
					this.m_SectSize = att.GetDoubleValue("RBCT_PAR_SIZE");				

					// release iterators
					System.Runtime.InteropServices.Marshal.ReleaseComObject(sit);
					sit = null;
				}
				catch (System.Exception e)
				{
					if (sit != null) System.Runtime.InteropServices.Marshal.ReleaseComObject(sit);
					sit = null;					
					throw new System.Exception("RCAD preferences exception: error in initializing symbol styles.", e);

				}
			}

			/// <summary>
			/// Section symbol size.
			/// </summary>
			public double SectSize
			{	get { return m_Rcad.ToWorkUnit(this.m_SectSize);}}
			
			/// <summary>
			/// Section text size.
			/// </summary>
			public double SectTxtSize
			{	get { return m_Rcad.ToWorkUnit(this.m_SectTxtSize);}}

			/// <summary>
			/// Section description text size.
			/// </summary>
			public double SectDescTxtSize
			{	get { return m_Rcad.ToWorkUnit(this.m_SectDescTxtSize);}}
		}

        #endregion
        
    }
}
