/*
 * Lets managed code read and change a COM object's active codes and current databases, keyed by
 * IRobotCodeType or IRobotDatabaseType, and save them. Codes can be addressed by name through
 * GetActiveCode and SetActiveCode, or by number through GetActiveCodeNumber and
 * SetActiveCodeNumber. The class implements the event interface from ComSourceInterfaces, so
 * handlers can subscribe to preference events.
 */
namespace KernelOM {
    using System;
    using System.Runtime.CompilerServices;
    using System.Runtime.InteropServices;
    
    
    [Guid("B3DCA40F-DBD7-11D4-B89F-0050DA76755E")]
    [ClassInterface(ClassInterfaceType.None)]
    [ComSourceInterfaces("KernelOM._IRobotProjectPreferencesEvents\x0\x0")]
    [ComImport()]
    public class RobotProjectPreferencesClass : IRobotProjectPreferences, RobotProjectPreferences, _IRobotProjectPreferencesEvents_Event {
        
        [DispId(0x60020003)]
        [MethodImpl(MethodImplOptions.InternalCall)]
        [return: MarshalAs(UnmanagedType.BStr)]
        public virtual extern string GetActiveCode([In()] IRobotCodeType code_type);
        
        /// <summary>
        /// SetActiveCode returns an int, while SetActiveCodeNumber and SetCurrentDatabase return a
        /// bool, so callers checking results must handle the two forms separately.
        /// </summary>
        [DispId(0x60020004)]
        [MethodImpl(MethodImplOptions.InternalCall)]
        public virtual extern int SetActiveCode([In()] IRobotCodeType code_type, [In()] [MarshalAs(UnmanagedType.BStr)] string code_name);
        
        [DispId(0x6002000B)]
        [MethodImpl(MethodImplOptions.InternalCall)]
        public virtual extern void Save();
        
        [DispId(0x6002000C)]
        [MethodImpl(MethodImplOptions.InternalCall)]
        public virtual extern int GetActiveCodeNumber([In()] IRobotCodeType _code_type);
        
        [DispId(0x6002000D)]
        [MethodImpl(MethodImplOptions.InternalCall)]
        public virtual extern bool SetActiveCodeNumber([In()] IRobotCodeType _code_type, [In()] int _code_number);
        
        [DispId(0x6002000F)]
        [MethodImpl(MethodImplOptions.InternalCall)]
        public virtual extern bool SetCurrentDatabase([In()] IRobotDatabaseType _db_type, [In()] [MarshalAs(UnmanagedType.BStr)] string _db_name);
        
        /// <summary>
        /// The database name comes back as a BSTR converted to a managed string. It takes the same
        /// form as the name passed to SetCurrentDatabase.
        /// </summary>
        [DispId(0x60020010)]
        [MethodImpl(MethodImplOptions.InternalCall)]
        [return: MarshalAs(UnmanagedType.BStr)]
        public virtual extern string GetCurrentDatabase([In()] IRobotDatabaseType _db_type);
    }
}
