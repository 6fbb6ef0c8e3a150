/*
 * Gives access to the current extension, application and context, and only ThisExtension is
 * settable.
 */
using Autodesk.REX.Common;

namespace REX.Common
{
    public interface IREXThisExtension
    {
        REXExtension ThisExtension { get; set; }
        REXApplication ThisApplication { get; }
        Autodesk.REX.Common.REXContext ThisContext { get; }
    }
}
