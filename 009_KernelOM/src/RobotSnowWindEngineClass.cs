/*
 * Declares a COM-backed generator whose work runs entirely in the server. Generate and Generate3D
 * both return a RobotNumbersCollection. The signatures allow a two-step 3D path: GenerateStruct3D
 * builds a RobotSWStruct3D from a parameters object, and that structure can then be passed to
 * Generate3D.
 */
using System;
using System.Runtime.CompilerServices;
using System.Runtime.InteropServices;

namespace KernelOM
{
    [System.Runtime.InteropServices.ComImportAttribute()]
    [Guid("B3DCA35B-DBD7-11D4-B89F-0050DA76755E")]
    [ClassInterface(ClassInterfaceType.None)]
    public class RobotSnowWindEngineClass : IRobotSnowWindEngine, RobotSnowWindEngine
    {
                // Methods:
        [DispId(1610743810)]
        [MethodImpl(MethodImplOptions.InternalCall)]
        [return: MarshalAs(UnmanagedType.Interface)]
        
        public virtual extern RobotNumbersCollection Generate();
        [DispId(1610743811)]
        [MethodImpl(MethodImplOptions.InternalCall)]
        [return: MarshalAs(UnmanagedType.Interface)]
        public virtual extern RobotSWStruct3D GenerateStruct3D([In, MarshalAs(UnmanagedType.Interface)] RobotSWStruct3DGenParams _gen_params);
        [DispId(1610743812)]
        [MethodImpl(MethodImplOptions.InternalCall)]
        [return: MarshalAs(UnmanagedType.Interface)]
        
        public virtual extern RobotNumbersCollection Generate3D([In, MarshalAs(UnmanagedType.Interface)] RobotSWStruct3D _struct_3d);
        /// <summary>
        /// The dialog call returns a plain int from the server, and nothing on the managed side
        /// interprets it.
        /// </summary>
        [DispId(1610743813)]
        [MethodImpl(MethodImplOptions.InternalCall)]
        
        public virtual extern int ShowParamsDlg();
    }
}
