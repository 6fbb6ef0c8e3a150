/*
 * Fetches force results from a COM server as RobotForcesData for a node and case. Value selects a
 * single mode by number, and CombValue selects a combination of modes through
 * IRobotModeCombinationType.
 */
namespace KernelOM {
    using System;
    using System.Runtime.CompilerServices;
    using System.Runtime.InteropServices;
    
    
    [Guid("B3DCA3DB-DBD7-11D4-B89F-0050DA76755E")]
    [ClassInterface(ClassInterfaceType.None)]
    [ComImport()]
    public class RobotPseudostaticForceServerClass : IRobotPseudostaticForceServer, RobotPseudostaticForceServer {
        
        [DispId(0x60020000)]
        [MethodImpl(MethodImplOptions.InternalCall)]
        [return: MarshalAs(UnmanagedType.Interface)]
        public virtual extern RobotForcesData Value([In()] int node_num, [In()] int case_num, [In()] int mode_num);
        
        /// <summary>
        /// Both methods return the typed RobotForcesData interface, marshaled as an interface
        /// pointer, so callers need no cast.
        /// </summary>
        [DispId(0x60020001)]
        [MethodImpl(MethodImplOptions.InternalCall)]
        [return: MarshalAs(UnmanagedType.Interface)]
        public virtual extern RobotForcesData CombValue([In()] int node_num, [In()] int case_num, [In()] IRobotModeCombinationType mode_cmb);
    }
}
