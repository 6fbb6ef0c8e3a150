/*
 * Declares a runtime-callable wrapper for a COM coclass. Creating RobotSelectionClass with new
 * makes the runtime instantiate the COM object registered under the Guid, and every extern method
 * is forwarded through COM to that object, so no selection logic runs in managed code. The
 * selection can be loaded from or written to a text form, combined with other RobotSelection
 * objects, or edited one integer object number at a time. How these combinations behave is decided
 * entirely by the COM server.
 */
using System;
using System.Runtime.CompilerServices;
using System.Runtime.InteropServices;

namespace KernelOM
{
    /// <summary>
    /// ClassInterfaceType.None means no class interface is generated, so COM clients reach this
    /// object only through IRobotSelection and RobotSelection.
    /// </summary>
    [System.Runtime.InteropServices.ComImportAttribute()]
    [Guid("B3DCA408-DBD7-11D4-B89F-0050DA76755E")]
    [ClassInterface(ClassInterfaceType.None)]
    public class RobotSelectionClass : IRobotSelection, RobotSelection
    {
                // Methods:
        [DispId(1610743809)]
        [MethodImpl(MethodImplOptions.InternalCall)]
        public virtual extern void FromText([In, MarshalAs(UnmanagedType.BStr)] string sel_text);
        /// <summary>
        /// The marshaler turns the BSTR the server returns into a managed string.
        /// </summary>
        [DispId(1610743810)]
        [MethodImpl(MethodImplOptions.InternalCall)]
        [return: MarshalAs(UnmanagedType.BStr)]
        
        public virtual extern string ToText();
        [DispId(1610743811)]
        [MethodImpl(MethodImplOptions.InternalCall)]
        
        public virtual extern void Clear();
        /// <summary>
        /// Add, Exclude and And receive another selection as a COM interface pointer, so any
        /// RobotSelection implementation reachable through COM can be passed in.
        /// </summary>
        [DispId(1610743812)]
        [MethodImpl(MethodImplOptions.InternalCall)]
        public virtual extern void Add([In, MarshalAs(UnmanagedType.Interface)] RobotSelection sel);
        [DispId(1610743813)]
        [MethodImpl(MethodImplOptions.InternalCall)]
        
        public virtual extern void Exclude([In, MarshalAs(UnmanagedType.Interface)] RobotSelection sel);
        [DispId(1610743814)]
        [MethodImpl(MethodImplOptions.InternalCall)]
        public virtual extern void And([In, MarshalAs(UnmanagedType.Interface)] RobotSelection sel);
        [DispId(1610743816)]
        [MethodImpl(MethodImplOptions.InternalCall)]
        public virtual extern void AddOne([In] int _obj_num);
        [DispId(1610743817)]
        [MethodImpl(MethodImplOptions.InternalCall)]
        
        public virtual extern void ExcludeOne([In] int _obj_num);
        [DispId(1610743818)]
        [MethodImpl(MethodImplOptions.InternalCall)]
        public virtual extern bool Contains([In] int _obj_num);
        /// <summary>
        /// Get takes a position, while AddOne, ExcludeOne and Contains take an object number; no
        /// range check happens on the managed side before the call is forwarded.
        /// </summary>
        [DispId(1610743819)]
        [MethodImpl(MethodImplOptions.InternalCall)]
        public virtual extern int Get([In] int _idx);
        [DispId(1610743820)]
        [MethodImpl(MethodImplOptions.InternalCall)]
        public virtual extern void AddText([In, MarshalAs(UnmanagedType.BStr)] string _sel_text);
        [DispId(1610743821)]
        [MethodImpl(MethodImplOptions.InternalCall)]
        public virtual extern void ExcludeText([In, MarshalAs(UnmanagedType.BStr)] string _sel_text);
        [DispId(1610743822)]
        [MethodImpl(MethodImplOptions.InternalCall)]
        public virtual extern void AndText([In, MarshalAs(UnmanagedType.BStr)] string _sel_text);
    }
}
