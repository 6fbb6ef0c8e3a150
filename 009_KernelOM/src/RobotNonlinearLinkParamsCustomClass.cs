/*
 * Wraps a native list of custom segments addressed by integer index. Get reads at an index, Set
 * writes at an index and Remove deletes by index.
 */
namespace KernelOM
{
    using System;
    using System.Runtime.CompilerServices;
    using System.Runtime.InteropServices;

    [ComImport, ClassInterface(ClassInterfaceType.None), Guid("31012318-6A8C-42E0-8140-2BF435A18ACC")]
    public class RobotNonlinearLinkParamsCustomClass : RobotNonlinearLinkParamsCustom, IRobotNonlinearLinkParamsCustom
    {
        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(0x60030001)]
        [return: MarshalAs(UnmanagedType.Interface)]
        public virtual extern RobotNonlinearLinkParamsCustomSegment Get([In] int _idx);
        /// <summary>
        /// New takes no index, so the RobotNonlinearLinkParamsCustomSegment it returns is not yet
        /// placed. It can be filled and then passed to Set with an index.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(0x60030002)]
        [return: MarshalAs(UnmanagedType.Interface)]
        public virtual extern RobotNonlinearLinkParamsCustomSegment New();
        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(0x60030003)]
        public virtual extern void Set([In] int _idx, [MarshalAs(UnmanagedType.Interface), In] RobotNonlinearLinkParamsCustomSegment _seg);
        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(0x60030004)]
        public virtual extern void Remove([In] int _idx);
    }
}
