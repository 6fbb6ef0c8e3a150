/*
 * Wraps a COM spectrum object with file persistence and two ways of building content. Average
 * combines two other spectra using a damping value. AddFromTimeHistory takes a points collection
 * together with a time window, a point count and a damping value. All arguments are plain values
 * or interface pointers, and every computation runs in the server.
 */
using System;
using System.Runtime.CompilerServices;
using System.Runtime.InteropServices;

namespace KernelOM
{
    [System.Runtime.InteropServices.ComImportAttribute()]
    [Guid("B3DCA401-DBD7-11D4-B89F-0050DA76755E")]
    [ClassInterface(ClassInterfaceType.None)]
    
    public class RobotSpectralAnalysisSpectrumClass : IRobotSpectralAnalysisSpectrum, RobotSpectralAnalysisSpectrum
    {
                // Methods:
        [DispId(1610743822)]
        [MethodImpl(MethodImplOptions.InternalCall)]
        public virtual extern void SaveToFile([In, MarshalAs(UnmanagedType.BStr)] string _file_path);
        /// <summary>
        /// Loading needs a spectrum name in addition to the path, while SaveToFile takes only the
        /// path.
        /// </summary>
        [DispId(1610743823)]
        [MethodImpl(MethodImplOptions.InternalCall)]
        public virtual extern void LoadFromFile([In, MarshalAs(UnmanagedType.BStr)] string _file_path, [In, MarshalAs(UnmanagedType.BStr)] string _spectrum_name);
        [DispId(1610743824)]
        [MethodImpl(MethodImplOptions.InternalCall)]
        public virtual extern void Average([In, MarshalAs(UnmanagedType.Interface)] RobotSpectralAnalysisSpectrum _spectrum_1, [In, MarshalAs(UnmanagedType.Interface)] RobotSpectralAnalysisSpectrum _spectrum_2, [In] double _damping);
        /// <summary>
        /// The time history is a RobotSpectralAnalysisPointsCollection, so it can first be filled
        /// with that class's Add calls; the bounds are doubles and the point count is an int.
        /// </summary>
        [DispId(1610743825)]
        [MethodImpl(MethodImplOptions.InternalCall)]
        public virtual extern void AddFromTimeHistory([In, MarshalAs(UnmanagedType.Interface)] RobotSpectralAnalysisPointsCollection _time_history, [In] double _t_min, [In] double _t_max, [In] int _points_count, [In] double _damping);
    }
}
