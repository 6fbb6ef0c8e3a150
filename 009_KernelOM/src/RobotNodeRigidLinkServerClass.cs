/*
 * Declares a COM class with no managed code: each extern method is forwarded by the runtime to the
 * native object created from the class GUID. The class implements both RobotNodeRigidLinkServer
 * and IRobotNodeRigidLinkServer. Arguments and results are integer numbers or indexes, and strings
 * cross as BSTRs.
 */
namespace KernelOM
{
    using System;
    using System.Runtime.CompilerServices;
    using System.Runtime.InteropServices;

    /// <summary>
    /// ComImport with this Guid makes `new` create the native object under that class id.
    /// ClassInterfaceType.None generates no class interface, so callers go through the implemented
    /// interfaces.
    /// </summary>
    [ComImport, Guid("B3DCA3F2-DBD7-11D4-B89F-0050DA76755E"), ClassInterface(ClassInterfaceType.None)]
    public class RobotNodeRigidLinkServerClass : RobotNodeRigidLinkServer, IRobotNodeRigidLinkServer
    {
        /// <summary>
        /// Both strings are marshalled as BSTRs, so the slaves arrive as one string rather than an
        /// array of numbers, and the result comes back as a bool.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(0x60020001)]
        public virtual extern bool Set([In] int _master, [In, MarshalAs(UnmanagedType.BStr)] string _slaves, [In, MarshalAs(UnmanagedType.BStr)] string _label_name);
        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(0x60020002)]
        public virtual extern void RemoveSlave([In] int _slave);
        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(0x60020003)]
        public virtual extern int FindMaster([In] int _master);
        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(0x60020004)]
        [return: MarshalAs(UnmanagedType.Interface)]
        public virtual extern RobotNodeRigidLinkDef Get([In] int _def_idx);
        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(0x60020005)]
        public virtual extern void Remove([In] int _def_idx);
        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(0x60020006)]
        [return: MarshalAs(UnmanagedType.Interface)]
        public virtual extern IRobotLabel GetLabel([In] int _def_idx);
        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(0x60020007)]
        public virtual extern int FindSlave([In] int _slave_node);
        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(0x60020008)]
        public virtual extern int Find([In] int _node_num);
        /// <summary>
        /// When a C# caller omits _start_def_idx it is 1. That default is compiled into each call
        /// site, so changing it here affects only callers that are rebuilt.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(0x60020009)]
        public virtual extern int FindLabel([In, MarshalAs(UnmanagedType.BStr)] string _label_name, [In] int _start_def_idx = 1);
    }
}
