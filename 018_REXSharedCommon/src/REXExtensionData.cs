/*
 * Wraps one enumeration of data modes: none, file, object and project, numbered 0 to 3.
 */
using Autodesk.REX.Common;

namespace REX.Shared.Common
{
    public class REXExtensionData
    {
        public enum DataMode
        {
            ModeNone = 0,
            ModeFile = 1,
            ModeObject = 2,
            ModeProject = 3,
        };
    }
}
