/*
 * Wraps a COM object that answers coefficient queries keyed by a case number and a mode number.
 * SpectrCoef returns a single double, while PartCoef and ModeCoef return IRobotDisplacementData
 * interfaces wrapped for .NET.
 */
using System;
using System.Runtime.CompilerServices;
using System.Runtime.InteropServices;

namespace KernelOM
{
    [System.Runtime.InteropServices.ComImportAttribute()]
    [Guid("B3DCA3D7-DBD7-11D4-B89F-0050DA76755E")]
    [ClassInterface(ClassInterfaceType.None)]
    public class RobotSpectralCoefficientsClass : IRobotSpectralCoefficients, RobotSpectralCoefficients
    {
                // Methods:
        [DispId(1610743808)]
        [MethodImpl(MethodImplOptions.InternalCall)]
        public virtual extern double SpectrCoef([In] int case_num, [In] int mode_num);
        [DispId(1610743809)]
        [MethodImpl(MethodImplOptions.InternalCall)]
        [return: MarshalAs(UnmanagedType.Interface)]
        public virtual extern IRobotDisplacementData PartCoef([In] int case_num, [In] int mode_num);
        [DispId(1610743810)]
        [MethodImpl(MethodImplOptions.InternalCall)]
        [return: MarshalAs(UnmanagedType.Interface)]
        public virtual extern IRobotDisplacementData ModeCoef([In] int case_num, [In] int mode_num);
    }
}
