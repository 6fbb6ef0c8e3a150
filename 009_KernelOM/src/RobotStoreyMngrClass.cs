/*
 * Wraps a COM manager that addresses storeys by integer index. Find maps a storey name to an int,
 * Get turns an index into a RobotStorey wrapper, and Delete or DeleteAll remove entries, so a
 * lookup by name is Find followed by Get. Four create methods return an int: Create and CreateEx
 * take a bottom level and a height, while Create2 and Create2Ex take only a top level.
 */
using System;
using System.Runtime.CompilerServices;
using System.Runtime.InteropServices;

namespace KernelOM
{
    [System.Runtime.InteropServices.ComImportAttribute()]
    [Guid("4808BA95-4E0C-4AED-AC35-5E2085DF5DD2")]
    [ClassInterface(ClassInterfaceType.None)]
    public class RobotStoreyMngrClass : IRobotStoreyMngr, RobotStoreyMngr
    {
                // Methods:
        [DispId(1610743811)]
        [MethodImpl(MethodImplOptions.InternalCall)]
        [return: MarshalAs(UnmanagedType.Interface)]
        public virtual extern RobotStorey Get([In] int _idx);
        [DispId(1610743812)]
        [MethodImpl(MethodImplOptions.InternalCall)]
        public virtual extern int Find([In, MarshalAs(UnmanagedType.BStr)] string _story_name);
        [DispId(1610743813)]
        [MethodImpl(MethodImplOptions.InternalCall)]
        
        public virtual extern void Delete([In] int _idx);
        [DispId(1610743814)]
        [MethodImpl(MethodImplOptions.InternalCall)]
        public virtual extern void DeleteAll();
        /// <summary>
        /// TypeLibFunc(64) sets TypeLibFuncFlags.FHidden, which hides this member in the type
        /// library but leaves it callable from .NET. The defaults are compiled into each caller, so
        /// CreateEx("S1", 0, 3) sends an empty string and -1 to the server.
        /// </summary>
        [DispId(1610743815)]
        [MethodImpl(MethodImplOptions.InternalCall)]
        [TypeLibFunc(64)]
        public virtual extern int CreateEx([In, MarshalAs(UnmanagedType.BStr)] string _name, [In] double _bottom_level, [In] double _height, [In, MarshalAs(UnmanagedType.BStr)] string _objects = "", [In] int _color = -1);
        [DispId(1610743816)]
        [MethodImpl(MethodImplOptions.InternalCall)]
        [TypeLibFunc(64)]
        
        public virtual extern int Create([In, MarshalAs(UnmanagedType.BStr)] string _name, [In] double _bottom_level, [In] double _height);
        [DispId(1610743821)]
        [MethodImpl(MethodImplOptions.InternalCall)]
        public virtual extern int Create2([In, MarshalAs(UnmanagedType.BStr)] string _name, [In] double _top_level);
        /// <summary>
        /// Create2Ex uses the same defaults as CreateEx but has no height parameter, and it is not
        /// marked hidden.
        /// </summary>
        [DispId(1610743822)]
        [MethodImpl(MethodImplOptions.InternalCall)]
        public virtual extern int Create2Ex([In, MarshalAs(UnmanagedType.BStr)] string _name, [In] double _top_level, [In, MarshalAs(UnmanagedType.BStr)] string _objects = "", [In] int _color = -1);
    }
}
