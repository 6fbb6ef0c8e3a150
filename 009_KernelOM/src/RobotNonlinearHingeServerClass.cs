/*
 * Wraps a native hinge server whose members take a bar number. Count, Get and Remove default that
 * number to 0 when it is omitted. Set requires it, along with a label string, a double offset and
 * a bool relative flag, and returns an int.
 */
namespace KernelOM
{
    using System;
    using System.Runtime.CompilerServices;
    using System.Runtime.InteropServices;

    [ComImport, ClassInterface(ClassInterfaceType.None), Guid("8DC517CD-547D-4D96-A538-98362B3172A8")]
    public class RobotNonlinearHingeServerClass : RobotNonlinearHingeServer, IRobotNonlinearHingeServer
    {
        /// <summary>
        /// The 0 default is compiled into each calling assembly, so editing it here changes nothing
        /// until those callers are rebuilt.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(0x60020000)]
        public virtual extern int Count([In] int _bar_number = 0);
        [MethodImpl(MethodImplOptions.InternalCall)]
        [return: MarshalAs(UnmanagedType.Interface)]
        [DispId(0x60020001)]
        public virtual extern RobotNonlinearHingeDef Get([In] int _hinge_idx, [In] int _bar_number = 0);
        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(0x60020002)]
        public virtual extern int Set([In] int _bar_number, [In, MarshalAs(UnmanagedType.BStr)] string _label, [In] double _offset, [In] bool _relative);
        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(0x60020003)]
        public virtual extern void Remove([In] int _hinge_idx, [In] int _bar_number = 0);
    }
}
