/*
 * Exposes four extra members of a case object held in a COM server, seen by COM only through
 * IRobotSimpleCase and RobotSimpleCase.
 */
using System;
using System.Runtime.CompilerServices;
using System.Runtime.InteropServices;

namespace KernelOM
{
    [System.Runtime.InteropServices.ComImportAttribute()]
    [Guid("B3DCA3A0-DBD7-11D4-B89F-0050DA76755E")]
    [ClassInterface(ClassInterfaceType.None)]
    public class RobotSimpleCaseClass : IRobotSimpleCase, RobotSimpleCase
    {
                // Methods:
        [DispId(1610809350)]
        [MethodImpl(MethodImplOptions.InternalCall)]
        [return: MarshalAs(UnmanagedType.IDispatch)]
        public virtual extern object GetAnalysisParams();
        /// <summary>
        /// The parameters are marshaled as IDispatch, so the argument must be a COM-dispatchable
        /// object, such as the one GetAnalysisParams returns; the bool result comes from the
        /// server.
        /// </summary>
        [DispId(1610809351)]
        [MethodImpl(MethodImplOptions.InternalCall)]
        
        public virtual extern bool SetAnalysisParams([In, MarshalAs(UnmanagedType.IDispatch)] object _params);
        [DispId(1610809352)]
        [MethodImpl(MethodImplOptions.InternalCall)]
        [return: MarshalAs(UnmanagedType.BStr)]
        public virtual extern string GetSeismicCode();
        /// <summary>
        /// The action is passed as a plain int, so no enum type limits which values a caller can
        /// send.
        /// </summary>
        [DispId(1610809356)]
        [MethodImpl(MethodImplOptions.InternalCall)]
        public virtual extern void SetNatureExt([In] int _rgl_action);
    }
}
