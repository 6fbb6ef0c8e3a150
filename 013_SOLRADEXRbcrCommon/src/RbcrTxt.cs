namespace SOLRADEX.RbcrCommon
{
    /// <summary>
    /// The texts in the form the library's callers use them: messages called as methods, and a few
    /// properties. Each reads the resource text that says the same thing (see RbcrTxt.resx).
    /// </summary>
    public partial class RbcrTxt
    {
        internal static string CouldNotBeInitialized()
        {
            return ErrCantInit;
        }

        internal static string ConstructionFailed()
        {
            return ErrCantCreate;
        }

        internal static string ErrorCreatingObject()
        {
            return ErrCantCreate;
        }

        internal static string ObjectCreationFailed()
        {
            return ErrCantCreate;
        }

        internal static string MethodFail()
        {
            return ErrCantCalculate;
        }

        internal static string ParameterIsNull()
        {
            return ErrObjectIsNull;
        }

        internal static string OutOfRange()
        {
            return ErrOutOfRange;
        }

        /// <summary>
        /// Put before OutOfRange() when an index is out of range.
        /// </summary>
        internal static string IndexPrefix()
        {
            return ResourceManager.GetString("IndexPrefix", resourceCulture);
        }

        /// <summary>
        /// An object that cannot be set up from the values given.
        /// </summary>
        internal static string NoName
        {
            get { return Err; }
        }

        internal static string CanNotBuildObject
        {
            get { return ErrCantCreate; }
        }

        internal static string NoPrivateFields
        {
            get { return ErrCantInit; }
        }
    }
}
