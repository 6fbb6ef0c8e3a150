/*
 * Exposes a COM project object to managed code. Each method is an extern stub: the runtime
 * forwards the call to the COM object behind this class's GUID, using the dispatch identifier in
 * the method's DispId attribute. The class also implements the event interface named in
 * ComSourceInterfaces, so managed handlers can subscribe to the object's project events. No fields
 * are declared, so any project state lives in the COM object.
 */
namespace KernelOM {
    using System;
    using System.Runtime.CompilerServices;
    using System.Runtime.InteropServices;
    
    
    /// <summary>
    /// The string lists source interface names separated by null characters and ended by a double
    /// null. The single name here is the source interface behind the _IRobotProjectEvents_Event
    /// interface in the base list.
    /// </summary>
    [ComSourceInterfaces("KernelOM._IRobotProjectEvents\x0\x0")]
    [Guid("B3DCA391-DBD7-11D4-B89F-0050DA76755E")]
    [ClassInterface(ClassInterfaceType.None)]
    [ComImport()]
    public class RobotProjectClass : IRobotProject, RobotProject, _IRobotProjectEvents_Event {
        
        /// <summary>
        /// The [In] attribute on this and every other parameter in the file marshals it toward the
        /// COM object only, with nothing copied back.
        /// </summary>
        [DispId(0x60020000)]
        [MethodImpl(MethodImplOptions.InternalCall)]
        public virtual extern void New([In()] IRobotProjectType pt);
        
        /// <summary>
        /// file_name crosses as a BSTR, so the managed string is converted on each call.
        /// </summary>
        [DispId(0x60020001)]
        [MethodImpl(MethodImplOptions.InternalCall)]
        public virtual extern void Open([In()] [MarshalAs(UnmanagedType.BStr)] string file_name);
        
        [DispId(0x60020002)]
        [MethodImpl(MethodImplOptions.InternalCall)]
        public virtual extern void Save();
        
        [DispId(0x60020003)]
        [MethodImpl(MethodImplOptions.InternalCall)]
        public virtual extern void SaveAs([In()] [MarshalAs(UnmanagedType.BStr)] string file_name);
        
        [DispId(0x60020004)]
        [MethodImpl(MethodImplOptions.InternalCall)]
        public virtual extern void Close();
        
        [DispId(0x6002000D)]
        [MethodImpl(MethodImplOptions.InternalCall)]
        public virtual extern int ReadExtFileParams([In()] [MarshalAs(UnmanagedType.BStr)] string file_path, [In()] IRobotExternalFileFormat file_format);
        
        [DispId(0x6002000E)]
        [MethodImpl(MethodImplOptions.InternalCall)]
        public virtual extern int OpenExtFile([In()] [MarshalAs(UnmanagedType.BStr)] string file_path, [In()] IRobotExternalFileFormat format, [In()] int ignore_warnings);
        
        [DispId(0x6002000F)]
        [MethodImpl(MethodImplOptions.InternalCall)]
        public virtual extern void SaveAsExtFile([In()] [MarshalAs(UnmanagedType.BStr)] string file_path, [In()] IRobotExternalFileFormat format);
        
        [DispId(0x60020017)]
        [MethodImpl(MethodImplOptions.InternalCall)]
        public virtual extern void NewFromTemplate([In()] [MarshalAs(UnmanagedType.BStr)] string tmpl_file);
        
        [DispId(0x60020018)]
        [MethodImpl(MethodImplOptions.InternalCall)]
        public virtual extern bool InsertExtFile([In()] [MarshalAs(UnmanagedType.BStr)] string _file_path, [In()] IRobotExternalFileFormat _file_format, [In()] bool _ignore_warnings, [In()] bool _only_geometry);
        
        /// <summary>
        /// The format comes first and the path second, the reverse of SaveAsExtFile. Because the
        /// two types differ, swapping them fails to compile rather than misbehaving at run time.
        /// </summary>
        [DispId(0x6002001A)]
        [MethodImpl(MethodImplOptions.InternalCall)]
        public virtual extern bool SaveToFormat([In()] IRobotProjectSaveFormat _file_format, [In()] [MarshalAs(UnmanagedType.BStr)] string _file_path);
    }
}
