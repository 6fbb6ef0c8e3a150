/*
 * Wraps a COM report element that can load its content from a file, restore its defaults, and save
 * to a file in a chosen IRobotOutputFileFormat.
 */
namespace KernelOM {
    using System;
    using System.Runtime.CompilerServices;
    using System.Runtime.InteropServices;
    
    
    [Guid("414D2EE0-ED21-11D4-B8AF-0050DA76755E")]
    [ClassInterface(ClassInterfaceType.None)]
    [ComImport()]
    public class RobotReportStdElementRtfClass : IRobotReportStdElementRtf, RobotReportStdElementRtf {
        
        /// <summary>
        /// Returns a bool from the COM object. The path crosses as a BSTR.
        /// </summary>
        [DispId(0x60020002)]
        [MethodImpl(MethodImplOptions.InternalCall)]
        public virtual extern bool LoadFromFile([In()] [MarshalAs(UnmanagedType.BStr)] string _file_path);
        
        [DispId(0x60020003)]
        [MethodImpl(MethodImplOptions.InternalCall)]
        public virtual extern void RestoreDefaults();
        
        /// <summary>
        /// Takes the path first and the format second, and, like LoadFromFile, returns a bool.
        /// </summary>
        [DispId(0x60020006)]
        [MethodImpl(MethodImplOptions.InternalCall)]
        public virtual extern bool SaveToFile([In()] [MarshalAs(UnmanagedType.BStr)] string _fpath, [In()] IRobotOutputFileFormat _format);
    }
}
