using System;

namespace Materials
{
    /// <summary>
    /// A concrete material as the BIM host and the analysis program describe it. Besides the
    /// common values of <see cref="Materials.MaterialRecord"/> it keeps four host parameters under
    /// the names the callers use: height holds the characteristic strength fck (Pa), depth the
    /// elastic modulus, width the host's width parameter and cover the strength parameter.
    /// </summary>
    internal class MaterialData : Materials.MaterialRecord
    {
        public double height;
        public double depth;
        public double width;
        public double cover;

        public MaterialData()
        {
        }

        /// <summary>Copies the values; a null source leaves the defaults.</summary>
        public MaterialData(MaterialData source)
            : base(source)
        {
            if (null == (object)source) return;
            height = source.height;
            depth = source.depth;
            width = source.width;
            cover = source.cover;
        }

        public override void Reset()
        {
            base.Reset();
            height = 0.0;
            depth = 0.0;
            width = 0.0;
            cover = 0.0;
        }

        /// <summary>
        /// Equal when the common values are equal (<see cref="Materials.MaterialRecord"/>) and the
        /// four parameters match within 1e-5; two nulls are equal.
        /// </summary>
        public static bool operator ==(MaterialData a, MaterialData b)
        {
            if ((Materials.MaterialRecord)a != (Materials.MaterialRecord)b) return false;
            if (null == (object)a) return true;
            return Math.Abs(a.height - b.height) <= 1.0E-5
                && Math.Abs(a.depth - b.depth) <= 1.0E-5
                && Math.Abs(a.width - b.width) <= 1.0E-5
                && Math.Abs(a.cover - b.cover) <= 1.0E-5;
        }

        public static bool operator !=(MaterialData a, MaterialData b)
        {
            return !(a == b);
        }

        public override bool Equals(object obj)
        {
            return this == (obj as MaterialData);
        }

        public override int GetHashCode()
        {
            return base.GetHashCode();
        }
    }
}
