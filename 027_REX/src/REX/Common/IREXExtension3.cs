/*
 * Adds a context setter; listing IREXExtension again changes nothing, because IREXExtension2
 * already inherits it.
 */
using Autodesk.REX.Common;

namespace REX.Common
{
    public interface IREXExtension3 : IREXExtension, IREXExtension2
    {
        void OnSetContext(Autodesk.REX.Common.REXContext context);
    }
}
