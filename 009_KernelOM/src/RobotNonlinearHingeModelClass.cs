/*
 * Wraps a native hinge model that exposes a points object and an axis-parameters object for each
 * IRobotNonlinearLinkSemiAxisType value. Each kind has a Get and a Set taking the same axis
 * argument. The objects pass as COM interface pointers in both directions.
 */
namespace KernelOM
{
    using System;
    using System.Runtime.CompilerServices;
    using System.Runtime.InteropServices;

    [ComImport, ClassInterface(ClassInterfaceType.None), Guid("75099EDE-77AA-4EF1-B202-90846277A196")]
    public class RobotNonlinearHingeModelClass : RobotNonlinearHingeModel, IRobotNonlinearHingeModel
    {
        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(0x60020011)]
        [return: MarshalAs(UnmanagedType.Interface)]
        public virtual extern RobotNonlinearHingeModelPoints GetPoints([In] IRobotNonlinearLinkSemiAxisType _axis);
        /// <summary>
        /// RobotNonlinearHingeModelPoints is the type implemented by
        /// RobotNonlinearHingeModelPointsClass, which reads and writes single 2D points by integer
        /// index.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(0x60020012)]
        public virtual extern void SetPoints([In] IRobotNonlinearLinkSemiAxisType _axis, [MarshalAs(UnmanagedType.Interface), In] RobotNonlinearHingeModelPoints _points);
        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(0x60020013)]
        [return: MarshalAs(UnmanagedType.Interface)]
        public virtual extern RobotNonlinearHingeModelAxisParams GetAxisParams([In] IRobotNonlinearLinkSemiAxisType _axis);
        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(0x60020014)]
        public virtual extern void SetAxisParams([In] IRobotNonlinearLinkSemiAxisType _axis, [In, MarshalAs(UnmanagedType.Interface)] RobotNonlinearHingeModelAxisParams _params);
    }
}
