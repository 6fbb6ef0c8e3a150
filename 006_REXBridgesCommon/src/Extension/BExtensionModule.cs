/*
 * Binds the generic module loader to BExtension, so Module yields the loaded extension as a
 * BExtension, or null when it is another type.
 */
using REX.Bridges.Common.Resources.Strings;
using REX.Bridges.Common.Utilities;
using REX.Common;
using REX.API;
using Autodesk.REX.Common;

namespace REX.Bridges.Common.Extension
{
    public class BExtensionModule : BExtensionModule<BExtension>
    {
        #region Constructors (1)

        public BExtensionModule(BExtension extension)
            : base(extension)
        {
        }

        #endregion // Constructors
    }
}
