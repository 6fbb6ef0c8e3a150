/*
 * Wraps a native list of 2D points addressed by integer index. Get returns a RobotGeoPoint2D
 * interface pointer and Set stores one. Any index range is enforced by the native object.
 */
namespace KernelOM
{
    using System;
    using System.Runtime.CompilerServices;
    using System.Runtime.InteropServices;

    [ComImport, ClassInterface(ClassInterfaceType.None), Guid("CCF57F78-7DF5-4276-BFFB-E35FFC973847")]
    public class RobotNonlinearHingeModelPointsClass : RobotNonlinearHingeModelPoints, IRobotNonlinearHingeModelPoints
    {
        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(0x60020001)]
        [return: MarshalAs(UnmanagedType.Interface)]
        public virtual extern RobotGeoPoint2D Get([In] int _idx);
        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(0x60020002)]
        public virtual extern void Set([In] int _idx, [MarshalAs(UnmanagedType.Interface), In] RobotGeoPoint2D _point);
    }
}
