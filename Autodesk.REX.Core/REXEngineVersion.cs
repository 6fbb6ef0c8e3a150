// Version of the REX engine (Autodesk.REX.Core). The engine is built into the program's assembly,
// so the assembly carries the engine's version: modules check that the engine's system and
// preferences are at least the version they were made for (RexModuleHelper.CheckVersionCompatibility).
using System.Reflection;

[assembly: AssemblyVersion("2011.0.0.0")]
[assembly: AssemblyFileVersion("2011.0.0.0")]
