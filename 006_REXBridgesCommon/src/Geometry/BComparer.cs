/*
 * Compares and rounds doubles and points within a tolerance, one for angles and one for lengths,
 * held in static fields that start at 0.001. Initialize replaces both from the extension's unit
 * precision, and because the fields are static the change applies to every later call in the
 * process. The nested Angle and Length classes wrap the static methods as reusable comparer
 * singletons that read the current tolerance on each call. The generic BComparer<T> instead uses
 * the framework's exact default comparers and a rounder that returns values unchanged.
 */
using System.Collections.Generic;
using REX.Bridges.Common.Extension;

namespace REX.Bridges.Common.Geometry
{
    /// <summary> 
    /// Simple comparer for doubles that uses a precision to determine equality. 
    /// </summary>
    public abstract class BComparer
    {
        static double _AnglePrecision;
        static double _LengthPrecision;

        #region Construction
        static BComparer()
        {
            _AnglePrecision = 0.001;
            _LengthPrecision = 0.001;
        }

        protected BComparer()
        {}
        #endregion
        
        #region Comparer
        /// <summary>
        /// Values closer than precision compare as equal, otherwise in their natural order: with
        /// 0.001, 1.0 and 1.0005 give 0, while 1.0 and 1.002 give -1. The tolerance is not
        /// transitive, since 1.0 matches 1.0008 and 1.0008 matches 1.0016, yet 1.0 and 1.0016
        /// differ.
        /// </summary>
        public static int Compare(double value, double other, double precision)
        {
            // The gap must be strictly less than precision, so a gap exactly equal to it counts as
            // unequal; a NaN on either side fails this test and falls through to CompareTo.
            if (System.Math.Abs(value - other) < precision)
            {
                return 0;
            }
            
            return value.CompareTo(other);
        }
        
        /// <summary>
        /// Same rule as Compare, with AnglePrecision read at the time of the call.
        /// </summary>
        public static int CompareAngle(double value, double other)
        {
            if (System.Math.Abs(value - other) < AnglePrecision)
            {
                return 0;
            } 
            
            return value.CompareTo(other);
        }
        
        /// <summary>
        /// Same rule as Compare, with LengthPrecision read at the time of the call.
        /// </summary>
        public static int CompareLength(double value, double other)
        {
            if (System.Math.Abs(value - other) < LengthPrecision)
            {
                return 0;
            } 
            
            return value.CompareTo(other);
        }
        
        public static bool Equals(double value, double other, double precision)
        {
            bool result = Compare(value, other, precision) == 0;

            return result;
        }
        
        public static bool EqualsAngle(double value, double other)
        {
            bool result = CompareAngle(value, other) == 0;
            
            return result;
        }
        
        public static bool EqualsLength(double value, double other)
        {
            bool result = CompareLength(value, other) == 0;

            return result;
        }
        
        public static bool UnequalsAngle(double value, double other)
        {
            bool result = !EqualsAngle(value, other);
            
            return result;
        }
        
        public static bool UnequalsLength(double value, double other)
        {
            bool result = !EqualsLength(value, other);
            
            return result;
        }
        
        /// <summary>
        /// Rounds each coordinate to the length tolerance on its own.
        /// </summary>
        public static BXyz Round(BXyz value)
        {
            BXyz result = new BXyz(RoundLength(value.X), RoundLength(value.Y), RoundLength(value.Z));

            return result;
        }
        
        /// <summary>
        /// Each axis is checked separately, so the tolerance is a box, not a sphere: (0,0,0) and
        /// (0.0009,0.0009,0.0009) count as equal although they lie about 0.00156 apart.
        /// </summary>
        public static bool Equals(BXyz value, BXyz other)
        {
            bool result = true;

            result &= EqualsLength(value.X, other.X);
            result &= EqualsLength(value.Y, other.Y);
            result &= EqualsLength(value.Z, other.Z);

            return result;
        }

        /// <summary>
        /// Negates Equals(BXyz, BXyz), so it uses the same per-axis length test.
        /// </summary>
        public static bool UnequalsLength(BXyz value, BXyz other)
        {
            bool result = !Equals(value, other);
            
            return result;
        }
        #endregion
        
        #region Initialize
        /// <summary>
        /// Until this runs, both tolerances keep the 0.001 set by the static constructor. Each
        /// tolerance is the display precision of a unit, decimal degrees for angles and decimal
        /// feet for lengths, converted by Units.Base into the extension's base units.
        /// </summary>
        public static void Initialize(BExtension extension)
        {
            double precision = extension.Units.UnitsBase.Precision(REX.Common.REXUnits.GetUnitName(REX.Common.REXUnits.EnumUnits.enUnitsDegreesDecimal));
            BComparer.AnglePrecision = extension.Units.Base(precision, REX.Common.REXUnits.EnumUnits.enUnitsDegreesDecimal);

            precision = extension.Units.UnitsBase.Precision(REX.Common.REXUnits.GetUnitName(REX.Common.REXUnits.EnumUnits.enUnitsDecimalFeet));
            BComparer.LengthPrecision = extension.Units.Base(precision, REX.Common.REXUnits.EnumUnits.enUnitsDecimalFeet);
        }
        #endregion

        #region Round
        /// <summary>
        /// Snaps value to the nearest multiple of precision: with 0.001, 2.34567 scales to 2345.67,
        /// rounds to 2346 and divides back to 2.346. Math.Round rounds midpoints to even, so 2345.5
        /// goes to 2346 and 2344.5 to 2344, and the result can carry binary floating-point error.
        /// </summary>
        public static double Round(double value, double precision)
        {
            // NaN is rejected with an exception, while infinities pass through unchanged.
            if (double.IsNaN(value))
            {
                throw new System.Exception("Value is not a number");
            }

            double result = (System.Math.Round(value * (1 / (precision)), 0) / (1 / (precision)));
            
            return result;
        }
        
        public static double RoundAngle(double value)
        {
            double result = Round(value, AnglePrecision);

            return result;
        }
        
        public static double RoundLength(double value)
        {
            double result = Round(value, LengthPrecision);

            return result;
        }
        #endregion
        
        #region Properties
        /// <summary>
        /// The smallest difference we recognize between two angles.
        /// </summary>
        public static double AnglePrecision
        {
            get
            {
                return _AnglePrecision;
            }
            // Protected, so only Initialize and subclasses can change the shared tolerance.
            protected set
            {
                _AnglePrecision = value;
            }
        }

        /// <summary>
        /// The smallest difference we recognize between two lengths.
        /// </summary>
        public static double LengthPrecision
        {
            get
            {
                return _LengthPrecision;
            }
            protected set
            {
                _LengthPrecision = value;
            }
        }
        #endregion

        #region Angle
        /// <summary>
        /// Exposes the angle tolerance through the standard comparer interfaces; obtain it through
        /// Default, because the constructor is protected.
        /// </summary>
        public class Angle : IEqualityComparer<double>, BComparer.IRounderer<double>, IBComparer<double>, IComparer<double>
        {
            static readonly Angle _Default;
            
            #region Construction
            static Angle()
            {
                _Default = new Angle();
            }
            
            protected Angle()
            {}
            #endregion
            
            public static Angle Default
            {
                get
                {
                    return _Default;
                }
            }
            
            public int Compare(double value, double other)
            {
                int result = BComparer.CompareAngle(value, other);
                
                return result;
            }
            
            public bool Equals(double value, double other)
            {
                bool result = BComparer.EqualsAngle(value, other);

                return result;
            }
            
            public int GetHashCode(double value)
            {
                int result = value.GetHashCode();
                
                return result;
            }
            
            public double Round(double value)
            {
                double result = BComparer.RoundAngle(value);
                
                return result;
            }
        }
        #endregion
        
        #region Length
        /// <summary>
        /// Exposes the length tolerance through the standard comparer interfaces; obtain it through
        /// Default, because the constructor is protected.
        /// </summary>
        public class Length : IEqualityComparer<double>, BComparer.IRounderer<double>, IBComparer<double>, IComparer<double>
        {
            static readonly Length _Default;
            
            #region Construction
            static Length()
            {
                _Default = new Length();
            }
            
            protected Length()
            {}
            #endregion
            
            public static Length Default
            {
                get
                {
                    return _Default;
                }
            }
            
            public int Compare(double value, double other)
            {
                int result = BComparer.CompareLength(value, other);
                
                return result;
            }
            
            public bool Equals(double value, double other)
            {
                bool result = BComparer.EqualsLength(value, other);
                
                return result;
            }
            
            public int GetHashCode(double value)
            {
                int result = value.GetHashCode();
                
                return result;
            }
            
            public double Round(double value)
            {
                double result = BComparer.RoundLength(value);
                
                return result;
            }
        }
        #endregion
        
        #region Rounderer
        /// <summary>
        /// Round returns its input unchanged, for types that have no tolerance to snap to.
        /// </summary>
        public class Rounderer<T> : BComparer.IRounderer<T>
        {
            static Rounderer<T> _Default;

            #region Construction
            static Rounderer()
            {}

            public Rounderer()
            {}
            #endregion

            public static Rounderer<T> Default
            {
                get
                {
                    // Created on the first read and reused after that.
                    if (_Default == null)
                    {
                        _Default = new Rounderer<T>();
                    }

                    return _Default;
                }
            }
            
            #region Round
            public T Round(T value)
            {
                return value;
            }
            #endregion
        }
        #endregion

        #region IRounderer
        /// <summary>
        /// Angle and Length round a value to their tolerance through this interface, while
        /// Rounderer&lt;T&gt; returns the value as it is.
        /// </summary>
        public interface IRounderer<T>
        {
            T Round(T value);
        }
        #endregion
    }
    #region BComparer

    /// <summary>
    /// Applies no tolerance, unlike the static methods above: equality and order come from the
    /// framework defaults for T, so two doubles that differ by 1e-9 are unequal here.
    /// </summary>
    public class BComparer<T> : IEqualityComparer<T>, IComparer<T>, BComparer.IRounderer<T>, IBComparer<T>
    {
        public static readonly IEqualityComparer<T> EqualityComparer;
        public static readonly IComparer<T> Comparer;
        public static readonly BComparer.IRounderer<T> Rounderer;
        
        public static readonly BComparer<T> Default;
    
        /// <summary>
        /// Each closed generic type T gets its own set of these fields, filled once when that type
        /// is first used.
        /// </summary>
        static BComparer()
        {
            EqualityComparer    = System.Collections.Generic.EqualityComparer<T>.Default;
            Comparer            = System.Collections.Generic.Comparer<T>.Default;
            // For every T this rounder returns values unchanged.
            Rounderer           = BComparer.Rounderer<T>.Default;
            Default             = new BComparer<T>();
        }

        protected BComparer()
        {}
        
        #region IEqualityComparer<T>
        public bool Equals(T x, T y) 
        {
            bool result = EqualityComparer.Equals(x, y);

            return result;
        }
        
        public int GetHashCode(T obj) 
        {
            int result = EqualityComparer.GetHashCode(obj);
            
            return result;
        }
        #endregion

        #region IComparer<T>
        public int Compare(T x, T y) 
        {
            int result = Comparer.Compare(x, y);
            
            return result;
        }
        #endregion
        
        #region IRounderer<T>
        public T Round(T value) 
        {
            T result = Rounderer.Round(value);

            return result;
        }
        #endregion
    }
    #endregion
}
