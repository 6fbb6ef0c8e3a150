/*
 * Wraps an optional unit provider (IREXUnits), set through UnitsBase, and exposes its conversions
 * between base, display and interface values, plus number formatting and unit names. A unit is
 * given either as a provider unit name string or as an EnumUnits value. GetUnitName turns an
 * EnumUnits value into "UC_" plus the text after the first underscore of that value's first
 * declared name, and the enum overloads then fall through to the string overloads that call the
 * provider. With no provider set, every conversion returns its input unchanged, the name and
 * FormatDisplayValue calls return the unit name, and DisplayText returns the plain number.
 * BaseFromInterface and the Interface overloads without an interface argument take the interface
 * type from the hosting context's product type.
 */
using System;
using Autodesk.REX.Common;

namespace REX.Common
{

	public class REXUnits: REXExtensionObject
	{
        /// <summary>
        /// The first name declared for each value must hold an underscore after its first character,
        /// since GetUnitName keeps only the part after the first '_'.
        /// </summary>
        public enum EnumUnits
        {
            Dimensions_Length, 
            Dimensions_Angle, 
            Dimensions_SectionDim, 
            Dimensions_StructureDim, 
            Dimensions_SectionChar, 
            Dimensions_SectionDiam, 
            Dimensions_Displacement, 
            Dimensions_SecDimDistLen, 
            Dimensions_DispDistLen, 
            Dimensions_AngleLen, 
            Dimensions_ConnectionDim, 
            Dimensions_CoverChar, 
            Dimensions_Spacing,
            Dimensions_Station, 
            Dimensions_Elevation, 
            Dimensions_Coordinate, 
            Geometry_Surface, 
            Geometry_Volume, 
            Forces_Force, 
            Forces_ForceDistLen, 
            Forces_ForceDistSurf, 
            Forces_ForceDistVol, 
            Forces_SurfForce, 
            Forces_Moment, 
            Forces_Stress, 
            Forces_Pressure, 
            Forces_MomentDistLen, 
            MassWeight_Mass, 
            MassWeight_MassDens, 
            Time_Time, 
            Time_Speed, 
            Time_Accel, 
            Time_Flux, 
            Time_Frequency, 
            Time_FrequencyPolar, 
            Time_SpeedPolar, 
            Time_AccelPolar, 
            Energy_Energy, 
            Energy_Power, 
            Energy_PowerTime, 
            Energy_PowerFlux, 
            Energy_ImpactRes, 
            Temperature_Temp, 
            Temperature_TempGradient, 
            Other_Percent, 
            Other_Coefficient, 
            Other_Number, 
            Other_Text, 
            Cost_CostTimeWork, 
            Cost_CostTimeMachine, 
            Cost_CostCurr, 
            Cost_CostCurrDivLen, 
            Cost_CostCurrDivArea, 
            Cost_CostCurrDivVol, 
            Cost_CostCurrDivMass, 
            Cost_CostCurrDivTimeWork, 
            Cost_CostCurrDivTimeMachine,

            // Other spellings used by the callers, each equal to the unit category it names (or,
            // where the spelling names none, to the category of the values it is used for).
            // GetUnitName always uses the first name declared for a value, i.e. the one above.
            Length = Dimensions_Length,
            LENGTH = Dimensions_Length,
            EUT_LENGTH = Dimensions_Length,
            ut_Length = Dimensions_Length,
            eLength = Dimensions_Length,
            UNITS_LENGTH = Dimensions_Length,
            LEN = Dimensions_Length,
            LENGTH_UNITS_ID = Dimensions_Length,
            rmLENGTH = Dimensions_Length,
            eU_LENGTH = Dimensions_Length,
            enUnitsDecimalFeet = Dimensions_Length,
            LUnit = Dimensions_SectionDim,
            UNIT_LENGTH = Dimensions_SectionDim,
            SectionDimension = Dimensions_SectionDim,
            SectionDim = Dimensions_SectionDim,
            /// <summary>
            /// SI, rmDEFAULT and the millimetre spellings share the value of
            /// Dimensions_ConnectionDim, so GetUnitName gives "UC_ConnectionDim" for each of them.
            /// </summary>
            SI = Dimensions_ConnectionDim,
            rmDEFAULT = Dimensions_ConnectionDim,
            Length_mm = Dimensions_ConnectionDim,
            LengthMill = Dimensions_ConnectionDim,
            EU_Length_mm = Dimensions_ConnectionDim,
            ANGLE = Dimensions_Angle,
            rmDEGREES = Dimensions_Angle,
            eU_DEGREE = Dimensions_Angle,
            enUnitsDegreesDecimal = Dimensions_Angle,
            /// <summary>
            /// Default shares the value of Dimensions_Angle, so GetUnitName(EnumUnits.Default)
            /// gives "UC_Angle".
            /// </summary>
            Default = Dimensions_Angle,
            /// <summary>
            /// Length_cm_N shares the value of Geometry_Surface, so it gives "UC_Surface" and not a
            /// length unit name.
            /// </summary>
            Length_cm_N = Geometry_Surface,
            FORCE = Forces_Force,
            MeasureStress = Forces_Stress,
            PERCENT = Other_Percent,
            Ratio = Other_Coefficient,
            rmCOEFFICIENT = Other_Coefficient,
            rotation3d = Other_Coefficient,
            NONE = Other_Coefficient,
            rmNONE = Other_Coefficient,
            NoDimension = Other_Coefficient,
            ADIMENSIONLESS = Other_Coefficient,
            EUT_DIMENSION_LESS = Other_Coefficient,
            EU_Arbitrary = Other_Coefficient,
            Number = Other_Number,
            NUMBER = Other_Number,
            eU_NUMBER = Other_Number,
            TEXT = Other_Text
        }

        /// <summary>
        /// The first name declared for each value (fields come in declaration order), so that an
        /// alias gives the same unit name as the category it stands for.
        /// </summary>
        static readonly System.Collections.Generic.Dictionary<EnumUnits, string> firstNames = FirstNames();

        /// <summary>
        /// Scans the enum's public static fields, which are exactly its named constants, and keeps
        /// the first field name seen for each value.
        /// </summary>
        static System.Collections.Generic.Dictionary<EnumUnits, string> FirstNames()
        {
            var names = new System.Collections.Generic.Dictionary<EnumUnits, string>();
            foreach (System.Reflection.FieldInfo field in typeof(EnumUnits).GetFields(System.Reflection.BindingFlags.Public | System.Reflection.BindingFlags.Static))
            {
                EnumUnits value = (EnumUnits)field.GetValue(null);
                // Aliases carry the same integer as the member they are set to, so a plain Add
                // would throw ArgumentException on the second name. This check keeps
                // "Dimensions_Length" and skips LENGTH, EUT_LENGTH and the rest.
                if (!names.ContainsKey(value))
                    names.Add(value, field.Name);
            }
            return names;
        }

        /// <summary>
        /// Example: Dimensions_Length looks up "Dimensions_Length", whose first '_' is at index 10,
        /// and gives "UC_Length". The alias LENGTH gives the same result, and MassWeight_MassDens
        /// gives "UC_MassDens".
        /// </summary>
        public static string GetUnitName(EnumUnits u)
        {
            string enumName;
            // A value with no declared name, such as a cast integer outside the enum, has no entry
            // and yields the empty string. The callers in this class treat that as no unit and
            // skip the provider.
            if (!firstNames.TryGetValue(u, out enumName))
                return "";
            int indexSeparator = enumName.IndexOf('_');
            // The test is > 0 rather than >= 0, so a name with no underscore (-1) or one that
            // starts with it (0) also gives the empty string.
            if (indexSeparator > 0)
            {
                string subName = enumName.Substring(indexSeparator + 1);
                string unitName = "UC_" + subName;
                return unitName;
            }
            return "";
        }

        /// <summary>
        /// Holds the provider that every call is delegated to. It is null until UnitsBase is set,
        /// and each method tests for that, either directly or through UnitsBase.
        /// </summary>
        IREXUnits em;
		public REXUnits(REXExtension Ext) : base(Ext) {}

		public IREXUnits UnitsBase
		{
			get
			{
				return em;
			}
			set
			{
				em = value;
			}
		}
		
		/// <summary>
		/// Converts a value from the hosting product's interface to base units. Passing the
		/// context's product type as the interface selects the Base overload that takes a double
		/// Power and a REXInterfaceType.
		/// </summary>
		public double BaseFromInterface(double InterfaceValue, string UnitName, double Power)
		{
			return Base(InterfaceValue, UnitName, Power, ThisExtension.Context.Product.Type);
		}
		/// <summary>
		/// A known type converts with power 1.0; an unknown type returns the value as given.
		/// </summary>
		public double BaseFromInterface(double InterfaceValue, EnumUnits UnitType)
		{
			string UnitName = GetUnitName(UnitType);
			if (UnitName != "")
				return BaseFromInterface(InterfaceValue, UnitName, 1.0);
			else
				return InterfaceValue;
		}
		public string DisplayText(double DisplayValue, EnumUnits UnitType, bool Unit)
		{
			return DisplayText(DisplayValue, UnitType, 1, Unit);
		}
		/// <summary>
		/// When the type has no unit name, the value's default ToString text is returned and no
		/// unit is appended.
		/// </summary>
		public string DisplayText(double DisplayValue, EnumUnits UnitType, int Power, bool Unit)
		{
			string UnitName = GetUnitName(UnitType);
			if (UnitName != "")
				return DisplayText(DisplayValue, UnitName, Power, Unit);
			else
				return DisplayValue.ToString();
		}
		/// <summary>
		/// With UnitsBase set, DispText is reassigned right after its first assignment, so only
		/// FormatDisplayValue's result is used. Without it, the plain value is returned.
		/// </summary>
		public string DisplayText(double DisplayValue, string UnitName, int Power, bool Unit)
		{
			string DispText = DisplayValue.ToString();
			if (UnitsBase == null)
				return DispText;
			UnitsBase.DisplayType(UnitName);
			DispText = FormatDisplayValue(UnitName, DisplayValue, Power);
			if (Unit)			// it is suppose to get the unit right after the value
				DispText = DispText + " " + DisplayName(UnitName, Power);
			return DispText;
		}
		
		/// <summary>
		/// Converts from base to display units first and only then formats, so the number and the
		/// unit name both use the same Power.
		/// </summary>
		public string DisplayTextFromBase(double BaseValue, string UnitName, int Power, bool Unit)
		{
			return (DisplayText(Display(BaseValue, UnitName, Power), UnitName, Power, Unit));
		}
		public string DisplayTextFromBase(double BaseValue, EnumUnits UnitType, bool Unit)
		{
			return (DisplayText(Display(BaseValue, UnitType), UnitType, Unit));
		}
		public string DisplayTextFromBase(double BaseValue, EnumUnits UnitType, int Power, bool Unit)
		{
			return (DisplayText(Display(BaseValue, UnitType, Power), UnitType, Power, Unit));
		}
		/// <summary>
		/// Unlike DisplayText, this returns the unit name rather than a number when there is no
		/// provider, for example "UC_Length" for Dimensions_Length, and "" for an unknown type.
		/// </summary>
		public string FormatDisplayValue(EnumUnits UnitType, double Value)
		{
			string UnitName = GetUnitName(UnitType); ;
			if (em == null)
				return UnitName;
			if (UnitName != "")
				return em.FormatDisplayValue(UnitName, Value);
			return UnitName;
		}
		public string FormatDisplayValue(EnumUnits UnitType, double Value, double Power)
		{
			string UnitName = GetUnitName(UnitType);
			if (em == null)
				return UnitName;
			if (UnitName != "")
				return em.FormatDisplayValue(UnitName, Value, Power);
			return UnitName;
		}
		public string FormatDisplayValue(string UnitName, double Value)
		{
			if (em == null)
				return UnitName;
			return em.FormatDisplayValue(UnitName, Value);
		}
		public string FormatDisplayValue(string UnitName, double Value, double Power)
		{
			if (em == null)
				return UnitName;
			return em.FormatDisplayValue(UnitName, Value, Power);
		}

		/// <summary>
		/// Converts from base to display units by category. The int Power binds to the string
		/// overload that takes a double.
		/// </summary>
		public double Display(double BaseValue, EnumUnits UnitType, int Power)
		{
			string UnitName = GetUnitName(UnitType);
			if (UnitName != "")
				return Display(BaseValue, UnitName, Power);
			else
				return BaseValue;
		}
		public double Display(double BaseValue, EnumUnits UnitType)
		{
			return Display(BaseValue, UnitType, 1);
		}
		public double Display(double BaseValue, string UnitName)
		{
			if (em == null)
				return BaseValue;
			return em.Display(BaseValue, UnitName);
		}
		public double Display(double BaseValue, string UnitName, double Power)
		{
			if (em == null)
				return BaseValue;
			return em.Display(BaseValue, UnitName, Power);
		}
		
		/// <summary>
		/// The Base overloads differ by their trailing argument. The ones with a Power or nothing
		/// convert from display units, while the ones with a REXInterfaceType or an interface name
		/// convert from interface units, so the argument types alone decide which conversion runs.
		/// </summary>
		public double Base(double DisplayValue, EnumUnits UnitType, int Power)
		{
			string UnitName = GetUnitName(UnitType);
			if (UnitName != "")
				return Base(DisplayValue, UnitName, Power);
			else
				return DisplayValue;
		}
		public double Base(double DisplayValue, EnumUnits UnitType)
		{
			return Base(DisplayValue, UnitType, 1);
		}
		public double Base(double DisplayValue, string UnitName)
		{
			if (em == null)
				return DisplayValue;
			return em.Base(DisplayValue, UnitName);
		}
		public double Base(double DisplayValue, string UnitName, double Power)
		{
			if (em == null)
				return DisplayValue;
			return em.Base(DisplayValue, UnitName, Power);
		}

		/// <summary>
		/// Converts from base to interface units. Both the int and the double Power overloads for a
		/// category end in the string overload that takes a double Power.
		/// </summary>
		public double Interface(double BaseValue, EnumUnits UnitType, int Power, REXInterfaceType InterfaceType)
		{
			string UnitName = GetUnitName(UnitType);
			if (UnitName != "")
				return Interface(BaseValue, UnitName, Power, InterfaceType);
			else
				return BaseValue;
		}
		public double Interface(double BaseValue, EnumUnits UnitType, double Power, REXInterfaceType InterfaceType)
		{
			string UnitName = GetUnitName(UnitType);
			if (UnitName != "")
				return Interface(BaseValue, UnitName, Power, InterfaceType);
			else
				return BaseValue;
		}
		public double Interface(double BaseValue, EnumUnits UnitType, REXInterfaceType InterfaceType)
		{
			return Interface(BaseValue, UnitType, 1, InterfaceType);
		}
		/// <summary>
		/// The interface type comes from the product type of the hosting context, as in
		/// BaseFromInterface.
		/// </summary>
		public double Interface(double BaseValue, EnumUnits UnitType, int Power)
		{
			return Interface(BaseValue, UnitType, Power, ThisExtension.Context.Product.Type);
		}
		public double Interface(double BaseValue, EnumUnits UnitType)
		{
			return Interface(BaseValue, UnitType, 1, ThisExtension.Context.Product.Type);
		}
		public double Interface(double BaseValue, string UnitName, REXInterfaceType InterfaceType)
		{
			if (em == null)
				return BaseValue;
			return em.Interface(BaseValue, UnitName, InterfaceType);
		}
		public double Interface(double BaseValue, string UnitName, double Power, REXInterfaceType InterfaceType)
		{
			if (em == null)
				return BaseValue;
			return em.Interface(BaseValue, UnitName, Power, InterfaceType);
		}
		public double Interface(double BaseValue, string UnitName, string InterfaceName)
		{
			if (em == null)
				return BaseValue;
			return em.Interface(BaseValue, UnitName, InterfaceName);

		}
		public double Interface(double BaseValue, string UnitName, double Power, string InterfaceName)
		{
			if (em == null)
				return BaseValue;
			return em.Interface(BaseValue, UnitName, Power, InterfaceName);
		}

		/// <summary>
		/// Converts interface values to base values by category. It tests for the provider before
		/// resolving the unit name and gives the same unchanged-value result when either is
		/// missing.
		/// </summary>
		public double Base(double InterfaceValue, EnumUnits UnitType, REXInterfaceType Interface)
		{
			if (em == null)
				return InterfaceValue;
			string UnitName = GetUnitName(UnitType);
			if (UnitName != "")
				return em.Base(InterfaceValue, UnitName, Interface);
			else
				return InterfaceValue;
		}
		public double Base(double InterfaceValue, EnumUnits UnitType, double Power, REXInterfaceType Interface)
		{
			if (em == null)
				return InterfaceValue;
			string UnitName = GetUnitName(UnitType);
			if (UnitName != "")
				return em.Base(InterfaceValue, UnitName, Power, Interface);
			else
				return InterfaceValue;
		}
		public double Base(double InterfaceValue, string UnitName, REXInterfaceType Interface)
		{
			if (em == null)
				return InterfaceValue;
			return em.Base(InterfaceValue, UnitName, Interface);
		}
		public double Base(double InterfaceValue, string UnitName, double Power, REXInterfaceType Interface)
		{
			if (em == null)
				return InterfaceValue;
			return em.Base(InterfaceValue, UnitName, Power, Interface);
		}
		public double Base(double InterfaceValue, string UnitName, string InterfaceName)
		{
			if (em == null)
				return InterfaceValue;
			return em.Base(InterfaceValue, UnitName, InterfaceName);

		}
		public double Base(double InterfaceValue, string UnitName, double Power, string InterfaceName)
		{
			if (em == null)
				return InterfaceValue;
			return em.Base(InterfaceValue, UnitName, Power, InterfaceName);
		}

		/// <summary>
		/// Converts between two named definitions within one category. The category overload passes
		/// the unit name, such as "UC_Length", as CategoryName.
		/// </summary>
		public double Calculate(double Value, double Power, string CategoryName, string FromDefinition, string ToDefinition)
		{
			if (em == null)
				return Value;
			return em.Calculate(Value, Power, CategoryName, FromDefinition, ToDefinition);
		}
		public double Calculate(double Value, double Power, EnumUnits UnitType, string FromDefinition, string ToDefinition)
		{
			string UnitName = GetUnitName(UnitType);
			if (UnitName != "")
				return Calculate(Value, Power, UnitName, FromDefinition, ToDefinition);
			else
				return Value;
		}
		public double CalculateFromBase(double Value, double Power, string ToDefinition)
		{
			if (em == null)
				return Value;
			return em.CalculateFromBase(Value, Power, ToDefinition);
		}
		public double CalculateToBase(double Value, double Power, string FromDefinition)
		{
			if (em == null)
				return Value;
			return em.CalculateToBase(Value, Power, FromDefinition);
		}

		/// <summary>
		/// Returns "" for an unknown type, whereas the string overloads return the unit name itself
		/// when there is no provider.
		/// </summary>
		public string DisplayName(EnumUnits UnitType)
		{
			string UnitName = GetUnitName(UnitType);
			if (UnitName != "")
				return DisplayName(UnitName, 1.0);
			else
				return "";
		}
		public string DisplayName(EnumUnits UnitType, int Power)
		{
			string UnitName = GetUnitName(UnitType);
			if (UnitName != "")
				return DisplayName(UnitName, Power);
			else
				return "";
		}
		public string DisplayName(string UnitName)
		{
			if (em == null)
				return UnitName;
			return em.DisplayName(UnitName);
		}
		public string DisplayName(string UnitName, double Power)
		{
			if (em == null)
				return UnitName;
			return em.DisplayName(UnitName, Power);
		}
		/// <summary>
		/// The ForceReturn overloads need a provider that also implements IREXUnits2; otherwise
		/// they return the unit name as it is.
		/// </summary>
		public string DisplayName(EnumUnits UnitType, bool ForceReturn)
		{
			string UnitName = GetUnitName(UnitType);
			if (UnitName != "")
				return DisplayName(UnitName, 1.0, ForceReturn);
			else
				return "";
		}
		public string DisplayName(EnumUnits UnitType, int Power, bool ForceReturn)
		{
			string UnitName = GetUnitName(UnitType);
			if (UnitName != "")
				return DisplayName(UnitName, Power, ForceReturn);
			else
				return "";
		}
		public string DisplayName(string UnitName, bool ForceReturn)
		{
			if (em == null)
				return UnitName;
			// The cast yields null if the provider does not implement IREXUnits2, which the
			// check below handles.
			IREXUnits2 em2 = em as IREXUnits2;
			if (em2 == null)
				return UnitName;
			return em2.DisplayName(UnitName, ForceReturn);
		}
		public string DisplayName(string UnitName, double Power, bool ForceReturn)
		{
			if (em == null)
				return UnitName;
			IREXUnits2 em2 = em as IREXUnits2;
			if (em2 == null)
				return UnitName;
			return em2.DisplayName(UnitName, Power, ForceReturn);
		}
		/// <summary>
		/// UNITS_SYSTEM_NONE covers every case without an answer: an unknown type, no provider, or
		/// a provider without IREXUnits2.
		/// </summary>
		public REXUnitsSystemType DisplayUnitSystem(EnumUnits UnitType)
		{
			string UnitName = GetUnitName(UnitType);
			if (UnitName != "")
				return DisplayUnitSystem(UnitName);
			else
				return REXUnitsSystemType.UNITS_SYSTEM_NONE;
		}
		public REXUnitsSystemType DisplayUnitSystem(string UnitName)
		{
			if (em == null)
				return REXUnitsSystemType.UNITS_SYSTEM_NONE;
			IREXUnits2 em2 = em as IREXUnits2;
			if (em2 == null)
				return REXUnitsSystemType.UNITS_SYSTEM_NONE;
			return em2.DisplayUnitSystem(UnitName);
		}

		public string BaseName(string UnitName)
		{
			if (em == null)
				return UnitName;
			return em.BaseName(UnitName);
		}
		/// <summary>
		/// Converts from display to interface units in two provider steps, display to base and then
		/// base to interface, using the same unit name (and Power) in both. With no provider, both
		/// steps pass the value through, so the input comes back.
		/// </summary>
		public double D2I(double Value, string UnitName, REXInterfaceType InterfaceType)
		{
			return Interface(Base(Value, UnitName), UnitName, InterfaceType);
		}
		public double D2I(double Value, string UnitName, Double Power, REXInterfaceType InterfaceType)
		{
			return Interface(Base(Value, UnitName, Power), UnitName, Power, InterfaceType);
		}
		public double D2I(double Value, string UnitName, string InterfaceName)
		{
			return Interface(Base(Value, UnitName), UnitName, InterfaceName);
		}
		public double D2I(double Value, string UnitName, Double Power, string InterfaceName)
		{
			return Interface(Base(Value, UnitName, Power), UnitName, Power, InterfaceName);
		}

		/// <summary>
		/// Reverses D2I: converts from interface to base units, then from base to display units.
		/// </summary>
		public double I2D(double Value, string UnitName, REXInterfaceType InterfaceType)
		{
			return Display(Base(Value, UnitName, InterfaceType), UnitName);
		}
		public double I2D(double Value, string UnitName, Double Power, REXInterfaceType InterfaceType)
		{
			return Display(Base(Value, UnitName, Power, InterfaceType), UnitName, Power);
		}
		public double I2D(double Value, string UnitName, string InterfaceName)
		{
			return Display(Base(Value, UnitName, InterfaceName), UnitName);
		}
		public double I2D(double Value, string UnitName, Double Power, string InterfaceName)
		{
			return Display(Base(Value, UnitName, Power, InterfaceName), UnitName, Power);
		}

	}


}
