/*
 * Supplies shared validation delegates that accept any input: each property returns a delegate
 * built once at type initialization, wrapping a method that returns true whatever the value, text
 * or unit object.
 */
namespace REX.Bridges.Common.Utilities
{
    using Autodesk.REX.Controls.Common;

    /// <summary>
    /// The neutral values used where none was set: validations that make no check.
    /// </summary>
    public static class BEmpty
    {
        /// <summary>
        /// Built once here, so every read of the property gives back the same delegate instance.
        /// </summary>
        private static readonly UserValidation _UserValidation = AcceptValue;
        private static readonly UserTextValidation _UserTextValidation = AcceptText;

        public static UserValidation UserValidation
        {
            get { return _UserValidation; }
        }

        public static UserTextValidation UserTextValidation
        {
            get { return _UserTextValidation; }
        }

        private static bool AcceptValue(double value, IUnitObject unitObject)
        {
            return true;
        }

        private static bool AcceptText(string text, IUnitObject unitObject)
        {
            return true;
        }
    }
}
