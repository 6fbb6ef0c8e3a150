/*
 * Works with report templates on a COM object. Find maps a template name to an int, Get maps an
 * int index to a name, and Remove takes a name.
 */
namespace KernelOM {
    using System;
    using System.Runtime.CompilerServices;
    using System.Runtime.InteropServices;
    
    
    [Guid("B3DCA38B-DBD7-11D4-B89F-0050DA76755E")]
    [ClassInterface(ClassInterfaceType.None)]
    [ComImport()]
    public class RobotReportTemplateMngrClass : IRobotReportTemplateMngr, RobotReportTemplateMngr {
        
        [DispId(0x60020001)]
        [MethodImpl(MethodImplOptions.InternalCall)]
        [return: MarshalAs(UnmanagedType.BStr)]
        public virtual extern string Get([In()] int idx);
        
        /// <summary>
        /// Remove takes the template name, not the index that Get takes. A caller holding an index
        /// can read the name with Get first.
        /// </summary>
        [DispId(0x60020002)]
        [MethodImpl(MethodImplOptions.InternalCall)]
        public virtual extern void Remove([In()] [MarshalAs(UnmanagedType.BStr)] string tmpl_name);
        
        /// <summary>
        /// What Find returns for a name the COM object does not know is decided by the COM side.
        /// </summary>
        [DispId(0x60020003)]
        [MethodImpl(MethodImplOptions.InternalCall)]
        public virtual extern int Find([In()] [MarshalAs(UnmanagedType.BStr)] string tmpl_name);
    }
}
