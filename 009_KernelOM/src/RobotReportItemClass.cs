/*
 * Wraps a COM report item that can create a view and return its page template as a managed string.
 */
namespace KernelOM {
    using System;
    using System.Runtime.CompilerServices;
    using System.Runtime.InteropServices;
    
    
    [Guid("AAB4ED56-184A-4F3F-829B-F31D36D67B30")]
    [ClassInterface(ClassInterfaceType.None)]
    [ComImport()]
    public class RobotReportItemClass : IRobotReportItem, RobotReportItem {
        
        /// <summary>
        /// CreateView returns the view through IDispatch as a plain object. Callers must cast it to
        /// the interface they need before use.
        /// </summary>
        [DispId(0x60020008)]
        [MethodImpl(MethodImplOptions.InternalCall)]
        [return: MarshalAs(UnmanagedType.IDispatch)]
        public virtual extern object CreateView();
        
        [DispId(0x60020009)]
        [MethodImpl(MethodImplOptions.InternalCall)]
        [return: MarshalAs(UnmanagedType.BStr)]
        public virtual extern string GetPageTemplate();
    }
}
