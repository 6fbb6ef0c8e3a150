/*
 * Wraps a COM collection of (x, y) double pairs. Add appends a pair, Set and Get replace or read a
 * pair at an integer position, and Remove deletes one. Clear empties the list, and the whole list
 * can be saved to or loaded from a file path. Positions are not range-checked on the managed side.
 */
using System;
using System.Runtime.CompilerServices;
using System.Runtime.InteropServices;

namespace KernelOM
{
    [System.Runtime.InteropServices.ComImportAttribute()]
    [Guid("B3DCA433-DBD7-11D4-B89F-0050DA76755E")]
    [ClassInterface(ClassInterfaceType.None)]
    
    public class RobotSpectralAnalysisPointsCollectionClass : IRobotSpectralAnalysisPointsCollection, RobotSpectralAnalysisPointsCollection
    {
                // Methods:
        [DispId(1610743809)]
        [MethodImpl(MethodImplOptions.InternalCall)]
        public virtual extern void Add([In] double _x, [In] double _y);
        [DispId(1610743810)]
        [MethodImpl(MethodImplOptions.InternalCall)]
        
        public virtual extern void Set([In] int _pos, [In] double _x, [In] double _y);
        /// <summary>
        /// Both coordinates come back through out parameters rather than a return value, for
        /// example Get(0, out var x, out var y).
        /// </summary>
        [DispId(1610743811)]
        [MethodImpl(MethodImplOptions.InternalCall)]
        public virtual extern void Get([In] int _pos, out double _x, out double _y);
        [DispId(1610743812)]
        [MethodImpl(MethodImplOptions.InternalCall)]
        public virtual extern void Remove([In] int _pos);
        /// <summary>
        /// The file path is passed as a BSTR, and the COM server handles the file format; a failing
        /// HRESULT from the server surfaces in .NET as a COMException.
        /// </summary>
        [DispId(1610743813)]
        [MethodImpl(MethodImplOptions.InternalCall)]
        public virtual extern void LoadFromFile([In, MarshalAs(UnmanagedType.BStr)] string _file_path);
        [DispId(1610743814)]
        [MethodImpl(MethodImplOptions.InternalCall)]
        public virtual extern void SaveToFile([In, MarshalAs(UnmanagedType.BStr)] string _file_path);
        [DispId(1610743815)]
        [MethodImpl(MethodImplOptions.InternalCall)]
        public virtual extern void Clear();
    }
}
