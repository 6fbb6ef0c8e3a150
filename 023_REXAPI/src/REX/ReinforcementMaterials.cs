/*
 * Holds plain material records: a base Material with the name, Poisson ratio, thermal expansion
 * coefficient and unit weight that every material shares, and concrete, steel and wood subclasses
 * that add their own numeric values. Each record starts with an empty name and every number at
 * 0.0. It is then filled through property setters, and nothing here checks or computes the values.
 * The material kind lives in a protected field that each subclass constructor overwrites, and Type
 * exposes it read-only, so callers can branch on the kind without a type test.
 */
using System;

namespace REX
{
    namespace API
    {
        public class Material
        {
            #region Fields
            /// <summary>
            /// The kind is shared with subclasses so their constructors can replace the Other value
            /// set by the base constructor. Type has no setter, so code outside the class hierarchy
            /// cannot change it after construction.
            /// </summary>
            protected MaterialType m_Type;
            #endregion Fields

            #region Constructors
            /// <summary>
            /// Constructeur de Material par défaut
            /// </summary>
            public Material()
            {
                // A fresh record reads an empty name and 0.0 for each number until a setter runs,
                // and such a 0.0 cannot be told apart from an explicit zero.
                mName = "";
                mPoissonRatio = 0.0;
                mThermalExpansionCoeff = 0.0;
                mUnitWeight = 0.0;
                // Other marks a record built as a plain Material; a derived constructor runs after
                // this line and overwrites it.
                m_Type = MaterialType.Other;
            }
            #endregion Constructors

            #region Public Properties
            /// <summary>
            /// Read-only view of m_Type: a MaterialSteel reports Steel, while a plain Material
            /// reports Other.
            /// </summary>
            public MaterialType Type
            {
                get { return m_Type; }
            }
            /// <summary>
            /// Setters store values as given, with no range or null check, so a null name is kept
            /// as null.
            /// </summary>
            public string Name
            {
                get { return mName; }
                set { mName = value; }
            }
            public double PoissonRatio
            {
                get { return mPoissonRatio; }
                set { mPoissonRatio = value; }
            }
            public double ThermalExpansionCoeff
            {
                get { return mThermalExpansionCoeff; }
                set { mThermalExpansionCoeff = value; }
            }
            public double UnitWeight
            {
                get { return mUnitWeight; }
                set { mUnitWeight = value; }
            }
            #endregion Public Properties

            #region Private Fields
            /// <summary>
            /// These are the backing fields for the shared properties; they are declared after the
            /// members that use them.
            /// </summary>
            private string mName;
            private double mPoissonRatio;
            private double mThermalExpansionCoeff;
            private double mUnitWeight;
            #endregion
        }

        /// <summary>
        /// Concrete material: adds Young and shear moduli, a compression value and a damping ratio
        /// to the base properties, and marks itself as Concrete.
        /// </summary>
        public class MaterialConcrete : Material
        {
            #region Constructors
            /// <summary>
            /// Constructeur de MaterialConcrete par défaut
            /// </summary>
            public MaterialConcrete()
            {
                // The base constructor has already run and set Other; this line replaces it, so
                // Type reports Concrete.
                m_Type = MaterialType.Concrete;
                mYoungModulus = 0.0;
                mShearModulus = 0.0;
                mCompression = 0.0;
                mDampingRatio = 0.0;
            }
            #endregion Constructors

            #region Public Properties
            public double YoungModulus
            {
                get { return mYoungModulus; }
                set { mYoungModulus = value; }
            }
            public double ShearModulus
            {
                get { return mShearModulus; }
                set { mShearModulus = value; }
            }
            public double Compression
            {
                get { return mCompression; }
                set { mCompression = value; }
            }
            public double DampingRatio
            {
                get { return mDampingRatio; }
                set { mDampingRatio = value; }
            }
            #endregion Public Properties

            #region Private Fields
            private double mYoungModulus;
            private double mShearModulus;
            private double mCompression;
            private double mDampingRatio;
            #endregion
        }

        /// <summary>
        /// Steel material: adds Young and shear moduli, MinimumYieldStress, MinimumTensilStress, a
        /// reduction factor and a damping ratio, and marks itself as Steel.
        /// </summary>
        public class MaterialSteel : Material
        {
            #region Constructors
            /// <summary>
            /// Constructeur de MaterialSteel par défaut
            /// </summary>
            public MaterialSteel()
            {
                // Replaces the Other set by the base constructor, so Type reports Steel; the six
                // numbers below start at 0.0.
                m_Type = MaterialType.Steel;
                mYoungModulus = 0.0;
                mShearModulus = 0.0;
                mMinimumYieldStress = 0.0;
                mMinimumTensilStress = 0.0;
                mReductionFactor = 0.0;
                mDampingRatio = 0.0;
            }
            #endregion Constructors

            #region Public Properties
            public double YoungModulus
            {
                get { return mYoungModulus; }
                set { mYoungModulus = value; }
            }
            public double ShearModulus
            {
                get { return mShearModulus; }
                set { mShearModulus = value; }
            }
            public double MinimumYieldStress
            {
                get { return mMinimumYieldStress; }
                set { mMinimumYieldStress = value; }
            }
            public double MinimumTensilStress
            {
                get { return mMinimumTensilStress; }
                set { mMinimumTensilStress = value; }
            }
            public double ReductionFactor
            {
                get { return mReductionFactor; }
                set { mReductionFactor = value; }
            }
            public double DampingRatio
            {
                get { return mDampingRatio; }
                set { mDampingRatio = value; }
            }
            #endregion Public Properties

            #region Private Fields
            private double mYoungModulus;
            private double mShearModulus;
            private double mMinimumYieldStress;
            private double mMinimumTensilStress;
            private double mReductionFactor;
            private double mDampingRatio;
            #endregion
        }

        /// <summary>
        /// Wood material: adds Young and shear moduli plus bending, parallel and perpendicular
        /// compression, parallel shear and perpendicular tension values, and marks itself as Wood.
        /// </summary>
        public class MaterialWood : Material
        {
            #region Constructors
            /// <summary>
            /// Constructeur de MaterialWood par défaut
            /// </summary>
            public MaterialWood()
            {
                // Replaces Other with Wood, after which the seven values below start at 0.0.
                m_Type = MaterialType.Wood;
                mYoungModulus = 0.0;
                mShearModulus = 0.0;
                mBending = 0.0;
                mCompressionParallel = 0.0;
                mCompressionPerpendicular = 0.0;
                mShearParallel = 0.0;
                mTensionPerpendicular = 0.0;
            }
            #endregion Constructors

            #region Public Properties
            public double YoungModulus
            {
                get { return mYoungModulus; }
                set { mYoungModulus = value; }
            }
            public double ShearModulus
            {
                get { return mShearModulus; }
                set { mShearModulus = value; }
            }
            public double Bending
            {
                get { return mBending; }
                set { mBending = value; }
            }
            public double CompressionParallel
            {
                get { return mCompressionParallel; }
                set { mCompressionParallel = value; }
            }
            public double CompressionPerpendicular
            {
                get { return mCompressionPerpendicular; }
                set { mCompressionPerpendicular = value; }
            }
            public double ShearParallel
            {
                get { return mShearParallel; }
                set { mShearParallel = value; }
            }
            public double TensionPerpendicular
            {
                get { return mTensionPerpendicular; }
                set { mTensionPerpendicular = value; }
            }
            #endregion Public Properties

            #region Private Fields
            private double mYoungModulus;
            private double mShearModulus;
            private double mBending;
            private double mCompressionParallel;
            private double mCompressionPerpendicular;
            private double mShearParallel;
            private double mTensionPerpendicular;
            #endregion
        }
    }
}
