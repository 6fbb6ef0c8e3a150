/*
 * Gives managed code a COM component manager. GetLevelName turns a level index into a level name,
 * and that string is the form that Get and Create accept to pick a level.
 */
namespace KernelOM {
    using System;
    using System.Runtime.CompilerServices;
    using System.Runtime.InteropServices;
    
    
    [Guid("B3DCA38F-DBD7-11D4-B89F-0050DA76755E")]
    [ClassInterface(ClassInterfaceType.None)]
    [ComImport()]
    public class RobotProjectComponentMngrClass : IRobotProjectComponentMngr, RobotProjectComponentMngr {
        
        [DispId(2)]
        [MethodImpl(MethodImplOptions.InternalCall)]
        [return: MarshalAs(UnmanagedType.BStr)]
        public virtual extern string GetLevelName([In()] int level_idx);
        
        /// <summary>
        /// Returns the typed IRobotCollection interface rather than an IDispatch object, so no cast
        /// is needed before calling it.
        /// </summary>
        [DispId(3)]
        [MethodImpl(MethodImplOptions.InternalCall)]
        [return: MarshalAs(UnmanagedType.Interface)]
        public virtual extern IRobotCollection Get([In()] IRobotProjectComponentType cmpnt_type, [In()] [MarshalAs(UnmanagedType.BStr)] string level_name);
        
        /// <summary>
        /// lavel_name carries a level name as a BSTR, the same form Get takes in level_name;
        /// cmpnt_type and cmpnt_name pick what is created.
        /// </summary>
        [DispId(0x60020003)]
        [MethodImpl(MethodImplOptions.InternalCall)]
        [return: MarshalAs(UnmanagedType.Interface)]
        public virtual extern RobotProjectComponent Create([In()] IRobotProjectComponentType cmpnt_type, [In()] [MarshalAs(UnmanagedType.BStr)] string cmpnt_name, [In()] [MarshalAs(UnmanagedType.BStr)] string lavel_name);
    }
}
