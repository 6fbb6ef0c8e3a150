/*
 * Reads reaction results from a COM server, returning each as a RobotReactionData interface. The
 * methods form families. Per-node queries take a node number and a case. The Sum variants take
 * only a case. The Ex variants add a case_cmpnt argument defaulting to 1. The Dyn variants add a
 * mode_num, and the DynComb variants replace the mode number with an IRobotModeCombinationType.
 * Within a family the base, Local, DDC and DDCLocal forms take identical arguments, so only the
 * method name selects which result is fetched. Every call goes straight to the COM object, since
 * no fields are declared.
 */
namespace KernelOM {
    using System;
    using System.Runtime.CompilerServices;
    using System.Runtime.InteropServices;
    
    
    [Guid("B3DCA3C5-DBD7-11D4-B89F-0050DA76755E")]
    [ClassInterface(ClassInterfaceType.None)]
    [ComImport()]
    public class RobotReactionServerClass : IRobotReactionServer, RobotReactionServer {
        
        /// <summary>
        /// node_num and case_num are plain ints. Their numbering and valid ranges are defined by
        /// the COM server, and this stub does not check them.
        /// </summary>
        [DispId(0x60020000)]
        [MethodImpl(MethodImplOptions.InternalCall)]
        [return: MarshalAs(UnmanagedType.Interface)]
        public virtual extern RobotReactionData Value([In()] int node_num, [In()] int case_num);
        
        [DispId(0x60020001)]
        [MethodImpl(MethodImplOptions.InternalCall)]
        [return: MarshalAs(UnmanagedType.Interface)]
        public virtual extern RobotReactionData Local([In()] int node_num, [In()] int case_num);
        
        /// <summary>
        /// DDC takes the same node and case arguments as Value and Local. Only the DispId sent to
        /// COM differs.
        /// </summary>
        [DispId(0x60020002)]
        [MethodImpl(MethodImplOptions.InternalCall)]
        [return: MarshalAs(UnmanagedType.Interface)]
        public virtual extern RobotReactionData DDC([In()] int node_num, [In()] int case_num);
        
        [DispId(0x60020003)]
        [MethodImpl(MethodImplOptions.InternalCall)]
        [return: MarshalAs(UnmanagedType.Interface)]
        public virtual extern RobotReactionData DDCLocal([In()] int node_num, [In()] int case_num);
        
        /// <summary>
        /// Sum takes no node number and returns a single RobotReactionData for the whole case,
        /// rather than one per node.
        /// </summary>
        [DispId(0x60020004)]
        [MethodImpl(MethodImplOptions.InternalCall)]
        [return: MarshalAs(UnmanagedType.Interface)]
        public virtual extern RobotReactionData Sum([In()] int case_num);
        
        [DispId(0x60020005)]
        [MethodImpl(MethodImplOptions.InternalCall)]
        [return: MarshalAs(UnmanagedType.Interface)]
        public virtual extern RobotReactionData DDCSum([In()] int case_num);
        
        /// <summary>
        /// SumForce has the same signature as Sum and DDCSum. Choosing the wrong one of these names
        /// still compiles and runs but fetches a different result.
        /// </summary>
        [DispId(0x60020006)]
        [MethodImpl(MethodImplOptions.InternalCall)]
        [return: MarshalAs(UnmanagedType.Interface)]
        public virtual extern RobotReactionData SumForce([In()] int case_num);
        
        /// <summary>
        /// case_cmpnt is optional. A C# call ValueEx(5, 2) compiles as ValueEx(5, 2, 1), so the
        /// default 1 is fixed in the caller and passed to COM explicitly.
        /// </summary>
        [DispId(0x60020007)]
        [MethodImpl(MethodImplOptions.InternalCall)]
        [return: MarshalAs(UnmanagedType.Interface)]
        public virtual extern RobotReactionData ValueEx([In()] int node_num, [In()] int case_num, [In()] int case_cmpnt = 1);
        
        /// <summary>
        /// LocalEx names its case parameter _case rather than case_num, so callers using named
        /// arguments must write _case here.
        /// </summary>
        [DispId(0x60020008)]
        [MethodImpl(MethodImplOptions.InternalCall)]
        [return: MarshalAs(UnmanagedType.Interface)]
        public virtual extern RobotReactionData LocalEx([In()] int node_num, [In()] int _case, [In()] int case_cmpnt = 1);
        
        [DispId(0x60020009)]
        [MethodImpl(MethodImplOptions.InternalCall)]
        [return: MarshalAs(UnmanagedType.Interface)]
        public virtual extern RobotReactionData DDCEx([In()] int node_num, [In()] int _case, [In()] int case_cmpnt = 1);
        
        [DispId(0x6002000A)]
        [MethodImpl(MethodImplOptions.InternalCall)]
        [return: MarshalAs(UnmanagedType.Interface)]
        public virtual extern RobotReactionData DDCLocalEx([In()] int node_num, [In()] int _case, [In()] int case_cmpnt = 1);
        
        /// <summary>
        /// SumEx and the other Sum-style Ex methods drop node_num. Their two arguments are the case
        /// and case_cmpnt, with case_cmpnt again defaulting to 1.
        /// </summary>
        [DispId(0x6002000B)]
        [MethodImpl(MethodImplOptions.InternalCall)]
        [return: MarshalAs(UnmanagedType.Interface)]
        public virtual extern RobotReactionData SumEx([In()] int _case, [In()] int case_cmpnt = 1);
        
        [DispId(0x6002000C)]
        [MethodImpl(MethodImplOptions.InternalCall)]
        [return: MarshalAs(UnmanagedType.Interface)]
        public virtual extern RobotReactionData DDCSumEx([In()] int _case, [In()] int case_cmpnt = 1);
        
        [DispId(0x6002000D)]
        [MethodImpl(MethodImplOptions.InternalCall)]
        [return: MarshalAs(UnmanagedType.Interface)]
        public virtual extern RobotReactionData SumForceEx([In()] int _case, [In()] int case_cmpnt = 1);
        
        /// <summary>
        /// mode_num is required in every Dyn method and has no default, unlike case_cmpnt in the Ex
        /// methods.
        /// </summary>
        [DispId(0x6002000E)]
        [MethodImpl(MethodImplOptions.InternalCall)]
        [return: MarshalAs(UnmanagedType.Interface)]
        public virtual extern RobotReactionData DynValue([In()] int node_num, [In()] int _case, [In()] int mode_num);
        
        [DispId(0x6002000F)]
        [MethodImpl(MethodImplOptions.InternalCall)]
        [return: MarshalAs(UnmanagedType.Interface)]
        public virtual extern RobotReactionData DynLocal([In()] int node_num, [In()] int _case, [In()] int mode_num);
        
        [DispId(0x60020010)]
        [MethodImpl(MethodImplOptions.InternalCall)]
        [return: MarshalAs(UnmanagedType.Interface)]
        public virtual extern RobotReactionData DynDDC([In()] int node_num, [In()] int _case, [In()] int mode_num);
        
        [DispId(0x60020011)]
        [MethodImpl(MethodImplOptions.InternalCall)]
        [return: MarshalAs(UnmanagedType.Interface)]
        public virtual extern RobotReactionData DynDDCLocal([In()] int node_num, [In()] int _case, [In()] int mode_num);
        
        /// <summary>
        /// DynSum, DynDDCSum and DynSumForce take a case and a mode without a node, matching Sum,
        /// DDCSum and SumForce.
        /// </summary>
        [DispId(0x60020012)]
        [MethodImpl(MethodImplOptions.InternalCall)]
        [return: MarshalAs(UnmanagedType.Interface)]
        public virtual extern RobotReactionData DynSum([In()] int _case, [In()] int mode_num);
        
        [DispId(0x60020013)]
        [MethodImpl(MethodImplOptions.InternalCall)]
        [return: MarshalAs(UnmanagedType.Interface)]
        public virtual extern RobotReactionData DynDDCSum([In()] int _case, [In()] int mode_num);
        
        [DispId(0x60020014)]
        [MethodImpl(MethodImplOptions.InternalCall)]
        [return: MarshalAs(UnmanagedType.Interface)]
        public virtual extern RobotReactionData DynSumForce([In()] int _case, [In()] int mode_num);
        
        /// <summary>
        /// The DynComb methods take an IRobotModeCombinationType in place of mode_num. It is the
        /// same combination parameter that CombValue on the pseudostatic force server takes.
        /// </summary>
        [DispId(0x60020015)]
        [MethodImpl(MethodImplOptions.InternalCall)]
        [return: MarshalAs(UnmanagedType.Interface)]
        public virtual extern RobotReactionData DynCombValue([In()] int node_num, [In()] int _case, [In()] IRobotModeCombinationType mode_cmb);
        
        [DispId(0x60020016)]
        [MethodImpl(MethodImplOptions.InternalCall)]
        [return: MarshalAs(UnmanagedType.Interface)]
        public virtual extern RobotReactionData DynCombLocal([In()] int node_num, [In()] int _case, [In()] IRobotModeCombinationType mode_cmb);
        
        [DispId(0x60020017)]
        [MethodImpl(MethodImplOptions.InternalCall)]
        [return: MarshalAs(UnmanagedType.Interface)]
        public virtual extern RobotReactionData DynCombDDC([In()] int node_num, [In()] int _case, [In()] IRobotModeCombinationType mode_cmb);
        
        [DispId(0x60020018)]
        [MethodImpl(MethodImplOptions.InternalCall)]
        [return: MarshalAs(UnmanagedType.Interface)]
        public virtual extern RobotReactionData DynCombDDCLocal([In()] int node_num, [In()] int _case, [In()] IRobotModeCombinationType mode_cmb);
        
        /// <summary>
        /// Like the Dyn sums, DynCombSum, DynCombDDCSum and DynCombSumForce omit the node and take
        /// only the case and the mode combination.
        /// </summary>
        [DispId(0x60020019)]
        [MethodImpl(MethodImplOptions.InternalCall)]
        [return: MarshalAs(UnmanagedType.Interface)]
        public virtual extern RobotReactionData DynCombSum([In()] int _case, [In()] IRobotModeCombinationType mode_cmb);
        
        [DispId(0x6002001A)]
        [MethodImpl(MethodImplOptions.InternalCall)]
        [return: MarshalAs(UnmanagedType.Interface)]
        public virtual extern RobotReactionData DynCombDDCSum([In()] int _case, [In()] IRobotModeCombinationType mode_cmb);
        
        [DispId(0x6002001B)]
        [MethodImpl(MethodImplOptions.InternalCall)]
        [return: MarshalAs(UnmanagedType.Interface)]
        public virtual extern RobotReactionData DynCombSumForce([In()] int _case, [In()] IRobotModeCombinationType mode_cmb);
    }
}
