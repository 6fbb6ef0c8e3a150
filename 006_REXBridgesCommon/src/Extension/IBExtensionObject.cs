/*
 * Gives an object access to its owning BExtension and to the REX application, context and
 * extension it runs under.
 */
using Autodesk.REX.Common;
using REX.Common;

namespace REX.Bridges.Common.Extension
{
    public interface IBExtensionObject
    {
        BExtension Extension { get; }  
        REXApplication ThisApplication { get; }
        REXContext ThisContext { get; }
        REXExtension ThisExtension { get; } 
    }
}
