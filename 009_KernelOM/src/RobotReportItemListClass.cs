/*
 * Gives indexed access to a COM list of report items.
 */
namespace KernelOM {
    using System;
    using System.Runtime.CompilerServices;
    using System.Runtime.InteropServices;
    
    
    [Guid("0C466BE8-9E0B-420E-82CE-83EE0DD52779")]
    [ClassInterface(ClassInterfaceType.None)]
    [ComImport()]
    public class RobotReportItemListClass : IRobotReportItemList, RobotReportItemList {
        
        /// <summary>
        /// Returns the typed RobotReportItem interface, so no cast is needed. The valid range of
        /// _idx is set by the COM list.
        /// </summary>
        [DispId(0x60020001)]
        [MethodImpl(MethodImplOptions.InternalCall)]
        [return: MarshalAs(UnmanagedType.Interface)]
        public virtual extern RobotReportItem Get([In()] int _idx);
    }
}
