/*
 * Wraps a native nonlinear link whose params and curve type are read and written per semi-axis.
 * Every method's axis argument defaults to IRobotNonlinearLinkSemiAxisType.I_NLSAT_ANY, so any
 * caller that omits it passes that same value.
 */
namespace KernelOM
{
    using System;
    using System.Runtime.CompilerServices;
    using System.Runtime.InteropServices;

    [ComImport, ClassInterface(ClassInterfaceType.None), Guid("4AD94847-4108-4EB4-A6DB-75F6E69F62FD")]
    public class RobotNonlinearLinkClass : RobotNonlinearLink, IRobotNonlinearLink
    {
        [MethodImpl(MethodImplOptions.InternalCall)]
        [return: MarshalAs(UnmanagedType.Interface)]
        [DispId(0x60020004)]
        public virtual extern IRobotNonlinearLinkParams GetParams([In] IRobotNonlinearLinkSemiAxisType _axis_type = IRobotNonlinearLinkSemiAxisType.I_NLSAT_ANY);
        /// <summary>
        /// The axis comes after the params object because C# allows optional parameters only after
        /// required ones.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(0x60020005)]
        public virtual extern void SetParams([In, MarshalAs(UnmanagedType.Interface)] IRobotNonlinearLinkParams _params, [In] IRobotNonlinearLinkSemiAxisType _axis_type = IRobotNonlinearLinkSemiAxisType.I_NLSAT_ANY);
        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(0x60020007)]
        public virtual extern void SetCurveType([In] IRobotNonlinearLinkCurveType _curve_type, [In] IRobotNonlinearLinkSemiAxisType _axis_type = IRobotNonlinearLinkSemiAxisType.I_NLSAT_ANY);
        /// <summary>
        /// The enum result is marshalled as I4, so the native 32-bit value arrives unchanged even
        /// if it matches no named member.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(0x60020008)]
        [return: MarshalAs(UnmanagedType.I4)]
        public virtual extern IRobotNonlinearLinkCurveType GetCurveType([In] IRobotNonlinearLinkSemiAxisType _axis_type = IRobotNonlinearLinkSemiAxisType.I_NLSAT_ANY);
    }
}
