/*
 * Wraps a native hinge-data object whose four extern methods are each keyed by an
 * IRobotNonlinearHingeComponentType value: one tests, one writes a model string, one reads it and
 * one removes.
 */
namespace KernelOM
{
    using System.Runtime.CompilerServices;
    using System.Runtime.InteropServices;

    [ComImport, ClassInterface(ClassInterfaceType.None), Guid("23EC4D98-E69C-4226-A1E9-9D005F53DF33")]
    public class RobotNonlinearHingeDataClass : RobotNonlinearHingeData, IRobotNonlinearHingeData
    {
        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(0x60020002)]
        public virtual extern bool IsActive([In] IRobotNonlinearHingeComponentType _cmpnt);
        /// <summary>
        /// SetModel and GetModel carry the model as a BSTR in each direction, with the component
        /// argument selecting which entry is used.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(0x60020003)]
        public virtual extern void SetModel([In] IRobotNonlinearHingeComponentType _cmpnt, [In, MarshalAs(UnmanagedType.BStr)] string _model);
        [MethodImpl(MethodImplOptions.InternalCall)]
        [return: MarshalAs(UnmanagedType.BStr)]
        [DispId(0x60020004)]
        public virtual extern string GetModel([In] IRobotNonlinearHingeComponentType _cmpnt);
        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(0x60020005)]
        public virtual extern void Remove([In] IRobotNonlinearHingeComponentType _cmpnt);
    }
}
