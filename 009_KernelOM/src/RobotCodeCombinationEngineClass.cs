/*
 * Wraps a COM combination engine. Generate takes no arguments and returns nothing, so it works
 * entirely on state held by the COM object.
 */
using System.Runtime.InteropServices;
using System.Runtime.CompilerServices;

namespace KernelOM
{
	[ComImport()]
	[GuidAttribute("B3DCA3AA-DBD7-11D4-B89F-0050DA76755E")]
	[ClassInterfaceAttribute(ClassInterfaceType.None)]
	public class RobotCodeCombinationEngineClass : IRobotCodeCombinationEngine, RobotCodeCombinationEngine 
	{

		[MethodImplAttribute(MethodImplOptions.InternalCall), DispId(1610743809)]
		public virtual extern  void Generate();

	}
}
