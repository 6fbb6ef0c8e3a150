/*
 * Wraps a COM collection for managed code. Its only declared member, Get, returns the item at a
 * 32-bit index as an IDispatch object, so callers cast the result to the interface they expect.
 */
using System;
using System.Runtime.InteropServices;
using System.Runtime.CompilerServices;

namespace KernelOM
{
    [ComImport(), Guid("B3DCA3E7-DBD7-11D4-B89F-0050DA76755E"), ClassInterface(ClassInterfaceType.None)]
    public class RobotCodeCmbActiveCaseCollectionClass : IRobotCollection, RobotCodeCmbActiveCaseCollection 
    {
        [MethodImpl(MethodImplOptions.InternalCall), DispId(2)]
        [return: MarshalAs(UnmanagedType.IDispatch)]
        public virtual extern object Get([In][MarshalAs(UnmanagedType.I4)]int idx);
    }
}
