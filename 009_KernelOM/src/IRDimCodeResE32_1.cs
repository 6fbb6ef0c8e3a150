/*
 * Declares a read-only COM interface through which .NET code reads a result record for a single
 * object from a COM server. Every member is a getter with no managed body. Each read goes through
 * the runtime's interop layer into the COM object and returns an int or a double exactly as the
 * server reports it. A caller gets an instance by casting a runtime-callable wrapper to this
 * interface, which makes the runtime QueryInterface for the IID in the Guid attribute. Nothing is
 * stored on the managed side. Each property read is independent, so the properties can be read in
 * any order and any number of times.
 */
namespace KernelOM
{
    using System.Runtime.CompilerServices;
    using System.Runtime.InteropServices;

    /// <summary>
    /// The Guid is the IID passed to QueryInterface. It must match the server's interface exactly,
    /// or casting a COM object to this type throws InvalidCastException. ComImport tells the
    /// runtime that the COM server supplies the implementation. TypeLibType 4160 is
    /// TypeLibTypeFlags.FDual plus FDispatchable. Early-bound C# calls therefore go through vtable
    /// slots, and late-bound callers go through IDispatch using the DispIds below.
    /// </summary>
    [Guid("FB61ECEA-0ACB-4320-9A85-841655612006")]
    [TypeLibType((short) 4160)]
    [ComImport]
    public interface IRDimCodeResE32_1
    {
        /// <summary>
        /// For a ComImport interface, the declaration order of members fixes the vtable slot each
        /// one is called through. Inserting, removing or reordering a property shifts every later
        /// slot, so calls reach the wrong method on the server. InternalCall marks the getter as
        /// having no managed body. The DispId on the accessor repeats the one on the property, and
        /// the two must stay equal.
        /// </summary>
        [DispId(0x60020000)]
        int IsBuckY { [DispId(0x60020000), MethodImpl(MethodImplOptions.InternalCall)] get; }

        /// <summary>
        /// IsBuckY and IsBuckZ are typed int, not bool. Callers receive the server's raw 32-bit
        /// integer and must interpret it themselves, without assuming it is only 0 or 1.
        /// </summary>
        [DispId(0x60020001)]
        int IsBuckZ { [MethodImpl(MethodImplOptions.InternalCall), DispId(0x60020001)] get; }

        /// <summary>
        /// Double-valued properties come back as 8-byte floating-point numbers. This interface
        /// applies no unit conversion, rounding or range check, so callers see exactly what the
        /// server computed.
        /// </summary>
        [DispId(0x60020002)]
        double StrsShearY { [MethodImpl(MethodImplOptions.InternalCall), DispId(0x60020002)] get; }

        [DispId(0x60020003)]
        double StrsShearZ { [DispId(0x60020003), MethodImpl(MethodImplOptions.InternalCall)] get; }

        [DispId(0x60020004)]
        double StrsComp { [DispId(0x60020004), MethodImpl(MethodImplOptions.InternalCall)] get; }

        [DispId(0x60020005)]
        double StrsTens { [DispId(0x60020005), MethodImpl(MethodImplOptions.InternalCall)] get; }

        /// <summary>
        /// DispIds continue in steps of one, and each property's number sits in the same position
        /// as its vtable slot. Keeping that pairing makes a wrong entry easy to spot when comparing
        /// against the type library.
        /// </summary>
        [DispId(0x60020006)]
        double StrsUprEdgeMY { [DispId(0x60020006), MethodImpl(MethodImplOptions.InternalCall)] get; }

        [DispId(0x60020007)]
        double StrsRgtEdgeMZ { [DispId(0x60020007), MethodImpl(MethodImplOptions.InternalCall)] get; }

        [DispId(0x60020008)]
        double StrsLowEdgeMY { [DispId(0x60020008), MethodImpl(MethodImplOptions.InternalCall)] get; }

        [DispId(0x60020009)]
        double StrsLftEdgeMZ { [MethodImpl(MethodImplOptions.InternalCall), DispId(0x60020009)] get; }

        /// <summary>
        /// ClassOfSect and ClassOfSectElem1 through ClassOfSectElem4 are the run of int-typed
        /// properties from DispId 0x6002000a to 0x6002000e. Declaring any of them as double would
        /// change the vtable signature and corrupt the returned value.
        /// </summary>
        [DispId(0x6002000a)]
        int ClassOfSect { [DispId(0x6002000a), MethodImpl(MethodImplOptions.InternalCall)] get; }

        [DispId(0x6002000b)]
        int ClassOfSectElem1 { [MethodImpl(MethodImplOptions.InternalCall), DispId(0x6002000b)] get; }

        [DispId(0x6002000c)]
        int ClassOfSectElem2 { [DispId(0x6002000c), MethodImpl(MethodImplOptions.InternalCall)] get; }

        [DispId(0x6002000d)]
        int ClassOfSectElem3 { [MethodImpl(MethodImplOptions.InternalCall), DispId(0x6002000d)] get; }

        [DispId(0x6002000e)]
        int ClassOfSectElem4 { [DispId(0x6002000e), MethodImpl(MethodImplOptions.InternalCall)] get; }

        /// <summary>
        /// Reading a property is a cross-boundary call, not a field access. In a loop that uses the
        /// same value repeatedly, read it once into a local.
        /// </summary>
        [DispId(0x6002000f)]
        double WebSlend { [DispId(0x6002000f), MethodImpl(MethodImplOptions.InternalCall)] get; }

        [DispId(0x60020010)]
        double WebSlend1 { [DispId(0x60020010), MethodImpl(MethodImplOptions.InternalCall)] get; }

        [DispId(0x60020011)]
        double UppFlanSlend { [DispId(0x60020011), MethodImpl(MethodImplOptions.InternalCall)] get; }

        [DispId(0x60020012)]
        double LowFlanSlend1 { [MethodImpl(MethodImplOptions.InternalCall), DispId(0x60020012)] get; }

        [DispId(0x60020013)]
        double LowFlanSlend2 { [MethodImpl(MethodImplOptions.InternalCall), DispId(0x60020013)] get; }

        /// <summary>
        /// The declared names, including BuckSLendLamy and BuclSlendLamz, affect only C# source.
        /// Renaming a managed property here changes neither its vtable slot nor its DispId, so
        /// early-bound calls keep working. Late-bound callers look names up on the server's
        /// IDispatch, not in this declaration.
        /// </summary>
        [DispId(0x60020014)]
        double BuckSLendLamy { [DispId(0x60020014), MethodImpl(MethodImplOptions.InternalCall)] get; }

        [DispId(0x60020015)]
        double BuclSlendLamz { [MethodImpl(MethodImplOptions.InternalCall), DispId(0x60020015)] get; }

        [DispId(0x60020016)]
        double BuckRelSlendLaby { [DispId(0x60020016), MethodImpl(MethodImplOptions.InternalCall)] get; }

        [DispId(0x60020017)]
        double BuckRelSlendLabz { [MethodImpl(MethodImplOptions.InternalCall), DispId(0x60020017)] get; }

        [DispId(0x60020018)]
        double LatBuckSlendLamlt { [DispId(0x60020018), MethodImpl(MethodImplOptions.InternalCall)] get; }

        [DispId(0x60020019)]
        double MaxBuckSlend { [MethodImpl(MethodImplOptions.InternalCall), DispId(0x60020019)] get; }

        [DispId(0x6002001a)]
        double BuckParamKy { [MethodImpl(MethodImplOptions.InternalCall), DispId(0x6002001a)] get; }

        [DispId(0x6002001b)]
        double BuckParamKz { [MethodImpl(MethodImplOptions.InternalCall), DispId(0x6002001b)] get; }

        [DispId(0x6002001c)]
        double LatBuckParamKlt { [DispId(0x6002001c), MethodImpl(MethodImplOptions.InternalCall)] get; }

        /// <summary>
        /// None of the getters use PreserveSig. A failing HRESULT from the server is therefore
        /// turned into an exception, usually COMException, rather than returned as a value.
        /// </summary>
        [DispId(0x6002001d)]
        double PlastAxForcStrenNplrd { [DispId(0x6002001d), MethodImpl(MethodImplOptions.InternalCall)] get; }

        [DispId(0x6002001e)]
        double TensStrenNurd { [DispId(0x6002001e), MethodImpl(MethodImplOptions.InternalCall)] get; }

        [DispId(0x6002001f)]
        double PlastTensStrenNtrd { [MethodImpl(MethodImplOptions.InternalCall), DispId(0x6002001f)] get; }

        [DispId(0x60020020)]
        double PlastCompStrenNcrd { [DispId(0x60020020), MethodImpl(MethodImplOptions.InternalCall)] get; }

        [DispId(0x60020021)]
        double BuckStrenNbyrd { [MethodImpl(MethodImplOptions.InternalCall), DispId(0x60020021)] get; }

        [DispId(0x60020022)]
        double BuckStrenNbzrd { [DispId(0x60020022), MethodImpl(MethodImplOptions.InternalCall)] get; }

        [DispId(0x60020023)]
        double OverallBuckStrenNbrd { [DispId(0x60020023), MethodImpl(MethodImplOptions.InternalCall)] get; }

        [DispId(0x60020024)]
        double LatBuckLengthLd { [MethodImpl(MethodImplOptions.InternalCall), DispId(0x60020024)] get; }

        /// <summary>
        /// LatBuckParamLd is typed int even though its neighbours, such as LatBuckLengthLd, are
        /// double. Each declared type must match the server's signature, because a mismatch is not
        /// detected at the cast and yields a wrong value.
        /// </summary>
        [DispId(0x60020025)]
        int LatBuckParamLd { [DispId(0x60020025), MethodImpl(MethodImplOptions.InternalCall)] get; }

        [DispId(0x60020026)]
        double InteractParamAlfa { [MethodImpl(MethodImplOptions.InternalCall), DispId(0x60020026)] get; }

        [DispId(0x60020027)]
        double InteractParamBeta { [DispId(0x60020027), MethodImpl(MethodImplOptions.InternalCall)] get; }

        [DispId(0x60020028)]
        double LatBuckParamC1 { [MethodImpl(MethodImplOptions.InternalCall), DispId(0x60020028)] get; }

        [DispId(0x60020029)]
        double LatBuckParamC2 { [DispId(0x60020029), MethodImpl(MethodImplOptions.InternalCall)] get; }

        [DispId(0x6002002a)]
        double WarpingConstantIw { [MethodImpl(MethodImplOptions.InternalCall), DispId(0x6002002a)] get; }

        [DispId(0x6002002b)]
        double TorsMomInertIt { [DispId(0x6002002b), MethodImpl(MethodImplOptions.InternalCall)] get; }

        [DispId(0x6002002c)]
        double InteractParamMiy { [DispId(0x6002002c), MethodImpl(MethodImplOptions.InternalCall)] get; }

        [DispId(0x6002002d)]
        double InteractParamMiz { [DispId(0x6002002d), MethodImpl(MethodImplOptions.InternalCall)] get; }

        [DispId(0x6002002e)]
        double InteractParamMilt { [DispId(0x6002002e), MethodImpl(MethodImplOptions.InternalCall)] get; }

        /// <summary>
        /// The per-property DispIds matter only to IDispatch callers. Early-bound code depends
        /// solely on the slot order, so changing a DispId alone breaks late binding but not direct
        /// calls.
        /// </summary>
        [DispId(0x6002002f)]
        double PlastMomStrenMplyrd { [DispId(0x6002002f), MethodImpl(MethodImplOptions.InternalCall)] get; }

        [DispId(0x60020030)]
        double PlastMomStrenMplzrd { [MethodImpl(MethodImplOptions.InternalCall), DispId(0x60020030)] get; }

        [DispId(0x60020031)]
        double ElastMomStrenMelyrd { [DispId(0x60020031), MethodImpl(MethodImplOptions.InternalCall)] get; }

        [DispId(0x60020032)]
        double ElastMomStrenMelzrd { [DispId(0x60020032), MethodImpl(MethodImplOptions.InternalCall)] get; }

        [DispId(0x60020033)]
        double ReducMomStrenMcyrd { [MethodImpl(MethodImplOptions.InternalCall), DispId(0x60020033)] get; }

        [DispId(0x60020034)]
        double ReducMomStrenMczrd { [DispId(0x60020034), MethodImpl(MethodImplOptions.InternalCall)] get; }

        [DispId(0x60020035)]
        double ReducMomStrenMnyrd { [DispId(0x60020035), MethodImpl(MethodImplOptions.InternalCall)] get; }

        [DispId(0x60020036)]
        double ReducMomStrenMnzrd { [DispId(0x60020036), MethodImpl(MethodImplOptions.InternalCall)] get; }

        [DispId(0x60020037)]
        double ReducMomStrenMvyrd { [MethodImpl(MethodImplOptions.InternalCall), DispId(0x60020037)] get; }

        [DispId(0x60020038)]
        double ReducMomStrenMvzrd { [MethodImpl(MethodImplOptions.InternalCall), DispId(0x60020038)] get; }

        /// <summary>
        /// Like every member here, this getter has no fallback value. If the COM object has been
        /// released or its server has exited, the call throws instead of returning zero.
        /// </summary>
        [DispId(0x60020039)]
        double LatBuckMomStrenmbrd { [MethodImpl(MethodImplOptions.InternalCall), DispId(0x60020039)] get; }

        [DispId(0x6002003a)]
        double EffectiveMomenMeff { [MethodImpl(MethodImplOptions.InternalCall), DispId(0x6002003a)] get; }

        [DispId(0x6002003b)]
        double CritMomenMcr { [MethodImpl(MethodImplOptions.InternalCall), DispId(0x6002003b)] get; }

        [DispId(0x6002003c)]
        double ShearStrenTplyrd { [DispId(0x6002003c), MethodImpl(MethodImplOptions.InternalCall)] get; }

        [DispId(0x6002003d)]
        double ShearStrenTplzrd { [MethodImpl(MethodImplOptions.InternalCall), DispId(0x6002003d)] get; }

        [DispId(0x6002003e)]
        double BuckCoeffXy { [DispId(0x6002003e), MethodImpl(MethodImplOptions.InternalCall)] get; }

        [DispId(0x6002003f)]
        double BuckCoeffXz { [DispId(0x6002003f), MethodImpl(MethodImplOptions.InternalCall)] get; }

        [DispId(0x60020040)]
        double BuckCoeffMinXi { [DispId(0x60020040), MethodImpl(MethodImplOptions.InternalCall)] get; }

        [DispId(0x60020041)]
        double LatBuckParamFilt { [DispId(0x60020041), MethodImpl(MethodImplOptions.InternalCall)] get; }

        [DispId(0x60020042)]
        double LatBuckCoeffXlt { [MethodImpl(MethodImplOptions.InternalCall), DispId(0x60020042)] get; }

        /// <summary>
        /// LaodLevel is declared with this spelling, and C# callers must use it as written. The
        /// DispId 0x60020043 continues the unbroken sequence.
        /// </summary>
        [DispId(0x60020043)]
        double LaodLevel { [DispId(0x60020043), MethodImpl(MethodImplOptions.InternalCall)] get; }

        [DispId(0x60020044)]
        double MaterCoeffGamma0 { [MethodImpl(MethodImplOptions.InternalCall), DispId(0x60020044)] get; }

        [DispId(0x60020045)]
        double MaterCoeffGamma1 { [MethodImpl(MethodImplOptions.InternalCall), DispId(0x60020045)] get; }

        [DispId(0x60020046)]
        double MaterCoeffGamma2 { [DispId(0x60020046), MethodImpl(MethodImplOptions.InternalCall)] get; }

        [DispId(0x60020047)]
        double CompParamBetaA { [DispId(0x60020047), MethodImpl(MethodImplOptions.InternalCall)] get; }

        [DispId(0x60020048)]
        double LatBuckParamBetaW { [DispId(0x60020048), MethodImpl(MethodImplOptions.InternalCall)] get; }

        [DispId(0x60020049)]
        double BendParamBetMy { [DispId(0x60020049), MethodImpl(MethodImplOptions.InternalCall)] get; }

        [DispId(0x6002004a)]
        double BendParamBetaMz { [DispId(0x6002004a), MethodImpl(MethodImplOptions.InternalCall)] get; }

        [DispId(0x6002004b)]
        double BendParamBetaMlty { [DispId(0x6002004b), MethodImpl(MethodImplOptions.InternalCall)] get; }

        [DispId(0x6002004c)]
        double BendParamBetaMltz { [DispId(0x6002004c), MethodImpl(MethodImplOptions.InternalCall)] get; }

        [DispId(0x6002004d)]
        double MomStrengthMpzEuro { [DispId(0x6002004d), MethodImpl(MethodImplOptions.InternalCall)] get; }

        /// <summary>
        /// Being get-only, the interface gives .NET callers no way to change these inputs or
        /// results. Any change has to happen on the server side before the properties are read
        /// again.
        /// </summary>
        [DispId(0x6002004e)]
        double MaterialCapacityFy { [MethodImpl(MethodImplOptions.InternalCall), DispId(0x6002004e)] get; }

        [DispId(0x6002004f)]
        double ElastSectModulWyel { [DispId(0x6002004f), MethodImpl(MethodImplOptions.InternalCall)] get; }

        [DispId(0x60020050)]
        double PlastSectModulWypl { [DispId(0x60020050), MethodImpl(MethodImplOptions.InternalCall)] get; }

        [DispId(0x60020051)]
        double ElastSectModulWzel { [MethodImpl(MethodImplOptions.InternalCall), DispId(0x60020051)] get; }

        [DispId(0x60020052)]
        double PlastSectModulWzpl { [MethodImpl(MethodImplOptions.InternalCall), DispId(0x60020052)] get; }

        [DispId(0x60020053)]
        double EffSectModulWyeff { [MethodImpl(MethodImplOptions.InternalCall), DispId(0x60020053)] get; }

        [DispId(0x60020054)]
        double EffSectModulWzeff { [MethodImpl(MethodImplOptions.InternalCall), DispId(0x60020054)] get; }

        [DispId(0x60020055)]
        double EffSectAreaSeff { [MethodImpl(MethodImplOptions.InternalCall), DispId(0x60020055)] get; }

        [DispId(0x60020056)]
        double FlangeAreaAf { [DispId(0x60020056), MethodImpl(MethodImplOptions.InternalCall)] get; }

        [DispId(0x60020057)]
        double FlangeAreaAw { [MethodImpl(MethodImplOptions.InternalCall), DispId(0x60020057)] get; }

        /// <summary>
        /// The DispId sequence runs without gaps across the neighbouring properties. Changing one
        /// DispId without matching the server's type library would send late-bound calls to another
        /// member.
        /// </summary>
        [DispId(0x60020058)]
        double AxForceExcentrEny { [DispId(0x60020058), MethodImpl(MethodImplOptions.InternalCall)] get; }
        [DispId(0x60020059)]
        double AxForcExcentrEnz { [DispId(0x60020059), MethodImpl(MethodImplOptions.InternalCall)] get; }

        /// <summary>
        /// BuckCurveNumbY and BuckCurveNumbZ are typed double. Code that uses them as an index or a
        /// switch key must convert them explicitly, and should round rather than truncate a value
        /// such as 2.9999999.
        /// </summary>
        [DispId(0x6002005a)]
        double BuckCurveNumbY { [MethodImpl(MethodImplOptions.InternalCall), DispId(0x6002005a)] get; }

        [DispId(0x6002005b)]
        double BuckCurveNumbZ { [DispId(0x6002005b), MethodImpl(MethodImplOptions.InternalCall)] get; }

        [DispId(0x6002005c)]
        double BuckCurveCoeffAlfy { [MethodImpl(MethodImplOptions.InternalCall), DispId(0x6002005c)] get; }

        [DispId(0x6002005d)]
        double BuckCurveCoeffAlfz { [MethodImpl(MethodImplOptions.InternalCall), DispId(0x6002005d)] get; }

        [DispId(0x6002005e)]
        double BuckParamFiy { [MethodImpl(MethodImplOptions.InternalCall), DispId(0x6002005e)] get; }

        /// <summary>
        /// This is the last member, with DispId 0x6002005f, making 96 properties running
        /// consecutively from 0x60020000. New members must be added after it, in the same position
        /// the server's interface defines, so existing slots do not move.
        /// </summary>
        [DispId(0x6002005f)]
        double BuckParamFiz { [MethodImpl(MethodImplOptions.InternalCall), DispId(0x6002005f)] get; }
    }
}
