using RoadDataModel.Road;

namespace RoadDataModel
{
    /// <summary>
    /// Helper class for working with offset values of road alignment.
    /// </summary>
    public static class OffsetHelper
    {
        /// <summary>Offset axes.</summary>
        public enum OffsetType
        {
            /// <summary>
            /// X axis.
            /// </summary>
            X,

            /// <summary>
            /// Y axis.
            /// </summary>
            Y,

            /// <summary>
            /// Z axis.
            /// </summary>
            Z
        }

        /// <summary>
        /// Applies the offset.
        /// </summary>
        /// <param name="value">The value.</param>
        /// <param name="type">The type.</param>
        /// <returns></returns>
        public static double ApplyOffset(double value, OffsetType type)
        {
            // The sign multiplies the stored offset, so ApplyOffset(v, t) followed by RemoveOffset
            // gives back v, up to floating-point rounding.
            return ApplyOffsetInternal(value, type, 1);
        }

        /// <summary>
        /// Removes the offset.
        /// </summary>
        /// <param name="value">The value.</param>
        /// <param name="type">The type.</param>
        /// <returns></returns>
        public static double RemoveOffset(double value, OffsetType type)
        {
            return ApplyOffsetInternal(value, type, -1);
        }

        /// <summary>
        /// Applies the internal Z offset.
        /// </summary>
        /// <param name="value">The value.</param>
        /// <returns></returns>
        public static double ApplyInternalZOffset(double value)
        {
            // Unlike ApplyOffset, this needs no axis argument; it gives the same result as
            // ApplyOffset(value, OffsetType.Z).
            return value + BaseAlignment.InternalOffset.Z.Value;
        }


        /// <summary>
        /// Removes the internal Z offset.
        /// </summary>
        /// <param name="value">The value.</param>
        /// <returns></returns>
        public static double RemoveInternalZOffset(double value)
        {
            return value - BaseAlignment.InternalOffset.Z.Value;
        }

        /// <summary>
        /// Applies the offset internal.
        /// </summary>
        /// <param name="value">The value.</param>
        /// <param name="type">The type.</param>
        /// <param name="offset">The offset.</param>
        /// <returns></returns>
        private static double ApplyOffsetInternal(double value, OffsetType type, int offset)
        {
            // An OffsetType value outside X, Y and Z matches no case and is returned unchanged.
            double returnValue = value;
            switch (type)
            {
                case OffsetType.X:
                    // X and Y read InternalOffset.X and .Y directly, while Z reads .Z.Value, so Z
                    // is nullable and throws if it has no value; X and Y never do.
                    returnValue = value + (BaseAlignment.InternalOffset.X * offset);
                    break;
                case OffsetType.Y:
                    returnValue = value + (BaseAlignment.InternalOffset.Y * offset);
                    break;
                case OffsetType.Z:
                    returnValue = value + (BaseAlignment.InternalOffset.Z.Value * offset);
                    break;
            }

            return returnValue;
        }
    }
}
