/*
 * Wraps a native set of hinge models reached by name or by integer index. Create takes a name and
 * returns a RobotNonlinearHingeModel, the type implemented by RobotNonlinearHingeModelClass. Get
 * and Delete take an int index.
 */
namespace KernelOM
{
    using System;
    using System.Runtime.CompilerServices;
    using System.Runtime.InteropServices;

    [ComImport, ClassInterface(ClassInterfaceType.None), Guid("D3F33AB8-7BFD-413B-9F32-061A002B192B")]
    public class RobotNonlinearHingeModelServerClass : RobotNonlinearHingeModelServer, IRobotNonlinearHingeModelServer
    {
        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(0x60020001)]
        [return: MarshalAs(UnmanagedType.Interface)]
        public virtual extern RobotNonlinearHingeModel Get([In] int _idx);
        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(0x60020002)]
        [return: MarshalAs(UnmanagedType.Interface)]
        public virtual extern RobotNonlinearHingeModel Create([In, MarshalAs(UnmanagedType.BStr)] string _name);
        /// <summary>
        /// The name crosses as a BSTR and the answer comes back as a plain int.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(0x60020003)]
        public virtual extern int Find([In, MarshalAs(UnmanagedType.BStr)] string _name);
        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(0x60020004)]
        public virtual extern void Delete([In] int _idx);
    }
}
