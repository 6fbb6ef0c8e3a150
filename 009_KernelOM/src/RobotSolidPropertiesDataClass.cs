/*
 * Wraps a COM properties-data object that adds one call, LoadFromDBase, which sends a material
 * name as a BSTR and receives a bool back from the server.
 */
using System;
using System.Runtime.CompilerServices;
using System.Runtime.InteropServices;

namespace KernelOM
{
    [System.Runtime.InteropServices.ComImportAttribute()]
    [Guid("AD0BD161-8066-4934-95F8-2D655241C975")]
    [ClassInterface(ClassInterfaceType.None)]
    public class RobotSolidPropertiesDataClass : IRobotSolidPropertiesData, RobotSolidPropertiesData
    {
                // Methods:
        [DispId(1610743820)]
        [MethodImpl(MethodImplOptions.InternalCall)]
        public virtual extern bool LoadFromDBase([In, MarshalAs(UnmanagedType.BStr)] string _material_name);
    }
}
