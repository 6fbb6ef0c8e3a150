/*
 * Wraps a COM class for managed code. ComImport with the Guid binds this class to a registered COM
 * class, and ClassInterfaceType.None stops the runtime from generating a class interface of its
 * own. Each extern method is forwarded to the COM object, and its arguments are marshaled as the
 * attributes state. Most members come in get/set pairs keyed by a 32-bit index, so a value written
 * through one half of a pair is read through the other half with the same index.
 */
using System;
using System.Runtime.InteropServices;
using System.Runtime.CompilerServices;

namespace KernelOM
{
    [ComImport(), Guid("B3DCA3DF-DBD7-11D4-B89F-0050DA76755E"), ClassInterface(ClassInterfaceType.None)]
    public class RobotCodeCmbActionServerClass : IRobotCodeCmbActionServer, RobotCodeCmbActionServer 
    {
        /// <summary>
        /// The coefficient is selected by both the index and a coefficient type object, which is
        /// passed as a COM interface pointer. The value crosses as an R8, a 64-bit double, so it
        /// keeps its full precision.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall), DispId(1610743809)]
        public virtual extern void SetCoeff([In][MarshalAs(UnmanagedType.I4)]int idx, [In][MarshalAs(UnmanagedType.Interface)]IRobotCodeCmbActionCoeffType coeff_type, [In][MarshalAs(UnmanagedType.R8)]double coeff_val);
        [MethodImpl(MethodImplOptions.InternalCall), DispId(1610743810)]
        public virtual extern double GetCoeff([In][MarshalAs(UnmanagedType.I4)]int idx, [In][MarshalAs(UnmanagedType.Interface)]IRobotCodeCmbActionCoeffType coeff_type);
        /// <summary>
        /// The name is sent as a BSTR. The method returns a 32-bit integer produced by the COM
        /// object.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall), DispId(1610743811)]
        public virtual extern int New([In][MarshalAs(UnmanagedType.Interface)]IRobotCaseNature case_nature, [In][MarshalAs(UnmanagedType.BStr)]string _name);
        [MethodImpl(MethodImplOptions.InternalCall), DispId(1610743812)]
        public virtual extern void Remove([In][MarshalAs(UnmanagedType.I4)]int idx);
        [MethodImpl(MethodImplOptions.InternalCall), DispId(1610743813)]
        public virtual extern IRobotCaseNature GetNature([In][MarshalAs(UnmanagedType.I4)]int idx);
        [MethodImpl(MethodImplOptions.InternalCall), DispId(1610743814)]
        public virtual extern void SetNature([In][MarshalAs(UnmanagedType.I4)]int idx, [In][MarshalAs(UnmanagedType.Interface)]IRobotCaseNature case_nat);
        /// <summary>
        /// The COM object returns a BSTR, and the marshaler turns it into a managed string.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall), DispId(1610743815)]
        [return: MarshalAs(UnmanagedType.BStr)]
        public virtual extern string GetName([In][MarshalAs(UnmanagedType.I4)]int idx);
        [MethodImpl(MethodImplOptions.InternalCall), DispId(1610743816)]
        public virtual extern void SetName([In][MarshalAs(UnmanagedType.I4)]int idx, [In][MarshalAs(UnmanagedType.BStr)]string _name);
    }
}
