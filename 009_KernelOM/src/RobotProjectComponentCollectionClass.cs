/*
 * Wraps a COM collection whose Get returns one element by integer index.
 */
namespace KernelOM {
    using System;
    using System.Runtime.CompilerServices;
    using System.Runtime.InteropServices;
    
    
    [Guid("B3DCA38D-DBD7-11D4-B89F-0050DA76755E")]
    [ClassInterface(ClassInterfaceType.None)]
    [ComImport()]
    public class RobotProjectComponentCollectionClass : IRobotCollection, RobotProjectComponentCollection {
        
        /// <summary>
        /// The element comes back through IDispatch as a plain object, so callers must cast it. The
        /// COM side sets the valid index range.
        /// </summary>
        [DispId(2)]
        [MethodImpl(MethodImplOptions.InternalCall)]
        [return: MarshalAs(UnmanagedType.IDispatch)]
        public virtual extern object Get([In()] int idx);
    }
}
