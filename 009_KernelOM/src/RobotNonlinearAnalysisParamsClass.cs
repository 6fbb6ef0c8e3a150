/*
 * Both methods take no arguments and return nothing, so any effect of GetSettingsFromPreferences
 * and SaveSettingsInPreferences stays inside the native object behind the class GUID.
 */
namespace KernelOM
{
    using System.Runtime.CompilerServices;
    using System.Runtime.InteropServices;

    [ComImport, ClassInterface(ClassInterfaceType.None), Guid("B3DCA3F0-DBD7-11D4-B89F-0050DA76755E")]
    public class RobotNonlinearAnalysisParamsClass : RobotNonlinearAnalysisParams, IRobotNonlinearAnalysisParams
    {
        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(0x60020024)]
        public virtual extern void GetSettingsFromPreferences();
        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(0x60020025)]
        public virtual extern void SaveSettingsInPreferences();
    }
}
