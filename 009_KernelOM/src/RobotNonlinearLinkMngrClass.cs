/*
 * Wraps a native manager that holds a model name string per IRobotDegreeOfFreedom value. Set
 * writes a name for a direction, Get returns it as a BSTR, IsDefined answers with a bool and
 * Delete removes it. Each member takes the direction as its first argument.
 */
namespace KernelOM
{
    using System.Runtime.CompilerServices;
    using System.Runtime.InteropServices;

    [ComImport, ClassInterface(ClassInterfaceType.None), Guid("45179E27-5D49-4E0B-B8EE-DEB98994759A")]
    public class RobotNonlinearLinkMngrClass : RobotNonlinearLinkMngr, IRobotNonlinearLinkMngr
    {
        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(0x60020000)]
        public virtual extern void Set([In] IRobotDegreeOfFreedom _direction, [In, MarshalAs(UnmanagedType.BStr)] string _model_name);
        [MethodImpl(MethodImplOptions.InternalCall)]
        [return: MarshalAs(UnmanagedType.BStr)]
        [DispId(0x60020001)]
        public virtual extern string Get([In] IRobotDegreeOfFreedom _direction);
        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(0x60020002)]
        public virtual extern bool IsDefined([In] IRobotDegreeOfFreedom _direction);
        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(0x60020003)]
        public virtual extern void Delete([In] IRobotDegreeOfFreedom _direction);
    }
}
