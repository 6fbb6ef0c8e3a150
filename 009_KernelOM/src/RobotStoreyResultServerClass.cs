/*
 * Wraps a COM result server with three queries. Each takes a storey integer and a case integer and
 * returns an interface wrapper over the server's values, displacements or reduced forces for that
 * pair. No fields are kept on the managed side, so every call goes to the server.
 */
using System;
using System.Runtime.CompilerServices;
using System.Runtime.InteropServices;

namespace KernelOM
{
    [System.Runtime.InteropServices.ComImportAttribute()]
    [Guid("50F71C1C-DFD3-40F9-B4CB-79929C493403")]
    [ClassInterface(ClassInterfaceType.None)]
    public class RobotStoreyResultServerClass : IRobotStoreyResultServer, RobotStoreyResultServer
    {
                // Methods:
        [DispId(1610743808)]
        [MethodImpl(MethodImplOptions.InternalCall)]
        [return: MarshalAs(UnmanagedType.Interface)]
        
        public virtual extern RobotStoreyValues Values([In] int _storey, [In] int _case);
        [DispId(1610743809)]
        [MethodImpl(MethodImplOptions.InternalCall)]
        [return: MarshalAs(UnmanagedType.Interface)]
        
        public virtual extern RobotStoreyDisplacements Displacements([In] int _storey, [In] int _case);
        [DispId(1610743810)]
        [MethodImpl(MethodImplOptions.InternalCall)]
        [return: MarshalAs(UnmanagedType.Interface)]
        public virtual extern RobotStoreyReducedForces ReducedForces([In] int _storey, [In] int _case);
    }
}
